' Lets the user edit a list of data labels for a line graph in a one-column grid, and open, create
' and save that list as an XML file. Loading reads the XML into DataLabels and then copies the
' names into the grid. Saving first rebuilds DataLabels from the grid and then writes it out.
' m_blockGridEvents stops the grid's change events from marking the list as unsaved while code
' fills the grid. m_isUnsavedChanges makes New, Open and an OK close ask the user to save first.
' The last file path is kept in the application settings, so the next editor reopens that file.
Imports ZallaLor.MathResourceStudio5.MakeALineGraph
Imports ZallaLor.MathResourceStudio5.MyCollections
Imports System.IO
Imports System.Xml
Imports System.Xml.Schema
Imports System.Xml.Serialization
Imports System.Xml.XPath
Imports DevComponents.DotNetBar
Imports System.ComponentModel

Namespace MakeALineGraph
Public Class DataItemsEditor

#Region "Declarations"

    'Unsaved changes - if user closes collection we need to ask if they want to save it.
    Private m_isUnsavedChanges As Boolean

    ''' <summary>
    ''' Starts True so that filling the grid in the constructor does not count as a user edit. The
    ''' constructor lowers it once loading is done.
    ''' </summary>
    Private m_blockGridEvents As Boolean = True
    ''' <summary>
    ''' An empty path means the list has no file yet, so Save goes through the Save As dialog
    ''' instead.
    ''' </summary>
    Private m_filePath As String = String.Empty

    ''' <summary>
    ''' Replaced by a new collection each time the grid is saved, so after a save this property
    ''' returns a different object from the one passed to the constructor.
    ''' </summary>
    Private _dataLabels As New TCollection(Of DataLabel)
    Public ReadOnly Property DataLabels() As TCollection(Of DataLabel)
        Get
            Return _dataLabels
        End Get
    End Property

#End Region

#Region "New"

    Public Sub New(ByVal dataItems As TCollection(Of DataLabel))

        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        _dataLabels = dataItems

        ' If a file was used before, its contents replace the passed-in labels. Otherwise the
        ' passed-in labels are shown as they are.
        m_filePath = FormWorkspace.AppSettings.LineGraphDataLabelsFilePath
        Me.Text = "Data Labels   " & m_filePath

        If m_filePath = String.Empty Then
            CollectionToGrid()
        Else
            OpenCollection(m_filePath)
        End If
        m_blockGridEvents = False
    End Sub

    Private Sub DataItemsEditor_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing

        ' The save prompt runs only when the form is closing with an OK result. If the user
        ' cancels it, or the save fails, the form stays open.
        If Me.DialogResult = System.Windows.Forms.DialogResult.OK AndAlso Not OkToClose() Then
            e.Cancel = True
        End If

    End Sub

#End Region

#Region "Header Events "

    Private Sub ButtonItemNew_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonItemNew.Click
        NewCollection()
    End Sub

    Private Sub ButtonItemOpen_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonItemOpen.Click
        OpenCollectionDialog()
    End Sub

    Private Sub ButtonItemDeleteRow_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ButtonItemDeleteRow.Click
        DeleteSelectedRows()
    End Sub

    Private Sub ButtonItemSave_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonItemSave.Click
        SaveCollection()
    End Sub

    Private Sub ButtonItemSaveAs_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ButtonItemSaveAs.Click
        SaveCollectionAs()
    End Sub

    Private Sub OpenCollectionDialog()

        ' Gives the user a chance to save the current edits before a loaded file replaces them.
        If OkToClose() = False Then Exit Sub

        Dim myFilePath As String = String.Empty

        Dim myFileDialog As New System.Windows.Forms.OpenFileDialog
        myFileDialog.ValidateNames = True
        myFileDialog.InitialDirectory = FileUtilities.AcquireDataDirectory
        myFileDialog.Filter = "Line Graph Data Labels (*.xml)|*.xml"
        If myFileDialog.ShowDialog = Windows.Forms.DialogResult.OK Then
            myFilePath = myFileDialog.FileName
            If myFilePath Is Nothing Then
                myFileDialog.Dispose()
                Exit Sub
            End If
        Else
            myFileDialog.Dispose()
            Exit Sub
        End If
        myFileDialog.Dispose()
        ' Lets pending window messages run after the dialog closes, before the load starts.
        Utilities.PauseForEvents(100)

        Me.Cursor = Cursors.WaitCursor
        m_blockGridEvents = True

        ' The path, title and stored setting change only when the load succeeds. On failure the
        ' previous path is kept.
        If OpenCollection(myFilePath) Then
            m_isUnsavedChanges = False
            Me.ButtonItemSave.Enabled = False
            m_filePath = myFilePath
            Me.Text = "Data Labels   " & myFilePath
            FormWorkspace.AppSettings.LineGraphDataLabelsFilePath = m_filePath
        End If
        m_blockGridEvents = False
        Me.Cursor = Cursors.Default
    End Sub

#End Region

#Region "Data Operations"

    Private Function OpenCollection(ByVal filePath As String) As Boolean
        Dim myDataLabel As DataLabel
        Dim mySelectIter As XPathNodeIterator
        Dim myNav As XPathNavigator
        Dim myDoc As New XmlDocument

        ' A Nothing document means the file could not be read as XML. A root that does not match
        ' the LineGraphDataLabels type is rejected next. In both cases the current labels are left
        ' as they are, unless the user accepts the default set.
        myDoc = XmlUtilities.GetNewXmlDocumentForRead(filePath)
        If myDoc Is Nothing Then
            FileCannotBeOpened()
            Return False
        End If

        myNav = myDoc.CreateNavigator()

        If XmlUtilities.DataFileTypeIsMatch(myNav, "LineGraphDataLabels") = False Then
            FileCannotBeOpened()
            Return False
        End If

        ' The labels are cleared only after both checks pass, so a rejected file never empties the
        ' list.
        Me.DataLabels.Clear()
        myNav = myDoc.CreateNavigator()
        ' Finds the DataLabels wrapper in the namespace that SaveCollection writes. MoveNext moves
        ' onto its first match, and each child element of that match is one label.
        mySelectIter = myNav.SelectDescendants("DataLabels", "http://www.zallalor.com", True)
        mySelectIter.MoveNext()
        mySelectIter = mySelectIter.Current.SelectChildren(XPathNodeType.Element)
        If mySelectIter.Count > 0 Then
            While mySelectIter.MoveNext
                myDataLabel = New DataLabel
                ' DataLabel reads its own fields from the iterator's current node. MoveToParent
                ' then returns the navigator to the label element, so the next MoveNext goes to
                ' the following sibling.
                myDataLabel.ReadXml(mySelectIter)
                Me.DataLabels.Add(myDataLabel)
                mySelectIter.Current.MoveToParent()
            End While
        End If
        Me.CollectionToGrid()
        Return True

    End Function

    ''' <summary>
    ''' Only each label's Name is shown, in column 0. Any other DataLabel fields are not shown in
    ''' the grid.
    ''' </summary>
    Private Sub CollectionToGrid()

        DataGridViewX1.Rows.Clear()

        ' Rows are added while the flag is raised, so RowsAdded and CellValueChanged do not mark
        ' the list as unsaved. The flag is always left lowered on exit.
        m_blockGridEvents = True

        For i = 0 To Me.DataLabels.Count - 1
            DataGridViewX1.Rows.Add()
            DataGridViewX1.Rows(i).Cells(0).Value = Me.DataLabels(i).Name
        Next

        m_blockGridEvents = False
    End Sub

    Private Sub GridToCollection()

        Me.DataGridViewX1.Update()
        Dim myDataLabel As DataLabel

        ' Builds a fresh collection with one DataLabel per grid row, skipping the placeholder row.
        ' A row with an empty cell still gives a label, with its Name left unset.
        Dim myDataLabels As New TCollection(Of DataLabel)
        For Each myRow As DataGridViewRow In Me.DataGridViewX1.Rows
            Try
                If myRow.IsNewRow Then Continue For
                myDataLabel = New DataLabel
                If Not myRow.Cells(0).Value Is Nothing Then
                    myDataLabel.Name = CType(myRow.Cells(0).Value, String)
                End If

                myDataLabels.Add(myDataLabel)
            Catch ex As NullReferenceException
            End Try
        Next

        _dataLabels = myDataLabels

    End Sub

    Private Sub FileCannotBeOpened()
        Dim myDialogResult As DialogResult = Utilities.ShowWarningMessageYesNo("The data file cannot be opened. It may be corrupt or is not a data collection. " & ControlChars.CrLf & _
                                                                               "Do you want to load a default data set?")

        If myDialogResult = Windows.Forms.DialogResult.Yes Then
            ' Only here, after a failed load and a Yes answer, is the list replaced by the default
            ' items.
            Me._dataLabels = MakeLineGraphUtilities.GetDefaultItems()
            Me.CollectionToGrid()
        End If
    End Sub
    Private Function OkToClose() As Boolean
        If Me.m_isUnsavedChanges = False Then
            Return True
        End If
        ' Yes returns whatever the save returns, so a failed or cancelled save keeps the editor
        ' open. No discards the edits. Any other result falls through and returns False.
        Select Case Utilities.ShowQuestionMessageYesNoCancel(Me, "Do you want to save your changes?")
            Case System.Windows.Forms.DialogResult.Yes
                If SaveCollection() Then
                    Return True
                Else
                    Return False
                End If
            Case System.Windows.Forms.DialogResult.No
                Return True
            Case System.Windows.Forms.DialogResult.Cancel
                Return False
        End Select
    End Function

    Private Sub NewCollection()
        ' Only the grid and the file path are reset here. The labels held in DataLabels stay until
        ' the next save rebuilds them from the grid.
        If OkToClose() = False Then Exit Sub

        Me.Cursor = Cursors.WaitCursor
        m_blockGridEvents = True
        DataGridViewX1.Rows.Clear()
        m_filePath = String.Empty
        Me.Text = "Data Labels"
        Me.ButtonItemSave.Enabled = False
        m_blockGridEvents = False
        Me.Cursor = Cursors.Default
    End Sub

    Private Function SaveCollection() As Boolean
        If CheckForData() = False Then
            Return False
        End If

        ' With no file yet, SaveCollectionAs picks the path and also updates the title and the
        ' stored setting.
        If m_filePath = String.Empty Then
            If SaveCollectionAs() = False Then
                Return False
            Else
                m_isUnsavedChanges = False
                ButtonItemSave.Enabled = False
                Return True
            End If
        Else
            If SaveCollection(m_filePath) Then
                m_isUnsavedChanges = False
                ButtonItemSave.Enabled = False
                Return True
            Else
                Return False
            End If
        End If
    End Function

    Private Function SaveCollectionAs() As Boolean
        If CheckForData() = False Then
            Return False
        End If

        Dim mySaveFileDialog As New System.Windows.Forms.SaveFileDialog
        mySaveFileDialog.AddExtension = True
        mySaveFileDialog.ValidateNames = True
        mySaveFileDialog.OverwritePrompt = True
        mySaveFileDialog.DefaultExt = ".xml"
        mySaveFileDialog.FileName = "line graph data labels"
        mySaveFileDialog.Filter = "Line Graph Data Labels (*.xml)|*.xml"
        mySaveFileDialog.InitialDirectory = FileUtilities.AcquireDataDirectory()
        ' The chosen path is stored in m_filePath before the write is attempted.
        If mySaveFileDialog.ShowDialog = DialogResult.OK Then
            If mySaveFileDialog.FileName Is Nothing Then
                mySaveFileDialog.Dispose()
                Return False
            Else
                m_filePath = mySaveFileDialog.FileName
            End If
        Else
            mySaveFileDialog.Dispose()
            Return False
        End If
        mySaveFileDialog.Dispose()
        Utilities.PauseForEvents(100)

        If SaveCollection(m_filePath) Then
            Me.Text = "Data Labels   " & m_filePath
            FormWorkspace.AppSettings.LineGraphDataLabelsFilePath = m_filePath
            m_isUnsavedChanges = False
            ButtonItemSave.Enabled = False
            Return True
        Else
            Return False
        End If

    End Function

    Private Function SaveCollection(ByVal filePath As String) As Boolean
        ' The grid is copied into DataLabels before writing, so edits that were never moved back
        ' into the collection are still saved.
        GridToCollection()

        Dim myStream As IO.FileStream = FileUtilities.OpenFileStreamWrite(filePath, True)

        If myStream Is Nothing Then
            Return False
        End If

        Dim myWriter As System.Xml.XmlTextWriter = XmlUtilities.GetNewXmlTextWriter(myStream)
        Dim myDataLabel As DataLabel
        If myWriter Is Nothing Then
            myStream.Dispose()
            Return False
        End If

        Try
        ' Writes the root LineGraphDataLabels element, then the application info, then a
        ' DataLabels wrapper holding each label's own XML. This is the same layout that
        ' OpenCollection checks for and reads.
        myWriter.WriteStartElement("LineGraphDataLabels", "http://www.zallalor.com")
        myWriter = XmlUtilities.WriteApplicationInfo(myWriter, "LineGraphDataLabels")

        myWriter.WriteStartElement("DataLabels", "http://www.zallalor.com")
        For Each myDataLabel In DataLabels
            myWriter = myDataLabel.WriteXml(myWriter)
        Next
        myWriter.WriteEndElement()

        myWriter.WriteEndElement()
        myWriter.WriteEndDocument()
        myWriter.Flush()

        Finally
        ' If writing throws an exception, this block still closes the writer and the stream, and
        ' the exception then passes to the caller.
        If myWriter Is Nothing = False Then
            myWriter.Close()
        End If

        If myStream Is Nothing = False Then
            myStream.Close()
            myStream.Dispose()
        End If
        End Try

        Return True
    End Function

    Private Function CheckForData() As Boolean
        Dim hasData As Boolean

        ' Stops the save when the grid has no rows at all.
        If DataGridViewX1.Rows.Count < 1 Then
            MessageBox.Show(My.Resources.MessageNoItemsToSave, My.Application.Info.ProductName, MessageBoxButtons.OK, MessageBoxIcon.Warning, MessageBoxDefaultButton.Button1, Utilities.GetMessageBoxOptions())
            Return False
        End If


        For Each myRow As DataGridViewRow In DataGridViewX1.Rows
            ' Convert.ToString turns a Nothing cell into an empty string, so blank rows and the
            ' placeholder row do not count. For example, rows holding "" and "Apples" pass when
            ' the loop reaches the second row.
            If Convert.ToString(myRow.Cells(0).Value) <> String.Empty Then
                hasData = True
                Exit For
            End If
        Next

        If hasData Then
            Return True
        Else
            MessageBox.Show(My.Resources.MessageNoItemsToSave, My.Application.Info.ProductName, MessageBoxButtons.OK, MessageBoxIcon.Warning, MessageBoxDefaultButton.Button1, Utilities.GetMessageBoxOptions())
            Return False
        End If

    End Function

#End Region

#Region "DataGridView Events"

    Private Sub DeleteSelectedRows()
        Dim nextRow As DataGridViewRow
        ' The selected rows are taken first because each Remove can clear the selection. The
        ' placeholder row cannot be removed.
        Dim selectedRows As DataGridViewRow() = DataGridViewX1.SelectedRows.Cast(Of DataGridViewRow)().ToArray()
        For i As Integer = selectedRows.Length - 1 To 0 Step -1
            nextRow = selectedRows(i)
            If Not nextRow.IsNewRow Then
                ' Each removal raises RowsRemoved, which marks the list as unsaved and updates the
                ' Delete button.
                DataGridViewX1.Rows.Remove(nextRow)
            End If
        Next

    End Sub

    Private Sub DataGridView_CellValueChanged(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles DataGridViewX1.CellValueChanged
        If m_blockGridEvents = True Then Exit Sub
        ' Any cell edit by the user marks the list as unsaved and enables Save.
        m_isUnsavedChanges = True
        ButtonItemSave.Enabled = True
    End Sub

    Private Sub DataGridView_CellValuePushed(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellValueEventArgs) Handles DataGridViewX1.CellValuePushed
        ' The grid raises this event in virtual mode when an edited value is committed. It is
        ' handled the same way as a normal value change.
        If m_blockGridEvents = True Then Exit Sub
        m_isUnsavedChanges = True
        ButtonItemSave.Enabled = True
    End Sub

    Private Sub DataGridViewX1_EditingControlShowing(ByVal sender As Object, ByVal e As DataGridViewEditingControlShowingEventArgs) _
        Handles DataGridViewX1.EditingControlShowing
        ' An empty menu replaces the cell editor's default right-click menu, so that menu shows no
        ' items.
        e.Control.ContextMenu = New ContextMenu()
    End Sub

    Private Sub DataGridView_RowsAdded(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewRowsAddedEventArgs) Handles DataGridViewX1.RowsAdded
        If m_blockGridEvents = True Then Exit Sub
        m_isUnsavedChanges = True
        ButtonItemSave.Enabled = True
        ' Adding a row can make deletion possible, so the Delete button is checked again.
        EnableRowDelete()
    End Sub

    Private Sub DataGridView_RowsRemoved(ByVal sevnder As Object, ByVal e As System.Windows.Forms.DataGridViewRowsRemovedEventArgs) Handles DataGridViewX1.RowsRemoved
        If m_blockGridEvents = True Then Exit Sub
        m_isUnsavedChanges = True
        ButtonItemSave.Enabled = True
        EnableRowDelete()
    End Sub

    Private Sub EnableRowDelete()
        ' The row count includes the placeholder row when the grid shows one. For example, a count
        ' of 1 disables Delete, and a count of 2 enables it.
        If DataGridViewX1.Rows.Count > 1 Then
            ButtonItemDeleteRow.Enabled = True
        Else
            ButtonItemDeleteRow.Enabled = False
        End If

    End Sub

#End Region

End Class
End Namespace
