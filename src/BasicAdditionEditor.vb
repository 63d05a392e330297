''' <summary>
''' Dialog for editing the two numbers of a basic operations exercise; OK closes only when every
''' box parses as a Decimal.
''' </summary>
Public Class BasicAdditionEditor

    Friend TextBoxArray() As TextBox

    Public Sub New()
        InitializeComponent()
        ' The box order matters: index 0 and index 1 match the order of the exercise's numbers.
        TextBoxArray = New TextBox() {TextBox1, TextBox2}
    End Sub

    Private Sub MyEditor_Activated(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Activated
        ' Each time the form is activated, the first box gets focus with all its text selected, so
        ' typing replaces the old value.
        TextBox1.Focus()
        TextBox1.SelectionStart = 0
        TextBox1.SelectionLength = TextBox1.Text.Length
    End Sub

    Private Sub TextBox1_KeyPress(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox1.KeyPress, TextBox2.KeyPress
        Dim valid As Boolean = True
        ' Select Case on True: the first Case whose expression evaluates to True is run.
        Select Case valid
            ' Only digits and control keys such as Backspace get through. Keys such as '.' and '-'
            ' are blocked when typed.
            Case Char.IsNumber(e.KeyChar)
                e.Handled = False
            Case Char.IsControl(e.KeyChar)
                e.Handled = False
            Case Else
                e.Handled = True
        End Select
    End Sub

    Private Function IsValidEdit() As Boolean
        Dim i As Integer
        Dim testVal As Decimal

        ' The check stops at the first box that fails, so only one message is shown and focus
        ' moves to that box.
        For i = 0 To TextBoxArray.Length - 1
            If Decimal.TryParse(TextBoxArray(i).Text, testVal) = False Then
                MsgBox("Not a valid number.", MsgBoxStyle.Exclamation, Application.ProductName)
                TextBoxArray(i).SelectionStart = 0
                ' This selects up to 20 characters of the bad entry.
                TextBoxArray(i).SelectionLength = 20
                TextBoxArray(i).Focus()
                Return False
            End If
        Next
        Return True
    End Function


    Private Sub MyEditor_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles MyBase.FormClosing
        ' Only an OK close is checked. Cancel and the other results close without validation.
        If DialogResult = Windows.Forms.DialogResult.OK Then
            If IsValidEdit() = False Then
                e.Cancel = True
            End If
        End If
    End Sub
End Class
