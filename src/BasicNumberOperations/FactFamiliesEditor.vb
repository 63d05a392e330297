Namespace BasicNumberOperations
''' <summary>
''' Dialog for editing the two values of a fact family; OK closes only when both boxes hold a
''' whole number from 1 to 999, the range the set generates from.
''' </summary>
Public Class FactFamiliesEditor

    Public Sub New()
        MyBase.New()
        InitializeComponent()
    End Sub

    ''' <summary>
    ''' Selects the whole first value so typing replaces it.
    ''' </summary>
    Private Sub MyEditor_Activated(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Activated
        TextBox1.Focus()
        TextBox1.SelectionStart = 0
        TextBox1.SelectionLength = TextBox1.Text.Length
    End Sub

    ''' <summary>
    ''' Only digits and control keys such as Backspace get through. Pasted text can bypass this,
    ''' which is why IsValidEdit parses on close.
    ''' </summary>
    Private Sub TextBox_KeyPress(ByVal sender As Object, ByVal e As KeyPressEventArgs) Handles TextBox1.KeyPress, TextBox2.KeyPress
        If Char.IsNumber(e.KeyChar) OrElse Char.IsControl(e.KeyChar) Then
            e.Handled = False
        Else
            e.Handled = True
        End If
    End Sub

    ''' <summary>
    ''' Validation runs only for OK; Cancel or the close box closes without checking, and e.Cancel
    ''' keeps the dialog open.
    ''' </summary>
    Private Sub MyEditor_FormClosing(ByVal sender As Object, ByVal e As FormClosingEventArgs) Handles Me.FormClosing
        If Me.DialogResult = DialogResult.OK Then
            If Not IsValidEdit() Then e.Cancel = True
        End If
    End Sub

    Private Function IsValidEdit() As Boolean
        For Each box As TextBox In New TextBox() {TextBox1, TextBox2}
            Dim value As Integer
            If Not Integer.TryParse(box.Text, value) OrElse value < 1 OrElse value > 999 Then
                MsgBox("Enter a whole number from 1 to 999.", MsgBoxStyle.Exclamation, Application.ProductName)
                box.SelectionStart = 0
                box.SelectionLength = box.Text.Length
                box.Focus()
                Return False
            End If
        Next
        Return True
    End Function

End Class
End Namespace
