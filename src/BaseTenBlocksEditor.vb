''' <summary>
''' A modal dialog for entering a whole number. Keystrokes other than digits and control keys are
''' dropped, and the text is selected each time the form activates. Closing with OK is blocked until
''' the text parses as an Integer, so BaseTenBlocksExercise.Edit can read TextBox1 after ShowDialog
''' returns.
''' </summary>
Public Class BaseTenBlocksEditor

    Public Sub New()
        MyBase.New()

        ' This call is required by the Windows Form Designer.
        InitializeComponent()

    End Sub

    Private Sub MyEditor_Activated(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Activated
        Me.TextBox1.Focus()
        Me.TextBox1.SelectionStart = 0
        Me.TextBox1.SelectionLength = Me.TextBox1.Text.Length
    End Sub

    ''' <summary>
    ''' Char.IsNumber also accepts non-ASCII numerals, and pasted text never passes through here, so
    ''' IsValidEdit still checks the text on close.
    ''' </summary>
    Private Sub TextBox1_KeyPress(sender As Object, e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox1.KeyPress
        Select Case Char.IsNumber(e.KeyChar) = True
            Case True
                e.Handled = False
            Case Else
                Select Case Char.IsControl(e.KeyChar) = True
                    Case True
                        e.Handled = False
                    Case Else
                        e.Handled = True
                End Select
        End Select
    End Sub

    Private Function IsValidEdit() As Boolean
        Dim editInt As Integer
        If Integer.TryParse(Me.TextBox1.Text, editInt) = False Then
            MsgBox("Not a valid number.", MsgBoxStyle.Exclamation, Application.ProductName)
            Me.TextBox1.SelectionStart = 0
            Me.TextBox1.SelectionLength = 20
            Me.TextBox1.Focus()
            Return False
        End If
        Return True
    End Function

    Private Sub MyEditor_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles MyBase.FormClosing
        ' Only an OK result is validated. Cancelling e.Cancel keeps the dialog open, so ShowDialog
        ' does not return on bad input.
        If Me.DialogResult = Windows.Forms.DialogResult.OK AndAlso Me.IsValidEdit() = False Then
            'abort
            e.Cancel = True
            Exit Sub
        End If
    End Sub
End Class
