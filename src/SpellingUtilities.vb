' Holds one shared spell checker and the settings it was last loaded with, and offers a silent
' check and a dialog check of a piece of text. LoadSpellCheckDictionary reads the dictionary name
' from the app settings, checks it against the files found in the Dictionaries folder under the
' startup path, and builds a fresh PreviewSpellChecker from the matching file and language parser.
' PreSpellCheck uses that checker directly. SpellCheckItem copies its parser and dictionary path
' into a FormSpellCheck dialog, so a successful load should happen first. Display names map to
' file names in three separate Select Case blocks, so adding a language means changing all three.
Imports Keyoti.RapidSpell
Imports System.IO

Module SpellingUtilities
    ''' <summary>
    ''' Replaced by a new instance each time LoadSpellCheckDictionary succeeds; only that path sets
    ''' its dictionary path, parser and user dictionary here.
    ''' </summary>
    Public PreviewSpellChecker As RapidSpellChecker = New RapidSpellChecker()
    Public ChangeAllList As ChangeAllCollection = New ChangeAllCollection
    Public IgnoreList As ArrayList = New ArrayList
    Private _dictionaryFilePath As String = String.Empty
    Private _userDictionaryFilePath As String = String.Empty
    Private _languageType As Keyoti.RapidSpell.LanguageType

    Public Property DictionaryFilePath() As String
        Get
            Return _dictionaryFilePath
        End Get
        Set(ByVal Value As String)
            _dictionaryFilePath = Value
        End Set
    End Property

    Public Property UserDictionaryFilePath() As String
        Get
            Return _userDictionaryFilePath
        End Get
        Set(ByVal Value As String)
            _userDictionaryFilePath = Value
        End Set
    End Property

    Public Property LanguageType() As Keyoti.RapidSpell.LanguageType
        Get
            Return _languageType
        End Get
        Set(ByVal Value As Keyoti.RapidSpell.LanguageType)
            _languageType = Value
        End Set
    End Property

    Public Function PreSpellCheck(ByVal textToBePreChecked As String) As Boolean
        Dim foundBadWord As BadWord

        ' Nothing, empty or whitespace-only text returns False without calling the checker.
        If textToBePreChecked Is Nothing Then Return False
        If textToBePreChecked.Trim = String.Empty Then Return False

        ' The position is reset after Check so that NextBadWord scans from the start; only the
        ' first bad word is fetched, since any hit is enough to return True.
        PreviewSpellChecker.Check(textToBePreChecked)
        PreviewSpellChecker.SetPosition(0)
        foundBadWord = PreviewSpellChecker.NextBadWord

        If foundBadWord Is Nothing Then Return False
        Return True
    End Function

    Public Function SpellCheckItem(ByVal textToBeChecked As String) As SpellCheckResult
        Dim checkResult As SpellCheckResult = New SpellCheckResult()
        With New FormSpellCheck(textToBeChecked)
            Try
                ' The dialog's own checker takes the parser and dictionary path from the shared
                ' checker, so both check against the same loaded dictionary.
                .Spellchecker.LanguageParser = PreviewSpellChecker.LanguageParser
                .Spellchecker.DictFilePath = PreviewSpellChecker.DictFilePath

                Try
                    ' Any failure to attach the user dictionary is swallowed and the dialog still
                    ' opens without it.
                    .Spellchecker.SetUserDictionary(GetUserDictionaryFilePath)
                Catch ex As Exception
                End Try

                ' A saved Left of 0 counts as no saved position. Example: workspace Left 100,
                ' Width 800, dialog Width 400 gives Left 100 + (400 \ 2) = 300. Top is left
                ' unchanged on this path.
                If FormWorkspace.AppSettings.SpellCheckerLocation.Left = 0 Then
                    .Left = FormWorkspace.Left + ((FormWorkspace.Width - .Width) \ 2)
                Else
                    .Left = FormWorkspace.AppSettings.SpellCheckerLocation.Left
                    .Top = FormWorkspace.AppSettings.SpellCheckerLocation.Top
                End If
                Dim dr As DialogResult = .ShowDialog()
                ' CheckedText is copied only when it is not blank; otherwise the result keeps its
                ' default value.
                If .CheckedText.Trim <> String.Empty Then
                    checkResult.CheckedText = .CheckedText
                End If
                ' A cancelled dialog still passes on any non-blank CheckedText set above, so
                ' callers must test Canceled first.
                If dr = DialogResult.Cancel Then
                    checkResult.Canceled = True
                End If
                Return checkResult
            Finally
                ' The Finally block runs after the Return value is set and also when an exception
                ' is thrown, so the dialog position is saved and the form disposed on every exit
                ' path.
                FormWorkspace.AppSettings.SpellCheckerLocation.Left = .Left
                FormWorkspace.AppSettings.SpellCheckerLocation.Top = .Top
                .Dispose()
            End Try
        End With
    End Function

    Private Function AcquireDictionaryFolderPath() As String
        ' An empty string means "no folder"; GetDictionaryFilePath and
        ' GetAvailableSpellCheckDictionaries both test for it.
        Dim folderPath As String = Application.StartupPath & "\Dictionaries"
        If Directory.Exists(folderPath) Then
            Return folderPath
        Else
            Return String.Empty
        End If
    End Function

    Public Function LoadSpellCheckDictionary() As Boolean
        Dim newDictionary As String = FormWorkspace.AppSettings.SpellingDictionaryName
        ' The name must match an available file's display name before it is mapped to a path, and
        ' the mapped file must also exist.
        If Not IsValidDictionary(newDictionary) Then
            Return False
        End If

        Dim dictionaryFile As String = GetDictionaryFilePath(newDictionary)
        If Not File.Exists(dictionaryFile) Then
            Return False
        End If

        DictionaryFilePath = dictionaryFile
        LanguageType = GetLanguageParser(newDictionary)

        ' A new checker is built rather than the old one being changed, so no earlier dictionary
        ' or user dictionary carries over.
        PreviewSpellChecker = New RapidSpellChecker()
        PreviewSpellChecker.DictFilePath = DictionaryFilePath
        PreviewSpellChecker.LanguageParser = LanguageType

        ' If resolving the path throws UnauthorizedAccessException, UserDictionaryFilePath keeps
        ' its previous value, which may be empty.
        Try
            UserDictionaryFilePath = GetUserDictionaryFilePath()
        Catch uae As UnauthorizedAccessException

        End Try

        ' A missing user dictionary file or folder is ignored; other exceptions from
        ' SetUserDictionary propagate to the caller.
        Try
            PreviewSpellChecker.SetUserDictionary(UserDictionaryFilePath)
        Catch fne As FileNotFoundException
        Catch dne As DirectoryNotFoundException
        End Try

        If FormWorkspace.AppSettings.SpellingDictionaryName <> newDictionary Then
            FormWorkspace.AppSettings.SpellingDictionaryName = newDictionary
        End If
        Return True
    End Function

    Public Function IsValidDictionary(ByVal dictionaryName As String) As Boolean
        ' A Nothing name throws NullReferenceException here, because Trim is called on it.
        If dictionaryName.Trim() = String.Empty Then Return False

        Dim available As ArrayList = GetAvailableSpellCheckDictionaries()
        ' When no dictionaries are found, the error message is shown on every validation attempt,
        ' not just once.
        If available.Count = 0 Then
            ShowErrorMessage("A spelling dictionary file could not be located. Ensure at least one dictionary file is available in the dictionaries folder in the program folder.")
            Return False
        End If
        ' ArrayList.IndexOf uses String.Equals, so the match is exact and case-sensitive: "french"
        ' does not match "French".
        If available.IndexOf(dictionaryName) > -1 Then Return True
        Return False
    End Function

    Public Function GetUserDictionaryFilePath() As String
        Dim userDictionaryFile As String = FileUtilities.AcquireApplicationDataPath & "\user.dict"
        Return userDictionaryFile
    End Function

    Public Function GetDictionaryFilePath(ByVal dictionaryName As String) As String
        Dim dictionaryFolderPath As String = AcquireDictionaryFolderPath()
        ' With no folder the result is empty, and File.Exists then fails in
        ' LoadSpellCheckDictionary.
        If dictionaryFolderPath = String.Empty Then Return String.Empty

        Dim dictionaryFile As String = String.Empty
        Select Case dictionaryName
            Case "English (U.S.)"
                dictionaryFile = dictionaryFolderPath & "\us-english.dict"
            Case "English (U.K.)"
                dictionaryFile = dictionaryFolderPath & "\uk-english.dict"
            Case "English (U.S. + U.K.)"
                dictionaryFile = dictionaryFolderPath & "\usuk-english.dict"
            Case "French"
                dictionaryFile = dictionaryFolderPath & "\french.dict"
            Case "German"
                dictionaryFile = dictionaryFolderPath & "\german.dict"
            Case "Spanish"
                dictionaryFile = dictionaryFolderPath & "\spanish.dict"
            Case "Italian"
                dictionaryFile = dictionaryFolderPath & "\italian.dict"
            Case "Dutch"
                dictionaryFile = dictionaryFolderPath & "\dutch.dict"
            Case "Portuguese"
                dictionaryFile = dictionaryFolderPath & "\portuguese.dict"
            Case Else
                dictionaryFile = dictionaryFolderPath & "\us-english.dict"
        End Select

        Return dictionaryFile
    End Function

    Public Function GetLanguageParser(ByVal dictionaryName As String) As Keyoti.RapidSpell.LanguageType
        Select Case dictionaryName
            Case "English (U.S.)"
                Return Keyoti.RapidSpell.LanguageType.English
            Case "English (U.K.)"
                Return Keyoti.RapidSpell.LanguageType.English
            Case "English (U.S. + U.K.)"
                Return Keyoti.RapidSpell.LanguageType.English
            Case "French"
                Return Keyoti.RapidSpell.LanguageType.French
            Case "German"
                Return Keyoti.RapidSpell.LanguageType.German
            Case "Spanish"
                Return Keyoti.RapidSpell.LanguageType.Spanish
            Case "Italian"
                Return Keyoti.RapidSpell.LanguageType.Italian
            Case "Dutch"
                Return Keyoti.RapidSpell.LanguageType.Dutch
            Case "Portuguese"
                Return Keyoti.RapidSpell.LanguageType.Portuguese
            ' Unknown names fall back to the English parser, matching the file fallback in
            ' GetDictionaryFilePath.
            Case Else
                Return Keyoti.RapidSpell.LanguageType.English
        End Select

    End Function

    ''' <summary>
    ''' Only .dict files whose names appear below are listed. Both the extension and name
    ''' comparisons are case-sensitive, so "French.dict" or "french.DICT" are skipped.
    ''' </summary>
    Public Function GetAvailableSpellCheckDictionaries() As ArrayList
        With New ArrayList
            Dim folderName As String = AcquireDictionaryFolderPath()
            ' A missing folder yields an empty list, which IsValidDictionary reports as an error.
            If folderName = String.Empty Then Return New ArrayList()

            Dim folder As DirectoryInfo = New DirectoryInfo(folderName)
            Dim fileList() As FileInfo = folder.GetFiles
            For Each dictionaryFile As FileInfo In fileList
                If dictionaryFile.Extension = ".dict" Then
                    Select Case dictionaryFile.Name
                        Case "us-english.dict"
                            .Add("English (U.S.)")
                        Case "uk-english.dict"
                            .Add("English (U.K.)")
                        Case "usuk-english.dict"
                            .Add("English (U.S. + U.K.)")
                        Case "french.dict"
                            .Add("French")
                        Case "german.dict"
                            .Add("German")
                        Case "spanish.dict"
                            .Add("Spanish")
                        Case "dutch.dict"
                            .Add("Dutch")
                        Case "italian.dict"
                            .Add("Italian")
                        Case "portuguese.dict"
                            .Add("Portuguese")
                    End Select
                End If
            Next
            ' Sorts by display name; for example "Dutch" comes before "English (U.K.)" and
            ' "French". Clone returns a shallow copy of the temporary list.
            .Sort()
            Return .Clone()
        End With
    End Function

End Module
