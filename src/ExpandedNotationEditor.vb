' A dialog for editing one number in TextBox1. Keystrokes are limited to digits, control keys and
' the decimal separator. Closing with OK runs IsValidEdit, which cancels the close until the text
' is a non-negative Decimal with at most three decimal places.
Imports ZallaLor.MathResourceStudio5.MyMath

Public Class ExpandedNotationEditor

    Public Sub New()
        MyBase.New()
        InitializeComponent()
    End Sub

    ''' <summary>
    ''' All text is selected on activation so that typing replaces the current value.
    ''' </summary>
    Private Sub MyEditor_Activated(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Activated
        TextBox1.Focus()
        TextBox1.SelectionStart = 0
        TextBox1.SelectionLength = TextBox1.Text.Length
    End Sub


    Private Sub TextBox1_KeyPress(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox1.KeyPress
        Const allowDecimalSeparator As Boolean = True
        ' The constant is True, so each branch simply tests its own condition. A key is rejected
        ' only when it is not a digit, not a control key and not accepted by
        ' Utilities.IsDecimalSeparator.
        If allowDecimalSeparator = Char.IsNumber(e.KeyChar) Then
            e.Handled = False
        ElseIf allowDecimalSeparator = Char.IsControl(e.KeyChar) Then
            e.Handled = False
        ElseIf allowDecimalSeparator = Utilities.IsDecimalSeparator(e.KeyChar) Then
            e.Handled = False
        Else
            e.Handled = True
        End If
    End Sub

    Private Function IsValidEdit() As Boolean
        Dim number As Decimal

        If Not Decimal.TryParse(Me.TextBox1.Text.Trim, number) Then
            MsgBox("Not a valid number.", MsgBoxStyle.Exclamation, Application.ProductName)
            Me.TextBox1.SelectionStart = 0
            Me.TextBox1.SelectionLength = 0
            Me.TextBox1.Focus()
            Return False
        End If

        'Negative values are not allowed; the parsed value is checked, as a pasted sign may trail
        If number < 0 Then
            MsgBox("Value cannot be negative.", MsgBoxStyle.Exclamation, Application.ProductName)
            Me.TextBox1.SelectionStart = 0
            Me.TextBox1.SelectionLength = 0
            Me.TextBox1.Focus()
            Return False
        End If


        If Not number = 0 Then
            Dim fractionalPart As Decimal = number - Fix(number)

            If fractionalPart > 0 Then
                ' The length counts the leading zero and separator. For example, 0.125 gives
                ' "0.125", length 5, which passes, while 0.1255 gives length 6 and is rejected.
                Dim tempString As String = CStr(fractionalPart)
                Dim length As Integer = tempString.Length

                If Not length <= 3 + 2 Then
                    MsgBox("Decimal places cannot be greater than three.", MsgBoxStyle.Exclamation, Application.ProductName)
                    Me.TextBox1.SelectionStart = 0
                    Me.TextBox1.SelectionLength = 0
                    Me.TextBox1.Focus()
                    Return False
                End If
            End If
        End If

        Return True
    End Function

    Private Sub MyEditor_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        If Me.DialogResult = System.Windows.Forms.DialogResult.OK Then
            ' Validation runs only for OK, so Cancel always closes. A failed check sets e.Cancel,
            ' which keeps the dialog open for correction.
            If Not Me.IsValidEdit Then e.Cancel = True
        End If
    End Sub
End Class
