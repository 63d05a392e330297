' Defines a "circle the numbers" exercise set: it generates one group of random numbers per
' exercise, turns each group into an exercise item, and saves and loads the groups as XML. The
' properties shown in the property grid control how many numbers each group has, their value
' range, how they are spread across the range, how many decimal places they use, whether a group
' mixes or matches place-value groupings, and what the learner must circle. GenerateNewData fills
' ValueSets. SetSolutions then pushes the current Task and Grouping into every set.
' CreateExercises builds one exercise per set, and CreateStructure and RefreshStructure build and
' lay out the exercises. Generate, open, update, shuffle and clone each run a different subset of
' these steps in this order.
Option Strict On
Option Explicit On
Imports ZallaLor.MathResourceStudio5.MyCollections
Imports ZallaLor.MathResourceStudio5.MyMath
Imports ZallaLor.MathResourceStudio5.MyMath.Utilities
Imports ZallaLor.MathResourceStudio5.Properties
Imports System.Globalization
Imports System.Xml
Imports System.Xml.XPath
Imports VisualHint.SmartPropertyGrid

Public Class CircleNumbers
    Inherits DocData.ExerciseSet

#Region " Declarations "

    ''' <summary>
    ''' One value set per exercise, in exercise order. CreateExercises builds the Items collection
    ''' from these sets, so the set at position n belongs to the exercise whose ExerciseIndex is n.
    ''' </summary>
    Private _valueSets As New TCollection(Of CircleNumbersValueSet)

    ''' <summary>
    ''' Numbers is kept as text because it may hold several counts separated by "|". AcquireNumbers
    ''' picks one of them at random for each exercise, so the default "4" gives every group four
    ''' numbers.
    ''' </summary>
    Private _numbers As String = CStr(4)
    Private _task As CircleNumbersEnumeration = CircleNumbersEnumeration.Smallest
    Private _grouping As CircleNumbersGroupingEnumeration = CircleNumbersGroupingEnumeration.Mixed
    ''' <summary>
    ''' The default range is 100 to 999. RangeLow is passed through CheckMinValue against RangeHigh
    ''' before any numbers are generated.
    ''' </summary>
    Private _rangeHigh As Integer = 999
    Private _rangeLow As Integer = 100
    Private _distribution As Enumerations.DistributionEnumeration = Enumerations.DistributionEnumeration.Balanced
    ''' <summary>
    ''' Decimals is kept as text and turned into a table of multipliers by
    ''' AcquireDecimalMultipliers. The default "0" is the whole-number setting.
    ''' </summary>
    Private _decimals As String = CStr(0)
    ''' <summary>
    ''' When true, SetDefaultInstructions replaces the instruction text with wording that matches
    ''' Task. When false, any custom instructions are left as they are.
    ''' </summary>
    Private _useDefaultInstructions As Boolean = True
#End Region

#Region " Properties "
    Public ReadOnly Property ValueSets() As TCollection(Of CircleNumbersValueSet)
        Get
            Return _valueSets
        End Get
    End Property

    ''' <summary>
    ''' The custom editor and converter let the grid edit this text value. Its format must remain a
    ''' "|"-separated list of integers, because AcquireNumbers passes each piece to CInt and fails
    ''' on anything else.
    ''' </summary>
    <System.ComponentModel.Editor(GetType(Editors.EditorAddends), GetType(Drawing.Design.UITypeEditor)), System.ComponentModel.Browsable(True), System.ComponentModel.TypeConverter(GetType(TypeConverters.ConverterGeneric))> _
    Public Property Numbers() As String
        Get
            Return _numbers
        End Get
        Set(ByVal Value As String)
            _numbers = Value
        End Set
    End Property

    <System.ComponentModel.Browsable(True)> _
    <PropertyValueDisplayedAs(New String() {"Circle Smallest", "Circle Biggest", "Circle Smallest and Biggest", "Circle Odd", "Circle Even"})> _
    Public Property Task() As CircleNumbersEnumeration
        Get
            Return _task
        End Get
        Set(ByVal Value As CircleNumbersEnumeration)
            _task = Value
        End Set
    End Property

    <PropertyValueDisplayedAs(New String() {"Mixed", "Matched"})> _
    <System.ComponentModel.Browsable(True)> _
    Public Property Grouping() As CircleNumbersGroupingEnumeration
        Get
            Return _grouping
        End Get
        Set(ByVal Value As CircleNumbersGroupingEnumeration)
            _grouping = Value
        End Set
    End Property

    ''' <summary>
    ''' The validator limits the value to plus or minus 9,999,999. GetProperties repeats the same
    ''' limits in the help text it shows for the range properties.
    ''' </summary>
    <PropertyValidator(GetType(PropertyValidatorMinMax), New Object() {-9999999, 9999999})> _
    <System.ComponentModel.Browsable(True)> _
    Public Property RangeHigh() As Integer
        Get
            Return _rangeHigh
        End Get
        Set(ByVal Value As Integer)
            _rangeHigh = Value
        End Set
    End Property

    <System.ComponentModel.Browsable(True)> _
    <PropertyValidator(GetType(PropertyValidatorMinMax), New Object() {-9999999, 9999999})> _
    Public Property RangeLow() As Integer
        Get
            Return _rangeLow
        End Get
        Set(ByVal Value As Integer)
            _rangeLow = Value
        End Set
    End Property

    <PropertyValueDisplayedAs(New String() {"Normal", "Balanced"})> _
    <System.ComponentModel.Browsable(True)> _
    Public Property Distribution() As Enumerations.DistributionEnumeration
        Get
            Return _distribution
        End Get
        Set(ByVal Value As Enumerations.DistributionEnumeration)
            _distribution = Value
        End Set
    End Property

    <System.ComponentModel.Editor(GetType(Editors.EditorDecimals), GetType(Drawing.Design.UITypeEditor))> _
    <System.ComponentModel.TypeConverter(GetType(TypeConverters.ConverterGeneric))> _
    <System.ComponentModel.Browsable(True)> _
    Public Property Decimals() As String
        Get
            Return _decimals
        End Get
        Set(ByVal Value As String)
            _decimals = Value
        End Set
    End Property

    <System.ComponentModel.Browsable(True)> _
    <PropertyValueDisplayedAs(New String() {"", ""})> _
    Public Property UseDefaultInstructions() As Boolean
        Get
            Return _useDefaultInstructions
        End Get
        Set(ByVal Value As Boolean)
            _useDefaultInstructions = Value
        End Set
    End Property
#End Region

#Region " Procedures "
    ''' <summary>
    ''' Adds this set's options to the property grid between the shared entries added by
    ''' GetInitialProperties and GetFinalProperties. Each entry's Tag names the kind of refresh a
    ''' change needs. Settings that only change wording, solutions or layout are tagged
    ''' ExerciseSetUpdate, while settings that change the generated values are tagged
    ''' ExerciseSetGenerate, so changing them produces new numbers.
    ''' </summary>
    Public Overrides Sub GetProperties(ByVal propGrid As PropertyGrid)
        If (propGrid Is Nothing) Then
            Throw New ArgumentNullException("propGrid")
        End If

        Dim enumerator As PropertyEnumerator = Nothing
        Dim prop As PropertyEnumerator = Nothing
        enumerator = GetInitialProperties(propGrid)

        'Add Default Setup
        prop = propGrid.AppendProperty(enumerator, 2, "Use Default Instructions", Me, "UseDefaultInstructions", "")
        ' The instructions flag is tagged DocumentRefresh rather than as a generate or update
        ' change, because it affects only the instruction text.
        prop.Property.Feel = propGrid.GetRegisteredFeel("checkbox")
        prop.Property.Value.Look = New PropertyCheckboxLook
        prop.Property.Tag = Enumerations.PropertyTagEnumeration.DocumentRefresh
        prop.Property.Comment = "Sets whether the default instructions are used in place of any custom instructions."

        'Add Task
        prop = propGrid.AppendProperty(enumerator, 3, "Task", Me, "Task", "")
        ' Task gets the ExerciseSetUpdate tag below. A new task only needs new solutions and new
        ' instruction wording, which ExerciseSetUpdate does without discarding the numbers already
        ' generated.
        prop.Property.Feel = propGrid.GetRegisteredFeel("radiobutton")
        prop.Property.Value.Look = New PropertyRadioButtonLook
        ' The row is made tall enough to show every option at once. Task declares five display
        ' strings, so its radio list is five rows high.
        prop.Property.HeightMultiplier = prop.Property.Value.GetDisplayedValues.Length
        prop.Property.Comment = "Sets the task for this activity."
        prop.Property.Tag = Enumerations.PropertyTagEnumeration.ExerciseSetUpdate

        'Add Numbers
        prop = propGrid.AppendProperty(enumerator, 1, "Numbers", Me, "Numbers", "")
        ' Changing the count of numbers per group invalidates every existing group, so this entry
        ' asks for a full regeneration.
        prop.Property.Tag = Enumerations.PropertyTagEnumeration.ExerciseSetGenerate
        prop.Property.Comment = "Sets the number of values in each column of numbers."

        'Add Grouping
        prop = propGrid.AppendProperty(enumerator, 3, "Grouping", Me, "Grouping", "")
        prop.Property.Feel = propGrid.GetRegisteredFeel("radiobutton")
        prop.Property.Value.Look = New PropertyRadioButtonLook
        prop.Property.HeightMultiplier = prop.Property.Value.GetDisplayedValues.Length
        prop.Property.Comment = "Sets the grouping format for the columns of numbers. The numbers in a matched column will be in the same place-value grouping. Numbers in a mixed column will be from any place-value grouping within the selected range."
        prop.Property.Tag = Enumerations.PropertyTagEnumeration.ExerciseSetGenerate

        'Add Orientation
        prop = propGrid.AppendProperty(enumerator, 3, "Orientation", Me, "Orientation", "")
        prop.Property.Feel = propGrid.GetRegisteredFeel("radiobutton")
        prop.Property.Value.Look = New PropertyRadioButtonLook
        prop.Property.HeightMultiplier = prop.Property.Value.GetDisplayedValues.Length
        ' Orientation is passed to RefreshStructureFormat, so a change here only needs the layout
        ' refreshed, not new values.
        prop.Property.Tag = Enumerations.PropertyTagEnumeration.ExerciseSetUpdate
        prop.Property.Comment = "Sets the exercise orientation."

        'Create Range String
        Dim rangeString As String = (-9999999).ToString("N0", CultureInfo.CurrentCulture) & " to " & (9999999).ToString("N0", CultureInfo.CurrentCulture)

        'Add Range High
        prop = propGrid.AppendProperty(enumerator, 1, "Range High", Me, "RangeHigh", "")
        ' The range text is formatted with the current culture's "N0" format, which gives
        ' "-9,999,999 to 9,999,999" under US English. It must stay in step with the
        ' PropertyValidator limits on RangeHigh and RangeLow.
        prop.Property.Comment = "Sets the high end of the value range. Valid values: " & rangeString
        prop.Property.Tag = Enumerations.PropertyTagEnumeration.ExerciseSetGenerate

        'Add Range low
        prop = propGrid.AppendProperty(enumerator, 1, "Range Low", Me, "RangeLow", "")
        prop.Property.Comment = "Sets the low end of the value range. Valid values: " & rangeString
        prop.Property.Tag = Enumerations.PropertyTagEnumeration.ExerciseSetGenerate

        'Add Distribution
        prop = propGrid.AppendProperty(enumerator, 3, "Distribution", Me, "Distribution", "")
        prop.Property.Feel = propGrid.GetRegisteredFeel("radiobutton")
        prop.Property.Value.Look = New PropertyRadioButtonLook
        prop.Property.HeightMultiplier = prop.Property.Value.GetDisplayedValues.Length
        prop.Property.Comment = "Determines whether numbers have a normal or balanced distribution of values across the selected range."
        prop.Property.Tag = Enumerations.PropertyTagEnumeration.ExerciseSetGenerate

        'Add Decimal Places
        prop = propGrid.AppendProperty(enumerator, 8001, "Decimals", Me, "Decimals", "")
        prop.Property.Tag = Enumerations.PropertyTagEnumeration.ExerciseSetGenerate
        prop.Property.Comment = "Sets the number of decimal places in the numbers."

        ' GetFinalProperties runs last so that the shared closing entries follow this set's own
        ' entries.
        GetFinalProperties(propGrid)
    End Sub

    ''' <summary>
    ''' Sets the element name used for XML and the display name. The instructions are then set from
    ''' the field defaults, which gives the smallest-number wording because Task starts as Smallest.
    ''' No answer bank is used.
    ''' </summary>
    Public Sub New()
        MyBase.New()
        ElementName = "CircleNumbers"
        Name = "Circle the Numbers"
        SetDefaultInstructions()
        HasAnswerBank = False
    End Sub

    ''' <summary>
    ''' The instruction text is only overwritten while the default-instructions flag is on. With the
    ''' flag off, a task change leaves custom text untouched.
    ''' </summary>
    Private Sub SetDefaultInstructions()
        If UseDefaultInstructions Then
            Select Case Task
                Case CircleNumbersEnumeration.Smallest
                    Instructions.Text = "Circle the smallest number in each group."
                Case CircleNumbersEnumeration.Biggest
                    Instructions.Text = "Circle the biggest number in each group."
                Case CircleNumbersEnumeration.SmallestBiggest
                    Instructions.Text = "Circle the smallest and biggest number in each group."
                Case CircleNumbersEnumeration.Odd
                    Instructions.Text = "Circle the odd numbers in each group."
                Case CircleNumbersEnumeration.Even
                    Instructions.Text = "Circle the even numbers in each group."
            End Select
        End If
    End Sub

    ''' <summary>
    ''' Each step depends on the previous one. Solutions need the new ValueSets, the exercises wrap
    ''' those sets, and the structure is built from the exercises. The base call runs last, after
    ''' all of this set's data is in place.
    ''' </summary>
    Public Overrides Sub ExerciseSetGenerate()
        'Clear Data
        GenerateNewData()
        SetSolutions()
        CreateExercises()
        CreateStructure()
        MyBase.ExerciseSetGenerate()
    End Sub

    ''' <summary>
    ''' No new data is generated here, because ValueSets were already filled by ReadElement.
    ''' Solutions, exercises and layout are rebuilt from the loaded sets.
    ''' </summary>
    Public Overrides Sub SetupAfterOpen(ByVal width As Integer)
        SetSolutions()
        CreateExercises()
        CreateStructure()
        RefreshStructure()
        MyBase.SetupAfterOpen(width)
    End Sub

    ''' <summary>
    ''' The base refresh runs first, and then the exercises are re-formatted and re-measured with
    ''' the current appearance settings.
    ''' </summary>
    Public Overloads Overrides Sub Refresh()
        MyBase.Refresh()
        RefreshStructure()
    End Sub

    ''' <summary>
    ''' Keeps the existing numbers. It only recomputes solutions for the current Task and Grouping,
    ''' re-lays out the exercises and refreshes the default instruction wording.
    ''' </summary>
    Public Overrides Sub ExerciseSetUpdate()
        SetSolutions()
        RefreshStructure()
        SetDefaultInstructions()
        MyBase.ExerciseSetUpdate()
    End Sub

    ''' <summary>
    ''' Fills ValueSets with one new group per exercise. Within a group, a value that repeats is
    ''' redrawn up to 50 times before it is accepted anyway. A group equal to an earlier one is
    ''' redrawn up to 1000 times; after that it is kept and counted in DuplicateCount, so each
    ''' exercise always receives a set.
    ''' </summary>
    Public Overrides Sub GenerateNewData()
        'Build Data for specific type
        Dim minValue As Integer = RangeLow
        Dim highValue As Integer = RangeHigh
        ' The multiplier table is built from Decimals with a size of 100 and is read at index
        ' GetRandomCounter100. The multiplier scales each whole number drawn to the chosen decimal
        ' places.
        Dim multipliers() As Decimal = AcquireDecimalMultipliers(Decimals, 100)
        ' One count per exercise, so the groups can differ in length when Numbers lists several
        ' counts.
        Dim numbersQNTY() As Integer = AcquireNumbers(Numbers)

        Dim newNumber As Decimal
        Dim multiplier As Decimal
        Dim decimalPlaces As Integer

        'Check parameters
        minValue = CheckMinValue(minValue, highValue)

        ' The digit ranges built here are used in two ways. Mixed grouping passes them to
        ' GetDistributedRandomInteger, and Matched grouping chooses one of them as the bounds for
        ' a whole group.
        Dim ranges As TCollection(Of DigitRange) = SetRanges(minValue, highValue)

        Dim needsNewValues As Boolean
        Dim isDuplicateSet As Boolean
        Dim setLoopCount As Integer
        Dim normalLoopCount As Integer

        Dim bottomRangeMin As Integer
        Dim bottomRangeMax As Integer

        Dim totalNumbers As Integer
        Dim bottomRangeIndex As Integer

        ' Earlier sets and the duplicate counter are reset so that a regeneration starts fresh.
        ValueSets.Clear()
        DuplicateCount = 0

        'Generate Number Sets
        Dim valueSet As TCollection(Of Decimal) = New TCollection(Of Decimal)
        Dim valueSetInstance As CircleNumbersValueSet
        Dim loop1 As Integer, loop2 As Integer, loop4 As Integer, loop5 As Integer, loop8 As Integer, loop9 As Integer

        For loop1 = 0 To NumberOfExercises - 1
            'Check for duplicates counter
            setLoopCount = 0
            'Begin Duplicates Check
            Do
                'Empty Set
                valueSet.Clear()
                ' In Mixed grouping, every number is drawn independently across the whole range.
                ' Each number has its own multiplier, so values in one group can differ in decimal
                ' places. The DecimalPlaces stored for the set is the value taken from the last
                ' multiplier drawn.
                If Grouping = CircleNumbersGroupingEnumeration.Mixed Then
                    'Generate Set
                    For loop2 = 0 To numbersQNTY(loop1) - 1
                        ' normalLoopCount counts redraws of the current number. The check for 50
                        ' below accepts the value even if it repeats, which guarantees this loop
                        ' ends when the range has too few distinct values.
                        normalLoopCount = 0
                        Do
                            'Generate numbers
                            newNumber = GetDistributedRandomInteger(minValue, highValue, Distribution, ranges)
                            'Set Multiplier
                            multiplier = multipliers(GetRandomCounter100)
                            'Set Decimal Places
                            decimalPlaces = GetNumberOfDecimalPlaces(multiplier)
                            ' The scaling happens before the duplicate check, so values are
                            ' compared at their final decimal size.
                            newNumber *= multiplier

                            'Set Check for duplicates in set
                            needsNewValues = False
                            ' This is a linear scan of the group built so far, so each number
                            ' costs a number of comparisons equal to the current group size.
                            For loop4 = 0 To valueSet.Count - 1
                                If newNumber = valueSet(loop4) Then
                                    'Duplicated found, create new value
                                    needsNewValues = True
                                    Exit For
                                End If
                            Next

                            'If duplicates not found, exit do loop
                            If Not needsNewValues OrElse normalLoopCount = 50 Then
                                ' This point is reached either when the value is unique or on the
                                ' 51st attempt. For example, a range of 100 to 102 with 4 numbers
                                ' requested has only 3 distinct values, so the fourth value is
                                ' accepted as a repeat.
                                valueSet.Add(newNumber)
                                Exit Do
                            End If
                            normalLoopCount += 1
                        Loop Until normalLoopCount > 50
                    Next
                Else
                    ' In Matched grouping, the whole group is drawn from a single digit range,
                    ' starting from the full selected range.
                    bottomRangeMin = minValue
                    bottomRangeMax = highValue

                    ' One digit range is chosen at random, with each range equally likely, no
                    ' matter how wide it is.
                    bottomRangeIndex = MyRandom.Next(ranges.Count)

                    'Get Minimim Range Limit
                    totalNumbers = CInt(ranges(bottomRangeIndex).Min)
                    ' The bounds only narrow when the chosen range's limit lies strictly inside
                    ' the current bounds. For example, with RangeLow 5, RangeHigh 999 and a chosen
                    ' range of 10 to 99, the bounds become 10 to 99. A limit equal to a bound
                    ' leaves that bound as it is.
                    If totalNumbers > bottomRangeMin And totalNumbers < bottomRangeMax Then
                        'A Number range exists in this range
                        bottomRangeMin = totalNumbers
                    End If

                    'Get Maximum Range Limit
                    totalNumbers = CInt(ranges(bottomRangeIndex).Max)
                    ' The upper bound is compared with the lower bound as it may have just been
                    ' narrowed, so the pair can never cross.
                    If totalNumbers < bottomRangeMax And totalNumbers > bottomRangeMin Then
                        'A Number range exists in this range
                        bottomRangeMax = totalNumbers
                    End If

                    'Generate Multiplier
                    multiplier = multipliers(GetRandomCounter100)
                    'Get Decimal Places
                    decimalPlaces = GetNumberOfDecimalPlaces(multiplier)

                    'Generate Set
                    For loop8 = 0 To numbersQNTY(loop1) - 1
                        ' A single multiplier is shared by the whole group, so every number in a
                        ' matched group has the same decimal places.
                        normalLoopCount = 0
                        Do
                            'Generate numbers
                            newNumber = CDec(MyRandom.Next(bottomRangeMin, bottomRangeMax + 1))
                            'Set Multiplier
                            newNumber *= multiplier

                            'Set Check for duplicates in set
                            needsNewValues = False
                            ' This is the same within-group duplicate scan as in the Mixed branch.
                            ' The upper bound passed to Next is increased by one, so
                            ' bottomRangeMax can itself be drawn.
                            For loop9 = 0 To valueSet.Count - 1
                                If newNumber = valueSet(loop9) Then
                                    'Duplicated found, create new value
                                    needsNewValues = True
                                    Exit For
                                End If
                            Next

                            'If duplicates not found, exit do loop
                            If Not needsNewValues OrElse normalLoopCount = 50 Then
                                ' As in the Mixed branch, a repeated value is kept after 50 failed
                                ' redraws so that small ranges still complete.
                                valueSet.Add(newNumber)
                                Exit Do
                            End If
                            normalLoopCount += 1
                        Loop Until normalLoopCount > 50
                    Next
                End If

                'Check Loop
                For loop5 = 0 To loop1 - 1
                    'Check Line
                    If ValueSets(loop5).IsEqual(valueSet) Then
                        'Set equals an existing set
                        isDuplicateSet = True
                        ' isDuplicateSet is set only inside this comparison loop. For the first
                        ' exercise the loop does not run, so the flag keeps its initial False and
                        ' the first set is always added.
                        Exit For
                    End If
                    'set is different
                    isDuplicateSet = False
                Next

                'Add Set to list
                If Not isDuplicateSet Then
                    ' The set is copied into a new value set because valueSet is cleared and
                    ' reused for the next exercise.
                    valueSetInstance = New CircleNumbersValueSet
                    valueSetInstance.Copy(valueSet)
                    valueSetInstance.DecimalPlaces = decimalPlaces
                    ValueSets.Add(valueSetInstance)
                    Exit Do
                Else
                    'Increment duplicate count for user notification
                    If setLoopCount = 1000 Then
                        ' On the last allowed attempt the duplicate group is accepted, so the
                        ' number of sets still matches NumberOfExercises. It is also counted so
                        ' that the user can be told about it.
                        valueSetInstance = New CircleNumbersValueSet
                        valueSetInstance.Copy(valueSet)
                        valueSetInstance.DecimalPlaces = decimalPlaces
                        ValueSets.Add(valueSetInstance)

                        DuplicateCount += 1
                    End If
                End If

                'Increment Loop Counter
                setLoopCount += 1
                'End Duplicates Check
            Loop Until setLoopCount > 1000
        Next

        'Show Duplicates
        If DuplicateCount > 0 Then
            ' The flag is only ever raised here, never cleared, so resetting it is left to other
            ' code.
            ShowDuplicates = True
        End If
    End Sub

    ''' <summary>
    ''' Splits the "|"-separated Numbers text and gives each exercise one of the pieces, chosen at
    ''' random with equal chance. For example, "3|5" gives each group either 3 or 5 numbers. A piece
    ''' that is not an integer makes CInt throw.
    ''' </summary>
    Private Function AcquireNumbers(ByVal range As String) As Integer()
        ''New Method to extract range set
        'separate the string into string arrays
        Dim splitter() As Char = {"|"c}
        Dim splitString() As String = range.Split(splitter)
        Dim numOfRanges As Integer = splitString.Length

        'Declare Array
        Dim itemsArray(NumberOfExercises - 1) As Integer

        'Generate random set for each exercises
        Dim randomNumber As Integer
        Dim loop1 As Integer

        'Generate Random set for each Answer Exercise
        For loop1 = 0 To itemsArray.Length - 1
            'Generate random number
            randomNumber = MyRandom.Next(0, numOfRanges)
            'Store random number
            itemsArray(loop1) = CInt(splitString(randomNumber))

        Next
        ' The array length is NumberOfExercises, matching the outer loop in GenerateNewData that
        ' indexes it by exercise.
        Return itemsArray
    End Function

    ''' <summary>
    ''' Copies the current Grouping and Task into every set before it recalculates, so a new task
    ''' takes effect without regenerating the numbers.
    ''' </summary>
    Private Sub SetSolutions()
        Dim valueSetInstance As CircleNumbersValueSet
        For Each valueSetInstance In ValueSets
            'Set Circle Form
            valueSetInstance.Grouping = Grouping
            valueSetInstance.Task = Task
            valueSetInstance.CalculateSolution()
        Next
    End Sub

    ''' <summary>
    ''' Rebuilds Items from scratch, one exercise per value set. ExerciseIndex records the set's
    ''' position, and EditItem uses it as the answer bank index.
    ''' </summary>
    Public Sub CreateExercises()
        'Declare
        Dim exerciseCount As Integer
        Dim exerciseCloze As CircleNumbersExercise

        'Clear Items
        Items.Clear()

        For exerciseCount = 0 To ValueSets.Count - 1
            exerciseCloze = New CircleNumbersExercise(ValueSets(exerciseCount))
            exerciseCloze.ExerciseIndex = exerciseCount
            Items.Add(exerciseCloze)
        Next
    End Sub

    ''' <summary>
    ''' Each exercise builds its own formatted text and solution. Items is typed as the base
    ''' Exercise, so any exercise type can build its own structure here.
    ''' </summary>
    Public Sub CreateStructure()
        'Create Formatted Text and Solution
        Dim returnExercise As Items.Exercise
        For Each returnExercise In Items
            returnExercise.CreateStructure()
        Next
    End Sub


    ''' <summary>
    ''' Applies the current appearance, orientation and numbering to every exercise and then
    ''' measures it. The loop variable is typed CircleNumbersExercise, so Items must hold only that
    ''' type, as CreateExercises ensures. Any other item would fail the cast.
    ''' </summary>
    Public Sub RefreshStructure()
        'Re-Create Exercise with Formatted Text and Solution
        Dim returnExercise As CircleNumbersExercise
        For Each returnExercise In Items
            returnExercise.RefreshStructureFormat(Appearance.MyFont, Appearance.MyColor, Appearance.MyKeyColor, Orientation)
            'Refresh Number
            returnExercise.RefreshExerciseNumber(Numbering.MyFont, Numbering.MyColor)
        Next
        'Calculate Exercise Demensions
        For Each returnExercise In Items
            returnExercise.CalculateDimensions()
        Next
    End Sub

    ''' <summary>
    ''' Reorders the value sets using one scrambled index list, and the exercises are then rebuilt
    ''' from the new order. The list is generated from ValueSets.Count and also indexes Items, so
    ''' both collections must have the same length.
    ''' </summary>
    Public Overrides Sub Shuffle()
        'Change List
        'Temporary CircleNumberExercise Collection
        Dim tempSet As TCollection(Of CircleNumbersValueSet) = New TCollection(Of CircleNumbersValueSet)
        Dim tempItems As Items.ItemCollection = New Items.ItemCollection
        'Generate random index list
        Dim indexList As TCollection(Of Integer) = GetScrambledIntegers(ValueSets.Count)
        Dim loop1 As Integer

        'Copy sets to temporary set in scrambled order
        For loop1 = 0 To ValueSets.Count - 1
            ' Clones are taken so that the reordered lists do not refer to the same objects as the
            ' collections about to be cleared.
            tempSet.Add(CType(ValueSets(indexList(loop1)).Clone, CircleNumbersValueSet))
            tempItems.Add(CType(Items(indexList(loop1)).Clone, Items.Exercise))
        Next
        'Clear Items
        ValueSets.Clear()
        Items.Clear()

        'Add Sets
        For Each valueSet As CircleNumbersValueSet In tempSet
            ValueSets.Add(CType(valueSet.Clone, CircleNumbersValueSet))
        Next

        'Add Refreshed Items
        For Each returnExercise As Items.Exercise In tempItems
            Items.Add(CType(returnExercise.Clone, Items.Exercise))
        Next
        ' Rebuild the exercises on the reordered value sets so indexes and references match.
        CreateExercises()
        CreateStructure()
        RefreshStructure()
    End Sub

    ''' <summary>
    ''' Writes this set's settings under the "General" group, then the base data, then a ValueSets
    ''' element that contains each set's own XML. ReadElement expects exactly this order and the
    ''' same namespace string.
    ''' </summary>
    Public Overrides Function WriteElement(ByVal writer As XmlTextWriter) As XmlTextWriter
        If writer Is Nothing Then
            Throw New ArgumentNullException("writer")
        End If
        writer.WriteStartElement(ElementName, "http://www.zallalor.com")

        'Write Properties
        writer = XmlUtilities.WriteProperties(writer, Me, "General")

        'Call MyBase Properties
        writer = MyBase.WriteElement(writer)

        'Write Exercise Sets
        writer.WriteStartElement("ValueSets", "http://www.zallalor.com")
        Dim exerciseSet As CircleNumbersValueSet
        For Each exerciseSet In ValueSets
            writer = exerciseSet.WriteXml(writer)
        Next
        writer.WriteEndElement()

        'End Element
        writer.WriteEndElement()

        Return writer
    End Function

    ''' <summary>
    ''' Writes only the settings and the base options, with no value sets, so only the configuration
    ''' is saved and not the generated numbers.
    ''' </summary>
    Public Overrides Function WriteOptions(ByVal writer As XmlTextWriter) As XmlTextWriter
        If writer Is Nothing Then
            Throw New ArgumentNullException("writer")
        End If
        'Write Properties
        writer = XmlUtilities.WriteProperties(writer, Me, "General")

        'Call MyBase Properties
        writer = MyBase.WriteOptions(writer)

        Return writer
    End Function

    ''' <summary>
    ''' A missing iterator is ignored rather than rejected, unlike the writers, which throw on a
    ''' missing writer. The loaded sets are added to any already in ValueSets, and SetupAfterOpen
    ''' later builds the exercises from them.
    ''' </summary>
    Public Overrides Sub ReadElement(ByVal iterator As XPathNodeIterator)
        If (iterator Is Nothing) Then
            Return
        End If

        'Read Properties
        XmlUtilities.ReadProperties(iterator, Me, "General")

        'Call MyBase Properties
        MyBase.ReadElement(iterator)

        'Create local iterator
        Dim localIterator As XPathNodeIterator

        'Read Exercises Sets
        Dim exerciseSetIterator As XPathNodeIterator = iterator.Current.SelectDescendants("ValueSets", "http://www.zallalor.com", True)
        ' The iterator is moved onto the first ValueSets element found. The selection below then
        ' lists its child elements, one for each value set.
        exerciseSetIterator.MoveNext()
        exerciseSetIterator = exerciseSetIterator.Current.SelectChildren(XPathNodeType.Element)

        If exerciseSetIterator.Count > 0 Then
            Do While exerciseSetIterator.MoveNext()
                ' Each set receives an iterator over its own child elements, which matches what
                ' the set's WriteXml produced.
                localIterator = exerciseSetIterator.Current.SelectChildren(XPathNodeType.Element)

                'Initialize exercise set
                Dim exerciseSet As CircleNumbersValueSet = New CircleNumbersValueSet
                'Read Exercise Set
                exerciseSet.ReadXml(localIterator)
                ValueSets.Add(exerciseSet)
            Loop
        End If
    End Sub

    ''' <summary>
    ''' Mirrors WriteOptions. It restores the "General" settings and the base options but leaves
    ''' ValueSets unchanged.
    ''' </summary>
    Public Overrides Sub ReadOptions(ByVal iterator As XPathNodeIterator)
        If (iterator Is Nothing) Then
            Return
        End If

        'Read Properties
        XmlUtilities.ReadProperties(iterator, Me, "General")

        'Call MyBase Properties
        MyBase.ReadOptions(iterator)
    End Sub

    ''' <summary>
    ''' Returns True only when the item is a CircleNumbersExercise and its Edit call reports a
    ''' change. In that case the answer bank entry at the exercise's index is replaced with its new
    ''' formatted solution. Every other case returns False.
    ''' </summary>
    Public Overrides Function EditItem(ByVal item As Items.Item) As Boolean
        If item IsNot Nothing AndAlso item.ItemType = Enumerations.ItemTypeEnumeration.Exercise Then
            Dim exercise As CircleNumbersExercise = TryCast(item, CircleNumbersExercise)
            If exercise IsNot Nothing AndAlso exercise.Edit() Then
                AnswerBank.ChangeAnswerBank(exercise.ExerciseIndex, exercise.AcquireFormattedSolution())
                Return True
            End If
        End If
        Return False
    End Function

    ''' <summary>
    ''' MemberwiseClone copies field references, so the copy would share the same ValueSets
    ''' collection. That collection is replaced with a cloned one before the base Clone finishes
    ''' copying the rest of the state.
    ''' </summary>
    Public Overrides Function Clone() As Object
        'Copy Data
        Dim copy As CircleNumbers = CType(MemberwiseClone(), CircleNumbers)

        'Clone Sets
        copy._valueSets = CType(ValueSets.Clone(), TCollection(Of CircleNumbersValueSet))

        copy = CType(MyBase.Clone(copy), CircleNumbers)
        Return copy
    End Function

#End Region


End Class
