' Generates and manages a set of number-sequence exercises. Each exercise shows seven terms of a
' sequence and asks for the next two, with the rule printed beside the answer. GenerateNewData
' fills ValueSets with pattern/solution string pairs drawn from four easy or twelve difficult
' rules, optionally scaled to tenths, and retries up to 2000 times to avoid repeated patterns.
' CreateExercises then wraps each pair in a NumberPatternsExercise in the same order, and
' CreateStructure and RefreshStructure lay them out. ValueSets is the state saved to XML and is
' matched to Items by index, which Shuffle, EditItem and the answer bank all rely on.
Imports System.ComponentModel
Imports VisualHint.SmartPropertyGrid
Imports ZallaLor.MathResourceStudio5.DocData
Imports ZallaLor.MathResourceStudio5.MyCollections
Imports ZallaLor.MathResourceStudio5.Enumerations
Imports ZallaLor.MathResourceStudio5.Items

Public Class NumberPatterns
    Inherits ExerciseSet

#Region "Member Variables"

    ''' <summary>
    ''' Holds one pattern/solution pair per exercise. CreateExercises builds Items from it in order,
    ''' so value set i belongs to the item whose ExerciseIndex is i. It is the exercise data that
    ''' WriteElement and ReadElement store.
    ''' </summary>
    Private _valueSets As New TCollection(Of NumberPatternsValueSet)

#End Region 'Member Variables

#Region "Properties"

    ''' <summary>
    ''' Callers change the contents (Clear, Add) but cannot replace the collection; only Clone
    ''' assigns a new one.
    ''' </summary>
    Public ReadOnly Property ValueSets() As TCollection(Of NumberPatternsValueSet)
        Get
            Return _valueSets
        End Get
    End Property

    Private _difficulty As NumberPatternsDifficultyEnumeration = NumberPatternsDifficultyEnumeration.Easy
    ''' <summary>
    ''' These three labels are what the grid shows for the options; GetProperties sizes the
    ''' radio-button row from how many there are.
    ''' </summary>
    <Browsable(True), PropertyValueDisplayedAs( _
           New String(2) {"Easy Patterns", "Difficult Patterns", "Mixed"})> _
    Public Property Difficulty() As NumberPatternsDifficultyEnumeration
        Get
            Return _difficulty
        End Get
        Set(ByVal value As NumberPatternsDifficultyEnumeration)
            _difficulty = value
        End Set
    End Property

    Private _decimals As NumberPatternsDecimalsEnumeration = NumberPatternsDecimalsEnumeration.NoDecimals
    ''' <summary>
    ''' Same three-label scheme as Difficulty; the label count sets the height of the radio list.
    ''' </summary>
    <Browsable(True), PropertyValueDisplayedAs( _
               New String(2) {"No Decimals", "Decimals", "Mixed"})> _
        Public Property Decimals() As NumberPatternsDecimalsEnumeration
        Get
            Return _decimals
        End Get
        Set(ByVal value As NumberPatternsDecimalsEnumeration)
            _decimals = value
        End Set
    End Property

#End Region 'Properties 

    ''' <summary>
    ''' Builds this set's page in the property grid between the shared GetInitialProperties and
    ''' GetFinalProperties calls, so these additions must stay between them. Every new property is
    ''' appended under the enumerator returned by the first call.
    ''' </summary>
    Public Overrides Sub GetProperties(ByVal propGrid As PropertyGrid)
#Region "Input Validation"
        If propGrid Is Nothing Then
            Throw New ArgumentNullException("propGrid")
        End If
#End Region 'Input Validation

        Dim lastEnumerator As PropertyEnumerator = Nothing
        Dim curProperty As PropertyEnumerator = Nothing

        lastEnumerator = GetInitialProperties(propGrid)

        ' Binds by name to the inherited AnswerLine property. It is tagged DocumentRefresh, unlike
        ' the two options below, since its value is only read by SetAnswerLines and never by
        ' GenerateNewData.
        curProperty = propGrid.AppendProperty(lastEnumerator, 2, "Answer Lines", Me, "AnswerLine", "")
        curProperty.Property.Feel = propGrid.GetRegisteredFeel("checkbox")
        curProperty.Property.Value.Look = New PropertyCheckboxLook
        curProperty.Property.Tag = PropertyTagEnumeration.DocumentRefresh
        curProperty.Property.Comment = "Determines whether an answer line is provided for each exercise."

        curProperty = propGrid.AppendProperty(lastEnumerator, 3, "Level of Difficulty", Me, "Difficulty", "")
        curProperty.Property.Feel = propGrid.GetRegisteredFeel("radiobutton")
        curProperty.Property.Value.Look = New PropertyRadioButtonLook
        ' Gives one row per displayed label so all radio buttons are visible; adding a label to
        ' the attribute grows the row with it.
        curProperty.Property.HeightMultiplier = curProperty.Property.Value.GetDisplayedValues.Length
        ' Difficulty decides which pattern builder GenerateNewData calls, so the property carries
        ' the ExerciseSetGenerate tag.
        curProperty.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate
        curProperty.Property.Comment = "Sets the level of difficulty of the patterns."

        curProperty = propGrid.AppendProperty(lastEnumerator, 3, "Decimals", Me, "Decimals", "")
        curProperty.Property.Feel = propGrid.GetRegisteredFeel("radiobutton")
        curProperty.Property.Value.Look = New PropertyRadioButtonLook
        curProperty.Property.HeightMultiplier = curProperty.Property.Value.GetDisplayedValues.Length
        ' Same tag as Difficulty, since the decimals choice changes the numbers GenerateNewData
        ' produces.
        curProperty.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate
        curProperty.Property.Comment = "Sets whether decimals are used in the patterns."

        GetFinalProperties(propGrid)

    End Sub

#Region "Constructors"
    ''' <summary>
    ''' Defaults for a new set. HasAnswerBank is set because EditItem pushes each edited solution
    ''' into the answer bank.
    ''' </summary>
    Public Sub New()
        ElementName = "NumberPatterns"
        Me.Name = "Number Patterns"
        Me.Instructions.Text = "Find the pattern."
        Me.HasAnswerBank = True
    End Sub
#End Region 'Constructors 

#Region "Overrides"
    ''' <summary>
    ''' Order matters: value sets must exist before CreateExercises wraps them, and items must exist
    ''' before CreateStructure builds their layouts. The base call runs last, on the finished items.
    ''' </summary>
    Public Overrides Sub ExerciseSetGenerate()
        GenerateNewData()
        CreateExercises()
        CreateStructure()
        MyBase.ExerciseSetGenerate()
    End Sub
    ''' <summary>
    ''' Runs after loading, when ReadElement has already filled ValueSets, so nothing is generated
    ''' here. Items and layouts are rebuilt from the stored sets and formatted before the base setup
    ''' receives the width.
    ''' </summary>
    Public Overrides Sub SetupAfterOpen(ByVal width As Integer)
        CreateExercises()
        CreateStructure()
        RefreshStructure()
        MyBase.SetupAfterOpen(width)
    End Sub
    ''' <summary>
    ''' The base refresh runs first; fonts, colours, answer lines and sizes are then reapplied to
    ''' every item.
    ''' </summary>
    Public Overrides Sub Refresh()
        MyBase.Refresh()
        RefreshStructure()
    End Sub
    ''' <summary>
    ''' Adds nothing to the base behaviour.
    ''' </summary>
    Public Overrides Sub ExerciseSetUpdate()
        MyBase.ExerciseSetUpdate()
    End Sub
    ''' <summary>
    ''' Each exercise is laid out in the cell width less 10 (see AddToDisplayColumn), so a solution
    ''' stacked below its pattern is counted in the row height.
    ''' </summary>
    Public Overrides Sub AdjustQuestionsToFitColumnWidth(ByVal columnWidth As Integer, ByVal numberOfItemColumns As Integer)
        ' Every item must be a NumberPatternsExercise, because For Each casts each one to that
        ' type.
        For Each newExercise As NumberPatternsExercise In Me.Items
            newExercise.ReCalculateDimensions(columnWidth - 10)
        Next newExercise
    End Sub
    ''' <summary>
    ''' Fills ValueSets with NumberOfExercises new pairs. For each slot it draws a pattern, compares
    ''' its text with every pattern already stored, and retries on a match. After 2000 retries the
    ''' repeated pattern is accepted and counted in DuplicateCount. Mixed settings are re-rolled on
    ''' every attempt, so a mixed set can hold both kinds.
    ''' </summary>
    Public Overrides Sub GenerateNewData()
        Dim alreadyExisted As Boolean
        Dim exerciseLoopCount As Integer
        Dim duplicateLoopCount As Integer
        Dim isDecimals As Boolean
        Dim isMix_Decimals As Boolean
        Dim isDifficult As Boolean
        Dim isMix_Difficulty As Boolean
        Dim pattern As String = String.Empty
        Dim solution As String = String.Empty
        ' Only Mixed sets a mix flag; the other cases fix isDecimals, and likewise isDifficult
        ' below, for every exercise.
        Select Case Decimals
            Case NumberPatternsDecimalsEnumeration.NoDecimals
                isDecimals = False
            Case NumberPatternsDecimalsEnumeration.Decimals
                isDecimals = True
            Case NumberPatternsDecimalsEnumeration.Mixed
                isMix_Decimals = True
        End Select
        Select Case Difficulty
            Case NumberPatternsDifficultyEnumeration.Easy
                isDifficult = False
            Case NumberPatternsDifficultyEnumeration.Difficult
                isDifficult = True
            Case NumberPatternsDifficultyEnumeration.Mixed
                isMix_Difficulty = True
        End Select
        'Establishing my value sets
        ValueSets.Clear()
        ' Counted afresh for this run, so ShowDuplicates below reflects only repeats accepted now.
        DuplicateCount = 0
        '***************************************************************************************************************
        'I am generating all value sets before creating my exercises in case duplicates need to be eliminated.
        '***************************************************************************************************************
        For exerciseLoopCount = 0 To NumberOfExercises - 1
            ' The retry counter restarts for each slot.
            duplicateLoopCount = 0
            Do
                ' Next(2) returns 0 or 1, which converts implicitly to False or True, giving an
                ' even chance on each attempt.
                If isMix_Decimals = True Then isDecimals = MyRandom.Next(2)
                If isMix_Difficulty Then isDifficult = MyRandom.Next(2)

                If isDifficult Then
                    GetDifficultPattern(pattern, solution, isDecimals)
                Else
                    GetEasyPattern(pattern, solution, isDecimals)
                End If
                'Determines if the pattern already exists.
                For i As Integer = 0 To exerciseLoopCount - 1
                    ' Only the pattern text is compared; solutions play no part in detecting a
                    ' repeat.
                    If pattern = CType(ValueSets(i), NumberPatternsValueSet).Pattern Then  '2 items exactly the same
                        alreadyExisted = True
                        Exit For
                    End If
                    ' Cleared after each comparison that does not match, so a True left from an
                    ' earlier slot does not carry into this one.
                    alreadyExisted = False
                Next i
                ' A new pattern is stored and the Do loop is left at once.
                If Not alreadyExisted Then
                    Dim vs As New NumberPatternsValueSet
                    vs.Pattern = pattern
                    vs.Solution = solution
                    ValueSets.Add(vs)
                    Exit Do
                Else
                    ' When the counter reaches 2000 the repeat is stored anyway. The increment
                    ' below then pushes the counter past 2000 and ends the Do, so each slot gets
                    ' exactly one value set either way.
                    If duplicateLoopCount = 2000 Then
                        Dim vs As New NumberPatternsValueSet
                        vs.Pattern = pattern
                        vs.Solution = solution
                        ValueSets.Add(vs)
                        DuplicateCount += 1
                    End If
                    duplicateLoopCount += 1
                End If
            Loop Until duplicateLoopCount > 2000
        Next exerciseLoopCount

        ' ShowDuplicates is only ever raised here, never cleared by this method.
        If DuplicateCount > 0 Then
            ShowDuplicates = True
        End If

    End Sub
#End Region 'Overrides 

#Region "Pattern Code"
    ''' <summary>
    ''' Builds an arithmetic sequence with a constant step. Rule 0 adds 2–5 from a start of 0–69,
    ''' rule 1 adds 6–9 from 0–29, rule 2 subtracts 2–5 from 45–84, and rule 3 subtracts 6–9 from
    ''' 75–99. Nine terms are computed: the first seven form the pattern, and the last two plus the
    ''' rule text form the solution. The descending starts keep every term positive, because 45 −
    ''' 8·5 = 5 and 75 − 8·9 = 3.
    ''' </summary>
    Private Sub GetEasyPattern(ByRef pattern As String, ByRef solution As String, _
                               ByVal isDecimals As Boolean)
        Dim op As String = String.Empty
        Dim start As Integer 'var change
        Dim i As Integer 'var change
        Dim rule As Integer
        Dim o As Single       'var change
        Dim p As Single       'var change
        Dim q As Single       'var change
        Dim r As Single       'var change
        Dim s As Single       'var change
        Dim t As Single       'var change
        Dim u As Single       'var change
        Dim v As Single       'var change
        Dim solutionVar1 As Single     'var change
        ' Next(4) gives 0–3, so exactly one branch always runs.
        rule = MyRandom.Next(4)
        If rule = 0 Then
            start = MyRandom.Next(70)
            i = MyRandom.Next(4) + 2
            If isDecimals Then
                ' The step shown in the rule text is scaled by 0.1, like the terms further down.
                op = "(+ " & i * 0.1 & ")"
            Else
                op = "(+ " & i & ")"
            End If


            ' Example: start = 10 and i = 3 give "10, 13, 16, 19, 22, 25, 28, " and the solution "31,
            ' 34 (+ 3)".
            o = start
            p = o + i
            q = p + i
            r = q + i
            s = r + i
            t = s + i
            u = t + i
            v = u + i
            solutionVar1 = v + i
        ElseIf rule = 1 Then
            start = MyRandom.Next(30)
            i = MyRandom.Next(4) + 6
            If isDecimals Then
                op = "(+ " & i * 0.1 & ")"
            Else
                op = "(+ " & i & ")"
            End If

            o = start
            p = o + i
            q = p + i
            r = q + i
            s = r + i
            t = s + i
            u = t + i
            v = u + i
            solutionVar1 = v + i
        ElseIf rule = 2 Then
            start = MyRandom.Next(40) + 45
            i = MyRandom.Next(4) + 2
            If isDecimals Then
                op = "(- " & i * 0.1 & ")"
            Else
                op = "(- " & i & ")"
            End If
            o = start
            ' Example: start = 60 and i = 4 give 60, 56, 52, 48, 44, 40, 36 and the solution 32,
            ' 28 (- 4).
            p = o - i
            q = p - i
            r = q - i
            s = r - i
            t = s - i
            u = t - i
            v = u - i
            solutionVar1 = v - i
        ElseIf rule = 3 Then
            start = MyRandom.Next(25) + 75
            i = MyRandom.Next(4) + 6
            If isDecimals Then
                op = "(- " & i * 0.1 & ")"
            Else
                op = "(- " & i & ")"
            End If
            o = start
            p = o - i
            q = p - i
            r = q - i
            s = r - i
            t = s - i
            u = t - i
            v = u - i
            solutionVar1 = v - i
        End If
        ' Terms are computed as whole numbers and scaled by 0.1 only at the end, so start 10 with
        ' step 3 becomes 1, 1.3, 1.6 and so on.
        If isDecimals Then
            o = o * 0.1
            p = p * 0.1
            q = q * 0.1
            r = r * 0.1
            s = s * 0.1
            t = t * 0.1
            u = u * 0.1
            v = v * 0.1
            solutionVar1 = solutionVar1 * 0.1
        End If
        ' The pattern ends with a separator so the solution reads as its continuation; the
        ' solution holds the eighth and ninth terms, then the rule in parentheses.
        pattern = o & ", " & p & ", " & q & ", " & r & ", " & s & ", " & t & ", " & u & ", "
        solution = v & ", " & solutionVar1 & " " & op
    End Sub
    ''' <summary>
    ''' Picks one of twelve rules starting from q, using steps v1 and sometimes v2. Rules 0 and 1
    ''' alternate add and subtract with a growing step; 2 and 3 alternate a fixed pair. Rules 4 and
    ''' 5 double, then add or subtract. Rule 6 uses steps that shrink by one, 7 and 8 use steps that
    ''' grow by two, and 9 uses steps that grow by one. Rules 10 and 11 alternate two steps in the
    ''' same direction. As in GetEasyPattern, nine terms are computed, seven shown and two kept with
    ''' the rule text.
    ''' </summary>
    Private Sub GetDifficultPattern(ByRef pattern As String, ByRef solution As String, _
                                    ByVal isDecimals As Boolean)
        Dim op As String = String.Empty
        Dim v1 As Integer       'var change
        Dim v2 As Integer       'var change
        Dim e As Single
        Dim f As Single
        Dim g As Single
        Dim h As Single
        Dim i As Single
        Dim j As Single
        Dim k As Single
        Dim l As Single
        Dim m As Single
        Dim p As Integer
        Dim q As Integer

        ' Next(12) yields 0–11, so every draw selects a branch.
        p = MyRandom.Next(12)
        If p = 0 Then
            ' Example: q = 10, v1 = 3, v2 = 2 give 10, 13, 11, 15, 13, 18, 16 and the solution 22,
            ' 20. Because v2 is 1 to v1, pair k rises by v1 + k − v2, which is at least k.
            q = MyRandom.Next(60) + 10
            v1 = MyRandom.Next(7) + 2
            v2 = MyRandom.Next(v1) + 1
            If isDecimals Then
                op = "(+ " & v1 * 0.1 & " - " & v2 * 0.1 & " + " & (v1 + 1) * 0.1 & " - " & v2 * 0.1 & " + " & (v1 + 2) * 0.1 & "...)"
            Else
                op = "(+ " & v1 & " - " & v2 & " + " & (v1 + 1) & " - " & v2 & " + " & (v1 + 2) & " - " & v2 & "...)"
            End If
            e = q
            f = e + v1
            g = f - v2
            h = g + (v1 + 1)
            i = h - v2
            j = i + (v1 + 2)
            k = j - v2
            l = k + (v1 + 3)
            m = l - v2
        ElseIf p = 1 Then
            ' Mirror of rule 0 from a higher start. The worst case, q = 40, v1 = 8, v2 = 1, ends
            ' at 6, so the terms stay positive.
            q = MyRandom.Next(50) + 40
            v1 = MyRandom.Next(7) + 2
            v2 = MyRandom.Next(v1) + 1
            If isDecimals Then
                op = "(- " & v1 * 0.1 & " + " & v2 * 0.1 & " - " & (v1 + 1) * 0.1 & " + " & v2 * 0.1 & " - " & (v1 + 2) * 0.1 & "...)"
            Else
                op = "(- " & v1 & " + " & v2 & " - " & (v1 + 1) & " + " & v2 & " - " & (v1 + 2) & " + " & v2 & "...)"
            End If
            e = q
            f = e - v1
            g = f + v2
            h = g - (v1 + 1)
            i = h + v2
            j = i - (v1 + 2)
            k = j + v2
            l = k - (v1 + 3)
            m = l + v2
        ElseIf p = 2 Then
            q = MyRandom.Next(60) + 10
            v1 = MyRandom.Next(5) + 2
            ' Next(v1 − 1) + 1 keeps v2 between 1 and v1 − 1, so each add/subtract pair gains at
            ' least 1; when v1 = 2, v2 can only be 1.
            v2 = MyRandom.Next(v1 - 1) + 1
            If isDecimals Then
                op = "(+ " & v1 * 0.1 & " - " & v2 * 0.1 & " + " & v1 * 0.1 & " - " & v2 * 0.1 & " + " & v1 * 0.1 & "...)"
            Else
                op = "(+ " & v1 & " - " & v2 & " + " & v1 & " - " & v2 & " + " & v1 & " - " & v2 & "...)"
            End If
            e = q
            f = e + v1
            g = f - v2
            h = g + v1
            i = h - v2
            j = i + v1
            k = j - v2
            l = k + v1
            m = l - v2
        ElseIf p = 3 Then
            q = MyRandom.Next(60) + 5
            v1 = MyRandom.Next(5) + 1
            ' v2 is v1 + 1 to v1 + 5, so each subtract/add pair gains 1 to 5. Since q is at least
            ' 5 and v1 at most 5, the first subtraction never goes below 0.
            v2 = MyRandom.Next(5) + v1 + 1
            If isDecimals Then
                op = "(- " & v1 * 0.1 & " + " & v2 * 0.1 & " - " & v1 * 0.1 & " + " & v2 * 0.1 & " - " & v1 * 0.1 & "...)"
            Else
                op = "(- " & v1 & " + " & v2 & " - " & v1 & " + " & v2 & " - " & v1 & " + " & v2 & "...)"
            End If
            e = q
            f = e - v1
            g = f + v2
            h = g - v1
            i = h + v2
            j = i - v1
            k = j + v2
            l = k - v1
            m = l + v2
        ElseIf p = 4 Then
            ' Example: q = 3, v1 = 1 give 3, 6, 7, 14, 15, 30, 31 and the solution 62, 63.
            q = MyRandom.Next(4) + 1
            v1 = MyRandom.Next(3) + 1
            If isDecimals Then
                op = "(x 2 + " & v1 * 0.1 & " x 2 + " & v1 * 0.1 & " x 2 + " & v1 * 0.1 & "...)"
            Else
                op = "(x 2 + " & v1 & " x 2 + " & v1 & " x 2 + " & v1 & "...)"
            End If
            e = q
            f = e * 2
            g = f + v1
            h = g * 2
            i = h + v1
            j = i * 2
            k = j + v1
            l = k * 2
            m = l + v1
        ElseIf p = 5 Then
            q = MyRandom.Next(6) + 2
            ' v1 is 1 to q − 1, so each double-then-subtract pair ends higher than it began.
            ' Example: q = 5, v1 = 2 give 5, 10, 8, 16, 14, 28, 26 and the solution 52, 50.
            v1 = MyRandom.Next(q - 1) + 1
            If isDecimals Then
                op = "(x 2 - " & v1 * 0.1 & " x 2 - " & v1 * 0.1 & " x 2 - " & v1 * 0.1 & "...)"
            Else
                op = "(x 2 - " & v1 & " x 2 - " & v1 & " x 2 - " & v1 & "...)"
            End If
            e = q
            f = e * 2
            g = f - v1
            h = g * 2
            i = h - v1
            j = i * 2
            k = j - v1
            l = k * 2
            m = l - v1
        ElseIf p = 6 Then
            q = MyRandom.Next(50)
            ' Steps shrink by one from v1 (7–10) down to v1 − 7, so the last step is 0 to 3 and
            ' never negative; with v1 = 7 the last two terms are equal.
            v1 = MyRandom.Next(4) + 7
            If isDecimals Then
                op = "(+ " & v1 * 0.1 & " + " & (v1 - 1) * 0.1 & " + " & (v1 - 2) * 0.1 & " + " & (v1 - 3) * 0.1 & "...)"
            Else
                op = "(+ " & v1 & " + " & (v1 - 1) & " + " & (v1 - 2) & " + " & (v1 - 3) & "...)"
            End If
            e = q
            f = e + v1
            g = f + (v1 - 1)
            h = g + (v1 - 2)
            i = h + (v1 - 3)
            j = i + (v1 - 4)
            k = j + (v1 - 5)
            l = k + (v1 - 6)
            m = l + (v1 - 7)
        ElseIf p = 7 Then
            q = MyRandom.Next(30)
            v1 = MyRandom.Next(6) + 1
            If isDecimals Then
                op = "(+ " & v1 * 0.1 & " + " & (v1 + 2) * 0.1 & " + " & (v1 + 4) * 0.1 & " + " & (v1 + 6) * 0.1 & " + " _
                & (v1 + 8) * 0.1 & "...)"
            Else
                op = "(+ " & v1 & " + " & (v1 + 2) & " + " & (v1 + 4) & " + " & (v1 + 6) & " + " _
                & (v1 + 8) & "...)"
            End If
            e = q
            f = e + v1
            g = f + v1 + 2
            h = g + v1 + 4
            i = h + v1 + 6
            j = i + v1 + 8
            k = j + v1 + 10
            l = k + v1 + 12
            m = l + v1 + 14
        ElseIf p = 8 Then
            ' The largest total drop is 8·3 + 56 = 80, and the start is at least 90, so the last
            ' term is at least 10.
            q = MyRandom.Next(10) + 90
            v1 = MyRandom.Next(3) + 1
            If isDecimals Then
                op = "(- " & v1 * 0.1 & " - " & (v1 + 2) * 0.1 & " - " & (v1 + 4) * 0.1 & " - " & (v1 + 6) * 0.1 & " - " _
                & (v1 + 8) * 0.1 & "...)"
            Else
                op = "(- " & v1 & " - " & (v1 + 2) & " - " & (v1 + 4) & " - " & (v1 + 6) & " - " _
                & (v1 + 8) & "...)"
            End If
            e = q
            f = e - v1
            g = f - (v1 + 2)
            h = g - (v1 + 4)
            i = h - (v1 + 6)
            j = i - (v1 + 8)
            k = j - (v1 + 10)
            l = k - (v1 + 12)
            m = l - (v1 + 14)
        ElseIf p = 9 Then
            q = MyRandom.Next(50)
            v1 = MyRandom.Next(5) + 2
            If isDecimals Then
                op = "(+ " & v1 * 0.1 & " + " & (v1 + 1) * 0.1 & " + " & (v1 + 2) * 0.1 & " + " & (v1 + 3) * 0.1 & "...)"
            Else
                op = "(+ " & v1 & " + " & (v1 + 1) & " + " & (v1 + 2) & " + " & (v1 + 3) & "...)"
            End If
            e = q
            f = e + v1
            g = f + v1 + 1
            h = g + v1 + 2
            i = h + v1 + 3
            j = i + v1 + 4
            k = j + v1 + 5
            l = k + v1 + 6
            m = l + v1 + 7
        ElseIf p = 10 Then
            ' Like rule 0, but v2 is added instead of subtracted, so every term is higher than the
            ' one before.
            q = MyRandom.Next(60) + 10
            v1 = MyRandom.Next(7) + 2
            v2 = MyRandom.Next(v1) + 1
            If isDecimals Then
                op = "(+ " & v1 * 0.1 & " + " & v2 * 0.1 & " + " & (v1 + 1) * 0.1 & " + " & v2 * 0.1 & " + " & (v1 + 2) * 0.1 & "...)"
            Else
                op = "(+ " & v1 & " + " & v2 & " + " & (v1 + 1) & " + " & v2 & " + " & (v1 + 2) & " + " & v2 & "...)"
            End If
            e = q
            f = e + v1
            g = f + v2
            h = g + (v1 + 1)
            i = h + v2
            j = i + (v1 + 2)
            k = j + v2
            l = k + (v1 + 3)
            m = l + v2
        ElseIf p = 11 Then
            ' The total drop is 4·v1 + 6 + 4·v2, at most 20 + 6 + 20 = 46, and the start is at
            ' least 50, so the last term is at least 4.
            q = MyRandom.Next(50) + 50
            v1 = MyRandom.Next(4) + 2
            v2 = MyRandom.Next(v1) + 1
            If isDecimals Then
                op = "(- " & v1 * 0.1 & " - " & v2 * 0.1 & " - " & (v1 + 1) * 0.1 & " - " & v2 * 0.1 & " - " & (v1 + 2) * 0.1 & "...)"
            Else
                op = "(- " & v1 & " - " & v2 & " - " & (v1 + 1) & " - " & v2 & " - " & (v1 + 2) & " - " & v2 & "...)"
            End If
            e = q
            f = e - v1
            g = f - v2
            h = g - (v1 + 1)
            i = h - v2
            j = i - (v1 + 2)
            k = j - v2
            l = k - (v1 + 3)
            m = l - v2
        End If

        ' Same tenths scaling as in GetEasyPattern.
        If isDecimals Then
            e = e * 0.1
            f = f * 0.1
            g = g * 0.1
            h = h * 0.1
            i = i * 0.1
            j = j * 0.1
            k = k * 0.1
            l = l * 0.1
            m = m * 0.1
        End If

        ' Same format as the easy patterns: seven terms with a trailing separator, then the eighth
        ' and ninth terms and the rule text.
        pattern = e & ", " & f & ", " & g & ", " & h & ", " & i & ", " & j & ", " & k & ", "
        solution = l & ", " & m & " " & op
    End Sub
#End Region 'Pattern Code

#Region "Exercise Code"
    ''' <summary>
    ''' Discards the current items and builds one per value set. ExerciseIndex records the position
    ''' so EditItem can update the matching answer-bank entry.
    ''' </summary>
    Public Sub CreateExercises()
        Items.Clear()
        For i As Integer = 0 To ValueSets.Count - 1
            Dim newExercise As New NumberPatternsExercise(ValueSets(i))
            newExercise.ExerciseIndex = i
            Items.Add(newExercise)
        Next i
    End Sub
    ''' <summary>
    ''' Iterates as the base Exercise type, so unlike RefreshStructure it does not require
    ''' NumberPatternsExercise items.
    ''' </summary>
    Public Sub CreateStructure()
        For Each newExercise As Exercise In Me.Items
            newExercise.CreateStructure()
        Next newExercise
    End Sub
    ''' <summary>
    ''' Fonts and colours are applied before SetAnswerLines measures label widths, and dimensions
    ''' are calculated in a separate pass only after every answer line has its final width.
    ''' </summary>
    Public Sub RefreshStructure()
        For Each newExercise As NumberPatternsExercise In Me.Items
            newExercise.RefreshStructureFormat(Appearance.MyFont, Appearance.MyColor, Appearance.MyKeyColor)
            newExercise.RefreshExerciseNumber(Numbering.MyFont, Numbering.MyColor)
        Next newExercise
        SetAnswerLines()
        For Each newExercise As NumberPatternsExercise In Me.Items
            newExercise.CalculateDimensions()
        Next newExercise
    End Sub
    ''' <summary>
    ''' Two passes: the first finds the widest answer label across all items (0 when there are
    ''' none), and the second gives every item that width, so the answer lines align. Visibility
    ''' follows the AnswerLine option.
    ''' </summary>
    Public Sub SetAnswerLines()
        Dim x As Integer
        Dim isBlank As Boolean = AnswerLine
        Dim largestAnswerLineWidth As Integer
        For Each newExercise As NumberPatternsExercise In Me.Items
            x = newExercise.AcquireAnswerLabelWidth
            If x > largestAnswerLineWidth Then
                largestAnswerLineWidth = x
            End If
        Next newExercise

        For Each newExercise As NumberPatternsExercise In Me.Items
            newExercise.AnswerLineWidth = largestAnswerLineWidth
            newExercise.SetAnswerLineVisibility(isBlank)
        Next newExercise
    End Sub
#End Region 'Exercise Code 

    ''' <summary>
    ''' Reorders value sets and items with the same scrambled index list, so item j and value set j
    ''' stay paired. Entries are cloned into temporary collections, then cloned again into the
    ''' cleared live ones. Items must hold at least as many entries as ValueSets, because both are
    ''' looked up by the same index.
    ''' </summary>
    Public Overrides Sub Shuffle()
        Dim originalOrder As TCollection(Of Integer)
        Dim shuffledExerciseSet As New TCollection(Of NumberPatternsValueSet)
        Dim shuffledExerciseCollection As New ItemCollection

        ' Holds ValueSets.Count indexes; entry j is the old position that moves to position j.
        originalOrder = MyMath.Utilities.GetScrambledIntegers(ValueSets.Count)
        For j As Integer = 0 To ValueSets.Count - 1
            shuffledExerciseSet.Add(CType(ValueSets(originalOrder(j)).Clone, NumberPatternsValueSet))
            shuffledExerciseCollection.Add(CType(Items.Item(originalOrder(j)).Clone, Exercise))
        Next j

        ' Cleared only after both temporary copies are complete, since the loop above reads from
        ' the live collections.
        ValueSets.Clear()
        Items.Clear()

        For Each valueSet As NumberPatternsValueSet In shuffledExerciseSet
            ValueSets.Add(CType(valueSet.Clone, NumberPatternsValueSet))
        Next valueSet

        For Each shuffledExercise As Exercise In shuffledExerciseCollection
            Items.Add(CType(shuffledExercise.Clone, Exercise))
            ' Point the copy back at its reordered value set, so edits and updates reach ValueSets.
            CType(Items(Items.Count - 1), NumberPatternsExercise).ValueSet = ValueSets(Items.Count - 1)
        Next shuffledExercise
    End Sub

#Region "XMLWriter"
    ''' <summary>
    ''' Writes the set as an element named ElementName containing its general properties, the base
    ''' content, and then a ValueSets child with each value set in order. ReadElement expects this
    ''' same nesting, so the two must change together.
    ''' </summary>
    Public Overrides Function WriteElement(ByVal writer As System.Xml.XmlTextWriter) As System.Xml.XmlTextWriter
        If writer Is Nothing Then
            Throw New ArgumentNullException("writer")
        End If
        writer.WriteStartElement(ElementName, "http://www.zallalor.com")
        writer = XmlUtilities.WriteProperties(writer, Me, "General")
        writer = MyBase.WriteElement(writer)

        ' Items are not written; SetupAfterOpen rebuilds them from these value sets.
        writer.WriteStartElement("ValueSets", "http://www.zallalor.com")
        For Each npvs As NumberPatternsValueSet In ValueSets
            writer = npvs.WriteXml(writer)
        Next npvs

        ' Closes the ValueSets element.
        writer.WriteEndElement()
        ' Closes Exercise Set
        writer.WriteEndElement()
        Return writer
    End Function
    ''' <summary>
    ''' Writes only the options, general properties plus base options, with no value sets;
    ''' ReadOptions reads them back.
    ''' </summary>
    Public Overrides Function WriteOptions(ByVal writer As System.Xml.XmlTextWriter) As System.Xml.XmlTextWriter
        If writer Is Nothing Then
            Throw New ArgumentNullException("writer")
        End If
        writer = XmlUtilities.WriteProperties(writer, Me, "General")
        writer = MyBase.WriteOptions(writer)
        Return writer
    End Function
    ''' <summary>
    ''' Mirror of WriteElement: it reads the properties, the base data, then the first ValueSets
    ''' element, searching from the current node itself. It builds one NumberPatternsValueSet per
    ''' child element, each given its own child elements. Sets are appended without clearing
    ''' ValueSets, and a null iterator does nothing.
    ''' </summary>
    Public Overrides Sub ReadElement(ByVal iterator As System.Xml.XPath.XPathNodeIterator)
        If Not (iterator Is Nothing) Then
            XmlUtilities.ReadProperties(iterator, Me, "General")

            MyBase.ReadElement(iterator)
            Dim currentIterator As System.Xml.XPath.XPathNodeIterator
            Dim vsIterator As System.Xml.XPath.XPathNodeIterator
            vsIterator = iterator.Current.SelectDescendants("ValueSets", "http://www.zallalor.com", True)
            ' Moves onto the first match; its element children are the stored value sets.
            vsIterator.MoveNext()
            vsIterator = vsIterator.Current.SelectChildren(System.Xml.XPath.XPathNodeType.Element)
            If vsIterator.Count > 0 Then
                Do While vsIterator.MoveNext
                    Dim vs As New NumberPatternsValueSet
                    currentIterator = vsIterator.Current.SelectChildren(System.Xml.XPath.XPathNodeType.Element)
                    vs.ReadXml(currentIterator)
                    ValueSets.Add(vs)
                Loop
            End If
        End If
    End Sub
    ''' <summary>
    ''' Reads only the options, in the form WriteOptions writes them.
    ''' </summary>
    Public Overrides Sub ReadOptions(ByVal iterator As System.Xml.XPath.XPathNodeIterator)
        If Not (iterator Is Nothing) Then
            XmlUtilities.ReadProperties(iterator, Me, "General")
            MyBase.ReadOptions(iterator)
        End If
    End Sub
    ''' <summary>
    ''' Returns True only when the item is a NumberPatternsExercise whose own Edit returns True. The
    ''' answer-bank entry at its ExerciseIndex is then replaced with the new formatted solution. Any
    ''' other input, including Nothing, returns False.
    ''' </summary>
    Public Overrides Function EditItem(ByVal item As Items.Item) As Boolean
        If (Not item Is Nothing) _
        AndAlso (item.ItemType = ItemTypeEnumeration.Exercise) Then
            Dim numberPatternsExercise As NumberPatternsExercise = TryCast(item, NumberPatternsExercise)
            If numberPatternsExercise IsNot Nothing _
            AndAlso numberPatternsExercise.Edit() Then
                'Update Answer Bank
                AnswerBank.ChangeAnswerBank(numberPatternsExercise.ExerciseIndex, _
                                            numberPatternsExercise.AcquireFormattedSolution())
                Return True
            End If
        End If
        Return False
    End Function
#End Region 'XmlWriter


    ''' <summary>
    ''' MemberwiseClone copies only the reference to the value-set collection, so the copy gets its
    ''' own cloned collection; otherwise both objects would share one ValueSets. The copy is then
    ''' passed to the one-argument Clone overload, whose result is returned.
    ''' </summary>
    Public Overrides Function Clone() As Object
        Dim newNumberPatterns As NumberPatterns = DirectCast(MyBase.MemberwiseClone, NumberPatterns)
        newNumberPatterns._valueSets = DirectCast(ValueSets.Clone(), TCollection(Of NumberPatternsValueSet))
        newNumberPatterns = DirectCast(Clone(newNumberPatterns), NumberPatterns)
        Return newNumberPatterns
    End Function
End Class
