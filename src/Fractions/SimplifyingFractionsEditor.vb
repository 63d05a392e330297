' Dialog that edits one fraction through whole-number, numerator and denominator text boxes. Setup
' loads the values, and a key filter lets through only digits and control keys. Closing with OK is
' cancelled until the entries are valid, and AcquireEditedValues then builds the edited Fraction.
Imports System.Windows.Forms

Namespace Fractions
Public Class SimplifyingFractionsEditor

    Public Sub New()
        MyBase.New()
        InitializeComponent()
    End Sub

    ''' <summary>
    ''' Selects the whole-number text so that typing replaces it.
    ''' </summary>
    Private Sub MyEditor_Activated(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Activated
        Me.txtWhl1.Focus()
        Me.txtWhl1.SelectionStart = 0
        Me.txtWhl1.SelectionLength = Me.txtWhl1.Text.Length
    End Sub

    Public Sub Setup(ByVal fraction As Fraction)
        If fraction Is Nothing Then Throw New ArgumentNullException("fraction")
        ' A zero whole part is shown as an empty box, and AcquireEditedValues turns an empty box
        ' back into 0.
        If fraction.CardinalNumber = 0 Then Me.txtWhl1.Text = String.Empty Else Me.txtWhl1.Text = CStr(fraction.CardinalNumber)
        Me.txtNum1.Text = CStr(fraction.Numerator)
        Me.txtDen1.Text = CStr(fraction.Denominator)
    End Sub

    ''' <summary>
    ''' Control characters stay allowed so that Backspace works. The minus sign is rejected, so
    ''' negative values cannot be typed.
    ''' </summary>
    Private Sub TextBox_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtWhl1.KeyPress, txtNum1.KeyPress, txtDen1.KeyPress
        Dim tmp As Boolean = True

        If tmp = Char.IsNumber(e.KeyChar) Then
            e.Handled = False
        ElseIf tmp = Char.IsControl(e.KeyChar) Then
            e.Handled = False
        Else 'its not number or a control ~ reject it
            e.Handled = True
        End If
    End Sub

    ''' <summary>
    ''' Numerator and denominator must parse as nonzero integers. The whole number may be blank but
    ''' must parse if given. Checking stops at the first bad box.
    ''' </summary>
    Private Function IsValidEdit() As Boolean
        Dim n As Integer
        If Me.txtNum1.Text = "" OrElse Not Integer.TryParse(Me.txtNum1.Text, n) OrElse n = 0 Then
            Me.InvalidMessage(Me.txtNum1)
            Return False
        ElseIf Me.txtDen1.Text = "" OrElse Not Integer.TryParse(Me.txtDen1.Text, n) OrElse n = 0 Then
            Me.InvalidMessage(Me.txtDen1)
            Return False
        ElseIf Me.txtWhl1.Text <> "" AndAlso Not Integer.TryParse(Me.txtWhl1.Text, n) Then
            Me.InvalidMessage(Me.txtWhl1)
            Return False
        Else
            Return True
        End If
    End Function

    Private Shared Sub InvalidMessage(ByVal txtBox As TextBox)
        MsgBox("Not a valid number. Must be greater than zero.", MsgBoxStyle.Exclamation Or MsgBoxStyle.OkOnly, Application.ProductName)
        txtBox.SelectionStart = 0
        txtBox.SelectionLength = 20
        txtBox.Focus()
    End Sub

    ''' <summary>
    ''' The CInt conversions assume the boxes hold valid integers, which FormClosing checks when OK
    ''' is pressed.
    ''' </summary>
    Public Function AcquireEditedValues() As Fraction
        If Me.txtWhl1.Text = String.Empty Then Me.txtWhl1.Text = CStr(0)
        Dim eFraction As New Fraction(CInt(Me.txtNum1.Text), CInt(Me.txtDen1.Text), CInt(Me.txtWhl1.Text))
        Return eFraction
    End Function

    ''' <summary>
    ''' Only OK is checked, so Cancel closes the dialog without validation.
    ''' </summary>
    Private Sub MyEditor_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles MyBase.FormClosing
        If MyBase.DialogResult = Windows.Forms.DialogResult.OK Then
            If Not Me.IsValidEdit Then e.Cancel = True
        End If
    End Sub

End Class

End Namespace
