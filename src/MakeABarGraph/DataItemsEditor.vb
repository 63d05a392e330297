' A dialog for editing the list of bar-graph data labels in a one-column grid and loading or
' saving that list as an XML file. While the dialog is open the grid holds the working data.
' CollectionToGrid fills the grid from the collection after a load, and GridToCollection rebuilds
' the collection from the grid just before each write. The m_blockGridEvents flag keeps
' programmatic grid fills from marking the data dirty, while user edits set m_isUnsavedChanges and
' enable Save. OkToClose must pass before New, Open or an OK close discards the current rows.
Imports System.Xml
Imports ZallaLor.MathResourceStudio5.MyCollections

Namespace MakeABarGraph

Public Class DataItemsEditor

    Private m_isUnsavedChanges As Boolean
    ''' <summary>
    ''' Starts True so grid events raised during construction and the first fill are not counted as
    ''' edits. The constructor clears it at its end.
    ''' </summary>
    Private m_blockGridEvents As Boolean = True
    ''' <summary>
    ''' An empty path means the list is untitled, so SaveCollection sends the user to Save As.
    ''' </summary>
    Private m_filePath As String = String.Empty
    ''' <summary>
    ''' GridToCollection and FileCannotBeOpened replace this reference rather than filling it in
    ''' place. A collection read from DataLabels before either call is then no longer the editor's.
    ''' </summary>
    Private _dataLabels As New TCollection(Of DataLabel)

    Public ReadOnly Property DataLabels() As TCollection(Of DataLabel)
        Get
            Return _dataLabels
        End Get
    End Property

    ''' <summary>
    ''' The caller's collection is kept by reference. If a saved path exists, OpenCollection clears
    ''' and refills that same collection object.
    ''' </summary>
    Public Sub New(ByVal dataItems As TCollection(Of DataLabel))

        ' This call is required by the Windows Form Designer.
        InitializeComponent()
        ' Add any initialization after the InitializeComponent() call.
        _dataLabels = dataItems
        m_filePath = FormWorkspace.AppSettings.BarGraphDataLabelsFilePath
        Me.Text = "Data Labels   " & m_filePath   'this lets user see file in use
        If m_filePath = String.Empty Then 'no last loaded data set, so go to defaults set
            CollectionToGrid()
        Else
            OpenCollection(m_filePath)  'last loaded data set exists, so load it
        End If
        m_blockGridEvents = False
    End Sub

#Region "File Management"

    ''' <summary>
    ''' Only an OK result prompts about unsaved changes. If the user cancels the prompt or the save
    ''' fails, the close is cancelled and the form stays open.
    ''' </summary>
    Private Sub DataItemsEditor_FormClosing(ByVal sender As Object, ByVal e As FormClosingEventArgs) Handles Me.FormClosing
        If Me.DialogResult = DialogResult.OK Then
            If Not OkToClose() Then
                e.Cancel = True
            End If
        End If
    End Sub

    Private Sub ButtonItemNew_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonItemNew.Click
        NewCollection()
    End Sub

    Private Sub ButtonItemOpen_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonItemOpen.Click
        OpenCollectionDialog()
    End Sub

    Private Sub ButtonItemDeleteRow_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonItemDeleteRow.Click
        DeleteSelectedRows()
    End Sub

    Private Sub ButtonItemSave_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonItemSave.Click
        SaveCollection()
    End Sub

    Private Sub ButtonItemSaveAs_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonItemSaveAs.Click
        SaveCollectionAs()
    End Sub


#Region "File Access"

    ''' <summary>
    ''' Flow: confirm discarding edits, pick a file, load it with grid events blocked, then record
    ''' the path in the title and the app settings only if the load succeeds.
    ''' </summary>
    Private Sub OpenCollectionDialog()

        If Not OkToClose() Then Exit Sub

        Dim filePath As String = String.Empty
        Dim ofd As New OpenFileDialog
        With ofd
            .ValidateNames = True
            .InitialDirectory = FileUtilities.AcquireDataDirectory
            .Filter = "Bar Graph Data Labels (*.xml)|*.xml"
            If .ShowDialog = Windows.Forms.DialogResult.OK Then
                filePath = ofd.FileName
                ' Cleared before the load so that rows added or removed while the grid refills are
                ' not taken as edits.
                If filePath Is Nothing Then Exit Sub
            Else
                ofd.Dispose()
                Exit Sub
            End If
        End With
        ofd.Dispose()

        PauseForEvents(100)
        Cursor = Cursors.WaitCursor

        m_blockGridEvents = True

        If OpenCollection(filePath) Then
            ' The dirty flag is reset after the load because the loaded file now matches the grid.
            m_isUnsavedChanges = False
            ButtonItemSave.Enabled = False
            m_filePath = filePath
            Me.Text = "Data Labels   " & filePath
            FormWorkspace.AppSettings.BarGraphDataLabelsFilePath = m_filePath
        End If

        m_blockGridEvents = False
        Cursor = Cursors.Default

    End Sub

    ''' <summary>
    ''' Returns False when the file can't be read or is not a data-labels document, after offering
    ''' defaults. Otherwise it clears DataLabels in place and adds one DataLabel for each child
    ''' element of the first DataLabels element in the namespace.
    ''' </summary>
    Private Function OpenCollection(ByVal filePath As String) As Boolean
        Dim doc As New XmlDocument
        doc = XmlUtilities.GetNewXmlDocumentForRead(filePath)
        If doc Is Nothing Then   ' file update attempt failed, so return.
            FileCannotBeOpened()
            Return False
        End If
        Dim nav As Xml.XPath.XPathNavigator
        nav = doc.CreateNavigator
        If Not XmlUtilities.DataFileTypeIsMatch(nav, "BarGraphDataLabels") Then  'file is obviously wrong type so exit.
            FileCannotBeOpened()
            Return False
        Else


            Me.DataLabels.Clear()
            nav = doc.CreateNavigator
            ' The namespace must match the one SaveCollection writes, or no DataLabels element is
            ' found.
            Dim iter As Xml.XPath.XPathNodeIterator = nav.SelectDescendants("DataLabels", "http://www.zallalor.com", True)
            iter.MoveNext()
            iter = iter.Current.SelectChildren(Xml.XPath.XPathNodeType.Element)
            If iter.Count > 0 Then
                Do While iter.MoveNext
                    Dim ddl As New DataLabel
                    ddl.ReadXml(iter)
                    DataLabels.Add(ddl)
                    iter.Current.MoveToParent()
                Loop
            End If
            CollectionToGrid()
            Return True
        End If
    End Function

    ''' <summary>
    ''' Puts one row per label, with Name in column 0. The rows are cleared before the flag is set,
    ''' so their removal events are suppressed only if the caller already blocked events. The flag
    ''' always ends False.
    ''' </summary>
    Private Sub CollectionToGrid()
        DataGridViewX1.Rows.Clear()

        m_blockGridEvents = True
        'fill datagridview with content from dataLabels
        For i As Integer = 0 To DataLabels.Count - 1
            DataGridViewX1.Rows.Add()
            DataGridViewX1.Rows(i).Cells(0).Value = DataLabels(i).Name
        Next
        m_blockGridEvents = False
    End Sub

    ''' <summary>
    ''' Skips the placeholder new row. A row whose cell is Nothing still adds a DataLabel with no
    ''' name assigned, and blank names are kept. For example, rows "A", empty and "B" give three
    ''' labels.
    ''' </summary>
    Private Sub GridToCollection()

        DataGridViewX1.Update()

        Dim tc As New TCollection(Of DataLabel)
        For Each dr As DataGridViewRow In DataGridViewX1.Rows
            Try
                If dr.IsNewRow Then
                    Continue For  'ignore last, empty row used to add new items
                End If
                Dim bdi As New DataLabel
                If dr.Cells(0).Value IsNot Nothing Then bdi.Name = CType(dr.Cells(0).Value, String)
                tc.Add(bdi)
            Catch ex As NullReferenceException 'this is thrown when an empty row at end is checked for newrow.

            End Try
        Next
        _dataLabels = tc

    End Sub

    ''' <summary>
    ''' Yes replaces the collection with the defaults and redisplays them. No leaves both the grid
    ''' and the collection unchanged. The block flag is left for the caller to manage.
    ''' </summary>
    Private Sub FileCannotBeOpened()
        Dim dr As DialogResult = ShowWarningMessageYesNo("The data file cannot be opened. It may be corrupt " & _
                         "or is not a data collection. " & vbCrLf & _
                         "Do you want to load a default data set?")
        If dr = Windows.Forms.DialogResult.Yes Then   'load defaults, otherwise leave untouched
            _dataLabels = MakeBarGraphUtilities.GetDefaultItems()
            CollectionToGrid()
        End If

    End Sub

    ''' <summary>
    ''' Yes returns whatever the save returns, No allows discarding, and Cancel stops the caller.
    ''' Nothing is asked when there are no unsaved edits.
    ''' </summary>
    Private Function OkToClose() As Boolean 'call before opening new spreadsheet or exiting
        If m_isUnsavedChanges = False Then
            Return True
        End If
        Select Case ShowQuestionMessageYesNoCancel(Me, "Do you want to save your changes?")
            Case Windows.Forms.DialogResult.Yes
                If SaveCollection() Then
                    Return True
                Else
                    Return False
                End If
            Case Windows.Forms.DialogResult.No
                Return True
            Case Windows.Forms.DialogResult.Cancel
                Return False
        End Select
    End Function

    ''' <summary>
    ''' Resets only the grid, the path, the title and the Save button. The collection is rebuilt
    ''' from the grid at the next save.
    ''' </summary>
    Private Sub NewCollection()
        If Not OkToClose() Then
            Exit Sub
        End If
        Cursor = Cursors.WaitCursor

        m_blockGridEvents = True
        DataGridViewX1.Rows.Clear()
        m_filePath = String.Empty
        Me.Text = "Data Labels"
        ButtonItemSave.Enabled = False
        m_blockGridEvents = False
        Cursor = Cursors.Default
    End Sub

    ''' <summary>
    ''' An untitled list goes through the Save As dialog. A titled list is written to m_filePath.
    ''' When that write fails the function falls through and returns False.
    ''' </summary>
    Private Function SaveCollection() As Boolean
        If Not CheckForData() Then
            Return False
        End If

        If m_filePath = String.Empty Then  'untitled file
            If SaveCollectionAs() Then
                m_isUnsavedChanges = False
                ButtonItemSave.Enabled = False
                Return True
            Else
                Return False
            End If
        End If

        If SaveCollection(m_filePath) Then
            m_isUnsavedChanges = False
            ButtonItemSave.Enabled = False
            Return True
        End If
    End Function

    ''' <summary>
    ''' Shows the save dialog and writes to the chosen file. On success it also stores the path in
    ''' the title and the app settings, so the next session reopens this file.
    ''' </summary>
    Private Function SaveCollectionAs() As Boolean
        If Not CheckForData() Then
            Return False
        End If

        Dim sfd As New SaveFileDialog
        With sfd
            .AddExtension = True
            .ValidateNames = True
            .OverwritePrompt = True
            .DefaultExt = ".xml"
            .FileName = "bar graph data labels"
            .Filter = "Bar Graph Data Labels (*.xml)|*.xml"
            .InitialDirectory = FileUtilities.AcquireDataDirectory
            If .ShowDialog = Windows.Forms.DialogResult.OK Then
                If .FileName Is Nothing Then Return False
                ' The path is taken before the write. If the write then fails, m_filePath still
                ' names the chosen file.
                m_filePath = .FileName
            Else
                sfd.Dispose()
                Return False
            End If
        End With
        sfd.Dispose()

        PauseForEvents(100)

        If SaveCollection(m_filePath) Then
            Me.Text = "Data Labels   " & m_filePath   'this lets user see file in use
            FormWorkspace.AppSettings.BarGraphDataLabelsFilePath = m_filePath
            m_isUnsavedChanges = False
            ButtonItemSave.Enabled = False
            Return True
        Else
            Return False
        End If
    End Function

    ''' <summary>
    ''' Writes the root element, the application info, then a DataLabels element holding each label.
    ''' Returns False when the stream or the writer can't be created. Both are closed in Finally
    ''' even if writing throws.
    ''' </summary>
    Private Function SaveCollection(ByVal filePath As String) As Boolean
        ' Runs first so the file reflects what is in the grid, not the collection as last loaded.
        GridToCollection()

        Dim fs As System.IO.FileStream
        fs = FileUtilities.OpenFileStreamWrite(filePath, True)
        If fs Is Nothing Then Return False
        Dim xtw As XmlTextWriter = XmlUtilities.GetNewXmlTextWriter(fs)
        If xtw Is Nothing Then
            fs.Dispose()
            Return False
        End If

        Try
            xtw.WriteStartElement("BarGraphDataLabels", "http://www.zallalor.com")
            ' Uses the same type name that OpenCollection passes to DataFileTypeIsMatch, so the
            ' saved file can be opened again.
            xtw = XmlUtilities.WriteApplicationInfo(xtw, "BarGraphDataLabels")

            xtw.WriteStartElement("DataLabels", "http://www.zallalor.com")
            For Each dl As DataLabel In DataLabels
                xtw = dl.WriteXml(xtw)
            Next
            xtw.WriteEndElement()

            xtw.WriteEndElement()

            xtw.WriteEndDocument()
            xtw.Flush()
        Finally
            If xtw IsNot Nothing Then xtw.Close()
            If fs IsNot Nothing Then
                fs.Close()
                fs.Dispose()
            End If
        End Try
        Return True
    End Function

#End Region


#End Region

#Region "Editing"

    ''' <summary>
    ''' Needs at least one row whose column 0 text is not empty. CStr turns Nothing into an empty
    ''' string, so blank rows don't count. For example, two blank rows plus the new row give a
    ''' warning and False.
    ''' </summary>
    Private Function CheckForData() As Boolean
        If DataGridViewX1.Rows.Count < 1 Then
            MessageBox.Show(My.Resources.MessageNoItemsToSave, My.Application.Info.ProductName, _
                            MessageBoxButtons.OK, MessageBoxIcon.Warning, MessageBoxDefaultButton.Button1, GetMessageBoxOptions)
            Return False
        End If
        Dim foundData As Boolean = False
        For Each dr As DataGridViewRow In DataGridViewX1.Rows
            If CStr(dr.Cells(0).Value) <> String.Empty Then
                foundData = True
                Exit For
            End If
        Next
        If Not foundData Then
            MessageBox.Show(My.Resources.MessageNoItemsToSave, My.Application.Info.ProductName, _
                            MessageBoxButtons.OK, MessageBoxIcon.Warning, MessageBoxDefaultButton.Button1, GetMessageBoxOptions)
            Return False
        End If
        Return True
    End Function

    Private Sub DeleteSelectedRows()
        ' The selected rows are taken first because removing a row can clear the selection.
        Dim selectedRows As DataGridViewRow() = DataGridViewX1.SelectedRows.Cast(Of DataGridViewRow)().ToArray()
        ' Removes rows from the end of the array backwards. The placeholder new row is skipped
        ' because the grid does not allow it to be removed.
        For i As Integer = selectedRows.Length - 1 To 0 Step -1
            Dim dr As DataGridViewRow = selectedRows(i)
            If Not dr.IsNewRow Then
                DataGridViewX1.Rows.Remove(dr)
            End If
        Next
    End Sub

    ''' <summary>
    ''' Any user edit to a cell marks the data unsaved and enables Save.
    ''' </summary>
    Private Sub DataGridView_CellValueChanged(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles DataGridViewX1.CellValueChanged
        If m_blockGridEvents = True Then Exit Sub
        m_isUnsavedChanges = True
        ButtonItemSave.Enabled = True
    End Sub

    ''' <summary>
    ''' Raised only when the grid runs in virtual mode. It is handled the same way as
    ''' CellValueChanged.
    ''' </summary>
    Private Sub DataGridView_CellValuePushed(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellValueEventArgs) Handles DataGridViewX1.CellValuePushed
        If m_blockGridEvents = True Then Exit Sub
        m_isUnsavedChanges = True
        ButtonItemSave.Enabled = True
    End Sub

    Private Sub DataGridViewX1_EditingControlShowing(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewEditingControlShowingEventArgs) Handles DataGridViewX1.EditingControlShowing
        ' An empty menu replaces the editing control's default right-click menu, so nothing shows
        ' when the user right-clicks while typing.
        e.Control.ContextMenu = New ContextMenu
    End Sub

    ''' <summary>
    ''' Besides marking the data dirty, it updates Delete Row, since the row count has changed.
    ''' </summary>
    Private Sub DataGridView_RowsAdded(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewRowsAddedEventArgs) Handles DataGridViewX1.RowsAdded
        If m_blockGridEvents = True Then Exit Sub
        m_isUnsavedChanges = True
        ButtonItemSave.Enabled = True
        EnableRowDelete()
    End Sub

    Private Sub DataGridView_RowsRemoved(ByVal sevnder As Object, ByVal e As System.Windows.Forms.DataGridViewRowsRemovedEventArgs) Handles DataGridViewX1.RowsRemoved
        If m_blockGridEvents = True Then Exit Sub
        m_isUnsavedChanges = True
        ButtonItemSave.Enabled = True
        EnableRowDelete()
    End Sub

    ''' <summary>
    ''' Rows.Count includes the placeholder new row when there is one. For example, one data row
    ''' plus that row gives 2, which enables the button.
    ''' </summary>
    Private Sub EnableRowDelete()
        If DataGridViewX1.Rows.Count > 1 Then   'dont delete the last row.
            ButtonItemDeleteRow.Enabled = True
        Else
            ButtonItemDeleteRow.Enabled = False
        End If
    End Sub

#End Region

End Class
End Namespace
