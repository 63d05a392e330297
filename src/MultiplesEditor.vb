''' <summary>
''' A dialog for editing one number. On activation it selects all of the text, keystrokes are
''' limited to numeric and control characters, and closing with OK is cancelled unless the text
''' parses as an Integer, in which case a message is shown and the text is reselected.
''' </summary>
Public Class MultiplesEditor
    Public Sub New()
        InitializeComponent()
    End Sub

    Private Sub MyEditor_Activated(sender As Object, e As System.EventArgs) Handles Me.Activated
        TextBox1.Focus()
        TextBox1.SelectionStart = 0
        TextBox1.SelectionLength = TextBox1.Text.Length
    End Sub

    Private Sub TextBox1_KeyPress(sender As Object, e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox1.KeyPress
        Dim positiveNumber As Boolean = True

        ' Comparing True with each test accepts numeric characters and control keys such as
        ' Backspace, and swallows every other key.
        If positiveNumber = Char.IsNumber(e.KeyChar) Then
            e.Handled = False
        ElseIf positiveNumber = Char.IsControl(e.KeyChar) Then
            e.Handled = False
        Else
            e.Handled = True
        End If
    End Sub

    Private Function IsValidEdit() As Boolean
        Dim val As Integer
        If Integer.TryParse(TextBox1.Text, val) Then
            Return True
        Else
            MsgBox("Not a valid number.", MsgBoxStyle.Exclamation, Application.ProductName)
            TextBox1.SelectionStart = 0
            TextBox1.SelectionLength = 20
            TextBox1.Focus()
            Return False
        End If
    End Function

    Private Sub MyEditor_FormClosing(sender As Object, e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        ' Only an OK close is validated, so Cancel closes without any check.
        If DialogResult = Windows.Forms.DialogResult.OK Then
            If Not IsValidEdit() Then e.Cancel = True
        End If
    End Sub
End Class
