''' <summary>
''' Dialog for editing the two numbers of a subtraction exercise through TextBox1 and TextBox2, held
''' in order in TextBoxArray. Key presses are limited to digits, control keys, the decimal separator
''' and minus. Closing with OK is cancelled until every box parses as a Decimal.
''' </summary>
Public Class AdvancedSubtractionEditor

	Friend TextBoxArray As TextBox()

	Public Sub New()
		InitializeComponent()
		TextBoxArray = New TextBox() {TextBox1, TextBox2}
	End Sub

	Private Sub MyEditor_Activated(ByVal sender As Object, ByVal e As EventArgs) Handles Me.Activated
		TextBox1.Focus()
		TextBox1.SelectionStart = 0
		TextBox1.SelectionLength = TextBox1.Text.Length
	End Sub

	Private Sub TextBox1_KeyPress(ByVal sender As Object,
	 ByVal e As KeyPressEventArgs) Handles TextBox1.KeyPress, TextBox2.KeyPress
		If Char.IsNumber(e.KeyChar) Then
			e.Handled = False
		ElseIf Char.IsControl(e.KeyChar) Then
			e.Handled = False
		ElseIf MyMath.Utilities.IsDecimalSeparator(e.KeyChar) Then
			e.Handled = False
		ElseIf e.KeyChar = "-"c Then
			e.Handled = False
		Else
			e.Handled = True
		End If
	End Sub

	Private Function IsValidEdit() As Boolean
		Dim value As Decimal
		For Index As Integer = 0 To TextBoxArray.Length - 1
			' TryParse uses the current culture, so the accepted separator matches what
			' IsDecimalSeparator lets through only if both follow that culture.
			If Not Decimal.TryParse(TextBoxArray(Index).Text, value) Then
				MsgBox("Not a valid number.", MsgBoxStyle.Exclamation, Application.ProductName)
				TextBoxArray(Index).SelectionStart = 0
				' Selects the invalid text so the user can retype it; 20 covers the text of
				' typical entries.
				TextBoxArray(Index).SelectionLength = 20
				TextBoxArray(Index).Focus()
				Return False
			End If
		Next
		Return True
	End Function

	Private Sub MyEditor_FormClosing(ByVal sender As Object,
	 ByVal e As FormClosingEventArgs) Handles Me.FormClosing
		If Me.DialogResult = DialogResult.OK AndAlso Not IsValidEdit() Then
			e.Cancel = True
		End If
	End Sub

End Class
