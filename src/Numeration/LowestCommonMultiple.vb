' Holds the settings and value sets for a worksheet of lowest-common-multiple exercises, and keeps
' them in step with the exercise items shown on the page. GenerateNewData fills ValueSets with
' random pairs of numbers, SetSolutions computes each pair's multiples, CreateExercises wraps each
' value set in an exercise item, and CreateStructure, RefreshStructure and
' AdjustQuestionsToFitColumnWidth build the layout. Range and distribution changes go through full
' regeneration, while a change to the number of multiples only recomputes solutions. ValueSets and
' Items are kept index-aligned, which Shuffle, the answer bank and XML persistence rely on.
Imports ZallaLor.MathResourceStudio5.MyCollections
Imports ZallaLor.MathResourceStudio5.Enumerations
Imports ZallaLor.MathResourceStudio5.MyMath
Imports ZallaLor.MathResourceStudio5.Items
Imports System.ComponentModel
Imports System.Xml
Imports VisualHint.SmartPropertyGrid

Namespace Numeration
Public Class LowestCommonMultiple
    Inherits DocData.ExerciseSet

#Region " Declarations "

    ''' <summary>
    ''' Source data for the exercises: each entry becomes the exercise with the same index, and only
    ''' this collection is written to and read from XML.
    ''' </summary>
    Private _valueSets As New TCollection(Of LowestCommonMultipleValueSet)()
    Public ReadOnly Property ValueSets() As TCollection(Of LowestCommonMultipleValueSet)
        Get
            Return _valueSets
        End Get
    End Property
#End Region

#Region " Properties "

    ''' <summary>
    ''' Defaults to the text "Auto" rather than a number; the attached type converter supplies the
    ''' choices shown in the grid.
    ''' </summary>
    Private _exercisesPerRow As String = "Auto"
    <Browsable(True), TypeConverter(GetType(Properties.TypeConverters.ConverterQuestionsPerRowLimited4))> _
    Public Overrides Property ExercisesPerRow() As String
        Get
            Return _exercisesPerRow
        End Get
        Set(ByVal Value As String)
            _exercisesPerRow = Value
        End Set
    End Property

    ''' <summary>
    ''' Accepted range is 2 to 999; nothing here makes it greater than or equal to RangeLow, so
    ''' GenerateNewData corrects the pair before use.
    ''' </summary>
    Private _rangeHigh As Int32 = 12
    <Browsable(True), PropertyValidator(GetType(PropertyValidatorMinMax), 2, 999)> _
    Public Property RangeHigh() As Int32
        Get
            Return _rangeHigh
        End Get
        Set(ByVal Value As Int32)
            _rangeHigh = Value
        End Set
    End Property

    Private _rangeLow As Int32 = 2
    <Browsable(True), PropertyValidator(GetType(PropertyValidatorMinMax), 2, 999)> _
    Public Property RangeLow() As Int32
        Get
            Return _rangeLow
        End Get
        Set(ByVal Value As Int32)
            _rangeLow = Value
        End Set
    End Property

    ''' <summary>
    ''' Chooses how GetDistributedRandomInteger spreads picks across the range; the grid labels the
    ''' two choices Normal and Balanced.
    ''' </summary>
    Private _distribution As DistributionEnumeration = DistributionEnumeration.Balanced
    <Browsable(True), PropertyValueDisplayedAs("Normal", "Balanced")> _
    Public Property Distribution() As DistributionEnumeration
        Get
            Return _distribution
        End Get
        Set(ByVal Value As DistributionEnumeration)
            _distribution = Value
        End Set
    End Property

    ''' <summary>
    ''' Limited to 1 to 20 in the grid; it is copied into every value set by SetSolutions rather
    ''' than used during generation.
    ''' </summary>
    Private _numberOfMultiples As Int32 = 12
    <Browsable(True), PropertyValidator(GetType(PropertyValidatorMinMax), 1, 20)> _
    Public Property NumberOfMultiples() As Int32
        Get
            Return _numberOfMultiples
        End Get
        Set(ByVal Value As Int32)
            _numberOfMultiples = Value
        End Set
    End Property
#End Region

#Region " New "

    ''' <summary>
    ''' ElementName also names the root XML element written by WriteElement.
    ''' </summary>
    Public Sub New()
        Me.ElementName = "Numeration.LowestCommonMultiple"

        Me.Name = "Lowest Common Multiple"
        Me.Instructions.Text = "Find the lowest common multiple."

        HasAnswerBank = True
    End Sub

#End Region

#Region " Microsoft Methods "

    ''' <summary>
    ''' Builds this set's page in the property grid between the shared properties from
    ''' GetInitialProperties and GetFinalProperties; each property's Tag decides whether an edit
    ''' regenerates the numbers, only updates solutions, or only refreshes the document.
    ''' </summary>
    Public Overrides Sub GetProperties(ByVal propGrid As VisualHint.SmartPropertyGrid.PropertyGrid)
        'Load properties into grid
        If propGrid Is Nothing Then Throw New ArgumentNullException("propGrid")

        'Declarations
        Dim eInit As VisualHint.SmartPropertyGrid.PropertyEnumerator = Nothing
        Dim e As VisualHint.SmartPropertyGrid.PropertyEnumerator = Nothing
        ' Formatted with the current culture's "N0" format so the hint matches the validator
        ' limits, for example "2 to 999".
        Dim rangeText As String = (2).ToString("N0", System.Globalization.CultureInfo.CurrentCulture) & " to " & (999).ToString("N0", System.Globalization.CultureInfo.CurrentCulture)

        eInit = GetInitialProperties(propGrid)

        'Answer Lines
        e = propGrid.AppendProperty(eInit, 2, "Answer Lines", Me, "AnswerLine", "")
        e.Property.Feel = propGrid.GetRegisteredFeel("checkbox")
        e.Property.Value.Look = New VisualHint.SmartPropertyGrid.PropertyCheckboxLook
        e.Property.Tag = PropertyTagEnumeration.DocumentRefresh
        e.Property.Comment = "Determines whether an answer line is provided for each exercise."

        'Range High
        e = propGrid.AppendProperty(eInit, 1, "Range High", Me, "RangeHigh", "")
        e.Property.Comment = "Sets the high end of the value range. Valid values: " & rangeText
        e.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate

        'Range Low
        e = propGrid.AppendProperty(eInit, 1, "Range Low", Me, "RangeLow", "")
        e.Property.Comment = "Sets the low end of the value range. Valid values: " & rangeText
        e.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate

        'Distribution
        e = propGrid.AppendProperty(eInit, 3, "Distribution", Me, "Distribution", "")
        e.Property.Feel = propGrid.GetRegisteredFeel("radiobutton")
        e.Property.Value.Look = New VisualHint.SmartPropertyGrid.PropertyRadioButtonLook
        ' Sizes the row to the number of radio-button choices (two here, Normal and Balanced) so
        ' every option is visible.
        e.Property.HeightMultiplier = e.Property.Value.GetDisplayedValues().Length
        e.Property.Comment = "Determines whether numbers have a normal or balanced distribution of values across the selected range."
        e.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate

        'Number of Multiples
        e = propGrid.AppendProperty(eInit, 4, "Number of Multiples", Me, "NumberOfMultiples", "")
        e.Property.Feel = propGrid.GetRegisteredFeel("editupdown")
        ' Tagged for update rather than generation so changing the count keeps the same number
        ' pairs and only recomputes their multiples.
        e.Property.Tag = PropertyTagEnumeration.ExerciseSetUpdate
        e.Property.Comment = "Determines the maximum number of multiples to list for each number. Valid values: 1 to 20"

        GetFinalProperties(propGrid)
    End Sub

    ''' <summary>
    ''' Order matters: solutions need the new value sets, exercises wrap those value sets, and
    ''' structure needs the exercises.
    ''' </summary>
    Public Overrides Sub ExerciseSetGenerate()
        GenerateNewData()
        SetSolutions()
        CreateExercises()
        CreateStructure()
        MyBase.ExerciseSetGenerate()
    End Sub

    ''' <summary>
    ''' Runs after ReadElement has loaded ValueSets, so saved numbers are kept; solutions are
    ''' recomputed from them rather than read from the file.
    ''' </summary>
    Public Overrides Sub SetupAfterOpen(ByVal width As Integer)

        SetSolutions()
        CreateExercises()
        CreateStructure()
        RefreshStructure()
        MyBase.SetupAfterOpen(width)
    End Sub

    Public Overrides Sub Refresh()
        'Called whenever the whole document refresh
        'Call other Sub procedures called during refresh
        MyBase.Refresh()
        RefreshStructure()
    End Sub

    ''' <summary>
    ''' Recomputes multiples for the existing pairs without drawing new numbers.
    ''' </summary>
    Public Overrides Sub ExerciseSetUpdate()
        SetSolutions()
        MyBase.ExerciseSetUpdate()
    End Sub

#End Region

#Region " Generate New Data "

    ''' <summary>
    ''' For each exercise it draws pairs until one is accepted. A pair with equal values is rejected
    ''' up to 200 times, after which equal pairs are allowed. A distinct, non-duplicate pair is
    ''' added at once; at the 1000th counter value a duplicate is added anyway and counted. For
    ''' example, with RangeLow 2 and RangeHigh 3 only (2,3) and (3,2) differ, so a third exercise
    ''' ends up with a counted duplicate.
    ''' </summary>
    Public Overrides Sub GenerateNewData()
        'Populate new valueSets (no duplicates)
        'Distinguish between 2 random numbers in case they are equal

        'Declarations
        Dim counter As Int32
        Dim attempts As Int32
        Dim lowValue As Int32 = RangeLow
        Dim highValue As Int32 = RangeHigh
        Dim ranges As TCollection(Of DigitRange)
        Dim valueSet As LowestCommonMultipleValueSet

        'Make sure min value is not higher than max value
        lowValue = Utilities.CheckMinValue(lowValue, highValue)

        'Create value ranges
        ranges = Utilities.SetRanges(lowValue, highValue)

        'Clear previous values
        ValueSets.Clear()
        DuplicateCount = 0

        'Generate value sets
        For count As Integer = 0 To NumberOfExercises - 1
            ' Both counters restart per exercise, so a crowded range for one exercise does not
            ' shorten the search for the next.
            attempts = 0
            counter = 0

            Do
                'Create new valueset
                valueSet = New LowestCommonMultipleValueSet

                'Set values
                valueSet.Value1 = Utilities.GetDistributedRandomInteger(lowValue, highValue, Distribution, ranges)
                valueSet.Value2 = Utilities.GetDistributedRandomInteger(lowValue, highValue, Distribution, ranges)

                'Avoid pairs of equal values
                If valueSet.Value1 = valueSet.Value2 AndAlso attempts < 200 Then
                    attempts += 1
                Else
                    ' Accepting the first pair that is not already present keeps the set free of
                    ' repeats whenever the range allows it.
                    If IsDuplicate(valueSet) = False Then
                        ValueSets.Add(valueSet)
                        Exit Do
                    ElseIf counter = 1000 Then
                        'No more values available
                        ValueSets.Add(valueSet)
                        DuplicateCount += 1
                    End If
                End If
                ' Once counter passes 1000 the loop ends; a forced duplicate is added at 1000, and
                ' the increment to 1001 then ends the loop.
                counter += 1
            Loop Until counter > 1000
        Next

        ' Flags the set so the shortage of distinct pairs can be reported.
        If DuplicateCount > 0 Then ShowDuplicates = True
    End Sub

    ''' <summary>
    ''' Compares position by position, so (4,6) and (6,4) count as different pairs.
    ''' </summary>
    Private Function IsDuplicate(ByVal valueSet As LowestCommonMultipleValueSet) As Boolean
        'Check for duplicate value
        'Only 2 values are compared since differences in number of multiples are the same

        'Declarations
        Dim count As Int32

        For count = 0 To ValueSets.Count - 1
            ' Only the two values are compared because every value set gets the same
            ' NumberOfMultiples from SetSolutions.
            If ValueSets(count).Value1 = valueSet.Value1 And ValueSets(count).Value2 = valueSet.Value2 Then
                Return True
            End If
        Next

        'If here, then there is no duplicate
        Return False
    End Function

    ''' <summary>
    ''' Pushes the current NumberOfMultiples into each value set before it recalculates, so every
    ''' solution uses the same count.
    ''' </summary>
    Private Sub SetSolutions()
        'Set Multiples
        For Each valueSet As LowestCommonMultipleValueSet In ValueSets
            valueSet.NumberOfMultiples = NumberOfMultiples
            valueSet.CalculateSolution()
        Next
    End Sub


#End Region

#Region " Create Exercises "

    ''' <summary>
    ''' Discards all existing items and builds one exercise per value set in the same order, so item
    ''' n always wraps value set n.
    ''' </summary>
    Public Overloads Sub CreateExercises()

        'Declarations
        Dim exercise As LowestCommonMultipleExercise

        Items.Clear()

        'Create new exercises
        For count As Int32 = 0 To ValueSets.Count - 1
            exercise = New LowestCommonMultipleExercise(ValueSets(count))
            ' ExerciseIndex is the key used for the exercise's answer bank entry, as in EditItem.
            exercise.ExerciseIndex = count
            Items.Add(exercise)
        Next
    End Sub

    Public Sub CreateStructure()

        For Each exercise As Exercise In Items
            exercise.CreateStructure()
        Next
    End Sub

    ''' <summary>
    ''' Uses one alignment factor for all exercises so numbers line up across the set; dimensions
    ''' are calculated in a second pass after every exercise has its new fonts and colours.
    ''' </summary>
    Public Sub RefreshStructure()
        'Structure was created at time of creation
        'Recreate affected formats and update dimensions
        'Also need to recalculate the number format of the labels

        'Declarations
        Dim currencyAlignmentFactor As Int32

        'Acquire appropriate number alignment factor
        currencyAlignmentFactor = AcquireCurrencyAlignmentFactor()

        'Set values
        For Each exercise As LowestCommonMultipleExercise In Items
            exercise.CurrencyAlignmentFactor = currencyAlignmentFactor
            exercise.RefreshStructureFormat(Appearance.MyFont, Appearance.MyColor, Appearance.MyKeyColor)
            exercise.RefreshExerciseNumber(Numbering.MyFont, Numbering.MyColor)
        Next

        'Calculate dimensions
        For Each exercise As LowestCommonMultipleExercise In Items
            ' Sizes come from the formats set in the previous loop, so this must not run before
            ' it.
            exercise.CalculateDimensions()
        Next
    End Sub

#End Region

#Region " Adjust Dimensions "

    ''' <summary>
    ''' Takes the widest values, multiples and solution parts over all exercises so every exercise
    ''' uses the same columns, then gives the remaining width to the multiples line. For example,
    ''' with columnWidth 400, widest values 60 and widest solution 50, a single column leaves 400 -
    ''' 60 - 50 - 4 - 30 = 256, and more than one column leaves 246.
    ''' </summary>
    Public Overrides Sub AdjustQuestionsToFitColumnWidth(ByVal columnWidth As Int32, ByVal numberOfItemColumns As Integer)
        'Adjust the width of all exercises to fill the width of the columns

        'Declarations
        Dim innerLineWidth As Int32
        Dim maxMultiplesWidth As Int32
        Dim maxSolutionWidth As Int32
        Dim maxValuesWidth As Int32

        'Acquire the maximum value widths
        For Each exercise As LowestCommonMultipleExercise In Items
            If exercise.MaxValuesWidth > maxValuesWidth Then
                maxValuesWidth = exercise.MaxValuesWidth
            End If

            If exercise.MaxMultiplesWidth > maxMultiplesWidth Then
                maxMultiplesWidth = exercise.MaxMultiplesWidth
            End If

            If exercise.MaxSolutionWidth > maxSolutionWidth Then
                maxSolutionWidth = exercise.MaxSolutionWidth
            End If
        Next

        'Acquire maximum inner line width
        'Subtract 4 from columnWidth to give space to separate lines from expression
        If numberOfItemColumns > 1 Then
            'Subtract 10 to give space to separate columns
            innerLineWidth = columnWidth - maxValuesWidth - maxSolutionWidth - 4 - 30 - 10
        Else
            innerLineWidth = columnWidth - maxValuesWidth - maxSolutionWidth - 4 - 30
        End If

        'Set max value width and recalculate dimensions
        For Each exercise As LowestCommonMultipleExercise In Items
            ' Every exercise is given the shared maxima before it recalculates, so the solution
            ' columns align down the page.
            exercise.MaxValuesWidth = maxValuesWidth
            exercise.MaxSolutionWidth = maxSolutionWidth
            exercise.ReCalculateDimensions(innerLineWidth)
        Next

        'Create expanded lines
        For Each exercise As LowestCommonMultipleExercise In Items
            ' Expanded lines are built only after every exercise has its final dimensions.
            exercise.CreateExpandedLines()
        Next

        'Set answer lines (width accounts for change solution and equals sign)
        SetAnswerLines()

    End Sub

    ''' <summary>
    ''' Makes every answer line as wide as the widest answer label in the set, and shows or hides
    ''' the lines together according to AnswerLine; with no items the width stays 0.
    ''' </summary>
    Public Overloads Sub SetAnswerLines()

        'Declarations
        Dim answerLabelWidth As Int32
        Dim maxAnswerLabelWidth As Int32
        Dim answerExercise As Exercise

        'Acquire the maximum change solution label width
        For Each exercise As Exercise In Items
            answerLabelWidth = exercise.AcquireAnswerLabelWidth()

            If answerLabelWidth > maxAnswerLabelWidth Then
                maxAnswerLabelWidth = answerLabelWidth
            End If
        Next

        'Set width and visibility
        For Each exercise As Exercise In Items
            answerExercise = exercise
            ' All lines get the same width so the answers line up in a column.
            answerExercise.AnswerLineWidth = maxAnswerLabelWidth
            answerExercise.SetAnswerLineVisibility(AnswerLine)
        Next
    End Sub

#End Region

#Region " Shuffle "

    ''' <summary>
    ''' Reorders value sets and items by the same scrambled index list so each item stays paired
    ''' with its value set, then rebuilds the layout for the new order.
    ''' </summary>
    Public Overrides Sub Shuffle()
        'Shuffle both value sets and items

        'Declarations
        Dim number As Int32
        Dim indices As TCollection(Of Int32)
        Dim shuffledValueSets As New TCollection(Of LowestCommonMultipleValueSet)
        Dim shuffledItems As New ItemCollection

        ' The same index list drives both collections below, which is what keeps the item and
        ' value set at each position matched.
        indices = Utilities.GetScrambledIntegers(ValueSets.Count)

        For count As Integer = 0 To ValueSets.Count - 1
            number = indices(count)
            ' Clones are taken before the originals are cleared so the shuffled copies do not
            ' depend on the collections being emptied.
            shuffledValueSets.Add(CType(ValueSets(number).Clone(), LowestCommonMultipleValueSet))
            shuffledItems.Add(CType(Me.Items(number).Clone(), Exercise))
        Next

        'Clear original values
        ValueSets.Clear()
        Me.Items.Clear()

        'Add scrambled values to originals
        For Each valueSet As LowestCommonMultipleValueSet In shuffledValueSets
            ValueSets.Add(CType(valueSet.Clone(), LowestCommonMultipleValueSet))
        Next

        'Add scrambled items to originals
        For Each exercise As Exercise In shuffledItems
            Me.Items.Add(CType(exercise.Clone(), Exercise))
        Next

        ' Exercises are rebuilt on the shuffled value sets so that each shares its value set.
        ' Each keeps its old index, the key of its own answer bank entry.
        CreateExercises()
        Me.KeepExerciseIndexes(shuffledItems)
        CreateStructure()
        RefreshStructure()
    End Sub
#End Region

#Region " XML "

    ''' <summary>
    ''' Writes one element named after ElementName containing the "General" properties, the base
    ''' class content and a ValueSets element with one child per value set in collection order;
    ''' ReadElement expects this layout.
    ''' </summary>
    Public Overrides Function WriteElement(ByVal writer As System.Xml.XmlTextWriter) As System.Xml.XmlTextWriter
        If writer Is Nothing Then Throw New ArgumentNullException("writer")

        Dim xmlNamespace As String = "http://www.worksheet-publisher.example"

        writer.WriteStartElement(Me.ElementName, xmlNamespace)

        'Write properties
        writer = XmlUtilities.WriteProperties(writer, Me, "General")

        'Base
        writer = MyBase.WriteElement(writer)

        'Write valueSets
        writer.WriteStartElement("ValueSets", xmlNamespace)

        For Each valueSet As LowestCommonMultipleValueSet In ValueSets
            writer = valueSet.WriteXml(writer)
        Next

        ' The first call closes ValueSets and the second closes the root element opened above.
        writer.WriteEndElement()
        writer.WriteEndElement()
        Return writer
    End Function

    ''' <summary>
    ''' Writes only the settings, with no value sets, so options can be saved apart from the
    ''' generated numbers.
    ''' </summary>
    Public Overrides Function WriteOptions(ByVal writer As System.Xml.XmlTextWriter) As System.Xml.XmlTextWriter
        If writer Is Nothing Then Throw New ArgumentNullException("writer")

        'Write properties
        writer = XmlUtilities.WriteProperties(writer, Me, "General")

        'Overridden
        writer = MyBase.WriteOptions(writer)

        Return writer
    End Function

    ''' <summary>
    ''' Reads settings and base data, then rebuilds ValueSets from the first ValueSets element found
    ''' below the current node; solutions and exercises are rebuilt later by SetupAfterOpen.
    ''' </summary>
    Public Overrides Sub ReadElement(ByVal iterator As System.Xml.XPath.XPathNodeIterator)
        If iterator Is Nothing Then Exit Sub

        'Load properties
        XmlUtilities.ReadProperties(iterator, Me, "General")

        'Read base
        MyBase.ReadElement(iterator)

        'Declarations
        Dim sets As System.Xml.XPath.XPathNodeIterator
        Dim setType As System.Xml.XPath.XPathNodeIterator
        Dim tempValueSet As LowestCommonMultipleValueSet

        'Get valuesSets node
        sets = iterator.Current.SelectDescendants("ValueSets", "http://www.worksheet-publisher.example", True)

        ' Moves onto the first ValueSets match so its element children can be selected.
        sets.MoveNext()
        sets = sets.Current.SelectChildren(System.Xml.XPath.XPathNodeType.Element)

        ' Each child element is one value set, appended in document order so index positions match
        ' those that were written.
        If sets.Count > 0 Then
            'Get valueSets
            Do While sets.MoveNext
                'Get each valueSet
                tempValueSet = New LowestCommonMultipleValueSet
                setType = sets.Current.SelectChildren(System.Xml.XPath.XPathNodeType.Element)
                tempValueSet.ReadXml(setType)

                'Add valueSet to collection
                ValueSets.Add(tempValueSet)
            Loop
        End If
    End Sub

    ''' <summary>
    ''' Counterpart of WriteOptions: restores settings only and leaves ValueSets unchanged.
    ''' </summary>
    Public Overrides Sub ReadOptions(ByVal iterator As System.Xml.XPath.XPathNodeIterator)
        If iterator Is Nothing Then Exit Sub

        'Load properties
        XmlUtilities.ReadProperties(iterator, Me, "General")

        'Overridden
        MyBase.ReadOptions(iterator)
    End Sub

#End Region

    ''' <summary>
    ''' Returns True only when the item is one of this set's exercises and its edit dialog reports
    ''' that changes were applied; the answer bank entry is then refreshed from the edited solution
    ''' under the exercise's ExerciseIndex.
    ''' </summary>
    Public Overrides Function EditItem(ByVal item As Item) As Boolean
        'Called when user choose to view edit window on selected item

        'Declarations
        Dim exercise As LowestCommonMultipleExercise

        If item Is Nothing Then Return False
        If item.ItemType <> ItemTypeEnumeration.Exercise Then Return False

        exercise = TryCast(item, LowestCommonMultipleExercise)
        If exercise Is Nothing Then Return False

        If exercise.Edit() = True Then
            'Adjust answer bank solution if changes were applied
            AnswerBank.ChangeAnswerBank(exercise.ExerciseIndex, exercise.AcquireFormattedSolution())
            Return True
        End If
        Return False
    End Function

    ''' <summary>
    ''' MemberwiseClone would leave the copy sharing _valueSets with this instance, so the
    ''' collection is replaced with its own clone before the copy is passed to the Clone(obj)
    ''' overload.
    ''' </summary>
    Public Overrides Function Clone() As Object
        'Create a deep copy of an object
        Dim obj As LowestCommonMultiple = CType(Me.MemberwiseClone(), LowestCommonMultiple)

        'Copy ValueSets
        obj._valueSets = CType(ValueSets.Clone(), TCollection(Of LowestCommonMultipleValueSet))

        obj = CType(Clone(obj), LowestCommonMultiple)
        Return obj
    End Function

End Class
End Namespace
