''' <summary>
''' Form that takes its font from FormWorkspace when it loads, so its text matches that window.
''' </summary>
Public Class FormDefaultImageSize

    Private Sub FormDefaultImageSize_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        Me.Font = FormWorkspace.Font

    End Sub

End Class
