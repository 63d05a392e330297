''' <summary>
''' Dialog for typing a replacement number; closing with OK is refused until the text parses as a
''' Decimal. On activation the whole text is selected, so typing replaces it. The key filter passes
''' digits, control keys and the decimal separator and drops other characters. FormClosing checks
''' the text only for an OK result, so other results close without a check.
''' </summary>
Public Class CirclesEditor

    Public Sub New()

        Me.InitializeComponent()

    End Sub

    Private Sub MyEditor_Activated(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Activated

        Me.TextBox1.Focus()
        Me.TextBox1.SelectionStart = 0
        Me.TextBox1.SelectionLength = Me.TextBox1.Text.Length

    End Sub

    Private Sub TextBox1_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox1.KeyPress

        Dim allowPlusSign As Boolean = True

        If allowPlusSign = Char.IsNumber(e.KeyChar) Then
            e.Handled = False
        ElseIf allowPlusSign = Char.IsControl(e.KeyChar) Then
            e.Handled = False
        ElseIf allowPlusSign = MyMath.Utilities.IsDecimalSeparator(e.KeyChar) Then
            e.Handled = False
        Else
            e.Handled = True
        End If

    End Sub

    Private Function IsValidEdit() As Boolean

        Dim val As Decimal
        ' On failure the text is reselected for retyping, and returning False makes FormClosing
        ' cancel the close.
        If Decimal.TryParse(Me.TextBox1.Text, val) = False Then
            MsgBox("Not a valid number.", MsgBoxStyle.Exclamation, System.Windows.Forms.Application.ProductName)
            Me.TextBox1.SelectionStart = 0
            Me.TextBox1.SelectionLength = 20
            Me.TextBox1.Focus()
            Return False
        Else
            Return True
        End If

    End Function

    Private Sub MyEditor_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing

        If Me.DialogResult = Windows.Forms.DialogResult.OK Then
            If Me.IsValidEdit = False Then e.Cancel = True
        End If

    End Sub

End Class
