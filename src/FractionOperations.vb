' Holds the settings for a set of fraction exercises and drives their rebuild, solution
' recalculation and layout. ExerciseSetGenerate makes new data, creates the exercises and builds
' their structure before the base class runs. ExerciseSetUpdate only pushes the answer-format
' flags to each exercise and recomputes solutions. SetupAfterOpen and Refresh reformat every
' exercise, equalise answer lines and recompute sizes. Every item in Items is treated as a
' FractionExercise during recalculation and refresh.
Imports ZallaLor.MathResourceStudio5.Items
Imports ZallaLor.MathResourceStudio5.Fractions
Imports ZallaLor.MathResourceStudio5.MyCollections
Imports ZallaLor.MathResourceStudio5.DocData
Imports VisualHint.SmartPropertyGrid
Imports System.ComponentModel
Imports ZallaLor.MathResourceStudio5.Enumerations

Public MustInherit Class FractionOperations
    Inherits ExerciseSet

    ''' <summary>
    ''' The fraction groups this set holds; Clone replaces them with a copy in the target.
    ''' </summary>
    Private _fractionGroups As TCollection(Of FractionGroup) = New TCollection(Of FractionGroup)()
    Private _commonDenominators As Boolean = True
    Private _answersInLowestTerms As Boolean = True
    Private _answersAsMixedNumber As Boolean = True

    Public MustOverride Sub CreateExercises()

    Public ReadOnly Property FractionGroups() As TCollection(Of FractionGroup)
        Get
            Return _fractionGroups
        End Get
    End Property

    <Browsable(True), PropertyValueDisplayedAs("", "")> _
    Public Property CommonDenominators() As Boolean
        Get
            Return _commonDenominators
        End Get
        Set(ByVal Value As Boolean)
            _commonDenominators = Value
        End Set
    End Property

    <Browsable(True), PropertyValueDisplayedAs("", "")> _
    Public Property AnswersInLowestTerms() As Boolean
        Get
            Return _answersInLowestTerms
        End Get
        Set(ByVal Value As Boolean)
            _answersInLowestTerms = Value
        End Set
    End Property

    <Browsable(True), PropertyValueDisplayedAs("", "")> _
    Public Property AnswersAsMixedNumber() As Boolean
        Get
            Return _answersAsMixedNumber
        End Get
        Set(ByVal Value As Boolean)
            _answersAsMixedNumber = Value
        End Set
    End Property

    ''' <summary>
    ''' Adds the answer line and fraction options as checkbox rows after the initial properties;
    ''' each row is bound by property name to this object.
    ''' </summary>
    Public Function GetSecondaryProperties(ByVal propGrid As PropertyGrid) As PropertyEnumerator
        If propGrid Is Nothing Then
            Throw New ArgumentNullException("propGrid")
        End If
        Dim pes As PropertyEnumerator = Nothing
        Dim pe As PropertyEnumerator = Nothing

        'Get initial properties
        pes = GetInitialProperties(propGrid)

        'Get secondary properties
        'answer line
        pe = propGrid.AppendProperty(pes, 2, "Answer Lines", Me, "AnswerLine", "")
        pe.Property.Feel = propGrid.GetRegisteredFeel("checkbox")
        pe.Property.Value.Look = New PropertyCheckboxLook
        pe.Property.Tag = PropertyTagEnumeration.DocumentRefresh
        pe.Property.Comment = "Determines whether an answer line is provided for each exercise."

        'Common Denominators
        pe = propGrid.AppendProperty(pes, 2, "Common Denominators", Me, "CommonDenominators", "")
        pe.Property.Feel = propGrid.GetRegisteredFeel("checkbox")
        pe.Property.Value.Look = New PropertyCheckboxLook
        ' Tagged ExerciseSetGenerate, unlike the two answer-format options below, which are tagged
        ' ExerciseSetUpdate.
        pe.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate
        pe.Property.Comment = "Specifies whether denominators are common in each exercise."

        'Answers in Lowest Terms
        pe = propGrid.AppendProperty(pes, 2, "Answers in Lowest Terms", Me, "AnswersInLowestTerms", "")
        pe.Property.Feel = propGrid.GetRegisteredFeel("checkbox")
        pe.Property.Value.Look = New PropertyCheckboxLook
        pe.Property.Tag = PropertyTagEnumeration.ExerciseSetUpdate
        pe.Property.Comment = "Specifies whether answers are in lowest terms."

        'AnswersAsMixedNumbers
        pe = propGrid.AppendProperty(pes, 2, "Answers as Mixed Numbers", Me, "AnswersAsMixedNumber", "")
        pe.Property.Feel = propGrid.GetRegisteredFeel("checkbox")
        pe.Property.Value.Look = New PropertyCheckboxLook
        pe.Property.Tag = PropertyTagEnumeration.ExerciseSetUpdate
        pe.Property.Comment = "Specifies whether answers are displayed as mixed numbers or improper fractions."

        Return pes
    End Function

    Public Overrides Sub ExerciseSetGenerate()
        ' The order matters: data is generated before exercises are created from it, and each
        ' exercise needs its structure before the base class continues.
        GenerateNewData()
        CreateExercises()
        CreateStructure()
        MyBase.ExerciseSetGenerate()
    End Sub

    Public Overrides Sub ExerciseSetUpdate()
        ' Only the solutions are recomputed here; the exercises and their data stay as they are.
        CalculateSolutions()
        MyBase.ExerciseSetUpdate()
    End Sub

    Public Overrides Sub SetupAfterOpen(ByVal width As Integer)
        ' Rebuilds exercises and structure from the loaded data, then formats them, before the
        ' base class receives the width.
        CreateExercises()
        CreateStructure()
        RefreshStructure()
        MyBase.SetupAfterOpen(width)
    End Sub

    Public Overrides Sub Refresh()
        MyBase.Refresh()
        RefreshStructure()
    End Sub

    Private Sub CreateStructure()
        Dim exercise As Exercise

        For Each exercise In Me.Items
            exercise.CreateStructure(Me.Orientation)
        Next
    End Sub

    Private Sub CalculateSolutions()
        Dim fractionExercise As FractionExercise

        For Each fractionExercise In Me.Items
            ' The set's flags are copied into each exercise before CalculateSolution, so each
            ' solution follows the current settings.
            fractionExercise.AnswerInLowestTerms = AnswersInLowestTerms
            fractionExercise.AnswerAsMixedNumber = AnswersAsMixedNumber
            fractionExercise.CalculateSolution()
        Next
    End Sub

    Private Sub RefreshStructure()
        Dim fractionExercise As FractionExercise
        Dim solFont As Font = Appearance.MyFont
        ' The reduced font is 70% of the main size; a 12-point font gives 8.4 points, with the
        ' same family and style.
        Dim reducedSolFontSize As Single = CSng(solFont.Size * 0.7)
        Dim reducedSolFont As Font = New Font(solFont.FontFamily, reducedSolFontSize, solFont.Style)

        For Each fractionExercise In Me.Items
            fractionExercise.RefreshStructureFormat(solFont, reducedSolFont, Appearance.MyColor, Appearance.MyKeyColor)
            fractionExercise.RefreshExerciseNumber(Numbering.MyFont, Numbering.MyColor)
        Next

        ' Formatting comes first and sizing last, so CalculateDimensions measures parts that
        ' already have their fonts and answer-line settings.
        SetAnswerLines()

        For Each fractionExercise In Me.Items
            fractionExercise.CalculateDimensions()
        Next

        ' Only the reduced font is disposed, since it was created here; solFont comes from
        ' Appearance.
        reducedSolFont.Dispose()
    End Sub

    Private Sub SetAnswerLines()
        Dim exercise As Exercise
        Dim widthOfAnswerLabels As Integer
        Dim maxAnswerLabelWidth As Integer
        Dim visibility As Boolean

        visibility = Me.AnswerLine

        ' The first pass finds the widest answer label across all exercises, starting from 0, so
        ' the result is 0 when no exercise reports a positive width.
        For Each exercise In Me.Items
            widthOfAnswerLabels = exercise.AcquireAnswerLabelWidth()

            If widthOfAnswerLabels > maxAnswerLabelWidth Then
                maxAnswerLabelWidth = widthOfAnswerLabels
            End If
        Next

        ' The second pass gives every exercise that same width, so widths of 40, 55 and 30 all
        ' become 55 and the answer lines match.
        For Each exercise In Me.Items
            exercise.AnswerLineWidth = maxAnswerLabelWidth
            exercise.SetAnswerLineVisibility(visibility)
        Next
    End Sub

    Public Overloads Function Clone(ByVal clonedExerciseSet As FractionOperations) As FractionOperations
        If clonedExerciseSet Is Nothing Then
            Throw New ArgumentNullException("clonedExerciseSet")
        End If

        'Values
        clonedExerciseSet._fractionGroups = DirectCast(Me.FractionGroups.Clone(), TCollection(Of FractionGroup))
        ' Fraction groups are copied before the base Clone fills in the rest, and the base result
        ' is cast back to FractionOperations.
        clonedExerciseSet = DirectCast(MyBase.Clone(clonedExerciseSet), FractionOperations)

        Return clonedExerciseSet
    End Function

End Class
