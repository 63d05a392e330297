Public Class FormErrorReport

  Private Sub FormErrorReport_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
    ' Update font
    Font = FormWorkspace.Font
    ' Move cursor to start
    TextBox1.SelectionStart = 0
    TextBox1.SelectionLength = 0
  End Sub

End Class
