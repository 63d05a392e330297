' Handles application lifecycle events. On first start it joins the command-line arguments into
' one path and stores it in shared globals, along with an evaluation flag. When a later launch is
' redirected here, the joined path is opened in the workspace if the file exists. Unhandled
' exceptions go to a shared handler, and the application keeps running.
#Region "My.Application events"
Namespace My
    Partial Friend Class MyApplication
        Private Sub MyApplication_Startup(ByVal sender As Object, ByVal e As Microsoft.VisualBasic.ApplicationServices.StartupEventArgs) Handles Me.Startup
            MyGlobalVariables.Evaluation = True
            Dim OpenWithFilePath As String = String.Empty
            ' Arguments are rejoined with spaces, so a path split at spaces comes back whole:
            ' "C:\My" and "File.txt" give " C:\My File.txt", then trimmed.
            For Each Parameter As String In e.CommandLine
                OpenWithFilePath &= " " & Parameter
            Next
            If OpenWithFilePath.Trim() <> String.Empty Then
                MyGlobalVariables.OpenWithFilePath = OpenWithFilePath.Trim()
            End If
        End Sub
        Private Sub MyApplication_StartupNextInstance(ByVal sender As Object, ByVal e As Microsoft.VisualBasic.ApplicationServices.StartupNextInstanceEventArgs) Handles Me.StartupNextInstance
            Dim OpenWithFilePath As String = String.Empty
            For Each Parameter As String In e.CommandLine
                OpenWithFilePath &= " " & Parameter
            Next
            If OpenWithFilePath.Trim() <> String.Empty Then
                ' A missing file is ignored silently, whereas startup stores the path without
                ' checking.
                If System.IO.File.Exists(OpenWithFilePath.Trim()) = True Then
                    FormWorkspace.OpenDocument(OpenWithFilePath.Trim())
                End If
            End If
        End Sub
        Private Sub MyApplication_Shutdown(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Shutdown

        End Sub
        Private Sub MyApplication_UnhandledException(ByVal sender As Object, ByVal e As Microsoft.VisualBasic.ApplicationServices.UnhandledExceptionEventArgs) Handles Me.UnhandledException
            FormWorkspace.Cursor = System.Windows.Forms.Cursors.Default 'Hide system busy cursor

            Exceptions.Handle(e.Exception)

            ' False keeps the application running after the exception has been handled.
            e.ExitApplication = False
        End Sub

    End Class
End Namespace
#End Region
