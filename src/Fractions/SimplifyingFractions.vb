' Generates, stores and saves a set of exercises in which the student simplifies fractions.
' GenerateNewData fills the private Fractions list from the property settings. CreateExercises
' wraps each fraction in a SimplifyingFractionsExercise whose index matches its list position.
' CreateStructure and RefreshStructure then lay out the exercises with shared fonts and aligned
' answer lines. When a document is opened, ReadElement rebuilds Fractions from the saved XML and
' SetupAfterOpen turns it back into exercises, so the exercises are rebuilt from Fractions and not
' read directly.
Imports ZallaLor.MathResourceStudio5.Enumerations
Imports System.Collections
Imports System.ComponentModel
Imports ZallaLor.MathResourceStudio5.MyMath.Utilities
Imports VisualHint.SmartPropertyGrid
Imports ZallaLor.MathResourceStudio5.MyCollections
Imports ZallaLor.MathResourceStudio5.Items
Imports E = ZallaLor.MathResourceStudio5.Fractions.SimplifyingFractionsExercise

Namespace Fractions

Public Class SimplifyingFractions
    Inherits DocData.ExerciseSet


    ''' <summary>
    ''' Holds the source data, one fraction per exercise in exercise order. GenerateNewData and
    ''' ReadElement fill it, CreateExercises reads it, and Clone gives each copy its own deep-copied
    ''' list.
    ''' </summary>
    Private Fractions As New ZallaLor.MathResourceStudio5.MyCollections.TCollection(Of Fraction)

#Region " Design/Generate Properties "

    ''' <summary>
    ''' GetSelectedFractionFormats reads this value as bit flags: 1 is proper, 2 is improper and 4
    ''' is improper with no remainder, so 3 means proper plus improper.
    ''' </summary>
    Private _include As FractionFormatEnumerations = FractionFormatEnumerations.Proper
    <Browsable(True)> _
    <PropertyValueDisplayedAs("Proper Fractions", "Improper Fractions", "Improper Fractions - No Remainder")> _
    Public Property FractionFormatOptions() As FractionFormatEnumerations
        Get
            Return _include
        End Get
        Set(ByVal Value As FractionFormatEnumerations)
            _include = Value
        End Set
    End Property


    ''' <summary>
    ''' Pipe-separated list of the allowed denominators, passed unchanged to GetRandomIntegerArray
    ''' when data is generated.
    ''' </summary>
    Private _denominators As String = "3|4|5|6|8"
    <Browsable(True)> _
    <TypeConverter(GetType(Properties.TypeConverters.ConverterGeneric))> _
    <Editor(GetType(Properties.Editors.EditorDenominators), GetType(Drawing.Design.UITypeEditor))> _
    Public Property Denominators() As String
        Get
            Return _denominators
        End Get
        Set(ByVal Value As String)
            _denominators = Value
        End Set
    End Property

    ''' <summary>
    ''' When True, the numerator and denominator of each generated fraction are both scaled by a
    ''' common multiple, so the fraction is not already in lowest terms.
    ''' </summary>
    Private _equivalentFractions As Boolean = True
    <Browsable(True)> _
    <PropertyValueDisplayedAs("", "")> _
    Public Property EquivalentFractions() As Boolean
        Get
            Return _equivalentFractions
        End Get
        Set(ByVal Value As Boolean)
            _equivalentFractions = Value
        End Set
    End Property

    ''' <summary>
    ''' Upper bound, inclusive, for the whole-number part of improper fractions and for the
    ''' equivalence multiple.
    ''' </summary>
    Private _rangeHigh As Integer = 9
    <Browsable(True)> _
    <PropertyValidator(GetType(PropertyValidatorMinMax), 1, 99)> _
    Public Property RangeHigh() As Integer
        Get
            Return _rangeHigh
        End Get
        Set(ByVal Value As Integer)
            _rangeHigh = Value
        End Set
    End Property

    ''' <summary>
    ''' Lower bound for the same draws, though GenerateNewData raises the multiple's lower bound to
    ''' 2 when this is 1.
    ''' </summary>
    Private _rangeLow As Integer = 1
    <Browsable(True)> _
    <PropertyValidator(GetType(PropertyValidatorMinMax), 1, 99)> _
    Public Property RangeLow() As Integer
        Get
            Return _rangeLow
        End Get
        Set(ByVal Value As Integer)
            _rangeLow = Value
        End Set
    End Property
    ''' <summary>
    ''' Builds the property grid page between the base class's initial and final properties. The
    ''' answer-line option is tagged DocumentRefresh, and every option that changes the generated
    ''' data is tagged ExerciseSetGenerate.
    ''' </summary>
    Public Overrides Sub GetProperties(ByVal propGrid As PropertyGrid)
        If propGrid Is Nothing Then Throw New ArgumentNullException("propGrid")
        Dim property1 As PropertyEnumerator = Nothing
        Dim property2 As PropertyEnumerator = Nothing
        property1 = GetInitialProperties(propGrid)
        property2 = propGrid.AppendProperty(property1, 2, "Answer Lines", Me, "AnswerLine", "")
        property2.Property.Feel = propGrid.GetRegisteredFeel("checkbox")
        property2.Property.Value.Look = New PropertyCheckboxLook
        property2.Property.Tag = PropertyTagEnumeration.DocumentRefresh
        property2.Property.Comment = "Determines whether an answer line is provided for each exercise."
        property2 = propGrid.AppendProperty(property1, 2, "Fraction Formats", Me, "FractionFormatOptions", "")
        property2.Property.Feel = propGrid.GetRegisteredFeel("checkbox")
        property2.Property.Value.Look = New PropertyCheckboxLook
        ' Makes the row tall enough to show one checkbox for each displayed format value.
        property2.Property.HeightMultiplier = property2.Property.Value.GetDisplayedValues.Length
        property2.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate
        property2.Property.Comment = "Sets optional fraction formats. NOTE: If no fraction formats are selected, the activity will default to proper fractions."
        property2 = propGrid.AppendProperty(property1, 1, "Denominators", Me, "Denominators", "")
        property2.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate
        property2.Property.Comment = "Sets the possible denominator values."
        property2 = propGrid.AppendProperty(property1, 2, "Equivalent Fractions", Me, "EquivalentFractions", "")
        property2.Property.Feel = propGrid.GetRegisteredFeel("checkbox")
        property2.Property.Value.Look = New PropertyCheckboxLook
        property2.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate
        property2.Property.Comment = "Determines whether equivalent fractions are generated based on the selected denominators."
        property2 = propGrid.AppendSubCategory(property1, 1, "Whole Number Values")

        Dim p As PropertyEnumerator = Nothing
        p = propGrid.AppendProperty(property2, 1, "Range High", Me, "RangeHigh", "")
        p.Property.Comment = "Sets the high end of the value range. Valid values: 1 to 99."
        p.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate
        p = propGrid.AppendProperty(property2, 1, "Range Low", Me, "RangeLow", "")
        p.Property.Comment = "Sets the low end of the value range. Valid values: 1 to 99."
        p.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate
        GetFinalProperties(propGrid)
    End Sub

#End Region

    ''' <summary>
    ''' Turns on the answer bank that EditItem updates by exercise index.
    ''' </summary>
    Public Sub New()
        MyBase.New()
        MyBase.ElementName = "Fractions.SimplifyingFractions"
        MyBase.Name = "Simplifying Fractions"
        MyBase.Instructions.Text = "Simplify the fractions."
        MyBase.HasAnswerBank = True
    End Sub
    ''' <summary>
    ''' The order matters: first new data, then exercises built from that data, then their layout
    ''' structure, and only then the base class step.
    ''' </summary>
    Public Overrides Sub ExerciseSetGenerate()
        GenerateNewData()
        CreateExercises()
        CreateStructure()
        MyBase.ExerciseSetGenerate()
    End Sub
    ''' <summary>
    ''' Recomputes each existing exercise's solution without changing its fraction.
    ''' </summary>
    Public Overrides Sub ExerciseSetUpdate()
        CalculateSolutions()
        MyBase.ExerciseSetUpdate()
    End Sub
    ''' <summary>
    ''' Rebuilds the exercises from the Fractions loaded by ReadElement, then creates and formats
    ''' their layout before the base setup runs.
    ''' </summary>
    Public Overrides Sub SetupAfterOpen(ByVal width As Integer)
        Me.CreateExercises()
        CreateStructure()
        RefreshStructure()
        MyBase.SetupAfterOpen(width)
    End Sub
    Public Overrides Sub Refresh()
        MyBase.Refresh()
        RefreshStructure()
    End Sub
    ''' <summary>
    ''' Draws NumberOfExercises fractions into Fractions. Each draw picks a format, a denominator
    ''' from the pool built from Denominators and a numerator, may scale both by a multiple, and
    ''' then applies the format. Each exercise gets up to 1001 attempts to avoid a duplicate. After
    ''' that a duplicate is kept and counted.
    ''' </summary>
    Public Overrides Sub GenerateNewData()
        Dim denominatorArray As Int32()
        Dim denominatorCounter As Integer
        Dim duplicate As Boolean
        Dim tempFraction As Fraction
        Dim format As String
        Dim multiple As Integer
        Dim numerator As Integer
        Dim whole As Integer
        Dim counter As Integer
        Dim i As Integer
        Dim j As Integer
        Dim k As Integer
        Dim l As Integer
        Dim al As New ArrayList()
        al = GetSelectedFractionFormats()
        format = String.Empty
        denominatorArray = MyMath.Utilities.GetRandomIntegerArray(Denominators, 200)
        i = RangeLow
        j = RangeHigh
        i = MyMath.Utilities.CheckMinValue(i, j)
        Me.Fractions.Clear()
        DuplicateCount = 0
        For k = 0 To NumberOfExercises - 1
            counter = 0
            ' The attempts run with counter from 0 through 1000. Only a unique fraction leaves the
            ' loop early.
            Do
                Dim rf As Integer = MyMath.Utilities.GetRandomInteger(0, al.Count)
                format = al.Item(rf).ToString
                denominatorCounter = denominatorArray(MyMath.Utilities.GetRandomCounter200)
                numerator = MyRandom.Next(1, denominatorCounter)
                ' Example: 3/4 with a multiple of 3 becomes 9/12, which simplifies back to 3/4.
                If (EquivalentFractions = True) Then
                    Dim ii As Integer = i
                    ' Sets the multiple to at least 2, because a multiple of 1 would leave the
                    ' fraction unscaled.
                    If ii < 2 Then ii = 2
                    multiple = MyRandom.Next(ii, j + 1)
                    numerator = numerator * multiple
                    denominatorCounter = denominatorCounter * multiple
                End If
                ' These strings must match the ones added in GetSelectedFractionFormats. For
                ' improper, 9/12 with a whole of 2 becomes 33/12. For improperNoRemainder the
                ' drawn numerator is discarded, so a whole of 2 over 12 gives 24/12, which
                ' simplifies to a whole number.
                Select Case format
                    Case "proper"
                    Case "improper"
                        whole = MyRandom.Next(i, j + 1)
                        numerator = denominatorCounter * whole + numerator
                    Case "improperNoRemainder"
                        whole = MyRandom.Next(i, j + 1)
                        numerator = denominatorCounter * whole
                End Select
                tempFraction = New Fraction(numerator, denominatorCounter, 0) ' fraction values of whole = 0 to bypass proper/improper formats as creating in an improper fraction prior to simplifying
                ' Compares the new fraction with the k entries already added; the list holds
                ' exactly k items here because each outer pass adds one. For k = 0 the loop does
                ' not run, and duplicate keeps its False default.
                For l = 0 To k - 1
                    If tempFraction = Me.Fractions(l) Then
                        duplicate = True
                        Exit For
                    Else
                        duplicate = False
                    End If
                Next
                If duplicate = False Then
                    Me.Fractions.Add(tempFraction)
                    Exit Do
                Else
                    ' On the last attempt the duplicate is accepted so that every exercise still
                    ' gets a fraction. Counter then passes 1000 and the loop ends.
                    If counter = 1000 Then
                        Me.Fractions.Add(tempFraction)
                        MyBase.DuplicateCount += 1
                    End If
                End If
                counter += 1
            Loop While counter <= 1000
        Next
        If MyBase.DuplicateCount > 0 Then
            MyBase.ShowDuplicates = True
        End If


    End Sub
    ''' <summary>
    ''' Decodes FractionFormatOptions bit by bit into the format names that GenerateNewData picks
    ''' from. For example, 5 is 1 + 4 and gives proper and improperNoRemainder. A value that matches
    ''' no case, such as 0, falls back to proper alone, so the list is never empty.
    ''' </summary>
    Private Function GetSelectedFractionFormats() As ArrayList
        Dim al As New ArrayList()
        Dim i As Integer = CType(Me.FractionFormatOptions, Integer)

        Select Case i
            Case 1, 3, 5, 7
                al.Add("proper")
        End Select

        Select Case i
            Case 2, 3, 6, 7
                al.Add("improper")
        End Select

        Select Case i
            Case 4, 5, 6, 7
                al.Add("improperNoRemainder")
        End Select
        If al.Count = 0 Then al.Add("proper") 'reset
        Return al

    End Function
    ''' <summary>
    ''' Replaces Items with one exercise per fraction, in list order. ExerciseIndex is the
    ''' answer-bank position that EditItem uses.
    ''' </summary>
    Public Sub CreateExercises()

        Dim i As Integer
        Dim tmpEx As SimplifyingFractionsExercise

        Me.Items.Clear()
        For i = 0 To Me.Fractions.Count - 1
            tmpEx = New SimplifyingFractionsExercise(Me.Fractions(i))
            tmpEx.CalculateSolution()
            tmpEx.ExerciseIndex = i
            Me.Items.Add(tmpEx)
        Next

    End Sub
    Private Sub CreateStructure()
        For Each exer As Items.Exercise In Me.Items
            exer.CreateStructure()
        Next
    End Sub
    Private Sub CalculateSolutions()
        For Each exer As Items.Exercise In Me.Items
            exer.CalculateSolution()
        Next
    End Sub
    ''' <summary>
    ''' Applies fonts and numbering, then aligns the answer lines, and measures each exercise last
    ''' so its dimensions include the final label widths and line visibility. The smaller font is 70
    ''' percent of the main size, so 20 pt gives 14 pt, and it is disposed after the pass.
    ''' </summary>
    Private Sub RefreshStructure()
        Dim exer As SimplifyingFractionsExercise
        Dim fullFont As Font = Appearance.MyFont
        Dim sizeDiff As Single = CSng(fullFont.Size * 0.7)
        Dim partialFont As New Font(fullFont.FontFamily, sizeDiff, fullFont.Style)

        For Each exer In Me.Items
            exer.RefreshStructureFormat(fullFont, partialFont, Appearance.MyColor, Appearance.MyKeyColor)
            exer.RefreshExerciseNumber(Numbering.MyFont, Numbering.MyColor)
        Next
        SetAnswerLines()
        For Each exer In Me.Items
            exer.CalculateDimensions()
        Next
        partialFont.Dispose()
    End Sub
    ''' <summary>
    ''' Gives every answer line the widest label width found, so the lines align across exercises.
    ''' Line visibility follows AnswerLine.
    ''' </summary>
    Private Sub SetAnswerLines()
        Dim i As Integer
        Dim exer As Items.Exercise
        Dim visible As Boolean = Me.AnswerLine
        Dim maxLabelWidth As Integer

        For Each exer In Me.Items
            i = exer.AcquireAnswerLabelWidth()
            If i > maxLabelWidth Then maxLabelWidth = i
        Next

        For Each exer In Me.Items
            exer.AnswerLineWidth = maxLabelWidth
            exer.SetAnswerLineVisibility(visible)
        Next
    End Sub

#Region "XML Routines"
    ''' <summary>
    ''' Writes the set element, its General properties and the base data, then an Exercises element
    ''' holding each exercise's XML. The two closing calls end Exercises first and then the set
    ''' element.
    ''' </summary>
    Public Overrides Function WriteElement(writer As System.Xml.XmlTextWriter) As System.Xml.XmlTextWriter
        If writer Is Nothing Then Throw New ArgumentNullException("writer")
        writer.WriteStartElement(ElementName, "http://www.zallalor.com")
        writer = XmlUtilities.WriteProperties(writer, Me, "General")
        writer = MyBase.WriteElement(writer)
        writer.WriteStartElement("Exercises", "http://www.zallalor.com")
        For Each exer As E In Me.Items
            writer = exer.WriteXml(writer)
        Next
        writer.WriteEndElement()
        'end structure
        writer.WriteEndElement()
        'end element
        Return writer
    End Function


    ''' <summary>
    ''' Writes only the options. An InvalidOperationException goes to Exceptions.Handle, and the
    ''' writer is returned as it stands.
    ''' </summary>
    Public Overrides Function WriteOptions(writer As System.Xml.XmlTextWriter) As System.Xml.XmlTextWriter
        Try
            If writer Is Nothing Then Throw New ArgumentNullException("writer")
            writer = XmlUtilities.WriteProperties(writer, Me, "General")
            writer = MyBase.WriteOptions(writer)
            Return writer
        Catch ex As InvalidOperationException
            Exceptions.Handle(ex)
            Return writer
        End Try


    End Function

    ''' <summary>
    ''' Rebuilds Fractions from the saved Exercises element so that SetupAfterOpen can turn them
    ''' into exercises. Each grandchild element's attributes are read by position, not by name, in
    ''' the order whole number, numerator, denominator.
    ''' </summary>
    Public Overrides Sub ReadElement(iterator As System.Xml.XPath.XPathNodeIterator)
        If iterator IsNot Nothing Then
            XmlUtilities.ReadProperties(iterator, Me, "General")
            MyBase.ReadElement(iterator)
            Dim iterator1 As System.Xml.XPath.XPathNodeIterator = iterator.Current.SelectDescendants("Exercises", "http://www.zallalor.com", True)
            iterator1.MoveNext()
            iterator1 = iterator1.Current.SelectChildren(Xml.XPath.XPathNodeType.Element)
            If iterator1.Count > 0 Then
                Do While iterator1.MoveNext
                    Dim iterator2 As System.Xml.XPath.XPathNodeIterator = iterator1.Current.SelectChildren(Xml.XPath.XPathNodeType.Element)
                    While iterator2.MoveNext
                        iterator2.Current.MoveToFirstAttribute()
                        '"wholeNumber"
                        Dim wholeNumber As Integer = MyMath.Utilities.IntegerStringToInvariantInteger(iterator2.Current.Value)
                        iterator2.Current.MoveToNextAttribute()
                        '"numerator"
                        Dim numerator As Integer = MyMath.Utilities.IntegerStringToInvariantInteger(iterator2.Current.Value)
                        iterator2.Current.MoveToNextAttribute()
                        '"denominator"
                        Dim denominator As Integer = MyMath.Utilities.IntegerStringToInvariantInteger(iterator2.Current.Value)
                        ' Creates a fraction object with a numerator over a denominator.
                        Dim f As New Fraction(numerator, denominator, wholeNumber)
                        Me.Fractions.Add(f)
                        ' Moves back from the attribute to its element so that iterator2 can
                        ' advance to the next sibling.
                        iterator2.Current.MoveToParent()
                    End While
                Loop
            End If
        End If
    End Sub

    Public Overrides Sub ReadOptions(iterator As System.Xml.XPath.XPathNodeIterator)
        If iterator IsNot Nothing Then
            XmlUtilities.ReadProperties(iterator, Me, "General")
            MyBase.ReadOptions(iterator)
        End If
    End Sub
#End Region

    ''' <summary>
    ''' Handles only exercise items of this type. After a confirmed edit, the answer bank entry at
    ''' the exercise's index gets the new solution text. Returns True only when an edit was applied.
    ''' </summary>
    Public Overrides Function EditItem(item As Items.Item) As Boolean
        If item IsNot Nothing Then
            If item.ItemType = ItemTypeEnumeration.Exercise Then
                Dim exer As SimplifyingFractionsExercise = TryCast(item, SimplifyingFractionsExercise)
                If exer IsNot Nothing Then
                    If exer.Edit = True Then
                        MyBase.AnswerBank.ChangeAnswerBank(exer.ExerciseIndex, exer.Solution.ToString)
                        Return True
                    Else
                        Return False
                    End If
                End If
            End If
        End If
        Return False
    End Function

    ''' <summary>
    ''' MemberwiseClone shares references, so Fractions is replaced with a list of cloned fractions,
    ''' which keeps the copy's data separate before the base class clones its own state.
    ''' </summary>
    Public Overrides Function Clone() As Object
        Dim [set] As SimplifyingFractions = CType(Me.MemberwiseClone(), SimplifyingFractions)
        Dim newCollection As New TCollection(Of Fraction)
        For Each frac As Fraction In Me.Fractions
            newCollection.Add(CType(frac.Clone, Fraction))
        Next
        [set].Fractions = newCollection
        [set] = CType(MyBase.Clone([set]), SimplifyingFractions)
        Return [set]
    End Function

End Class
End Namespace
