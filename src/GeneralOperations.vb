' Base for exercise sets whose exercises each have an optional answer line, all sized to the
' widest answer label in the set. Generating draws new data, rebuilds Items and builds each
' structure. Reopening rebuilds the exercises from the loaded data and lays them out at once.
' RefreshStructure makes three ordered passes over Items: apply one shared currency alignment
' factor along with fonts and numbering, size and show or hide the answer lines, then compute
' dimensions.
Imports VisualHint.SmartPropertyGrid
Imports ZallaLor.MathResourceStudio5.DocData
Imports ZallaLor.MathResourceStudio5.Items
Imports ZallaLor.MathResourceStudio5.Enumerations

Public MustInherit Class GeneralOperations
    Inherits ExerciseSet

    Public MustOverride Sub CreateExercises()

    ''' <summary>
    ''' Appends the AnswerLine checkbox to the items returned by GetInitialProperties and returns
    ''' that same enumerator.
    ''' </summary>
    Public Function GetSecondaryProperties(ByVal propGrid As PropertyGrid) As PropertyEnumerator
        If propGrid Is Nothing Then Throw New ArgumentNullException("propGrid")
        Dim e As PropertyEnumerator = Nothing
        Dim p As PropertyEnumerator = Nothing

        e = GetInitialProperties(propGrid)

        p = propGrid.AppendProperty(e, 2, "Answer Lines", Me, "AnswerLine", "")
        p.Property.Feel = propGrid.GetRegisteredFeel("checkbox")
        p.Property.Value.Look = New PropertyCheckboxLook()
        p.Property.Tag = PropertyTagEnumeration.DocumentRefresh
        p.Property.Comment = "Determines whether an answer line is provided for each exercise."

        Return e
    End Function

    ''' <summary>
    ''' The order matters: CreateStructure works on the Items that CreateExercises has just rebuilt.
    ''' </summary>
    Public Overrides Sub ExerciseSetGenerate()
        Me.GenerateNewData()
        Me.CreateExercises()
        Me.CreateStructure()
        MyBase.ExerciseSetGenerate()
    End Sub

    ''' <summary>
    ''' Skips GenerateNewData, so the loaded data is kept, and lays the exercises out immediately
    ''' through RefreshStructure.
    ''' </summary>
    Public Overrides Sub SetupAfterOpen(ByVal width As Integer)
        Me.CreateExercises()
        Me.CreateStructure()
        Me.RefreshStructure()
        MyBase.SetupAfterOpen(width)
    End Sub

    ''' <summary>
    ''' Every item must convert to Exercise. Unlike the two-operand sets, no orientation is passed.
    ''' </summary>
    Public Sub CreateStructure()
        Dim i As Exercise
        Dim enumerator As IEnumerator(Of Item) = Nothing

        Try
            enumerator = Items.GetEnumerator
            Do While enumerator.MoveNext
                i = enumerator.Current
                i.CreateStructure()
            Loop

        Finally
            If TypeOf enumerator Is System.IDisposable Then
                enumerator.Dispose()
            End If
        End Try

    End Sub

    Public Overrides Sub Refresh()
        MyBase.Refresh()
        RefreshStructure()
    End Sub

    ''' <summary>
    ''' The factor is computed once, before the loop, so every exercise aligns its currency to the
    ''' same value.
    ''' </summary>
    Public Sub RefreshStructure()
        Dim h As GeneralExercise
        Dim enumerator As IEnumerator(Of Item) = Nothing
        Dim enumerator2 As IEnumerator(Of Item) = Nothing
        Dim currencyAlignmentFactor As Integer

        'retrieve the currency alignment factor for all exercises
        currencyAlignmentFactor = AcquireCurrencyAlignmentFactor()

        Try
            enumerator = Items.GetEnumerator
            Do While enumerator.MoveNext
                h = enumerator.Current
                'refreshes the structure font and color information
                h.CurrencyAlignmentFactor = currencyAlignmentFactor
                h.RefreshStructureFormat(Appearance.MyFont, Appearance.MyColor, Appearance.MyKeyColor)
                'refreshes the exercise number
                h.RefreshExerciseNumber(Numbering.MyFont, Numbering.MyColor)
            Loop

        Finally
            If TypeOf enumerator Is System.IDisposable Then
                enumerator.Dispose()
            End If
        End Try

        ' Runs between the passes, so every answer label is formatted before widths are compared,
        ' and every line width is set before dimensions are calculated.
        SetAnswerLines()

        'now that objects have been refreshed, calculate the dimensions
        'keep in its own loop
        Try
            enumerator2 = Items.GetEnumerator
            Do While enumerator2.MoveNext
                h = enumerator2.Current
                'calculates values based on the locations of the structure
                h.CalculateDimensions()
            Loop

        Finally
            If TypeOf enumerator2 Is System.IDisposable Then
                enumerator2.Dispose()
            End If
        End Try

    End Sub

    ''' <summary>
    ''' Recomputes each exercise's solution, in Items order.
    ''' </summary>
    Public Sub CalculateSolutions()
        Dim enumerator As IEnumerator(Of Item) = Nothing
        Dim ex As Exercise

        Try
            enumerator = Me.Items.GetEnumerator
            Do While enumerator.MoveNext()
                ex = CType(enumerator.Current, Exercise)
                ex.CalculateSolution()
            Loop

        Finally
            If TypeOf enumerator Is System.IDisposable Then
                enumerator.Dispose()
            End If
        End Try

    End Sub

    ''' <summary>
    ''' The first pass finds the largest AcquireAnswerLabelWidth, which stays 0 when Items is empty.
    ''' The second pass gives that width and the AnswerLine flag to every exercise. For example,
    ''' label widths of 20, 55 and 40 give every answer line a width of 55, whether it is shown or
    ''' hidden.
    ''' </summary>
    Public Sub SetAnswerLines()
        Dim bobe As Exercise
        Dim show As Boolean
        Dim width As Integer
        Dim currentWidth As Integer
        Dim enumerator As IEnumerator(Of Item) = Nothing
        Dim enumerator2 As IEnumerator(Of Item) = Nothing

        show = AnswerLine

        Try
            enumerator = Items.GetEnumerator
            Do While enumerator.MoveNext
                bobe = enumerator.Current
                currentWidth = bobe.AcquireAnswerLabelWidth
                If currentWidth > width Then width = currentWidth
            Loop

        Finally
            If TypeOf enumerator Is System.IDisposable Then
                enumerator.Dispose()
            End If
        End Try

        Try
            enumerator2 = Items.GetEnumerator
            Do While enumerator2.MoveNext
                bobe = enumerator2.Current
                bobe.AnswerLineWidth = width
                bobe.SetAnswerLineVisibility(show)
            Loop

        Finally
            If TypeOf enumerator2 Is System.IDisposable Then
                enumerator2.Dispose()
            End If
        End Try

    End Sub

    Public Overrides Function Clone() As Object
        Return Nothing
    End Function

    Public Overrides Function EditItem(ByVal item As Item) As Boolean
        Dim result As Boolean
        Return result
    End Function

    Public Overrides Sub GenerateNewData()

    End Sub


End Class
