' Dialog for editing one mixed number through three text boxes for the whole part, numerator and
' denominator. Setup loads the boxes from a Fraction, and key filtering limits typed input to
' digits and control keys. Closing with OK is cancelled until IsValidEdit accepts the text.
' AcquireEditedValues then builds the new Fraction, so it belongs after the dialog has closed with
' OK.
Namespace Fractions
Public Class MixedToImproperEditor

    Public Sub New()
        InitializeComponent()
    End Sub

    ''' <summary>
    ''' Selecting the whole-part text on activation lets the first keystroke replace it.
    ''' </summary>
    Private Sub MyEditor_Activated(ByVal sender As Object, ByVal e As EventArgs) Handles Me.Activated
        txtWhl1.Focus()
        txtWhl1.SelectionStart = 0
        txtWhl1.SelectionLength = txtWhl1.Text.Length
    End Sub

    Public Sub Setup(ByVal fraction As Fraction)
        If fraction Is Nothing Then Throw New ArgumentNullException("fraction")
        ' A zero whole part shows as an empty box, and AcquireEditedValues turns an empty box back
        ' into 0.
        If fraction.CardinalNumber = 0 Then
            txtWhl1.Text = String.Empty
        Else
            txtWhl1.Text = CStr(fraction.CardinalNumber)
        End If
        txtNum1.Text = CStr(fraction.Numerator)
        txtDen1.Text = CStr(fraction.Denominator)
    End Sub

    Private Sub TextBox_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtNum1.KeyPress, txtDen1.KeyPress, txtWhl1.KeyPress
        Const allow As Boolean = True
        ' Char.IsNumber also accepts Unicode number characters that Integer.TryParse may reject;
        ' IsValidEdit catches those when the dialog closes.
        If allow = Char.IsNumber(e.KeyChar) Then
            e.Handled = False
            Exit Sub
        End If
        If allow = Char.IsControl(e.KeyChar) Then
            e.Handled = False
            Exit Sub
        End If
        ' Marking any other key as handled drops it, including the minus sign.
        e.Handled = True
    End Sub

    Private Function IsValidEdit() As Boolean
        ' The numerator and denominator must be whole numbers other than zero. The whole part may
        ' be empty or a whole number.
        Dim value As Integer
        ' For example, a numerator of 0 or an empty box fails here, while an empty whole part
        ' passes the check below.
        If Not Integer.TryParse(txtNum1.Text, value) OrElse value = 0 Then
            InvalidMessage(txtNum1)
            Return False
        End If
        If Not Integer.TryParse(txtDen1.Text, value) OrElse value = 0 Then
            InvalidMessage(txtDen1)
            Return False
        End If
        If txtWhl1.Text <> String.Empty AndAlso Not Integer.TryParse(txtWhl1.Text, value) Then
            InvalidMessage(txtWhl1)
            Return False
        End If
        Return True
    End Function

    ''' <summary>
    ''' Shared because it touches only the box passed in; it refocuses that box with its text
    ''' selected so the user can retype.
    ''' </summary>
    Private Shared Sub InvalidMessage(ByVal txtBox As TextBox)
        MsgBox("Not a valid number. Must be greater than zero.", MsgBoxStyle.Exclamation, Application.ProductName)
        txtBox.SelectionStart = 0
        txtBox.SelectionLength = 20
        txtBox.Focus()
    End Sub

    Public Function AcquireEditedValues() As Fraction
        ' An empty whole part is written back as 0 so that CInt has text to convert.
        If txtWhl1.Text = String.Empty Then txtWhl1.Text = CStr(0)
        Dim f As New Fraction(CInt(txtNum1.Text), CInt(txtDen1.Text), CInt(txtWhl1.Text))
        Return f
    End Function

    Private Sub MyEditor_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        ' Only an OK result is validated; cancelling closes the dialog without any checks.
        If DialogResult = Windows.Forms.DialogResult.OK AndAlso Not IsValidEdit() Then e.Cancel = True
    End Sub

End Class
End Namespace
