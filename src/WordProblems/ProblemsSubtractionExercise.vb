' Lays out and draws one subtraction word problem as two keyed labels plus an underline. The
' "solution" label holds the answer and the "problem" label holds the text. CreateStructure must
' run first, because every other method looks the labels up by those keys. RefreshStructureFormat
' then fills in the text from the value set and measures the labels. CalculateDimensions or
' ReCalculateDimensions sizes the exercise, and SetLocationLeft and SetLocationTop place its
' parts. The Adjust methods shift parts that are already placed, and Draw shows the answer label
' only when the key is requested.
Imports ZallaLor.MathResourceStudio5.Components
Imports ZallaLor.MathResourceStudio5.Items
Imports System.Xml
Imports System.Drawing

Namespace WordProblems
Public Class ProblemsSubtractionExercise
    Inherits Exercise

#Region " Member Variables "
    ''' <summary>
    ''' Labels are looked up by the keys "solution" and "problem", which CreateStructure assigns,
    ''' and For Each visits them in the order they were added.
    ''' </summary>
    Private m_labels As New XLabelCollection
    Private m_answerLine As New XLine
    ''' <summary>
    ''' The constructor replaces this instance with the caller's value set, which supplies the
    ''' solution and problem text.
    ''' </summary>
    Private m_valueSet As New ProblemsSubtractionValueSet
#End Region

#Region " Constructors "
    Public Sub New(ByVal valueSet As ProblemsSubtractionValueSet)
        m_valueSet = valueSet
    End Sub
#End Region

#Region " Methods "

    ''' <summary>
    ''' Create the exercise structure
    ''' </summary>
    ''' <remarks></remarks>
    Public Overrides Sub CreateStructure()
        ' Clearing first means a repeated call rebuilds the two labels instead of adding a second
        ' pair under the same keys.
        m_labels.Clear()
        Dim answer As New XLabel
        answer.Alignment = System.Drawing.StringAlignment.Near
        m_labels.Add(answer, "solution")

        Dim problem As New XLabel
        problem.Alignment = System.Drawing.StringAlignment.Near
        m_labels.Add(problem, "problem")
    End Sub

    ''' <summary>
    ''' Refreshes the structure format such as color, size or style.
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub RefreshStructureFormat(ByVal font As Font, ByVal color As Color, ByVal keyColor As Color)
        If font Is Nothing Then
            ' When no font is given, the labels fall back to a 12-point sans-serif font.
            font = FontUtilities.GetFullStyleSansSerifFont(12)
        End If
        Me.Color = color
        m_labels("solution").Text = m_valueSet.Solution
        m_labels("problem").Text = m_valueSet.ProblemText

        For Each xLabel As XLabel In m_labels
            xLabel.Font = font
            ' Dimensions are measured after the font is set, since the text was assigned just
            ' above and the size depends on both.
            xLabel.CalculateDimensions()
            xLabel.Color = color
        Next

        ' This runs after the loop, so the key color overrides the general color that the loop
        ' gave every label.
        m_labels("solution").Color = keyColor
        m_answerLine.Color = color
    End Sub

    Public Overrides Sub CalculateDimensions()
        ' Uses the labels' current widths, leaving the problem label's width as it is.
        CalculateInnerWidthHorizontal()
        CalculateInnerHeightHorizontal()
    End Sub

    Public Overrides Sub ReCalculateDimensions(ByVal newWidth As Integer)
        ' The problem label takes all the width left after the numbering area, and its height is
        ' then recalculated for that width. For example, a newWidth of 500 with a numbering width
        ' of 30 gives 470.
        m_labels("problem").Width = newWidth - ExerciseNumberingAreaWidth
        m_labels("problem").CalculateHeight()
        CalculateInnerWidthHorizontal()
        CalculateInnerHeightHorizontal()
    End Sub


    ''' <summary>
    ''' Calculates the InnerWidth and OuterWidth of the XDrawingObject
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub CalculateInnerWidthHorizontal()
        Dim newInnerWidth As Integer
        ' Inner width is the answer label, plus a 4-unit gap, plus the problem label. For example,
        ' 40 + 4 + 300 gives 344, and the outer width adds the numbering area on top of that.
        newInnerWidth += m_labels("solution").Width
        newInnerWidth += 4 'space between answer and problem label

        newInnerWidth += m_labels("problem").Width
        InnerWidth = newInnerWidth
        OuterWidth = newInnerWidth + ExerciseNumberingAreaWidth
    End Sub

    ''' <summary>
    ''' Calculates the InnerHeight and OuterHeight of the XDrawingObject
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub CalculateInnerHeightHorizontal()
        ' Height follows the problem label alone, and the answer label's height plays no part.
        InnerHeight = m_labels("problem").Height
    End Sub

    Public Overrides Function AcquireAnswerLabelWidth() As Integer
        Return m_labels("solution").Width
    End Function

    Public Overrides Sub SetLocationLeft(ByVal left As Integer, ByVal columnWidth As Integer)
        MyBase.SetLocationLeft(left, columnWidth)

        'position all objects - remember that Left and Top is relative to object - not page!
        Dim newLeft As Integer = left + ExerciseNumberingAreaWidth
        ' The answer label starts just right of the numbering area, and the problem label starts
        ' after AnswerLineWidth plus 4. For example, a left of 10, a numbering width of 30 and an
        ' AnswerLineWidth of 50 give 40 and 94.
        m_labels("solution").Left = newLeft

        newLeft += AnswerLineWidth + 4
        m_labels("problem").Left = newLeft

        ' The underline spans AnswerLineWidth, starting at the answer label's left edge.
        m_answerLine.X1 = m_labels("solution").Left
        m_answerLine.X2 = m_labels("solution").Left + AnswerLineWidth
    End Sub

    Public Overrides Sub SetLocationTop(ByVal top As Integer)
        MyBase.SetLocationTop(top)

        For Each xLabel As XLabel In m_labels
            xLabel.Top = Me.Top
        Next

        ' The line sits at the bottom edge of the answer label, and it stays horizontal because Y1
        ' equals Y2.
        m_answerLine.Y1 = m_labels("solution").Top + m_labels("solution").Height
        m_answerLine.Y2 = m_labels("solution").Top + m_labels("solution").Height
    End Sub

    Public Overrides Sub ApplyKeyColorChange(ByVal keyColor As System.Drawing.Color)
        m_labels("solution").Color = keyColor
    End Sub

    Public Overrides Function Edit() As Boolean
        ' This exercise has no editor, so the user gets an information message and the call
        ' reports False.
        MessageBox.Show(My.Resources.MessageNoEditor, My.Application.Info.ProductName, MessageBoxButtons.OK, MessageBoxIcon.Information, MessageBoxDefaultButton.Button1, Utilities.GetMessageBoxOptions())
        Return False
    End Function

    Public Overrides Function AcquireFormattedSolution() As String
        Return m_valueSet.Solution
    End Function

    Public Overrides Sub SetAnswerLineVisibility(ByVal visible As Boolean)
        m_answerLine.Visible = visible
    End Sub


    Public Overrides Sub ApplyFontColorChange(ByVal newColor As Color)
        For Each xLabel As XLabel In m_labels
            ' The answer label is skipped so that it keeps its key color.
            If xLabel.Key <> "solution" Then xLabel.Color = newColor
        Next
        m_answerLine.Color = newColor
    End Sub

    Public Overrides Sub AdjustLocationLeft(ByVal leftAdjustment As Integer)
        MyBase.AdjustLocationLeft(leftAdjustment)

        For Each xLabel As XLabel In m_labels
            xLabel.Left += leftAdjustment
        Next
        m_answerLine.X1 += leftAdjustment
        m_answerLine.X2 += leftAdjustment
    End Sub

    Public Overrides Sub AdjustLocationTop(ByVal topAdjustment As Integer)
        MyBase.AdjustLocationTop(topAdjustment)

        For Each xLabel As XLabel In m_labels
            xLabel.Top += topAdjustment
        Next
        m_answerLine.Y1 += topAdjustment
        m_answerLine.Y2 += topAdjustment
    End Sub

    Public Overrides Function Clone() As Object
        ' MemberwiseClone shares references, so the value set, labels, line and numbering label
        ' are each cloned so that moving the copy leaves the original in place.
        Dim cloned As ProblemsSubtractionExercise = CType(Me.MemberwiseClone, ProblemsSubtractionExercise)
        cloned.m_valueSet = CType(m_valueSet.Clone, ProblemsSubtractionValueSet)
        cloned.m_labels = CType(m_labels.Clone, XLabelCollection)
        cloned.m_answerLine = CType(m_answerLine.Clone, XLine)
        cloned.ExerciseNumber = CType(Me.ExerciseNumber.Clone, XLabel)
        Return cloned
    End Function

    Public Overrides Sub Draw(ByVal graphics As System.Drawing.Graphics, ByVal offsetLeft As Integer, ByVal offsetTop As Integer, ByVal zoom As Single, ByVal myStringFormat As System.Drawing.StringFormat, ByVal drawKey As Boolean)
        Me.ExerciseNumber.Draw(graphics, offsetLeft, offsetTop, zoom, myStringFormat, drawKey)

        For Each xLabel As XLabel In m_labels
            ' The answer label is drawn only when drawKey is True, which separates answer-key
            ' output from student output, and every other label is always drawn.
            If xLabel.Key = "solution" Then
                If drawKey Then
                    xLabel.Draw(graphics, offsetLeft, offsetTop, zoom, myStringFormat, drawKey)
                End If
            Else
                xLabel.Draw(graphics, offsetLeft, offsetTop, zoom, myStringFormat, drawKey)
            End If
        Next
        ' The line's visibility is controlled through SetAnswerLineVisibility.
        If m_answerLine.Visible Then
            m_answerLine.Draw(graphics, offsetLeft, offsetTop, zoom)
        End If

    End Sub

    Public Overrides Function WriteXml(ByVal writer As System.Xml.XmlTextWriter) As System.Xml.XmlTextWriter
        Return Nothing
    End Function

#End Region

End Class
End Namespace
