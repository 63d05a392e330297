''' <summary>
''' Dialog for editing a single number: the text box opens with its contents fully selected, typing
''' is limited to digits and control keys, and closing with OK is refused until the text parses as
''' an Integer.
''' </summary>
Public Class PrimeNumbersEditor
    Sub New()
        InitializeComponent()
    End Sub

    Private Sub MyEditor_Activated(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Activated
        TextBox1.Focus()
        TextBox1.SelectionStart = 0
        TextBox1.SelectionLength = TextBox1.Text.Length
    End Sub

    Private Sub TextBox1_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox1.KeyPress
        Const allowed As Boolean = True
        ' Digits and control keys such as Backspace pass through, and every other key is marked
        ' handled and dropped.
        If allowed = Char.IsNumber(e.KeyChar) Then
            e.Handled = False
        ElseIf allowed = Char.IsControl(e.KeyChar) Then
            e.Handled = False
        Else
            e.Handled = True
        End If
    End Sub

    Private Function IsValidEdit() As Boolean
        Dim newValue As Integer
        ' The key filter is not enough on its own: 99999999999 is all digits yet overflows Integer
        ' and fails here.
        If Not Integer.TryParse(TextBox1.Text, newValue) Then
            MsgBox("Not a valid number.", MsgBoxStyle.Exclamation + MsgBoxStyle.OkOnly, Application.ProductName)
            TextBox1.SelectionStart = 0
            TextBox1.SelectionLength = 20
            TextBox1.Focus()
            Return False
        End If
        Return True
    End Function

    Private Sub MyEditor_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles MyBase.FormClosing
        If Me.DialogResult = DialogResult.OK Then
            ' Cancel keeps the dialog open on bad input; closing any other way skips the check.
            If Not IsValidEdit() Then e.Cancel = True
        End If
    End Sub

End Class
