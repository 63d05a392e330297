' Builds a worksheet of number-comparison exercises. GenerateNewData draws one integer pair per
' exercise within RangeLow to RangeHigh, scales each integer by a drawn number of decimal places,
' then asks each value set to compare its pair. ExerciseSetUpdate reruns only the scaling and the
' comparison, so the integers survive a change of Decimals. CreateExercises wraps each value set
' in an exercise whose ExerciseIndex matches its position; Shuffle and EditItem rely on that
' pairing between Items and ValueSets. The value sets are saved with the element XML but not with
' the options.
Imports ZallaLor.MathResourceStudio5.MyCollections

Public Class ComparingNumbers
    Inherits GeneralOperations

#Region "Variables"
    ''' <summary>
    ''' One entry per exercise, kept index-aligned with Items by CreateExercises and Shuffle.
    ''' </summary>
    Private _valueSets As New TCollection(Of ComparingNumbersValueSet)
    Private _rangeHigh As Integer = 9999
    Private _rangeLow As Integer = 1
    ''' <summary>
    ''' Held as text and parsed by GetDecimalPlaces; the Integer 0 is stored as the string "0".
    ''' </summary>
    Private _decimals As String = 0
    Private _distribution As Enumerations.DistributionEnumeration = Enumerations.DistributionEnumeration.Balanced
#End Region

    Public ReadOnly Property ValueSets() As TCollection(Of ComparingNumbersValueSet)
        Get
            Return _valueSets
        End Get
    End Property

    <System.ComponentModel.Browsable(True)> _
    <VisualHint.SmartPropertyGrid.PropertyValidatorAttribute(GetType(VisualHint.SmartPropertyGrid.PropertyValidatorMinMax), -2000000000, 2000000000)> _
    Public Property RangeHigh() As Integer
        Get
            Return _rangeHigh
        End Get
        Set(ByVal value As Integer)
            _rangeHigh = value
        End Set
    End Property

    <System.ComponentModel.Browsable(True)> _
    <VisualHint.SmartPropertyGrid.PropertyValidatorAttribute(GetType(VisualHint.SmartPropertyGrid.PropertyValidatorMinMax), -2000000000, 2000000000)> _
    Public Property RangeLow() As Integer
        Get
            Return _rangeLow
        End Get
        Set(ByVal value As Integer)
            _rangeLow = value
        End Set
    End Property

    <System.ComponentModel.Browsable(True)> _
    <System.ComponentModel.Editor(GetType(Properties.Editors.EditorDecimals), GetType(Drawing.Design.UITypeEditor))> _
    <System.ComponentModel.TypeConverter(GetType(Properties.TypeConverters.ConverterGeneric))> _
    Public Property Decimals() As String
        Get
            Return _decimals
        End Get
        Set(ByVal value As String)
            _decimals = value
        End Set
    End Property

    <System.ComponentModel.Browsable(True)> _
    <VisualHint.SmartPropertyGrid.PropertyValueDisplayedAs("Normal", "Balanced")> _
    Public Property Distribution() As Enumerations.DistributionEnumeration
        Get
            Return _distribution
        End Get
        Set(ByVal value As Enumerations.DistributionEnumeration)
            _distribution = value
        End Set
    End Property

#Region "PropertyGrid"
    Public Overrides Sub GetProperties(ByVal propGrid As VisualHint.SmartPropertyGrid.PropertyGrid)
        If propGrid Is Nothing Then Throw New ArgumentNullException("propGrid")
        Dim propEnum As VisualHint.SmartPropertyGrid.PropertyEnumerator = Nothing
        Dim xpEnum As VisualHint.SmartPropertyGrid.PropertyEnumerator = Nothing
        Dim validValues As String

        propEnum = GetSecondaryProperties(propGrid)

        ' Under an en-US culture this reads "-2,000,000,000 to 2,000,000,000", matching the
        ' validator bounds on both range properties.
        validValues = (-2000000000).ToString("N0", System.Globalization.CultureInfo.CurrentCulture) & " to " & (2000000000).ToString("N0", System.Globalization.CultureInfo.CurrentCulture)
        xpEnum = propGrid.AppendProperty(propEnum, 1, "Range High", Me, "RangeHigh", "")
        xpEnum.Property.Comment = "Sets the high end of the value range. Valid values: " & validValues
        xpEnum.Property.Tag = Enumerations.PropertyTagEnumeration.ExerciseSetGenerate

        xpEnum = propGrid.AppendProperty(propEnum, 1, "Range Low", Me, "RangeLow", "")
        xpEnum.Property.Comment = "Sets the low end of the value range. Valid values: " & validValues
        xpEnum.Property.Tag = Enumerations.PropertyTagEnumeration.ExerciseSetGenerate

        ' Tagged ExerciseSetUpdate rather than ExerciseSetGenerate, in line with ExerciseSetUpdate
        ' below, which rescales the existing integers without drawing new pairs.
        xpEnum = propGrid.AppendProperty(propEnum, 8001, "Decimals", Me, "Decimals", "")
        xpEnum.Property.Tag = Enumerations.PropertyTagEnumeration.ExerciseSetUpdate
        xpEnum.Property.Comment = "Sets the number of decimal places in each number."

        xpEnum = propGrid.AppendProperty(propEnum, 3, "Distribution", Me, "Distribution", "")
        xpEnum.Property.Feel = propGrid.GetRegisteredFeel("radiobutton")
        xpEnum.Property.Value.Look = New VisualHint.SmartPropertyGrid.PropertyRadioButtonLook
        ' One row per displayed choice, so Normal and Balanced get a two-row radio list.
        xpEnum.Property.HeightMultiplier = xpEnum.Property.Value.GetDisplayedValues.Length
        xpEnum.Property.Comment = "Determines whether numbers have a normal or balanced distribution of values across the selected range."
        xpEnum.Property.Tag = Enumerations.PropertyTagEnumeration.ExerciseSetGenerate
        GetFinalProperties(propGrid)
    End Sub
#End Region

    Public Sub New()
        ElementName = "ComparingNumbers"
        Name = "Comparing Numbers"
        Instructions.Text = "Compare the numbers. Add: > or < or ="
        AnswerBank.Visible = False
        HasAnswerBank = True
    End Sub

#Region "Generate Values"
    Public Overrides Sub GenerateNewData()
        GenerateValues()
        SetDecimalPlaces()
        SetComparison()
    End Sub

    Public Overrides Sub ExerciseSetUpdate()
        SetDecimalPlaces()
        SetComparison()
        MyBase.ExerciseSetUpdate()
    End Sub

    Private Sub GenerateValues()
        Dim lowest As Integer
        Dim distributedRanges As TCollection(Of MyMath.DigitRange)
        Dim duplicate As Boolean
        Dim valueOne As Integer
        Dim valueTwo As Integer
        Dim highest As Integer

        lowest = RangeLow
        highest = RangeHigh

        lowest = MyMath.Utilities.CheckMinValue(lowest, highest)
        ' Computed once and reused for every draw in the loop below.
        distributedRanges = MyMath.Utilities.SetRanges(lowest, highest)
        ValueSets.Clear()
        DuplicateCount = 0

        For valuecounter As Integer = 0 To NumberOfExercises - 1
            ' Up to 1001 attempts per exercise to find an ordered pair not already used; (3, 5)
            ' and (5, 3) count as different pairs.
            For duplicateCounter As Integer = 0 To 1000
                valueOne = MyMath.Utilities.GetDistributedRandomInteger(lowest, highest, Distribution, distributedRanges)
                valueTwo = MyMath.Utilities.GetDistributedRandomInteger(lowest, highest, Distribution, distributedRanges)
                ' For the first exercise this loop is skipped and duplicate keeps its initial
                ' False. For later exercises, each non-matching earlier set resets duplicate to
                ' False, and a match exits with True.
                For checkCounter As Integer = 0 To valuecounter - 1
                    If valueOne = ValueSets(checkCounter).IValue1 And valueTwo = ValueSets(checkCounter).IValue2 Then
                        duplicate = True
                        Exit For
                    End If
                    duplicate = False
                Next
                If duplicate = True Then
                    ' On the last attempt a repeat is accepted, so each exercise always gets
                    ' exactly one value set. With a range of 1 to 3 there are 9 ordered pairs, so
                    ' asking for 12 exercises forces in 3 repeats and DuplicateCount ends at 3.
                    If duplicateCounter = 1000 Then
                        Dim newValueSet As New ComparingNumbersValueSet
                        newValueSet.IValue1 = valueOne
                        newValueSet.IValue2 = valueTwo
                        ValueSets.Add(newValueSet)
                        DuplicateCount += 1
                    End If
                Else
                    Dim newValueSet As New ComparingNumbersValueSet
                    newValueSet.IValue1 = valueOne
                    newValueSet.IValue2 = valueTwo
                    ValueSets.Add(newValueSet)
                    Exit For
                End If
            Next
        Next
        ' Flags the repeats for display only when at least one was forced in.
        If DuplicateCount > 0 Then ShowDuplicates = True
    End Sub

    Private Sub SetDecimalPlaces()
        Dim decimalPlaces As Integer()
        Dim decimalDecimals As Decimal
        Dim counter As Integer

        decimalPlaces = MyMath.Utilities.GetDecimalPlaces(Decimals, 100)

        For Each valueSet As ComparingNumbersValueSet In ValueSets
            ' Each value draws its own entry from the decimal-place table, so the two numbers of
            ' one pair can have different decimal places. An IValue1 of 1234 with a count of 2
            ' becomes 1234 × 0.01 = 12.34.
            counter = decimalPlaces(MyMath.Utilities.GetDecimalCounter)
            decimalDecimals = CDec(Math.Pow(0.1, counter))
            valueSet.DValue1 = valueSet.IValue1 * decimalDecimals

            counter = decimalPlaces(MyMath.Utilities.GetDecimalCounter)
            decimalDecimals = CDec(Math.Pow(0.1, counter))
            valueSet.DValue2 = valueSet.IValue2 * decimalDecimals
        Next
    End Sub

    Private Sub SetComparison()
        ' Runs last in both GenerateNewData and ExerciseSetUpdate, after every pair's decimal
        ' values have been set.
        For Each valueSet As ComparingNumbersValueSet In ValueSets
            valueSet.CompareValues()
        Next
    End Sub
#End Region

    ''' <summary>
    ''' Exercises are rebuilt from scratch. ExerciseIndex records each exercise's position, which
    ''' EditItem later uses to address the answer bank.
    ''' </summary>
    Public Overrides Sub CreateExercises()
        Items.Clear()
        Dim exercise As ComparingNumbersExercise

        For exerCounter As Integer = 0 To ValueSets.Count - 1
            exercise = New ComparingNumbersExercise(ValueSets(exerCounter))
            exercise.ExerciseIndex = exerCounter
            Items.Add(exercise)
        Next
    End Sub

    Public Overrides Sub Shuffle()
        Dim tempValueSets As New TCollection(Of ComparingNumbersValueSet)
        Dim tempExercises As New Items.ItemCollection
        ' A permutation of 0 to Count-1. The same location indexes both lists, so each exercise
        ' moves together with its own value set; this assumes Items holds as many entries as
        ' ValueSets, as CreateExercises leaves it.
        Dim locations As TCollection(Of Integer) = MyMath.Utilities.GetScrambledIntegers(ValueSets.Count)

        For counter As Integer = 0 To ValueSets.Count - 1
            tempValueSets.Add(CType(ValueSets(locations(counter)).Clone, ComparingNumbersValueSet))
            tempExercises.Add(CType(Items(locations(counter)).Clone, Items.Exercise))
        Next

        ' Both lists are emptied and then refilled from the clones, so the original objects are no
        ' longer referenced.
        ValueSets.Clear()
        Items.Clear()

        For Each exercise As ComparingNumbersValueSet In tempValueSets
            ValueSets.Add(CType(exercise.Clone, ComparingNumbersValueSet))
        Next

        For Each exercise As Items.Exercise In tempExercises
            Items.Add(CType(exercise.Clone, Items.Exercise))
            ' Point the copy back at its reordered value set, so edits and updates reach ValueSets.
            CType(Items(Items.Count - 1), ComparingNumbersExercise).ValueSet = ValueSets(Items.Count - 1)
        Next
    End Sub

#Region "XmlUtilities"
    ''' <summary>
    ''' Writes the class element with its General properties and base content, then a ValueSets
    ''' child holding each value set's own XML in list order.
    ''' </summary>
    Public Overrides Function WriteElement(ByVal writer As System.Xml.XmlTextWriter) As System.Xml.XmlTextWriter
        If writer Is Nothing Then Throw New System.ArgumentNullException("writer")
        writer.WriteStartElement(Me.ElementName, "http://www.worksheets.example")
        writer = XmlUtilities.WriteProperties(writer, Me, "General")
        writer = MyBase.WriteElement(writer)

        writer.WriteStartElement("ValueSets", "http://www.worksheets.example")
        For Each valueSet As ComparingNumbersValueSet In ValueSets
            writer = valueSet.WriteXml(writer)
        Next
        writer.WriteEndElement()
        writer.WriteEndElement()
        Return writer
    End Function

    ''' <summary>
    ''' Options carry only the settings; no value sets are written.
    ''' </summary>
    Public Overrides Function WriteOptions(ByVal writer As System.Xml.XmlTextWriter) As System.Xml.XmlTextWriter
        If writer Is Nothing Then Throw New System.ArgumentNullException("writer")
        writer = XmlUtilities.WriteProperties(writer, Me, "General")
        writer = MyBase.WriteOptions(writer)
        Return writer
    End Function

    Public Overrides Sub ReadElement(ByVal iterator As System.Xml.XPath.XPathNodeIterator)
        If iterator Is Nothing Then Exit Sub
        XmlUtilities.ReadProperties(iterator, Me, "General")
        MyBase.ReadElement(iterator)

        Dim parent As Xml.XPath.XPathNodeIterator
        Dim children As Xml.XPath.XPathNodeIterator

        ' Finds the first ValueSets element at or below the current node; the True argument lets
        ' the current node itself match.
        parent = iterator.Current.SelectDescendants("ValueSets", "http://www.worksheets.example", True)
        parent.MoveNext()

        children = parent.Current.SelectChildren(Xml.XPath.XPathNodeType.Element)
        If children.Count > 0 Then
            Dim valueSet As ComparingNumbersValueSet
            ' Each child element's own child elements are passed to a new value set to read. The
            ' result is appended without clearing ValueSets first.
            Do While children.MoveNext
                parent = children.Current.SelectChildren(Xml.XPath.XPathNodeType.Element)
                valueSet = New ComparingNumbersValueSet
                valueSet.ReadXml(parent)
                ValueSets.Add(valueSet)
            Loop
        End If
    End Sub

    Public Overrides Sub ReadOptions(ByVal iterator As System.Xml.XPath.XPathNodeIterator)
        If iterator Is Nothing Then Exit Sub
        XmlUtilities.ReadProperties(iterator, Me, "General")
        MyBase.ReadOptions(iterator)
    End Sub
#End Region

    ''' <summary>
    ''' Returns True only when the item is a ComparingNumbersExercise whose Edit reports success.
    ''' The answer bank entry at that exercise's ExerciseIndex is then replaced with its new
    ''' formatted solution.
    ''' </summary>
    Public Overrides Function EditItem(ByVal item As Items.Item) As Boolean
        If item Is Nothing Then Return False
        If item.ItemType <> Enumerations.ItemTypeEnumeration.Exercise Then Return False
        Dim exercise As ComparingNumbersExercise = TryCast(item, ComparingNumbersExercise)
        If exercise Is Nothing Then Return False
        If exercise.Edit Then
            AnswerBank.ChangeAnswerBank(exercise.ExerciseIndex, exercise.AcquireFormattedSolution)
            Return True
        End If
        Return False
    End Function

    Public Overrides Function Clone() As Object
        Dim newItem As ComparingNumbers = CType(Me.MemberwiseClone, ComparingNumbers)
        ' MemberwiseClone alone would leave the copy pointing at the same ValueSets list, so the
        ' list is cloned and assigned before the base class finishes the copy.
        newItem._valueSets = CType(Me.ValueSets.Clone, TCollection(Of ComparingNumbersValueSet))
        Return CType(MyBase.Clone(newItem), ComparingNumbers)
    End Function
End Class
