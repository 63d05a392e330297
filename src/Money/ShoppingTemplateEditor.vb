' Edits a collection of shopping problem templates in a grid, where each row holds an active flag,
' a solve-for choice and the template text, and loads and saves that collection as XML. The
' templates passed to the constructor are copied into the grid by CollectionToGrid. Edits live
' only in the grid until SaveCollection calls GridToCollection to rebuild the collection and then
' writes it out. Open reads a file through OpenCollection, which refills the collection and then
' the grid. m_documentChanged records unsaved edits, m_blockGridEvents keeps bulk loads from
' counting as edits, and OkToClose checks the former before New, Open and closing.
Imports System.Xml
Imports System.IO
Imports DevComponents.DotNetBar.Controls
Imports ZallaLor.MathResourceStudio5.MyCollections

Namespace Money
''' <summary>
''' Grid columns are used by index throughout: 0 is clicked for a preview, 1 is the active checkbox,
''' 2 is the solve-for combo and 3 is the template text.
''' </summary>
Public Class ShoppingTemplateEditor

#Region "  Constructors and Destructors  "

    ''' <summary>
    ''' The grid is filled from the given templates, and the document is then marked unchanged so
    ''' the initial load never triggers a save prompt.
    ''' </summary>
    Public Sub New(ByVal templates As TCollection(Of ShoppingProblemTemplate))
        MyBase.New()

        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        ' The reference is kept as is, so CollectionToGrid below reads the caller's collection.
        _problemTemplates = templates

        ' The window title and m_filePath take the remembered path only when VerifyFilePath
        ' returns a non-empty string; otherwise m_filePath stays empty and the first Save falls
        ' through to SaveAs.
        Dim path As String = FileUtilities.VerifyFilePath(FormWorkspace.AppSettings.TemplatesShoppingFilePath)
        If path <> String.Empty Then
            MyBase.Text = "Shopping Problem Templates:  " & path
            m_filePath = path
        End If

        ' The combo's index doubles as the solve-for code passed to IsValidTemplate and
        ' AddToDataGrid.
        ComboBoxExSolveFor.SelectedIndex = 0

        ' The labels are added in index order 0 to 5, matching GetSolveForString, so that a cell
        ' value set from that function is one of the combo's items.
        Dim c As DataGridViewComboBoxExColumn
        c = DataGridViewX1.Columns.Item(2)
        c.Items.Add("Gross Pay")
        c.Items.Add("Net Pay")
        c.Items.Add("Hourly Rate")
        c.Items.Add("Hours Worked")
        c.Items.Add("Deductions Percent")
        c.Items.Add("Deductions")

        ' This runs after the combo items exist, because each row's combo cell is given one of
        ' those labels.
        CollectionToGrid()
        m_documentChanged = False
    End Sub

#End Region

#Region "  Member Variables  "

    ''' <summary>
    ''' This is set by the grid change events and by ButtonAdd, and cleared after a successful save,
    ''' open or new; OkToClose prompts only while it is True.
    ''' </summary>
    Private m_documentChanged As Boolean
    ''' <summary>
    ''' An empty value means the grid has no file yet, which makes Save defer to SaveAs.
    ''' </summary>
    Private m_filePath As String = String.Empty
    'Why?
    'We do not want to update the grids rowadded event when we are adding 
    'existing data from the collection.
    Private m_blockGridEvents As Boolean

#End Region

#Region "  Properties  "

    ''' <summary>
    ''' This reflects grid edits only after GridToCollection has run, which happens inside
    ''' SaveCollection; OpenCollection and FileCannotBeOpened also replace its contents.
    ''' </summary>
    Private _problemTemplates As TCollection(Of ShoppingProblemTemplate)
    Public ReadOnly Property ProblemTemplates() As TCollection(Of ShoppingProblemTemplate)
        Get
            Return _problemTemplates
        End Get
    End Property

#End Region

#Region "  Form Events  "
    ''' <summary>
    ''' Closing is cancelled whenever OkToClose returns False, that is, when the user cancels the
    ''' save prompt or a save fails.
    ''' </summary>
    Private Sub ProblemsAdditionTemplateEditor_FormClosing(ByVal sender As Object, ByVal e As FormClosingEventArgs) Handles MyBase.FormClosing
        If OkToClose() Then
            e.Cancel = False
        Else
            e.Cancel = True
        End If
    End Sub

    Private Sub ButtonItemNew_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ButtonItemNew.Click
        NewCollection()
    End Sub
    Private Sub ButtonItemOpen_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ButtonItemOpen.Click
        Open()
    End Sub
    Private Sub ButtonItemSave_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ButtonItemSave.Click
        Save()
    End Sub
    Private Sub ButtonItemSaveAs_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ButtonItemSaveAs.Click
        SaveAs()
    End Sub
    Private Sub ButtonItemDeleteRow_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ButtonItemDeleteRow.Click
        DeleteSelectedRows()
    End Sub

    ''' <summary>
    ''' Only the current file path is remembered for the next session; the grid is not written here.
    ''' </summary>
    Private Sub ButtonOk_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ButtonOk.Click
        FormWorkspace.AppSettings.TemplatesShoppingFilePath = m_filePath
    End Sub

    ''' <summary>
    ''' Every row's active cell is set to the checkbox state, and each change raises
    ''' CellValueChanged, which marks the document changed.
    ''' </summary>
    Private Sub CheckBoxActivate_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles CheckBoxActivate.CheckedChanged
        Dim active As Boolean

        active = CheckBoxActivate.Checked

        Dim row As DataGridViewRow
        For Each row In DataGridViewX1.Rows
            row.Cells.Item(1).Value = active
        Next

    End Sub

    ''' <summary>
    ''' A row is added only after the user confirms the preview shown by IsValidTemplate.
    ''' </summary>
    Private Sub ButtonAdd_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ButtonAdd.Click
        If IsValidTemplate(TextBoxProblem.Text.Trim, ComboBoxExSolveFor.SelectedIndex) = True Then

            AddToDataGrid(TextBoxProblem.Text.Trim, ComboBoxExSolveFor.SelectedIndex)
            m_documentChanged = True

        End If
    End Sub
#End Region

#Region "  Methods  "

    ''' <summary>
    ''' A new row is appended with active set to True, the text, and the solve-for label, and then
    ''' it becomes the only selected row, scrolled into view.
    ''' </summary>
    Private Sub AddToDataGrid(ByVal value As String, ByVal solveFor As Integer)
        DataGridViewX1.Rows.Add()
        DataGridViewX1.Rows.Item(DataGridViewX1.RowCount - 1).Cells.Item(1).Value = True 'active
        DataGridViewX1.Rows.Item(DataGridViewX1.RowCount - 1).Cells.Item(3).Value = value 'template text

        ' The combo cell takes the label, not the index; for example, solveFor 3 stores "Hours
        ' Worked".
        Dim cmb As DataGridViewComboBoxExCell = Nothing
        cmb = DataGridViewX1.Rows.Item(DataGridViewX1.RowCount - 1).Cells.Item(2)
        cmb.Value = GetSolveForString(solveFor)

        'Deselect the selected rows
        If DataGridViewX1.SelectedRows.Count > 0 Then
            ' The loop walks backward because clearing Selected removes the row from SelectedRows,
            ' shrinking the collection being indexed.
            For i As Integer = DataGridViewX1.SelectedRows.Count - 1 To 0 Step -1
                DataGridViewX1.SelectedRows.Item(i).Selected = False
            Next
        End If

        'select the new row
        DataGridViewX1.Rows.Item(DataGridViewX1.Rows.Count - 1).Selected = True
        ' This scrolls the grid so the row just added is the first one displayed.
        DataGridViewX1.FirstDisplayedScrollingRowIndex = DataGridViewX1.Rows.Count - 1


    End Sub

    ''' <summary>
    ''' The grid is rebuilt from ProblemTemplates one row per template, in collection order, so row
    ''' i mirrors template i.
    ''' </summary>
    Private Sub CollectionToGrid()
        DataGridViewX1.Rows.Clear()

        m_blockGridEvents = True
        Dim cmb As DataGridViewComboBoxExCell = Nothing

        ' With the flag raised, the RowsAdded and CellValueChanged handlers return early, so
        ' loading does not set m_documentChanged.
        For i As Integer = 0 To ProblemTemplates.Count - 1
            DataGridViewX1.Rows.Add()
            DataGridViewX1.Rows.Item(i).Cells.Item(1).Value = ProblemTemplates(i).Active
            DataGridViewX1.Rows.Item(i).Cells.Item(3).Value = ProblemTemplates(i).Text
            cmb = DataGridViewX1.Rows.Item(i).Cells.Item(2)
            cmb.Value = GetSolveForString(ProblemTemplates(i).SolveFor)
        Next
        m_blockGridEvents = False
    End Sub

    ''' <summary>
    ''' The collection is rebuilt from the grid rows and replaces _problemTemplates with a new
    ''' object rather than updating the old one.
    ''' </summary>
    Private Sub GridToCollection()
        DataGridViewX1.Update()
        Dim newCollection As New TCollection(Of ShoppingProblemTemplate)
        Dim cmb As DataGridViewComboBoxExCell = Nothing

        ' A cell left as Nothing keeps the default of a fresh ShoppingProblemTemplate; a row that
        ' throws NullReferenceException is dropped without being added.
        For Each row As DataGridViewRow In DataGridViewX1.Rows
            Try
                'If we do NOT check for the SetRowAddedDefaults event to occur,
                'when we come back to this form after adding a new row through
                'coding, we get a nullreferance exception. This way the row is 
                'tossed out.
                If row.IsNewRow Then Continue For

                Dim template As New ShoppingProblemTemplate

                If row.Cells.Item(1).Value Is Nothing = False Then
                    template.Active = CType(row.Cells.Item(1).Value, Boolean)
                End If

                If row.Cells.Item(2).Value Is Nothing = False Then
                    ' An unrecognised label maps to 0 through GetSolveForIndex.
                    template.SolveFor = GetSolveForIndex(CType(row.Cells.Item(2).Value, String))
                End If

                If row.Cells.Item(3).Value Is Nothing = False Then
                    template.Text = CType(row.Cells.Item(3).Value, String)
                End If

                newCollection.Add(template)
            Catch ex As NullReferenceException
                'Must be the NewRow
            End Try
        Next
        ' The reference is swapped only after every row has been read, so SaveCollection then
        ' writes this new collection.
        _problemTemplates = newCollection
    End Sub

    ''' <summary>
    ''' This maps a solve-for code to its combo label; for example, 4 gives "Deductions Percent".
    ''' </summary>
    Private Function GetSolveForString(ByVal solveFor As Integer) As String

        Select Case solveFor
            Case 0
                Return "Gross Pay"
            Case 1
                Return "Net Pay"
            Case 2
                Return "Hourly Rate"
            Case 3
                Return "Hours Worked"
            Case 4
                Return "Deductions Percent"
            Case 5
                Return "Deductions"
            ' Out-of-range codes such as -1 or 7 display as "Gross Pay", the same as code 0.
            Case Else
                Return "Gross Pay"
        End Select

    End Function

    ''' <summary>
    ''' This is the inverse of GetSolveForString; a string that matches no case falls out of the
    ''' Select, and the function returns the Integer default 0.
    ''' </summary>
    Private Function GetSolveForIndex(ByVal solveFor As String) As Integer

        Select Case solveFor
            Case "Gross Pay"
                Return 0
            Case "Net Pay"
                Return 1
            Case "Hourly Rate"
                Return 2
            Case "Hours Worked"
                Return 3
            Case "Deductions Percent"
                Return 4
            Case "Deductions"
                Return 5
        End Select

    End Function


#Region "  Template Grid Methods  "

    ''' <summary>
    ''' Only a click in column 0 of a real row (RowIndex of 0 or more) opens the preview; header
    ''' clicks give RowIndex -1.
    ''' </summary>
    Private Sub DataGridViewX1_CellClick(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles DataGridViewX1.CellClick
        If e.ColumnIndex = 0 AndAlso e.RowIndex >= 0 Then
            ShowPreview(e.RowIndex)
        End If
    End Sub

    ''' <summary>
    ''' The three change handlers share one rule: outside a bulk load, any edit marks the document
    ''' changed and enables Save.
    ''' </summary>
    Private Sub DataGridView_CellValueChanged(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles DataGridViewX1.CellValueChanged
        If m_blockGridEvents = True Then Exit Sub
        m_documentChanged = True
        ButtonItemSave.Enabled = True
    End Sub

    Private Sub DataGridView_RowsAdded(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewRowsAddedEventArgs) Handles DataGridViewX1.RowsAdded
        If m_blockGridEvents = True Then Exit Sub
        m_documentChanged = True
        ButtonItemSave.Enabled = True
    End Sub
    Private Sub DataGridView_RowsRemoved(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewRowsRemovedEventArgs) Handles DataGridViewX1.RowsRemoved
        If m_blockGridEvents = True Then Exit Sub
        m_documentChanged = True
        ButtonItemSave.Enabled = True
    End Sub

    ''' <summary>
    ''' After the user confirms with Yes, the selected rows are removed from the grid only; the
    ''' collection changes at the next save.
    ''' </summary>
    Private Sub DeleteSelectedRows()
        Dim dr As DialogResult = Utilities.ShowQuestionMessageYesNo(Me, "Are you sure you want to delete the selected rows?")
        If dr <> Windows.Forms.DialogResult.Yes Then Return

        ' The selected rows are taken first, because removing a row can clear the selection. Each
        ' removal raises RowsRemoved, which marks the document changed.
        Dim selectedRows As DataGridViewRow() = DataGridViewX1.SelectedRows.Cast(Of DataGridViewRow)().ToArray()
        ' Removal runs from the end of the snapshot array, so the rows are gone regardless of how
        ' the live selection shifts.
        For i As Integer = selectedRows.Length - 1 To 0 Step -1
            Dim row As DataGridViewRow = selectedRows(i)
            DataGridViewX1.Rows.Remove(row)
        Next
    End Sub

#End Region

#Region "  File IO Methods  "
    ''' <summary>
    ''' The grid and file path are reset after any unsaved changes are resolved; the backing
    ''' collection is left as it is until a save rebuilds it from the now empty grid.
    ''' </summary>
    Private Sub NewCollection()
        If OkToClose() = False Then Exit Sub

        'update the tables
        MyBase.Cursor = Cursors.WaitCursor
        m_blockGridEvents = True
        ' Clearing under the block flag keeps RowsRemoved from marking the new, empty document as
        ' changed.
        DataGridViewX1.Rows.Clear()    'clear the table

        'disable the save button
        ButtonItemSave.Enabled = False 'no changes
        m_documentChanged = False

        'update the windows title bar
        m_filePath = String.Empty
        MyBase.Text = "Shopping Problem Templates"

        m_blockGridEvents = False
        MyBase.Cursor = Cursors.Default
    End Sub

    ''' <summary>
    ''' If the user cancels the save prompt or the file dialog, nothing changes; otherwise the file
    ''' is loaded with grid events blocked.
    ''' </summary>
    Private Sub Open()
        'Is it Ok to open a new file?
        If OkToClose() = False Then Exit Sub

        Dim filePath As String = String.Empty

        'prep the dialog
        Dim fd As New OpenFileDialog
        fd.ValidateNames = True
        fd.InitialDirectory = FileUtilities.AcquireDataDirectory
        fd.Filter = "Shopping Template Collection (*.xml)|*.xml"

        'show the dialog
        Dim dr As DialogResult = fd.ShowDialog
        If dr = Windows.Forms.DialogResult.OK Then
            filePath = fd.FileName
            ' Each exit path disposes the dialog before leaving.
            If filePath Is Nothing Then fd.Dispose() : Exit Sub
        Else
            fd.Dispose()
            Exit Sub 'dialog was canceled
        End If

        fd.Dispose()
        fd = Nothing

        'wait for the dialog to go away
        Utilities.PauseForEvents(100)

        MyBase.Cursor = Cursors.WaitCursor

        'Disable row added, etc events when changing the CurrentTable property. 
        m_blockGridEvents = True
        ' The path and title are updated only on success, so a failed open keeps the previous file
        ' path.
        If OpenCollection(filePath) = True Then
            m_documentChanged = False
            'disable the save button
            ButtonItemSave.Enabled = False 'no changes
            'save path
            m_filePath = filePath
            'display the path on the windows title bar
            MyBase.Text = "Shopping Problem Templates: " & filePath
        End If
        m_blockGridEvents = False
        MyBase.Cursor = Cursors.Default
    End Sub

    ''' <summary>
    ''' This reads the XML written by SaveCollection and returns False without touching the
    ''' collection if the document cannot be read or is not of type "ShoppingProblemTemplates".
    ''' </summary>
    Private Function OpenCollection(ByVal filePath As String) As Boolean
        Dim value As Boolean
        Dim newDoc As New XmlDocument
        newDoc = XmlUtilities.GetNewXmlDocumentForRead(filePath)

        If newDoc Is Nothing = True Then : FileCannotBeOpened() : Return False : End If

        Dim nav As XPath.XPathNavigator = newDoc.CreateNavigator

        ' The type check runs before Clear, so a wrong file leaves the current templates in place
        ' unless FileCannotBeOpened loads defaults.
        If XmlUtilities.DataFileTypeIsMatch(nav, "ShoppingProblemTemplates") = False Then
            FileCannotBeOpened()
            Return False
        End If

        ' Templates are added into the existing collection object, not into a new one.
        ProblemTemplates.Clear()

        nav = newDoc.CreateNavigator
        Dim xIter As XPath.XPathNodeIterator
        ' The Templates element is matched by name and namespace, which must be the same namespace
        ' SaveCollection writes.
        xIter = nav.SelectDescendants("Templates", "http://www.zallalor.com", True)

        'Select the parent node and move to the first descendant
        xIter.MoveNext()
        ' Only the first Templates element is used; its element children are the template entries.
        xIter = xIter.Current.SelectChildren(Xml.XPath.XPathNodeType.Element)

        Dim ctemplate As ShoppingProblemTemplate
        Dim solveFor As Integer

        'we have something in the file
        If xIter.Count > 0 Then
            While xIter.MoveNext
                ctemplate = New ShoppingProblemTemplate
                ' Attributes are read by position, not by name: first active, then solveFor, then
                ' text, which is the order SaveCollection writes them in; an element with no
                ' attributes is skipped.
                If xIter.Current.HasAttributes = True Then
                    xIter.Current.MoveToFirstAttribute()
                    'get the value
                    If Boolean.TryParse(xIter.Current.Value, value) = True Then
                        ctemplate.Active = value
                    End If
                    'get the next attribute
                    xIter.Current.MoveToNextAttribute()
                    ' A value that fails to parse leaves the template default, so for example
                    ' solveFor="abc" keeps SolveFor unchanged.
                    If Integer.TryParse(xIter.Current.Value, solveFor) = True Then
                        ctemplate.SolveFor = solveFor
                    End If
                    'get the next attribute
                    xIter.Current.MoveToNextAttribute()
                    ctemplate.Text = xIter.Current.Value

                    ProblemTemplates.Add(ctemplate)
                    ' Moving back from the attribute to its element lets the iterator's next
                    ' MoveNext continue with the following sibling element.
                    xIter.Current.MoveToParent()
                End If
            End While
        End If

        CollectionToGrid()

        Return True
    End Function

    ''' <summary>
    ''' Choosing Yes replaces the collection with the defaults and shows them in the grid; the file
    ''' path and the changed flag are left as they were.
    ''' </summary>
    Private Sub FileCannotBeOpened()
        Dim msg1 As String = "The problem templates file cannot be opened. The file may be damaged or is not a problem templates file. "
        Dim msg2 As String = msg1 & vbCrLf & vbCrLf & "Do you want to load a default set of templates?"
        Dim dr As DialogResult = Utilities.ShowWarningMessageYesNo(msg2)

        If dr = Windows.Forms.DialogResult.Yes Then
            _problemTemplates = ShoppingUtilities.GetDefaultTemplates()
            CollectionToGrid()
        End If

    End Sub

    ''' <summary>
    ''' This returns True when there is nothing to save, the user declines to save, or the save
    ''' succeeds, and False on Cancel or when the save fails.
    ''' </summary>
    Private Function OkToClose() As Boolean
        'short curcuit logic: If the document is not changed, its ok to close.
        If m_documentChanged = False Then
            Return True
        End If

        'Are the changes saved?
        Select Case Utilities.ShowQuestionMessageYesNoCancel(FormWorkspace, My.Resources.MessageSaveChangesToCollection)
            Case Windows.Forms.DialogResult.Yes
                ' A save that fails or is cancelled in SaveAs keeps the form open, so edits are
                ' not lost.
                If Save() = True Then : Return True
                Else : Return False : End If
            Case Windows.Forms.DialogResult.No
                Return True 'the user does not want to save
            Case Windows.Forms.DialogResult.Cancel
                Return False 'exit the if statement the user may have more to do
        End Select
    End Function

    ''' <summary>
    ''' This refuses to run when CheckForData finds nothing, and otherwise writes to the current
    ''' path or asks for one through SaveAs.
    ''' </summary>
    Private Function Save() As Boolean
        'make sure we have data!
        If CheckForData() = False Then Return False

        'if we have no file name, user must do a save as.
        If m_filePath = String.Empty Then
            ' SaveAs already clears the changed flag on success; it is cleared here too, along the
            ' same path.
            If SaveAs() = True Then
                m_documentChanged = False
                Return True
            Else
                Return False
            End If

        Else
            'do a save
            If SaveCollection(m_filePath) = True Then
                m_documentChanged = False
                Return True
            Else
                Return False
            End If

        End If

    End Function

    ''' <summary>
    ''' This writes to a path chosen by the user, then records that path in the title and in the
    ''' settings for the next session.
    ''' </summary>
    Private Function SaveAs() As Boolean
        'make sure we have data
        If CheckForData() = False Then Return False

        Dim filePath As String

        'show our options
        Dim fd As New SaveFileDialog
        fd.AddExtension = True
        fd.ValidateNames = True
        fd.OverwritePrompt = True
        fd.DefaultExt = ".xml"
        fd.FileName = "shopping problem templates"
        fd.Filter = "Shopping Templates Collection (*.xml)|*.xml"
        fd.InitialDirectory = FileUtilities.AcquireDataDirectory

        'show the save file dialog
        Dim dr As DialogResult = fd.ShowDialog
        If dr = Windows.Forms.DialogResult.OK Then
            filePath = fd.FileName
            If filePath Is Nothing Then fd.Dispose() : Return False
            ' The path is stored before the write is attempted, so it holds the chosen name even
            ' if SaveCollection then fails.
            m_filePath = fd.FileName
        Else : fd.Dispose() : Return False
        End If
        fd.Dispose()
        fd = Nothing

        'wait for the dialog to go away
        Utilities.PauseForEvents(100)

        'save the document
        If SaveCollection(m_filePath) = True Then
            ' If SaveCollection fails, the function ends without a Return and yields the Boolean
            ' default, False.
            m_documentChanged = False
            'update the windows title bar
            Me.Text = "Shopping Problem Templates: " & m_filePath

            'set the default path for the next windows session
            FormWorkspace.AppSettings.TemplatesShoppingFilePath = m_filePath
            Return True
        End If
    End Function

    ''' <summary>
    ''' The grid is synced into the collection first, and then the file is written as an indented
    ''' UTF-16 XML document with a TemplateCollection root, application info, and a Templates
    ''' element holding one template element per entry.
    ''' </summary>
    Private Function SaveCollection(ByVal filePath As String) As Boolean
        'update the problem content collection
        GridToCollection()

        Dim fs As FileStream = Nothing
        Dim writer As XmlTextWriter = Nothing

        Try
            ' A Nothing stream means the file could not be opened, and the method reports failure
            ' without showing a message.
            fs = FileUtilities.OpenFileStreamWrite(filePath, False)
            If fs Is Nothing Then : Return False : End If

            writer = New XmlTextWriter(fs, System.Text.Encoding.Unicode)

            DataGridViewX1.Update()

            'write the xml doc
            writer.Formatting = Formatting.Indented
            writer.Indentation = 4

            writer.WriteStartDocument()
            writer.WriteComment(My.Resources.TextCompanyWebsite)
            writer.WriteComment(My.Resources.TextCompanyEmail)
            writer.WriteComment(My.Resources.MessageXMLWarning)
            writer.WriteStartElement("TemplateCollection", "http://www.zallalor.com")
            ' The type name written here is the one OpenCollection checks with
            ' DataFileTypeIsMatch, so the two strings must stay equal.
            writer = XmlUtilities.WriteApplicationInfo(writer, "ShoppingProblemTemplates")


            writer.WriteStartElement("Templates", "http://www.zallalor.com") 'Tags start element
            For Each template As ShoppingProblemTemplate In ProblemTemplates
                writer.WriteStartElement("template")
                ' The Boolean and Integer values are converted to strings such as "True" and "3",
                ' which Boolean.TryParse and Integer.TryParse read back on open; the attribute
                ' order must match the positional reads in OpenCollection.
                writer.WriteAttributeString("active", template.Active)
                writer.WriteAttributeString("solveFor", template.SolveFor)
                writer.WriteAttributeString("text", template.Text)

                writer.WriteEndElement()
            Next
            writer.WriteEndElement() 'tags Close
            writer.WriteEndElement() 'Close root Element

            writer.WriteEndDocument()
            writer.Flush()
            ButtonItemSave.Enabled = False
            ' The Finally block still runs after this Return, closing the writer and the stream.
            Return True
        Catch ex As IOException
            ' After an IOException the message is shown and the function falls through to return
            ' False.
            Utilities.ShowWarningMessage("File could not be saved. Reason: " & ex.Message)
        Finally
            ' Errors from closing the writer are swallowed so that the stream below is still
            ' closed.
            If writer Is Nothing = False Then
                Try
                    writer.Close()
                Catch ex As IOException

                End Try
                writer = Nothing
            End If

            If fs Is Nothing = False Then
                fs.Close()
                fs.Dispose()
            End If
        End Try
    End Function

    ''' <summary>
    ''' Saving is refused, with a message, when the grid has no rows or when no row's cell 2 gives a
    ''' non-empty string.
    ''' </summary>
    Private Function CheckForData() As Boolean
        If DataGridViewX1.Rows.Count < 1 Then
            Utilities.ShowInfoMessage(My.Resources.MessageNoItemsToSave)
            Return False
        End If

        Dim hasData As Boolean = False
        For Each row As DataGridViewRow In DataGridViewX1.Rows
            If row.Cells.Item(2).ToString <> String.Empty Then
                hasData = True
                Exit For
            End If
        Next

        If hasData = True Then
            Return True
        Else
            Utilities.ShowInfoMessage(My.Resources.MessageNoItemsToSave)
            Return False
        End If

    End Function

    ''' <summary>
    ''' The template in the clicked row is rendered with fixed sample values, and the answer for its
    ''' solve-for choice is shown alongside.
    ''' </summary>
    Private Sub ShowPreview(ByVal rowIndex As Integer)
        Dim msg As String
        Dim msg2 As String
        Dim solveFor As Integer
        Dim template As String = DataGridViewX1.Rows.Item(rowIndex).Cells.Item(3).Value
        solveFor = GetSolveForIndex(CType(DataGridViewX1.Rows.Item(rowIndex).Cells.Item(2).Value, String))

        ' The sample values agree with one another: 40 hours at $10.00 gives $400.00 gross, 20% of
        ' that is $80.00 in deductions, and $400.00 minus $80.00 leaves $320.00 net.
        msg = ShoppingUtilities.GetProblemText("$400.00", "$320.00", "$10.00", "40 hours", "20%", "$80.00", template) & vbCrLf & vbCrLf
        msg2 = "Solution:  " & GetSolutionString(solveFor)

        Utilities.ShowInfoMessage(Me, msg & msg2)
    End Sub

    ''' <summary>
    ''' The preview is built from the problem text box rather than from the pattern argument, and
    ''' the function returns True only when the user answers Yes.
    ''' </summary>
    Private Function IsValidTemplate(ByVal pattern As String, ByVal solveFor As Integer) As Boolean

        Dim value As Boolean = False
        Dim tagList As String = TextBoxProblem.Text.Trim
        'Probably needs to be more general
        Dim msg As String = "This is a sample of how your problem will appear when the tags are replaced with data:" & vbCrLf & vbCrLf
        ' These are the same sample values as ShowPreview, so the preview before adding matches
        ' the later preview.
        Dim msg2 As String = ShoppingUtilities.GetProblemText("$400.00", "$320.00", "$10.00", "40 hours", "20%", "$80.00", tagList) + vbCrLf & vbCrLf
        Dim sol As String
        Dim msg4 As String
        sol = "This is the solution:  " & GetSolutionString(solveFor) + vbCrLf & vbCrLf
        msg4 = "Do you want to continue to add this problem template to your template collection?"
        Dim dr As DialogResult = Utilities.ShowQuestionMessageYesNo(Me, msg + msg2 + sol + msg4)
        If dr = Windows.Forms.DialogResult.Yes Then
            value = True
        End If

        Return value

    End Function

    ''' <summary>
    ''' Each solve-for code maps to the matching sample answer; for example, 5 gives "Deductions =
    ''' $80.00", and a code outside 0 to 5 gives an empty string.
    ''' </summary>
    Private Function GetSolutionString(ByVal solveFor As Integer) As String
        Dim solutionString As String = String.Empty

        Select Case solveFor
            Case 0
                solutionString = "Gross Pay = $400.00"
            Case 1
                solutionString = "Net Pay = $320.00"
            Case 2
                solutionString = "Hourly Rate = $10.00"
            Case 3
                solutionString = "Hours Worked = 40 hours"
            Case 4
                solutionString = "Deductions Percent = 20%"
            Case 5
                solutionString = "Deductions = $80.00"
        End Select

        Return solutionString

    End Function

#End Region

#End Region

End Class
End Namespace
