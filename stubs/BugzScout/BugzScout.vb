' A small stand-in for the BugzScout library (FogBugz.BugReport), written from this program's
' callers. Submit posts the report as an HTML form to the scoutSubmit URL given to the constructor.
Imports System.Collections.Specialized
Imports System.Net

Namespace FogBugz

    Public Class BugReport
        Private ReadOnly _url As String
        Private ReadOnly _userName As String

        Public Sub New(ByVal url As String, ByVal userName As String)
            _url = url
            _userName = userName
        End Sub

        Public Property Project As String = String.Empty
        Public Property Area As String = String.Empty
        ''' <summary>The title; the server adds reports with the same description to one case.</summary>
        Public Property Description As String = String.Empty
        Public Property ExtraInformation As String = String.Empty
        ''' <summary>Opens a new case even when one with the same description exists.</summary>
        Public Property ForceNewBug As Boolean
        Public Property Email As String = String.Empty
        ''' <summary>The message the server answers with when it has none of its own.</summary>
        Public Property DefaultMsg As String = String.Empty

        ''' <summary>
        ''' Sends the report with an HTTP POST. Network and server errors are thrown to the caller.
        ''' </summary>
        Public Sub Submit()
            Dim fields As New NameValueCollection()
            fields.Add("ScoutUserName", _userName)
            fields.Add("ScoutProject", Project)
            fields.Add("ScoutArea", Area)
            fields.Add("Description", Description)
            fields.Add("Extra", ExtraInformation)
            fields.Add("Email", Email)
            fields.Add("ForceNewBug", If(ForceNewBug, "1", "0"))
            fields.Add("ScoutDefaultMessage", DefaultMsg)
            fields.Add("FriendlyResponse", "0")
            Using client As New WebClient()
                client.UploadValues(_url, "POST", fields)
            End Using
        End Sub
    End Class

End Namespace

Namespace BugzScoutDotNet

    ''' <summary>The program only imports this namespace; this type keeps the import valid.</summary>
    Public Class BugzScoutPlaceholder
    End Class

End Namespace
