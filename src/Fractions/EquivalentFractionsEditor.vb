' Dialog for editing one fraction: Setup loads its numerator and denominator into two text boxes,
' and typing is limited to digits and control keys. Closing with OK is cancelled unless both boxes
' hold a value above zero; the caller then reads the result through AcquireEditedValues.
Namespace Fractions
    Public Class EquivalentFractionsEditor

#Region "Instance Variables/Properties"
#End Region

#Region "Constructor"

        Public Sub New()
            InitializeComponent()
        End Sub
#End Region

#Region "Methods"

        Private Sub MyEditor_Activated(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Activated
            ' Each activation puts the cursor in the numerator with its text selected, so typing
            ' replaces the old value.
            Me.txtNum1.Focus()
            Me.txtNum1.SelectionStart = 0
            Me.txtNum1.SelectionLength = Me.txtNum1.Text.Length
        End Sub

        Public Sub Setup(ByVal fraction As Fraction)
            If fraction Is Nothing Then Throw New ArgumentNullException("fraction")
            txtNum1.Text = CType(fraction.Numerator, String)
            txtDen1.Text = CType(fraction.Denominator, String)
        End Sub

        Private Sub TextBox_KeyPress(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtNum1.KeyPress, txtDen1.KeyPress
            Dim test As Boolean
            test = True
            ' test is always True, so the branches only ask whether the key is a digit or a
            ' control key such as Backspace; any other key is marked handled and never reaches the
            ' box.
            If test = (e.KeyChar >= "0"c AndAlso e.KeyChar <= "9"c) Then
                e.Handled = False
            ElseIf test = Char.IsControl(e.KeyChar) Then
                e.Handled = False
            Else
                e.Handled = True
            End If
        End Sub

        Private Function IsValidEdit() As Boolean
            ' A box fails when it is empty or holds only zeros, so "0" and "000" are rejected
            ' while "007" passes; the numerator is checked first, and only the first failing box
            ' is reported.
            If Me.txtNum1.Text = "" Or Me.txtNum1.Text.TrimStart("0"c) = "" Then
                EquivalentFractionsEditor.InvalidMessage(Me.txtNum1)
                Return False
            End If
            If Me.txtDen1.Text = "" Or Me.txtDen1.Text.TrimStart("0"c) = "" Then
                EquivalentFractionsEditor.InvalidMessage(Me.txtDen1)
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
            ' Call only after an OK close, when both boxes have passed IsValidEdit; for example,
            ' "6" and "8" give a Fraction built from 6 and 8.
            Dim fraction As Fraction = New Fraction(CType(txtNum1.Text, Integer), CType(txtDen1.Text, Integer), 0)
            Return fraction
        End Function

        Private Sub MyEditor_FormClosing(ByVal sender As System.Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles MyBase.FormClosing
            ' Only an OK close is validated; any other close skips the checks.
            If Me.DialogResult = System.Windows.Forms.DialogResult.OK AndAlso Not IsValidEdit() Then e.Cancel = True
        End Sub

#End Region

    End Class
End Namespace
