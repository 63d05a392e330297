' Dialog for editing one percent as a whole number, numerator and denominator. Callers fill it
' with Setup, and after an OK close they read a new Fraction from AcquireEditedValues. An OK close
' is blocked until IsValidEdit accepts the boxes.
Imports ZallaLor.MathResourceStudio5.Fractions

Public Class PercentDecimalsEditor
    Inherits Form

    Public Sub New()
        MyBase.New()

        InitializeComponent()
    End Sub

    ''' <summary>
    ''' Runs on every activation, so the whole-number box regains focus and selection each time the
    ''' dialog comes to the front.
    ''' </summary>
    Private Sub MyEditor_Activated(ByVal sender As Object, ByVal e As EventArgs) Handles Me.Activated
        txtWhl1.Focus()
        txtWhl1.SelectionStart = 0
        txtWhl1.SelectionLength = 10
    End Sub

    Public Sub Setup(ByVal fraction As Fraction)
        If fraction Is Nothing Then Throw New ArgumentNullException("fraction")
        ' A zero whole number is shown blank; AcquireEditedValues turns a blank back into 0.
        If fraction.CardinalNumber = 0 Then
            txtWhl1.Text = String.Empty
        Else
            txtWhl1.Text = CStr(fraction.CardinalNumber)
        End If
        txtNum1.Text = CStr(fraction.Numerator)
        txtDen1.Text = CStr(fraction.Denominator)
    End Sub

    Private Sub TextBox_KeyPress(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtNum1.KeyPress, txtWhl1.KeyPress, txtDen1.KeyPress
        Dim IsOK As Boolean = True
        ' IsOK is always True, so only digits and control keys such as Backspace get through;
        ' minus signs and decimal points cannot be typed.
        If IsOK = (e.KeyChar >= "0"c AndAlso e.KeyChar <= "9"c) Then
            e.Handled = False
        ElseIf IsOK = Char.IsControl(e.KeyChar) Then
            e.Handled = False
        Else
            e.Handled = True
        End If
    End Sub

    ''' <summary>
    ''' The numerator and denominator must be nonzero integers, while the whole number may be blank or
    ''' an integer. Only the first failing box is reported.
    ''' </summary>
    Private Function IsValidEdit() As Boolean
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
        ' Selects the bad box's text so the user can retype it at once.
        txtBox.SelectionStart = 0
        txtBox.SelectionLength = 20
        txtBox.Focus()
    End Sub

    Public Function AcquireEditedValues() As Fraction
        ' Writes a blank whole number back as "0" before parsing; CInt relies on IsValidEdit
        ' having accepted the boxes at the OK close.
        If txtWhl1.Text = String.Empty Then txtWhl1.Text = CStr(0)

        Dim fraction As New Fraction(CInt(txtNum1.Text), CInt(txtDen1.Text), CInt(txtWhl1.Text))

        Return fraction

    End Function

    Private Sub MyEditor_FormClosing(ByVal sender As Object, ByVal e As FormClosingEventArgs) Handles Me.FormClosing
        If DialogResult = Windows.Forms.DialogResult.OK Then
            ' Cancelling keeps the dialog open on the failing box; other dialog results close
            ' without validation.
            If IsValidEdit() = False Then e.Cancel = True
        End If
    End Sub
End Class
