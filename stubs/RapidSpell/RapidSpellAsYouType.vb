' A small stand-in for the Keyoti RapidSpell library, written from this program's callers.
' Checking as the user types: AYTTextBox draws a red squiggle under each misspelt word, and
' the grid column does the same in its cells.
Imports System.ComponentModel
Imports System.Drawing
Imports System.Reflection
Imports System.Windows.Forms

Namespace Keyoti.RapidSpell

    ''' <summary>
    ''' Checks the text boxes given to it (TextComponent, TextBoxBase, or the editing box of a grid
    ''' through Grid.DataGridView_AYT_Manager) while the user types.
    ''' </summary>
    Public Class RapidSpellAsYouType
        Inherits Component

        Private ReadOnly _checker As New RapidSpellChecker()
        Private ReadOnly _boxes As New List(Of AYTTextBox)()
        Private ReadOnly _grids As New List(Of DataGridView)()
        Private _activeBox As AYTTextBox
        Private _checkAsYouType As Boolean = True
        Private _highlightsCleared As Boolean
        Private _textComponent As Object
        Private _textBoxBase As TextBoxBase

        Public Sub New(ByVal container As IContainer)
            container.Add(Me)
        End Sub

        Public Property DictFilePath As String
            Get
                Return _checker.DictFilePath
            End Get
            Set(ByVal value As String)
                _checker.DictFilePath = value
            End Set
        End Property

        Public Property UserDictionaryFile As String
            Get
                Return _userDictionaryFile
            End Get
            Set(ByVal value As String)
                _userDictionaryFile = value
                _checker.SetUserDictionary(value)
            End Set
        End Property
        Private _userDictionaryFile As String

        Public Property LanguageParser As LanguageType
            Get
                Return _checker.LanguageParser
            End Get
            Set(ByVal value As LanguageType)
                _checker.LanguageParser = value
            End Set
        End Property

        ''' <summary>When False no word is underlined.</summary>
        Public Property CheckAsYouType As Boolean
            Get
                Return _checkAsYouType
            End Get
            Set(ByVal value As Boolean)
                _checkAsYouType = value
                RecheckAll()
            End Set
        End Property

        ''' <summary>The text box to check (an AYTTextBox is underlined).</summary>
        Public Property TextComponent As Object
            Get
                Return _textComponent
            End Get
            Set(ByVal value As Object)
                _textComponent = value
                Attach(TryCast(value, AYTTextBox))
            End Set
        End Property

        Public Property TextBoxBase As TextBoxBase
            Get
                Return _textBoxBase
            End Get
            Set(ByVal value As TextBoxBase)
                _textBoxBase = value
                Attach(TryCast(value, AYTTextBox))
            End Set
        End Property

        Public Property UnderlineColor As Color = Color.Red
        ''' <summary>
        ''' UnderlineStyle is only kept here: DrawUnderline always draws a two-pixel zigzag in
        ''' UnderlineColor, whatever style is set, whereas the library draws the underline in the
        ''' chosen style.
        ''' </summary>
        Public Property UnderlineStyle As UnderlineStyle = UnderlineStyle.Squiggle
        ''' <summary>
        ''' From here down to WarnDuplicates the settings are only stored, and nothing in this stub
        ''' reads them. In the library, options such as IgnoreWordsWithDigits,
        ''' IgnoreURLsAndEmailAddresses, IgnoreXML, WarnDuplicates and AutoCorrectEnabled change
        ''' which words are flagged or corrected, and ShowSuggestionsContextMenu puts suggestions on
        ''' the right-click menu. Here the underlined words come only from the checker's
        ''' FindBadWords, and no menu is added.
        ''' </summary>
        Public Property AddMenuText As String
        Public Property AllowAnyCase As Boolean
        Public Property AllowMixedCase As Boolean
        Public Property AutoCorrectEnabled As Boolean
        Public Property CheckCompoundWords As Boolean
        Public Property CheckDisabledTextBoxes As Boolean
        Public Property CheckReadOnlyTextBoxes As Boolean
        Public Property ConsiderationRange As Integer
        Public Property ContextMenuStripEnabled As Boolean
        Public Property FindCapitalizedSuggestions As Boolean
        Public Property GUILanguage As LanguageType
        Public Property IgnoreAllMenuText As String
        Public Property IgnoreCapitalizedWords As Boolean
        Public Property IgnoreIncorrectSentenceCapitalization As Boolean
        Public Property IgnoreInEnglishLowerCaseI As Boolean
        Public Property IgnoreMenuText As String
        Public Property IgnoreURLsAndEmailAddresses As Boolean
        Public Property IgnoreWordsWithDigits As Boolean
        Public Property IgnoreXML As Boolean
        Public Property IncludeUserDictionaryInSuggestions As Boolean
        Public Property LookIntoHyphenatedText As Boolean
        Public Property OptionsEnabled As Boolean
        Public Property OptionsFileName As String
        Public Property OptionsStorageLocation As Options.UserOptions.StorageType
        Public Property RemoveDuplicateWordText As String
        Public Property SeparateHyphenWords As Boolean
        Public Property ShowAddMenuOption As Boolean
        Public Property ShowCutCopyPasteMenuOnTextBoxBase As Boolean
        Public Property ShowSuggestionsContextMenu As Boolean
        Public Property ShowSuggestionsWhenTextIsSelected As Boolean
        Public Property SuggestionsMethod As SuggestionsMethodType
        Public Property SuggestSplitWords As Boolean
        Public Property UpdateAllTextBoxes As Boolean
        Public Property V2Parser As Boolean
        Public Property WarnDuplicates As Boolean

        ''' <summary>Removes every underline until the next ForceCheckAll.</summary>
        Public Sub ClearAllHighlights()
            _highlightsCleared = True
            RecheckAll()
        End Sub

        ''' <summary>Checks every box and grid again with the current dictionary and settings.</summary>
        Public Sub ForceCheckAll()
            _highlightsCleared = False
            RecheckAll()
        End Sub

        ''' <summary>
        ''' Menu items with the suggestions for the misspelt word at the caret of the box being
        ''' edited; clicking one puts it in place of the word. Nothing when the caret is not on a
        ''' misspelt word or there is no suggestion.
        ''' </summary>
        Public Function GetSuggestionsToolStripItems() As ToolStripItem()
            Dim box As AYTTextBox = _activeBox
            If box Is Nothing OrElse box.IsDisposed Then Return Nothing
            Dim caret As Integer = box.SelectionStart
            For Each word As BadWord In _checker.FindBadWords(box.Text)
                If word.StartPosition <= caret AndAlso caret <= word.EndPosition Then
                    Dim items As New List(Of ToolStripItem)()
                    For Each suggestion As String In _checker.Suggest(word.GetWord())
                        items.Add(New ToolStripMenuItem(suggestion, Nothing,
                            Sub(sender, e)
                                box.SelectionStart = word.StartPosition
                                box.SelectionLength = word.GetWord().Length
                                box.SelectedText = suggestion
                            End Sub))
                    Next
                    If items.Count = 0 Then Return Nothing
                    Return items.ToArray()
                End If
            Next
            Return Nothing
        End Function

        ''' <summary>Starts checking the box; the last box attached is the one being edited.</summary>
        Friend Sub Attach(ByVal box As AYTTextBox)
            If box Is Nothing Then Return
            If Not _boxes.Contains(box) Then _boxes.Add(box)
            box.Speller = Me
            _activeBox = box
            box.Recheck()
        End Sub

        Friend Sub AttachGrid(ByVal grid As DataGridView)
            If grid Is Nothing OrElse _grids.Contains(grid) Then Return
            _grids.Add(grid)
            grid.Invalidate()
        End Sub

        Friend Sub DetachGrid(ByVal grid As DataGridView)
            If _grids.Remove(grid) Then grid.Invalidate()
        End Sub

        ''' <summary>The misspelt words of the text to underline (none while checking is off).</summary>
        Friend Function BadWordsToShow(ByVal text As String) As List(Of BadWord)
            If Not _checkAsYouType OrElse _highlightsCleared OrElse String.IsNullOrEmpty(text) Then Return New List(Of BadWord)()
            Return _checker.FindBadWords(text)
        End Function

        Private Sub RecheckAll()
            _boxes.RemoveAll(Function(b) b.IsDisposed)
            For Each box As AYTTextBox In _boxes
                box.Recheck()
            Next
            For Each grid As DataGridView In _grids
                grid.Invalidate()
            Next
        End Sub

        ''' <summary>Draws a squiggle from x1 to x2 along the baseline y.</summary>
        Friend Sub DrawUnderline(ByVal g As Graphics, ByVal x1 As Integer, ByVal x2 As Integer, ByVal y As Integer)
            If x2 <= x1 Then Return
            Using pen As New Pen(UnderlineColor)
                Dim points As New List(Of Point)()
                Dim up As Boolean = False
                For x As Integer = x1 To x2 Step 2
                    points.Add(New Point(x, If(up, y - 1, y + 1)))
                    up = Not up
                Next
                If points.Count = 1 Then points.Add(New Point(x2, y))
                g.DrawLines(pen, points.ToArray())
            End Using
        End Sub
    End Class

    ''' <summary>A TextBox that underlines misspelt words while its RapidSpellAsYouType checks it.</summary>
    Public Class AYTTextBox
        Inherits TextBox

        Private Const WM_PAINT As Integer = &HF
        Private _badWords As New List(Of BadWord)()

        Public Property ContextMenuDefault As ContextMenu
        Public Property GetFocusOnContextMenu As Boolean
        Public Property ShowCutCopyPasteContextMenu As Boolean
        Public Property ShowCutCopyPasteContextMenuStrip As Boolean
        ''' <summary>Moves the underline down (positive) or up from just below the text.</summary>
        Public Property UnderlineYOffset As Integer

        Friend Property Speller As RapidSpellAsYouType

        Friend Sub Recheck()
            _badWords = If(Speller Is Nothing, New List(Of BadWord)(), Speller.BadWordsToShow(Text))
            Invalidate()
        End Sub

        Protected Overrides Sub OnTextChanged(ByVal e As EventArgs)
            MyBase.OnTextChanged(e)
            If Speller IsNot Nothing Then Recheck()
        End Sub

        ''' <summary>
        ''' Mono's TextBox keeps a built-in ContextMenu that shows in place of a ContextMenuStrip;
        ''' a box given a strip drops it (its getter hides it, so it reads Nothing).
        ''' </summary>
        Protected Overrides Sub OnContextMenuStripChanged(ByVal e As EventArgs)
            MyBase.OnContextMenuStripChanged(e)
            If ContextMenuStrip IsNot Nothing AndAlso ContextMenu Is Nothing Then ContextMenu = Nothing
        End Sub

        Protected Overrides Sub OnGotFocus(ByVal e As EventArgs)
            MyBase.OnGotFocus(e)
            If Speller IsNot Nothing Then Speller.Attach(Me)
        End Sub

        Protected Overrides Sub WndProc(ByRef m As Message)
            MyBase.WndProc(m)
            If m.Msg = WM_PAINT AndAlso _badWords.Count > 0 AndAlso Speller IsNot Nothing AndAlso IsHandleCreated Then
                Using g As Graphics = CreateGraphics()
                    DrawBadWords(g)
                End Using
            End If
        End Sub

        Private Sub DrawBadWords(ByVal g As Graphics)
            Dim length As Integer = TextLength
            For Each word As BadWord In _badWords
                If word.EndPosition > length Then Continue For
                Dim first As Point = GetPositionFromCharIndex(word.StartPosition)
                Dim last As Point = GetPositionFromCharIndex(word.EndPosition - 1)
                If last.Y <> first.Y Then Continue For
                Dim lastWidth As Integer = TextRenderer.MeasureText(g, Text(word.EndPosition - 1).ToString(), Font, Size.Empty, TextFormatFlags.NoPadding).Width
                Speller.DrawUnderline(g, first.X, last.X + lastWidth, first.Y + Font.Height - 1 + UnderlineYOffset)
            Next
        End Sub
    End Class

End Namespace

Namespace Keyoti.RapidSpell.Grid

    ''' <summary>
    ''' Links a RapidSpellAsYouType to a grid: the grid's editing box is checked as the user types
    ''' and misspelt words in the cells of AYTDataGridViewTextBoxColumn columns are underlined.
    ''' When DataGridView is left empty, an AYTDataGridViewTextBoxColumn sets it to its own grid.
    ''' </summary>
    Public Class DataGridView_AYT_Manager
        Inherits Component

        Private _grid As DataGridView

        Public Property RapidSpellAsYouType As RapidSpellAsYouType

        Public Property DataGridView As DataGridView
            Get
                Return _grid
            End Get
            Set(ByVal value As DataGridView)
                If _grid Is value Then Return
                If _grid IsNot Nothing Then
                    RemoveHandler _grid.EditingControlShowing, AddressOf OnEditingControlShowing
                    RemoveHandler _grid.CellPainting, AddressOf OnCellPainting
                    If RapidSpellAsYouType IsNot Nothing Then RapidSpellAsYouType.DetachGrid(_grid)
                End If
                _grid = value
                If _grid IsNot Nothing Then
                    AddHandler _grid.EditingControlShowing, AddressOf OnEditingControlShowing
                    AddHandler _grid.CellPainting, AddressOf OnCellPainting
                    If RapidSpellAsYouType IsNot Nothing Then RapidSpellAsYouType.AttachGrid(_grid)
                End If
            End Set
        End Property

        Private Sub OnEditingControlShowing(ByVal sender As Object, ByVal e As DataGridViewEditingControlShowingEventArgs)
            Dim box As AYTTextBox = TryCast(e.Control, AYTTextBox)
            If box IsNot Nothing AndAlso RapidSpellAsYouType IsNot Nothing Then RapidSpellAsYouType.Attach(box)
        End Sub

        Private Sub OnCellPainting(ByVal sender As Object, ByVal e As DataGridViewCellPaintingEventArgs)
            If RapidSpellAsYouType Is Nothing OrElse e.RowIndex < 0 OrElse e.ColumnIndex < 0 Then Return
            If Not TypeOf _grid.Columns(e.ColumnIndex) Is AYTDataGridViewTextBoxColumn Then Return
            Dim text As String = TryCast(e.FormattedValue, String)
            Dim bad As List(Of BadWord) = RapidSpellAsYouType.BadWordsToShow(text)
            If bad.Count = 0 Then Return

            e.Paint(e.ClipBounds, DataGridViewPaintParts.All)
            ' Single-line cells: the text starts after the cell padding and the 2-pixel margin
            ' the grid leaves, and is centred vertically.
            Dim font As Font = e.CellStyle.Font
            Dim flags As TextFormatFlags = TextFormatFlags.NoPadding Or TextFormatFlags.SingleLine
            Dim left As Integer = e.CellBounds.Left + e.CellStyle.Padding.Left + 2
            Dim textHeight As Integer = TextRenderer.MeasureText(e.Graphics, "Xg", font, Size.Empty, flags).Height
            Dim baseline As Integer = e.CellBounds.Top + (e.CellBounds.Height + textHeight) \ 2
            Dim right As Integer = e.CellBounds.Right - e.CellStyle.Padding.Right - 2
            For Each word As BadWord In bad
                Dim x1 As Integer = left + TextRenderer.MeasureText(e.Graphics, text.Substring(0, word.StartPosition), font, Size.Empty, flags).Width
                Dim x2 As Integer = left + TextRenderer.MeasureText(e.Graphics, text.Substring(0, word.EndPosition), font, Size.Empty, flags).Width
                If x1 >= right Then Exit For
                RapidSpellAsYouType.DrawUnderline(e.Graphics, x1, Math.Min(x2, right), baseline)
            Next
            e.Handled = True
        End Sub
    End Class

    ''' <summary>A text column whose cells are edited in an AYTTextBox, so they are spell-checked.</summary>
    Public Class AYTDataGridViewTextBoxColumn
        Inherits DataGridViewTextBoxColumn

        Public Sub New()
            CellTemplate = New AYTDataGridViewTextBoxCell()
        End Sub

        Protected Overrides Sub OnDataGridViewChanged()
            MyBase.OnDataGridViewChanged()
            If DataGridView IsNot Nothing Then AddHandler DataGridView.CellPainting, AddressOf FindManager
        End Sub

        ''' <summary>
        ''' On the first paint, links the grid to the manager on its form that has no grid yet, so a
        ''' manager whose DataGridView is left empty in the designer still serves this column.
        ''' </summary>
        Private Sub FindManager(ByVal sender As Object, ByVal e As DataGridViewCellPaintingEventArgs)
            Dim grid As DataGridView = CType(sender, DataGridView)
            RemoveHandler grid.CellPainting, AddressOf FindManager
            Dim form As Form = grid.FindForm()
            If form Is Nothing Then Return
            Dim type As Type = form.GetType()
            While type IsNot Nothing
                For Each field As FieldInfo In type.GetFields(BindingFlags.Instance Or BindingFlags.Public Or BindingFlags.NonPublic Or BindingFlags.DeclaredOnly)
                    Dim manager As DataGridView_AYT_Manager = TryCast(field.GetValue(form), DataGridView_AYT_Manager)
                    If manager IsNot Nothing AndAlso (manager.DataGridView Is Nothing OrElse manager.DataGridView Is grid) Then
                        manager.DataGridView = grid
                        Return
                    End If
                Next
                type = type.BaseType
            End While
        End Sub
    End Class

    Public Class AYTDataGridViewTextBoxCell
        Inherits DataGridViewTextBoxCell

        Public Overrides ReadOnly Property EditType As Type
            Get
                Return GetType(AYTDataGridViewEditingControl)
            End Get
        End Property

        ''' <summary>
        ''' Mono's text box cell puts an editing box of its own in place of the one the grid made
        ''' from EditType; there the AYT editing box is set up here instead.
        ''' </summary>
        Public Overrides Sub InitializeEditingControl(ByVal rowIndex As Integer, ByVal initialFormattedValue As Object, ByVal dataGridViewCellStyle As DataGridViewCellStyle)
            Dim box As AYTDataGridViewEditingControl = If(DataGridView Is Nothing, Nothing, TryCast(DataGridView.EditingControl, AYTDataGridViewEditingControl))
            If Type.GetType("Mono.Runtime") Is Nothing OrElse box Is Nothing Then
                MyBase.InitializeEditingControl(rowIndex, initialFormattedValue, dataGridViewCellStyle)
                Return
            End If
            box.EditingControlDataGridView = DataGridView
            box.MaxLength = MaxInputLength
            box.Text = If(initialFormattedValue Is Nothing, String.Empty, initialFormattedValue.ToString())
            box.ApplyCellStyleToEditingControl(dataGridViewCellStyle)
            box.PrepareEditingControlForEdit(True)
        End Sub
    End Class

    ''' <summary>The editing box of AYTDataGridViewTextBoxColumn cells.</summary>
    Public Class AYTDataGridViewEditingControl
        Inherits AYTTextBox
        Implements IDataGridViewEditingControl

        Private _grid As DataGridView
        Private _rowIndex As Integer
        Private _valueChanged As Boolean

        Public Sub New()
            TabStop = False
        End Sub

        Public Property EditingControlDataGridView As DataGridView Implements IDataGridViewEditingControl.EditingControlDataGridView
            Get
                Return _grid
            End Get
            Set(ByVal value As DataGridView)
                _grid = value
            End Set
        End Property

        Public Property EditingControlFormattedValue As Object Implements IDataGridViewEditingControl.EditingControlFormattedValue
            Get
                Return Text
            End Get
            Set(ByVal value As Object)
                Text = CStr(value)
            End Set
        End Property

        Public Property EditingControlRowIndex As Integer Implements IDataGridViewEditingControl.EditingControlRowIndex
            Get
                Return _rowIndex
            End Get
            Set(ByVal value As Integer)
                _rowIndex = value
            End Set
        End Property

        Public Property EditingControlValueChanged As Boolean Implements IDataGridViewEditingControl.EditingControlValueChanged
            Get
                Return _valueChanged
            End Get
            Set(ByVal value As Boolean)
                _valueChanged = value
            End Set
        End Property

        Public ReadOnly Property EditingPanelCursor As Cursor Implements IDataGridViewEditingControl.EditingPanelCursor
            Get
                Return Cursors.IBeam
            End Get
        End Property

        Public ReadOnly Property RepositionEditingControlOnValueChange As Boolean Implements IDataGridViewEditingControl.RepositionEditingControlOnValueChange
            Get
                Return False
            End Get
        End Property

        Public Sub ApplyCellStyleToEditingControl(ByVal dataGridViewCellStyle As DataGridViewCellStyle) Implements IDataGridViewEditingControl.ApplyCellStyleToEditingControl
            Font = dataGridViewCellStyle.Font
            ForeColor = dataGridViewCellStyle.ForeColor
            BackColor = If(dataGridViewCellStyle.BackColor.A < 255, Color.FromArgb(255, dataGridViewCellStyle.BackColor), dataGridViewCellStyle.BackColor)
            TextAlign = If(dataGridViewCellStyle.Alignment.ToString().EndsWith("Right"), HorizontalAlignment.Right,
                If(dataGridViewCellStyle.Alignment.ToString().EndsWith("Center"), HorizontalAlignment.Center, HorizontalAlignment.Left))
        End Sub

        ''' <summary>Keys that move the caret inside the text stay with the box.</summary>
        Public Function EditingControlWantsInputKey(ByVal keyData As Keys, ByVal dataGridViewWantsInputKey As Boolean) As Boolean Implements IDataGridViewEditingControl.EditingControlWantsInputKey
            Select Case keyData And Keys.KeyCode
                Case Keys.Left
                    Return Not (SelectionLength = 0 AndAlso SelectionStart = 0)
                Case Keys.Right
                    Return Not (SelectionLength = 0 AndAlso SelectionStart = TextLength)
                Case Keys.Home, Keys.End, Keys.Delete
                    Return True
                Case Else
                    Return Not dataGridViewWantsInputKey
            End Select
        End Function

        Public Function GetEditingControlFormattedValue(ByVal context As DataGridViewDataErrorContexts) As Object Implements IDataGridViewEditingControl.GetEditingControlFormattedValue
            Return Text
        End Function

        Public Sub PrepareEditingControlForEdit(ByVal selectAll As Boolean) Implements IDataGridViewEditingControl.PrepareEditingControlForEdit
            If selectAll Then
                Me.SelectAll()
            Else
                SelectionStart = TextLength
            End If
        End Sub

        Protected Overrides Sub OnTextChanged(ByVal e As EventArgs)
            MyBase.OnTextChanged(e)
            _valueChanged = True
            If _grid IsNot Nothing Then _grid.NotifyCurrentCellDirty(True)
        End Sub
    End Class

End Namespace
