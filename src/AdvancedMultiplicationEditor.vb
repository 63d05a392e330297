''' <summary>
''' Dialog for editing the two numbers of one multiplication exercise. It filters keystrokes to
''' number-like characters and, when closed with OK, refuses to close until both boxes parse as
''' decimals.
''' </summary>
Public Class AdvancedMultiplicationEditor

    Friend TextBoxArray() As TextBox

    Public Sub New()
        InitializeComponent()
        ' Order matters: the validation loop checks TextBox1 before TextBox2 and focuses the first
        ' box that fails.
        TextBoxArray = New TextBox() {TextBox1, TextBox2}
    End Sub

    Private Sub MyEditor_Activated(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Activated
        TextBox1.Focus()
        TextBox1.SelectionStart = 0
        ' Selecting all text lets the first keystroke replace the current value.
        TextBox1.SelectionLength = TextBox1.Text.Length
    End Sub

    ''' <summary>
    ''' Shared by both boxes. It allows digits, control keys such as backspace, the decimal
    ''' separator and minus, and swallows everything else. Text such as "1-2" can still be typed,
    ''' which is why IsValidEdit re-checks it.
    ''' </summary>
    Private Sub TextBox1_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox1.KeyPress, TextBox2.KeyPress
        If Char.IsNumber(e.KeyChar) = True Then
            e.Handled = False
        ElseIf Char.IsControl(e.KeyChar) = True Then
            e.Handled = False
        ElseIf MyMath.Utilities.IsDecimalSeparator(e.KeyChar) = True Then
            e.Handled = False
        ElseIf e.KeyChar = "-" Then
            e.Handled = False
        Else
            e.Handled = True
        End If
    End Sub

    Private Function IsValidEdit() As Boolean
        Dim indx As Integer
        Dim dummy As Decimal

        For indx = 0 To TextBoxArray.Length - 1
            ' TryParse uses the current culture, matching the culture-aware separator check in the
            ' key filter.
            If Not Decimal.TryParse(TextBoxArray(indx).Text, dummy) Then
                MsgBox("Not a valid number.", MsgBoxStyle.Exclamation, Application.ProductName)
                TextBoxArray(indx).SelectionStart = 0
                TextBoxArray(indx).SelectionLength = 20
                TextBoxArray(indx).Focus()
                Return False
            End If
        Next
        Return True
    End Function

    Private Sub MyEditor_FormClosing(ByVal sender As Object, ByVal e As FormClosingEventArgs) Handles Me.FormClosing
        ' Only an OK close is validated, so Cancel always closes. Setting e.Cancel keeps the
        ' dialog open for correction.
        If DialogResult = DialogResult.OK Then
            If Not IsValidEdit() Then
                e.Cancel = True
            End If
        End If
    End Sub
End Class
