' Builds a plain-text report for an exception and shows it in a modal FormExceptions dialog.
' Handle collects the application version with an edition label, the product name, today's date,
' the OS name and version, the current culture's name and decimal separator, the exception source,
' and a stack trace with directory paths removed. It then appends what GetInnerException returns,
' which is one block for each nested inner exception, up to ten. Both methods shorten their stack
' traces with the same loop, and each falls back to the raw trace if that loop throws.
Imports System.Text
Imports System.Globalization

Public Module Exceptions

    Public Sub Handle(ByVal ex As System.Exception)

        ' Exit if no exception
        If ex Is Nothing Then Return

        ' This culture is used only to format the four version numbers below.
        Dim culture As CultureInfo = System.Globalization.CultureInfo.CurrentCulture()
        Dim versionFormat As String = "v.{0}.{1}.{2}.{3}"
        Dim errMessage As String
        Dim errCurrentCulture As String
        Dim errDecimalSeparator As String
        Dim errStackTrace As String
        Dim strStack As StringBuilder
        Dim errCounter As Integer
        Dim errAppName As String
        Dim errDate As String
        Dim errVersion As String
        Dim errOs As String
        Dim errOsVersion As String
        Dim errStrReport As String
        Dim errInner As String

        ' Prepare application info
        errVersion = _
          String.Format(culture, _
                        versionFormat, _
                        My.Application.Info.Version.Major, _
                        My.Application.Info.Version.Minor, _
                        My.Application.Info.Version.Build, _
                        My.Application.Info.Version.Revision)

        ' Add edition to app version
        Select Case True
            ' Select Case True takes the first flag that is True, in this order, so Evaluation
            ' wins over any other flag that is also set, and the Facts flag is labelled
            ' "(Drills)".
            Case MyGlobalVariables.Evaluation
                errVersion = errVersion + " (Evaluation)"
            Case MyGlobalVariables.Professional
                errVersion = errVersion + " (Professional)"
            Case MyGlobalVariables.Basic
                errVersion = errVersion + " (Basic)"
            Case MyGlobalVariables.Facts
                errVersion = errVersion + " (Drills)"
            Case Else
                ' Set to Evaluation edition
                errVersion = errVersion + " (Evaluation)"
        End Select

        errAppName = My.Application.Info.ProductName
        errDate = Date.Today.ToLongDateString

        ' Prepare OS and regional info
        errOs = String.Empty
        errOsVersion = String.Empty
        ' If reading OS information throws an AccessViolationException, both fields hold that
        ' exception's name so the report can still be built.
        Try
            errOs = My.Computer.Info.OSFullName
            errOsVersion = My.Computer.Info.OSVersion
        Catch ave As System.AccessViolationException
            errOs = "AccessViolationException"
            errOsVersion = "AccessViolationException"
        End Try

        errCurrentCulture = System.Globalization.CultureInfo.CurrentCulture().EnglishName
        errDecimalSeparator = System.Globalization.CultureInfo.CurrentCulture.NumberFormat.NumberDecimalSeparator

        ' Prepare message strings
        errStackTrace = String.Empty
        ' An AccessViolationException while reading the trace is reported as text in place of the
        ' trace.
        Try
            errStackTrace = ex.StackTrace
        Catch ave As System.AccessViolationException
            errStackTrace = "AccessViolationException"
        End Try

        ' Prepare stack
        strStack = New StringBuilder
        Dim startPos As Integer
        Dim pos As Integer
        ' An empty trace skips the condensing, so the STACK line stays blank.
        If errStackTrace <> String.Empty Then
            Try
                Do
                    startPos = errStackTrace.IndexOf("\", StringComparison.OrdinalIgnoreCase)                   ' Get position of next parent directory
                    If startPos <> -1 Then                                                                      ' If there are no more directories
                        ' Subtracting 2 steps back over the drive letter and its colon. A
                        ' backslash at index 0 or 1 gives a negative length, which raises the
                        ' ArgumentOutOfRangeException caught below.
                        strStack.Append(errStackTrace.Substring(0, startPos - 2))                               ' Append to stack
                        errStackTrace = errStackTrace.Substring(startPos, errStackTrace.Length - startPos)      ' Cut off rest of string
                    End If
                    ' After the cut, the string starts at the path, so jumping to the next colon
                    ' keeps ":line N" and the text that follows it.
                    pos = errStackTrace.IndexOf(":", StringComparison.OrdinalIgnoreCase)                        ' Position of next code line
                    If pos <> -1 Then                                                                           ' If there are no more code lines
                        errStackTrace = errStackTrace.Substring(pos, errStackTrace.Length - pos)                ' Cut off rest of string
                    End If
                    ' Only the final piece is appended here. While backslashes remain, the next
                    ' pass appends the text up to the next drive letter.
                    If errStackTrace.IndexOfAny("\".ToCharArray) = -1 Then                                      ' If there are no more directories
                        strStack.Append(errStackTrace)                                                          ' Append to stack
                    End If
                    errCounter += 1
                    If errCounter = 100 Then Exit Do                                                            ' Don't allow this to run forever
                Loop While errStackTrace.IndexOfAny("\".ToCharArray) > 0
            Catch exc1 As ArgumentNullException
                ' On either exception, any partial output is discarded and the unmodified trace is
                ' used.
                strStack.Length = 0
                strStack.Append(ex.StackTrace)
            Catch exc2 As ArgumentOutOfRangeException
                strStack.Length = 0
                strStack.Append(ex.StackTrace)
            End Try
        End If

        ' Build error title
        errMessage = String.Format(System.Globalization.CultureInfo.InvariantCulture, "{0}: {1}", ex.GetType(), ex.Message)

        ' Build error report message
        errStrReport = "EXCEPTION: " & ex.GetType().ToString() & ": " & vbCrLf & _
                       "DESCRIPTION: " & ex.Message & vbCrLf & _
                       "APPLICATION: " & " " & errAppName & " " & errVersion & vbCrLf & _
                       "DATE: " & " " & errDate & vbCrLf & _
                       "OPERATING SYSTEM: " & " " & errOs & vbCrLf & _
                       "VERSION: " & " " & errOsVersion & vbCrLf & _
                       "REGION: " & " " & errCurrentCulture & vbCrLf & _
                       "DECIMAL SEPARATOR: " & " " & errDecimalSeparator & vbCrLf & _
                       "SOURCE: " & " " & ex.Source & vbCrLf & _
                       "STACK: " & strStack.ToString & vbCrLf & vbCrLf

        ' Prepare information on inner exception
        errInner = String.Empty
        ' GetInnerException is called only when an inner exception exists; it returns one block
        ' per nested exception.
        If ex.InnerException IsNot Nothing Then errInner = Exceptions.GetInnerException(ex)
        ' An empty result adds nothing, so the report still ends with the blank line after STACK.
        If errInner <> String.Empty Then errStrReport = errStrReport & errInner

        ' Show form
        Using ErrorForm As New FormExceptions
            With ErrorForm
                ' The dialog heading uses a fixed product name with the version, not the
                ' errAppName value used in the report.
                .ErrorApp = "Math Resource Studio " & errVersion
                .ErrorTitle = errMessage
                .ErrorReport = errStrReport
                ' ShowDialog blocks until the user closes the dialog, and the Using block then
                ' disposes the form.
                .ShowDialog()
            End With
        End Using

    End Sub

    ''' <summary>
    ''' Returns a text section for ex's chain of inner exceptions, or an empty string if there is
    ''' none or its trace can't be read.
    ''' </summary>
    Private Function GetInnerException(ByVal ex As System.Exception) As String

        Dim counter As Integer
        Dim count As Integer

        ' Prepare stack for inner exception
        Dim errInnerStackTrace As String = String.Empty
        ' An AccessViolationException while reading the inner trace makes the whole inner section
        ' empty.
        Try
            If ex.InnerException IsNot Nothing Then
                errInnerStackTrace = ex.InnerException.StackTrace
            Else
                Return String.Empty
            End If
        Catch ave As System.AccessViolationException
            Return String.Empty
        End Try
        Dim strInnerStack As New StringBuilder
        ' Uses the same path-stripping loop as Handle, applied only to the first inner exception's
        ' trace.
        If errInnerStackTrace <> String.Empty Then
            Try
                Do
                    ' Get position of next parent directory
                    Dim startPos As Integer = errInnerStackTrace.IndexOf("\", StringComparison.OrdinalIgnoreCase)
                    ' If there are no more directories
                    If startPos <> -1 Then
                        ' Append to stack
                        strInnerStack.Append(errInnerStackTrace.Substring(0, startPos - 2))
                        ' Cut off rest of string
                        errInnerStackTrace = errInnerStackTrace.Substring(startPos, errInnerStackTrace.Length - startPos)
                    End If
                    ' Position of next code line
                    Dim pos As Integer = errInnerStackTrace.IndexOf(":", StringComparison.OrdinalIgnoreCase)
                    ' If there are no more code lines
                    If pos <> -1 Then
                        ' Cut off rest of string
                        errInnerStackTrace = errInnerStackTrace.Substring(pos, errInnerStackTrace.Length - pos)
                    End If
                    ' If there are no more directories
                    If errInnerStackTrace.IndexOfAny("\".ToCharArray) = -1 Then
                        strInnerStack.Append(errInnerStackTrace)
                    End If
                    count += 1
                    ' Don't allow this to run forever
                    If count = 100 Then Exit Do
                Loop While errInnerStackTrace.IndexOfAny("\".ToCharArray) > 0
            Catch exc1 As ArgumentNullException
                ' Falls back to the raw trace of the first inner exception.
                strInnerStack.Length = 0
                strInnerStack.Append(ex.InnerException.StackTrace)
            Catch exc2 As ArgumentOutOfRangeException
                strInnerStack.Length = 0
                strInnerStack.Append(ex.InnerException.StackTrace)
            End Try
        End If

        ' Prepare message strings for possible inner exception
        Dim innerException As System.Exception = ex.InnerException
        Dim errConnection As String = String.Empty
        ' Follows InnerException links from the first inner exception downward, numbering each
        ' level from 1.
        Do While innerException IsNot Nothing
            counter += 1
            errConnection &= String.Format(System.Globalization.CultureInfo.InvariantCulture, "INNER EXCEPTION {0}: {1}{2}", CStr(counter), innerException.GetType(), vbCrLf)
            errConnection &= String.Format(System.Globalization.CultureInfo.InvariantCulture, "INNER EXCEPTION MESSAGE: {0}{1}", innerException.Message, vbCrLf)
            errConnection &= String.Format(System.Globalization.CultureInfo.InvariantCulture, "INNER EXCEPTION SOURCE: {0}{1}", innerException.Source, vbCrLf)
            ' Only level 1 uses the condensed trace; deeper levels show their raw StackTrace.
            ' Repeating {1} leaves a blank line between blocks.
            errConnection &= String.Format(System.Globalization.CultureInfo.InvariantCulture, "INNER EXCEPTION STACK: {0}{1}{1}", If(counter = 1, strInnerStack.ToString(), innerException.StackTrace), vbCrLf)
            innerException = innerException.InnerException
            ' Stops after ten levels, so a longer chain is cut off in the report.
            If counter = 10 Then Exit Do
        Loop
        Return errConnection

    End Function

End Module
