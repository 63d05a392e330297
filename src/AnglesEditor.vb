''' <summary>
''' Dialog for editing one angle as a whole number. Keystrokes are limited to digits and control
''' keys such as Backspace. When the dialog closes with OK, the text must parse, must not exceed 359
''' and must not be zero; otherwise the close is cancelled.
''' </summary>
Public Class AnglesEditor

	Public Sub New()

		MyBase.New()

		'This call is required by the Windows Form Designer.
		Me.InitializeComponent()

	End Sub

	''' <summary>
	''' Selecting all the text on activation lets a typed value replace the old one.
	''' </summary>
	Private Sub MyEditor_Activated(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Activated

		Me.TextBox1.Focus()	'textbox1 gets focus
		Me.TextBox1.SelectionStart = 0
		Me.TextBox1.SelectionLength = TextBox1.Text.Length

	End Sub

	''' <summary>
	''' Digits and control keys pass through; any other key is swallowed by setting Handled.
	''' </summary>
	Private Sub TextBox1_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox1.KeyPress

		Dim permitControlCharacters As Boolean = True

		'acceptable character
		If Char.IsNumber(e.KeyChar) = permitControlCharacters Then
			e.Handled = False
			Exit Sub
		End If

		'check for control
		If Char.IsControl(e.KeyChar) = permitControlCharacters Then
			e.Handled = False
		Else
			e.Handled = True
		End If

	End Sub

	''' <summary>
	''' Shows a message, reselects the text and returns False when the text fails to parse or equals
	''' 0 or exceeds 359.
	''' </summary>
	Private Function IsValidEdit() As Boolean

		Dim answer As Integer

		If Not Integer.TryParse(Me.TextBox1.Text, answer) Then
			MsgBox("Not a valid number.", MsgBoxStyle.Exclamation, Application.ProductName)
			Me.TextBox1.SelectionStart = 0
			Me.TextBox1.SelectionLength = 20
			Me.TextBox1.Focus()
			Return False
		End If

		Dim value As Integer = CInt(Me.TextBox1.Text)


		Select Case value
			Case Is > 359
				MsgBox("Not a valid angle value.", MsgBoxStyle.Exclamation, Application.ProductName)
				Me.TextBox1.SelectionStart = 0
				Me.TextBox1.SelectionLength = 20
				Me.TextBox1.Focus()
				Return False
			Case 0
				MsgBox("Not a valid angle value.", MsgBoxStyle.Exclamation, Application.ProductName)
				Me.TextBox1.SelectionStart = 0
				Me.TextBox1.SelectionLength = 20
				Me.TextBox1.Focus()
				Return False
		End Select

		Return True

	End Function

	''' <summary>
	''' Validation runs only when closing with OK; an invalid value cancels the close so the user
	''' can correct it.
	''' </summary>
	Private Sub MyEditor_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles MyBase.FormClosing

		If Me.DialogResult = System.Windows.Forms.DialogResult.OK Then
			If Not Me.IsValidEdit Then
				e.Cancel = True
			End If
		End If

	End Sub

End Class
