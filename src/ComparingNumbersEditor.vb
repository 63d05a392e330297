''' <summary>
''' Dialog for editing the two numbers of a comparison exercise. Keystrokes are filtered as they are
''' typed, and when the dialog closes with OK both text boxes must parse as decimals or the close is
''' cancelled.
''' </summary>
Public Class ComparingNumbersEditor
    ''' <summary>
    ''' Selects all of TextBox1 on activation, so typing replaces the current value.
    ''' </summary>
    Private Sub MyEditor_Activated(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Activated
        TextBox1.Focus()
        TextBox1.SelectionStart = 0
        TextBox1.SelectionLength = TextBox1.Text.Length
    End Sub

    Private Sub TextBox_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox1.KeyPress, TextBox2.KeyPress
        Dim separator As Char = MyMath.Utilities.GetCurrentDecimalSeparator()
        Dim allowed As Boolean = True

        ' Each branch compares allowed (True) with a test, so digits, control keys such as
        ' Backspace, the current decimal separator and "-" pass through, and every other key is
        ' swallowed. Position is not checked, so text like "1-2" can still be typed; IsValidEdit
        ' catches it on close.
        If allowed = Char.IsNumber(e.KeyChar) Then
            e.Handled = False
        ElseIf allowed = Char.IsControl(e.KeyChar) Then
            e.Handled = False
        ElseIf allowed = (e.KeyChar = separator) Then
            e.Handled = False
        ElseIf allowed = (e.KeyChar = "-"c) Then
            e.Handled = False
        Else
            e.Handled = True
        End If
    End Sub

    Private Function IsValidEdit() As Boolean
        Dim value As Decimal
        ' TryParse uses the current culture, which matches the decimal separator accepted while
        ' typing.
        If Decimal.TryParse(Me.TextBox1.Text, value) = False Or Decimal.TryParse(Me.TextBox2.Text, value) = False Then
            MsgBox("Not a valid number.", MsgBoxStyle.Exclamation, Windows.Forms.Application.ProductName)
            TextBox1.SelectionStart = 0
            TextBox1.SelectionLength = 20
            TextBox1.Focus()
            Return False
        Else
            Return True
        End If
    End Function

    Private Sub MyEditor_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        ' Cancel and any other result close without validation.
        If DialogResult <> System.Windows.Forms.DialogResult.OK Then Exit Sub
        If IsValidEdit() = False Then e.Cancel = True
    End Sub

End Class
