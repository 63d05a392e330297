Namespace Fractions
Public Class FractionRectanglesEditor
    Public Sub New()
        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
    End Sub

    ''' <summary>
    ''' Selects the whole numerator each time the dialog gains focus, so typing replaces it.
    ''' </summary>
    Private Sub MyEditor_Activated(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Activated
        ' Method executes when focus moves to the form from either another program or another form.
        Me.txtNum1.Focus()
        Me.txtNum1.SelectionStart = 0
        Me.txtNum1.SelectionLength = Me.txtNum1.Text.Length
    End Sub

    Public Sub Setup(ByVal fraction As Fraction)
        If fraction Is Nothing Then Throw New ArgumentNullException("fraction")
        txtNum1.Text = CStr(fraction.Numerator)
        txtDen1.Text = CStr(fraction.Denominator)
    End Sub

#Region "Validity Tests"

    Private Sub TextBox_KeyPress(ByVal sender As Object, ByVal e As KeyPressEventArgs) _
    Handles txtNum1.KeyPress, txtDen1.KeyPress

        Const ALLOWNUMAL_INPUT As Boolean = True

        ' Only digits and control keys such as backspace reach the text boxes.
        If ALLOWNUMAL_INPUT = (e.KeyChar >= "0"c AndAlso e.KeyChar <= "9"c) Then
            e.Handled = False
        ElseIf ALLOWNUMAL_INPUT = Char.IsControl(e.KeyChar) Then ' For backspace and delete
            e.Handled = False
        Else
            e.Handled = True
        End If

    End Sub

    ' Test all text box values for validity.
    Private Function IsValidEdit() As Boolean
        ' Check for blank, zero or non-numeric cells.
        Dim value As Integer
        If Not Integer.TryParse(txtNum1.Text, value) OrElse value <= 0 Then
            InvalidMessage(txtNum1)
            Return False
        End If
        If Not Integer.TryParse(txtDen1.Text, value) OrElse value <= 0 Then
            InvalidMessage(txtDen1)
            Return False
        End If
        Return True
    End Function

    ' Message displayed when values are invalid.
    Private Shared Sub InvalidMessage(ByVal txtBox As TextBox)
        MsgBox("Not a valid number. Must be greater than zero.", MsgBoxStyle.Exclamation, Application.ProductName)
        txtBox.SelectionStart = 0
        txtBox.SelectionLength = 20
        txtBox.Focus()
    End Sub
#End Region

    ''' <summary>
    ''' Meant to be called after the dialog closes with OK, once IsValidEdit has rejected blank or
    ''' zero entries, so CInt receives digits only.
    ''' </summary>
    Public Function AcquireEditedValues() As Fraction
        Dim temp As New Fraction(CInt(txtNum1.Text), CInt(txtDen1.Text), 0)
        Return temp
    End Function

    Private Sub MyEditor_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        ' Execute only if user presses the OK button.
        If Me.DialogResult <> Windows.Forms.DialogResult.OK Then Exit Sub
        ' Cancelling the close keeps the dialog open to correct the value. Closing by any other
        ' result skips validation.
        If IsValidEdit() = False Then
            e.Cancel = True
        End If
    End Sub
End Class
End Namespace
