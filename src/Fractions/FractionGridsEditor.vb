' Provides a dialog for editing one fraction's numerator and denominator. Setup fills both boxes,
' and key filtering lets through only digits and control keys. Closing with OK is refused until
' both boxes hold non-zero values. AcquireEditedValues then turns the text into a Fraction.
Namespace Fractions
Public Class FractionGridsEditor


    Public Sub New()

        InitializeComponent()

    End Sub

    ''' <summary>
    ''' Selects the whole numerator, so typing replaces it.
    ''' </summary>
    Private Sub MyEditor_Activated(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Activated

        txtNum1.Focus()
        txtNum1.SelectionStart = 0
        txtNum1.SelectionLength = txtNum1.Text.Length

    End Sub

    Public Sub Setup(ByVal fraction As Fraction)

        If fraction Is Nothing Then Throw New ArgumentNullException("fraction")

        txtNum1.Text = CStr(fraction.Numerator)
        txtDen1.Text = CStr(fraction.Denominator)

    End Sub

    Private Sub TextBox_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtDen1.KeyPress, txtNum1.KeyPress

        Dim myNumbersOnly As Boolean = True

        ' Because myNumbersOnly is True, digits and control keys such as Backspace pass through,
        ' and every other key is swallowed.
        If myNumbersOnly = (e.KeyChar >= "0"c AndAlso e.KeyChar <= "9"c) Then
            e.Handled = False
        ElseIf myNumbersOnly = Char.IsControl(e.KeyChar) Then
            e.Handled = False
        Else
            e.Handled = True
        End If

    End Sub

    ''' <summary>
    ''' Rejects an empty box or a value of zero, numerator first.
    ''' </summary>
    Private Function IsValidEdit() As Boolean

        If txtNum1.Text = "" Or txtNum1.Text.TrimStart("0"c) = "" Then
            InvalidMessage(txtNum1)
            Return False
        ElseIf txtDen1.Text = "" Or txtDen1.Text.TrimStart("0"c) = "" Then
            InvalidMessage(txtDen1)
            Return False
        Else
            Return True
        End If

    End Function

    ''' <summary>
    ''' Selects and focuses the rejected box so the user can retype it at once.
    ''' </summary>
    Private Shared Sub InvalidMessage(ByVal txtBox As TextBox)

        MsgBox("Not a valid number. Must be greater than zero.", MsgBoxStyle.Exclamation, Application.ProductName)
        txtBox.SelectionStart = 0
        txtBox.SelectionLength = 20
        txtBox.Focus()

    End Sub

    Public Function AcquireEditedValues() As Fraction

        ' CInt relies on IsValidEdit having accepted both boxes; a value such as "000" would
        ' already have been rejected.
        Dim myFraction As Fraction = New Fraction(CInt(txtNum1.Text), CInt(txtDen1.Text), 0)

        Return myFraction

    End Function

    Private Sub MyEditor_FormClosing(ByVal sender As System.Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing

        ' Validation runs only for OK, so Cancel closes the dialog without checking.
        If DialogResult = Windows.Forms.DialogResult.OK AndAlso Not IsValidEdit() Then e.Cancel = True

    End Sub

End Class
End Namespace
