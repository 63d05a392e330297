' Provides a dialog for editing one exercise: a fraction in the numerator and denominator boxes,
' and a whole number in the third box. Setup fills the boxes, key filtering lets only digits and
' control keys through, and closing with OK is cancelled until validation passes. The caller then
' reads the edited values back through AcquireFraction1 and AcquireFraction2.
Imports System.ComponentModel

Namespace Fractions
	Public Class DivisionWholeNumbersEditor

		Public Sub New()

			' This call is required by the Windows Form Designer.
			InitializeComponent()

		End Sub

		Private Sub MyEditor_Activated(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Activated
			' The numerator text is focused and fully selected on activation, so typing replaces
			' it at once.
			txtNum.Focus()
			txtNum.SelectionStart = 0
			txtNum.SelectionLength = txtNum.Text.Length
		End Sub

		Public Sub Setup(ByVal fraction As Fraction, ByVal wholeNumber As Integer)
			If fraction Is Nothing Then Throw New ArgumentNullException("fraction")
			If fraction.CardinalNumber = 0 Then
				txtWhl.Text = String.Empty
			Else
				txtWhl.Text = CType(fraction.CardinalNumber, String)
			End If
			txtNum.Text = CType(fraction.Numerator, String)
			txtDen.Text = CType(fraction.Denominator, String)
			txtWhl.Text = CType(wholeNumber, String)
		End Sub

		Private Sub TextBox_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtNum.KeyPress, txtDen.KeyPress, txtWhl.KeyPress
			Const IS_NUMBER As Boolean = True

			' Digits are let through, and so are control keys such as Backspace; every other key
			' is marked handled and therefore swallowed.
			If IS_NUMBER = (e.KeyChar >= "0"c AndAlso e.KeyChar <= "9"c) Then
				e.Handled = False
			ElseIf IS_NUMBER = Char.IsControl(e.KeyChar) Then
				e.Handled = False
			Else
				e.Handled = True
			End If
		End Sub

		Private Function IsValidEdit() As Boolean
			' Numerator and denominator must be non-empty and not zero; the whole number may be 0.
			If (txtNum.Text.Trim = "") Or (Val(txtNum.Text.Trim) = 0) Then
				InvalidMessage(txtNum)
				Return False
			ElseIf (txtDen.Text.Trim = "") Or (Val(txtDen.Text.Trim) = 0) Then
				InvalidMessage(txtDen)
				Return False
			ElseIf txtWhl.Text.Trim = "" Then
				InvalidMessage(txtWhl)
				Return False
			End If
			Return True
		End Function

		Private Shared Sub InvalidMessage(ByVal txtBox As TextBox)
			MsgBox("Not a valid number. Must be greater than zero.", MsgBoxStyle.Exclamation, Application.ProductName)
			' The text is selected before focus moves back, so the user can retype the rejected
			' value directly.
			txtBox.SelectionStart = 0
			txtBox.SelectionLength = 20
			txtBox.Focus()
		End Sub

		Public Function AcquireFraction1() As Fraction
			Dim oFraction As Fraction = Nothing
			If txtNum.Text.Trim = String.Empty Then
				txtNum.Text = CType(0, String)
			End If
			If txtDen.Text.Trim = String.Empty Then
				txtDen.Text = CType(0, String)
			End If
			' Empty boxes become "0" first, so the conversion gets a number; the cardinal number
			' of this fraction is 0.
			oFraction = New Fraction(CType(txtNum.Text.Trim, Integer), CType(txtDen.Text.Trim, Integer), 0)
			Return oFraction
		End Function

		Public Function AcquireFraction2() As Fraction
			Dim oFraction As Fraction = Nothing
			If txtWhl.Text = String.Empty Then
				txtWhl.Text = CType(0, String)
			End If
			' The whole number is returned as a fraction with zero numerator and denominator that
			' carries the value as its cardinal number.
			oFraction = New Fraction(0, 0, CType(txtWhl.Text.Trim, Integer))
			Return oFraction
		End Function

		Private Sub MyEditor_FormClosing(ByVal sender As System.Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
			' Validation runs only when closing with OK; closing any other way skips it.
			If Me.DialogResult = System.Windows.Forms.DialogResult.OK Then
				If Not IsValidEdit() Then e.Cancel = True
			End If
		End Sub
	End Class
End Namespace
