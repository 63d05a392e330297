''' <summary>
''' Asks for the name of a new quick document and shows the thumbnail of its first page. The caller
''' reads TextBoxName after OK.
''' </summary>
Public Class FormAddQuickDocument

    Private Sub FormAddQuickDocument_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        Me.Font = FormWorkspace.Font
        ButtonOk.Enabled = False
    End Sub

    ''' <summary>
    ''' The name becomes the file name, so OK needs one.
    ''' </summary>
    Private Sub TextBoxName_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBoxName.TextChanged
        ButtonOk.Enabled = TextBoxName.Text.Trim() <> String.Empty
    End Sub

End Class
