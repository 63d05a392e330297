Imports ZallaLor.MathResourceStudio5.MyCollections
Imports ZallaLor.MathResourceStudio5.Enumerations
Imports VisualHint.SmartPropertyGrid
Imports System.ComponentModel
Imports System.Xml
Imports System.Xml.XPath
Imports System.Globalization

''' <summary>
''' Exercises that ask for the number just before a number (__, 15), just after it (15, __) or
''' between two numbers (14, __, 16). Each value set holds three consecutive numbers, Value1 to
''' Value3; Value2 is drawn from the range, and the kinds of exercise come from the selected
''' activity types.
''' </summary>
Public Class BeforeAfterBetween
    Inherits ValueSetOperations(Of BeforeAfterBetweenValueSet)

#Region " Constructor "

    ''' <summary>
    ''' A new set starts with the range 1 to 100, Normal distribution and all three activity types
    ''' on, from the field initializers below.
    ''' </summary>
    Public Sub New()
        ElementName = "BeforeAfterBetween"
        Name = "Before After Between"
        Instructions.Text = "Write the number that comes before, after or between."
        HasAnswerBank = True
    End Sub

#End Region

#Region " Implemented "

    ''' <summary>
    ''' Each exercise gets up to 1001 draws to avoid repeating an earlier exercise (the same number
    ''' and activity type); after that the repeat is kept and counted in DuplicateCount.
    ''' </summary>
    Public Overrides Sub GenerateNewData()

        Dim low As Integer = Utilities.CheckMinValue(RangeLow, RangeHigh)
        Dim high As Integer = RangeHigh
        ' The digit ranges are built once from the final bounds and passed to every draw, so each
        ' draw uses the same low and high.
        Dim ranges As TCollection(Of DigitRange) = Utilities.SetRanges(low, high)
        ' The activity list is built once for the whole run and is never empty, so SetActivityType
        ' always has at least one name to pick from.
        Dim activityTypes As ArrayList = GetSelectedActivityTypes()

        ' Clearing first means IsDuplicate compares only against sets drawn in this run, and the
        ' count starts again from zero.
        ValueSets.Clear()
        DuplicateCount = 0

        For x As Integer = 0 To NumberOfExercises - 1
            ' One value set object is reused for every draw of an exercise, so only the last
            ' draw's numbers are added.
            Dim valueSet As New BeforeAfterBetweenValueSet
            For current As Integer = 0 To 1000
                Dim value As Integer = Utilities.GetDistributedRandomInteger(low, high, Distribution, ranges)
                ' The three numbers are consecutive around the drawn value. For example, a draw of
                ' 15 gives 14, 15 and 16.
                valueSet.Value1 = value - 1
                valueSet.Value2 = value
                valueSet.Value3 = value + 1
                ' The activity type must be set before IsDuplicate, because a repeat is judged by
                ' the number and the type together.
                valueSet.SetActivityType(activityTypes)
                ' ValueSets does not yet hold this set, so it is only compared with exercises that
                ' were added earlier.
                If Not IsDuplicate(valueSet) Then Exit For
                ' The count rises only when the final draw, number 1000, is still a repeat. The
                ' loop then ends and that repeat is kept.
                If current = 1000 Then DuplicateCount += 1
            Next
            ValueSets.Add(valueSet)
        Next

        ' ShowDuplicates is only ever set here and never cleared, so a flag raised by an earlier
        ' run stays on.
        If DuplicateCount > 0 Then ShowDuplicates = True

    End Sub
    Public Overrides Sub ExerciseSetUpdate()
        ' Answers are worked out again before the base update runs, so that update sees the
        ' current answers.
        CalculateSolutions()
        MyBase.ExerciseSetUpdate()
    End Sub
    ''' <summary>
    ''' Each exercise works out its answer here, because a value set read from a file has none.
    ''' ExerciseIndex is the position in ValueSets, which EditItem uses as the answer bank index.
    ''' </summary>
    Public Overrides Sub CreateExercises()
        ' Without this clear, building the exercises again would append a second copy of each one.
        Items.Clear()
        Dim exercise As BeforeAfterBetweenExercise
        For i As Integer = 0 To ValueSets.Count - 1
            ' The exercise keeps the same value set object that ValueSets holds. Edits made
            ' through the exercise therefore change the stored set too.
            exercise = New BeforeAfterBetweenExercise(ValueSets(i))
            exercise.ExerciseIndex = i
            ' CalculateSolution writes Answer into that shared value set.
            exercise.CalculateSolution()
            Items.Add(exercise)
        Next
    End Sub
    Protected Overrides Function ReadValueSet(ByVal iterator As XPathNodeIterator) As BeforeAfterBetweenValueSet
        Dim valueSet As New BeforeAfterBetweenValueSet
        ' The new set takes all its fields from the node that the iterator points to.
        valueSet.ReadXml(iterator)
        Return valueSet
    End Function

#End Region

#Region " Properties "

    Private _before As Boolean = True
    <Browsable(True)> _
    <PropertyValueDisplayedAs("", "")> _
    Public Property Before() As Boolean
        Get
            Return _before
        End Get
        Set(ByVal value As Boolean)
            _before = value
        End Set
    End Property

    Private _after As Boolean = True
    <Browsable(True)> _
    <PropertyValueDisplayedAs("", "")> _
    Public Property After() As Boolean
        Get
            Return _after
        End Get
        Set(ByVal value As Boolean)
            _after = value
        End Set
    End Property

    Private _between As Boolean = True
    <Browsable(True)> _
    <PropertyValueDisplayedAs("", "")> _
    Public Property Between() As Boolean
        Get
            Return _between
        End Get
        Set(ByVal value As Boolean)
            _between = value
        End Set
    End Property

    ''' <summary>
    ''' The 1 to 99999 limit is applied only by the grid's validator; with it the number before
    ''' is never negative.
    ''' </summary>
    Private _rangeHigh As Integer = 100
    <Browsable(True)> _
    <PropertyValidator(GetType(PropertyValidatorMinMax), 1, 99999)> _
    Public Property RangeHigh() As Integer
        Get
            Return _rangeHigh
        End Get
        Set(ByVal value As Integer)
            _rangeHigh = value
        End Set
    End Property

    Private _rangeLow As Integer = 1
    <Browsable(True)> _
    <PropertyValidator(GetType(PropertyValidatorMinMax), 1, 99999)> _
    Public Property RangeLow() As Integer
        Get
            Return _rangeLow
        End Get
        Set(ByVal value As Integer)
            _rangeLow = value
        End Set
    End Property

    Private _distribution As DistributionEnumeration = DistributionEnumeration.Normal
    <Browsable(True)> _
    <PropertyValueDisplayedAs("Normal", "Balanced")> _
    Public Property Distribution() As DistributionEnumeration
        Get
            Return _distribution
        End Get
        Set(ByVal value As DistributionEnumeration)
            _distribution = value
        End Set
    End Property

#End Region

#Region " Overrides "

    Public Overrides Sub GetProperties(ByVal propGrid As VisualHint.SmartPropertyGrid.PropertyGrid)

        If propGrid Is Nothing Then Throw New ArgumentNullException("propGrid")

        Dim catGeneral As VisualHint.SmartPropertyGrid.PropertyEnumerator = Nothing
        Dim property1 As VisualHint.SmartPropertyGrid.PropertyEnumerator = Nothing

        catGeneral = GetSecondaryProperties(propGrid)

        ' Each name is both the grid label and the name of the bound Boolean property, so the
        ' three must match the Before, After and Between properties.
        For Each activity As String In New String() {"Before", "After", "Between"}
            property1 = propGrid.AppendProperty(catGeneral, 2, activity, Me, activity, "")
            property1.Property.Feel = propGrid.GetRegisteredFeel("checkbox")
            property1.Property.Value.Look = New PropertyCheckboxLook
            property1.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate
            ' The lowercased name finishes the sentence. For example, "After" gives "...ask for
            ' the number after."
            property1.Property.Comment = "Includes exercises that ask for the number " & activity.ToLower(CultureInfo.InvariantCulture) & _
                                         ". NOTE: If no type is selected, all three are used."
        Next

        ' The numbers are formatted in the current culture, so in en-US this reads "1 to 99,999".
        Dim highLowValues As String = _
            1.ToString("N0", CultureInfo.CurrentCulture) & " to " & _
            99999.ToString("N0", CultureInfo.CurrentCulture)

        property1 = propGrid.AppendProperty(catGeneral, GetType(Integer), "Range High", Me, "RangeHigh", "")
        property1.Property.Comment = "Sets the high end of the value range. Valid values: " & highLowValues
        property1.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate

        property1 = propGrid.AppendProperty(catGeneral, GetType(Integer), "Range Low", Me, "RangeLow", "")
        property1.Property.Comment = "Sets the low end of the value range. Valid values: " & highLowValues
        property1.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate

        property1 = propGrid.AppendProperty(catGeneral, GetType(DistributionEnumeration), "Distribution", Me, "Distribution", "")
        property1.Property.Feel = propGrid.GetRegisteredFeel("radiobutton")
        property1.Property.Value.Look = New PropertyRadioButtonLook
        ' The row height is multiplied by the number of displayed values, which is two here
        ' (Normal and Balanced), so each radio option gets its own row.
        property1.Property.HeightMultiplier = property1.Property.Value.GetDisplayedValues.Length
        property1.Property.Comment = "Determines whether numbers have a normal or balanced distribution of values across the selected range."
        property1.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate

        ' The final properties are appended last, after every property in the general category.
        GetFinalProperties(propGrid)

    End Sub

#End Region

#Region " Methods - Private "

    ''' <summary>
    ''' The activity type names that BeforeAfterBetweenExercise lays out: "Before", "After" and
    ''' "Between", or all three when none is selected.
    ''' </summary>
    Private Function GetSelectedActivityTypes() As ArrayList
        Dim activityTypes As New ArrayList
        ' The names are added in a fixed order: Before, After, Between.
        If Before Then activityTypes.Add("Before")
        If After Then activityTypes.Add("After")
        If Between Then activityTypes.Add("Between")
        ' When no type is checked, the list falls back to all three types instead of producing no
        ' exercises.
        If activityTypes.Count = 0 Then
            activityTypes.Add("Before")
            activityTypes.Add("After")
            activityTypes.Add("Between")
        End If
        Return activityTypes
    End Function

    Private Function IsDuplicate(ByVal valueSet As BeforeAfterBetweenValueSet) As Boolean
        For Each earlier As BeforeAfterBetweenValueSet In ValueSets
            ' A number counts as a repeat only with the same activity type. For example, 15 as
            ' Before and 15 as After may both appear.
            If earlier.Value2 = valueSet.Value2 AndAlso earlier.ActivityType = valueSet.ActivityType Then Return True
        Next
        Return False
    End Function

#End Region

End Class
