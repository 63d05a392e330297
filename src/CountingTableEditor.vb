''' <summary>
''' Dialog for editing one counting exercise. It preselects the first box's text when activated, so
''' typing replaces it. It limits keys in the two number boxes to digits, control keys and minus. On
''' an OK close it re-parses both boxes as integers and cancels the close if either fails.
''' </summary>
Public Class CountingTableEditor

    Private Sub MyEditor_Activated(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Activated
        TextBox1.Focus()
        TextBox1.SelectionStart = 0
        TextBox1.SelectionLength = TextBox1.Text.Length
    End Sub

    Private Sub TextBox1_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox1.KeyPress, TextBox2.KeyPress

        Const AllowSign As Boolean = True

        ' AllowSign is always True, so each test just asks whether the key is a digit, a control
        ' key such as Backspace, or a minus sign. A minus can still be typed anywhere, which is
        ' why IsValidEdit parses again.
        If Char.IsNumber(e.KeyChar) = AllowSign Then
            e.Handled = False
        ElseIf Char.IsControl(e.KeyChar) = AllowSign Then
            e.Handled = False
        ElseIf CStr(e.KeyChar) = "-" = AllowSign Then
            e.Handled = False
        Else
            e.Handled = True
        End If

    End Sub

    ''' <summary>
    ''' Checks only TextBox1 and TextBox2; the instruction text in TextBox3 is free-form.
    ''' </summary>
    Private Function IsValidEdit() As Boolean

        Dim val As Integer
        Dim b As Boolean
        b = Integer.TryParse(TextBox1.Text.Trim, val)

        If b = False Then
            MsgBox("Not a valid number.", MsgBoxStyle.Exclamation, Application.ProductName)

            TextBox1.SelectionStart = 0
            TextBox1.SelectionLength = 0
            TextBox1.Focus()
            Return False
        End If

        b = Integer.TryParse(TextBox2.Text.Trim, val)
        If b = False Then
            MsgBox("Not a valid number.", MsgBoxStyle.Exclamation, Application.ProductName)

            TextBox2.SelectionStart = 0
            TextBox2.SelectionLength = 0
            TextBox2.Focus()
            Return False
        End If

        Return True

    End Function

    Private Sub MyEditor_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles MyBase.FormClosing

        If Me.DialogResult = Windows.Forms.DialogResult.OK Then
            If IsValidEdit() = False Then e.Cancel = True
        End If

    End Sub

End Class
