''' <summary>
''' Modal dialog that edits a pattern and its solution in two text boxes. Each time the dialog is
''' activated it focuses the first box and selects all of its text. Closing with OK runs a validity
''' check that can cancel the close.
''' </summary>
Public Class NumberPatternsEditor
    Public Sub New()

        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.

    End Sub

    Private Sub MyEditor_Activated(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Activated
        TextBox1.Focus()
        TextBox1.SelectionStart = 0
        TextBox1.SelectionLength = TextBox1.Text.Length
    End Sub

    Private Sub TextBox1_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox1.KeyPress, TextBox2.KeyPress
    End Sub

    Private Shared Function IsValidEdit() As Boolean
        Return True
    End Function

    Private Sub MyEditor_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        ' The check runs only when the dialog closes with OK, so Cancel or any other result closes
        ' without it.
        If DialogResult <> System.Windows.Forms.DialogResult.OK Then
            Return
        End If

        If IsValidEdit() = False Then
            e.Cancel = True
        End If
    End Sub


End Class
