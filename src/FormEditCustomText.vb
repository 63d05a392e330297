' Edits a collection of custom text items, shown one per row in the first column of a grid. It
' saves them as an XML file of Item elements, and loads them back from such files or from plain
' text files with one item per line. The grid's change events keep m_documentChanged and the Save
' button in step, while m_blockGridEvents silences those handlers during bulk loads so that
' loading does not mark the collection as changed. Actions that discard rows go through OkToClose,
' which may save first, and saving checks CheckForData before SaveData writes the file. The same
' grid feeds paged printing, whose progress is held in shared fields between PrintPage calls, and
' a spelling check that walks the rows and writes corrected text back into cells.
Imports System.ComponentModel
Imports System.IO
Imports System.Xml
Imports System.Xml.XPath
Imports Keyoti.RapidSpell
Imports System.Drawing.Printing
Imports System.Globalization

Public Class FormEditCustomText
    ''' <summary>
    ''' Set by user edits, inserts, removals, imports and merges, and cleared by a successful save,
    ''' a replacing open or a new collection; OkToClose reads it to decide whether to ask about
    ''' saving.
    ''' </summary>
    Private m_documentChanged As Boolean
    ''' <summary>
    ''' Full path of the file the rows came from or were last saved to. Empty means the rows have no
    ''' file yet, so SaveCollection routes to the Save As dialog and printed pages carry an empty
    ''' heading.
    ''' </summary>
    Private m_collectionFilePath As String = String.Empty
    ''' <summary>
    ''' Separate last-used folders for opening, saving and importing, each updated from the chosen
    ''' file's directory so each dialog reopens where its own last use ended.
    ''' </summary>
    Private m_currentOpenFolder As String = String.Empty
    Private m_currentSaveFolder As String = String.Empty
    Private m_currentImportFolder As String = String.Empty
    ''' <summary>
    ''' Starts True so the grid handlers ignore rows added before Load finishes. Bulk operations set
    ''' it True again and must set it back to False on every exit path, or later user edits would
    ''' stop marking the collection as changed.
    ''' </summary>
    Private m_blockGridEvents As Boolean = True
    ''' <summary>
    ''' Holds the grid's current editing control; declared WithEvents so its TextChanged handler
    ''' follows whichever text box the grid hands out in EditingControlShowing. It is Nothing until
    ''' the first cell enters edit mode.
    ''' </summary>
    Public WithEvents CurrentCellTextBox As AYTTextBox

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        Me.InitializeComponent()

        'Add any initialization after the InitializeComponent() call.
        Dim filePath As String = FileUtilities.AcquireCustomTextFilePath
        If (System.IO.File.Exists(filePath)) Then
            m_collectionFilePath = filePath
            OpenCollection(m_collectionFilePath, False)
        End If

    End Sub

    Private Sub FormEditCustomTextLoad(sender As Object, e As EventArgs) Handles MyBase.Load
        Me.ForeColor = FontUtilities.GetTextStyleColor


        ' Restores the size and position that FormClosing stored the last time this window closed.
        Me.Height = FormWorkspace.AppSettings.CustomTextEditorLocationSize.Height
        Me.Width = FormWorkspace.AppSettings.CustomTextEditorLocationSize.Width
        Me.Left = FormWorkspace.AppSettings.CustomTextEditorLocationSize.Left
        Me.Top = FormWorkspace.AppSettings.CustomTextEditorLocationSize.Top

        ' The same value seeds the starting folder of the open, save and import dialogs until the
        ' user picks a file elsewhere.
        m_currentOpenFolder = FileUtilities.AcquireCustomTextFilePath
        m_currentSaveFolder = m_currentOpenFolder
        m_currentImportFolder = m_currentOpenFolder

        ' Loading the dictionary also writes its name back to the settings, so the choice carries
        ' over to the next session.
        LoadDictionary(FormWorkspace.AppSettings.SpellingDictionaryName)

        ' Grid handlers only start tracking changes from here, after any startup load has filled
        ' the rows.
        m_blockGridEvents = False
    End Sub

#Region "Menu Event Handlers"
    ''' <summary>
    ''' The toolbar handlers only forward to the methods below, which hold the logic and the checks
    ''' for unsaved changes.
    ''' </summary>
    Private Sub ButtonItemNew_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ButtonItemNew.Click
        NewCollection()
    End Sub
    Private Sub ButtonItemOpen_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ButtonItemOpen.Click
        OpenDialog()
    End Sub
    Private Sub ButtonItemSave_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ButtonItemSave.Click
        SaveCollection()
    End Sub
    Private Sub ButtonItemSaveAs_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ButtonItemSaveAs.Click
        SaveCollectionAs()
    End Sub

    Private Sub ButtonItemPrint_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonItemPrint.Click
        ' Printing and preview share PrintDocument1, so each run starts with BeginPrint resetting
        ' the page counter and row position.
        Using dialog = New PrintDialog
            dialog.Document = PrintDocument1

            If (dialog.ShowDialog() = DialogResult.OK) Then
                PrintDocument1.Print()
            End If
        End Using
    End Sub

    Private Sub ButtonItemPrintPreview_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonItemPrintPreview.Click
        Using previewDialog = New PrintPreviewDialog
            previewDialog.Document = PrintDocument1
            previewDialog.ShowDialog()
        End Using
    End Sub

    Private Sub ButtonItemPaste_Click(sender As Object, e As EventArgs) Handles ButtonItemPaste.Click
        TextEdit("Paste")
    End Sub

    Private Sub ButtonItemCut_Click(sender As Object, e As EventArgs) Handles ButtonItemCut.Click
        TextEdit("Cut")
    End Sub

    Private Sub ButtonItemCopy_Click(sender As Object, e As EventArgs) Handles ButtonItemCopy.Click
        TextEdit("Copy")
    End Sub

    Private Sub ButtonItemInsertRowAbove_Click(sender As Object, e As EventArgs) Handles ButtonItemInsertRowAbove.Click
        InsertRow()
    End Sub

    Private Sub ButtonItemDeleteRows_Click(sender As Object, e As EventArgs) Handles ButtonItemDeleteRows.Click
        DeleteSelectedRows()
    End Sub

    Private Sub ButtonItemImport_Click(sender As Object, e As EventArgs) Handles ButtonItemImport.Click
        ImportList()
    End Sub

    Private Sub ButtonItemSpelling_Click(sender As Object, e As EventArgs) Handles ButtonItemSpelling.Click
        CheckGridSpelling()
    End Sub

    Private Sub ButtonItemThesaurus_Click(sender As Object, e As EventArgs) Handles ButtonItemThesaurus.Click
        Using thesaurusForm = New FormThesaurus
            thesaurusForm.ShowDialog()
        End Using
    End Sub

    Private Sub ButtonItemOptions_Click(sender As Object, e As EventArgs)
        ShowOptions()
    End Sub

    Private Sub ButtonItemHelp_Click(sender As Object, e As EventArgs)
    End Sub
#End Region

    ''' <summary>
    ''' Enables/disables the Save menu item
    ''' </summary>
    Private Sub EnableSaveMenu(enable As Boolean)
        ButtonItemSave.Enabled = enable
    End Sub

    ''' <summary>
    ''' Enables/disables menu items
    ''' </summary>
    Private Sub EnableGeneralMenu(enable As Boolean)
        ' With no rows the buttons are turned off whatever enable says, so a caller passing True
        ' cannot enable printing, spelling or row commands on an empty grid.
        If DataGridView1.Rows.Count > 0 Then
            ButtonItemDeleteRows.Enabled = enable
            ButtonItemInsertRowAbove.Enabled = enable
            ButtonItemPrint.Enabled = enable
            ButtonItemPrintPreview.Enabled = enable
            ButtonItemSpelling.Enabled = enable
        Else
            ButtonItemDeleteRows.Enabled = False
            ButtonItemInsertRowAbove.Enabled = False
            ButtonItemPrint.Enabled = False
            ButtonItemPrintPreview.Enabled = False
            ButtonItemSpelling.Enabled = False
        End If
    End Sub

    ''' <summary>
    ''' Called when a cell's editor appears; Paste is enabled only when the clipboard holds text.
    ''' </summary>
    Private Sub EnableEditMenu()
        ButtonItemCut.Enabled = True
        ButtonItemCopy.Enabled = True
        CutToolStripMenuItem.Enabled = True
        CopyToolStripMenuItem.Enabled = True
        UpdatePasteCommand()
    End Sub

    Private Sub DisableEditMenu()
        ButtonItemCut.Enabled = False
        ButtonItemCopy.Enabled = False
        CutToolStripMenuItem.Enabled = False
        CopyToolStripMenuItem.Enabled = False
        ButtonItemPaste.Enabled = False
        PasteToolStripMenuItem.Enabled = False
    End Sub

    ''' <summary>
    ''' Checked again after every cut or copy, since those change the clipboard.
    ''' </summary>
    Private Sub UpdatePasteCommand()
        If My.Computer.Clipboard.ContainsText Then
            ButtonItemPaste.Enabled = True
            PasteToolStripMenuItem.Enabled = True
        Else
            ButtonItemPaste.Enabled = False
            PasteToolStripMenuItem.Enabled = False
        End If
    End Sub

    Private Sub ShowOptions()
    End Sub

    ''' <summary>
    ''' Manage the traditional Cut, Copy and Paste functions
    ''' </summary>
    ''' <param name="edit">The required action</param>
    Private Sub TextEdit(edit As String)
        ' Does nothing unless a cell is being edited, since only then is there a text box to act
        ' on.
        Dim currentCell As DataGridViewCell = DataGridView1.CurrentCell

        If Not currentCell Is Nothing Then
            If currentCell.IsInEditMode Then
                ' While a cell is in edit mode the grid's editing text box is the active control,
                ' and the cast depends on that. The box's text is then written into the cell so
                ' the result is stored without waiting for the edit to end.
                Dim editTextBox = CType(ActiveControl, TextBox)
                Select Case edit
                    Case "Cut"
                        editTextBox.Cut()
                    Case "Copy"
                        editTextBox.Copy()
                    Case "Paste"
                        editTextBox.Paste()
                End Select
                currentCell.Value = editTextBox.Text
                UpdatePasteCommand()
            End If
        End If

    End Sub

    ''' <summary>
    ''' Moves the current cell to the first row whose first-column text equals the given text; with
    ''' no match the current cell stays where it was.
    ''' </summary>
    Public Sub SelectText(text As String)
        For Each row As DataGridViewRow In DataGridView1.Rows
            If row.Cells(0).Value IsNot Nothing AndAlso row.Cells(0).Value.ToString = text Then
                DataGridView1.CurrentCell = DataGridView1.Rows(row.Index).Cells(0)
                Exit For
            End If
        Next
    End Sub

    Private Sub FormEditCustomTextFormClosing(ByVal sender As System.Object, ByVal e As CancelEventArgs) Handles MyBase.FormClosing
        ' Window geometry is stored only when the close goes ahead; a canceled close leaves the
        ' settings untouched.
        If OkToClose() Then
            e.Cancel = False
            FormWorkspace.AppSettings.CustomTextEditorLocationSize.Height = Me.Height
            FormWorkspace.AppSettings.CustomTextEditorLocationSize.Width = Me.Width
            FormWorkspace.AppSettings.CustomTextEditorLocationSize.Left = Me.Left
            FormWorkspace.AppSettings.CustomTextEditorLocationSize.Top = Me.Top
        Else
            e.Cancel = True
        End If
    End Sub

    ''' <summary>
    ''' Returns True only when the rows were written. An unnamed collection goes through
    ''' SaveCollectionAs; when SaveData fails, the function reaches its end and returns the default
    ''' False.
    ''' </summary>
    Private Function SaveCollection() As Boolean
        If Not CheckForData() Then
            Return False
        ElseIf m_collectionFilePath = String.Empty Then
            If SaveCollectionAs() Then
                Return True
            Else
                Return False
            End If
        Else
            If SaveData(m_collectionFilePath) Then
                Return True
            End If
        End If
    End Function

    ''' <summary>
    ''' Asks for a file name, suggesting the current file's name or a default one, then saves. The
    ''' path, save folder and title are updated before writing, so a failed write still leaves the
    ''' new path as the current file.
    ''' </summary>
    Private Function SaveCollectionAs() As Boolean
        If Not CheckForData() Then
            Return False
        Else
            Dim saveFileDialog1 As New System.Windows.Forms.SaveFileDialog()
            saveFileDialog1.AddExtension = True
            saveFileDialog1.ValidateNames = True
            If m_collectionFilePath = String.Empty Then
                saveFileDialog1.FileName = "Custom Text Collection 1"
            Else
                saveFileDialog1.FileName = System.IO.Path.GetFileName(m_collectionFilePath)
            End If
            ' With AddExtension set, this default is appended when the typed name has no
            ' extension.
            saveFileDialog1.DefaultExt = ".vqr"
            saveFileDialog1.Filter = "Custom Text Collection (*.vqr)|*.vqr"
            saveFileDialog1.InitialDirectory = m_currentSaveFolder

            If (saveFileDialog1.ShowDialog() = System.Windows.Forms.DialogResult.OK) Then
                If saveFileDialog1.FileName Is Nothing Then
                    Return False
                Else
                    m_collectionFilePath = saveFileDialog1.FileName
                    m_currentSaveFolder = System.IO.Path.GetDirectoryName(saveFileDialog1.FileName)
                    Me.Text = "Custom Text:  " & System.IO.Path.GetFileName(saveFileDialog1.FileName)
                End If
            Else
                Return False
            End If
            saveFileDialog1.Dispose()

            '   Hack - to force colour schemes to work. Need to do this so this dialog can close
            Utilities.PauseForEvents(100)

            If SaveData(m_collectionFilePath) Then
                Return True
            End If
        End If
    End Function

    ''' <summary>
    ''' Rewrites the whole file from the grid and returns True only after the writer is flushed. An
    ''' IOException shows a warning and returns the default False, and the Finally block closes
    ''' writer and stream and restores the cursor on every path.
    ''' </summary>
    Private Function SaveData(filePath As String) As Boolean
        If filePath = String.Empty Then
            Return False
        Else
            Dim outputStream As FileStream = Nothing
            Dim xmlDoc As XmlTextWriter = Nothing
            Try
                System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.WaitCursor
                outputStream = FileUtilities.OpenFileStreamWrite(filePath, False)

                If outputStream Is Nothing Then
                    Return False
                End If
                xmlDoc = XmlUtilities.GetNewXmlTextWriter(outputStream)
                If xmlDoc Is Nothing Then
                    Return False
                End If

                ' Root element in a namespace, followed by one Item element per non-empty row in
                ' grid order.
                xmlDoc.WriteStartElement("CustomText", "Contoso Education")
                For Each row As DataGridViewRow In DataGridView1.Rows
                    Try
                        ' The placeholder row at the bottom holds no item and is never written.
                        If row.IsNewRow Then
                            Continue For
                        End If
                        ' A row whose cell value is Nothing throws here and is passed over by the
                        ' empty Catch, so it is left out just like an empty row.
                        If row.Cells(0).Value.ToString <> String.Empty Then
                            xmlDoc.WriteElementString("Item", row.Cells(0).Value.ToString)
                        End If
                    Catch ex As NullReferenceException

                    End Try
                Next
                xmlDoc.WriteEndElement()
                xmlDoc.WriteEndDocument()
                xmlDoc.Flush()
                ' Only a completed write clears the changed flag and disables Save.
                m_documentChanged = False
                EnableSaveMenu(False)
                Return True
            Catch ex As IOException
                Utilities.ShowWarningMessage("File could not be saved. Reason: " + ex.Message)
            Finally
                If Not xmlDoc Is Nothing Then
                    Try
                        ' Closing the writer can throw while flushing; that is swallowed so the
                        ' stream below still gets closed.
                        xmlDoc.Close()
                    Catch ex As IOException
                    End Try
                    xmlDoc = Nothing
                End If
                If Not outputStream Is Nothing Then
                    outputStream.Close()
                    outputStream.Dispose()
                End If
                System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.Default
            End Try
        End If
    End Function

    Private Sub OpenDialog()
        '   Load File
        Dim combineCollections As Boolean
        ' A count above one means at least one row besides the placeholder. Yes replaces the rows,
        ' No merges the file's items after the existing ones, and Cancel stops.
        If DataGridView1.Rows.Count > 1 Then

            Select Case Utilities.ShowQuestionMessageYesNoCancel(Me, My.Resources.MessageCloseTheCurrentCollection1 + vbCrLf + vbCrLf + _
                                                                 My.Resources.MessageCloseTheCurrentCollection2)
                Case System.Windows.Forms.DialogResult.Yes
                Case System.Windows.Forms.DialogResult.No
                    combineCollections = True
                Case System.Windows.Forms.DialogResult.Cancel
                    Return
            End Select
        End If
        ' Unsaved changes are offered for saving only when the rows are about to be replaced; a
        ' merge keeps them in the grid.
        If Not combineCollections Then
            If Not OkToClose() Then
                Return
            End If
        End If
        Dim collectionFile As String = String.Empty
        Dim openDialog As New System.Windows.Forms.OpenFileDialog()
        openDialog.ValidateNames = True
        openDialog.InitialDirectory = m_currentOpenFolder
        openDialog.Filter = "Custom Text Collection (*.vqr)|*.vqr"
        If (openDialog.ShowDialog() = System.Windows.Forms.DialogResult.OK) Then
            If openDialog.FileName Is Nothing Then
                Return
            Else
                collectionFile = openDialog.FileName
                m_currentOpenFolder = System.IO.Path.GetDirectoryName(collectionFile)
            End If
        Else
            Return
        End If
        openDialog.Dispose()

        '   Hack - to force colour schemes to work. Need to do this so this dialog can close
        Utilities.PauseForEvents(100)

        ' Runs after the dialog is disposed and the pause has let the screen repaint.
        OpenCollection(collectionFile, combineCollections)
    End Sub

    ''' <summary>
    ''' Reads a collection file into the grid, either replacing the rows or appending to them. An
    ''' empty or missing path, an unopened stream or malformed XML leaves the grid as it was; XML
    ''' errors also show a warning.
    ''' </summary>
    Private Sub OpenCollection(filePath As String, combineCollections As Boolean)
        If filePath = String.Empty Then
            Return
        End If
        If Not System.IO.File.Exists(filePath) Then
            Return
        End If

        Dim inputStream As FileStream = Nothing
        Dim rowCount As Integer
        Try
            inputStream = FileUtilities.OpenFileStreamReadOnly(filePath, False)
            If inputStream Is Nothing Then
                Return
            End If

            Dim xmlDoc As XmlDocument = New XmlDocument()
            ' With no resolver, loading cannot pull in external entities or DTDs named by the
            ' file.
            xmlDoc.XmlResolver = Nothing
            Try
                xmlDoc.Load(inputStream)
            Catch e As XmlException
                Utilities.ShowWarningMessage("File cannot be accessed. Reason: " + e.Message)
                Return
            End Try
            Dim navigator As XPathNavigator = xmlDoc.CreateNavigator()
            If navigator Is Nothing Then
                Return
            End If

            ' Blocks the grid handlers so the bulk add below does not update menus and flags per
            ' row; the Finally block clears it again.
            m_blockGridEvents = True
            Cursor.Current = System.Windows.Forms.Cursors.WaitCursor
            Dim ItemSet As XPathNodeIterator = navigator.Select("/CustomText")
            Dim Item As XPathNavigator = ItemSet.Current
            ' Each descendant text node, whatever element holds it, becomes one row in document
            ' order.
            Dim rootChildren As XPathNodeIterator = Item.SelectDescendants(XPathNodeType.Text, False)

            Dim itemValue As String
            If Not combineCollections Then
                DataGridView1.Rows.Clear()
            End If

            DataGridView1.SuspendLayout()

            While rootChildren.MoveNext()
                rowCount += 1
                itemValue = rootChildren.Current.Value.ToString
                DataGridView1.Rows.Add(New [Object]() {itemValue})
            End While

            DataGridView1.ResumeLayout()

            ' A replace takes on the file's path and counts as unchanged. A merge has no single
            ' source file, so the path is cleared and the rows count as changed, sending the next
            ' save through Save As.
            If Not combineCollections Then
                m_documentChanged = False
                EnableSaveMenu(False)
                m_collectionFilePath = filePath
                Me.Text = "Custom Text:  " & System.IO.Path.GetFileName(filePath)
            Else
                m_documentChanged = True
                EnableSaveMenu(True)
                m_collectionFilePath = String.Empty
                Me.Text = "Custom Text"
            End If
            ' Called here because events are blocked, so RowsAdded cannot set the menu state for
            ' this load.
            EnableGeneralMenu(True)
        Finally
            If Not inputStream Is Nothing Then
                inputStream.Close()
                inputStream.Dispose()
            End If
            Cursor.Current = System.Windows.Forms.Cursors.Default
            m_blockGridEvents = False
        End Try
    End Sub

    ''' <summary>
    ''' Reads a plain text file with one item per line into the grid, replacing or appending as
    ''' OpenDialog does. The result is never tied to a file: the path is cleared and the rows are
    ''' marked changed, so saving asks for a .vqr name.
    ''' </summary>
    Private Sub ImportList()
        Dim combineCollections As Boolean
        If DataGridView1.Rows.Count > 1 Then

            Select Case Utilities.ShowQuestionMessageYesNoCancel(Me, My.Resources.MessageCloseTheCurrentCollection1 + vbCrLf + vbCrLf + _
                                                                 My.Resources.MessageCloseTheCurrentCollection2)
                Case System.Windows.Forms.DialogResult.Yes
                Case System.Windows.Forms.DialogResult.No
                    combineCollections = True
                Case System.Windows.Forms.DialogResult.Cancel
                    Return
            End Select
        End If
        If Not combineCollections Then
            If Not OkToClose() Then
                Return
            End If
        End If

        Dim collectionFile As String = String.Empty
        Dim openDialog As New System.Windows.Forms.OpenFileDialog()
        openDialog.ValidateNames = True
        openDialog.InitialDirectory = m_currentImportFolder
        openDialog.Filter = "Text (*.txt)|*.txt"
        If (openDialog.ShowDialog() = System.Windows.Forms.DialogResult.OK) Then
            If openDialog.FileName Is Nothing Then
                Return
            Else
                collectionFile = openDialog.FileName
                m_currentImportFolder = System.IO.Path.GetDirectoryName(collectionFile)
            End If
        Else
            Return
        End If
        openDialog.Dispose()

        '   Hack - to force colour schemes to work. Need to do this so this dialog can close
        Utilities.PauseForEvents(100)

        Dim i As Integer
        Dim rowCount As Integer
        If Not combineCollections Then
            DataGridView1.Rows.Clear()
        End If

        Dim reader As StreamReader = Nothing

        Try
            ' System.Text.Encoding.Default is the fallback; the True argument lets a byte order
            ' mark at the start of the file choose the encoding instead.
            reader = New StreamReader(collectionFile, System.Text.Encoding.Default, True)

        Catch e As ArgumentNullException
            Utilities.ShowWarningMessage("File cannot be accessed. Reason: " + e.Message)
            Return
        Catch e As ArgumentException
            Utilities.ShowWarningMessage("File cannot be accessed. Reason: " + e.Message)
            Return
        Catch e As NotSupportedException
            Utilities.ShowWarningMessage("File cannot be accessed. Reason: " + e.Message)
            Return
        Catch e As DirectoryNotFoundException
            Utilities.ShowWarningMessage("File cannot be accessed. Reason: " + e.Message)
            Return
        Catch e As FileNotFoundException
            Utilities.ShowWarningMessage("File cannot be accessed. Reason: " + e.Message)
            Return
        Catch e As IOException
            Utilities.ShowWarningMessage("File cannot be accessed. Reason: " + e.Message)
            Return
        End Try

        Cursor.Current = System.Windows.Forms.Cursors.WaitCursor
        m_blockGridEvents = True

        Dim TextLine As String = String.Empty
        Dim arrText() As String = Nothing
        Dim itemValue As String
        ' Reads until ReadLine returns Nothing at end of file, skipping empty lines. An
        ' IOException shows a warning and an OutOfMemoryException ends reading silently; either
        ' way the lines read so far are kept. Example: lines a, blank, b give arrText(0) = a,
        ' arrText(1) = b and rowCount 2.
        Do
            Try
                TextLine = reader.ReadLine()
                If Not TextLine = String.Empty Then
                    ' The array is kept one slot larger than the item count; only indexes below
                    ' rowCount are read later.
                    ReDim Preserve arrText(rowCount + 1)
                    arrText(rowCount) = TextLine
                    rowCount += 1
                End If
            Catch e As IOException
                Utilities.ShowWarningMessage("File cannot be accessed. Reason: " + e.Message)
                TextLine = Nothing
            Catch e As OutOfMemoryException
                TextLine = Nothing
            End Try
        Loop Until TextLine Is Nothing
        reader.Close()
        ' arrText stays Nothing when every line was empty. The cursor and event flag are reset
        ' here because this exit skips the end of the method.
        If arrText Is Nothing Then
            Utilities.ShowWarningMessage("File has no readable data.")
            Cursor.Current = System.Windows.Forms.Cursors.Default
            m_blockGridEvents = False
            Return
        End If
        ' Only the first rowCount entries are filled, so the spare slot is never read.
        For i = 0 To rowCount - 1
            If Not arrText(i) = String.Empty Then
                itemValue = arrText(i)
                DataGridView1.Rows.Add(New [Object]() {itemValue})
            End If
        Next
        m_collectionFilePath = String.Empty
        Me.Text = "Custom Text"
        m_documentChanged = True
        EnableSaveMenu(True)
        EnableGeneralMenu(True)

        Cursor.Current = System.Windows.Forms.Cursors.Default
        m_blockGridEvents = False
    End Sub

    ''' <summary>
    ''' Clears the grid for a fresh, unnamed collection once OkToClose allows it; a refusal restores
    ''' the cursor and event flag before leaving.
    ''' </summary>
    Private Sub NewCollection()
        m_blockGridEvents = True
        Cursor.Current = System.Windows.Forms.Cursors.WaitCursor
        If Not OkToClose() Then
            Cursor.Current = System.Windows.Forms.Cursors.Default
            m_blockGridEvents = False
            Return
        End If
        DataGridView1.Rows.Clear()
        m_documentChanged = False
        EnableSaveMenu(False)
        EnableGeneralMenu(False)
        m_collectionFilePath = String.Empty
        Me.Text = "Custom Text"
        Cursor.Current = System.Windows.Forms.Cursors.Default
        m_blockGridEvents = False
    End Sub

    ''' <summary>
    ''' Returns True when the current rows may be discarded: nothing changed, the user declined to
    ''' save, or the save succeeded. Cancel, or a save that fails or is canceled in its dialog,
    ''' returns False and keeps the rows.
    ''' </summary>
    Private Function OkToClose() As Boolean
        If Not m_documentChanged Then
            Return True
        End If

        Dim answer As System.Windows.Forms.DialogResult = Utilities.ShowQuestionMessageYesNoCancel(Me, My.Resources.MessageSaveChangesToCollection)

        '   Save
        Select Case answer
            Case System.Windows.Forms.DialogResult.Yes
                If SaveCollection() Then
                    Return True
                Else
                    Return False
                End If

                '   Dont save
            Case System.Windows.Forms.DialogResult.No
                Return True
            Case System.Windows.Forms.DialogResult.Cancel
                '   Don't save, don't close
        End Select
        Return False
    End Function


    ''' <summary>
    ''' Warns and returns False when no row has text. CStr of Nothing gives an empty string in
    ''' Visual Basic, so the placeholder and rows without values count as empty. Example: rows "",
    ''' "tea" and the placeholder return True at the second row.
    ''' </summary>
    Private Function CheckForData() As Boolean
        If DataGridView1.Rows.Count < 1 Then
            Utilities.ShowWarningMessage(My.Resources.MessageNoItemsToSave)
            Return False
        Else
            Dim namedItems As Boolean
            For Each row As DataGridViewRow In DataGridView1.Rows
                If Not CStr(row.Cells(0).Value) = String.Empty Then
                    namedItems = True
                    Exit For
                End If
            Next
            If namedItems Then
                Return True
            Else
                Utilities.ShowWarningMessage(My.Resources.MessageNoItemsToSave)
                Return False
            End If
        End If
    End Function

    Private Sub InsertRow()
        ' Acts only when at least one row is selected; otherwise nothing is inserted.
        If DataGridView1.SelectedRows.Count > 0 Then
            Dim row As New DataGridViewRow
            row.CreateCells(DataGridView1)
            row.Cells(0).Value = String.Empty
            Dim selectedRow As DataGridViewRow = DataGridView1.SelectedRows(0)
            ' Inserting at the selected row's index puts the new empty row above it. Example: with
            ' row 3 selected, the new row takes index 3 and the old one moves to 4.
            DataGridView1.Rows.Insert(selectedRow.Index, row)
            DataGridView1.Update()
            DataGridView1.Refresh()
            m_documentChanged = True
        End If
    End Sub

    Private Sub DeleteSelectedRows()
        ' The selected rows are taken first because each removal can clear the selection. The
        ' new-row placeholder cannot be removed and is skipped.
        Dim selectedRows As DataGridViewRow() = DataGridView1.SelectedRows.Cast(Of DataGridViewRow)().ToArray()
        ' Rows.Remove raises RowsRemoved, which marks the collection as changed. The
        ' UserDeletingRow confirmation is raised only for deletes made by the user in the grid, so
        ' this path asks nothing.
        For r As Integer = selectedRows.Length - 1 To 0 Step -1
            Dim row As DataGridViewRow = selectedRows(r)
            If Not row.IsNewRow Then
                DataGridView1.Rows.Remove(row)
            End If
        Next
        DataGridView1.Refresh()
    End Sub


    ''' <summary>
    ''' Edit commands apply only to an open cell editor, so they are turned off when editing ends.
    ''' </summary>
    Private Sub DataGridViewCellEndEdit(ByVal sender As Object, ByVal e As DataGridViewCellEventArgs) Handles DataGridView1.CellEndEdit
        If m_blockGridEvents Then
            Exit Sub
        End If
        DisableEditMenu()
    End Sub

    Private Sub DataGridView1_EditingControlShowing(sender As Object, e As System.Windows.Forms.DataGridViewEditingControlShowingEventArgs) Handles DataGridView1.EditingControlShowing

        ' The grid can hand out its editing control again for other cells, so the field and its
        ' context menu are set each time an editor appears.
        If TypeOf e.Control Is AYTTextBox Then
            Me.CurrentCellTextBox = CType(e.Control, AYTTextBox)
            Me.CurrentCellTextBox.ContextMenuStrip = Me.ContextMenuStripText
            EnableEditMenu()
        End If
    End Sub

    ''' <summary>
    ''' A row added by the user enables the Save and general menus; bulk loads block this handler
    ''' and set the menus themselves.
    ''' </summary>
    Private Sub DataGridView1_RowsAdded(ByVal sender As Object, ByVal e As DataGridViewRowsAddedEventArgs) Handles DataGridView1.RowsAdded
        If m_blockGridEvents Then
            Exit Sub
        End If
        EnableGeneralMenu(True)
        EnableSaveMenu(True)
    End Sub

    ''' <summary>
    ''' Marks the collection as changed. Setting a cell value in code, as TextEdit and the spelling
    ''' check do, also raises this event while events are unblocked.
    ''' </summary>
    Private Sub DataGridView1_CellValueChanged(sender As Object, e As System.Windows.Forms.DataGridViewCellEventArgs) Handles DataGridView1.CellValueChanged
        If m_blockGridEvents Then
            Exit Sub
        End If
        EnableSaveMenu(True)
        m_documentChanged = True

    End Sub

    ''' <summary>
    ''' Raised for each row the user deletes from the grid; answering No cancels that row's removal.
    ''' </summary>
    Private Sub DataGridView1_UserDeletingRow(sender As Object, e As System.Windows.Forms.DataGridViewRowCancelEventArgs) Handles DataGridView1.UserDeletingRow
        Dim confirm As DialogResult = Utilities.ShowWarningMessageYesNo("Remove the selected row(s)?")
        If confirm = DialogResult.No Then
            e.Cancel = True
        End If
    End Sub

    Private Sub DataGridView1_RowsRemoved(ByVal sender As Object, ByVal e As DataGridViewRowsRemovedEventArgs) Handles DataGridView1.RowsRemoved
        If m_blockGridEvents Then
            Exit Sub
        End If
        EnableSaveMenu(True)
        m_documentChanged = True
    End Sub


    ''' <summary>
    ''' Draws each row's 1-based number in its header after the row is painted, skipping the current
    ''' row and the placeholder row at the bottom.
    ''' </summary>
    Private Sub DataGridView1RowPostPaint(ByVal sender As Object, _
                                          ByVal e As System.Windows.Forms.DataGridViewRowPostPaintEventArgs) _
                                          Handles DataGridView1.RowPostPaint
        If m_blockGridEvents Then
            Exit Sub
        End If
        If DataGridView1.Rows.Count = 0 Then Exit Sub
        If DataGridView1.CurrentRow Is Nothing Then Exit Sub
        If DataGridView1.CurrentRow.Index = e.RowIndex Then Exit Sub
        ' Don't paint the empty row at the bottom
        If e.RowIndex = DataGridView1.RowCount - 1 Then Return


        Using b As New SolidBrush(DataGridView1.RowHeadersDefaultCellStyle.ForeColor)
            ' Example: e.RowIndex 4 is drawn as 5.
            Dim rowIdx As String = (e.RowIndex + 1).ToString(CultureInfo.CurrentUICulture)

            Dim stringSize As SizeF = e.Graphics.MeasureString(rowIdx, DataGridView1.Font)
            ' Widens the header column when a number no longer fits, with 4 pixels to spare; it
            ' never narrows it. Example: a measured width of 18.3 needs CInt(22.3) = 22 pixels.
            If DataGridView1.RowHeadersWidth < CInt(stringSize.Width + 4) Then
                DataGridView1.RowHeadersWidth = CInt(stringSize.Width + 4)
            End If
            e.Graphics.DrawString(rowIdx, DataGridView1.Font, b, e.RowBounds.Location.X + 1, e.RowBounds.Y + 1)
        End Using
    End Sub


#Region "Printing"

    ''' <summary>
    ''' Print state shared by BeginPrint, PrintPage and DrawFooter. PrintPage is called once per
    ''' page and resumes from m_RowPosition, while m_PageNumber drives both the footer and the
    ''' one-time column layout on page 1.
    ''' </summary>
    Private m_StringFormat As StringFormat
    Private m_TotalWidth As Integer
    Private m_RowPosition As Integer
    Private m_IsNewPage As Boolean
    Private m_PageNumber As Integer
    Private Sub PrintDocument1BeginPrint(sender As Object, E As PrintEventArgs) Handles PrintDocument1.BeginPrint
        m_StringFormat = New StringFormat
        m_StringFormat.Alignment = StringAlignment.Near
        m_StringFormat.LineAlignment = StringAlignment.Center
        m_StringFormat.Trimming = StringTrimming.EllipsisCharacter
        ' Sum of the column widths, used by PrintPage to scale the columns to the page's margin
        ' width.
        m_TotalWidth = 0
        For Each Col As DataGridViewColumn In DataGridView1.Columns
            m_TotalWidth += Col.Width
        Next
        m_PageNumber = 1
        m_IsNewPage = True
        m_RowPosition = 0
    End Sub

    Private Sub PrintDocument1PrintPage(ByVal sender As Object, ByVal e As PrintPageEventArgs) _
        Handles PrintDocument1.PrintPage

        ' Static locals keep the column layout between page calls and between print jobs; they are
        ' rebuilt only while m_PageNumber is 1.
        Static ColumnLefts As New ArrayList()
        Static ColumnWidths As New ArrayList()
        Static ColumnTypes As New ArrayList()
        Static RowHeight As Integer

        Dim Top As Integer = e.MarginBounds.Top
        Dim Left As Integer = e.MarginBounds.Left - 10
        Static ColWidth As Integer
        Dim gridCell As DataGridViewCell

        If m_PageNumber = 1 Then
            ColumnLefts.Clear()
            ColumnWidths.Clear()
            ColumnTypes.Clear()

            For Each GridCol As DataGridViewColumn In DataGridView1.Columns
                Try
                    ' The expression reduces to column width times margin width divided by total
                    ' width, so the columns fill the margin in proportion. Example: columns of 100
                    ' and 300 on a 600-wide margin print as 150 and 450. ColWidth keeps the last
                    ' column's value for the row height measurement below.
                    ColWidth = CShort(Math.Floor((GridCol.Width / m_TotalWidth * m_TotalWidth) * (e.MarginBounds.Width / m_TotalWidth)))
                    ColumnLefts.Add(Left)
                    ColumnWidths.Add(ColWidth)
                    ColumnTypes.Add(GridCol.GetType())
                    Left += ColWidth
                Catch ex As NullReferenceException

                End Try
            Next

        End If
        Dim s As String = String.Empty
        ' Stops before the last grid row, the placeholder, and resumes at m_RowPosition on the
        ' next page call.
        While m_RowPosition < DataGridView1.Rows.Count - 1
            Try
                Dim gridRow As DataGridViewRow = DataGridView1.Rows(m_RowPosition)
                s = CStr(gridRow.Cells(0).Value)
                ' Empty text is measured as "no value" so a blank row still gets a one-line
                ' height; the drawn text comes from the cells below.
                If s.Trim = String.Empty Then s = "no value"
                ' Row height is the text's wrapped height at the column width plus 11 pixels of
                ' padding.
                RowHeight = StringUtilities.GetStringHeight(s, DataGridView1.Font, ColWidth) + 11

                ' Breaks the page when the row would reach the bottom margin. Example: a top
                ' margin of 100 and a height of 900 break once Top plus RowHeight reaches 1000.
                ' m_RowPosition is not advanced, so this row prints first on the next page.
                If Top + RowHeight >= e.MarginBounds.Height + e.MarginBounds.Top Then

                    DrawFooter(e)

                    m_IsNewPage = True
                    m_PageNumber += 1
                    e.HasMorePages = True
                    Return

                Else

                    ' A new page first gets the file name above the top margin, then a shaded
                    ' header row sized like the first data row on the page.
                    If m_IsNewPage Then

                        Dim heading1 As String = String.Empty
                        If m_collectionFilePath <> String.Empty Then
                            heading1 = System.IO.Path.GetFileName(m_collectionFilePath)
                        End If


                        Using headingFont As New Font(DataGridView1.Font, FontStyle.Bold)
                            ' The heading's baseline area sits its measured height plus 13 pixels
                            ' above the top margin, so it prints in the margin; an unnamed
                            ' collection gets an empty heading.
                            e.Graphics.DrawString(heading1, headingFont, Brushes.Black,
                                e.MarginBounds.Left - 10, e.MarginBounds.Top - e.Graphics.MeasureString(heading1,
                                headingFont, e.MarginBounds.Width).Height - 13)
                        End Using

                        Top = e.MarginBounds.Top

                        Dim gridColIndex As Integer = 0
                        For Each GridCol As DataGridViewColumn In DataGridView1.Columns
                            Try
                                e.Graphics.FillRectangle(Brushes.LightGray,
                                    New Rectangle(ColumnLefts(gridColIndex), Top, ColumnWidths(gridColIndex), _
                                    RowHeight))

                                e.Graphics.DrawRectangle(Pens.Black,
                                    New Rectangle(ColumnLefts(gridColIndex), Top, ColumnWidths(gridColIndex), _
                                    RowHeight))

                                Using headerBrush As New SolidBrush(GridCol.InheritedStyle.ForeColor)
                                    e.Graphics.DrawString(GridCol.HeaderText, GridCol.InheritedStyle.Font,
                                        headerBrush,
                                        New RectangleF(ColumnLefts(gridColIndex), Top, ColumnWidths(gridColIndex),
                                         RowHeight), m_StringFormat)
                                End Using
                                gridColIndex += 1
                            Catch ex As NullReferenceException

                            End Try
                        Next

                        '   Done with headers
                        m_IsNewPage = False
                        ' Data rows start below the header row.
                        Top += RowHeight
                    End If

                    Dim gridCellIndex As Integer = 0
                    For Each gridCell In gridRow.Cells
                        Try
                            Using cellBrush As New SolidBrush(gridCell.InheritedStyle.ForeColor)
                                e.Graphics.DrawString(gridCell.Value.ToString, gridCell.InheritedStyle.Font,
                                    cellBrush,
                                    New RectangleF(ColumnLefts(gridCellIndex), Top, ColumnWidths(gridCellIndex),
                                    RowHeight), m_StringFormat)
                            End Using
                            e.Graphics.DrawRectangle(Pens.Black, New Rectangle(ColumnLefts(gridCellIndex), Top, _
                                ColumnWidths(gridCellIndex), RowHeight))
                            gridCellIndex += 1
                        Catch ex As NullReferenceException

                        End Try
                    Next

                    Top += RowHeight
                    m_RowPosition += 1
                End If
            Catch ex As NullReferenceException
                ' A failure on the row as a whole skips that row, so printing moves on instead of
                ' retrying it forever.
                m_RowPosition += 1
            End Try
        End While

        ' Reached only when every row is drawn, so this is the last page.
        DrawFooter(e)

        e.HasMorePages = False

    End Sub

    Private Sub DrawFooter(e As System.Drawing.Printing.PrintPageEventArgs)
        Dim PageLabel As String = "Page " & m_PageNumber

        e.Graphics.DrawString(My.Application.Info.ProductName, DataGridView1.Font, Brushes.Black,
            (e.MarginBounds.Left - 10) + (e.MarginBounds.Width - e.Graphics.MeasureString(
            My.Application.Info.ProductName, DataGridView1.Font,
            e.MarginBounds.Width).Width), e.MarginBounds.Top + e.MarginBounds.Height + 7)

        e.Graphics.DrawString(Now.ToLongDateString & " " & Now.ToShortTimeString, DataGridView1.Font, Brushes.Black,
            e.MarginBounds.Left - 10, e.MarginBounds.Top + e.MarginBounds.Height + 7)

        e.Graphics.DrawString(PageLabel, DataGridView1.Font, Brushes.Black, (e.MarginBounds.Left - 10) +
                              ((e.MarginBounds.Width - e.Graphics.MeasureString(PageLabel, DataGridView1.Font,
                              e.MarginBounds.Width).Width) / 2), e.MarginBounds.Top + e.MarginBounds.Height + 7)
    End Sub
#End Region

#Region "Spelling"

    ''' <summary>
    ''' Checks from the current row to the end, then wraps to the rows above, so each row is visited
    ''' once starting at the user's position. Example: with 9 items plus the placeholder and the
    ''' current cell in row 3, rows 3 to 8 come first, then 0 to 2. The current cell is restored
    ''' afterwards, and the completion message appears only when the user did not cancel.
    ''' </summary>
    Public Sub CheckGridSpelling()
        Dim result As SpellCheckResult = New SpellCheckResult()
        Dim rowIndex As Integer = DataGridView1.CurrentCell.RowIndex
        Dim columnIndex As Integer = DataGridView1.CurrentCell.ColumnIndex
        Dim startRowIndex As Integer = DataGridView1.CurrentCell.RowIndex
        Dim endRowIndex As Integer = DataGridView1.Rows.Count - 1
        result = CheckSpelling(startRowIndex, endRowIndex)
        If Not result.Canceled AndAlso startRowIndex <> 0 Then
            endRowIndex = startRowIndex - 1
            startRowIndex = 0
            result = CheckSpelling(startRowIndex, endRowIndex)
        End If
        DataGridView1.CurrentCell = DataGridView1.Rows(rowIndex).Cells(columnIndex)

        If Not result.Canceled Then
            Utilities.ShowInfoMessage(Me, "The spelling check is complete.")
        End If
    End Sub

    ''' <summary>
    ''' Spell-checks rows from startRowIndex to endRowIndex and returns the last result, whose
    ''' Canceled flag tells the caller to stop.
    ''' </summary>
    Private Function CheckSpelling(startRowIndex As Integer, endRowIndex As Integer) As SpellCheckResult
        Dim gridCell As DataGridViewCell = Nothing
        Dim result As New SpellCheckResult
        Dim rowIndex As Integer
        ' The upper bound is endRowIndex, capped at Count - 2 to leave out the new-row placeholder.
        For rowIndex = startRowIndex To Math.Min(endRowIndex, DataGridView1.Rows.Count - 2)
            gridCell = DataGridView1.Rows(rowIndex).Cells(0)
            ' A cell being edited is checked through its editor's text, so unsaved typing is
            ' included and the correction goes back into the editor.
            If gridCell.IsInEditMode Then
                result = SpellingUtilities.SpellCheckItem(CurrentCellTextBox.Text)
                If result.Canceled Then
                    Exit For
                Else
                    CurrentCellTextBox.Text = result.CheckedText
                End If
            Else
                ' Cells that PreSpellCheck rejects are skipped without moving the selection; the
                ' rest become the current cell so the user sees which item is being checked.
                If SpellingUtilities.PreSpellCheck(CStr(gridCell.Value)) Then
                    DataGridView1.CurrentCell = gridCell
                    gridCell.Selected = True
                    result = SpellingUtilities.SpellCheckItem(CStr(gridCell.Value))
                    If result.Canceled Then
                        Exit For
                    Else
                        gridCell.Value = result.CheckedText
                    End If
                End If
            End If
            If result.Canceled Then
                Exit For
            End If
        Next
        Return result
    End Function

    Private Sub PrepareRapidSpell()
        Me.RapidSpellAsYouType1.ClearAllHighlights()
        Me.RapidSpellAsYouType1.DictFilePath = SpellingUtilities.DictionaryFilePath
        Me.RapidSpellAsYouType1.LanguageParser = SpellingUtilities.LanguageType
        Me.RapidSpellAsYouType1.UserDictionaryFile = SpellingUtilities.UserDictionaryFilePath
        Me.RapidSpellAsYouType1.CheckAsYouType = FormWorkspace.AppSettings.AutoSpellchecker
        Me.RapidSpellAsYouType1.ContextMenuStripEnabled = True
        Me.RapidSpellAsYouType1.ShowCutCopyPasteMenuOnTextBoxBase = False
        Me.RapidSpellAsYouType1.ShowSuggestionsContextMenu = False
        Me.RapidSpellAsYouType1.ShowSuggestionsWhenTextIsSelected = False

        ' Force a re-draw
        DataGridView1.Refresh()
        Me.RapidSpellAsYouType1.ForceCheckAll()
    End Sub

    ''' <summary>
    ''' Switches the dictionary and language parser only; unlike LoadDictionary it neither stores
    ''' the name in the settings nor rechecks the text.
    ''' </summary>
    Public Sub ChangeSpellingDictionary(ByVal dictionaryName As String)
        Me.RapidSpellAsYouType1.DictFilePath = SpellingUtilities.GetDictionaryFilePath(dictionaryName)
        Me.RapidSpellAsYouType1.LanguageParser = SpellingUtilities.GetLanguageParser(dictionaryName)
    End Sub

    ''' <summary>
    ''' Turns checking as you type on or off and rechecks all text, so highlights appear or clear at
    ''' once.
    ''' </summary>
    Public Sub SetAutoSpellCheck(autoSpellCheck As Boolean)
        Me.RapidSpellAsYouType1.CheckAsYouType = autoSpellCheck
        Me.RapidSpellAsYouType1.ForceCheckAll()

        ' Force a re-draw
        DataGridView1.Refresh()
    End Sub

    ''' <summary>
    ''' Points the as-you-type checker at the named dictionary, adds the user dictionary only when
    ''' that file exists, rechecks all text and stores the name as the current setting.
    ''' </summary>
    Private Sub LoadDictionary(dictionaryName As String)
        Dim userDictionary As String = String.Empty
        Me.RapidSpellAsYouType1.ClearAllHighlights()
        Me.RapidSpellAsYouType1.DictFilePath = SpellingUtilities.GetDictionaryFilePath(dictionaryName)
        Me.RapidSpellAsYouType1.LanguageParser = SpellingUtilities.GetLanguageParser(dictionaryName)
        userDictionary = FileUtilities.AcquireApplicationDataPath() + "\user.dict"
        If System.IO.File.Exists(userDictionary) Then
            Me.RapidSpellAsYouType1.UserDictionaryFile = userDictionary
        End If

        ' Force a re-draw
        DataGridView1.Refresh()
        Me.RapidSpellAsYouType1.ForceCheckAll()

        FormWorkspace.AppSettings.SpellingDictionaryName = dictionaryName

    End Sub

#Region "Context Menu Construction"

    ''' <summary>
    ''' The menu is rebuilt each time it opens so its suggestions match the word at the editor's
    ''' caret.
    ''' </summary>
    Private Sub ContextMenuStripText_Opening(sender As Object, e As CancelEventArgs) Handles ContextMenuStripText.Opening
        Me.ContextMenuStripText = ContextMenuStripTextItemSetup(Me.ContextMenuStripText)
    End Sub

    ''' <summary>
    ''' Keeps Undo in step with whether the editor has something to undo.
    ''' </summary>
    Private Sub CurrentCellTextBox_TextChanged(sender As Object, e As EventArgs) Handles CurrentCellTextBox.TextChanged
        If Me.CurrentCellTextBox.CanUndo Then
            Me.UndoToolStripMenuItem.Enabled = True
        Else
            Me.UndoToolStripMenuItem.Enabled = False
        End If
    End Sub

    ''' <summary>
    ''' Trims the menu back to its first six items, then appends a Synonyms submenu from the
    ''' thesaurus and an Auto Correct submenu from the spelling checker, each ending with an entry
    ''' that opens the full dialog. Returns the same menu object it was given.
    ''' </summary>
    Public Function ContextMenuStripTextItemSetup(ByVal menuStrip As System.Windows.Forms.ContextMenuStrip) As System.Windows.Forms.ContextMenuStrip

        '   Remove any existing popup sub menus
        If menuStrip.Items.Count > 6 Then
            ' Items from index 6 on were added by an earlier call; removing them stops the
            ' submenus from piling up on each opening.
            While menuStrip.Items.Count > 6
                menuStrip.Items.RemoveAt(6)
            End While
        End If
        ' Synonyms
        Dim synonymsToolStripMenuItem As New System.Windows.Forms.ToolStripMenuItem("Synonyms")
        ' The thesaurus takes its word from the current cell editor.
        Thesaurus1.TextBoxBase = CurrentCellTextBox
        ' A missing suggestion list, or one of the caught exceptions from the thesaurus, leaves a
        ' single No suggestions entry instead.
        Try
            Dim it As System.Windows.Forms.ToolStripItem() = Thesaurus1.GetSuggestionToolStripItems()
            If Not it Is Nothing Then
                synonymsToolStripMenuItem.DropDownItems.AddRange(it)
            Else
                Dim noSuggestionsItem As New System.Windows.Forms.ToolStripMenuItem("No suggestions")
                synonymsToolStripMenuItem.DropDownItems.Add(noSuggestionsItem)
            End If
        Catch e As ArgumentOutOfRangeException
            Dim noSuggestionsItem As New System.Windows.Forms.ToolStripMenuItem("No suggestions")
            synonymsToolStripMenuItem.DropDownItems.Add(noSuggestionsItem)
        Catch e As NullReferenceException
            Dim noSuggestionsItem As New System.Windows.Forms.ToolStripMenuItem("No suggestions")
            synonymsToolStripMenuItem.DropDownItems.Add(noSuggestionsItem)
        End Try

        '   Add the 3rd party thesaurus option
        synonymsToolStripMenuItem.DropDownItems.Add(New System.Windows.Forms.ToolStripSeparator)
        Dim showThesaurusToolStripMenuItem As New System.Windows.Forms.ToolStripMenuItem("&Thesaurus...", _
                                                                                         Nothing, _
                                                                                         AddressOf ContextMenuThesaurusClick)
        showThesaurusToolStripMenuItem.Image = My.Resources.Thesaurus16

        Try
            ' The Thesaurus entry is disabled when the word at the caret is empty or the lookup is
            ' out of range.
            If Thesaurus1.GetWord(Me.CurrentCellTextBox.SelectionStart, Me.CurrentCellTextBox.Text)(0).ToString = String.Empty Then
                showThesaurusToolStripMenuItem.Enabled = False
            End If
        Catch e As ArgumentOutOfRangeException
            showThesaurusToolStripMenuItem.Enabled = False
        End Try
        synonymsToolStripMenuItem.DropDownItems.Add(showThesaurusToolStripMenuItem)

        menuStrip.Items.Add(synonymsToolStripMenuItem)

        '   Autocorrect
        Dim suggestionsToolStripMenuItemR As New System.Windows.Forms.ToolStripMenuItem("Auto Correct")
        Try
            ' Spelling suggestions come from the as-you-type checker; a missing list or a
            ' NullReferenceException falls back to No suggestions.
            Dim it As System.Windows.Forms.ToolStripItem() = RapidSpellAsYouType1.GetSuggestionsToolStripItems()
            If Not it Is Nothing Then
                suggestionsToolStripMenuItemR.DropDownItems.AddRange(it)
            Else
                Dim noSuggestionsItem As New System.Windows.Forms.ToolStripMenuItem("No suggestions")
                suggestionsToolStripMenuItemR.DropDownItems.Add(noSuggestionsItem)
            End If
        Catch e As NullReferenceException
            Dim noSuggestionsItemR As New System.Windows.Forms.ToolStripMenuItem("No suggestions")
            suggestionsToolStripMenuItemR.DropDownItems.Add(noSuggestionsItemR)
        End Try

        '   Add the RapidSpell spelling option
        suggestionsToolStripMenuItemR.DropDownItems.Add(New System.Windows.Forms.ToolStripSeparator)
        Dim showSpellingToolStripMenuItemR As New System.Windows.Forms.ToolStripMenuItem("&Spelling...", _
                                                                                         Nothing, _
                                                                                         AddressOf _
                                                                                             ContextMenuSpellingClick)
        showSpellingToolStripMenuItemR.Image = My.Resources.Spell_Check16
        suggestionsToolStripMenuItemR.DropDownItems.Add(showSpellingToolStripMenuItemR)

        menuStrip.Items.Add(suggestionsToolStripMenuItemR)

        Return menuStrip
    End Function

    Private Sub ContextMenuThesaurusClick(sender As Object, e As EventArgs)
        ShowThesaurus()
    End Sub

    ''' <summary>
    ''' Opens the thesaurus dialog centred on its parent and in the workspace font.
    ''' </summary>
    Private Sub ShowThesaurus()
        Thesaurus1.DialogForm.StartPosition = FormStartPosition.CenterParent
        Thesaurus1.DialogForm.Font = FormWorkspace.Font
        Thesaurus1.ShowDialog()
    End Sub

    Private Sub ContextMenuSpellingClick(sender As Object, e As EventArgs)
        CheckGridSpelling()
    End Sub
#End Region

#End Region

#Region "Context Menu Events"
    Private Sub UndoToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles UndoToolStripMenuItem.Click
        If Me.CurrentCellTextBox.CanUndo Then
            Me.CurrentCellTextBox.Undo()
        End If
    End Sub

    ''' <summary>
    ''' Cut and copy change the clipboard, so paste availability is checked again afterwards.
    ''' </summary>
    Private Sub CutToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles CutToolStripMenuItem.Click
        CurrentCellTextBox.Cut()
        UpdatePasteCommand()

    End Sub

    Private Sub CopyToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles CopyToolStripMenuItem.Click
        CurrentCellTextBox.Copy()
        UpdatePasteCommand()
    End Sub

    ''' <summary>
    ''' Pasting leaves the clipboard unchanged, so the paste state needs no update here.
    ''' </summary>
    Private Sub PasteToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles PasteToolStripMenuItem.Click
        CurrentCellTextBox.Paste()
    End Sub

#End Region

End Class
