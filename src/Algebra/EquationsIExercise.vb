' Wraps a single EquationsExpression as a worksheet exercise and forwards most of its work to that
' expression: answer width, answer-line visibility, colour changes, layout, drawing and XML
' output. The base class keeps the exercise number label and numbering area, while the expression
' keeps its own positions. Each location method therefore updates both so they stay aligned.
' Editing only shows a message. Cloning swaps the shallow-copied expression and number label for
' their own clones.
Namespace Algebra
Public Class EquationsIExercise
    Inherits Items.Exercise

    Public Property Expression As EquationsExpression

    ''' <summary>
    ''' Almost every member dereferences Expression, so it must be set to a non-Nothing value here.
    ''' </summary>
    Public Sub New(ByVal newExpression As EquationsExpression) 'Create New Problem
        MyBase.New()
        Me.Expression = newExpression
    End Sub

    Public Overrides Sub CreateStructure() 'HELPER
        'Do nothing
    End Sub

    Public Overrides Function AcquireAnswerLabelWidth() As Integer
        Return Expression.AcquireAnswerWidth()
    End Function

    Public Overrides Sub SetAnswerLineVisibility(ByVal visible As Boolean)
        Expression.SetAnswerLineVisibility(visible)
    End Sub

    Public Overrides Sub ApplyFontColorChange(ByVal newColor As System.Drawing.Color) 'HELPER
        Expression.ApplyFontColorChange(newColor)
    End Sub

    ''' <summary>
    ''' Not an override, so callers must call it directly to apply a font, text colour and key
    ''' colour together.
    ''' </summary>
    Public Sub RefreshStructureFormat(ByVal font As Font, ByVal color As Color, ByVal keyColor As Color)
        Expression.Refresh(font, color, keyColor)
    End Sub

    Public Overrides Sub ApplyKeyColorChange(ByVal keyColor As System.Drawing.Color) 'HELPER
        Expression.RefreshKeyColor(keyColor)
    End Sub

#Region "Layout"
    Public Overrides Sub CalculateDimensions()
        ' For example, an expression 100 wide gives an inner width of 108 and an outer width of
        ' 108 plus the numbering area width.
        MyBase.InnerWidth = Expression.CalculateWidth + 4 + 4  'Sidebar
        MyBase.OuterWidth = MyBase.InnerWidth + MyBase.ExerciseNumberingAreaWidth
        MyBase.InnerHeight = Expression.CalculateHeight()
    End Sub

    Public Overrides Sub SetLocationLeft(ByVal left As Integer, ByVal columnWidth As Integer)
        MyBase.SetLocationLeft(left, columnWidth)
        ' The base places the exercise number first. The expression is then placed from the same
        ' left edge, the numbering area width and a 4-unit margin.
        Expression.SetLocationLeft(left, MyBase.ExerciseNumberingAreaWidth, 4, columnWidth)
    End Sub

    Public Overrides Sub SetLocationTop(ByVal top As Integer)
        MyBase.SetLocationTop(top)
        Expression.SetLocationTop(top)
    End Sub

    ''' <summary>
    ''' Adjustments are deltas, applied equally to the base and the expression.
    ''' </summary>
    Public Overrides Sub AdjustLocationLeft(ByVal leftAdjustment As Integer)
        MyBase.AdjustLocationLeft(leftAdjustment)
        Expression.AdjustLocationLeft(leftAdjustment)
    End Sub

    Public Overrides Sub AdjustLocationTop(ByVal topAdjustment As Integer)
        MyBase.AdjustLocationTop(topAdjustment)
        Expression.AdjustLocationTop(topAdjustment)
    End Sub
#End Region

#Region "Draw"
    Public Overrides Sub Draw(ByVal graphics As Graphics, ByVal offsetLeft As Integer, ByVal offsetTop As Integer, ByVal zoom As Single, ByVal myStringFormat As StringFormat, ByVal drawKey As Boolean)
        ' The number label and the expression use identical offsets and zoom, so they scale
        ' together.
        MyBase.ExerciseNumber.Draw(graphics, offsetLeft, offsetTop, zoom, myStringFormat, drawKey)
        Expression.Draw(graphics, offsetLeft, offsetTop, zoom, myStringFormat, drawKey)
    End Sub
#End Region

#Region "Save"
    Public Overrides Function WriteXml(ByVal writer As Xml.XmlTextWriter) As Xml.XmlTextWriter
        ' A Nothing writer is returned unchanged and nothing is written.
        If writer IsNot Nothing Then
            writer.WriteStartElement("Exercise")
            ' Reassigned so the end element goes to whatever writer the expression returns.
            writer = Expression.WriteXml(writer)
            writer.WriteEndElement()
        End If
        Return writer
    End Function
#End Region

    Public Overrides Function AcquireFormattedSolution() As String
        Dim ans As String = String.Empty
        ' In Visual Basic, Nothing also equals String.Empty here, so a missing answer also yields
        ' "None".
        If Expression.Answer = String.Empty Then
            ans = "None"
        Else
            ans = Expression.Answer
        End If
        Return ans
    End Function

#Region "Edit"
    Public Overrides Function Edit() As Boolean
        ' There is no Return, so this always yields False after showing the message.
        MessageBox.Show(My.Resources.MessageNoEditor, My.Application.Info.ProductName, MessageBoxButtons.OK, MessageBoxIcon.Information, MessageBoxDefaultButton.Button1, Utilities.GetMessageBoxOptions())
    End Function
#End Region

#Region "Clone"

    Public Overrides Function Clone() As Object
        ' MemberwiseClone shares references, so the next two lines replace them with clones.
        Dim copy As EquationsIExercise = DirectCast(MemberwiseClone(), EquationsIExercise)
        copy.Expression = DirectCast(Expression.Clone(), EquationsExpression)
        copy.ExerciseNumber = DirectCast(ExerciseNumber.Clone(), Components.XLabel)

        Return copy
    End Function

#End Region
End Class
End Namespace
