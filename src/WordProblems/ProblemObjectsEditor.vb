Namespace WordProblems
Public Class ProblemObjectsEditor
    ''' <summary>
    ''' Dirty flag checked by OkToClose before New, Open or closing; set by grid edits and cleared
    ''' only after a successful save, open or new.
    ''' </summary>
    Private m_documentChanged As Boolean
    ''' <summary>
    ''' An empty path means the grid has no file yet, so Save routes through SaveAs to ask for one.
    ''' </summary>
    Private m_filePath As String = String.Empty
    ''' <summary>
    ''' Raised while the code fills or clears the grid, so the grid change handlers do not mark the
    ''' document as changed.
    ''' </summary>
    Private m_blockGridEvents As Boolean
    ''' <summary>
    ''' Holds the caller's collection until GridToCollection, the default loader or a new object
    ''' replaces it, so grid edits reach the ProblemObjects property only after a save.
    ''' </summary>
    Private _problemObjects As New MyCollections.TCollection(Of ProblemObject)

#Region " Constructors "
    Public Sub New(ByVal problemObjects As MyCollections.TCollection(Of ProblemObject))

        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        ' The caller's collection is kept by reference, so OpenCollection's Clear empties that
        ' same instance before reloading it.
        _problemObjects = problemObjects

        ' Set file path label
        Dim filePathTemp As String = FileUtilities.VerifyFilePath(FormWorkspace.AppSettings.ProblemObjectsFilePath)

        ' VerifyFilePath gives an empty string when the stored path is not usable; the title and
        ' m_filePath then stay at their defaults.
        If filePathTemp <> String.Empty Then
            Me.Text = "Problem Objects:  " & filePathTemp
            m_filePath = filePathTemp
        End If

        CollectionToGrid()

        ' Reset after the initial fill so the form opens unmodified.
        m_documentChanged = False

    End Sub
#End Region

#Region " Properties "

    Public ReadOnly Property ProblemObjects() As MyCollections.TCollection(Of ProblemObject)
        Get
            ' Reflects the grid only as of the last GridToCollection, which runs inside
            ' SaveCollection.
            Return Me._problemObjects
        End Get
    End Property

#End Region

#Region " Event Handlers "
    Private Sub ProblemsObjectsEditor_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        ' OkToClose may prompt and save; the close goes ahead only if it reports the changes are
        ' saved or discarded.
        If Me.OkToClose() Then
            e.Cancel = False
        Else
            e.Cancel = True
        End If
    End Sub

    Private Sub ButtonItemNew_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonItemNew.Click
        Me.NewCollection()
    End Sub

    Private Sub ButtonItemOpen_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonItemOpen.Click
        Me.Open()
    End Sub

    Private Sub ButtonItemSave_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonItemSave.Click
        Me.Save()
    End Sub

    Private Sub ButtonItemSaveAs_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonItemSaveAs.Click
        Me.SaveAs()
    End Sub

    Private Sub ButtonItemDeleteRow_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonItemDeleteRow.Click
        Me.DeleteSelectedRows()
    End Sub

    Private Sub ButtonOk_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonOk.Click
        ' Stores the current file so the next editor built by the constructor reopens it.
        FormWorkspace.AppSettings.ProblemObjectsFilePath = m_filePath
    End Sub

    Private Sub ButtonAdd_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonAdd.Click
        Try
            ' Both entries are trimmed before the row is added.
            Me.AddToDataGrid(Me.TextBoxSingular.Text.Trim, Me.TextBoxPlural.Text.Trim)
            ' AddToDataGrid's row also raises RowsAdded, which enables Save; this line repeats the
            ' dirty mark.
            m_documentChanged = True

        Catch ex As NullReferenceException
        End Try
    End Sub

#End Region

#Region " DataGrid Handler "

    Private Sub DataGridView_CellValueChanged(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles DataGridViewX1.CellValueChanged
        ' Any user edit, add or remove marks the document dirty and enables Save unless the code
        ' itself is filling the grid.
        If m_blockGridEvents Then Exit Sub
        m_documentChanged = True
        Me.ButtonItemSave.Enabled = True
    End Sub

    Private Sub DataGridView_RowsAdded(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewRowsAddedEventArgs) Handles DataGridViewX1.RowsAdded
        If m_blockGridEvents Then Exit Sub
        m_documentChanged = True
        Me.ButtonItemSave.Enabled = True
    End Sub

    Private Sub DataGridView_RowsRemoved(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewRowsRemovedEventArgs) Handles DataGridViewX1.RowsRemoved
        If m_blockGridEvents Then Exit Sub
        m_documentChanged = True
        Me.ButtonItemSave.Enabled = True
    End Sub

#End Region

#Region " Private Methods "

#Region " Text Management and Checks "

    Private Sub DeleteSelectedRows()
        Dim dialogResult As Windows.Forms.DialogResult = ShowQuestionMessageYesNo(Me, "Are you sure you want to delete the selected rows?")
        If dialogResult = Windows.Forms.DialogResult.Yes Then
            Dim row As DataGridViewRow
            Dim i As Integer
            ' The selected rows are taken first because removing a row can clear the selection.
            Dim selectedRows As DataGridViewRow() = Me.DataGridViewX1.SelectedRows.Cast(Of DataGridViewRow)().ToArray()
            ' Rows are removed from last to first. Each removal raises RowsRemoved, which marks
            ' the document dirty because events are not blocked here.
            For i = selectedRows.Length - 1 To 0 Step -1
                row = selectedRows(i)
                Me.DataGridViewX1.Rows.Remove(row)
            Next
        End If
    End Sub

#End Region

#Region " FILE MANAGEMENT "

    Private Sub NewCollection()
        ' Unsaved changes are offered for saving first; cancelling or a failed save leaves
        ' everything as is.
        If Not OkToClose() Then Exit Sub

        Me.Cursor = Cursors.WaitCursor
        m_blockGridEvents = True

        ' Only the grid is cleared; _problemObjects keeps its contents until the next save
        ' rebuilds it from the grid.
        Me.DataGridViewX1.Rows.Clear()
        m_documentChanged = False
        Me.ButtonItemSave.Enabled = False
        m_filePath = String.Empty
        Me.Text = "Problem Objects"

        m_blockGridEvents = False
        Me.Cursor = Cursors.Default

    End Sub

    Private Sub Open()

        If Not OkToClose() Then
            Exit Sub
        End If

        Dim strPath As String = String.Empty
        Dim openFileDialog As New OpenFileDialog

        'Begin Open Dialog
        With openFileDialog
            .ValidateNames = True
            .InitialDirectory = FileUtilities.AcquireDataDirectory()
            .Filter = "Objects Collection (*.xml)|*.xml"
            ' Cancelling the dialog returns with the grid, path and dirty flag unchanged.
            If .ShowDialog = DialogResult.OK Then
                strPath = .FileName
                If strPath Is Nothing Then
                    .Dispose()
                    Exit Sub
                End If
            Else
                .Dispose()
                Exit Sub
            End If
            .Dispose()
        End With

        Utilities.PauseForEvents(100)

        Me.Cursor = Windows.Forms.Cursors.WaitCursor
        m_blockGridEvents = True

        ' The path, title and clean state are updated only when the load succeeded. After a failed
        ' load, defaults may still have been loaded by FileCannotBeOpened.
        If Me.OpenCollection(strPath) Then
            m_documentChanged = False
            Me.ButtonItemSave.Enabled = False
            m_filePath = strPath
            Me.Text = "Problem Objects: " & strPath
        End If

        m_blockGridEvents = False
        Me.Cursor = Windows.Forms.Cursors.Default

    End Sub

    Private Function OpenCollection(ByVal filePath As String) As Boolean

        Dim aNodes As Xml.XPath.XPathNodeIterator
        Dim aNav As Xml.XPath.XPathNavigator

        Dim problemObject As ProblemObject

        Dim xdoc As New Xml.XmlDocument

        ' A Nothing document from the read helper counts as unreadable, and the user is offered
        ' the defaults.
        xdoc = XmlUtilities.GetNewXmlDocumentForRead(filePath)
        If xdoc Is Nothing Then
            Me.FileCannotBeOpened()
            Return False
        End If

        'Create navigator.
        aNav = xdoc.CreateNavigator()

        ' The application-info block written by SaveCollection must carry this data type, or the
        ' file is rejected before anything is cleared.
        If Not XmlUtilities.DataFileTypeIsMatch(aNav, "WordProblemObjects") Then
            Me.FileCannotBeOpened()
            Return False
        End If

        ' Clearing happens only after both checks pass, so a rejected file never empties the
        ' current list.
        Me.ProblemObjects.Clear()

        'Find the objects element and move to it.
        aNav = xdoc.CreateNavigator()
        ' Finds the Objects element in the same namespace SaveCollection writes, then steps into
        ' its element children, one per object.
        aNodes = aNav.SelectDescendants("Objects", "http://www.zallalor.com", True)
        aNodes.MoveNext()

        aNodes = aNodes.Current.SelectChildren(Xml.XPath.XPathNodeType.Element)

        'If we find any children, loop through them.
        If aNodes.Count > 0 Then
            Do While aNodes.MoveNext()

                problemObject = New ProblemObject

                ' Attributes are read by position, not by name: the first is taken as singular and
                ' the second as plural, the order SaveCollection writes them. Elements without
                ' attributes are skipped.
                If aNodes.Current.HasAttributes Then

                    aNodes.Current.MoveToFirstAttribute()
                    problemObject.Singular = aNodes.Current.Value

                    aNodes.Current.MoveToNextAttribute()
                    problemObject.Plural = aNodes.Current.Value

                    Me.ProblemObjects.Add(problemObject)
                    ' Returns the navigator from the attribute to the element so MoveNext
                    ' continues with the next sibling.
                    aNodes.Current.MoveToParent()

                End If

            Loop

        End If

        Me.CollectionToGrid()

        Return True

    End Function

    Private Sub FileCannotBeOpened()
        Dim dialogResult As Windows.Forms.DialogResult = ShowWarningMessageYesNo("The problem objects file cannot be opened. The file may be damaged or is not a problem objects file. " & vbCrLf & vbCrLf & "Do you want to load a default set of problem objects?")
        If dialogResult = Windows.Forms.DialogResult.Yes Then
            ' The defaults replace the collection reference, not its contents, and are shown at
            ' once. The caller still reports failure, so the file path and title are not changed.
            _problemObjects = ProblemUtilities.GetDefaultObjects()
            Me.CollectionToGrid()
        End If
    End Sub

    Private Function OkToClose() As Boolean

        Dim dialogResult As System.Windows.Forms.DialogResult
        If Not m_documentChanged Then
            Return True
        Else
            ' Yes returns True only if Save succeeds. A failed save or Cancel falls through to
            ' False, which stops the close, new or open.
            dialogResult = ShowQuestionMessageYesNoCancel(FormWorkspace, My.Resources.MessageSaveChangesToCollection)
            Select Case dialogResult
                Case Windows.Forms.DialogResult.Yes
                    If Me.Save Then Return True

                Case Windows.Forms.DialogResult.No
                    Return True

                Case Windows.Forms.DialogResult.Cancel
            End Select
            Return False
        End If

    End Function

    Private Function Save() As Boolean

        ' Exit Function returns False, the Boolean default, so an empty grid or a cancelled SaveAs
        ' reports failure to OkToClose.
        If Not Me.CheckForData() Then
            Exit Function
        End If

        ' With no path yet, SaveAs picks one, saves and updates the title and settings. With a
        ' path, the file is overwritten in place.
        If m_filePath = String.Empty Then
            If Not Me.SaveAs() Then
                Exit Function
            End If

            m_documentChanged = False

            Return True

        Else
            If Not Me.SaveCollection(m_filePath) Then
                Exit Function
            End If

            m_documentChanged = False

            Return True

        End If

    End Function

    Private Function SaveAs() As Boolean

        ' Example: a grid whose only rows have both cells empty fails here, and no dialog is
        ' shown.
        If Not Me.CheckForData() Then
            Exit Function
        End If

        Dim savefiledialog As New SaveFileDialog

        'Begin Save Dialog
        With savefiledialog
            .AddExtension = True
            .ValidateNames = True
            .OverwritePrompt = True
            .DefaultExt = ".xml"
            .FileName = "word problem objects"
            .Filter = "Problem Objects Collection (*.xml)|*.xml"
            .InitialDirectory = FileUtilities.AcquireDataDirectory()
            If .ShowDialog = DialogResult.OK Then
                If .FileName Is Nothing Then
                    .Dispose()
                    Return False
                End If
                ' m_filePath is set before writing, so a failed write below still leaves the new
                ' path in place for the next Save.
                m_filePath = .FileName
            Else
                .Dispose()
                Return False
            End If
            .Dispose()
        End With

        Utilities.PauseForEvents(100)

        ' Writing failure leaves the result False, the default, and the document stays dirty.
        If Me.SaveCollection(m_filePath) Then
            Me.Text = "Problem Objects:  " & m_filePath
            FormWorkspace.AppSettings.ProblemObjectsFilePath = m_filePath
            m_documentChanged = False
            Return True
        Else
        End If

    End Function

    Private Function SaveCollection(ByVal filePath As String) As Boolean

        ' The collection is rebuilt from the grid first, so the file and the ProblemObjects
        ' property hold the same items.
        Me.GridToCollection()

        Dim filestr As IO.FileStream = Nothing
        Dim xtw As Xml.XmlTextWriter = Nothing

        Try
            ' A Nothing stream means the file could not be opened for writing, and the save
            ' reports failure without a message.
            filestr = FileUtilities.OpenFileStreamWrite(filePath, False)
            If filestr Is Nothing Then
                Return False
            End If
            ' Encoding.Unicode writes the document as UTF-16.
            xtw = New Xml.XmlTextWriter(filestr, System.Text.Encoding.Unicode)

            Me.DataGridViewX1.Update()

            xtw.Formatting = Xml.Formatting.Indented
            xtw.Indentation = 4
            xtw.WriteStartDocument()

            xtw.WriteComment(My.Resources.TextCompanyWebsite)
            xtw.WriteComment(My.Resources.TextCompanyEmail)
            xtw.WriteComment(My.Resources.MessageXMLWarning)

            ' Structure written: root element, application info with the data type that
            ' OpenCollection checks, then an Objects element with one object element per item
            ' carrying singular and plural attributes.
            xtw.WriteStartElement("ProblemObjectCollection", "http://www.zallalor.com")

            xtw = XmlUtilities.WriteApplicationInfo(xtw, "WordProblemObjects")

            xtw.WriteStartElement("Objects", "http://www.zallalor.com")

            Dim problemObject As ProblemObject
            For Each problemObject In Me.ProblemObjects
                xtw.WriteStartElement("object")
                xtw.WriteAttributeString("singular", problemObject.Singular)
                xtw.WriteAttributeString("plural", problemObject.Plural)
                xtw.WriteEndElement()
            Next

            ' The two end calls close Objects and then the root element.
            xtw.WriteEndElement()
            xtw.WriteEndElement()
            xtw.WriteEndDocument()
            xtw.Flush()

            ' Save is disabled again until the next grid change.
            Me.ButtonItemSave.Enabled = False

            Return True

        Catch ex As IO.IOException
            ' Only IOException is reported here; the method then returns False. Other exceptions
            ' propagate after the Finally block runs.
            ShowWarningMessage("File could not be saved. Reason: " & ex.Message)

        Finally
            ' The writer and the stream are closed whether the write succeeded or not.
            If xtw IsNot Nothing Then
                Try
                    xtw.Close()
                Catch ex As IO.IOException
                    'Just ignore any exceptions. If the file failed to load right,
                    'it will be caught when the user attempts to open it again.
                End Try
                xtw = Nothing
            End If

            If filestr IsNot Nothing Then
                filestr.Close()
                filestr.Dispose()
            End If

        End Try

    End Function

#End Region

#End Region

#Region " Grid Management "

    Private Sub AddToDataGrid(ByVal value1 As String, ByVal value2 As String)
        Me.DataGridViewX1.Rows.Add()
        ' The new row is the last one, so RowCount - 1 addresses it. For example, with three rows
        ' present the values go into row index 2 after the add.
        Me.DataGridViewX1.Rows(Me.DataGridViewX1.RowCount - 1).Cells(0).Value = value1
        Me.DataGridViewX1.Rows(Me.DataGridViewX1.RowCount - 1).Cells(1).Value = value2

        ' All other rows are deselected so that only the new row is selected, and it is scrolled
        ' into view.
        If Me.DataGridViewX1.SelectedRows.Count > 0 Then
            Dim j As Integer
            For j = Me.DataGridViewX1.SelectedRows.Count - 1 To 0 Step -1
                Me.DataGridViewX1.SelectedRows(j).Selected = False
            Next
        End If

        Me.DataGridViewX1.Rows(Me.DataGridViewX1.Rows.Count - 1).Selected = True
        Me.DataGridViewX1.FirstDisplayedScrollingRowIndex = Me.DataGridViewX1.Rows.Count - 1

    End Sub

    Private Sub CollectionToGrid()

        ' Rows are rebuilt from scratch. Example: two objects give rows 0 and 1, with singular in
        ' cell 0 and plural in cell 1.
        Me.DataGridViewX1.Rows.Clear()

        ' Blocking the grid handlers keeps a programmatic fill from marking the document dirty.
        m_blockGridEvents = True

        Dim i As Integer
        For i = 0 To ProblemObjects.Count - 1
            Me.DataGridViewX1.Rows.Add()
            Me.DataGridViewX1.Rows(i).Cells(0).Value = ProblemObjects(i).Singular
            Me.DataGridViewX1.Rows(i).Cells(1).Value = ProblemObjects(i).Plural
        Next

        m_blockGridEvents = False
    End Sub

    Private Sub GridToCollection()
        Me.DataGridViewX1.Update()

        Dim problemObject As ProblemObject
        Dim problemObjects As New MyCollections.TCollection(Of ProblemObject)

        Dim row As DataGridViewRow

        For Each row In Me.DataGridViewX1.Rows

            Try
                ' The grid's placeholder row for new entries is not saved.
                If row.IsNewRow Then
                    Continue For
                End If
                problemObject = New ProblemObject
                ' A Nothing cell leaves that property at its ProblemObject default, while rows
                ' with both cells empty are still added.
                If row.Cells(0).Value IsNot Nothing Then
                    problemObject.Singular = row.Cells(0).Value
                End If
                If row.Cells(1).Value IsNot Nothing Then
                    problemObject.Plural = row.Cells(1).Value
                End If
                problemObjects.Add(problemObject)

            Catch ex As NullReferenceException
            End Try

        Next

        ' The reference is replaced with a new collection, so a collection the caller obtained
        ' earlier no longer tracks this editor.
        _problemObjects = problemObjects

    End Sub

#End Region

#Region " Validation "
    Private Function CheckForData() As Boolean

        If Me.DataGridViewX1.Rows.Count < 1 Then
            ShowInfoMessage(My.Resources.MessageNoItemsToSave)
            Return False
        End If

        Dim row As DataGridViewRow
        Dim testSet As Boolean
        For Each row In Me.DataGridViewX1.Rows
            ' CStr turns a Nothing cell into an empty string, so empty cells count as blank.
            ' Example: rows ("", "") and ("apple", "") pass because the second row has a value.
            If CStr(row.Cells(0).Value) <> String.Empty OrElse CStr(row.Cells(1).Value) <> String.Empty Then
                testSet = True
                Exit For
            End If
        Next

        If testSet Then
            Return True
        Else
            ShowInfoMessage(My.Resources.MessageNoItemsToSave)
            Return False
        End If

    End Function

    Private Function IsValidPattern(ByVal pattern As String) As Boolean

        'At present, just returns true
        Return True

    End Function
#End Region

End Class
End Namespace
