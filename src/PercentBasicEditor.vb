''' <summary>
''' Provides a dialog for editing an exercise's two whole numbers. Typing is limited to digits and
''' control keys, the first box's text is selected when the dialog activates, and closing with OK is
''' refused until both boxes parse as Integer.
''' </summary>
Public Class PercentBasicEditor

    Public Sub New()
        InitializeComponent()
    End Sub

    Private Sub MyEditor_Activated(ByVal sender As Object, _
                                   ByVal e As System.EventArgs) Handles Me.Activated
        Me.TextBox1.Focus()
        Me.TextBox1.SelectionStart = 0
        Me.TextBox1.SelectionLength = Me.TextBox1.Text.Length
    End Sub

    ''' <summary>
    ''' ValidChars is always True, so each test reduces to the Char check itself. Control keys such
    ''' as Backspace stay allowed.
    ''' </summary>
    Private Sub TextBox_KeyPress(ByVal sender As Object, _
                                 ByVal e As System.Windows.Forms.KeyPressEventArgs) _
                Handles TextBox1.KeyPress, TextBox2.KeyPress
        Dim ValidChars As Boolean

        ValidChars = True
        If ValidChars = Char.IsNumber(e.KeyChar) Then
            '-- Numbers are OK
            e.Handled = False
        ElseIf ValidChars = Char.IsControl(e.KeyChar) Then
            '-- Control characters are OK
            e.Handled = False
        Else
            e.Handled = True
        End If
    End Sub

    Private Function IsValidEdit() As Boolean
        '-- Check if values were entered
        Dim quantity As Integer
        ' Both boxes are parsed into the same variable and the result is thrown away, so only
        ' whether they parse is checked. Empty text or a number beyond the Integer range fails.
        If Integer.TryParse(Me.TextBox1.Text, quantity) = False Or _
           Integer.TryParse(Me.TextBox2.Text, quantity) = False Then
            MsgBox("Not a valid number.", MsgBoxStyle.Exclamation + MsgBoxStyle.OkOnly, Application.ProductName)
            Me.TextBox1.SelectionStart = 0
            Me.TextBox1.SelectionLength = 20
            Me.TextBox1.Focus()
            Return False
        Else
            '-- No big checks
            Return True
        End If
    End Function

    Private Sub MyEditor_FormClosing(ByVal sender As Object, _
                                     ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles MyBase.FormClosing
        ' Only an OK result is checked; any other result closes the dialog without validation.
        If Me.DialogResult = Windows.Forms.DialogResult.OK Then
            If IsValidEdit() = False Then
                e.Cancel = True
            End If
        End If
    End Sub
End Class
