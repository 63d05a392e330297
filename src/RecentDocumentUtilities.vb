' Keeps the recent-documents list in FormWorkspace.AppSettings.RecentDocuments ordered newest
' first. Adding a path drops its old entry, puts a new entry at the front with a display folder,
' and trims the list to ten. Other routines remove one path or drop entries whose files no longer
' exist.
Imports System.IO

Friend Module RecentDocumentUtilities

    Friend Sub AddToRecentDocuments(ByVal filePath As String)

        ' Scanning backward means RemoveAt never shifts items not yet checked, and Exit For
        ' removes at most one matching entry.
        For i As Integer = FormWorkspace.AppSettings.RecentDocuments.Count - 1 To 0 Step -1
            If FormWorkspace.AppSettings.RecentDocuments.Item(i).FilePath = filePath Then
                FormWorkspace.AppSettings.RecentDocuments.RemoveAt(i)
                Exit For
            End If
        Next

        Dim docItem As New RecentDocument
        docItem.FilePath = filePath
        docItem.FileName = Path.GetFileName(filePath)

        Dim myDocuments As String = AcquireDocumentsFolder()
        Dim fileDirectory As String = Path.GetDirectoryName(filePath)

        ' With Documents at C:\Docs, a file in C:\Docs\Work shows as "My Documents\Work". The
        ' separator check stops C:\Docs2 from matching.
        If myDocuments.Length > 0 AndAlso fileDirectory IsNot Nothing AndAlso (fileDirectory.Equals(myDocuments, StringComparison.Ordinal) OrElse fileDirectory.StartsWith(myDocuments & Path.DirectorySeparatorChar, StringComparison.Ordinal)) Then
            docItem.FileFolder = "My Documents" & fileDirectory.Substring(myDocuments.Length)
        Else
            docItem.FileFolder = Path.GetDirectoryName(filePath)
        End If

        FormWorkspace.AppSettings.RecentDocuments.Insert(0, docItem)

        ' Removing index 10 repeatedly drops the oldest entries.
        While FormWorkspace.AppSettings.RecentDocuments.Count > 10
            FormWorkspace.AppSettings.RecentDocuments.RemoveAt(10)
        End While

    End Sub

    Private Function AcquireDocumentsFolder() As String
        Try
            AcquireDocumentsFolder = Environment.GetFolderPath(Environment.SpecialFolder.MyDocuments)
        Catch ex As ArgumentException
            ' An empty result fails the Length check above, so the full directory is shown.
            AcquireDocumentsFolder = String.Empty
        End Try
    End Function
    Friend Sub RemoveFromRecentDocuments(ByVal filePath As String)

        For i As Integer = FormWorkspace.AppSettings.RecentDocuments.Count - 1 To 0 Step -1
            If FormWorkspace.AppSettings.RecentDocuments.Item(i).FilePath = filePath Then
                FormWorkspace.AppSettings.RecentDocuments.RemoveAt(i)
                Exit For
            End If
        Next

    End Sub
    Friend Sub CheckRecentDocuments()

        For i As Integer = FormWorkspace.AppSettings.RecentDocuments.Count - 1 To 0 Step -1
            If Not File.Exists(FormWorkspace.AppSettings.RecentDocuments.Item(i).FilePath) Then FormWorkspace.AppSettings.RecentDocuments.RemoveAt(i)
        Next

    End Sub

End Module
