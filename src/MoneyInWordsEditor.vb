''' <summary>
''' Dialog that MoneyInWordsExercise.Edit fills and reads through TextBox1. On activation the whole
''' text is selected, and keys other than digits, control keys and the decimal separator are
''' discarded. When the dialog closes with OK, FormClosing cancels the close unless IsValidEdit
''' accepts the text. The text must parse as a Decimal that is not negative and not above
''' 9,999,999,999,999. It may have at most two decimal places, judged by the string length of the
''' fractional part: 0.25 passes with four characters, while 0.125 fails with five.
''' </summary>
Public Class MoneyInWordsEditor

    Public Sub New()

        ' This call is required by the Windows Form Designer.
        InitializeComponent()


    End Sub

    Private Sub MyEditor_Activated(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Activated
        TextBox1.Focus()
        TextBox1.SelectionStart = 0
        TextBox1.SelectionLength = TextBox1.Text.Length
    End Sub

    Private Sub TextBox1_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox1.KeyPress
        Dim shouldAccept As Boolean = True
        Select Case True
            Case shouldAccept = Char.IsNumber(e.KeyChar)
                e.Handled = False
            Case shouldAccept = Char.IsControl(e.KeyChar)
                e.Handled = False
            Case shouldAccept = MyMath.Utilities.IsDecimalSeparator(e.KeyChar)
                e.Handled = False
            Case Else
                e.Handled = True
        End Select
    End Sub

    Private Function IsValidEdit() As Boolean
        Dim usersNumber As Decimal
        If Not Decimal.TryParse(TextBox1.Text.Trim, usersNumber) Then
            MsgBox("Not a valid number.", MsgBoxStyle.Exclamation, Application.ProductName)
            TextBox1.SelectionStart = 0
            TextBox1.SelectionLength = 0
            TextBox1.Focus()
            Return False
        End If

        If usersNumber > 9999999999999 Then
            MsgBox("Value cannot be > 9,999,999,999,999.", MsgBoxStyle.Exclamation, Application.ProductName)
            TextBox1.SelectionStart = 0
            TextBox1.SelectionLength = 0
            TextBox1.Focus()
            Return False
        End If

        ' The parse above succeeded, so the text is not empty here. The minus key is blocked while
        ' typing, but the parsed value is still checked in case a minus sign arrives another way.
        If usersNumber < 0 Then
            MsgBox("Value cannot be negative.", MsgBoxStyle.Exclamation, Application.ProductName)
            TextBox1.SelectionStart = 0
            TextBox1.SelectionLength = 0
            TextBox1.Focus()
            Return False
        End If

        Dim whole As Decimal = Decimal.Truncate(usersNumber)
        Dim remainder As Decimal = usersNumber - whole
        If remainder > 0 Then
            Dim remainderAsString As String = CStr(remainder)
            If remainderAsString.Length > 4 Then
                MsgBox("Decimal places cannot be greater than two.", MsgBoxStyle.Exclamation, Application.ProductName)
                TextBox1.SelectionStart = 0
                TextBox1.SelectionLength = 0
                TextBox1.Focus()
                Return False
            End If
        End If

        Return True

    End Function

    Private Sub MyEditor_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        If Me.DialogResult = System.Windows.Forms.DialogResult.OK Then
            If Not IsValidEdit() Then
                e.Cancel = True
            End If
        End If
    End Sub
End Class
