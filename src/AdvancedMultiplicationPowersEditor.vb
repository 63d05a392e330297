Imports ZallaLor.MathResourceStudio5.MyMath

''' <summary>
''' Dialog for an exercise's two numbers. OK closes it only when both boxes parse as Decimal.
''' </summary>
Public Class AdvancedMultiplicationPowersEditor

    Friend TextBoxArray() As TextBox

    Sub New()
        InitializeComponent()
        ' Order matters: IsValidEdit checks and focuses the first invalid box in this order.
        TextBoxArray = New TextBox() {TextBox1, TextBox2}
    End Sub

    Private Sub MyEditor_Activated(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Activated
        'Make sure that the first textbox has focus and text is selected
        TextBox1.Focus()
        TextBox1.SelectionStart = 0
        TextBox1.SelectionLength = TextBox1.Text.Length

    End Sub

    ''' <summary>
    ''' Checks single keystrokes only. Pasted text or a misplaced minus sign is caught by
    ''' IsValidEdit when OK is pressed.
    ''' </summary>
    Private Sub TextBox1_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox1.KeyPress, TextBox2.KeyPress
        Dim TrueVal As Boolean = True
        'Allow only numbers, the backspace, decimal separators, and minus signs
        If TrueVal = Char.IsNumber(e.KeyChar) Then
            e.Handled = False
        ElseIf TrueVal = Char.IsControl(e.KeyChar) Then ' Allow Backspace
            e.Handled = False
        ElseIf TrueVal = MyMath.Utilities.IsDecimalSeparator(e.KeyChar) Then ' Allow Decimal Separators
            e.Handled = False
        ElseIf TrueVal = (e.KeyChar = "-") Then ' Allow a negative sign in front
            e.Handled = False
        Else
            e.Handled = True
        End If
    End Sub

    ''' <summary>
    ''' Parses with the current culture.
    ''' </summary>
    Private Function IsValidEdit() As Boolean
        Dim value As Decimal
        For i As Integer = 0 To TextBoxArray.Length - 1
            'Make certain that the text is a valid number
            If Not Decimal.TryParse(TextBoxArray(i).Text, value) Then
                'Display an error message
                MsgBox("Not a valid number.", MsgBoxStyle.Exclamation, Application.ProductName)
                TextBoxArray(i).SelectionStart = 0
                TextBoxArray(i).SelectionLength = 20
                TextBoxArray(i).Focus()
                Return False
            End If
        Next
        Return True
    End Function


    ''' <summary>
    ''' Cancelling the close keeps the dialog open on invalid input. Cancel or the close box skip
    ''' validation.
    ''' </summary>
    Private Sub MyEditor_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles MyBase.FormClosing
        If Me.DialogResult = Windows.Forms.DialogResult.OK Then
            If Not IsValidEdit() Then e.Cancel = True

        End If
    End Sub

End Class
