''' <summary>
''' Puts keyboard focus on the first numeric box each time this form activates.
''' </summary>
Public Class TimePassagesEditor
    Private Sub MyEditor_Activated(sender As System.Object, e As System.EventArgs) Handles Me.Activated
        NumericUpDown1.Focus()
    End Sub
End Class
