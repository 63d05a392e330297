Imports System.IO
Imports System.Xml
Imports System.Xml.XPath

Module FileUtilities

  ''This function attempts to best guess the application folder.
  ''It checks the ApplicationStartupPath for the program executable.
  ''Returns Non-Blank App directory on success
  ''returns Blank if not found
  Public Function AcquireApplicationPath() As String
    ' Empty is returned unless MathResourceStudio.exe sits in the startup folder itself.
    ' Subfolders are not searched.
    Dim applicationStartupPath As String = System.Windows.Forms.Application.StartupPath
    If IO.File.Exists(applicationStartupPath & "\MathResourceStudio.exe") Then
      Return applicationStartupPath
    End If
    Return String.Empty
  End Function

  ''Used to acquire our application data path to store our history xml and other essential files
  Public Function AcquireApplicationDataPath() As String
    Dim productPath As String = String.Empty
    Dim applicationDataPath As String = String.Empty
    Try
      ' A lookup failure returns empty without a warning. Only a failure to create the product
      ' folder shows a message.
      applicationDataPath = Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData)
    Catch ex As ArgumentException
      Return String.Empty
    Catch ex As DllNotFoundException
      Return String.Empty
    End Try
    ' The product folder lives under the roaming application data folder, in ValriTec\Math
    ' Resource Studio 5.
    productPath = applicationDataPath & "\ValriTec\Math Resource Studio 5"
    Dim errorMessage As String = CreateDirectoryIfMissing(productPath)
    If errorMessage <> String.Empty Then
      Utilities.ShowWarningMessage("Failed to create the Math Resource Studio 5 product folder in application data folder. Reason: " & errorMessage)
      Return String.Empty
    End If
    Return productPath
  End Function

  ''' <summary>
  ''' Creates the folder when it is missing. It returns an empty string when
  ''' the folder exists or was created, and otherwise the exception message. Callers treat any
  ''' non-empty result as failure. Exceptions not listed here are not caught.
  ''' </summary>
  Public Function CreateDirectoryIfMissing(ByVal directoryPath As String) As String
    Dim errorMessage As String = String.Empty
    If IO.Directory.Exists(directoryPath) = True Then
      Return errorMessage
    End If
    Try
      IO.Directory.CreateDirectory(directoryPath)
    Catch ex As UnauthorizedAccessException
      errorMessage = ex.Message
    Catch ex As NotSupportedException
      errorMessage = ex.Message
    Catch ex As ArgumentNullException
      errorMessage = ex.Message
    Catch ex As ArgumentException
      errorMessage = ex.Message
    Catch ex As PathTooLongException
      errorMessage = ex.Message
    Catch ex As DirectoryNotFoundException
      errorMessage = ex.Message
    Catch ex As IOException
      errorMessage = ex.Message
    End Try
    Return errorMessage
  End Function

  ''Function which checks for the existence of the valritec folder
  ''in the userpersonaldocuments folder
  Public Function AcquireValriTecDocumentsPath() As String
    Dim valriTecPath As String = String.Empty
    Dim documentsFolder As String = String.Empty
    Try
      documentsFolder = Environment.GetFolderPath(Environment.SpecialFolder.Personal)
    Catch argumentExecption As ArgumentException
      ''We have had a failure retrieving the documents folder once or twice before,
      ''so we will just try once more, and then fail
      Try
        documentsFolder = Environment.GetFolderPath(Environment.SpecialFolder.Personal)
      Catch retryArgumentExecption As ArgumentException
      End Try
    End Try
    ' The folder is created here directly rather than through CreateDirectoryIfMissing, so each failure
    ' shows its own warning and returns empty.
    valriTecPath = documentsFolder & "\ValriTec"
    If IO.Directory.Exists(valriTecPath) = False Then
      Try
        IO.Directory.CreateDirectory(valriTecPath)
      Catch ex As UnauthorizedAccessException
        Utilities.ShowWarningMessage("Failed to create the ValriTec product folder in personal documents folder. Reason: " & ex.Message)
        Return String.Empty
      Catch ex As NotSupportedException
        Utilities.ShowWarningMessage("Failed to create the ValriTec product folder in personal documents folder. Reason: " & ex.Message)
        Return String.Empty
      Catch ex As ArgumentException
        Utilities.ShowWarningMessage("Failed to create the ValriTec product folder in personal documents folder. Reason: " & ex.Message)
        Return String.Empty
      Catch ex As PathTooLongException
        Utilities.ShowWarningMessage("Failed to create the ValriTec product folder in personal documents folder. Reason: " & ex.Message)
        Return String.Empty
      Catch ex As FileNotFoundException
        Utilities.ShowWarningMessage("Failed to create the ValriTec product folder in personal documents folder. Reason: " & ex.Message)
        Return String.Empty
      Catch ex As DirectoryNotFoundException
        Utilities.ShowWarningMessage("Failed to create the ValriTec product folder in personal documents folder. Reason: " & ex.Message)
        Return String.Empty
      Catch ex As IOException
        Utilities.ShowWarningMessage("Failed to create the ValriTec product folder in personal documents folder. Reason: " & ex.Message)
        Return String.Empty
      End Try
    End If
    Return valriTecPath
  End Function

  ''' <summary>
  ''' The Quick Documents folder is always built under the ValriTec documents folder, with no stored
  ''' setting consulted.
  ''' </summary>
  Public Function AcquireTemplatesFolder() As String
    Dim directoryPath As String = String.Empty
    If directoryPath = String.Empty Then
      Dim docsPath As String = AcquireValriTecDocumentsPath()
      If docsPath = String.Empty Then
        Return String.Empty
      End If
      directoryPath = docsPath & "\" & "Quick Documents"
    End If
    Dim errorMessage As String = CreateDirectoryIfMissing(directoryPath)
    If errorMessage <> String.Empty Then
      Utilities.ShowWarningMessage("Failed to create the Quick Documents folder. Reason: " & errorMessage)
      Return String.Empty
    End If
    Return directoryPath
  End Function

  ''The purpose of the SetupMyDocumentsFolders functions is to
  ''make sure that proper folders exist in the personal folder:
  ''"My Documents". The following folders are set up...
  ''ValriTec
  ''ValriTec -> Data
  ''ValriTec -> Custom Text
  ''ValriTec -> Documents
  Public Sub SetupMyDocumentsFolders()
    AcquireDataDirectory()
    AcquireCustomTextDirectory()
    AcquireDocumentsDirectory()
  End Sub

  ''This function will return the path where the vqr files should be located.
  ''It will check first the folder location stored in program options. If it
  ''still does not exist, it will find the documents folder, and then create
  ''the data folder if it doesn't already exist
  Public Function AcquireDataDirectory() As String
    ' A stored folder takes priority, even over the default. If it no longer exists it is
    ' recreated where it was, not replaced by the default.
    Dim dataDirectory As String = FormWorkspace.AppSettings.DataFolder
    If dataDirectory = String.Empty Then
      Dim docsPath As String = AcquireValriTecDocumentsPath()
      If docsPath = String.Empty Then
        Return String.Empty
      End If
      dataDirectory = docsPath & "\Data"
    End If
    If IO.Directory.Exists(dataDirectory) = False Then
      Try
        IO.Directory.CreateDirectory(dataDirectory)
      Catch ex As UnauthorizedAccessException
        Utilities.ShowWarningMessage("Failed to create the data folder in personal documents folder. Reason: " & ex.Message)
        Return String.Empty
      Catch ex As NotSupportedException
        Utilities.ShowWarningMessage("Failed to create the data folder in personal documents folder. Reason: " & ex.Message)
        Return String.Empty
      Catch ex As ArgumentException
        Utilities.ShowWarningMessage("Failed to create the data folder in personal documents folder. Reason: " & ex.Message)
        Return String.Empty
      Catch ex As PathTooLongException
        Utilities.ShowWarningMessage("Failed to create the data folder in personal documents folder. Reason: " & ex.Message)
        Return String.Empty
      Catch ex As DirectoryNotFoundException
        Utilities.ShowWarningMessage("Failed to create the data folder in personal documents folder. Reason: " & ex.Message)
        Return String.Empty
      Catch ex As IOException
        Utilities.ShowWarningMessage("Failed to create the data folder in personal documents folder. Reason: " & ex.Message)
        Return String.Empty
      End Try
    End If
    ' The folder is saved back only on success, so later calls skip the lookup. A failure leaves
    ' the setting unchanged.
    FormWorkspace.AppSettings.DataFolder = dataDirectory
    Return dataDirectory
  End Function

  ''This function will return the path where the custom text vqr files should be located.
  ''It will check first the folder location stored in program options. If it
  ''still does not exist, it will find the documents folder, and then create
  ''the custom text folder if it doesn't already exist
  Public Function AcquireCustomTextDirectory() As String
    Dim customTextDirectory As String = FormWorkspace.AppSettings.CustomTextFolder
    Dim defaultCustomTextFolder As String
    If customTextDirectory = String.Empty Then
      Dim docsPath As String = AcquireValriTecDocumentsPath()
      If docsPath = String.Empty Then
        Return String.Empty
      End If
      customTextDirectory = docsPath & "\Custom Text"
    End If
    If IO.Directory.Exists(customTextDirectory) = False Then
      Try
        IO.Directory.CreateDirectory(customTextDirectory)
      Catch ex As UnauthorizedAccessException
        Utilities.ShowWarningMessage("Failed to create the custom text folder in personal documents folder. Reason: " & ex.Message)
        Return String.Empty
      Catch ex As NotSupportedException
        Utilities.ShowWarningMessage("Failed to create the custom text folder in personal documents folder. Reason: " & ex.Message)
        Return String.Empty
      Catch ex As ArgumentException
        Utilities.ShowWarningMessage("Failed to create the custom text folder in personal documents folder. Reason: " & ex.Message)
        Return String.Empty
      Catch ex As PathTooLongException
        Utilities.ShowWarningMessage("Failed to create the custom text folder in personal documents folder. Reason: " & ex.Message)
        Return String.Empty
      Catch ex As DirectoryNotFoundException
        Utilities.ShowWarningMessage("Failed to create the custom text folder in personal documents folder. Reason: " & ex.Message)
        Return String.Empty
      Catch ex As IOException
        Utilities.ShowWarningMessage("Failed to create the custom text folder in personal documents folder. Reason: " & ex.Message)
        Return String.Empty
      End Try
    End If

    'Copy original custom text files to the custom text directory
    defaultCustomTextFolder = Application.StartupPath & "\Custom Text"
    Utilities.PlaceFiles(defaultCustomTextFolder, customTextDirectory, ".vqr")

    ' The folder is saved only after it exists and the copy step has run.
    FormWorkspace.AppSettings.CustomTextFolder = customTextDirectory
    Return customTextDirectory
  End Function

  ''This function will return the path where the documents for use in the program
  ''should be accessed or stored to via default.
  ''It will check first the folder location stored in program options. If it
  ''still does not exist, it will find the documents folder, and then create
  ''the documents folder if it doesn't already exist
  Public Function AcquireDocumentsDirectory() As String
    Dim documentsDirectory As String = FormWorkspace.AppSettings.DocumentsFolder
    If documentsDirectory = String.Empty Then
      Dim docsPath As String = AcquireValriTecDocumentsPath()
      If docsPath = String.Empty Then
        Return String.Empty
      End If
      documentsDirectory = docsPath & "\Documents"
    End If
    If IO.Directory.Exists(documentsDirectory) = False Then
      Try
        IO.Directory.CreateDirectory(documentsDirectory)
      Catch ex As UnauthorizedAccessException
        Utilities.ShowWarningMessage("Failed to create the documents folder in personal documents folder. Reason: " & ex.Message)
        Return String.Empty
      Catch ex As NotSupportedException
        Utilities.ShowWarningMessage("Failed to create the documents folder in personal documents folder. Reason: " & ex.Message)
        Return String.Empty
      Catch ex As ArgumentException
        Utilities.ShowWarningMessage("Failed to create the documents folder in personal documents folder. Reason: " & ex.Message)
        Return String.Empty
      Catch ex As PathTooLongException
        Utilities.ShowWarningMessage("Failed to create the documents folder in personal documents folder. Reason: " & ex.Message)
        Return String.Empty
      Catch ex As DirectoryNotFoundException
        Utilities.ShowWarningMessage("Failed to create the documents folder in personal documents folder. Reason: " & ex.Message)
        Return String.Empty
      Catch ex As IOException
        Utilities.ShowWarningMessage("Failed to create the documents folder in personal documents folder. Reason: " & ex.Message)
        Return String.Empty
      End Try
    End If
    ' The folder is saved only after it exists, so a failed creation leaves the stored setting
    ' untouched.
    FormWorkspace.AppSettings.DocumentsFolder = documentsDirectory
    Return documentsDirectory
  End Function

  ''This function will return the path where the custom text file is located by
  ''Attempting the previously saved text file. If that's not available, it will
  ''check the default location, which is the custom text folder. If that's
  ''not available, it will return a blank string.
  Public Function AcquireCustomTextFilePath() As String
    ' A stored file that has gone missing falls back to riddles.vqr in the custom text folder. If
    ' that is also missing, the result is empty and the stored setting is left as it was.
    Dim customTextFile As String = FormWorkspace.AppSettings.CustomTextFile
    If customTextFile = String.Empty Then
      customTextFile = AcquireCustomTextDirectory() & "\riddles.vqr"
    Else
      If IO.File.Exists(customTextFile) = False Then
        customTextFile = AcquireCustomTextDirectory() & "\riddles.vqr"
      End If
    End If
    If IO.File.Exists(customTextFile) = False Then
      Return String.Empty
    End If
    FormWorkspace.AppSettings.CustomTextFile = customTextFile
    Return customTextFile
  End Function

  Public Function AcquireWebHelpFolder() As String
    ' The help folder is always looked up beside the executable and is never stored in settings.
    Dim helpPath As String = Application.StartupPath & "\Help"
    If IO.Directory.Exists(helpPath) = False Then
      Utilities.ShowWarningMessage("The help file folder could not be located.")
      Return String.Empty
    End If
    Return helpPath
  End Function

  Public Function OpenFileStreamWrite(ByVal filePath As String, ByVal allowErrorMessage As Boolean) As FileStream
    ' Nothing is returned when any listed exception is caught. Passing False for allowErrorMessage
    ' makes the failure silent, so callers must test for Nothing.
    Dim wrtFileStream As FileStream = Nothing
    Try
      ' FileMode.Create truncates an existing file, so the old contents are gone once this
      ' succeeds. The caller owns the returned stream and must close it.
      wrtFileStream = New FileStream(filePath, FileMode.Create, FileAccess.Write)
    Catch ex As ArgumentNullException
      If allowErrorMessage = True Then
        Utilities.ShowWarningMessage("File cannot be saved. Reason: " & ex.Message)
      End If
    Catch ex As ArgumentOutOfRangeException
      If allowErrorMessage = True Then
        Utilities.ShowWarningMessage("File cannot be saved. Reason: " & ex.Message)
      End If
    Catch ex As ArgumentException
      If allowErrorMessage = True Then
        Utilities.ShowWarningMessage("File cannot be saved. Reason: " & ex.Message)
      End If
    Catch ex As UnauthorizedAccessException
      If allowErrorMessage = True Then
        Utilities.ShowWarningMessage("File cannot be saved. Reason: " & ex.Message)
      End If
    Catch ex As NotSupportedException
      If allowErrorMessage = True Then
        Utilities.ShowWarningMessage("File cannot be saved. Reason: " & ex.Message)
      End If
    Catch ex As DirectoryNotFoundException
      If allowErrorMessage = True Then
        Utilities.ShowWarningMessage("File cannot be saved. Reason: " & ex.Message)
      End If
    Catch ex As PathTooLongException
      If allowErrorMessage = True Then
        Utilities.ShowWarningMessage("File cannot be saved. Reason: " & ex.Message)
      End If
    Catch ex As FileNotFoundException
      If allowErrorMessage = True Then
        Utilities.ShowWarningMessage("File cannot be saved. Reason: " & ex.Message)
      End If
    Catch ex As IOException
      If allowErrorMessage = True Then
        Utilities.ShowWarningMessage("File cannot be saved. Reason: " & ex.Message)
      End If
    End Try
    Return wrtFileStream
  End Function

  Public Function OpenFileStreamReadOnly(ByVal filePath As String, ByVal allowErrorMessage As Boolean) As FileStream
    ' Nothing is returned on any caught failure, including a missing file.
    Dim wrtFileStream As FileStream = Nothing
    Try
      ' FileShare.Read lets other readers open the file at the same time but makes writers fail
      ' while this stream is open.
      wrtFileStream = File.Open(filePath, FileMode.Open, FileAccess.Read, FileShare.Read)
    Catch ex As ArgumentNullException
      If allowErrorMessage = True Then
        Utilities.ShowWarningMessage("File cannot be opened. Reason: " & ex.Message)
      End If
    Catch ex As ArgumentOutOfRangeException
      If allowErrorMessage = True Then
        Utilities.ShowWarningMessage("File cannot be opened. Reason: " & ex.Message)
      End If
    Catch ex As ArgumentException
      If allowErrorMessage = True Then
        Utilities.ShowWarningMessage("File cannot be opened. Reason: " & ex.Message)
      End If
    Catch ex As UnauthorizedAccessException
      If allowErrorMessage = True Then
        Utilities.ShowWarningMessage("File cannot be opened. Reason: " & ex.Message)
      End If
    Catch ex As NotSupportedException
      If allowErrorMessage = True Then
        Utilities.ShowWarningMessage("File cannot be opened. Reason: " & ex.Message)
      End If
    Catch ex As DirectoryNotFoundException
      If allowErrorMessage = True Then
        Utilities.ShowWarningMessage("File cannot be opened. Reason: " & ex.Message)
      End If
    Catch ex As PathTooLongException
      If allowErrorMessage = True Then
        Utilities.ShowWarningMessage("File cannot be opened. Reason: " & ex.Message)
      End If
    Catch ex As FileNotFoundException
      If allowErrorMessage = True Then
        Utilities.ShowWarningMessage("File cannot be opened. Reason: " & ex.Message)
      End If
    Catch ex As IOException
      If allowErrorMessage = True Then
        Utilities.ShowWarningMessage("File cannot be opened. Reason: " & ex.Message)
      End If
    End Try
    Return wrtFileStream
  End Function

  ''' <summary>
  ''' Returns 0 when the file can't be read, isn't XML, has no Info element, or names another
  ''' application. Returns 1 when the name is blank but a version is present. Otherwise it returns
  ''' the major version. A function that ends without Return yields the Integer default of 0.
  ''' Exceptions from GetFileVersionInfo are not caught here.
  ''' </summary>
  Public Function AcquireCompatibleDocumentVersion(ByVal filePath As String) As Integer
    Dim fileVersionInformation As FileVersionInfo = Nothing
    Try
      fileVersionInformation = GetFileVersionInfo(filePath)
      If fileVersionInformation Is Nothing Then
        Return 0
      End If
      ' Both sides of And are evaluated. This is harmless here because neither side has side
      ' effects.
      If (fileVersionInformation.ApplicationName = String.Empty) And (fileVersionInformation.Version <> String.Empty) Then
        'Here we don't know if the application name got deleted. We will assume it is this application if there is a version info
        Return 1
      End If
      If fileVersionInformation.ApplicationName.Contains("Math Resource Studio") OrElse fileVersionInformation.ApplicationName.Contains("Mathematics Resource Studio") Then
        'We know the filename matches the product
        If fileVersionInformation.Version <> String.Empty Then
          ' Only the first character of the version text is used, so "5.2.1" gives 5.
          Return CInt(fileVersionInformation.Version.Substring(0, 1))
        End If
        ' When the version text is blank, the separately stored VersionMajor is used instead.
        Return fileVersionInformation.MajorVersion
      End If
    Finally
      If fileVersionInformation IsNot Nothing Then
        fileVersionInformation = Nothing
      End If
    End Try
  End Function

  Public Function GetFileVersionInfo(ByVal filePath As String) As FileVersionInfo
    Dim versionInformation As New FileVersionInfo
    Dim fileStrm As FileStream = Nothing
    Dim xDoc As XmlDocument = Nothing
    Dim xNav As XPathNavigator = Nothing
    Dim selectInfoIterator As XPath.XPathNodeIterator
    Dim innerInfoIterator As XPath.XPathNodeIterator
    Dim tagName As String
    Try
      fileStrm = OpenFileStreamReadOnly(filePath, False)
      If fileStrm Is Nothing Then
        Return Nothing
      End If
      xDoc = New XmlDocument()
      ' With no resolver, DTDs and external entities named in the file are not fetched while it
      ' loads.
      xDoc.XmlResolver = Nothing
      Try
        xDoc.Load(fileStrm)
      Catch ex As XmlException
        'This is not an xml file
        Return Nothing
      End Try
      xNav = xDoc.CreateNavigator()
      If xNav Is Nothing Then
        Return Nothing
      End If
      ' Only the first Info element in this namespace is read. Count runs over a clone of the
      ' iterator and leaves it before the first node, so MoveNext must come next.
      selectInfoIterator = xNav.SelectDescendants("Info", "http://www.zallalor.com", True)
      If selectInfoIterator.Count = 0 Then
        Return Nothing
      End If
      selectInfoIterator.MoveNext()
      innerInfoIterator = selectInfoIterator.Current.SelectChildren(XPath.XPathNodeType.Element)
      Do While (innerInfoIterator.MoveNext() = True)
        ' Names are lower-cased before matching, so "VersionMajor" and "versionmajor" both match.
        ' Unknown child elements are ignored. A non-numeric value in a version element makes CInt
        ' throw, and that exception reaches the caller.
        tagName = innerInfoIterator.Current.Name.ToLower
        Select Case tagName
          Case "application"
            versionInformation.ApplicationName = innerInfoIterator.Current.Value
          Case "versionmajor"
            versionInformation.MajorVersion = CInt(innerInfoIterator.Current.Value)
          Case "versionminor"
            versionInformation.MinorVersion = CInt(innerInfoIterator.Current.Value)
          Case "versionbuild"
            versionInformation.BuildVersion = CInt(innerInfoIterator.Current.Value)
          Case "versionrevision"
            versionInformation.RevisionVersion = CInt(innerInfoIterator.Current.Value)
          Case "version"
            versionInformation.Version = innerInfoIterator.Current.Value
        End Select
      Loop
      Return versionInformation
    Finally
      If xNav IsNot Nothing Then
        xNav = Nothing
      End If
      If xDoc IsNot Nothing Then
        xDoc = Nothing
      End If
      If fileStrm IsNot Nothing Then
        fileStrm.Close()
        fileStrm.Dispose()
      End If
    End Try
  End Function

  Public Function AcquireClipartFolder() As String
    Dim clipartFolderPath As String = FormWorkspace.AppSettings.ClipartFolder
    If clipartFolderPath = String.Empty Then
      clipartFolderPath = Application.StartupPath & "\Clipart"
    End If
    ' A stored clipart folder that has disappeared falls back to the install Clipart folder. That
    ' fallback then overwrites the stored setting.
    If IO.Directory.Exists(clipartFolderPath) = False Then
      clipartFolderPath = Application.StartupPath & "\Clipart"
      If IO.Directory.Exists(clipartFolderPath) = False Then
        Utilities.ShowWarningMessage("The clipart folder could not be located.")
        Return String.Empty
      End If
    End If
    FormWorkspace.AppSettings.ClipartFolder = clipartFolderPath
    Return clipartFolderPath
  End Function

  Public Function VerifyFilePath(ByVal filePath As String) As String
    If filePath = String.Empty Then
      Return String.Empty
    End If
    ' File.Exists is false for a directory, so a folder path also returns empty. Both empty and
    ' missing input give the same empty result.
    If IO.File.Exists(filePath) = False Then
      Return String.Empty
    End If
    Return filePath
  End Function

End Module
