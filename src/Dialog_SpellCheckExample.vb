''' <summary>
''' Runs an interactive spell check over text in a rich text box and hands back the corrected text.
''' The constructor loads the text, and on Load CheckString scans the whole box from
''' m_StartPosition, colors the next bad word red and lists suggestions. Each of Ignore, Ignore All,
''' Add, Change and Change All turns the current word black, moves m_StartPosition and calls
''' CheckString again, so the three m_ fields carry the scan position between clicks. Change All and
''' Ignore All record words in shared SpellingUtilities lists, and later hits are handled from those
''' lists. When no bad word remains, CheckedText takes the edited text and DialogResult becomes OK.
''' </summary>
Public Class FormSpellCheck
    ''' <summary>
    ''' Bad word that CheckString found most recently; the button handlers use its length to
    ''' reselect it in the box.
    ''' </summary>
    Dim m_BadWord As Keyoti.RapidSpell.BadWord
    ''' <summary>
    ''' Replacement text chosen from the suggestion list; CheckString resets it to empty on every
    ''' pass.
    ''' </summary>
    Dim m_NewWord As String
    ''' <summary>
    ''' Offset in the current box text where the next search starts; each handler moves it before
    ''' calling CheckString.
    ''' </summary>
    Dim m_StartPosition As Int32

    Public Sub New(ByVal textToBeChecked As String)
        MyBase.New()
        InitializeComponent()
        Me.Font = FormWorkspace.Font
        Me.TextBoxCheck.Text = textToBeChecked
        ' Starts CheckedText as the input, so a caller that cancels still reads the unchanged
        ' text.
        Me.CheckedText = textToBeChecked
    End Sub

    ''' <summary>
    ''' Default checker instance; a caller may replace it through Spellchecker before the form
    ''' loads.
    ''' </summary>
    Private _spellchecker As New Keyoti.RapidSpell.RapidSpellChecker

    Public Property Spellchecker() As Keyoti.RapidSpell.RapidSpellChecker
        Get
            Return _spellchecker
        End Get
        Set(ByVal value As Keyoti.RapidSpell.RapidSpellChecker)
            _spellchecker = value
        End Set
    End Property
    Private _checkedText As String
    Public Property CheckedText() As String
        Get
            Return _checkedText
        End Get
        Set(ByVal value As String)
            _checkedText = value
        End Set
    End Property
    Private _dataGrid As DataGridView
    Public Property DataGrid() As DataGridView
        Get
            Return _dataGrid
        End Get
        Set(ByVal value As DataGridView)
            _dataGrid = value
        End Set
    End Property

    Private Sub FormSpellCheck_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' Sets the text color before the first check, so colors reset to black later appear
        ' against this style.
        Me.ForeColor = FontUtilities.GetTextStyleColor()
        CheckString()

    End Sub

    ''' <summary>
    ''' Rechecks the whole current box text on every call, so positions from the checker always
    ''' match the text as edited so far.
    ''' </summary>
    Private Sub CheckString()
        Dim SuggestionList As New ArrayList
        Dim iIdx As Int32

        m_NewWord = String.Empty
        ' Reassigns the shared ignore list before each check, so Ignore All words from any dialog
        ' are skipped.
        Spellchecker.IgnoreList = SpellingUtilities.IgnoreList
        Spellchecker.Check(Me.TextBoxCheck.Text)

        ' Skips bad words before m_StartPosition, which are ones already handled.
        Spellchecker.SetPosition(m_StartPosition)
        m_BadWord = Spellchecker.NextBadWord()

        ' No bad words left: the edited text becomes the result, and setting DialogResult closes
        ' the form when it is shown modally.
        If m_BadWord Is Nothing Then
            Me.CheckedText = Me.TextBoxCheck.Text
            Me.DialogResult = Windows.Forms.DialogResult.OK
            Exit Sub
        End If

        ' A bad word already in the Change All list is replaced without asking. CheckString then
        ' recurses, once for each such word in a row.
        For Each item As ChangeAllItem In SpellingUtilities.ChangeAllList
            If item.BadWord = m_BadWord.GetWord() Then
                ' Selects exactly the bad word's span, so assigning SelectedText on the next line
                ' replaces only that word.
                ChangeSelectionColor(System.Drawing.Color.Black)
                Me.TextBoxCheck.SelectedText = item.NewWord
                m_StartPosition = Spellchecker.CurrentBadWord.StartPosition + m_NewWord.Length - 1
                CheckString()
                Exit Sub
            End If
        Next

        Me.TextBoxCheck.Focus()
        ' Selects the bad word and colors it red to mark the word under review.
        ChangeSelectionColor(System.Drawing.Color.Red)

        ' Moves the caret to the end of the word with no selection, so the red color shows without
        ' a selection covering it.
        Me.TextBoxCheck.SelectionStart = Spellchecker.CurrentBadWord.EndPosition
        Me.TextBoxCheck.SelectionLength = 0
        Me.TextBoxCheck.Focus()
        Try
            SuggestionList.Clear()
            ' Asks the checker for suggestions for the current bad word; the first entry is
            ' preselected so Change works without a click.
            SuggestionList = Spellchecker.FindSuggestions()

            Me.ListBoxSuggestions.Enabled = True

            Me.ListBoxSuggestions.Items.Clear()

            If SuggestionList.Count > 0 Then
                For iIdx = 0 To SuggestionList.Count - 1
                    Me.ListBoxSuggestions.Items.Add(SuggestionList(iIdx))
                Next
            End If

            If Me.ListBoxSuggestions.Items.Count > 0 Then
                Me.ListBoxSuggestions.SelectedIndex = 0
            End If
        Catch ex As Keyoti.RapidSpell.NoCurrentBadWordException
            ' A missing current bad word is handled here instead of stopping the dialog.
            Exceptions.Handle(ex)
        End Try
        Me.TextBoxCheck.Focus()
    End Sub

    Private Sub ChangeSelectionColor(ByVal color As Color)
        Me.TextBoxCheck.SelectionStart = Spellchecker.CurrentBadWord.StartPosition
        Me.TextBoxCheck.SelectionLength = m_BadWord.GetWord().Length()
        Me.TextBoxCheck.SelectionColor = color
    End Sub

    Private Sub ButtonIgnoreClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonIgnore.Click
        Me.TextBoxCheck.SelectionStart = Spellchecker.CurrentBadWord.StartPosition
        Me.TextBoxCheck.SelectionLength = m_BadWord.GetWord().Length()
        Me.TextBoxCheck.SelectionColor = System.Drawing.Color.Black

        ' Resumes at the end of the ignored word, so this one occurrence is passed over while
        ' later ones are still reported.
        m_StartPosition = Spellchecker.CurrentBadWord.EndPosition
        CheckString()
    End Sub

    Private Sub ButtonIgnoreAllClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonIgnoreAll.Click
        Me.TextBoxCheck.SelectionStart = Spellchecker.CurrentBadWord.StartPosition
        Me.TextBoxCheck.SelectionLength = m_BadWord.GetWord().Length()
        Me.TextBoxCheck.SelectionColor = System.Drawing.Color.Black
        ' Adds the word to this checker's list and to the shared list, so it is skipped in this
        ' pass and in later dialogs.
        Spellchecker.IgnoreList.Add(m_BadWord.GetWord())
        SpellingUtilities.IgnoreList.Add(m_BadWord.GetWord())

        m_StartPosition = Spellchecker.CurrentBadWord.EndPosition
        CheckString()
    End Sub

    Private Sub ButtonChangeClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonChange.Click
        ' Takes the selected suggestion; when it is empty the text is left unchanged.
        m_NewWord = Me.ListBoxSuggestions.Text

        If m_NewWord <> String.Empty Then
            Me.TextBoxCheck.SelectionStart = Spellchecker.CurrentBadWord.StartPosition
            Me.TextBoxCheck.SelectionLength = m_BadWord.GetWord().Length()
            Me.TextBoxCheck.SelectionColor = System.Drawing.Color.Black

            Me.TextBoxCheck.SelectedText = m_NewWord
        End If

        ' Resumes near the end of the replacement, for example a bad word at 10 replaced by "the"
        ' (length 3) gives 10 + 3 - 1 = 12.
        m_StartPosition = Spellchecker.CurrentBadWord.StartPosition + m_NewWord.Length() - 1
        CheckString()
    End Sub

    Private Sub ButtonChangeAllClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonChangeAll.Click
        m_NewWord = Me.ListBoxSuggestions.Text

        If m_NewWord <> String.Empty Then
            Me.TextBoxCheck.SelectionStart = Spellchecker.CurrentBadWord.StartPosition
            Me.TextBoxCheck.SelectionLength = m_BadWord.GetWord().Length()
            Me.TextBoxCheck.SelectionColor = System.Drawing.Color.Black
            Me.TextBoxCheck.SelectedText = m_NewWord
            Dim item As New ChangeAllItem
            item.BadWord = m_BadWord.GetWord()
            item.NewWord = m_NewWord
            ' Records the pair so later occurrences are replaced inside CheckString without
            ' asking.
            SpellingUtilities.ChangeAllList.Add(item)
        End If

        m_StartPosition = Spellchecker.CurrentBadWord.StartPosition + m_NewWord.Length() - 1
        CheckString()
    End Sub
    Private Sub ListBoxSuggestionsSelectedValueChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ListBoxSuggestions.SelectedValueChanged
        ' Keeps m_NewWord in step with the list selection.
        m_NewWord = Me.ListBoxSuggestions.Text
    End Sub

    Private Sub ButtonCancelClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonCancel.Click
        ' Closes without touching CheckedText, which still holds the original text from the
        ' constructor.
        Me.Close()
    End Sub

    ''' <summary>
    ''' Typing invalidates the positions the checker reported. The handler resets all coloring to
    ''' black, restores the caret and disables the word actions until Resume.
    ''' </summary>
    Private Sub TextBoxCheckKeyDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles TextBoxCheck.KeyDown
        ' Saved because selecting the whole text moves the caret.
        Dim iSelectionStart As Int32 = Me.TextBoxCheck.SelectionStart
        Me.TextBoxCheck.SelectionStart = 0
        Me.TextBoxCheck.SelectionLength = Me.TextBoxCheck.Text.Length()

        Me.TextBoxCheck.SelectionColor = System.Drawing.Color.Black
        Me.TextBoxCheck.SelectionLength = 0
        Me.TextBoxCheck.SelectionStart = iSelectionStart

        Me.ButtonIgnore.Enabled = False
        Me.ButtonIgnoreAll.Enabled = False
        Me.ButtonAdd.Enabled = False
        Me.ButtonChange.Enabled = False
        Me.ButtonChangeAll.Enabled = False
        Me.ButtonResume.Enabled = True
    End Sub

    Private Sub ButtonAddClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonAdd.Click
        Dim strBadWord As String = m_BadWord.GetWord
        Spellchecker.userDictionary.AddWord(strBadWord)

        Me.TextBoxCheck.SelectionStart = Spellchecker.CurrentBadWord.StartPosition
        Me.TextBoxCheck.SelectionLength = m_BadWord.GetWord().Length()
        Me.TextBoxCheck.SelectionColor = System.Drawing.Color.Black

        m_StartPosition = Spellchecker.CurrentBadWord.EndPosition
        CheckString()
    End Sub

    ''' <summary>
    ''' Re-enables the word actions and rescans from offset 0, since the user's edits may have moved
    ''' or added bad words anywhere.
    ''' </summary>
    Private Sub ButtonResumeClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonResume.Click
        Me.ButtonIgnore.Enabled = True
        Me.ButtonIgnoreAll.Enabled = True
        Me.ButtonAdd.Enabled = True
        Me.ButtonChange.Enabled = True
        Me.ButtonChangeAll.Enabled = True
        Me.ButtonResume.Enabled = False
        m_StartPosition = 0
        CheckString()
    End Sub

    Private Sub ButtonOptions_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonOptions.Click
        Dim strOldDictionary As String

        ' Captures the dictionary name before preferences open, so a change can be detected
        ' afterward.
        strOldDictionary = FormWorkspace.AppSettings.SpellingDictionaryName

        Dim result As Windows.Forms.DialogResult = FormWorkspace.ShowPreferences(True)

        ' Reloads the dictionary and parser only when the user accepted the dialog and picked a
        ' different dictionary.
        If result = Windows.Forms.DialogResult.OK AndAlso strOldDictionary <> FormWorkspace.AppSettings.SpellingDictionaryName Then
            Me.Spellchecker.DictFilePath = SpellingUtilities.DictionaryFilePath
            Me.Spellchecker.LanguageParser = SpellingUtilities.LanguageType

            ' Clears the current red highlight before the recheck, which resumes from the current
            ' m_StartPosition and not from the start.
            ChangeSelectionColor(Color.Black)
            CheckString()
        End If
    End Sub
End Class

''' <summary>
''' Pairs a cancel flag with the resulting text; CheckedText starts as an empty string, not Nothing.
''' </summary>
Public Class SpellCheckResult
    Private _canceled As Boolean
    Public Property Canceled() As Boolean
        Get
            Return _canceled
        End Get
        Set(ByVal Value As Boolean)
            _canceled = Value
        End Set
    End Property

    Private _checkedText As String = String.Empty
    Public Property CheckedText() As String
        Get
            Return _checkedText
        End Get
        Set(ByVal Value As String)
            _checkedText = Value
        End Set
    End Property

End Class

''' <summary>
''' One Change All rule: every later occurrence of BadWord is replaced with NewWord. CheckString
''' compares BadWord to the checker's current word.
''' </summary>
Public Class ChangeAllItem
    Implements IDisposable

    Private _strBadWord As String = String.Empty
    Private _strNewWord As String = String.Empty
    Private _intIndex As Integer
    Private _strKey As String = String.Empty

    Public Property Index() As Integer
        Get
            Return _intIndex
        End Get
        Set(ByVal Value As Integer)
            _intIndex = Value
        End Set
    End Property

    Public Property Key() As String
        Get
            Return _strKey
        End Get
        Set(ByVal Value As String)
            _strKey = Value
        End Set
    End Property

    Public Property BadWord() As String
        Get
            Return _strBadWord
        End Get
        Set(ByVal Value As String)
            _strBadWord = Value
        End Set
    End Property

    Public Property NewWord() As String
        Get
            Return _strNewWord
        End Get
        Set(ByVal Value As String)
            _strNewWord = Value
        End Set
    End Property

    'IDisposable
    Private disposedValue As Boolean = False        ' To detect redundant calls

    ' IDisposable
    Protected Overridable Sub Dispose(ByVal disposing As Boolean)
        If Not Me.disposedValue Then
            If disposing Then
            End If
        End If
        ' Set after either branch runs, so repeated calls skip the disposing branch.
        Me.disposedValue = True
    End Sub

#Region " IDisposable Support "
    ' Do not change or add Overridable to these methods.
    ' Put cleanup code in Dispose(ByVal disposing As Boolean) above.
    Public Sub Dispose() Implements IDisposable.Dispose
        Dispose(True)
        GC.SuppressFinalize(Me)
    End Sub
#End Region

End Class

''' <summary>
''' Typed collection of Change All rules that disposes its items when it is disposed.
''' </summary>
Public Class ChangeAllCollection
    Inherits ObjectModel.Collection(Of ChangeAllItem)
    Implements IDisposable

    'IDisposable
    Private disposedValue As Boolean = False        ' To detect redundant calls

    ' IDisposable
    Protected Overridable Sub Dispose(ByVal disposing As Boolean)
        ' Runs once: disposes each item that is not Nothing and then empties the collection. Later
        ' calls find the flag set and do nothing.
        If Not Me.disposedValue Then
            For Each item As ChangeAllItem In Me
                If Not (item Is Nothing) Then
                    item.Dispose()
                End If
            Next
            Me.Clear()
        End If
        Me.disposedValue = True
    End Sub

#Region " IDisposable Support "
    ' Do not change or add Overridable to these methods.
    ' Put cleanup code in Dispose(ByVal disposing As Boolean) above.
    Public Sub Dispose() Implements IDisposable.Dispose
        Dispose(True)
        GC.SuppressFinalize(Me)
    End Sub
#End Region

End Class
