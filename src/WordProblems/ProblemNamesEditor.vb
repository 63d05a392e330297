' Edits a list of problem names in a grid, with new, open, save and save-as commands on an XML
' file and tracking of unsaved changes. The grid is the working copy: CollectionToGrid fills it
' from the list, and GridToCollection rebuilds the list from the grid just before each write. The
' m_blockGridEvents flag silences the grid's change handlers while code fills or clears the grid,
' so that only user edits set m_documentChanged and enable Save. Closing the form, New and Open
' all pass through OkToClose first, which offers to save pending changes and can stop the command.
Imports System.Xml
Imports System.IO

Namespace WordProblems
Public Class ProblemNamesEditor

#Region " Fields "

#Region " Private "
    ''' <summary>
    ''' Set by the grid change handlers and the Add button, and cleared after a successful load, a
    ''' New, or a save; OkToClose reads it to decide whether to prompt.
    ''' </summary>
    Private m_documentChanged As Boolean 'indicates document has modifications
    ''' <summary>
    ''' Empty means the list has not been opened from or saved to a file, so Save hands off to
    ''' SaveAs.
    ''' </summary>
    Private m_filePath As String = String.Empty 'path to the file
    Private m_editRowIndex As Integer
    ''' <summary>
    ''' While True, the three grid change handlers return at once, so filling or clearing the grid
    ''' from code is not counted as an edit.
    ''' </summary>
    Private m_blockGridEvents As Boolean
#End Region

#End Region

#Region " Properties"

    ''' <summary>
    ''' Starts as the list handed to the constructor, but GridToCollection, Open and
    ''' FileCannotBeOpened each replace it with a new object, so a caller holding the original
    ''' reference does not see later edits.
    ''' </summary>
    Public ReadOnly Property ProblemNames() As MyCollections.TCollection(Of ProblemName)
        Get
            Return _problemNames
        End Get
    End Property
    Private _problemNames As MyCollections.TCollection(Of ProblemName) = _
        New MyCollections.TCollection(Of ProblemName)

#End Region

#Region " Contructors "

    Public Sub New(ByVal problemNames As MyCollections.TCollection(Of ProblemName))
        ' This call is required by the designer.
        InitializeComponent()
        Me.Font = FormWorkspace.Font  ' must set font here so designer doesn't reset it

        ' Raised before the grid is filled so that loading the passed list does not mark the
        ' document as changed.
        m_blockGridEvents = True
        ComboBoxGender.SelectedIndex = 0
        _problemNames = problemNames

        'Load any problem names
        Dim filePath As String = FileUtilities.VerifyFilePath(FormWorkspace.AppSettings.ProblemNamesFilePath)
        ' Only the file path is recorded here; the grid is filled from the list passed in, not
        ' from the file.
        If (filePath <> String.Empty) Then
            Me.Text = "Problem Names:  " + filePath
            m_filePath = filePath
        End If

        ' CollectionToGrid lowers m_blockGridEvents on exit, so the change flag and Save button
        ' are reset explicitly after it.
        CollectionToGrid()
        m_documentChanged = False
        m_blockGridEvents = False

        ButtonItemSave.Enabled = False
    End Sub
#End Region

#Region " Form Events "
    Private Sub ProblemsObjectsEditor_FormClosing(ByVal sender As Object, _
        ByVal e As System.Windows.Forms.FormClosingEventArgs) _
        Handles MyBase.FormClosing
        ' The form stays open when OkToClose returns False, which happens when the user cancels or
        ' the requested save fails.
        If (OkToClose()) Then
            e.Cancel = False
        Else
            e.Cancel = True
        End If
    End Sub
#End Region

#Region " Toolbar "

    Private Sub ButtonItemNew_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ButtonItemNew.Click
        NewCollection()
    End Sub

    Private Sub ButtonItemOpen_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonItemOpen.Click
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

#End Region

#Region " Buttons "

    Private Sub ButtonOk_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonOk.Click
        ' Only records the current path in the settings; nothing is written, and the path is empty
        ' if the list was never opened or saved.
        FormWorkspace.AppSettings.ProblemNamesFilePath = m_filePath
    End Sub

    Private Sub ButtonAdd_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonAdd.Click
        Try
            ' The name is trimmed but may be empty. Adding the row also raises RowsAdded, which
            ' enables Save.
            AddToDataGrid(TextBoxName.Text.Trim(), ComboBoxGender.SelectedItem.ToString())
            m_documentChanged = True
        Catch ex As NullReferenceException
            ' ignore; may occur if user deletes a row
        End Try
    End Sub

#End Region

#Region " CheckBox "
    Private Sub CheckBoxSelect_CheckedChanged(ByVal sender As System.Object, ByVal e As EventArgs) Handles CheckBoxSelect.CheckedChanged
        ' Writing into column 0 raises CellValueChanged for each row, so toggling this box marks
        ' the document as changed.
        Dim active As Boolean = CheckBoxSelect.Checked
        Dim rowx As DataGridViewRow
        For Each rowx In DataGridViewX1.Rows
            rowx.Cells(0).Value = active
        Next
    End Sub
#End Region

#Region " Grid Events "
    ''' <summary>
    ''' Column layout used throughout the form: 0 is the active check, 1 the name, 2 the gender. A
    ''' new row starts active, then becomes the only selected row and is scrolled into view.
    ''' </summary>
    Private Sub AddToDataGrid(ByVal name As String, ByVal gender As String)
        DataGridViewX1.Rows.Add()
        DataGridViewX1.Rows(DataGridViewX1.RowCount - 1).Cells(0).Value = True
        DataGridViewX1.Rows(DataGridViewX1.RowCount - 1).Cells(1).Value = name
        DataGridViewX1.Rows(DataGridViewX1.RowCount - 1).Cells(2).Value = gender

        'deselect all rows
        If (DataGridViewX1.SelectedRows.Count > 0) Then
            Dim i As Integer
            ' SelectedRows shrinks as rows are deselected, so counting down keeps the remaining
            ' indices valid.
            For i = DataGridViewX1.SelectedRows.Count - 1 To 0 Step -1
                DataGridViewX1.SelectedRows(i).Selected = False
            Next
        End If

        'select last row
        DataGridViewX1.Rows(DataGridViewX1.Rows.Count - 1).Selected = True

        DataGridViewX1.FirstDisplayedScrollingRowIndex = DataGridViewX1.Rows.Count - 1
    End Sub

    Private Sub CollectionToGrid()
        ' Clearing happens before the flag is raised, so the removal events are only suppressed if
        ' the caller already raised it; the flag is always lowered on exit.
        DataGridViewX1.Rows.Clear()
        m_blockGridEvents = True
        Dim i As Integer
        For i = 0 To ProblemNames.Count - 1
            DataGridViewX1.Rows.Add()
            DataGridViewX1.Rows(i).Cells(0).Value = ProblemNames(i).Active
            DataGridViewX1.Rows(i).Cells(1).Value = ProblemNames(i).Name
            ' Lowercased with the invariant culture, so "Female" becomes "female" whatever the
            ' user's locale.
            DataGridViewX1.Rows(i).Cells(2).Value = ProblemNames(i).Gender.ToLower(Globalization.CultureInfo.InvariantCulture)
        Next
        m_blockGridEvents = False
    End Sub

    ''' <summary>
    ''' Builds a new list from the grid rows in display order and makes it the current list. A null
    ''' cell leaves that field at its ProblemName default, and a row that throws
    ''' NullReferenceException is left out.
    ''' </summary>
    Private Sub GridToCollection()
        DataGridViewX1.Update()

        Dim temp As New MyCollections.TCollection(Of ProblemName)
        Dim rowx As DataGridViewRow
        For Each rowx In DataGridViewX1.Rows
            Try
                If rowx.IsNewRow Then 'ignore 
                    Continue For
                Else
                    Dim pn As New ProblemName
                    If (rowx.Cells(0).Value IsNot Nothing) Then
                        pn.Active = CBool(rowx.Cells(0).Value)
                    End If
                    If (rowx.Cells(1).Value IsNot Nothing) Then
                        pn.Name = CStr(rowx.Cells(1).Value)
                    End If
                    If (rowx.Cells(2).Value IsNot Nothing) Then
                        pn.Gender = CStr(rowx.Cells(2).Value)
                    End If
                    temp.Add(pn)
                End If
            Catch ex As NullReferenceException
                ' probably attempted to read null value in a cell
                ' not fatal so continue
            End Try
        Next
        _problemNames = temp
    End Sub

    Private Sub DataGridView_CellValueChanged(ByVal sender As System.Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles DataGridViewX1.CellValueChanged
        ' The same rule holds in all three handlers: while code is filling or clearing the grid,
        ' nothing is marked as changed.
        If (m_blockGridEvents = True) Then
            Return
        End If
        m_documentChanged = True
        ButtonItemSave.Enabled = True
    End Sub

    Private Sub DataGridView_RowsAdded(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewRowsAddedEventArgs) Handles DataGridViewX1.RowsAdded
        If (m_blockGridEvents = True) Then
            Return
        End If
        m_documentChanged = True
        ButtonItemSave.Enabled = True
    End Sub

    Private Sub DataGridView_RowsRemoved(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewRowsRemovedEventArgs) Handles DataGridViewX1.RowsRemoved
        If (m_blockGridEvents = True) Then
            Return
        End If
        m_documentChanged = True
        ButtonItemSave.Enabled = True
    End Sub

    Private Sub DeleteSelectedRows()
        ' Nothing is removed unless the user answers Yes; each removal raises RowsRemoved, which
        ' marks the document changed.
        Dim delete As DialogResult = Utilities.ShowQuestionMessageYesNo(Me, "Are you sure you want to delete the selected rows?")
        If delete = Windows.Forms.DialogResult.Yes Then
            Dim rowx As DataGridViewRow
            Dim i As Integer
            ' The selected rows are taken first because removing a row can clear the selection.
            Dim selectedRows As DataGridViewRow() = DataGridViewX1.SelectedRows.Cast(Of DataGridViewRow)().ToArray()
            For i = selectedRows.Length - 1 To 0 Step -1
                rowx = selectedRows(i)
                DataGridViewX1.Rows.Remove(rowx)
            Next
        End If
    End Sub
#End Region ' Grid Events

#Region " File Commands "

    ''' <summary>
    ''' Resets to an empty, unnamed document after OkToClose agrees. The current list keeps its old
    ''' contents until the next save rebuilds it from the grid.
    ''' </summary>
    Private Sub NewCollection()
        If (OkToClose() = False) Then
            Exit Sub
        End If

        Cursor = Cursors.WaitCursor
        m_blockGridEvents = True
        DataGridViewX1.Rows.Clear()
        ButtonItemSave.Enabled = False
        m_documentChanged = False
        m_filePath = String.Empty
        Me.Text = "Problem Names"
        m_blockGridEvents = False
        Cursor = Cursors.Default
    End Sub

    Private Sub Open()
        'open the collection after giving user option to save current collection
        If (OkToClose() = False) Then
            Exit Sub
        End If

        ' prompt user for a file
        Dim filePath As String = String.Empty
        ' The dialog is disposed on each exit path before loading begins.
        Dim openFileDialog1 As New OpenFileDialog
        openFileDialog1.ValidateNames = True
        openFileDialog1.InitialDirectory = FileUtilities.AcquireDataDirectory()
        openFileDialog1.Filter = "Names Collection (*.xml)|*.xml"
        If (openFileDialog1.ShowDialog() = Windows.Forms.DialogResult.OK) Then
            filePath = openFileDialog1.FileName
            If filePath Is Nothing Then
                openFileDialog1.Dispose()
                Return
            End If
        Else
            openFileDialog1.Dispose()
            Return
        End If
        openFileDialog1.Dispose()

        'Load the file
        Utilities.PauseForEvents(100)
        Cursor = Cursors.WaitCursor
        m_blockGridEvents = True

        ' A null result means the load failed. If the user declines the defaults, the grid keeps
        ' its previous rows, list and file path.
        Dim loadedNames As MyCollections.TCollection(Of ProblemName) = ProblemUtilities.LoadNames(filePath)

        ' A null result from LoadNames goes to FileCannotBeOpened, which can replace the grid with
        ' default names.
        If loadedNames Is Nothing Then 'something bad happened
            FileCannotBeOpened()
        Else
            _problemNames = loadedNames
            CollectionToGrid()
            m_documentChanged = False
            ButtonItemSave.Enabled = False
            m_filePath = filePath
            Me.Text = "Problem Names" + ": " + filePath
        End If
        m_blockGridEvents = False
        Cursor = Cursors.Default
    End Sub

    ''' <summary>
    ''' Default names replace the list and the grid, but the file path, title and change flag stay
    ''' as they were, so the defaults are not counted as unsaved changes.
    ''' </summary>
    Private Sub FileCannotBeOpened()
        Dim saveChanges As DialogResult = _
            Utilities.ShowWarningMessageYesNo("The problem names file cannot be opened. The file may be damaged or is not a problem names file. " + _
            ControlChars.NewLine + ControlChars.NewLine + _
            "Do you want to load a default set of problem names?")
        If saveChanges = DialogResult.Yes Then
            _problemNames = ProblemUtilities.GetDefaultNames()
            CollectionToGrid()
        End If
    End Sub

    Private Function OkToClose() As Boolean
        ' No pending changes returns True without asking. Yes returns Save's result, No returns
        ' True, and Cancel falls through to return False.
        Select Case m_documentChanged
            Case True
                'ask user if they want to save their work first.
                Dim saveChanges As DialogResult = _
                    Utilities.ShowQuestionMessageYesNoCancel(FormWorkspace, My.Resources.MessageSaveChangesToCollection)

                'Cancel the closing if the user selects yes and the file cannot be saved,
                'or if they click cancel.
                Select Case saveChanges
                    Case DialogResult.Yes
                        If (Save() = True) Then
                            Return True
                        Else
                            Return False
                        End If
                    Case DialogResult.No
                        Return True
                    Case DialogResult.Cancel
                End Select
                Return False
            Case Else
                Return True
        End Select
    End Function

    ''' <summary>
    ''' Validates the grid first. With no file path it defers to SaveAs, which picks a path and
    ''' writes; otherwise it writes to the current path. If SaveCollection fails, no Return is
    ''' reached and the function returns the Boolean default False.
    ''' </summary>
    Private Function Save() As Boolean
        If (CheckForData() = False) Then
            Return False
        End If

        'Saves, not save as
        If m_filePath = String.Empty Then
            If (SaveAs() = True) Then
                m_documentChanged = False
                Return True
            Else
                Return False
            End If
        Else
            If (SaveCollection(m_filePath) = True) Then
                m_documentChanged = False
                Return True
            End If
        End If
    End Function

    Private Function SaveAs() As Boolean
        If (CheckForData() = False) Then
            Return False
        End If

        Dim saveDialog As New SaveFileDialog
        saveDialog.AddExtension = True
        saveDialog.ValidateNames = True
        saveDialog.OverwritePrompt = True
        saveDialog.DefaultExt = ".xml"
        saveDialog.FileName = "word problem names"
        saveDialog.Filter = "Problem Names Collection (*.xml)|*.xml"
        saveDialog.InitialDirectory = FileUtilities.AcquireDataDirectory()
        If (saveDialog.ShowDialog() = Windows.Forms.DialogResult.OK) Then
            If saveDialog.FileName Is Nothing Then
                saveDialog.Dispose()
                Return False
            End If
            ' The path is taken as soon as the dialog returns OK, before the write is attempted.
            m_filePath = saveDialog.FileName
        Else
            saveDialog.Dispose()
            Return False
        End If
        saveDialog.Dispose()

        Utilities.PauseForEvents(100)

        If (SaveCollection(m_filePath) = True) Then
            m_documentChanged = False
            Me.Text = "Problem Names:  " + m_filePath
            ' A successful Save As also stores the path in the settings, just as the OK button
            ' does.
            FormWorkspace.AppSettings.ProblemNamesFilePath = m_filePath
            Return True
        Else
            Return False
        End If

    End Function

    ''' <summary>
    ''' Rebuilds the list from the grid, then writes UTF-16 XML: three comments, a
    ''' ProblemNameCollection root holding application info, then a Names element with each name's
    ''' own XML. Returns True only after the flush. An IOException shows a warning and returns
    ''' False, and a null stream returns False with no message.
    ''' </summary>
    Private Function SaveCollection(ByVal filePath As String) As Boolean
        GridToCollection()

        Dim fileWrite As FileStream = Nothing
        Dim textWriter As XmlTextWriter = Nothing
        Try
            'Open the file for writing
            fileWrite = FileUtilities.OpenFileStreamWrite(filePath, False)
            If (fileWrite Is Nothing) Then
                Return False
            End If

            'Start the writer
            textWriter = New XmlTextWriter(fileWrite, System.Text.Encoding.Unicode)

            'Save the data in the grid
            DataGridViewX1.Update()
            With textWriter
                'Use indented formatting to make it easier to view in notepad.
                .Formatting = Formatting.Indented
                .Indentation = 4
                .WriteStartDocument()
                .WriteComment(My.Resources.TextCompanyWebsite)
                .WriteComment(My.Resources.TextCompanyEmail)
                .WriteComment(My.Resources.MessageXMLWarning)
                .WriteStartElement("ProblemNameCollection", "http://www.zallalor.com")
                ' These helpers return the writer, which is assigned back to textWriter; the With
                ' block keeps using the writer it captured at its start, because VB evaluates the
                ' With expression once.
                textWriter = XmlUtilities.WriteApplicationInfo(textWriter, "WordProblemNames")

                .WriteStartElement("Names", "http://www.zallalor.com")
                For Each pName As ProblemName In ProblemNames
                    textWriter = pName.WriteXml(textWriter)
                Next
                .WriteEndElement() 'Names
                .WriteEndElement() 'ProblemNameCollection
                .WriteEndDocument()
                .Flush()
            End With
            ButtonItemSave.Enabled = False
            Return True
        Catch ex As IOException
            Utilities.ShowWarningMessage("File could not be saved. Reason: " & ex.Message)
            'Cannot save file; return false
        Finally
            ' The Finally block runs on every path, including the early Return when the stream
            ' could not be opened.
            If (textWriter IsNot Nothing) Then
                ' Closing the xml writer automatically calls close on the underlying file stream.
                Try
                    textWriter.Close()
                Catch ex As IOException
                    'don't need to do anything here because we're closing anyway
                End Try
                textWriter = Nothing
            End If
            If (fileWrite IsNot Nothing) Then
                fileWrite.Close()
                fileWrite.Dispose()
            End If
        End Try
    End Function

#End Region 'File Commands

#Region " Private Methods "

    ''' <summary>
    ''' Passes only if at least one row has a non-empty name. CStr of an empty cell gives Nothing,
    ''' which VB's string comparison treats as equal to an empty string. For example, rows with the
    ''' names "", Nothing and "Ann" pass at the third row, while a grid whose name cells are all
    ''' blank shows the message and returns False.
    ''' </summary>
    Private Function CheckForData() As Boolean
        'Check if there is any data in the grid
        If (DataGridViewX1.Rows.Count < 1) Then
            Utilities.ShowInfoMessage(My.Resources.MessageNoItemsToSave)
            Return False
        Else
            Dim canSave As Boolean
            Dim rowx As DataGridViewRow
            For Each rowx In DataGridViewX1.Rows
                If CStr(rowx.Cells(1).Value) <> String.Empty Then
                    canSave = True
                    Exit For
                End If
            Next
            If canSave = True Then
                Return True
            Else
                Utilities.ShowInfoMessage(My.Resources.MessageNoItemsToSave)
                Return False
            End If
        End If
    End Function

    Private Function IsValidPattern(ByVal pattern As String) As Boolean
        Return True
    End Function
#End Region ' Private Methods
End Class
End Namespace
