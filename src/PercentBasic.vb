' Builds a worksheet section of "find a given percent of a number" exercises. Settings shown in a
' property grid (which part is hidden, how it is shown, the percent list, the number range, the
' distribution, rounding and currency) feed GenerateNewData, which fills ValueSets with
' number/percent pairs. SetSolutions and SetHiddenValues then stamp each value set,
' CreateExercises wraps each one in an exercise item, and CreateStructure and RefreshStructure
' build and size the layout. ValueSets and Items line up by position, and each exercise's
' ExerciseIndex is the key of its answer bank entry. The XML methods save and load the settings
' and the value sets, so an opened document rebuilds its exercises from the stored pairs instead
' of drawing new ones.
Imports System.Xml
Imports System.Xml.XPath
Imports ZallaLor.MathResourceStudio5.Enumerations
Imports ZallaLor.MathResourceStudio5.MyMath
Imports Items = ZallaLor.MathResourceStudio5.Items
Imports VisualHint.SmartPropertyGrid

Public Class PercentBasic
    Inherits DocData.ExerciseSet

    '-- Properties
    Private _hiddenValue As PercentBasicHiddenValueType = PercentBasicHiddenValueType.Answer

    <System.ComponentModel.Browsable(True)> _
    <PropertyValueDisplayedAs("Percent", "Number", "Answer", "Random")> _
    Public Property HiddenValue() As PercentBasicHiddenValueType
        Get
            Return _hiddenValue
        End Get
        Set(ByVal value As PercentBasicHiddenValueType)
            _hiddenValue = value
        End Set
    End Property

    ''' <summary>
    ''' Copied onto each value set by SetSolutions, so a change reaches existing exercises through
    ''' ExerciseSetUpdate.
    ''' </summary>
    Private _hiddenValueStyle As HiddenValueDisplayStyleEnumeration = HiddenValueDisplayStyleEnumeration.Line

    <PropertyValueDisplayedAs("Line", "Box", "Blank")> _
<System.ComponentModel.Browsable(True)> _
    Public Property HiddenValueStyle() As HiddenValueDisplayStyleEnumeration
        Get
            Return _hiddenValueStyle
        End Get
        Set(ByVal value As HiddenValueDisplayStyleEnumeration)
            _hiddenValueStyle = value
        End Set
    End Property


    Private _valueSets As New MyCollections.TCollection(Of PercentBasicValueSet)

    Public ReadOnly Property ValueSets() As MyCollections.TCollection(Of PercentBasicValueSet)
        Get
            Return _valueSets
        End Get
    End Property

    ''' <summary>
    ''' Percent list kept as text and turned into integers by GetRandomIntegerArray. The integer
    ''' literal is converted to the text "10" when it is assigned.
    ''' </summary>
    Private _percents As String = 10
    <System.ComponentModel.TypeConverterAttribute( _
        GetType(Properties.TypeConverters.ConverterGeneric))> _
    <System.ComponentModel.Browsable(True)> _
    <System.ComponentModel.Editor( _
        GetType(Properties.Editors.EditorPercent), _
        GetType(System.Drawing.Design.UITypeEditor))> _
    Public Property Percents() As String
        Get
            Return _percents
        End Get
        Set(ByVal value As String)
            _percents = value
        End Set
    End Property

    ''' <summary>
    ''' The upper bound passed to GetDistributedRandomInteger. The grid validator limits it to 0
    ''' through 999,999,999.
    ''' </summary>
    Private _rangeHigh As Integer = 999
    <PropertyValidator(GetType(PropertyValidatorMinMax), 0, 999999999)> _
    <System.ComponentModel.Browsable(True)> _
    Public Property RangeHigh() As Integer
        Get
            Return _rangeHigh
        End Get
        Set(ByVal value As Integer)
            _rangeHigh = value
        End Set
    End Property

    ''' <summary>
    ''' The lower bound, which GenerateNewData first passes through CheckMinValue together with
    ''' RangeHigh.
    ''' </summary>
    Private _rangeLow As Integer = 1
    <System.ComponentModel.Browsable(True)> _
    <PropertyValidator(GetType(PropertyValidatorMinMax), 0, 999999999)> _
    Public Property RangeLow() As Integer
        Get
            Return _rangeLow
        End Get
        Set(ByVal value As Integer)
            _rangeLow = value
        End Set
    End Property

    Private _distribution As DistributionEnumeration = DistributionEnumeration.Balanced
    <System.ComponentModel.Browsable(True)> _
    <PropertyValueDisplayedAs("Normal", "Balanced")> _
    Public Property Distribution() As DistributionEnumeration
        Get
            Return _distribution
        End Get
        Set(ByVal value As DistributionEnumeration)
            _distribution = value
        End Set
    End Property

    ''' <summary>
    ''' When set, each drawn value goes through RoundToHighestValue before the duplicate check, so
    ''' rounded values are the ones compared.
    ''' </summary>
    Private _round As Boolean
    <System.ComponentModel.Browsable(True)> _
    <PropertyValueDisplayedAs("", "")> _
    Public Property Round() As Boolean
        Get
            Return _round
        End Get
        Set(ByVal value As Boolean)
            _round = value
        End Set
    End Property

    ''' <summary>
    ''' Carries the ExerciseSetUpdate tag, so toggling it restamps the existing value sets rather
    ''' than drawing new numbers.
    ''' </summary>
    Private _currency As Boolean
    <System.ComponentModel.Browsable(True)> _
    <PropertyValueDisplayedAs("", "")> _
    Public Property Currency() As Boolean
        Get
            Return _currency
        End Get
        Set(ByVal value As Boolean)
            _currency = value
        End Set
    End Property

    '-- Methods
    Public Overrides Sub GetProperties(ByVal propGrid As PropertyGrid)
        If propGrid Is Nothing Then Throw New ArgumentNullException("propGrid")
        Dim Enumerator As VisualHint.SmartPropertyGrid.PropertyEnumerator = Nothing
        Dim Node As VisualHint.SmartPropertyGrid.PropertyEnumerator = Nothing
        Dim Property_ As VisualHint.SmartPropertyGrid.PropertyEnumerator = Nothing

        ' The base class appends the shared properties first and returns the enumerator that this
        ' class's entries are appended under. GetFinalProperties at the end closes the list.
        Enumerator = MyBase.GetInitialProperties(propGrid)

        '-- Question Section
        Node = propGrid.AppendProperty(Enumerator, 1, "Hidden Value", Me, "HiddenValue", _
                                       "")
        Node.Property.Feel = propGrid.GetRegisteredFeel("list")
        Node.Property.Comment = "Sets the hidden values in the questions."
        ' Hidden value, its style and currency only affect how existing value sets are shown,
        ' which ExerciseSetUpdate redoes, so they carry that tag. Settings that change the numbers
        ' carry ExerciseSetGenerate.
        Node.Property.Tag = Enumerations.PropertyTagEnumeration.ExerciseSetUpdate

        Node = propGrid.AppendProperty(Enumerator, 1, "Hidden Value Style", Me, "HiddenValueStyle", "")
        Node.Property.Feel = propGrid.GetRegisteredFeel("list")
        Node.Property.Comment = "Sets the display style of the hidden values."
        Node.Property.Tag = Enumerations.PropertyTagEnumeration.ExerciseSetUpdate

        '-- Percents Section
        Node = propGrid.AppendProperty(Enumerator, 1, "Percent", Me, "Percents", "")
        Node.Property.Tag = Enumerations.PropertyTagEnumeration.ExerciseSetGenerate
        Node.Property.Comment = "Sets the percent values."

        '-- Numbers Section
        Dim rangeLowText As String = 0.ToString("N0", System.Globalization.CultureInfo.CurrentCulture)
        Dim rangeHighText As String = 999999999.ToString("N0", System.Globalization.CultureInfo.CurrentCulture)
        Node = propGrid.AppendSubCategory(Enumerator, 1, "Numbers")

        Property_ = propGrid.AppendProperty(Node, 1, "Range High", Me, "RangeHigh", "")
        Property_.Property.Comment = "Sets the high end of the value range. Valid values: " & rangeLowText & " to " & rangeHighText
        Property_.Property.Tag = Enumerations.PropertyTagEnumeration.ExerciseSetGenerate

        Property_ = propGrid.AppendProperty(Node, 1, "Range Low", Me, "RangeLow", "")
        Property_.Property.Comment = "Sets the low end of the value range. Valid values: " & rangeLowText & " to " & rangeHighText
        Property_.Property.Tag = Enumerations.PropertyTagEnumeration.ExerciseSetGenerate

        Property_ = propGrid.AppendProperty(Node, 3, "Distribution", Me, "Distribution", "")
        Property_.Property.Feel = propGrid.GetRegisteredFeel("radiobutton")
        Property_.Property.Value.Look = New VisualHint.SmartPropertyGrid.PropertyRadioButtonLook
        ' Row height is set to the number of displayed choices, two here ("Normal", "Balanced"),
        ' so each radio button gets its own line.
        Property_.Property.HeightMultiplier = Property_.Property.Value.GetDisplayedValues.Length
        Property_.Property.Comment = "Determines whether numbers have a normal or balanced distribution of values across the selected range."
        Property_.Property.Tag = Enumerations.PropertyTagEnumeration.ExerciseSetGenerate

        Property_ = propGrid.AppendProperty(Node, 2, "Round", Me, "Round", "")
        Property_.Property.Feel = propGrid.GetRegisteredFeel("checkbox")
        Property_.Property.Value.Look = New VisualHint.SmartPropertyGrid.PropertyCheckboxLook
        Property_.Property.Comment = "Determines whether numbers are rounded down to highest value. Example: 289 becomes 200."
        Property_.Property.Tag = Enumerations.PropertyTagEnumeration.ExerciseSetGenerate

        Property_ = propGrid.AppendProperty(Node, 6, "Currency", Me, "Currency", "")
        Property_.Property.Feel = propGrid.GetRegisteredFeel("checkbox")
        Property_.Property.Value.Look = New VisualHint.SmartPropertyGrid.PropertyCheckboxLook
        Property_.Property.Tag = Enumerations.PropertyTagEnumeration.ExerciseSetUpdate
        Property_.Property.Comment = "Determines whether numbers are formatted as currency."

        MyBase.GetFinalProperties(propGrid)
    End Sub

    Public Sub New()
        ' ElementName becomes the XML element that WriteElement writes.
        MyBase.ElementName = "PercentBasic"
        MyBase.Name = "Percent - Basic"
        MyBase.Instructions.Text = "Calculate the given percent of each value."
        MyBase.HasAnswerBank = True
    End Sub

    '-- Methods
    Public Overrides Sub ExerciseSetGenerate()
        ' The order matters: pairs must exist before solutions are calculated, and solutions and
        ' hidden values are set before CreateExercises wraps the value sets. Structure is built
        ' only once the exercises exist, and the base call comes last.
        GenerateNewData()
        SetSolutions()
        SetHiddenValues()
        CreateExercises()
        CreateStructure()
        MyBase.ExerciseSetGenerate()
    End Sub

    Public Overrides Sub SetupAfterOpen(ByVal width As Integer)
        ' Value sets loaded by ReadElement are reused instead of generated. Hidden values are not
        ' reassigned, so each set keeps what it held when loaded.
        SetSolutions()
        CreateExercises()
        CreateStructure()
        RefreshStructure()
        MyBase.SetupAfterOpen(width)
    End Sub

    Public Overrides Sub Refresh()
        ' The base refresh runs first; the exercises are then reformatted and resized.
        MyBase.Refresh()
        RefreshStructure()
    End Sub

    Public Overrides Sub ExerciseSetUpdate()
        ' Exercises are not rebuilt here, so changes reach them only through the value set objects
        ' they hold. With Random, every update draws the hidden parts again.
        SetSolutions()
        SetHiddenValues()
        MyBase.ExerciseSetUpdate()
    End Sub

    ''' <summary>
    ''' Each row gets up to 1001 draws (Entry 0 to 1000) to find a value/percent pair that differs
    ''' from all earlier rows. The first unique pair is kept. If the last draw still repeats, it is
    ''' kept anyway and counted in DuplicateCount, so ValueSets always ends up with
    ''' NumberOfExercises entries.
    ''' </summary>
    Public Overrides Sub GenerateNewData()
        Dim Percents As Integer()
        Dim Minimum As Integer = Me.RangeLow
        Dim DigitRanges As MyCollections.TCollection(Of MyMath.DigitRange)
        Dim Increase As Boolean
        Dim Value As Integer
        Dim Percent As Integer
        Dim Maximum As Integer = Me.RangeHigh

        ' Get list of random percents
        Percents = MyMath.Utilities.GetRandomIntegerArray(Me.Percents, 200)

        ' Check the specified values.
        Minimum = MyMath.Utilities.CheckMinValue(Minimum, Maximum)
        ' The digit ranges are worked out once from the checked bounds and reused for every draw,
        ' together with Distribution.
        DigitRanges = MyMath.Utilities.SetRanges(Minimum, Maximum)

        ' Clear values
        Me.ValueSets.Clear()
        ' Reset so the count covers only this run.
        Me.DuplicateCount = 0

        For Row As Integer = 0 To Me.NumberOfExercises - 1
            For Entry As Integer = 0 To 1000
                Value = MyMath.Utilities.GetDistributedRandomInteger(Minimum, Maximum, Me.Distribution, DigitRanges)
                If Me.Round Then
                    Value = CInt(MyMath.Utilities.RoundToHighestValue(Value))
                End If
                Percent = Percents(MyMath.Utilities.GetRandomCounter200)

                For X As Integer = 0 To Row - 1
                    ' A pair counts as a duplicate only if both parts match. For example, 250 at
                    ' 10% and 250 at 20% are both accepted.
                    If Value = Me.ValueSets.Item(X).NumericValue And Percent = Me.ValueSets.Item(X).Percent Then
                        Increase = True
                        Exit For
                    Else
                        Increase = False
                    End If
                Next
                If Not Increase Then
                    Dim VS As New PercentBasicValueSet
                    VS.NumericValue = Value
                    VS.Percent = Percent
                    Me.ValueSets.Add(VS)
                    Exit For
                Else
                    ' This is the final allowed draw, so the repeated pair is accepted rather than
                    ' leaving the row empty.
                    If Entry = 1000 Then
                        Dim VS As New PercentBasicValueSet
                        VS.NumericValue = Value
                        VS.Percent = Percent
                        Me.ValueSets.Add(VS)
                        Me.DuplicateCount += 1
                    End If
                End If
            Next
        Next
        ' ShowDuplicates is only ever set here, never cleared.
        If Me.DuplicateCount > 0 Then
            Me.ShowDuplicates = True
        End If
    End Sub

    Private Sub SetSolutions()
        For Each VS As PercentBasicValueSet In Me.ValueSets
            ' Currency is assigned before CalculateSolution, so the calculation sees the current
            ' setting.
            VS.Currency = Me.Currency
            VS.CalculateSolution()
            VS.HiddenValueStyle = Me.HiddenValueStyle
        Next
    End Sub

    Private Sub SetHiddenValues()
        For Each VS As PercentBasicValueSet In Me.ValueSets
            If Me.HiddenValue = PercentBasicHiddenValueType.Random Then
                ' The argument 3 limits the choice to the three cases that
                ' SetHiddenValueLabelWidths handles: percent, number and answer.
                VS.HiddenValue = MyRandom.Next(3)
            Else
                VS.HiddenValue = Me.HiddenValue
            End If
        Next
    End Sub

    Public Sub CreateExercises()
        ' Old exercises are discarded. Each new exercise's ExerciseIndex is its position, which
        ' EditItem uses as the answer bank key.
        Me.Items.Clear()
        For I As Integer = 0 To Me.ValueSets.Count - 1
            Dim exercise As New PercentBasicExercise(Me.ValueSets.Item(I))
            exercise.ExerciseIndex = I
            Me.Items.Add(exercise)
        Next
    End Sub

    Public Sub CreateStructure()
        For Each E As Items.Exercise In Me.Items
            E.CreateStructure()
        Next
    End Sub

    Public Sub RefreshStructure()
        ' Every item is cast to PercentBasicExercise, which holds because CreateExercises adds
        ' only that type. The first loop formats all exercises so their label widths can be
        ' measured.
        Dim CurrencyAlignmentFactor As Integer = Me.AcquireCurrencyAlignmentFactor
        For Each E As PercentBasicExercise In Me.Items
            E.CurrencyAlignmentFactor = CurrencyAlignmentFactor
            E.RefreshStructureFormat(Me.Appearance.MyFont, Me.Appearance.MyColor, Me.Appearance.MyKeyColor)
            E.RefreshExerciseNumber(Me.Numbering.MyFont, Me.Numbering.MyColor)
        Next
        ' Runs after every exercise is formatted, and before CalculateDimensions, so the sizes are
        ' based on the shared widths.
        Me.SetHiddenValueLabelWidths()
        For Each E As PercentBasicExercise In Me.Items
            E.CalculateDimensions()
        Next
    End Sub

    ''' <summary>
    ''' Finds the widest percent, number and answer label across all exercises. Each exercise is
    ''' then widened only for the label it hides, so the blanks line up. For example, percent widths
    ''' 30, 42 and 35 give 42 to every exercise that hides the percent. Widths start at 0, and other
    ''' hidden values are left unchanged.
    ''' </summary>
    Public Sub SetHiddenValueLabelWidths()
        Dim Value As Integer
        Dim AnswerLabelWidth As Integer
        Dim NumberLabelWidth As Integer
        Dim PercentLabelWidth As Integer
        Dim E As PercentBasicExercise

        For Each E In Me.Items
            Value = E.PercentLabelWidth()
            If Value > PercentLabelWidth Then PercentLabelWidth = Value
            Value = E.NumberLabelWidth()
            If Value > NumberLabelWidth Then NumberLabelWidth = Value
            Value = E.AcquireAnswerLabelWidth()
            If Value > AnswerLabelWidth Then AnswerLabelWidth = Value
        Next

        For Each E In Me.Items
            Select Case E.AcquireHiddenValue
                Case 0
                    E.SetPercentLabelWidth(PercentLabelWidth)
                Case 1
                    E.SetNumberLabelWidth(NumberLabelWidth)
                Case 2
                    E.SetAnswerLabelWidth(AnswerLabelWidth)
            End Select
        Next
    End Sub

    Public Overrides Sub Shuffle()
        Dim ScrambledValueSets As MyCollections.TCollection(Of PercentBasicValueSet) = New MyCollections.TCollection(Of PercentBasicValueSet)
        Dim ScrambledItems As Items.ItemCollection = New Items.ItemCollection
        ' Index position X gives the source entry for slot X. Both collections are read at the
        ' same index, so each value set stays paired with its exercise. The count is taken from
        ' ValueSets.
        Dim Index As MyCollections.TCollection(Of Integer) = MyMath.Utilities.GetScrambledIntegers(Me.ValueSets.Count)

        ' Get scrambled collections
        For X As Integer = 0 To Me.ValueSets.Count - 1
            ScrambledValueSets.Add(CType(Me.ValueSets.Item(Index(X)).Clone, PercentBasicValueSet))
            ScrambledItems.Add(CType(Me.Items.Item(Index(X)).Clone, Items.Exercise))
        Next

        ' Clear existing collections
        Me.ValueSets.Clear()
        Me.Items.Clear()

        'Repopulate collections with scrambled items
        For Each V As PercentBasicValueSet In ScrambledValueSets
            Me.ValueSets.Add(CType(V.Clone, PercentBasicValueSet))
        Next

        For Each C As Items.Exercise In ScrambledItems
            Me.Items.Add(CType(C.Clone, Items.Exercise))
        Next

        ' Exercises are rebuilt on the shuffled value sets so that each shares its value set.
        ' Each keeps its old index, the key of its own answer bank entry.
        Me.CreateExercises()
        ' ScrambledItems is in the same order as the rebuilt Items, so position X pairs each new
        ' exercise with the shuffled clone that holds its old index.
        Me.KeepExerciseIndexes(ScrambledItems)
        Me.CreateStructure()
        Me.RefreshStructure()
    End Sub

    Overrides Function WriteElement(ByVal writer As System.Xml.XmlTextWriter) As System.Xml.XmlTextWriter
        If writer Is Nothing Then Throw New ArgumentNullException("writer")
        ' The settings come first, then the base data, then a ValueSets element with one child per
        ' value set, which ReadElement looks up by name.
        writer.WriteStartElement(Me.ElementName, "http://www.zallalor.com")
        writer = XmlUtilities.WriteProperties(writer, Me, "General")
        writer = MyBase.WriteElement(writer)

        '-- Value Sets
        writer.WriteStartElement("ValueSets", "http://www.zallalor.com")
        For Each VS As PercentBasicValueSet In Me.ValueSets
            writer = VS.WriteXML(writer)
        Next
        writer.WriteEndElement()

        writer.WriteEndElement()
        Return writer
    End Function

    Overrides Function WriteOptions(ByVal writer As System.Xml.XmlTextWriter) As System.Xml.XmlTextWriter
        If writer Is Nothing Then Throw New ArgumentNullException("writer")
        ' Writes settings only; the value sets are left out.
        writer = XmlUtilities.WriteProperties(writer, Me, "General")
        writer = MyBase.WriteOptions(writer)
        Return writer
    End Function

    Overrides Sub ReadElement(ByVal iterator As System.Xml.XPath.XPathNodeIterator)
        ' A missing iterator leaves the object unchanged.
        If iterator Is Nothing Then Exit Sub
        XmlUtilities.ReadProperties(iterator, Me, "General")
        MyBase.ReadElement(iterator)

        '-- Value Sets
        Dim Node As XPathNodeIterator
        ' The first ValueSets element at or below the current node is used. The last argument also
        ' lets the current node itself match.
        Dim Children As XPathNodeIterator = iterator.Current.SelectDescendants("ValueSets", _
                                                                               "http://www.zallalor.com", True)
        Children.MoveNext()
        Children = Children.Current.SelectChildren(XPathNodeType.Element)

        If Children.Count > 0 Then
            Dim VS As PercentBasicValueSet
            ' Each child element is one value set, and its own child elements are handed to
            ' ReadXml. Sets are appended to whatever ValueSets already holds.
            Do While Children.MoveNext
                VS = New PercentBasicValueSet
                Node = Children.Current.SelectChildren(XPathNodeType.Element)
                VS.ReadXml(Node)
                Me.ValueSets.Add(VS)
            Loop
        End If
    End Sub

    Overrides Sub ReadOptions(ByVal iterator As System.Xml.XPath.XPathNodeIterator)
        If iterator Is Nothing Then Exit Sub
        XmlUtilities.ReadProperties(iterator, Me, "General")
        MyBase.ReadOptions(iterator)
    End Sub

    ''' <summary>
    ''' Only PercentBasicExercise items can be edited. False means nothing was edited: a null or
    ''' non-exercise item, another exercise type, or an edit that P.Edit reports as not made.
    ''' </summary>
    Public Overrides Function EditItem(ByVal item As Items.Item) As Boolean
        If item Is Nothing Then Return False
        If item.ItemType = Enumerations.ItemTypeEnumeration.Exercise Then
            Dim P As PercentBasicExercise = TryCast(item, PercentBasicExercise)
            If Not P Is Nothing Then
                If P.Edit() Then
                    ' The answer bank entry keyed by the exercise's index is replaced with the
                    ' solution as formatted after the edit.
                    Me.AnswerBank.ChangeAnswerBank(P.ExerciseIndex, P.AcquireFormattedSolution())
                    Return True
                End If
            End If
        End If
        Return False
    End Function

    Overrides Function Clone() As Object
        ' MemberwiseClone copies the _valueSets reference, so it is replaced by the collection's
        ' own Clone result before the base class finishes the copy.
        Dim ES As PercentBasic = CType(Me.MemberwiseClone(), PercentBasic)
        ES._valueSets = CType(Me.ValueSets.Clone(), MyCollections.TCollection(Of PercentBasicValueSet))
        ES = CType(MyBase.Clone(ES), PercentBasic)
        Return ES
    End Function

End Class
