' Runs a modal dialog for editing two mixed-number fractions. Setup fills six text boxes from two
' Fraction objects, and key filtering limits typing to digits and control keys. Closing with OK
' runs validation that can cancel the close. Once the dialog returns OK, the caller reads the
' values back through AcquireFraction1 and AcquireFraction2, which turn blank boxes into zero.
Option Explicit On
Option Strict On

Namespace Fractions
Public Class MixedOperationsEditor
    Private Sub MyEditor_Activated(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Activated

        ' Selecting the existing text means the first keystroke replaces the whole number instead
        ' of appending to it.
        txtWhl1.Focus()
        txtWhl1.SelectionStart = 0
        txtWhl1.SelectionLength = txtWhl1.Text.Length


    End Sub

    Public Sub Setup(ByVal fraction1 As Fraction, ByVal fraction2 As Fraction)
        If fraction1 Is Nothing Then Throw New ArgumentNullException("fraction1")
        If fraction2 Is Nothing Then Throw New ArgumentNullException("fraction2")

        ' A zero whole part is shown as a blank box, so 3/4 with cardinal number 0 shows an empty
        ' whole box beside 3 and 4; IsWhole and AcquireFraction1 both accept blank as zero.
        If fraction1.CardinalNumber = 0 Then
            txtWhl1.Text = String.Empty
        Else
            txtWhl1.Text = CStr(fraction1.CardinalNumber)
        End If

        txtNum1.Text = CStr(fraction1.Numerator)
        txtDen1.Text = CStr(fraction1.Denominator)

        If fraction2.CardinalNumber = 0 Then
            txtWhl2.Text = String.Empty
        Else
            txtWhl2.Text = CStr(fraction2.CardinalNumber)
        End If

        txtNum2.Text = CStr(fraction2.Numerator)
        txtDen2.Text = CStr(fraction2.Denominator)
    End Sub

    Private Sub TextBox_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtWhl1.KeyPress, txtWhl2.KeyPress, txtDen1.KeyPress, txtDen2.KeyPress, txtNum1.KeyPress, txtNum2.KeyPress
        ' Digits and control keys such as Backspace pass through; any other character, including a
        ' minus sign or decimal point, is swallowed by setting Handled.
        If Char.IsNumber(e.KeyChar) Then
            e.Handled = False
        ElseIf Char.IsControl(e.KeyChar) Then
            e.Handled = False
        Else
            e.Handled = True
        End If
    End Sub
    ''' <summary>
    ''' Checks numerators and denominators before whole parts and stops at the first failure,
    ''' showing the message and selecting that box; numerator and denominator must parse as nonzero
    ''' integers, while a whole box may also be blank.
    ''' </summary>
    Private Function IsValidEdit() As Boolean


        ' Whole-number boxes may be empty, because an empty whole part means zero.
        If Not IsNonZero(txtNum1) Then
            InvalidMessage(txtNum1)
            Return False
        ElseIf Not IsNonZero(txtDen1) Then
            InvalidMessage(txtDen1)
            Return False
        ElseIf Not IsNonZero(txtNum2) Then
            InvalidMessage(txtNum2)
            Return False
        ElseIf Not IsNonZero(txtDen2) Then
            InvalidMessage(txtDen2)
            Return False
        ElseIf Not IsWhole(txtWhl1) Then
            InvalidMessage(txtWhl1)
            Return False
        ElseIf Not IsWhole(txtWhl2) Then
            InvalidMessage(txtWhl2)
            Return False
        Else
            Return True
        End If
    End Function
    Private Shared Function IsNonZero(ByVal txtBox As TextBox) As Boolean
        Dim value As Integer
        Return Integer.TryParse(txtBox.Text.Trim, value) AndAlso value <> 0
    End Function
    Private Shared Function IsWhole(ByVal txtBox As TextBox) As Boolean
        Dim value As Integer
        If txtBox.Text.Trim = String.Empty Then Return True
        Return Integer.TryParse(txtBox.Text.Trim, value)
    End Function
    Private Shared Sub InvalidMessage(ByVal txtBox As TextBox)
        MsgBox("Not a valid number. Must be greater than zero.", MsgBoxStyle.Exclamation Or MsgBoxStyle.OkOnly, Application.ProductName)

        txtBox.SelectionStart = 0
        txtBox.SelectionLength = 20
        txtBox.Focus()
    End Sub

    Public Function AcquireFraction1() As Fraction
        Dim f As Fraction = Nothing

        ' Blank boxes are rewritten as "0" so CInt never receives an empty string.
        If txtNum1.Text.Trim = String.Empty Then txtNum1.Text = CStr(0)
        If txtDen1.Text.Trim = String.Empty Then txtDen1.Text = CStr(0)
        If txtWhl1.Text.Trim = String.Empty Then txtWhl1.Text = CStr(0)

        f = New Fraction(CInt(txtNum1.Text.Trim), CInt(txtDen1.Text.Trim), CInt(txtWhl1.Text.Trim))

        Return f
    End Function
    Public Function AcquireFraction2() As Fraction
        Dim f As Fraction = Nothing

        If txtNum2.Text.Trim = String.Empty Then txtNum2.Text = CStr(0)
        If txtDen2.Text.Trim = String.Empty Then txtDen2.Text = CStr(0)
        If txtWhl2.Text.Trim = String.Empty Then txtWhl2.Text = CStr(0)

        f = New Fraction(CInt(txtNum2.Text.Trim), CInt(txtDen2.Text.Trim), CInt(txtWhl2.Text.Trim))

        Return f
    End Function

    ''' <summary>
    ''' Validation runs only for OK; cancelling the close keeps the dialog open with the offending
    ''' box selected, and other results close without checks.
    ''' </summary>
    Private Sub MyEditor_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles MyBase.FormClosing
        If Me.DialogResult = System.Windows.Forms.DialogResult.OK Then
            If Not IsValidEdit() Then
                e.Cancel = True
            End If
        End If
    End Sub
End Class
End Namespace
