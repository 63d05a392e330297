' Lays out and draws one wages exercise as two left-aligned labels, an answer label keyed
' "solution" and a problem label keyed "problem", with an answer line beneath the answer. The text
' of both labels comes from the WagesValueSet passed to the constructor. CreateStructure must run
' before RefreshStructureFormat and the layout methods, because they all look up the labels by
' those keys. Sizes are computed first. SetLocationLeft and SetLocationTop then place the labels
' and the line using the base class's numbering area and answer line width, and the Adjust methods
' shift every piece by the same offset.
Imports System.Drawing
Imports System.Xml

Imports ZallaLor.MathResourceStudio5.Items
Imports ZallaLor.MathResourceStudio5.Components

Namespace ConsumerMath
Public Class WagesExercise
    Inherits Exercise

    ''' <summary>
    ''' Keyed collection: every lookup below uses "solution" or "problem", and each loop over it
    ''' treats both labels alike.
    ''' </summary>
    Private m_labels As New XLabelCollection
    Private m_answerLine As New XLine
    ''' <summary>
    ''' The constructor replaces this with its argument.
    ''' </summary>
    Private m_valueSet As New WagesValueSet

    Public Sub New(ByVal valueSet As WagesValueSet)
        Me.m_valueSet = valueSet
    End Sub

    Public Overrides Sub CreateStructure()

        ' Clear the current collection so we don't accumulate objects repeatedly.
        m_labels.Clear()

        Dim label As New XLabel
        With label
            .Alignment = StringAlignment.Near
        End With
        m_labels.Add(label, "solution")

        label = New XLabel
        label.Alignment = StringAlignment.Near
        m_labels.Add(label, "problem")

    End Sub

    Public Sub RefreshStructureFormat(ByVal font As Font, ByVal color As Color, ByVal keyColor As Color)

        If font Is Nothing Then
            ' When no font is given, a 12-point sans-serif font is used.
            font = FontUtilities.GetFullStyleSansSerifFont(12)
        End If

        Me.Color = color

        m_labels.Item("solution").Text = m_valueSet.Solution
        m_labels.Item("problem").Text = m_valueSet.ProblemText

        ' Every label first takes the font color; the solution label is recolored with keyColor
        ' after the loop, so the key color wins.
        For Each label As XLabel In Me.m_labels
            With label
                .Font = font
                ' Each label is measured only after its font is set, since its size depends on the
                ' font.
                .CalculateDimensions()
                .Color = color
            End With
        Next

        ' Set the key characteristics.
        m_labels.Item("solution").Color = keyColor
        Me.m_answerLine.Color = color

    End Sub
    Public Overrides Sub CalculateDimensions()

        ' Calculate the width and height of the exercise element.
        CalculateInnerWidthHorizontal()
        CalculateInnerHeightHorizontal()

    End Sub
    Public Overrides Sub ReCalculateDimensions(ByVal newWidth As Integer)

        ' The problem label fills the width left after the numbering area, e.g. newWidth 400 with
        ' a 30-wide numbering area gives 370; its height is then recomputed for that width before
        ' the totals are redone.
        m_labels("problem").Width = newWidth - ExerciseNumberingAreaWidth
        m_labels("problem").CalculateHeight()

        ' Calculate the width and height of the exercise element.
        CalculateInnerWidthHorizontal()
        CalculateInnerHeightHorizontal()

    End Sub
    Private Sub CalculateInnerWidthHorizontal()

        Dim width As Integer
        ' Inner width is the solution width plus a 4-pixel gap plus the problem width; outer width
        ' adds the numbering area.
        width += m_labels("solution").Width
        width += 4
        width += m_labels("problem").Width
        Me.InnerWidth = width
        Me.OuterWidth = width + ExerciseNumberingAreaWidth

    End Sub
    Private Sub CalculateInnerHeightHorizontal()

        ' Only the problem label determines the height.
        Me.InnerHeight = m_labels("problem").Height

    End Sub
    Public Overrides Function AcquireAnswerLabelWidth() As Integer

        Return m_labels.Item("solution").Width

    End Function
    Public Overrides Sub SetLocationLeft(ByVal left As Integer, ByVal columnWidth As Integer)
        MyBase.SetLocationLeft(left, columnWidth)

        ' Position the answer.
        Dim margin As Integer = left + ExerciseNumberingAreaWidth
        ' Example: left 50, numbering width 30 and AnswerLineWidth 80 put the solution at 80, the
        ' problem at 164, and the line from 80 to 160.
        m_labels.Item("solution").Left = margin

        ' Move margin over to after the answer line.
        margin += Me.AnswerLineWidth + 4

        ' Move over exercise value.
        m_labels.Item("problem").Left = margin

        ' Record x locations of answer line.
        m_answerLine.X1 = m_labels.Item("solution").Left
        m_answerLine.X2 = m_labels.Item("solution").Left + Me.AnswerLineWidth

    End Sub
    Public Overrides Sub SetLocationTop(ByVal top As Integer)
        MyBase.SetLocationTop(top)

        ' Position the value.
        For Each label As XLabel In Me.m_labels
            With label
                ' Both labels share the exercise top set by the base call.
                .Top = Me.Top
            End With
        Next

        ' Record y locations of answer line.
        m_answerLine.Y1 = m_labels.Item("solution").Top + m_labels.Item("solution").Height
        ' Y1 and Y2 are equal, so the line runs horizontally along the bottom of the solution
        ' label, e.g. top 100 with height 20 gives y 120.
        m_answerLine.Y2 = m_labels.Item("solution").Top + m_labels.Item("solution").Height

    End Sub
    Public Overrides Sub ApplyKeyColorChange(ByVal keyColor As System.Drawing.Color)

        m_labels.Item("solution").Color = keyColor

    End Sub
    Public Overrides Function Edit() As Boolean

        ' The user is told that this exercise has no editor, and the function returns its default
        ' value, False.
        MessageBox.Show(My.Resources.MessageNoEditor, My.Application.Info.ProductName, MessageBoxButtons.OK, MessageBoxIcon.Information, MessageBoxDefaultButton.Button1, Utilities.GetMessageBoxOptions)

    End Function
    Public Overrides Function AcquireFormattedSolution() As String

        Return m_valueSet.Solution

    End Function
    Public Overrides Sub SetAnswerLineVisibility(ByVal visible As Boolean)
        m_answerLine.Visible = visible
    End Sub
    Public Overrides Sub ApplyFontColorChange(ByVal newColor As System.Drawing.Color)

        For Each label As XLabel In Me.m_labels
            With label
                .Color = newColor
            End With
        Next

        m_answerLine.Color = newColor

    End Sub
    Public Overrides Sub AdjustLocationLeft(ByVal leftAdjustment As Integer)
        MyBase.AdjustLocationLeft(leftAdjustment)

        For Each label As XLabel In Me.m_labels
            With label
                ' Moving the labels and the line by the same offset keeps the layout set by
                ' SetLocationLeft.
                .Left += leftAdjustment
            End With
        Next

        ' Record x locations of answer line.
        With m_answerLine

            .X1 += leftAdjustment
            .X2 += leftAdjustment

        End With

    End Sub
    Public Overrides Sub AdjustLocationTop(ByVal topAdjustment As Integer)
        MyBase.AdjustLocationTop(topAdjustment)

        For Each label As XLabel In Me.m_labels
            With label
                ' Same vertical shift for the labels and the line, so the line stays under the
                ' solution.
                .Top += topAdjustment
            End With
        Next

        ' Record y locations of answer line.
        With m_answerLine

            .Y1 += topAdjustment
            .Y2 += topAdjustment

        End With

    End Sub
    Public Overrides Function Clone() As Object

        ' MemberwiseClone shares reference fields, so the value set, labels, line and exercise
        ' number are cloned separately to make the copy independent.
        Dim temp As WagesExercise = CType(Me.MemberwiseClone, WagesExercise)
        temp.m_valueSet = CType(Me.m_valueSet.Clone(), WagesValueSet)
        temp.m_labels = CType(Me.m_labels.Clone(), XLabelCollection)
        temp.m_answerLine = CType(m_answerLine.Clone(), XLine)
        temp.ExerciseNumber = CType(Me.ExerciseNumber.Clone(), XLabel)

        Return temp

    End Function
    Public Overrides Sub Draw(ByVal graphics As Graphics, ByVal offsetLeft As Integer, ByVal offsetTop As Integer, ByVal zoom As Single, ByVal myStringFormat As StringFormat, ByVal drawKey As Boolean)

        ' Draw the exercise number.
        Me.ExerciseNumber.Draw(graphics, offsetLeft, offsetTop, zoom, myStringFormat, drawKey)

        For Each label As XLabel In Me.m_labels
            ' The solution label is drawn only when drawKey is set, so the answer appears only on
            ' the key; the problem label is always drawn.
            If label.Key = "solution" Then

                ' Draw the answers.
                If drawKey = True Then
                    label.Draw(graphics, offsetLeft, offsetTop, zoom, myStringFormat, drawKey)
                End If
            Else

                ' Draw all values.
                label.Draw(graphics, offsetLeft, offsetTop, zoom, myStringFormat, drawKey)
            End If
        Next

        ' Draw the answer line (if any).
        If Me.m_answerLine.Visible Then
            m_answerLine.Draw(graphics, offsetLeft, offsetTop, zoom)
        End If

    End Sub
    Public Overrides Function WriteXml(ByVal writer As System.Xml.XmlTextWriter) As System.Xml.XmlTextWriter

    End Function

End Class
End Namespace
