''' <summary>
''' Defines a dialog form that, when activated, focuses TextBox1 and selects all of its text, so
''' typing replaces the existing entry. On closing, validation runs only when the dialog result is
''' OK. If IsValidEdit fails, the close is cancelled and the dialog stays open. IsValidEdit returns
''' True, so an OK close always proceeds.
''' </summary>
Public Class MeanMedianModeEditor

    Public Sub New()

        ' This call is required by the Windows Form Designer.
        InitializeComponent()

    End Sub

    Private Sub MyEditor_Activated(ByVal sender As Object, ByVal e As EventArgs) Handles Me.Activated
        TextBox1.Focus()
        TextBox1.SelectionStart = 0
        TextBox1.SelectionLength = TextBox1.Text.Length
    End Sub

    Private Sub TextBox1_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox1.KeyPress, TextBox2.KeyPress

        '#####################################################################################################################################

    End Sub

    Private Shared Function IsValidEdit() As Boolean

        '#####################################################################################################################################

        Return True

        '#####################################################################################################################################

    End Function

    Private Sub MyEditor_FormClosing(ByVal sender As Object, ByVal e As FormClosingEventArgs) Handles Me.FormClosing

        '#####################################################################################################################################

        'cancel close only if OK button
        If Me.DialogResult = Windows.Forms.DialogResult.OK Then
            If Not IsValidEdit() Then
                'prevent the form from closing
                e.Cancel = True
            End If
        End If

        '#####################################################################################################################################

    End Sub

End Class
