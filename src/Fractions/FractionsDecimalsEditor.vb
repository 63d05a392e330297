Option Strict On
Option Explicit On

Namespace Fractions
Public Class FractionsDecimalsEditor

    Public Sub New()
        ' This call is required by the designer.
        InitializeComponent()
        ' Add any initialization after the InitializeComponent() call.
    End Sub

    ''' <summary>
    ''' Selects all text in the whole-number box each time the form is activated, so typing replaces
    ''' it.
    ''' </summary>
    Private Sub MyEditor_Activated(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Activated
        txtWhl1.Focus()
        txtWhl1.SelectionStart = 0
        txtWhl1.SelectionLength = txtWhl1.Text.Length
    End Sub

    Public Sub Setup(ByVal fraction As Fraction)
        If (fraction Is Nothing) Then Throw New ArgumentNullException("fraction")

        'put fractions into text boxes
        If (fraction.CardinalNumber = 0) Then
            txtWhl1.Text = String.Empty
        Else
            txtWhl1.Text = CStr(fraction.CardinalNumber)
        End If

        txtNum1.Text = CStr(fraction.Numerator)
        txtDen1.Text = CStr(fraction.Denominator)
    End Sub

    Private Sub TextBox_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtDen1.KeyPress, txtNum1.KeyPress, txtWhl1.KeyPress
        Dim allowMe As Boolean = True

        ' allowMe is always True, so only keys for which Char.IsNumber or Char.IsControl holds get
        ' through. Control keys keep Backspace working.
        If (allowMe = Char.IsNumber(e.KeyChar)) Then
            e.Handled = False
        ElseIf (allowMe = Char.IsControl(e.KeyChar)) Then
            e.Handled = False
        Else
            e.Handled = True
        End If
    End Sub

    Private Function IsValidEdit() As Boolean
        ' Numerator and denominator must be integers other than zero, while the whole number may stay
        ' empty or hold an integer. Only the first failing box is reported.
        Dim num As Integer, den As Integer, whl As Integer
        If Not Integer.TryParse(txtNum1.Text, num) OrElse num = 0 Then
            InvalidMessage(txtNum1)
            Return False
        ElseIf Not Integer.TryParse(txtDen1.Text, den) OrElse den = 0 Then
            InvalidMessage(txtDen1)
            Return False
        ElseIf txtWhl1.Text <> "" AndAlso Not Integer.TryParse(txtWhl1.Text, whl) Then
            InvalidMessage(txtWhl1)
            Return False
        End If

        Return True
    End Function

    Private Shared Sub InvalidMessage(ByVal txtBox As TextBox)
        MsgBox("Not a valid number. Must be greater than zero.", MsgBoxStyle.Exclamation, Application.ProductName)

        txtBox.SelectionStart = 0
        txtBox.SelectionLength = 20
        txtBox.Focus()
    End Sub

    Public Function AcquireEditedValues() As Fraction
        'check some things
        If txtWhl1.Text = String.Empty Then txtWhl1.Text = CStr(0)

        Dim f As New Fraction(CInt(txtNum1.Text), CInt(txtDen1.Text), CInt(txtWhl1.Text))

        Return f
    End Function

    Private Sub MyEditor_FormClosing(ByVal sender As System.Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        ' Cancelling the close keeps the dialog open for correction. The Cancel button closes
        ' without checks.
        If Me.DialogResult = Windows.Forms.DialogResult.OK Then
            'if ok button clicked, check for invalid entries
            If Not IsValidEdit() Then e.Cancel = True
        End If
    End Sub
End Class
End Namespace
