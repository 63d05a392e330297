' A small stand-in for the Keyoti Thesaurus library, written from this program's callers.
' The words come from an English MyThes thesaurus (th_en_US_v2.idx and .dat, from Debian's
' mythes-en-us) that the build copies into the Thesaurus folder beside the program.
Imports System.ComponentModel
Imports System.Drawing
Imports System.IO
Imports System.Text
Imports System.Windows.Forms

Namespace Keyoti.Thesaurus.Model

    ''' <summary>
    ''' One meaning of a word: Value names the meaning, WordType is its part of speech
    ''' ("noun", "verb", "adjective", "adverb") and Synonyms lists the words for it.
    ''' </summary>
    Public Class Term
        Private ReadOnly _value As String
        Private ReadOnly _wordType As String
        Private ReadOnly _synonyms As String()

        Public Sub New(ByVal value As String, ByVal wordType As String, ByVal synonyms As String())
            _value = value
            _wordType = wordType
            _synonyms = synonyms
        End Sub

        Public ReadOnly Property Value As String
            Get
                Return _value
            End Get
        End Property

        Public ReadOnly Property WordType As String
            Get
                Return _wordType
            End Get
        End Property

        Public ReadOnly Property Synonyms As String()
            Get
                Return _synonyms
            End Get
        End Property
    End Class

End Namespace

Namespace Keyoti.Thesaurus

    ''' <summary>
    ''' Looks words up in the MyThes files. The index is read once and shared by every engine.
    ''' </summary>
    Public Class ThesaurusEngine
        Private Const DataName As String = "th_en_US_v2"
        Private Shared _index As Dictionary(Of String, Long)
        Private Shared ReadOnly _lock As New Object()

        ''' <summary>The folder holding the thesaurus files: Thesaurus beside the program.</summary>
        Public Shared ReadOnly Property DataFolder As String
            Get
                Return Path.Combine(Path.GetDirectoryName(GetType(ThesaurusEngine).Assembly.Location), "Thesaurus")
            End Get
        End Property

        ''' <summary>
        ''' Returns an ArrayList of Model.Term, one for each meaning of the word; it is empty when
        ''' the word is not in the thesaurus (or the thesaurus files are missing).
        ''' </summary>
        Public Function GetMatchingTerms(ByVal word As String) As ArrayList
            Dim terms As New ArrayList()
            If word Is Nothing Then Return terms
            Dim key As String = word.Trim().ToLowerInvariant()
            If key.Length = 0 Then Return terms

            Dim offset As Long
            If Not LoadIndex().TryGetValue(key, offset) Then Return terms

            Using stream As New FileStream(Path.Combine(DataFolder, DataName & ".dat"), FileMode.Open, FileAccess.Read, FileShare.Read)
                stream.Seek(offset, SeekOrigin.Begin)
                Using reader As New StreamReader(stream, Encoding.UTF8)
                    ' An entry is "word|count" followed by count lines "(pos)|synonym|synonym...".
                    Dim header As String() = reader.ReadLine().Split("|"c)
                    Dim count As Integer = Integer.Parse(header(1))
                    For i As Integer = 1 To count
                        Dim fields As String() = reader.ReadLine().Split("|"c)
                        Dim synonyms As New List(Of String)()
                        For j As Integer = 1 To fields.Length - 1
                            If fields(j).EndsWith("(antonym)") Then Continue For
                            Dim synonym As String = StripNote(fields(j))
                            If synonym.Length > 0 AndAlso Not synonyms.Contains(synonym) Then synonyms.Add(synonym)
                        Next
                        If synonyms.Count = 0 Then Continue For
                        terms.Add(New Model.Term(synonyms(0), WordTypeName(fields(0)), synonyms.ToArray()))
                    Next
                End Using
            End Using
            Return terms
        End Function

        ''' <summary>Drops a trailing note such as " (generic term)" or " (similar term)".</summary>
        Private Shared Function StripNote(ByVal entry As String) As String
            Dim note As Integer = entry.LastIndexOf(" (", StringComparison.Ordinal)
            If note > 0 AndAlso entry.EndsWith(" term)") Then entry = entry.Substring(0, note)
            Return entry.Trim()
        End Function

        Private Shared Function WordTypeName(ByVal partOfSpeech As String) As String
            Select Case partOfSpeech.Trim("("c, ")"c)
                Case "adj" : Return "adjective"
                Case "adv" : Return "adverb"
                Case Else : Return partOfSpeech.Trim("("c, ")"c)
            End Select
        End Function

        ''' <summary>Reads the index file: the encoding, the entry count, then "word|offset" lines.</summary>
        Private Shared Function LoadIndex() As Dictionary(Of String, Long)
            SyncLock _lock
                If _index IsNot Nothing Then Return _index
                Dim index As New Dictionary(Of String, Long)(StringComparer.Ordinal)
                Dim indexFile As String = Path.Combine(DataFolder, DataName & ".idx")
                If File.Exists(indexFile) Then
                    Using reader As New StreamReader(indexFile, Encoding.UTF8)
                        reader.ReadLine()
                        reader.ReadLine()
                        Dim line As String = reader.ReadLine()
                        While line IsNot Nothing
                            Dim bar As Integer = line.LastIndexOf("|"c)
                            If bar > 0 Then index(line.Substring(0, bar)) = Long.Parse(line.Substring(bar + 1))
                            line = reader.ReadLine()
                        End While
                    End Using
                End If
                _index = index
                Return _index
            End SyncLock
        End Function
    End Class

End Namespace

Namespace Keyoti.Thesaurus.Windows

    ''' <summary>Set in the designer only; the dialog is always the built-in one.</summary>
    Public Class DefaultDialogFormProvider
    End Class

    ''' <summary>Set in the designer only; the dialog is always the built-in one.</summary>
    Public Class DefaultThesaurusControlProvider
    End Class

    ''' <summary>
    ''' Offers synonyms for the word at the caret of TextBoxBase, as menu items or in a dialog,
    ''' and replaces that word with the one the user picks.
    ''' </summary>
    Public Class Thesaurus
        Inherits Component

        Private ReadOnly _engine As New Keyoti.Thesaurus.ThesaurusEngine()
        Private _dialogForm As ThesaurusDialog

        Public Sub New()
        End Sub

        Public Sub New(ByVal container As IContainer)
            container.Add(Me)
        End Sub

        Public Property DialogFormProvider As DefaultDialogFormProvider
        Public Property ThesaurusControlProvider As DefaultThesaurusControlProvider
        ''' <summary>The text box whose word at the caret is looked up and replaced.</summary>
        Public Property TextBoxBase As TextBoxBase
        Public Property TextBoxBases As TextBoxBase()
        Public Property ThirdPartyTextComponent As Object
        Public Property ThirdPartyTextComponents As Object()

        Public ReadOnly Property ThesaurusEngine As Keyoti.Thesaurus.ThesaurusEngine
            Get
                Return _engine
            End Get
        End Property

        ''' <summary>The dialog ShowDialog opens; callers may set its font and position first.</summary>
        Public ReadOnly Property DialogForm As Form
            Get
                If _dialogForm Is Nothing OrElse _dialogForm.IsDisposed Then _dialogForm = New ThesaurusDialog(_engine)
                Return _dialogForm
            End Get
        End Property

        ''' <summary>
        ''' Returns the word around position in text as element 0 (its start offset as element 1),
        ''' or "" when position is not in or next to a word.
        ''' </summary>
        Public Function GetWord(ByVal position As Integer, ByVal text As String) As String()
            Dim start As Integer = WordStart(position, text)
            If start < 0 Then Return New String() {String.Empty, position.ToString()}
            Dim finish As Integer = start
            While finish < text.Length AndAlso IsWordChar(text, finish)
                finish += 1
            End While
            Return New String() {text.Substring(start, finish - start), start.ToString()}
        End Function

        ''' <summary>
        ''' One menu item per synonym of the word at the caret of TextBoxBase; clicking an item
        ''' puts the synonym in place of the word. Returns Nothing when there is no word or no
        ''' synonym.
        ''' </summary>
        Public Function GetSuggestionToolStripItems() As ToolStripItem()
            Dim box As TextBoxBase = TextBoxBase
            If box Is Nothing Then Return Nothing
            Dim found As String() = GetWord(box.SelectionStart, box.Text)
            If found(0).Length = 0 Then Return Nothing
            Dim start As Integer = Integer.Parse(found(1))
            Dim length As Integer = found(0).Length

            Dim items As New List(Of ToolStripItem)()
            Dim seen As New List(Of String)()
            For Each term As Model.Term In _engine.GetMatchingTerms(found(0))
                For Each synonym As String In term.Synonyms
                    If seen.Contains(synonym) OrElse String.Equals(synonym, found(0), StringComparison.OrdinalIgnoreCase) Then Continue For
                    seen.Add(synonym)
                    items.Add(New ToolStripMenuItem(synonym, Nothing, Sub(sender, e) ReplaceWord(box, start, length, synonym)))
                    If items.Count = 15 Then Exit For
                Next
                If items.Count = 15 Then Exit For
            Next
            If items.Count = 0 Then Return Nothing
            Return items.ToArray()
        End Function

        ''' <summary>
        ''' Opens the dialog on the word at the caret of TextBoxBase; Replace puts the chosen
        ''' synonym in place of that word.
        ''' </summary>
        Public Sub ShowDialog()
            Dim dialog As ThesaurusDialog = CType(DialogForm, ThesaurusDialog)
            Dim box As TextBoxBase = TextBoxBase
            Dim found As String() = If(box Is Nothing, New String() {String.Empty, "0"}, GetWord(box.SelectionStart, box.Text))
            dialog.Search(found(0))
            dialog.CanReplace = box IsNot Nothing AndAlso found(0).Length > 0
            If dialog.ShowDialog(If(box IsNot Nothing, box.FindForm(), Nothing)) = DialogResult.OK AndAlso dialog.CanReplace Then
                ReplaceWord(box, Integer.Parse(found(1)), found(0).Length, dialog.SelectedSynonym)
            End If
        End Sub

        Private Shared Sub ReplaceWord(ByVal box As TextBoxBase, ByVal start As Integer, ByVal length As Integer, ByVal replacement As String)
            If String.IsNullOrEmpty(replacement) OrElse start + length > box.TextLength Then Return
            box.SelectionStart = start
            box.SelectionLength = length
            box.SelectedText = replacement
        End Sub

        ''' <summary>The start of the word that holds position or ends at it, or -1.</summary>
        Private Shared Function WordStart(ByVal position As Integer, ByVal text As String) As Integer
            If text Is Nothing OrElse position < 0 OrElse position > text.Length Then Return -1
            Dim start As Integer = position
            If start = text.Length OrElse Not IsWordChar(text, start) Then
                If start = 0 OrElse Not IsWordChar(text, start - 1) Then Return -1
            End If
            While start > 0 AndAlso IsWordChar(text, start - 1)
                start -= 1
            End While
            Return start
        End Function

        Private Shared Function IsWordChar(ByVal text As String, ByVal index As Integer) As Boolean
            Dim c As Char = text(index)
            If Char.IsLetter(c) Then Return True
            ' An apostrophe or hyphen inside a word belongs to it ("don't", "well-known").
            Return (c = "'"c OrElse c = "-"c) AndAlso index > 0 AndAlso index < text.Length - 1 AndAlso
                Char.IsLetter(text(index - 1)) AndAlso Char.IsLetter(text(index + 1))
        End Function

        Protected Overrides Sub Dispose(ByVal disposing As Boolean)
            If disposing AndAlso _dialogForm IsNot Nothing Then _dialogForm.Dispose()
            MyBase.Dispose(disposing)
        End Sub
    End Class

    ''' <summary>
    ''' The thesaurus dialog: a word to look up, its meanings, the synonyms of the chosen meaning,
    ''' and Replace / Cancel.
    ''' </summary>
    Friend Class ThesaurusDialog
        Inherits Form

        Private ReadOnly _engine As Keyoti.Thesaurus.ThesaurusEngine
        Private ReadOnly _word As New TextBox()
        Private ReadOnly _lookUp As New Button()
        Private ReadOnly _meanings As New ListBox()
        Private ReadOnly _synonyms As New ListBox()
        Private ReadOnly _replace As New Button()
        Private ReadOnly _cancel As New Button()
        Private _terms As New ArrayList()

        Public Sub New(ByVal engine As Keyoti.Thesaurus.ThesaurusEngine)
            _engine = engine
            Text = "Thesaurus"
            FormBorderStyle = FormBorderStyle.FixedDialog
            MaximizeBox = False
            MinimizeBox = False
            ShowInTaskbar = False
            ClientSize = New Size(460, 300)

            _word.SetBounds(12, 12, 340, 23)
            _lookUp.SetBounds(362, 11, 86, 25)
            _lookUp.Text = "Look Up"
            _meanings.SetBounds(12, 45, 214, 210)
            _meanings.IntegralHeight = False
            _synonyms.SetBounds(234, 45, 214, 210)
            _synonyms.IntegralHeight = False
            _replace.SetBounds(266, 265, 86, 25)
            _replace.Text = "Replace"
            _replace.DialogResult = DialogResult.OK
            _cancel.SetBounds(362, 265, 86, 25)
            _cancel.Text = "Cancel"
            _cancel.DialogResult = DialogResult.Cancel
            Controls.AddRange(New Control() {_word, _lookUp, _meanings, _synonyms, _replace, _cancel})
            AcceptButton = _replace
            CancelButton = _cancel

            AddHandler _lookUp.Click, Sub(sender, e) Search(_word.Text)
            AddHandler _meanings.SelectedIndexChanged, AddressOf ShowSynonyms
            AddHandler _synonyms.DoubleClick, Sub(sender, e) Search(SelectedSynonym)
        End Sub

        Public Property CanReplace As Boolean
            Get
                Return _replace.Enabled
            End Get
            Set(ByVal value As Boolean)
                _replace.Enabled = value
            End Set
        End Property

        Public ReadOnly Property SelectedSynonym As String
            Get
                Return CStr(_synonyms.SelectedItem)
            End Get
        End Property

        Public Sub Search(ByVal word As String)
            _word.Text = word
            _terms = _engine.GetMatchingTerms(word)
            _meanings.Items.Clear()
            _synonyms.Items.Clear()
            For Each term As Model.Term In _terms
                _meanings.Items.Add(term.Value & " (" & term.WordType & ")")
            Next
            If _meanings.Items.Count > 0 Then _meanings.SelectedIndex = 0
        End Sub

        Private Sub ShowSynonyms(ByVal sender As Object, ByVal e As EventArgs)
            _synonyms.Items.Clear()
            If _meanings.SelectedIndex < 0 Then Return
            _synonyms.Items.AddRange(CType(_terms(_meanings.SelectedIndex), Model.Term).Synonyms)
            If _synonyms.Items.Count > 0 Then _synonyms.SelectedIndex = 0
        End Sub
    End Class

End Namespace
