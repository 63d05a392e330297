Namespace Geometry
Public Class MeasuringRectanglesEditor

    Public Sub New()
        ' This call is required by the Windows Form Designer.
        InitializeComponent()
    End Sub
    ''' <summary>
    ''' Runs on every activation, not only the first, so the width is selected again whenever the
    ''' dialog regains focus, and typing replaces the whole value.
    ''' </summary>
    Private Sub MyEditor_Activated(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Activated
        ' Set focus to the input value and select the number value.
        Me.TextBox1.Focus()
        Me.TextBox1.SelectionStart = 0
        Me.TextBox1.SelectionLength = Me.TextBox1.Text.Length
    End Sub
    ''' <summary>
    ''' Lets through digits and control keys such as Backspace. Char.IsNumber also accepts other
    ''' Unicode numerals, and Ctrl+V passes as a control key, so the text can still fail to parse.
    ''' IsValidEdit checks it again.
    ''' </summary>
    Private Sub TextBox1_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox1.KeyPress
        Dim keyPressValid As Boolean = True
        If keyPressValid = Char.IsNumber(e.KeyChar) Then
            'Change e.Handled not true means the control keeps the key.
            e.Handled = False
        ElseIf keyPressValid = Char.IsControl(e.KeyChar) Then
            'Change e.Handled not true means the control keeps the key.
            e.Handled = False
        Else
            'Change e.Handled to value "true" means the control consumes the key.
            e.Handled = True
        End If
    End Sub
    ''' <summary>
    ''' Each failed check shows a message, selects the offending box and returns False, so the
    ''' dialog stays open.
    ''' </summary>
    Private Function IsValidEdit() As Boolean
        'Check #1 - Must be integer.
        Dim i As Integer
        If Not Integer.TryParse(TextBox1.Text, i) Then
            MsgBox("Not a valid number.", MsgBoxStyle.Exclamation, Application.ProductName)
            TextBox1.SelectionStart = 0
            TextBox1.SelectionLength = 20
            TextBox1.Focus()
            Return False
        End If
        ' Check #2 - Must be >= 25 and <= 1300.
        Dim w As Integer = CInt(TextBox1.Text)
        Dim h As Integer = w
        ' Only the width is range-checked. The height only has to parse as an integer.
        Select Case h
            Case Is > 1300
                MsgBox("Value cannot be greater than 1300.", MsgBoxStyle.Exclamation, Application.ProductName)
                TextBox1.SelectionStart = 0
                TextBox1.SelectionLength = 20
                TextBox1.Focus()
                Return False
            Case Is < 25
                MsgBox("Value cannot be less than 25.", MsgBoxStyle.Exclamation, Application.ProductName)
                TextBox1.SelectionStart = 0
                TextBox1.SelectionLength = 20
                TextBox1.Focus()
                Return False
        End Select
        ' Check #3 - Height must be integer.
        Dim heightValue As Integer
        If Not Integer.TryParse(TextBox2.Text, heightValue) Then
            MsgBox("Not a valid number.", MsgBoxStyle.Exclamation, Application.ProductName)
            TextBox2.SelectionStart = 0
            TextBox2.SelectionLength = 20
            TextBox2.Focus()
            Return False
        End If
        Return True
    End Function
    Private Sub MyEditor_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        ' Checks run only for OK, from the button or Enter. Cancel and Escape close without them.
        If Me.DialogResult = Windows.Forms.DialogResult.OK Then
            If Not Me.IsValidEdit() Then
                e.Cancel = True
            End If
        End If
    End Sub
End Class
End Namespace
