' Adapts one equation expression to the exercise interface by forwarding color, answer-line,
' positioning, drawing and XML calls to that expression. The exercise itself adds only the
' numbering label, horizontal padding and the "None" text for an empty answer. Both the base class
' and the expression receive every position change, so their coordinates stay in step. Cloning
' copies the expression and the number label, so the copy is independent of the original.
Imports System.Xml
Imports ZallaLor.MathResourceStudio5.Components
Imports ZallaLor.MathResourceStudio5.Items

Namespace Algebra
Public Class EquationsDefinedVariableExercise
    Inherits Exercise

    Public Property Expression() As EquationsDefinedVariableExpression

    Public Sub New(ByVal expression As EquationsDefinedVariableExpression)
        Me.Expression = expression
    End Sub

    Public Overrides Sub CreateStructure()

    End Sub

    Public Overrides Function AcquireAnswerLabelWidth() As Integer
        Return Me.Expression.AcquireAnswerWidth
    End Function

    Public Overrides Sub SetAnswerLineVisibility(ByVal visible As Boolean)
        Me.Expression.SetAnswerLineVisibility(visible)
    End Sub

    Public Overrides Sub ApplyFontColorChange(ByVal newColor As Color)
        Me.Expression.ApplyFontColorChange(newColor)
    End Sub

    Public Sub RefreshStructureFormat(ByVal font As Font, ByVal color As Color, ByVal keyColor As Color)
        Me.Expression.Refresh(font, color, keyColor)
    End Sub

    Public Overrides Sub ApplyKeyColorChange(ByVal keyColor As Color)
        Me.Expression.RefreshKeyColor(keyColor)
    End Sub

    Public Overrides Sub CalculateDimensions()
        ' The expression width gets 4 units of padding on each side. For example, an expression
        ' width of 100 gives an InnerWidth of 108, and a numbering area of 30 then gives an
        ' OuterWidth of 138.
        Me.InnerWidth = Me.Expression.CalculateWidth + 4 + 4
        Me.OuterWidth = Me.InnerWidth + Me.ExerciseNumberingAreaWidth
        Me.InnerHeight = Me.Expression.CalculateHeight
    End Sub

    Public Overrides Sub SetLocationLeft(ByVal left As Integer, ByVal columnWidth As Integer)
        MyBase.SetLocationLeft(left, columnWidth)
        ' The numbering area width and the same 4-unit padding used in CalculateDimensions are
        ' passed so that the expression starts to the right of the exercise number.
        Me.Expression.SetLocationLeft(left, Me.ExerciseNumberingAreaWidth, 4, columnWidth)
    End Sub

    Public Overrides Sub SetLocationTop(ByVal top As Integer)
        MyBase.SetLocationTop(top)
        Me.Expression.SetLocationTop(top)
    End Sub

    Public Overrides Sub AdjustLocationLeft(ByVal leftAdjustment As Integer)
        MyBase.AdjustLocationLeft(leftAdjustment)
        Me.Expression.AdjustLocationLeft(leftAdjustment)
    End Sub

    Public Overrides Sub AdjustLocationTop(ByVal topAdjustment As Integer)
        MyBase.AdjustLocationTop(topAdjustment)
        Me.Expression.AdjustLocationTop(topAdjustment)
    End Sub

    Public Overrides Sub Draw(ByVal graphics As System.Drawing.Graphics, ByVal offsetLeft As Integer, ByVal offsetTop As Integer, ByVal zoom As Single, ByVal myStringFormat As System.Drawing.StringFormat, ByVal drawKey As Boolean)
        ' The number label and the expression are drawn with the same offsets and zoom, so they
        ' line up at any scale.
        Me.ExerciseNumber.Draw(graphics, offsetLeft, offsetTop, zoom, myStringFormat, drawKey)
        Me.Expression.Draw(graphics, offsetLeft, offsetTop, zoom, myStringFormat, drawKey)
    End Sub

    Public Overrides Function WriteXml(ByVal writer As System.Xml.XmlTextWriter) As System.Xml.XmlTextWriter
        ' A missing writer is returned unchanged, and nothing is written.
        If writer Is Nothing = False Then
            'Start main tag
            writer.WriteStartElement("Exercise")
            'Write expression
            writer = Me.Expression.WriteXml(writer)
            'End main tag
            writer.WriteEndElement()
        End If
        Return writer
    End Function

    Public Overrides Function AcquireFormattedSolution() As String
        Dim result As String = String.Empty
        ' An empty answer is shown as the word "None" in the solution text.
        If Me.Expression.Answer = String.Empty Then
            result = "None"
        Else
            result = Me.Expression.Answer
        End If
        Return result
    End Function

    Public Overrides Function Edit() As Boolean
        ' This only shows an information message; nothing about the exercise changes.
        MessageBox.Show(My.Resources.MessageNoEditor, My.Application.Info.ProductName, _
                        MessageBoxButtons.OK, MessageBoxIcon.Information, _
                        MessageBoxDefaultButton.Button1, Utilities.GetMessageBoxOptions)
    End Function

    Public Overrides Function Clone() As Object
        ' MemberwiseClone shares references, so the expression and the number label are replaced
        ' with their own clones.
        Dim result As EquationsDefinedVariableExercise = DirectCast(Me.MemberwiseClone, EquationsDefinedVariableExercise)
        result.Expression = DirectCast(Me.Expression.Clone, EquationsDefinedVariableExpression)
        result.ExerciseNumber = DirectCast(Me.ExerciseNumber.Clone, XLabel)
        Return result
    End Function
End Class
End Namespace
