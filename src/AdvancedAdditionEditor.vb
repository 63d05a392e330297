''' <summary>
''' A dialog for editing two numbers. The two text boxes are gathered into TextBoxArray so that
''' callers and the validation loop can address them by index. Keystrokes are filtered as they are
''' typed. When the dialog closes with OK, the text of each box must parse as a Decimal, or the
''' close is cancelled and the bad box gets focus.
''' </summary>
Public Class AdvancedAdditionEditor

#Region "Properties"

    Friend TextBoxArray() As TextBox

#End Region

    Public Sub New()
        InitializeComponent()

        ' The array order sets the index mapping: index 0 is TextBox1 and index 1 is TextBox2.
        TextBoxArray = {TextBox1, TextBox2}
    End Sub

    Private Sub MyEditor_Activated(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Activated
        TextBox1.Focus()
        TextBox1.SelectionStart = 0
        TextBox1.SelectionLength = TextBox1.Text.Length
    End Sub

    Private Sub TextBox1_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox1.KeyPress, TextBox2.KeyPress
        Dim any As Boolean = True
        ' With Select Case True, the first case that evaluates to True wins. Digits, control keys
        ' such as Backspace, the decimal separator and "-" pass through; any other key is
        ' swallowed.
        Select Case any
            Case Char.IsNumber(e.KeyChar)
                e.Handled = False
            Case Char.IsControl(e.KeyChar)
                e.Handled = False
            Case MyMath.Utilities.IsDecimalSeparator(e.KeyChar)
                e.Handled = False
            Case e.KeyChar = "-"
                e.Handled = False
            Case Else
                e.Handled = True
        End Select
    End Sub

    Private Function IsValidEdit() As Boolean
        Dim i As Integer
        Dim value As Decimal

        For i = 0 To TextBoxArray.Length - 1
            ' The key filter still allows text such as "1-2" or a repeated separator, so a full
            ' parse is needed; an empty box also fails to parse.
            If Decimal.TryParse(TextBoxArray(i).Text, value) = False Then
                MsgBox("Not a valid number.", MsgBoxStyle.Exclamation, Application.ProductName)
                TextBoxArray(i).SelectionStart = 0
                TextBoxArray(i).SelectionLength = 20
                TextBoxArray(i).Focus()
                Return False
            End If
        Next

        Return True
    End Function

    Private Sub MyEditor_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        ' Validation runs only on OK, so closing with Cancel never blocks.
        If Me.DialogResult = Windows.Forms.DialogResult.OK Then
            If IsValidEdit() = False Then
                e.Cancel = True
            End If
        End If
    End Sub

    Private Sub TextBox2_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TextBox2.TextChanged

    End Sub
End Class
