' Shows an error dialog where the user can add an email address and notes to an error report, then
' submit it to a remote bug tracker, copy it to the clipboard, open a mail client, or view the raw
' report in a second form. Callers fill ErrorApp, ErrorTitle and ErrorReport before the form is
' shown. The send and copy paths read those properties together with the two text boxes at click
' time. Sending closes the form whether or not the submission worked.
Imports System.ComponentModel
Imports System.IO

Friend Class FormExceptions

#Region "PROPERTIES"

    ' the detailed gathering of error information
    Private _errorApp As String = String.Empty
    ''' <summary>
    ''' Joined after ErrorTitle, with a single space between them, to form the tracker description
    ''' in SendReport.
    ''' </summary>
    Public Property ErrorApp() As String
        Get
            Return Me._errorApp
        End Get
        Set(ByVal value As String)
            Me._errorApp = value
        End Set
    End Property

    Private _errorTitle As String = String.Empty
    Public Property ErrorTitle() As String
        Get
            Return Me._errorTitle
        End Get
        Set(ByVal value As String)
            Me._errorTitle = value
        End Set
    End Property

    ' a very detailed error message
    Private _errorReport As String = String.Empty
    ''' <summary>
    ''' The same text goes into the clipboard body and the submitted extra information, and the link
    ''' handler shows it in full in FormErrorReport.
    ''' </summary>
    Public Property ErrorReport() As String
        Get
            Return Me._errorReport
        End Get
        Set(ByVal value As String)
            Me._errorReport = value
        End Set
    End Property

#End Region

#Region "EVENT HANDLERS"

    Private Sub ButtonSend_Click(ByVal sender As System.Object, _
        ByVal e As System.EventArgs) Handles ButtonSend.Click

        ' The wait cursor covers the blocking submission, because SendReport returns only after
        ' Submit finishes or throws.
        Cursor.Current = Cursors.WaitCursor

        Me.SendReport()

        ' Close runs even when submission failed, because SendReport catches every exception
        ' itself.
        Me.Close()

        Cursor.Current = Cursors.Default
    End Sub

    Private Sub ButtonCopy_Click(ByVal sender As System.Object, _
        ByVal e As System.EventArgs) Handles ButtonCopy.Click

        ' to the clipboard                
        Clipboard.SetText(Me.AcquireMessageBody())
    End Sub

    Private Function AcquireMessageBody() As String

        Dim messageBody As String
        ' Builds the sections in the order email, additional information, report, with a blank
        ' line between them. Empty text boxes give empty labelled sections here, unlike
        ' SendReport, which puts placeholders in their place.
        messageBody = "EMAIL ADDRESS: " + Me.TextBoxEmail.Text + ControlChars.CrLf + _
        ControlChars.CrLf + "ADDITIONAL INFORMATION: " + _
        Me.TextBoxAdditional.Text + ControlChars.CrLf + _
        ControlChars.CrLf + "ERROR REPORT: " + Me.ErrorReport

        Return messageBody
    End Function

    Private Sub LinkLabelLabelSupport_LinkClicked(ByVal sender As System.Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles LinkLabelSupport.LinkClicked

        Dim mailTo As String = "mailto:support@mathsupport.example"

        ' Each of the four caught exception types shows the same message. Any other exception type
        ' propagates to the caller.
        Try
            Process.Start(mailTo)
        Catch objectDisposedException As ObjectDisposedException
            Utilities.ShowInfoMessage(Me, "Mail application could not be opened.")
        Catch argumentException As ArgumentException
            Utilities.ShowInfoMessage(Me, "Mail application could not be opened.")
        Catch fileNotFoundExcedption As FileNotFoundException
            Utilities.ShowInfoMessage(Me, "Mail application could not be opened.")
        Catch win32Exception As Win32Exception
            Utilities.ShowInfoMessage(Me, "Mail application could not be opened.")
        End Try
    End Sub

#End Region

#Region "PRIVATE METHODS"

    Private Sub SendReport()
        ' send with FogBugz
        Try
            '' create bug report
            Dim report As New FogBugz.BugReport("http://bugs.mathsupport.example/fogbugz/scoutSubmit.asp", "reportuser")
            report.Project = "New Bugs"
            report.Area = "Submitted Bugs"
            report.Description = Me.ErrorTitle + " " + Me.ErrorApp
            Dim additionalInfo As String = String.Empty
            ' Notes made only of whitespace count as empty and get a placeholder; other notes are
            ' sent trimmed.
            If Me.TextBoxAdditional.Text.Trim() = String.Empty Then
                additionalInfo = "No additional information."
            Else
                additionalInfo = Me.TextBoxAdditional.Text.Trim()
            End If
            report.ExtraInformation = Me.ErrorReport + ControlChars.NewLine + _
            ControlChars.NewLine + "ADDITIONAL INFO FROM USER: " + additionalInfo
            report.ForceNewBug = True
            ' The emptiness test uses the trimmed text, but a non-empty address is sent untrimmed.
            If Me.TextBoxEmail.Text.Trim() = String.Empty Then
                report.Email = "NoEmailAddress"
            Else
                report.Email = Me.TextBoxEmail.Text
            End If
            report.DefaultMsg = "Thank you."
            report.Submit()
        Catch ex As Exception
            '' if there is any error while submitting the report we should just quietly fail.
        End Try
    End Sub

#End Region

    Private Sub LinkLabel1_LinkClicked(ByVal sender As System.Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles LinkLabel1.LinkClicked
        ' The report form is shown modally, and Using disposes it once the dialog closes.
        Using formErrorReport As New FormErrorReport()
            formErrorReport.TextBox1.Text = Me.ErrorReport
            formErrorReport.ShowDialog()
        End Using
    End Sub

    Private Sub FormExceptions_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        ' Copies the font from FormWorkspace when the form loads so both forms display the same
        ' typeface.
        Me.Font = FormWorkspace.Font

    End Sub
End Class
