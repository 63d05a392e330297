''' <summary>
''' Checks for a newer release when the form loads and reports the result in labels. It downloads a
''' plain-text version record, splits it on dots, and compares its first four fields numerically
''' with the installed product version, most significant field first. The update button becomes
''' visible only when the remote version is newer. Any failure in downloading, indexing or number
''' conversion falls to the Catch block, which shows the same "unable" message as an empty download.
''' The button opens one of two web pages, chosen by the global evaluation flag.
''' </summary>
Public Class FormUpdate

    Private Sub FormUpdate_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load

        Panel1.Font = GetSafeFont("Segoe UI", 9.75!, FontStyle.Regular)

        CheckForUpdates()

    End Sub

    Private Sub CheckForUpdates()

        Dim installVersion() As String = Split(Application.ProductVersion, ".")
        Dim ud As Boolean

        LabelInstalledVersion.Text = "Installed version:   " & Application.ProductVersion

        Dim vFile As String

        Dim sr As System.IO.StreamReader = Nothing
        Dim MyClient As Net.WebClient = Nothing

        Try

            MyClient = New Net.WebClient()
            Dim MyUri As New Uri("http://www.zallalor.com/common/versions/mathresourcestudio.txt")
            sr = New System.IO.StreamReader(MyClient.OpenRead(MyUri))
            vFile = sr.ReadToEnd()
            sr.Close()

            ' An empty record leaves through Exit Try, so Finally still closes the reader and
            ' disposes the client.
            If vFile = "" Then

                LabelUpdateAvailable.Text = String.Empty
                LabelLatestVersion.Text = "Unable to retrieve version information."
                Exit Try

            End If

            ' The record must hold at least five dot-separated fields: four version numbers and
            ' then the release date. Fewer fields cause an index error that is caught below.
            Dim vParts() As String = Split(vFile, ".")

            If CInt(vParts(0)) > CInt(installVersion(0)) Then
                ud = True
            ElseIf CInt(vParts(0)) = CInt(installVersion(0)) Then
                If CInt(vParts(1)) > CInt(installVersion(1)) Then
                    ud = True
                ElseIf CInt(vParts(1)) = CInt(installVersion(1)) Then
                    If CInt(vParts(2)) > CInt(installVersion(2)) Then
                        ud = True
                    ElseIf CInt(vParts(2)) = CInt(installVersion(2)) Then
                        If CInt(vParts(3)) > CInt(installVersion(3)) Then
                            ud = True
                        End If
                    End If
                End If
            End If

            LabelLatestVersion.Text = "Latest version available:   " & vParts(0) & "." & vParts(1) & "." & vParts(2) & "." & vParts(3)

            LabelReleaseDate.Text = "Release date:   " & vParts(4)
            LabelReleaseDate.Visible = True

            If ud Then
                LabelUpdateAvailable.Text = "An updated version is available."
                ButtonGetUpdate.Visible = True
            Else
                LabelUpdateAvailable.Text = "You have the latest version."
            End If

        Catch ex As Exception
            LabelUpdateAvailable.Text = String.Empty
            LabelLatestVersion.Text = "Unable to retrieve version information."
        Finally
            ' Finally runs on every path, so the reader and client are released even after an
            ' exception.
            If sr IsNot Nothing Then sr.Close()
            If MyClient IsNot Nothing Then MyClient.Dispose()
        End Try

    End Sub

    Private Sub ButtonGetUpdate_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ButtonGetUpdate.Click

        If MyGlobalVariables.Evaluation Then
            Dim MyUri As New Uri("http://www.zallalor.com/downloads?utm_source=app&utm_medium=updatelimited&utm_campaign=appmath5")
            OpenInBrowser(MyUri)
        Else
            Dim MyUri As New Uri("http://www.zallalor.com/login.aspx?utm_source=app&utm_medium=updatepro&utm_campaign=appmath5")
            OpenInBrowser(MyUri)
        End If

    End Sub
End Class
