' Builds a set of root exercises. GenerateNewData draws a value and a root from 2 to 6 for each
' exercise into ValueSets, taking the roots from the bit flags in Roots. SetSolutions has each
' value set compute its rounded solution, and CreateExercises wraps each value set in a
' RootsExercise whose index is its position. CreateStructure and RefreshStructure then lay out and
' format those exercises from the set's appearance and numbering settings. ValueSets is the state
' every step shares: it is written to and read from XML, cloned and reordered by Shuffle, and
' SetupAfterOpen rebuilds the exercises from it.
Imports ZallaLor.MathResourceStudio5.Items
Imports ZallaLor.MathResourceStudio5.DocData
Imports ZallaLor.MathResourceStudio5.MyMath
Imports ZallaLor.MathResourceStudio5.Enumerations
Imports ZallaLor.MathResourceStudio5.MyCollections
Imports VisualHint.SmartPropertyGrid

Public Class Roots
    Inherits ExerciseSet

#Region "Private Variables"

    ''' <summary>
    ''' Holds one value and root per exercise, and CreateExercises builds each exercise from the
    ''' entry at the same position, so the order here is the exercise order.
    ''' </summary>
    Private _valueSets As New TCollection(Of RootsValueSet)

    ''' <summary>
    ''' GetSelectedRootsArray reads this as bit flags, with one bit per root from 2 to 6.
    ''' </summary>
    Private _roots As RootTypeEnumerations = RootTypeEnumerations.Two
    ''' <summary>
    ''' Range ends default to 1 and 999, and GenerateNewData passes RangeLow through CheckMinValue
    ''' against RangeHigh before drawing.
    ''' </summary>
    Private _rangeHigh As Integer = 999
    Private _rangeLow As Integer = 1
    Private _distribution As DistributionEnumeration = DistributionEnumeration.Balanced
    ''' <summary>
    ''' When True, GenerateNewData draws values with GetNonFractionalRootValue for the chosen root
    ''' instead of from the plain distributed range.
    ''' </summary>
    Private _nonFractional As Boolean = True
    ''' <summary>
    ''' SetSolutions hands this number of decimal places to each value set before its solution is
    ''' calculated.
    ''' </summary>
    Private _roundAnswersTo As Integer = 3

#End Region

#Region "Public Properties"

    Public ReadOnly Property ValueSets() As TCollection(Of RootsValueSet)
        Get
            Return _valueSets
        End Get
    End Property

    <PropertyValueDisplayedAs("2 - Square", "3 - Cube", "4", "5", "6")>
    <System.ComponentModel.Browsable(True)>
    Public Property Roots() As RootTypeEnumerations
        Get
            Return _roots
        End Get
        Set(ByVal Value As RootTypeEnumerations)
            _roots = Value
        End Set
    End Property

    ''' <summary>
    ''' The setter stores any value, and the 0 to 999999 bound comes only from the validator
    ''' attribute the property grid applies.
    ''' </summary>
    <PropertyValidator(GetType(PropertyValidatorMinMax), New Object() {0, 999999})>
    <System.ComponentModel.Browsable(True)>
    Public Property RangeHigh() As Integer
        Get
            Return _rangeHigh
        End Get
        Set(ByVal Value As Integer)
            _rangeHigh = Value
        End Set
    End Property

    <PropertyValidator(GetType(PropertyValidatorMinMax), New Object() {0, 999999})>
    <System.ComponentModel.Browsable(True)>
    Public Property RangeLow() As Integer
        Get
            Return _rangeLow
        End Get
        Set(ByVal Value As Integer)
            _rangeLow = Value
        End Set
    End Property

    <PropertyValueDisplayedAs("Normal", "Balanced")>
    <System.ComponentModel.Browsable(True)>
    Public Property Distribution() As DistributionEnumeration
        Get
            Return _distribution
        End Get
        Set(ByVal Value As DistributionEnumeration)
            _distribution = Value
        End Set
    End Property

    <System.ComponentModel.Browsable(True), PropertyValueDisplayedAs("", "")>
    Public Property NonFractional() As Boolean
        Get
            Return _nonFractional
        End Get
        Set(ByVal Value As Boolean)
            _nonFractional = Value
        End Set
    End Property

    ''' <summary>
    ''' The grid validator bounds this to 0 to 12, and the setter does not recalculate, so solutions
    ''' change only when SetSolutions runs again.
    ''' </summary>
    <PropertyValidator(GetType(PropertyValidatorMinMax), New Object() {0, 12})>
    <System.ComponentModel.Browsable(True)>
    Public Property RoundAnswersTo() As Integer
        Get
            Return _roundAnswersTo
        End Get
        Set(ByVal Value As Integer)
            _roundAnswersTo = Value
        End Set
    End Property

#End Region

#Region "Public Methods"

    ''' <summary>
    ''' Set-specific entries go between the shared leading and trailing entries. Each Tag marks the
    ''' rebuild an edit needs: RoundAnswersTo alone is tagged ExerciseSetUpdate, whose override
    ''' reruns only SetSolutions, and the value options are tagged ExerciseSetGenerate.
    ''' </summary>
    Public Overrides Sub GetProperties(ByVal propGrid As VisualHint.SmartPropertyGrid.PropertyGrid)
        If propGrid Is Nothing Then Throw New ArgumentNullException("propGrid")

        Dim itemEnumerator As PropertyEnumerator = Nothing
        Dim itemProperty As PropertyEnumerator = Nothing

        itemEnumerator = GetInitialProperties(propGrid)

        itemProperty = propGrid.AppendProperty(itemEnumerator, 2, "Answer Lines", Me, "AnswerLine", "")
        itemProperty.Property.Feel = propGrid.GetRegisteredFeel("checkbox")
        itemProperty.Property.Value.Look = New PropertyCheckboxLook
        itemProperty.Property.Tag = PropertyTagEnumeration.DocumentRefresh
        itemProperty.Property.Comment = "Determines whether an answer line is provided for each exercise."

        itemProperty = propGrid.AppendProperty(itemEnumerator, 2, "Roots", Me, "Roots", "")
        itemProperty.Property.Feel = propGrid.GetRegisteredFeel("checkbox")
        itemProperty.Property.Value.Look = New PropertyCheckboxLook
        ' The entry's height is multiplied by its number of displayed values, one per root choice
        ' in the display attribute.
        itemProperty.Property.HeightMultiplier = itemProperty.Property.Value.GetDisplayedValues().Length
        itemProperty.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate
        itemProperty.Property.Comment = "Sets the root values to find. NOTE: If no roots are selected, the activity will default to the square root."

        ' This uses the current culture's digit grouping, for example "0 to 999,999" under English
        ' (United States), and both range comments share it.
        Dim validRange As String = 0.ToString("N0", System.Globalization.CultureInfo.CurrentCulture) & " to " & 999999.ToString("N0", System.Globalization.CultureInfo.CurrentCulture)

        itemProperty = propGrid.AppendProperty(itemEnumerator, 1, "Range High", Me, "RangeHigh", "")
        itemProperty.Property.Comment = "Sets the high end of the value range. Valid values: " & validRange
        itemProperty.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate

        itemProperty = propGrid.AppendProperty(itemEnumerator, 1, "Range Low", Me, "RangeLow", "")
        itemProperty.Property.Comment = "Sets the low end of the value range. Valid values: " & validRange
        itemProperty.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate

        itemProperty = propGrid.AppendProperty(itemEnumerator, 3, "Distribution", Me, "Distribution", "")
        itemProperty.Property.Feel = propGrid.GetRegisteredFeel("radiobutton")
        itemProperty.Property.Value.Look = New PropertyRadioButtonLook
        itemProperty.Property.HeightMultiplier = itemProperty.Property.Value.GetDisplayedValues().Length
        itemProperty.Property.Comment = "Determines whether numbers have a normal or balanced distribution of values across the selected range."
        itemProperty.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate

        itemProperty = propGrid.AppendProperty(itemEnumerator, 2, "Non Fractional Solutions", Me, "NonFractional", "")
        itemProperty.Property.Feel = propGrid.GetRegisteredFeel("checkbox")
        itemProperty.Property.Value.Look = New PropertyCheckboxLook
        itemProperty.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate
        itemProperty.Property.Comment = "Sets whether questions will resolve to decimal values."

        itemProperty = propGrid.AppendProperty(itemEnumerator, 1, "Round Answers To", Me, "RoundAnswersTo", "")
        itemProperty.Property.Tag = PropertyTagEnumeration.ExerciseSetUpdate
        itemProperty.Property.Comment = "Determines the maximum number of decimal places solution values should be rounded to. Valid values are 0 to 12."

        GetFinalProperties(propGrid)
    End Sub

    ''' <summary>
    ''' EditItem writes edited solutions into the answer bank enabled here.
    ''' </summary>
    Public Sub New()
        ElementName = "Roots"
        Name = "Roots"
        Instructions.Text = "Calculate the root of each value."
        HasAnswerBank = True
    End Sub

    ''' <summary>
    ''' The order matters: solutions need the fresh value sets, exercises are created from value
    ''' sets whose solutions are set, and each exercise's structure needs the exercise.
    ''' </summary>
    Public Overrides Sub ExerciseSetGenerate()
        GenerateNewData()
        SetSolutions()
        CreateExercises()
        CreateStructure()
        MyBase.ExerciseSetGenerate()
    End Sub

    ''' <summary>
    ''' The value sets already in ValueSets are used and no new ones are drawn; solutions are
    ''' recalculated with the stored rounding, and the exercises are rebuilt and formatted before
    ''' the base setup.
    ''' </summary>
    Public Overrides Sub SetupAfterOpen(ByVal width As Integer)
        SetSolutions()
        CreateExercises()
        CreateStructure()
        RefreshStructure()

        MyBase.SetupAfterOpen(width)
    End Sub

    Public Overrides Sub Refresh()
        MyBase.Refresh()
        RefreshStructure()
    End Sub

    ''' <summary>
    ''' Only solutions are recalculated, so values and exercise order stay as they are.
    ''' </summary>
    Public Overrides Sub ExerciseSetUpdate()
        SetSolutions()
        MyBase.ExerciseSetUpdate()
    End Sub

    ''' <summary>
    ''' Each try picks a random root from the selected roots and a value in the range, and a pair
    ''' that repeats an earlier set's value and root is retried. If the 1001st try is still a
    ''' duplicate it is kept anyway and counted in DuplicateCount, so each exercise gets exactly one
    ''' entry.
    ''' </summary>
    Public Overrides Sub GenerateNewData()
        Dim i As Integer
        Dim ranges As TCollection(Of DigitRange)
        Dim duplicate As Boolean
        Dim value As Integer
        Dim rootChoice As Integer
        Dim genRoot As Integer
        Dim minValue As Integer = RangeLow
        Dim maxValue As Integer = RangeHigh
        Dim rootArray As New ArrayList
        rootArray = GetSelectedRootsArray()

        If rootArray.Count = 0 Then Exit Sub

        Dim attempts As Integer
        Dim checkDuplicates As Integer
        Dim valueSet As RootsValueSet

        ' The sub-ranges for the distribution are built once here and reused for every draw.
        minValue = CheckMinValue(minValue, maxValue)
        ranges = SetRanges(minValue, maxValue)

        ' Clearing the sets and resetting the count makes each call replace the data instead of
        ' adding to it.
        ValueSets.Clear()
        DuplicateCount = 0

        For i = 0 To (NumberOfExercises - 1)
            attempts = 0

            Do
                rootChoice = GetRandomInteger(0, rootArray.Count)
                genRoot = CInt(rootArray.Item(rootChoice))

                If NonFractional = False Then
                    value = GetDistributedRandomInteger(minValue, maxValue, Distribution, ranges)
                Else
                    value = GetNonFractionalRootValue(minValue, maxValue, Distribution, ranges, genRoot)
                End If

                ' Pairs are compared, not values alone: if set 0 holds 64 with root 2, a new draw
                ' of 64 with root 3 is accepted. For the first exercise this loop never runs, and
                ' duplicate keeps its default False.
                For checkDuplicates = 0 To (i - 1)
                    If value = ValueSets.Item(checkDuplicates).NumericValue And _
                    genRoot = ValueSets.Item(checkDuplicates).Root Then
                        duplicate = True
                        Exit For
                    Else
                        duplicate = False
                    End If
                Next

                If duplicate = False Then
                    valueSet = New RootsValueSet()
                    valueSet.NumericValue = value
                    valueSet.Root = genRoot
                    ValueSets.Add(valueSet)
                    Exit Do
                Else
                    ' On the last permitted try the duplicate is added and counted, then attempts
                    ' passes 1000 and the loop ends.
                    If attempts = 1000 Then
                        valueSet = New RootsValueSet()
                        valueSet.NumericValue = value
                        valueSet.Root = genRoot
                        ValueSets.Add(valueSet)
                        DuplicateCount = DuplicateCount + 1
                    End If
                End If

                attempts = attempts + 1
            Loop Until attempts > 1000
        Next i

        ' This is set only when at least one duplicate was kept; a zero count leaves
        ' ShowDuplicates unchanged.
        If DuplicateCount > 0 Then
            ShowDuplicates = True
        End If
    End Sub

    Private Function GetSelectedRootsArray() As ArrayList
        Dim selectedValue As Integer
        Dim rootsArray As New ArrayList

        ' Each bit of Roots selects one root. A value with none of the bits 1 to 16 set, such as 0
        ' or 32, matches no case.
        selectedValue = CInt(Roots)

        ' For example, a Roots value of 13 (1 + 4 + 8) falls in the first, third and fourth lists,
        ' which gives roots 2, 4 and 5 in that order.
        Select Case selectedValue
            Case 1, 3, 5, 7, 9, 11, 13, 15, 17, 19, 21, 23, 25, 27, 29, 31
                rootsArray.Add(2)
        End Select

        Select Case selectedValue
            Case 2, 3, 6, 7, 10, 11, 14, 15, 18, 19, 22, 23, 26, 27, 30, 31
                rootsArray.Add(3)
        End Select

        Select Case selectedValue
            Case 4, 5, 6, 7, 12, 13, 14, 15, 20, 21, 22, 23, 28, 29, 30, 31
                rootsArray.Add(4)
        End Select

        Select Case selectedValue
            Case 8, 9, 10, 11, 12, 13, 14, 15, 24, 25, 26, 27, 28, 29, 30, 31
                rootsArray.Add(5)
        End Select

        Select Case selectedValue
            Case 16, 17, 18, 19, 20, 21, 22, 23, 24, 25, 26, 27, 28, 29, 30, 31
                rootsArray.Add(6)
        End Select

        ' When no flag is set, the list falls back to the square root, so the random pick always
        ' has a root to choose from.
        If rootsArray.Count = 0 Then
            rootsArray.Add(2)
        End If

        Return rootsArray
    End Function

    ''' <summary>
    ''' Every value set gets the current RoundAnswersTo before CalculateSolution, so calling this
    ''' again after a rounding change recomputes all solutions from the stored values.
    ''' </summary>
    Private Sub SetSolutions()
        Dim valueSet As RootsValueSet

        For Each valueSet In ValueSets
            valueSet.RoundSolutionTo = RoundAnswersTo
            valueSet.CalculateSolution()
        Next
    End Sub

    ''' <summary>
    ''' ExerciseIndex is the exercise's position in ValueSets, and EditItem uses the same index to
    ''' pick the exercise's answer bank entry.
    ''' </summary>
    Public Sub CreateExercises()
        Dim i As Integer
        Dim exercise As RootsExercise

        Me.Items.Clear()

        For i = 0 To (ValueSets.Count - 1)
            exercise = New RootsExercise(ValueSets.Item(i))
            exercise.ExerciseIndex = i
            Me.Items.Add(exercise)
        Next
    End Sub

    Public Sub CreateStructure()
        Dim exerciseItem As Exercise

        For Each exerciseItem In Me.Items
            exerciseItem.CreateStructure()
        Next
    End Sub

    Public Sub RefreshStructure()
        Dim exercise As RootsExercise

        ' Each item is read as a RootsExercise, which holds when CreateExercises filled Items; an
        ' item of any other type would fail this cast.
        For Each exercise In Me.Items
            exercise.RefreshStructureFormat(Appearance.MyFont, Appearance.MyColor, Appearance.MyKeyColor)
            exercise.RefreshExerciseNumber(Numbering.MyFont, Numbering.MyColor)
            exercise.CalculateDimensions()
            exercise.SetAnswerLineVisibility(AnswerLine)
        Next
    End Sub

    Public Overrides Sub Shuffle()
        Dim valueSet As RootsValueSet
        Dim scrambledValueSets As New TCollection(Of RootsValueSet)
        Dim exerciseCollection As New ItemCollection
        Dim scrambledIntegers As TCollection(Of Integer)
        Dim exerciseItem As Exercise
        Dim i As Integer

        ' The same scrambled position indexes both ValueSets and Items, so each value set stays
        ' paired with the exercise made from it while the order changes.
        scrambledIntegers = GetScrambledIntegers(ValueSets.Count)

        For i = 0 To (ValueSets.Count - 1)
            scrambledValueSets.Add(CType(ValueSets.Item(scrambledIntegers.Item(i)).Clone(), RootsValueSet))
            exerciseCollection.Add(CType(Me.Items.Item(scrambledIntegers.Item(i)).Clone(), Exercise))
        Next

        ValueSets.Clear()
        Me.Items.Clear()

        For Each valueSet In scrambledValueSets
            ValueSets.Add(CType(valueSet.Clone(), RootsValueSet))
        Next

        For Each exerciseItem In exerciseCollection
            Me.Items.Add(CType(exerciseItem.Clone(), Exercise))
        Next

        ' Exercises are rebuilt on the shuffled value sets so that each shares its value set.
        ' Each keeps its old index, the key of its own answer bank entry.
        CreateExercises()
        Me.KeepExerciseIndexes(exerciseCollection)
        CreateStructure()
        RefreshStructure()
    End Sub

    ''' <summary>
    ''' One element named by ElementName holds the General properties, then the base content, then a
    ''' ValueSets element with one child per value set in current order, which is the layout
    ''' ReadElement expects.
    ''' </summary>
    Public Overrides Function WriteElement(ByVal writer As System.Xml.XmlTextWriter) As System.Xml.XmlTextWriter
        If writer Is Nothing Then Throw New ArgumentNullException("writer")

        Dim valueSet As RootsValueSet

        writer.WriteStartElement(ElementName, "http://www.zallalor.com")
        writer = WriteProperties(writer, Me, "General")
        writer = MyBase.WriteElement(writer)

        writer.WriteStartElement("ValueSets", "http://www.zallalor.com")
        For Each valueSet In ValueSets
            writer = valueSet.WriteXml(writer)
        Next
        writer.WriteEndElement()

        writer.WriteEndElement()

        Return writer
    End Function

    Public Overrides Function WriteOptions(ByVal writer As System.Xml.XmlTextWriter) As System.Xml.XmlTextWriter
        If writer Is Nothing Then Throw New ArgumentNullException("writer")

        writer = WriteProperties(writer, Me, "General")
        writer = MyBase.WriteOptions(writer)

        Return writer
    End Function

    ''' <summary>
    ''' Reading mirrors WriteElement: General properties and base content first, then the first
    ''' ValueSets descendant, where the child elements of each child fill one new RootsValueSet
    ''' appended to ValueSets.
    ''' </summary>
    Public Overrides Sub ReadElement(ByVal iterator As System.Xml.XPath.XPathNodeIterator)
        If iterator Is Nothing Then
            Exit Sub
        End If

        Dim itemIt As System.Xml.XPath.XPathNodeIterator
        Dim exSetIterator As System.Xml.XPath.XPathNodeIterator
        Dim valueSet As RootsValueSet

        ReadProperties(iterator, Me, "General")
        MyBase.ReadElement(iterator)

        exSetIterator = iterator.Current.SelectDescendants("ValueSets", "http://www.zallalor.com", True)
        exSetIterator.MoveNext()
        exSetIterator = exSetIterator.Current.SelectChildren(System.Xml.XPath.XPathNodeType.Element)

        If exSetIterator.Count > 0 Then
            Do While exSetIterator.MoveNext()
                itemIt = exSetIterator.Current.SelectChildren(System.Xml.XPath.XPathNodeType.Element)
                valueSet = New RootsValueSet
                valueSet.ReadXml(itemIt)
                ValueSets.Add(valueSet)
            Loop
        End If
    End Sub

    Public Overrides Sub ReadOptions(ByVal iterator As System.Xml.XPath.XPathNodeIterator)
        If iterator Is Nothing Then Exit Sub
        ReadProperties(iterator, Me, "General")
        MyBase.ReadOptions(iterator)
    End Sub

    ''' <summary>
    ''' The result is True only when the exercise's own Edit reports a change, after its answer bank
    ''' entry takes the new formatted solution. Every other path ends without Return and so yields
    ''' the Boolean default, False.
    ''' </summary>
    Public Overrides Function EditItem(ByVal selectedItem As Item) As Boolean
        If selectedItem Is Nothing Then Return False
        If selectedItem.ItemType <> ItemTypeEnumeration.Exercise Then Return False

        Dim exercise As RootsExercise = TryCast(selectedItem, RootsExercise)

        If exercise Is Nothing Then Return False

        If exercise.Edit = True Then
            AnswerBank.ChangeAnswerBank(exercise.ExerciseIndex, exercise.AcquireFormattedSolution)
            Return True
        End If
    End Function

    ''' <summary>
    ''' MemberwiseClone leaves the copy pointing at this instance's collection, so that field is
    ''' replaced with the collection's Clone before the base class finishes the copy.
    ''' </summary>
    Public Overrides Function Clone() As Object
        Dim clona As Roots = CType(MyBase.MemberwiseClone(), Roots)

        clona._valueSets = CType(Me.ValueSets.Clone(), TCollection(Of RootsValueSet))

        clona = CType(MyBase.Clone(clona), Roots)

        Return clona
    End Function

#End Region

End Class
