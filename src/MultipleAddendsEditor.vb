' A modal dialog for editing up to six addends. Its caller fills TextBoxArray and enables one box
' per addend. Keystrokes are filtered as they are typed. Closing with OK is refused until every
' enabled box parses as a Decimal.
Imports System.Windows.Forms

Public Class MultipleAddendsEditor
    ''' <summary>
    ''' Index i holds the box for addend i, and MultipleAddendsExercise.Edit relies on that order
    ''' when it fills and reads the boxes.
    ''' </summary>
    Friend TextBoxArray() As TextBox

    Public Sub New()
        InitializeComponent()
        ' This order fixes which box maps to which addend, so it must match the on-screen order.
        TextBoxArray = New TextBox() {TextBox1, TextBox2, TextBox3, TextBox4, TextBox5, TextBox6}
    End Sub
    ''' <summary>
    ''' Selecting all of the first box's text means typing replaces the old value rather than
    ''' appending to it.
    ''' </summary>
    Private Sub MyEditor_Activated(ByVal sender As Object, ByVal e As EventArgs) Handles Me.Activated
        TextBox1.Focus()
        TextBox1.SelectionStart = 0
        TextBox1.SelectionLength = TextBox1.Text.Length
    End Sub
    ''' <summary>
    ''' Setting Handled to True discards the key. Control keys such as Backspace must pass or
    ''' editing breaks. A minus sign is accepted at any position, so the text can still be malformed
    ''' and is checked again at closing.
    ''' </summary>
    Private Sub TextBox1_KeyPress(ByVal sender As Object, ByVal e As KeyPressEventArgs) Handles TextBox6.KeyPress, TextBox5.KeyPress, TextBox4.KeyPress, TextBox3.KeyPress, TextBox2.KeyPress, TextBox1.KeyPress
        Select Case True
            ' allow digits
            Case Char.IsNumber(e.KeyChar)
                e.Handled = False
            Case Char.IsControl(e.KeyChar)
                e.Handled = False
            Case Utilities.IsDecimalSeparator(e.KeyChar)
                e.Handled = False
            Case e.KeyChar = "-"
                e.Handled = False
            Case Else
                e.Handled = True
        End Select
    End Sub
    ''' <summary>
    ''' Disabled boxes are skipped. An enabled box that is empty or malformed fails TryParse, and
    ''' the check stops at the first failure.
    ''' </summary>
    Private Function IsValidEdit() As Boolean
        For i As Integer = 0 To TextBoxArray.Length - 1
            If TextBoxArray(i).Enabled Then
                Dim D As Decimal
                If Decimal.TryParse(TextBoxArray(i).Text, D) = False Then
                    MsgBox("Not a valid number.", MsgBoxStyle.Exclamation, Application.ProductName)
                    TextBoxArray(i).SelectionStart = 0
                    TextBoxArray(i).SelectionLength = 20
                    TextBoxArray(i).Focus()
                    Return False
                End If
            End If
        Next
        ' passed all tests
        Return True
    End Function
    Private Sub MyEditor_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        ' Only an OK close is validated; AndAlso skips the check and its message when the dialog
        ' is cancelled.
        If Me.DialogResult = DialogResult.OK AndAlso IsValidEdit() = False Then ' try again
            e.Cancel = True
        End If
    End Sub
End Class
