' A small stand-in for the Keyoti RapidSpell library, written from this program's callers.
' The checking is done by WeCantSpell.Hunspell. A main dictionary "name.dict" is a Hunspell word
' list with its affix file "name.aff" beside it (the build copies Debian's Hunspell dictionaries
' into Dictionaries\ under these names); "name.2.dic" with "name.2.aff", when present, is a
' second word list checked too (U.S. + U.K. English). A user dictionary is a text file with one
' word per line.
Imports System.IO
Imports System.Text
Imports WeCantSpell.Hunspell

Namespace Keyoti.RapidSpell

    Public Enum LanguageType
        English = 0
        French
        German
        Spanish
        Italian
        Dutch
        Portuguese
    End Enum

    Public Enum SuggestionsMethodType
        Hybrid = 1
    End Enum

    Public Enum UnderlineStyle
        Squiggle = 3
    End Enum

    Public Enum OperationScope
        All = 0
    End Enum

    ''' <summary>Thrown by FindSuggestions when no bad word is current.</summary>
    Public Class NoCurrentBadWordException
        Inherits Exception

        Public Sub New()
            MyBase.New("There is no current bad word.")
        End Sub
    End Class

    ''' <summary>A misspelt word: its text and its offsets in the checked text (end exclusive).</summary>
    Public Class BadWord
        Private ReadOnly _word As String
        Private ReadOnly _start As Integer

        Public Sub New(ByVal word As String, ByVal startPosition As Integer)
            _word = word
            _start = startPosition
        End Sub

        Public Function GetWord() As String
            Return _word
        End Function

        Public ReadOnly Property StartPosition As Integer
            Get
                Return _start
            End Get
        End Property

        Public ReadOnly Property EndPosition As Integer
            Get
                Return _start + _word.Length
            End Get
        End Property
    End Class

    ''' <summary>
    ''' The user's own words, kept in a text file. One instance is shared per file, so a word added
    ''' in one checker is known to all.
    ''' </summary>
    Public Class UserDictionary
        Private Shared ReadOnly _byFile As New Dictionary(Of String, UserDictionary)(StringComparer.Ordinal)
        Private ReadOnly _file As String
        Private ReadOnly _words As New HashSet(Of String)(StringComparer.Ordinal)

        Private Sub New(ByVal file As String)
            _file = file
            If file.Length > 0 AndAlso IO.File.Exists(file) Then
                For Each line As String In IO.File.ReadAllLines(file, Encoding.UTF8)
                    If line.Trim().Length > 0 Then _words.Add(line.Trim())
                Next
            End If
        End Sub

        Friend Shared Function ForFile(ByVal file As String) As UserDictionary
            file = NativePath(If(file, String.Empty))
            SyncLock _byFile
                Dim dictionary As UserDictionary = Nothing
                If Not _byFile.TryGetValue(file, dictionary) Then
                    dictionary = New UserDictionary(file)
                    _byFile(file) = dictionary
                End If
                Return dictionary
            End SyncLock
        End Function

        ''' <summary>Adds the word and appends it to the file (created with its folder if needed).</summary>
        Public Sub AddWord(ByVal word As String)
            If String.IsNullOrEmpty(word) OrElse Not _words.Add(word) Then Return
            If _file.Length = 0 Then Return
            Directory.CreateDirectory(Path.GetDirectoryName(Path.GetFullPath(_file)))
            File.AppendAllText(_file, word & Environment.NewLine, Encoding.UTF8)
        End Sub

        Friend Function Contains(ByVal word As String) As Boolean
            Return _words.Contains(word)
        End Function
    End Class

    ''' <summary>
    ''' Checks text against the main dictionary named by DictFilePath, the user dictionary and the
    ''' ignore list. Check takes the text, SetPosition sets where NextBadWord starts looking, and
    ''' NextBadWord returns the next misspelt word (Nothing at the end) and makes it current.
    ''' </summary>
    Public Class RapidSpellChecker
        Private Shared ReadOnly _wordLists As New Dictionary(Of String, List(Of WordList))(StringComparer.Ordinal)
        Private _dictFilePath As String = String.Empty
        Private _userDictionary As UserDictionary = UserDictionary.ForFile(String.Empty)
        Private _text As String = String.Empty
        Private _position As Integer
        Private _currentBadWord As BadWord

        Public Property IgnoreList As ArrayList = New ArrayList()
        Public Property LanguageParser As LanguageType

        Public Property DictFilePath As String
            Get
                Return _dictFilePath
            End Get
            Set(ByVal value As String)
                _dictFilePath = If(value, String.Empty)
            End Set
        End Property

        Public ReadOnly Property UserDictionary As UserDictionary
            Get
                Return _userDictionary
            End Get
        End Property

        ''' <summary>Uses the word file at the path; a file that does not exist yet starts empty.</summary>
        Public Sub SetUserDictionary(ByVal userDictionaryFilePath As String)
            _userDictionary = UserDictionary.ForFile(userDictionaryFilePath)
        End Sub

        Public Sub Check(ByVal text As String)
            _text = If(text, String.Empty)
            _position = 0
            _currentBadWord = Nothing
        End Sub

        Public Sub SetPosition(ByVal position As Integer)
            _position = position
        End Sub

        Public ReadOnly Property CurrentBadWord As BadWord
            Get
                Return _currentBadWord
            End Get
        End Property

        ''' <summary>
        ''' The first misspelt word that starts at or after the position, or Nothing. The position
        ''' moves to the end of the word returned.
        ''' </summary>
        Public Function NextBadWord() As BadWord
            _currentBadWord = Nothing
            For Each word As BadWord In Words(_text)
                If word.StartPosition >= _position AndAlso Not IsCorrect(word.GetWord()) Then
                    _currentBadWord = word
                    _position = word.EndPosition
                    Exit For
                End If
            Next
            Return _currentBadWord
        End Function

        ''' <summary>The suggestions (strings) for the current bad word, best first.</summary>
        Public Function FindSuggestions() As ArrayList
            If _currentBadWord Is Nothing Then Throw New NoCurrentBadWordException()
            Return Suggest(_currentBadWord.GetWord())
        End Function

        Friend Function Suggest(ByVal word As String) As ArrayList
            Dim suggestions As New ArrayList()
            For Each list As WordList In MainWordLists()
                For Each suggestion As String In list.Suggest(word)
                    If Not suggestions.Contains(suggestion) Then suggestions.Add(suggestion)
                Next
            Next
            Return suggestions
        End Function

        ''' <summary>Every misspelt word of the text, in order.</summary>
        Friend Function FindBadWords(ByVal text As String) As List(Of BadWord)
            Dim bad As New List(Of BadWord)()
            For Each word As BadWord In Words(text)
                If Not IsCorrect(word.GetWord()) Then bad.Add(word)
            Next
            Return bad
        End Function

        ''' <summary>
        ''' True when the word is ignored, in the user dictionary or in a main word list; with no
        ''' main dictionary loaded nothing counts as misspelt.
        ''' </summary>
        Friend Function IsCorrect(ByVal word As String) As Boolean
            If IgnoreList IsNot Nothing AndAlso IgnoreList.Contains(word) Then Return True
            If _userDictionary.Contains(word) Then Return True
            Dim lists As List(Of WordList) = MainWordLists()
            If lists.Count = 0 Then Return True
            For Each list As WordList In lists
                If list.Check(word) Then Return True
            Next
            Return False
        End Function

        ''' <summary>
        ''' The words of the text: runs of letters, with apostrophes inside a word kept. Hyphens
        ''' split words, and words with digits are skipped.
        ''' </summary>
        Friend Shared Iterator Function Words(ByVal text As String) As IEnumerable(Of BadWord)
            Dim i As Integer = 0
            While i < text.Length
                If Not Char.IsLetterOrDigit(text(i)) Then
                    i += 1
                    Continue While
                End If
                Dim start As Integer = i
                Dim hasDigit As Boolean = False
                While i < text.Length AndAlso (Char.IsLetterOrDigit(text(i)) OrElse
                        (IsApostrophe(text(i)) AndAlso i + 1 < text.Length AndAlso Char.IsLetter(text(i + 1))))
                    If Char.IsDigit(text(i)) Then hasDigit = True
                    i += 1
                End While
                If Not hasDigit Then Yield New BadWord(text.Substring(start, i - start), start)
            End While
        End Function

        Private Shared Function IsApostrophe(ByVal c As Char) As Boolean
            Return c = "'"c OrElse c = ChrW(&H2019)
        End Function

        Private Function MainWordLists() As List(Of WordList)
            Dim file As String = NativePath(_dictFilePath)
            SyncLock _wordLists
                Dim lists As List(Of WordList) = Nothing
                If _wordLists.TryGetValue(file, lists) Then Return lists
                lists = New List(Of WordList)()
                If file.Length > 0 AndAlso IO.File.Exists(file) Then
                    lists.Add(WordList.CreateFromFiles(file, Path.ChangeExtension(file, ".aff")))
                    Dim second As String = Path.ChangeExtension(file, ".2.dic")
                    If IO.File.Exists(second) Then lists.Add(WordList.CreateFromFiles(second, Path.ChangeExtension(file, ".2.aff")))
                    ' Only a loaded dictionary is kept, so one copied in later is still found.
                    _wordLists(file) = lists
                End If
                Return lists
            End SyncLock
        End Function
    End Class

    Friend Module PathHelper
        ''' <summary>The program builds paths with "\"; elsewhere than Windows they become "/".</summary>
        Friend Function NativePath(ByVal path As String) As String
            If IO.Path.DirectorySeparatorChar = "\"c Then Return path
            Return path.Replace("\"c, IO.Path.DirectorySeparatorChar)
        End Function
    End Module

End Namespace

Namespace Keyoti.RapidSpell.Options

    Public Class UserOptions
        Public Enum StorageType
            LocalApplicationData = 0
        End Enum
    End Class

End Namespace
