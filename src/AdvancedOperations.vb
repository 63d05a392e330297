' Lays out and refreshes a set of exercises in a fixed order, and leaves the set-specific choices
' of rounding, decimal places, formatting and exercise creation to derived classes. Generating
' draws new data first. Updating rebuilds the set from its current data and then recalculates
' solutions. Setup after opening rebuilds the exercises, lays them out and then refreshes their
' format. RefreshStructure needs each item to be a LabelLineExercise. It sets answer lines between
' formatting and the dimension pass, because answer widths come from freshly formatted answer
' labels.
Option Explicit On
Option Strict On
Public MustInherit Class AdvancedOperations
    Inherits DocData.ExerciseSet

#Region "IExerciseSet"
    ''' <summary>
    ''' Order matters: exercises must exist before CreateStructure can lay them out, and the
    ''' settings calls run before CreateExercises, which comes before the base call.
    ''' </summary>
    Public Overloads Overrides Sub ExerciseSetGenerate()
        GenerateNewData()
        SetRounding()
        SetDecimalPlaces()
        SetFormatting()
        CreateExercises()
        CreateStructure()
        MyBase.ExerciseSetGenerate()
    End Sub
    ''' <summary>
    ''' No new data is drawn here; solutions are recalculated after the rebuild, so they reflect the
    ''' current settings.
    ''' </summary>
    Public Overloads Overrides Sub ExerciseSetUpdate()
        SetRounding()
        SetDecimalPlaces()
        SetFormatting()
        CreateExercises()
        CreateStructure()
        CalculateSolutions()
        MyBase.ExerciseSetUpdate()
    End Sub
    ''' <summary>
    ''' No new data is generated and SetDecimalPlaces is not called on this path; RefreshStructure
    ''' runs before the base class receives the width.
    ''' </summary>
    Public Overrides Sub SetupAfterOpen(ByVal width As Integer)
        SetRounding()
        SetFormatting()
        CreateExercises()
        CreateStructure()
        RefreshStructure()
        MyBase.SetupAfterOpen(width)
    End Sub
#End Region

    ''' <summary>
    ''' Created with the instance, so NumberSet starts out non-null until a caller assigns something
    ''' else.
    ''' </summary>
    Dim _numberSet As New MyMath.NumberSet

    Protected Sub New()
        Me.HasAnswerBank = True
        Me.HasOrderableAnswerBank = True
    End Sub

    ''' <summary>
    ''' Appends two properties to the category returned by GetInitialProperties; each tag selects
    ''' the refresh that runs on change, with a full exercise set update for orientation and only a
    ''' document refresh for answer lines.
    ''' </summary>
    Public Function GetSecondaryProperties(ByVal propGrid As VisualHint.SmartPropertyGrid.PropertyGrid) As VisualHint.SmartPropertyGrid.PropertyEnumerator
        If propGrid Is Nothing Then Throw New ArgumentNullException("propGrid")
        Dim catGeneral As VisualHint.SmartPropertyGrid.PropertyEnumerator = Nothing
        Dim prop As VisualHint.SmartPropertyGrid.PropertyEnumerator = Nothing

        ' The properties go in reverse order of asking user for properties. 
        catGeneral = GetInitialProperties(propGrid)

        prop = propGrid.AppendProperty(catGeneral, 3, "Exercise Orientation", Me, "Orientation", "")
        prop.Property.Feel = propGrid.GetRegisteredFeel("radiobutton")
        prop.Property.Value.Look = New VisualHint.SmartPropertyGrid.PropertyRadioButtonLook
        ' Each radio option gets its own row, so the row height grows with the number of displayed
        ' values.
        prop.Property.HeightMultiplier = prop.Property.Value.GetDisplayedValues.Length
        prop.Property.Tag = Enumerations.PropertyTagEnumeration.ExerciseSetUpdate
        prop.Property.Comment = "Sets the exercise orientation."

        prop = propGrid.AppendProperty(catGeneral, 2, "Answer Lines", Me, "AnswerLine", "")
        prop.Property.Feel = propGrid.GetRegisteredFeel("checkbox")
        prop.Property.Value.Look = New VisualHint.SmartPropertyGrid.PropertyCheckboxLook
        prop.Property.Tag = Enumerations.PropertyTagEnumeration.DocumentRefresh
        prop.Property.Comment = "Determines whether an answer line is provided for each exercise."

        Return catGeneral
    End Function

    Public Sub CreateStructure()
        Dim exercise As Items.Exercise
        For Each exercise In Me.Items
            exercise.CreateStructure(Me.Orientation)
        Next
    End Sub
    Public Overloads Overrides Sub Refresh()
        MyBase.Refresh()

        RefreshStructure()
    End Sub
    ''' <summary>
    ''' Each item is cast to LabelLineExercise, so any other item type fails here at run time; the
    ''' currency alignment factor is computed once and shared by every exercise.
    ''' </summary>
    Public Sub RefreshStructure()
        Dim exercise As LabelLineExercise
        Dim caf As Integer = AcquireCurrencyAlignmentFactor()
        For Each exercise In Me.Items
            exercise.CurrencyAlignmentFactor = caf
            exercise.RefreshStructureFormat(Appearance.MyFont, Appearance.MyColor, Appearance.MyKeyColor)
            exercise.RefreshExerciseNumber(Numbering.MyFont, Numbering.MyColor)
        Next
        ' Calculate locations for answer lines
        SetAnswerLines()

        For Each exercise In Me.Items
            exercise.CalculateDimensions()
        Next
    End Sub
    Public Sub CalculateSolutions()
        Dim exercise As Items.Exercise
        For Each exercise In Me.Items
            exercise.CalculateSolution()
        Next
    End Sub
    ''' <summary>
    ''' The first pass finds the widest answer label, which stays 0 when there are no items; the
    ''' second pass gives every exercise that width so answer lines line up, and it sets the width
    ''' even when lines are hidden.
    ''' </summary>
    Public Sub SetAnswerLines()
        ' When answer lines on, find maximum answer width. Then set exercise to show answer lines and all exercises to maximum answer width.
        ' When answer lines off, set all exercises to not show answer lines.
        Dim exercise As Items.Exercise
        Dim showAnswerLine As Boolean = AnswerLine
        Dim width As Integer
        Dim maxAnswerLineWidth As Integer
        For Each exercise In Me.Items
            width = exercise.AcquireAnswerLabelWidth()
            If width > maxAnswerLineWidth Then
                maxAnswerLineWidth = width
            End If
        Next
        For Each exercise In Me.Items
            exercise.AnswerLineWidth = maxAnswerLineWidth
            exercise.SetAnswerLineVisibility(showAnswerLine)
        Next
    End Sub

#Region "Helper classes"
    Public Property NumberSet() As MyMath.NumberSet
        Get
            Return _numberSet
        End Get
        Set(ByVal Value As MyMath.NumberSet)
            _numberSet = Value
        End Set
    End Property

#End Region

#Region "Must override"
    ' Add any decimal places to the range
    Public MustOverride Sub SetDecimalPlaces()
    Public MustOverride Sub SetFormatting()

    ' Many exercises address rounding.
    Public MustOverride Sub SetRounding()

    Public MustOverride Sub CreateExercises()

#End Region

End Class
