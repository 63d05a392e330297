' Edits a list of addition word-problem templates in a grid, and reads and writes them as XML
' files. The grid is the working copy. CollectionToGrid fills it from ProblemTemplates,
' GridToCollection rebuilds the collection from it just before writing, and OpenCollection parses
' a file into the collection and then refills the grid. m_documentChanged records unsaved edits
' and is set by the grid's row and cell events unless m_blockGridEvents is raised during bulk
' fills. OkToClose checks that flag before New, Open and closing the form. Save falls back to
' SaveAs when no path is known, and both end in SaveCollection.
Imports System.IO
Imports System.Xml
Imports System.Xml.Serialization
Imports System.Xml.XPath
Imports System.Text

Imports ZallaLor.MathResourceStudio5.MyCollections
Imports ZallaLor.MathResourceStudio5.WordProblems


Namespace WordProblems
Public Class ProblemsAdditionTemplateEditor

    ''' <summary>
    ''' True once the grid differs from the last load or save; OkToClose prompts only while it is
    ''' set.
    ''' </summary>
    Private m_documentChanged As Boolean
    ''' <summary>
    ''' Empty means the document has no file yet, which sends Save through the SaveAs dialog.
    ''' </summary>
    Private m_filePath As String = String.Empty
    ''' <summary>
    ''' While True, the three grid change handlers return early, so programmatic fills do not count
    ''' as user edits.
    ''' </summary>
    Private m_blockGridEvents As Boolean

    ''' <summary>
    ''' GridToCollection and FileCannotBeOpened replace this reference outright, so a caller holding
    ''' the object returned earlier by ProblemTemplates will not see later changes.
    ''' </summary>
    Private _problemTemplates As New TCollection(Of ProblemTemplate)
    Public ReadOnly Property ProblemTemplates() As TCollection(Of ProblemTemplate)
        Get
            Return _problemTemplates
        End Get
    End Property

    Private _numberFormat As NumberFormatType = NumberFormatType.AllNumbersAsWords
    Public Property NumberFormat() As NumberFormatType
        Get
            Return _numberFormat
        End Get
        Set(ByVal value As NumberFormatType)
            _numberFormat = value
        End Set
    End Property

    ''' <summary>
    ''' The passed collection is used as given until something replaces it. The stored settings path
    ''' is only verified and shown in the title; the grid is filled from the passed templates.
    ''' m_documentChanged is cleared last because CollectionToGrid clears rows before blocking
    ''' events, which can mark the document changed.
    ''' </summary>
    Public Sub New(ByVal templates As TCollection(Of ProblemTemplate), ByVal numberFormat As NumberFormatType)

        InitializeComponent()

        _problemTemplates = templates
        Me.NumberFormat = numberFormat

        ' Open the opening doc
        Dim filePath As String = FileUtilities.VerifyFilePath(FormWorkspace.AppSettings.TemplatesAdditionFilePath)
        ' An empty result leaves the title and m_filePath untouched, so a later Save asks for a
        ' location.
        If filePath <> String.Empty Then
            Me.Text = "Basic Addition Problem Templates:  " & filePath
            m_filePath = filePath
        End If
        CollectionToGrid()
        m_documentChanged = False

    End Sub
    ''' <summary>
    ''' Appends one row marked active in column 1, with the text in column 2. It then makes that row
    ''' the only selected row and scrolls to it. Adding the row raises RowsAdded, which also enables
    ''' Save.
    ''' </summary>
    Private Sub AddToDataGrid(ByVal value As String)

        Me.DataGridViewX1.Rows.Add()
        Me.DataGridViewX1.Rows(Me.DataGridViewX1.RowCount - 1).Cells(1).Value = True
        Me.DataGridViewX1.Rows(Me.DataGridViewX1.RowCount - 1).Cells(2).Value = value
        If Me.DataGridViewX1.SelectedRows.Count > 0 Then
            ' Deselecting shrinks SelectedRows, so walking from the end keeps each remaining index
            ' valid.
            For i As Integer = Me.DataGridViewX1.SelectedRows.Count - 1 To 0 Step -1
                Me.DataGridViewX1.SelectedRows(i).Selected = False
            Next
        End If
        Me.DataGridViewX1.Rows(Me.DataGridViewX1.Rows.Count - 1).Selected = True
        Me.DataGridViewX1.FirstDisplayedScrollingRowIndex = Me.DataGridViewX1.Rows.Count - 1

    End Sub
    ''' <summary>
    ''' The form closes only when OkToClose agrees: there are no unsaved changes, the user declined
    ''' to save, or the save succeeded.
    ''' </summary>
    Private Sub ProblemsAdditionTemplateEditor_FormClosing(ByVal sender As System.Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing

        If OkToClose() Then
            e.Cancel = False
        Else
            e.Cancel = True
        End If

    End Sub
    Private Sub ButtonItemNew_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonItemNew.Click
        NewCollection()
    End Sub
    Private Sub ButtonItemOpen_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonItemOpen.Click
        Open()
    End Sub
    Private Sub ButtonItemSave_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonItemSave.Click
        Save()
    End Sub
    Private Sub ButtonItemSaveAs_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonItemSaveAs.Click
        SaveAs()
    End Sub
    Private Sub ButtonItemDeleteRow_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonItemDeleteRow.Click
        DeleteSelectedRows()
    End Sub
    ''' <summary>
    ''' Only remembers the current path in the settings; the grid contents are not written here.
    ''' </summary>
    Private Sub ButtonOk_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonOk.Click

        FormWorkspace.AppSettings.TemplatesAdditionFilePath = m_filePath

    End Sub
    ''' <summary>
    ''' Applies the check box state to column 1 of every row, so the whole list can be activated or
    ''' deactivated at once.
    ''' </summary>
    Private Sub CheckBoxSelect_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CheckBoxSelect.CheckedChanged

        Dim isChecked As Boolean = Me.CheckBoxSelect.Checked
        For Each row As DataGridViewRow In Me.DataGridViewX1.Rows
            row.Cells(1).Value = isChecked
        Next

    End Sub
    ''' <summary>
    ''' The trimmed text is appended only after the user confirms its preview in IsValidTemplate.
    ''' </summary>
    Private Sub ButtonAdd_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonAdd.Click

        If IsValidTemplate(Me.TextBoxProblem.Text.Trim) Then
            AddToDataGrid(Me.TextBoxProblem.Text.Trim)
            m_documentChanged = True
        End If
    End Sub
    ''' <summary>
    ''' Rows.Clear runs before events are blocked, so clearing a non-empty grid still raises
    ''' RowsRemoved. Callers that need a clean state block events themselves or reset
    ''' m_documentChanged afterwards.
    ''' </summary>
    Private Sub CollectionToGrid()
        ' display collection data in grid

        Me.DataGridViewX1.Rows.Clear()

        m_blockGridEvents = True
        ' Row i mirrors template i; with three templates, rows 0 to 2 get Active in column 1 and
        ' Text in column 2, and column 0 is left for the preview click.
        For i As Integer = 0 To Me.ProblemTemplates.Count - 1
            Me.DataGridViewX1.Rows.Add()
            Me.DataGridViewX1.Rows(i).Cells(1).Value = Me.ProblemTemplates(i).Active
            Me.DataGridViewX1.Rows(i).Cells(2).Value = Me.ProblemTemplates(i).Text
        Next
        m_blockGridEvents = False

    End Sub
    ''' <summary>
    ''' The new collection is assigned only after every row is read. The placeholder new row is
    ''' skipped. Cells holding Nothing leave ProblemTemplate's own defaults in place, and a row that
    ''' throws NullReferenceException while being read is left out.
    ''' </summary>
    Private Sub GridToCollection()
        ' read display grid and save data into document object

        Me.DataGridViewX1.Update()
        Dim pt As ProblemTemplate
        Dim ptc As New TCollection(Of ProblemTemplate)

        For Each row As DataGridViewRow In Me.DataGridViewX1.Rows
            Try
                If row.IsNewRow Then Continue For

                pt = New ProblemTemplate
                If row.Cells(1).Value IsNot Nothing Then
                    pt.Active = CBool(row.Cells(1).Value)
                End If
                If row.Cells(2).Value IsNot Nothing Then
                    pt.Text = CStr(row.Cells(2).Value)
                End If
                ptc.Add(pt)
            Catch ex As NullReferenceException
            End Try
        Next

        _problemTemplates = ptc

    End Sub
    ''' <summary>
    ''' Column 0 acts as a preview button; header clicks arrive with row index -1 and are ignored.
    ''' </summary>
    Private Sub DataGridViewX1_CellClick(ByVal sender As Object, ByVal e As DataGridViewCellEventArgs) Handles DataGridViewX1.CellClick

        If e.ColumnIndex = 0 AndAlso e.RowIndex >= 0 Then
            ShowPreview(e.RowIndex)
        End If

    End Sub
    ''' <summary>
    ''' This handler and the two row handlers below share one rule: any user edit marks the document
    ''' changed and enables Save.
    ''' </summary>
    Private Sub DataGridView_CellValueChanged(ByVal sender As Object, ByVal e As DataGridViewCellEventArgs) Handles DataGridViewX1.CellValueChanged

        If m_blockGridEvents Then Exit Sub

        m_documentChanged = True
        Me.ButtonItemSave.Enabled = True

    End Sub
    Private Sub DataGridView_RowsAdded(ByVal sender As Object, ByVal e As DataGridViewRowsAddedEventArgs) Handles DataGridViewX1.RowsAdded

        If m_blockGridEvents Then Exit Sub

        m_documentChanged = True
        Me.ButtonItemSave.Enabled = True

    End Sub
    Private Sub DataGridView_RowsRemoved(ByVal sender As Object, ByVal e As DataGridViewRowsRemovedEventArgs) Handles DataGridViewX1.RowsRemoved

        If m_blockGridEvents Then Exit Sub

        m_documentChanged = True
        Me.ButtonItemSave.Enabled = True

    End Sub
    ''' <summary>
    ''' Selected rows are removed from the last to the first, only after the user answers Yes.
    ''' </summary>
    Private Sub DeleteSelectedRows()

        Dim result As DialogResult = Utilities.ShowQuestionMessageYesNo(Me, "Are you sure you want to delete the selected rows?")

        If result = Windows.Forms.DialogResult.Yes Then
            Dim gr As DataGridViewRow
            ' The selected rows are taken first because removing a row can clear the selection.
            ' Each removal raises RowsRemoved and marks the document changed.
            Dim selectedRows As DataGridViewRow() = Me.DataGridViewX1.SelectedRows.Cast(Of DataGridViewRow)().ToArray()
            For i As Integer = selectedRows.Length - 1 To 0 Step -1
                gr = selectedRows(i)
                Me.DataGridViewX1.Rows.Remove(gr)
            Next
        End If

    End Sub
    ''' <summary>
    ''' Only the grid is cleared; ProblemTemplates is rebuilt from the grid on the next save. Events
    ''' are blocked so the clear does not mark the new, empty document as changed.
    ''' </summary>
    Private Sub NewCollection()

        If Not OkToClose() Then Exit Sub

        Me.Cursor = Cursors.WaitCursor
        m_blockGridEvents = True
        Me.DataGridViewX1.Rows.Clear()
        Me.ButtonItemSave.Enabled = False
        m_documentChanged = False
        m_filePath = String.Empty
        Me.Text = "Basic Addition Problem Templates"
        m_blockGridEvents = False
        Me.Cursor = Cursors.Default

    End Sub
    ''' <summary>
    ''' OkToClose runs first so unsaved edits can be saved before they are replaced. Cancelling the
    ''' dialog, or getting no file name, exits with nothing changed, and the dialog is disposed on
    ''' every path.
    ''' </summary>
    Private Sub Open()

        If Not OkToClose() Then Exit Sub

        Dim filePath As String = String.Empty
        Dim o As New OpenFileDialog
        o.ValidateNames = True
        o.InitialDirectory = FileUtilities.AcquireDataDirectory()
        o.Filter = "Basic Addition Template Collection (*.xml)|*.xml"
        If o.ShowDialog = Windows.Forms.DialogResult.OK Then
            filePath = o.FileName
            If filePath Is Nothing Then o.Dispose() : Exit Sub
        Else
            o.Dispose()
            Exit Sub
        End If
        o.Dispose()

        Utilities.PauseForEvents(100)

        Me.Cursor = Cursors.WaitCursor
        ' OpenCollection clears and refills the grid; blocking events keeps that from counting as
        ' an edit.
        m_blockGridEvents = True

        ' On failure, m_filePath and the title keep the previous file, though FileCannotBeOpened
        ' may already have loaded defaults into the grid.
        If OpenCollection(filePath) Then
            m_documentChanged = False
            Me.ButtonItemSave.Enabled = False
            m_filePath = filePath
            Me.Text = "Basic Addition Problem Templates: " & filePath
        End If

        m_blockGridEvents = False
        Me.Cursor = Cursors.Default

    End Sub
    ''' <summary>
    ''' Returns False when the file cannot be read as XML, or when its application-info type is not
    ''' AdditionProblemTemplates; in both cases the user is offered defaults. Otherwise it clears
    ''' the collection, reads the templates, refills the grid and returns True.
    ''' </summary>
    Private Function OpenCollection(ByVal filePath As String) As Boolean

        Dim xdoc As New XmlDocument
        xdoc = XmlUtilities.GetNewXmlDocumentForRead(filePath)
        If xdoc Is Nothing Then
            FileCannotBeOpened()
            Return False
        End If
        Dim xnav As XPathNavigator = xdoc.CreateNavigator

        If XmlUtilities.DataFileTypeIsMatch(xnav, "AdditionProblemTemplates") = False Then
            FileCannotBeOpened()
            Return False
        End If

        Me.ProblemTemplates.Clear()

        Dim problemTemplate As ProblemTemplate

        Dim active As Boolean

        xnav = xdoc.CreateNavigator
        Dim iter As XPathNodeIterator = xnav.SelectDescendants("Templates", "http://www.zallalor.com", True)
        Dim result As Boolean
        ' Only the first Templates element is read, and each of its element children becomes one
        ' template.
        iter.MoveNext()
        iter = iter.Current.SelectChildren(XPathNodeType.Element)
        If iter.Count > 0 Then
            While iter.MoveNext
                problemTemplate = New ProblemTemplate
                ' Attributes are read by position, matching the order SaveCollection writes them:
                ' the first is parsed as the active flag and the second is taken as the text. An
                ' unparseable flag leaves Active at its default. Elements without attributes are
                ' skipped, and MoveToParent returns the navigator to the element so the iterator
                ' can advance.
                If iter.Current.HasAttributes Then
                    iter.Current.MoveToFirstAttribute()
                    result = Boolean.TryParse(iter.Current.Value, active)
                    If result Then problemTemplate.Active = active

                    iter.Current.MoveToNextAttribute()
                    problemTemplate.Text = iter.Current.Value
                    Me.ProblemTemplates.Add(problemTemplate)

                    iter.Current.MoveToParent()
                End If
            End While
        End If

        CollectionToGrid()
        Return True

    End Function
    ''' <summary>
    ''' On Yes, the defaults replace the collection and are shown in the grid; on No, the grid stays
    ''' as it was.
    ''' </summary>
    Private Sub FileCannotBeOpened()

        Dim result As DialogResult = Utilities.ShowWarningMessageYesNo("The problem templates file cannot be opened. The file may be damaged or is not a problem templates file. " & vbCrLf & vbCrLf & _
                                                                       "Do you want to load a default set of templates?")

        If result = Windows.Forms.DialogResult.Yes Then
            _problemTemplates = ProblemsAdditionUtilities.GetDefaultTemplates()
            CollectionToGrid()
        End If

    End Sub
    ''' <summary>
    ''' On Yes, the result of Save decides, so a failed or cancelled save keeps the document open.
    ''' No discards the edits and Cancel aborts the caller's action.
    ''' </summary>
    Private Function OkToClose() As Boolean
        ' User can save (if data present) but cancel the new doc if data missing...

        If Not m_documentChanged Then Return True

        Select Case Utilities.ShowQuestionMessageYesNoCancel(FormWorkspace, My.Resources.MessageSaveChangesToCollection)
            Case Windows.Forms.DialogResult.Yes
                If Save() Then Return True Else Return False
            Case Windows.Forms.DialogResult.No
                Return True
            Case Windows.Forms.DialogResult.Cancel
                Return False
        End Select

    End Function
    ''' <summary>
    ''' Writes to the known path when there is one, otherwise goes through SaveAs. It returns False,
    ''' the Boolean default, when there is no data, the write fails, or the dialog is cancelled.
    ''' </summary>
    Private Function Save() As Boolean

        If Not CheckForData() Then Return False ' nothing to save

        If m_filePath = String.Empty Then
            If SaveAs() Then
                m_documentChanged = False
                Return True
            End If
        Else
            If SaveCollection(m_filePath) Then
                m_documentChanged = False
                Return True
            End If
        End If

    End Function
    ''' <summary>
    ''' m_filePath takes the chosen name before writing, so a later Save targets it even if this
    ''' write fails. On success, the path is also stored in the settings for the next session.
    ''' </summary>
    Private Function SaveAs() As Boolean

        If Not CheckForData() Then Return False ' nothing to save

        Dim s As New SaveFileDialog
        s.AddExtension = True
        s.ValidateNames = True
        s.OverwritePrompt = True
        s.DefaultExt = ".xml"
        s.FileName = "basic addition problem templates"
        s.Filter = "Basic Addition Templates Collection (*.xml)|*.xml"
        s.InitialDirectory = FileUtilities.AcquireDataDirectory()

        If s.ShowDialog() = Windows.Forms.DialogResult.OK Then
            If s.FileName Is Nothing Then s.Dispose() : Return False
            m_filePath = s.FileName
        Else
            s.Dispose()
            Return False
        End If
        s.Dispose()

        Utilities.PauseForEvents(100)

        If SaveCollection(m_filePath) Then
            Me.Text = "Basic Addition Problem Templates: " & m_filePath
            FormWorkspace.AppSettings.TemplatesAdditionFilePath = m_filePath
            m_documentChanged = False
            Return True
        End If

    End Function
    ''' <summary>
    ''' Writes UTF-16 XML: a TemplateCollection root, application info tagged
    ''' AdditionProblemTemplates (the tag OpenCollection checks), then a Templates element with one
    ''' template element per entry. It returns True only after flushing. An IOException shows a
    ''' warning and yields False, and the Finally block closes the writer and the stream on every
    ''' path.
    ''' </summary>
    Private Function SaveCollection(ByVal filePath As String) As Boolean

        ' object recreated from grid data because grid is the 'Master' view
        GridToCollection()

        Dim fs As FileStream = Nothing
        Dim w As XmlTextWriter = Nothing

        Try
            fs = FileUtilities.OpenFileStreamWrite(filePath, False)
            If fs Is Nothing Then Return False
            w = New XmlTextWriter(fs, Encoding.Unicode)
            Me.DataGridViewX1.Update()

            w.Formatting = Formatting.Indented
            w.Indentation = 4
            w.WriteStartDocument()

            w.WriteComment(My.Resources.TextCompanyWebsite)
            w.WriteComment(My.Resources.TextCompanyEmail)
            w.WriteComment(My.Resources.MessageXMLWarning)

            w.WriteStartElement("TemplateCollection", "http://www.zallalor.com")
            w = XmlUtilities.WriteApplicationInfo(w, "AdditionProblemTemplates")
            w.WriteStartElement("Templates", "http://www.zallalor.com")
            Dim d As ProblemTemplate
            For Each d In Me.ProblemTemplates
                w.WriteStartElement("template")
                ' CStr of a Boolean gives True or False, which Boolean.TryParse in OpenCollection
                ' reads back.
                w.WriteAttributeString("active", CStr(d.Active))
                w.WriteAttributeString("text", d.Text)
                w.WriteEndElement()
            Next
            w.WriteEndElement()
            w.WriteEndElement()
            w.WriteEndDocument()
            w.Flush()
            Me.ButtonItemSave.Enabled = False
            Return True
        Catch ex As IOException
            Utilities.ShowWarningMessage("File could not be saved. Reason: " & ex.Message)
        Finally
            If w IsNot Nothing Then
                Try
                    w.Close()
                Catch ex As IOException
                Finally
                    w = Nothing
                End Try
            End If
            If fs IsNot Nothing Then
                fs.Close()
                fs.Dispose()
            End If
        End Try

    End Function
    ''' <summary>
    ''' At least one row needs non-empty text in column 2. A cell holding Nothing compares equal to
    ''' String.Empty in Visual Basic, so a grid of blank rows counts as empty.
    ''' </summary>
    Private Function CheckForData() As Boolean

        If Me.DataGridViewX1.Rows.Count < 1 Then
            Utilities.ShowInfoMessage(My.Resources.MessageNoItemsToSave)
            Return False
        End If

        Dim hasData As Boolean
        For Each row As DataGridViewRow In Me.DataGridViewX1.Rows
            If CStr(row.Cells(2).Value) <> String.Empty Then
                hasData = True
                Exit For
            End If
        Next
        If hasData Then
            Return True
        Else
            Utilities.ShowInfoMessage(My.Resources.MessageNoItemsToSave)
            Return False
        End If

    End Function
    ''' <summary>
    ''' Renders the clicked row's template with fixed sample operands 2, 3 and 5 and sample names
    ''' and nouns, in the current NumberFormat, and shows the result.
    ''' </summary>
    Private Sub ShowPreview(ByVal rowIndex As Integer)

        Dim templateText As String = CStr(Me.DataGridViewX1.Rows(rowIndex).Cells(2).Value)
        Dim problemText As String = ProblemsAdditionUtilities.GetProblemText(2, 3, 5, templateText, "John", "Jane", "apple", "apples", Me.NumberFormat)
        Utilities.ShowInfoMessage(Me, problemText)

    End Sub
    ''' <summary>
    ''' Validity here means the user accepted the preview, which is built from the trimmed
    ''' TextBoxProblem text with the same sample values as ShowPreview. A No answer returns False,
    ''' the Boolean default.
    ''' </summary>
    Private Function IsValidTemplate(ByVal pattern As String) As Boolean

        Dim completeTemplate As String = Me.TextBoxProblem.Text.Trim
        Dim introText As String = "This is a sample of how your problem will appear when the tags are replaced with data:" & vbCrLf & vbCrLf
        Dim problemText As String = ProblemsAdditionUtilities.GetProblemText(2, 3, 5, completeTemplate, "John", "Jane", "apple", "apples", Me.NumberFormat)
        Dim closingText As String = vbCrLf & vbCrLf & "Do you want to continue to add this problem template to your template collection?"

        Dim result As DialogResult = Utilities.ShowQuestionMessageYesNo(Me, introText & problemText & closingText)

        If result = Windows.Forms.DialogResult.Yes Then
            Return True
        End If

    End Function
End Class
End Namespace
