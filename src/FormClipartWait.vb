''' <summary>
''' Form with an empty Load handler, so loading it runs no setup of its own.
''' </summary>
Public Class FormClipartWait

    Private Sub FormClipartWait_Load(ByVal sender As System.Object, _
                                  ByVal e As System.EventArgs) Handles MyBase.Load

    End Sub
End Class
