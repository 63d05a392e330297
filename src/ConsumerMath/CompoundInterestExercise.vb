' Lays out and draws one compound-interest exercise as a single row: a solution label, then the
' problem text, with an answer line under the solution slot. CreateStructure must run first,
' because it builds the two labels that every later method looks up by the keys "solution" and
' "problem". RefreshStructureFormat then fills their text and sets font and colours. Only after
' that do the dimension and location methods size and place the labels and the line next to the
' numbering area.
Option Explicit On
Option Strict On

Imports ZallaLor.MathResourceStudio5.Components
Imports ZallaLor.MathResourceStudio5.Items

Namespace ConsumerMath
Public Class CompoundInterestExercise
    Inherits ZallaLor.MathResourceStudio5.Items.Exercise

    Private m_labels As New XLabelCollection
    Private m_answerLine As New XLine
    Private m_valueSet As New CompoundInterestValueSet


    Public Sub New(ByVal valueSet As CompoundInterestValueSet)
        m_valueSet = valueSet

    End Sub

    Public Overrides Sub CreateStructure()
        ' Clearing first means a repeated call leaves just these two labels rather than adding
        ' more.
        m_labels.Clear()

        Dim newComponent As New XLabel
        newComponent.Alignment = StringAlignment.Near

        m_labels.Add(newComponent, "solution")

        newComponent = New XLabel
        newComponent.Alignment = StringAlignment.Near
        m_labels.Add(newComponent, "problem")

    End Sub

    Public Overloads Sub RefreshStructureFormat(ByVal font As Font, ByVal color As Color, ByVal keyColor As Color)

        ' A missing font falls back to a 12-point sans-serif so the labels can still be measured.
        If font Is Nothing Then font = FontUtilities.GetFullStyleSansSerifFont(12)
        Me.Color = color


        '//set the texts
        m_labels("solution").Text = m_valueSet.Solution
        m_labels("problem").Text = m_valueSet.ProblemText


        For Each child As XLabel In m_labels
            child.Font = font
            ' Each label is measured right after its font is set, since its size depends on the
            ' font, so the text must already be assigned above.
            child.CalculateDimensions()
            child.Color = color
        Next

        ' This replaces the colour from the loop, so the solution shows in the key colour.
        m_labels("solution").Color = keyColor

        m_answerLine.Color = color

    End Sub

    Public Overrides Sub CalculateDimensions()

        CalculateInnerWidthHorizontal()

        CalculateInnerHeightHorizontal()

    End Sub
    Public Overloads Sub ReCalculateDimensions(ByVal newWidth As Integer)
        ' The problem label gets the width left after the numbering area: 500 with a 30-wide area
        ' gives 470. Its height is then recomputed for that width.
        m_labels("problem").Width = newWidth - ExerciseNumberingAreaWidth
        m_labels("problem").CalculateHeight()

        CalculateInnerWidthHorizontal()
        CalculateInnerHeightHorizontal()
    End Sub

    Private Sub CalculateInnerWidthHorizontal()
        Dim newWidth As Integer
        newWidth += m_labels("solution").Width
        ' Inner width is the solution width, a 4-unit gap, then the problem width, so 60 + 4 + 300
        ' gives 364. The outer width adds the numbering area.
        newWidth += 4
        newWidth += m_labels("problem").Width


        Me.InnerWidth = (newWidth)

        Me.OuterWidth = (newWidth + ExerciseNumberingAreaWidth)


    End Sub
    Private Sub CalculateInnerHeightHorizontal()
        ' Only the problem label's height counts here, and the solution label's height is ignored.
        Me.InnerHeight = (m_labels("problem").Height)
    End Sub

    Public Overrides Function AcquireAnswerLabelWidth() As Integer
        Return m_labels("solution").Width
    End Function

    Public Overrides Sub SetLocationLeft(ByVal left As Integer, ByVal columnWidth As Integer)
        MyBase.SetLocationLeft(left, columnWidth)

        Dim currentLeft As Integer = left + ExerciseNumberingAreaWidth
        m_labels("solution").Left = currentLeft
        ' The problem starts after the fixed AnswerLineWidth plus 4, not after the solution's
        ' measured width. With left 10, a numbering area of 30 and AnswerLineWidth 80, the
        ' solution is at 40 and the problem at 124.
        currentLeft += AnswerLineWidth + 4

        m_labels("problem").Left = currentLeft

        m_answerLine.X1 = CInt(m_labels("solution").Left())
        m_answerLine.X2 = CInt(m_labels("solution").Left + AnswerLineWidth)

    End Sub

    Public Overrides Sub SetLocationTop(ByVal top As Integer)
        MyBase.SetLocationTop(top)

        For Each child As XLabel In m_labels
            child.Top = Me.Top()
        Next
        ' Both ends share one Y, so the line runs level along the bottom edge of the solution
        ' label.
        m_answerLine.Y1 = m_labels("solution").Top + CInt(m_labels("solution").Height())
        m_answerLine.Y2 = m_labels("solution").Top + CInt(m_labels("solution").Height())


    End Sub

    Public Overrides Sub ApplyKeyColorChange(ByVal keyColor As Color)
        m_labels("solution").Color = keyColor

    End Sub

    Public Overrides Function Edit() As Boolean
        MessageBox.Show(My.Resources.MessageNoEditor, My.Application.Info.ProductName, MessageBoxButtons.OK, MessageBoxIcon.Information, MessageBoxDefaultButton.Button1, Utilities.GetMessageBoxOptions)
    End Function

    Public Overrides Function AcquireFormattedSolution() As String
        Return m_valueSet.Solution
    End Function

    Public Overrides Sub SetAnswerLineVisibility(ByVal visible As Boolean)
        m_answerLine.Visible = visible
    End Sub

    Public Overrides Sub ApplyFontColorChange(ByVal newColor As Color)
        For Each child As XLabel In m_labels
            ' The solution label is skipped so it keeps its key colour.
            If child.Key <> "solution" Then child.Color = newColor
        Next
        m_answerLine.Color = newColor
    End Sub

    Public Overrides Sub AdjustLocationLeft(ByVal leftAdjustment As Integer)
        MyBase.AdjustLocationLeft(leftAdjustment)
        For Each child As XLabel In m_labels
            child.Left += leftAdjustment
        Next

        m_answerLine.X1 += leftAdjustment
        m_answerLine.X2 += leftAdjustment
    End Sub
    Public Overrides Sub AdjustLocationTop(ByVal topAdjustment As Integer)
        MyBase.AdjustLocationTop(topAdjustment)
        For Each child As XLabel In m_labels
            child.Top += topAdjustment
        Next

        m_answerLine.Y1 += topAdjustment
        m_answerLine.Y2 += topAdjustment

    End Sub

    Public Overrides Function Clone() As Object
        ' MemberwiseClone shares reference fields, so the value set, labels, line and number label
        ' are cloned below to keep the copy's components apart from the original's.
        Dim newEx As CompoundInterestExercise = CType(Me.MemberwiseClone, CompoundInterestExercise)

        newEx.m_valueSet = CType(Me.m_valueSet.Clone, CompoundInterestValueSet)

        newEx.m_labels = CType(m_labels.Clone, XLabelCollection)
        newEx.m_answerLine = CType(m_answerLine.Clone, XLine)

        newEx.ExerciseNumber = CType(Me.ExerciseNumber.Clone, Components.XLabel)

        Return newEx

    End Function

    Public Overrides Sub Draw(ByVal graphics As System.Drawing.Graphics, ByVal offsetLeft As Integer, ByVal offsetTop As Integer, ByVal zoom As Single, ByVal myStringFormat As StringFormat, ByVal drawKey As Boolean)
        Me.ExerciseNumber.Draw(graphics, offsetLeft, offsetTop, zoom, myStringFormat, drawKey)
        For Each child As XLabel In m_labels
            ' The solution is the answer key, so it is drawn only when drawKey is set.
            If child.Key = "solution" Then
                If drawKey Then
                    child.Draw(graphics, offsetLeft, offsetTop, zoom, myStringFormat, drawKey)
                End If
            Else
                child.Draw(graphics, offsetLeft, offsetTop, zoom, myStringFormat, drawKey)
            End If
        Next
        If m_answerLine.Visible Then
            m_answerLine.Draw(graphics, offsetLeft, offsetTop, zoom)
        End If
    End Sub

    Public Overrides Function WriteXml(ByVal writer As System.Xml.XmlTextWriter) As System.Xml.XmlTextWriter


        Return Nothing
    End Function

End Class
End Namespace
