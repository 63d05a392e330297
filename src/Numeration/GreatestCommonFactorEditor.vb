' Dialog for editing an exercise's two numbers. On activation the first box's text is selected for
' overtyping, and both boxes drop keys other than digits and control keys. Closing with OK is
' cancelled unless both boxes parse as Integer.
Namespace Numeration
Public Class GreatestCommonFactorEditor

	Public Sub New()

		' This call is required by the Windows Form Designer.
		InitializeComponent()

	End Sub

	Private Sub MyEditor_Activated(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Activated
		TextBox1.Focus()
		TextBox1.SelectionStart = 0
		TextBox1.SelectionLength = TextBox1.Text.Length
	End Sub

	Private Sub TextBox1_KeyPress(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox1.KeyPress, TextBox2.KeyPress
		Dim AcceptAll As Boolean = True

		' AcceptAll is True, so this tests whether the key is a number; Backspace passes as a
		' control character.
		If AcceptAll = Char.IsNumber(e.KeyChar) Then
			e.Handled = False
		ElseIf AcceptAll = Char.IsControl(e.KeyChar) Then
			e.Handled = False
		Else
			e.Handled = True
		End If

	End Sub
	Private Function IsValidEdit() As Boolean
		Dim i As Integer

		' TryParse fails on empty text or on values beyond Integer range, such as 9999999999; the
		' bad box is then reselected and focused.
		If Integer.TryParse(TextBox1.Text, i) = False Then
			MsgBox("Not a valid number.", MsgBoxStyle.Exclamation, Application.ProductName)
			TextBox1.SelectionStart = 0
			TextBox1.SelectionLength = 20
			TextBox1.Focus()
			Return False
		ElseIf Integer.TryParse(TextBox2.Text, i) = False Then
			MsgBox("Not a valid number.", MsgBoxStyle.Exclamation, Application.ProductName)
			TextBox2.SelectionStart = 0
			TextBox2.SelectionLength = 20
			TextBox2.Focus()
			Return False
		Else
			Return True
		End If

	End Function
	Private Sub MyEditor_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
		' Only OK is checked, so Cancel always closes.
		If DialogResult = Windows.Forms.DialogResult.OK Then
			If Not IsValidEdit() Then
				e.Cancel = True
			End If
		End If
	End Sub
End Class
End Namespace
