' Edits a collection of wages problem templates in a grid and reads and writes it as an XML file.
' Each grid row has a preview cell in column 0, an active flag in column 1, a solve-for choice in
' column 2 and the template text in column 3. CollectionToGrid fills the rows from
' ProblemTemplates, and GridToCollection rebuilds the collection from the rows just before each
' write. Grid events set m_documentChanged unless m_blockGridEvents is raised during bulk loads,
' and OkToClose checks that flag before the form closes, a file opens or a new collection starts.
' Solve-for values are stored as indexes 0 to 5 and shown as names, converted by GetSolveForString
' and GetSolveForIndex.
Namespace ConsumerMath
Public Class WagesTemplateEditor

    ''' <summary>
    ''' Set by user edits to the grid and cleared after a load or a successful save; OkToClose only
    ''' asks about saving while it is True.
    ''' </summary>
    Private m_documentChanged As Boolean
    ''' <summary>
    ''' Empty means no file has been chosen yet, which makes Save hand off to SaveAs.
    ''' </summary>
    Private m_filePath As String = String.Empty
    ''' <summary>
    ''' Raised while the code itself fills or clears the grid, so the grid event handlers do not
    ''' count those changes as user edits.
    ''' </summary>
    Private m_blockGridEvents As Boolean
    Private _problemTemplates As MyCollections.TCollection(Of WagesProblemTemplate)
    Public ReadOnly Property ProblemTemplates() As MyCollections.TCollection(Of WagesProblemTemplate)
        Get
            Return _problemTemplates
        End Get
    End Property

    Public Sub New(ByVal templates As MyCollections.TCollection(Of WagesProblemTemplate))
        MyBase.New()
        InitializeComponent()
        _problemTemplates = templates
        ' Reuses the templates path kept in the settings; if VerifyFilePath returns an empty
        ' string, the title keeps its designer text and m_filePath stays empty.
        Dim filePath As String = FileUtilities.VerifyFilePath(FormWorkspace.AppSettings.TemplatesWagesFilePath)
        If (filePath <> String.Empty) Then
            Me.Text = "Wages Problem Templates:  " & filePath
            m_filePath = filePath
        End If
        Me.ComboBoxExSolveFor.SelectedIndex = 0
        ' The combo items must match the strings in GetSolveForString exactly and be added in
        ' index order 0 to 5.
        Dim col As DevComponents.DotNetBar.Controls.DataGridViewComboBoxExColumn = CType(Me.DataGridViewX1.Columns(2), DevComponents.DotNetBar.Controls.DataGridViewComboBoxExColumn)
        col.Items.Add("Gross Pay")
        col.Items.Add("Net Pay")
        col.Items.Add("Hourly Rate")
        col.Items.Add("Hours Worked")
        col.Items.Add("Deductions Percent")
        col.Items.Add("Deductions")
        CollectionToGrid()
        ' Cleared after the grid is filled, so the editor opens unmodified even if filling raised
        ' grid events.
        m_documentChanged = False
    End Sub

    Private Sub ProblemsAdditionTemplateEditor_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        ' OkToClose may offer to save first; Cancel, or a save that fails, keeps the form open.
        If OkToClose() Then e.Cancel = False Else e.Cancel = True
    End Sub
    Private Sub ButtonItemNew_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonItemNew.Click
        NewCollection()
    End Sub
    Private Sub ButtonItemOpen_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonItemOpen.Click
        Open()
    End Sub
    Private Sub ButtonItemSave_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ButtonItemSave.Click
        Save()
    End Sub
    Private Sub ButtonItemSaveAs_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonItemSaveAs.Click
        SaveAs()
    End Sub
    Private Sub ButtonItemDeleteRow_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonItemDeleteRow.Click
        DeleteSelectedRows()
    End Sub

    Private Sub ButtonOk_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonOk.Click
        ' The path reaches the settings only here and in SaveAs, so a file that was opened is
        ' remembered only after OK or a Save As.
        FormWorkspace.AppSettings.TemplatesWagesFilePath = m_filePath
    End Sub
    Private Sub CheckBoxActivate_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CheckBoxActivate.CheckedChanged
        Dim value As Boolean = CheckBoxActivate.Checked
        ' Each assignment raises CellValueChanged, so toggling this box marks the document
        ' changed.
        For Each row As DataGridViewRow In Me.DataGridViewX1.Rows
            row.Cells(1).Value = value
        Next
    End Sub
    Private Sub ButtonAdd_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonAdd.Click
        ' A row is added only after the user confirms the sample preview that IsValidTemplate
        ' shows.
        If IsValidTemplate(TextBoxProblem.Text.Trim, ComboBoxExSolveFor.SelectedIndex) Then
            AddToDataGrid(TextBoxProblem.Text.Trim, ComboBoxExSolveFor.SelectedIndex)
            m_documentChanged = True
        End If
    End Sub
    Private Sub AddToDataGrid(ByVal value As String, ByVal solveFor As Integer)
        ' The new row is the last one, so RowCount - 1 addresses it; Rows.Add also raises
        ' RowsAdded, which enables Save.
        DataGridViewX1.Rows.Add()
        DataGridViewX1.Rows(DataGridViewX1.RowCount - 1).Cells(1).Value = True
        DataGridViewX1.Rows(DataGridViewX1.RowCount - 1).Cells(3).Value = value
        Dim comboCell As DevComponents.DotNetBar.Controls.DataGridViewComboBoxExCell = Nothing
        comboCell = CType(DataGridViewX1.Rows(DataGridViewX1.RowCount - 1).Cells(2), DevComponents.DotNetBar.Controls.DataGridViewComboBoxExCell)
        comboCell.Value = GetSolveForString(solveFor)
        If DataGridViewX1.SelectedRows.Count > 0 Then
            ' Deselects from the end backwards because clearing Selected removes a row from
            ' SelectedRows and would shift any forward index.
            For i As Integer = DataGridViewX1.SelectedRows.Count - 1 To 0 Step -1
                DataGridViewX1.SelectedRows(i).Selected = False
            Next
        End If
        DataGridViewX1.Rows(DataGridViewX1.Rows.Count - 1).Selected = True
        ' Scrolls so the newly added and selected row is in view.
        DataGridViewX1.FirstDisplayedScrollingRowIndex = DataGridViewX1.Rows.Count - 1
    End Sub
    Private Sub CollectionToGrid()
        DataGridViewX1.Rows.Clear()
        m_blockGridEvents = True
        Dim comboCell As DevComponents.DotNetBar.Controls.DataGridViewComboBoxExCell = Nothing
        ' Row i mirrors template i; the loop runs with m_blockGridEvents raised so loaded rows are
        ' not counted as edits.
        For i As Integer = 0 To ProblemTemplates.Count - 1
            DataGridViewX1.Rows.Add()
            DataGridViewX1.Rows(i).Cells(1).Value = ProblemTemplates(i).Active
            DataGridViewX1.Rows(i).Cells(3).Value = ProblemTemplates(i).Text
            comboCell = CType(DataGridViewX1.Rows(i).Cells(2), DevComponents.DotNetBar.Controls.DataGridViewComboBoxExCell)
            comboCell.Value = GetSolveForString(ProblemTemplates(i).SolveFor)
        Next
        m_blockGridEvents = False
    End Sub
    Private Sub GridToCollection()
        DataGridViewX1.Update()
        Dim templates As New MyCollections.TCollection(Of WagesProblemTemplate)
        Dim combocell As DevComponents.DotNetBar.Controls.DataGridViewComboBoxExCell = Nothing
        For Each row As DataGridViewRow In Me.DataGridViewX1.Rows
            ' A NullReferenceException while reading a row drops only that row instead of stopping
            ' the whole copy.
            Try
                ' Skips the grid's placeholder row for new entries.
                If row.IsNewRow Then Continue For
                Dim item As New WagesProblemTemplate
                ' A cell that holds Nothing leaves that property as a new WagesProblemTemplate
                ' sets it.
                If Not row.Cells(1).Value Is Nothing Then item.Active = CBool(row.Cells(1).Value)
                If Not row.Cells(2).Value Is Nothing Then item.SolveFor = Me.GetSolveForIndex(CStr(row.Cells(2).Value))
                If Not row.Cells(3).Value Is Nothing Then item.Text = CStr(row.Cells(3).Value)
                templates.Add(item)
            Catch ex As NullReferenceException
            End Try
        Next
        ' Replaces the collection with a new instance rather than editing the existing one in
        ' place.
        _problemTemplates = templates
    End Sub
    ''' <summary>
    ''' Any index outside 0 to 5, such as 7 or -1, is shown as Gross Pay.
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
            Case Else
                Return "Gross Pay"
        End Select
    End Function
    ''' <summary>
    ''' Text that matches no case, including Nothing, reaches End Function and returns 0, the Gross
    ''' Pay index.
    ''' </summary>
    Private Function GetSolveForIndex(ByVal solveFor As String) As Integer
        Select Case solveFor
            Case "Gross Pay" : Return 0
            Case "Net Pay" : Return 1
            Case "Hourly Rate" : Return 2
            Case "Hours Worked" : Return 3
            Case "Deductions Percent" : Return 4
            Case "Deductions" : Return 5
        End Select
    End Function
    Private Sub DataGridViewX1_CellClick(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles DataGridViewX1.CellClick
        ' Only clicks in column 0 of a data row open a preview; header clicks carry a RowIndex of
        ' -1.
        If e.ColumnIndex = 0 AndAlso e.RowIndex >= 0 Then
            ShowPreview(e.RowIndex)
        End If
    End Sub
    Private Sub DataGridView_CellValueChanged(ByVal sender As System.Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles DataGridViewX1.CellValueChanged
        ' Ignores changes made while loading; a user change marks the document changed and
        ' re-enables Save.
        If m_blockGridEvents Then Return
        m_documentChanged = True
        ButtonItemSave.Enabled = True
    End Sub
    Private Sub DataGridView_RowsAdded(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewRowsAddedEventArgs) Handles DataGridViewX1.RowsAdded
        If m_blockGridEvents Then Return
        m_documentChanged = True
        ButtonItemSave.Enabled = True
    End Sub
    Private Sub DataGridView_RowsRemoved(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewRowsRemovedEventArgs) Handles DataGridViewX1.RowsRemoved
        If m_blockGridEvents Then Return
        m_documentChanged = True
        ButtonItemSave.Enabled = True
    End Sub
    Private Sub DeleteSelectedRows()
        Dim result As DialogResult = Utilities.ShowQuestionMessageYesNo(Me, "Are you sure you want to delete the selected rows?")
        If (result = DialogResult.Yes) Then
            Dim row As DataGridViewRow
            ' The selected rows are taken first because removing a row can clear the selection.
            ' Each removal raises RowsRemoved, which marks the document changed.
            Dim selectedRows As DataGridViewRow() = DataGridViewX1.SelectedRows.Cast(Of DataGridViewRow)().ToArray()
            For i As Integer = selectedRows.Length - 1 To 0 Step -1
                row = selectedRows(i)
                DataGridViewX1.Rows.Remove(row)
            Next
        End If
    End Sub
    Private Sub NewCollection()
        ' Cancel, or a save that fails, leaves the grid untouched. ProblemTemplates is not cleared
        ' here; it is rebuilt from the grid when saving.
        If Not OkToClose() Then Return
        Me.Cursor = Cursors.WaitCursor
        m_blockGridEvents = True
        DataGridViewX1.Rows.Clear()
        ButtonItemSave.Enabled = False
        m_documentChanged = False
        m_filePath = String.Empty
        Me.Text = "Wages Problem Templates"
        m_blockGridEvents = False
        Me.Cursor = Cursors.Default
    End Sub
    Private Sub Open()
        If Not OkToClose() Then Return
        Dim filePath As String = String.Empty
        Dim fileDialog As New OpenFileDialog
        fileDialog.ValidateNames = True
        fileDialog.InitialDirectory = FileUtilities.AcquireDataDirectory
        fileDialog.Filter = "Wages Template Collection (*.xml)|*.xml"
        If fileDialog.ShowDialog = DialogResult.OK Then
            filePath = fileDialog.FileName
            ' A selected file without a name leaves the editor as it was.
            If filePath Is Nothing Then Return
        Else
            fileDialog.Dispose()
            Return
        End If
        fileDialog.Dispose()
        Utilities.PauseForEvents(100)
        Me.Cursor = Cursors.WaitCursor
        ' Events stay blocked while the file loads, so loaded rows do not mark the document
        ' changed.
        m_blockGridEvents = True
        ' On failure the path, title and changed flag keep their earlier values.
        If OpenCollection(filePath) Then
            m_documentChanged = False
            ButtonItemSave.Enabled = False
            m_filePath = filePath
            Me.Text = "Wages Problem Templates: " & filePath
        End If
        m_blockGridEvents = False
        Me.Cursor = Cursors.Default
    End Sub
    Private Function OpenCollection(ByVal filePath As String) As Boolean
        Dim reader As New System.Xml.XmlDocument
        ' The helper's result replaces the new XmlDocument; Nothing means the file could not be
        ' read.
        reader = XmlUtilities.GetNewXmlDocumentForRead(filePath)
        If reader Is Nothing Then
            FileCannotBeOpened()
            Return False
        Else
            Dim navigator As System.Xml.XPath.XPathNavigator = reader.CreateNavigator
            ' Checks for the same type string that SaveCollection passes to WriteApplicationInfo.
            If Not XmlUtilities.DataFileTypeIsMatch(navigator, "WagesProblemTemplates") Then
                FileCannotBeOpened()
                Return False
            Else
                ' Empties the current collection in place before refilling it from the file.
                ProblemTemplates.Clear()
                navigator = reader.CreateNavigator
                ' Finds the first Templates element in the namespace that SaveCollection writes;
                ' its child elements are the individual templates.
                Dim itor As System.Xml.XPath.XPathNodeIterator = navigator.SelectDescendants("Templates", "http://www.zallalor.com", True)
                itor.MoveNext()
                itor = itor.Current.SelectChildren(System.Xml.XPath.XPathNodeType.Element)
                If itor.Count > 0 Then
                    Do While itor.MoveNext
                        Dim item As New WagesProblemTemplate
                        ' Elements without attributes are skipped and add no template.
                        If itor.Current.HasAttributes Then
                            Dim tempBoolean As Boolean
                            Dim tempInteger As Integer
                            ' Attributes are read by position as active, solveFor and text, the
                            ' order SaveCollection writes them; a value that fails to parse leaves
                            ' that property at its default.
                            itor.Current.MoveToFirstAttribute()
                            If Boolean.TryParse(itor.Current.Value, tempBoolean) Then item.Active = tempBoolean
                            itor.Current.MoveToNextAttribute()
                            If Integer.TryParse(itor.Current.Value, tempInteger) Then item.SolveFor = tempInteger
                            itor.Current.MoveToNextAttribute()
                            item.Text = itor.Current.Value
                            ProblemTemplates.Add(item)
                            ' Moves back from the attribute to the element so the next MoveNext
                            ' continues with its sibling templates.
                            itor.Current.MoveToParent()
                        End If
                    Loop
                End If
                CollectionToGrid()
                Return True
            End If
        End If
    End Function
    Private Sub FileCannotBeOpened()
        ' On Yes the default templates fill the grid, but OpenCollection still returns False, so
        ' the file path and title are not changed.
        Dim result As DialogResult = Utilities.ShowWarningMessageYesNo("The problem templates file cannot be opened. The file may be damaged or is not a problem templates file. " & ControlChars.NewLine & ControlChars.NewLine & "Do you want to load a default set of templates?")
        If result = DialogResult.Yes Then
            _problemTemplates = WagesUtilities.GetDefaultTemplates
            CollectionToGrid()
        End If
    End Sub
    Private Function OkToClose() As Boolean
        ' No prompt is shown when nothing has changed since the last load or save.
        If m_documentChanged = False Then Return True
        Dim result As DialogResult
        result = Utilities.ShowQuestionMessageYesNoCancel(FormWorkspace, My.Resources.MessageSaveChangesToCollection)
        Select Case result
            Case DialogResult.Yes
                ' A save that fails, or is cancelled in its dialog, returns False so the pending
                ' close, open or new is abandoned.
                If Save() = True Then Return True Else Return False
            Case DialogResult.No
                Return True
            Case DialogResult.Cancel
                Return False
        End Select
    End Function
    Private Function Save() As Boolean
        ' Refuses to save when the grid has no row with a solve-for value.
        If CheckForData() = False Then Return False
        If m_filePath = String.Empty Then
            If SaveAs() = True Then
                m_documentChanged = False
                Return True
            Else
                Return False
            End If
        Else
            ' If SaveCollection fails, the function reaches End Function and returns False,
            ' leaving the changed flag set.
            If SaveCollection(m_filePath) = True Then
                m_documentChanged = False
                Return True
            End If
        End If
    End Function
    Private Function SaveAs() As Boolean
        If CheckForData() = False Then Return False
        Dim fileDialog As New SaveFileDialog
        fileDialog.AddExtension = True
        fileDialog.ValidateNames = True
        fileDialog.OverwritePrompt = True
        fileDialog.DefaultExt = ".xml"
        fileDialog.FileName = "wages problem templates"
        fileDialog.Filter = "Wages Templates Collection (*.xml)|*.xml"
        fileDialog.InitialDirectory = FileUtilities.AcquireDataDirectory
        If fileDialog.ShowDialog = DialogResult.OK Then
            ' The chosen path replaces m_filePath before the write, even if the write then fails.
            If fileDialog.FileName Is Nothing Then Return False Else m_filePath = fileDialog.FileName
        Else
            fileDialog.Dispose()
            Return False
        End If
        fileDialog.Dispose()
        Utilities.PauseForEvents(100)
        If SaveCollection(m_filePath) Then
            Me.Text = "Wages Problem Templates: " & m_filePath
            ' Remembers the new file in the settings so the constructor can reopen it next time.
            FormWorkspace.AppSettings.TemplatesWagesFilePath = m_filePath
            m_documentChanged = False
            Return True
        End If
    End Function
    Private Function SaveCollection(ByVal filePath As String) As Boolean
        ' Copies the grid into ProblemTemplates first, so the file includes every edit, addition
        ' and deletion made in the grid.
        GridToCollection()
        Dim fileStream As System.IO.FileStream = Nothing
        Dim writer As System.Xml.XmlTextWriter = Nothing
        Try
            fileStream = FileUtilities.OpenFileStreamWrite(filePath, False)
            ' Returning inside Try still runs the Finally block below.
            If fileStream Is Nothing Then Return False
            ' Writes with Encoding.Unicode, which is UTF-16.
            writer = New System.Xml.XmlTextWriter(fileStream, System.Text.Encoding.Unicode)
            Me.DataGridViewX1.Update()
            writer.Formatting = System.Xml.Formatting.Indented
            writer.Indentation = 4
            writer.WriteStartDocument()
            writer.WriteComment(My.Resources.TextCompanyWebsite)
            writer.WriteComment(My.Resources.TextCompanyEmail)
            writer.WriteComment(My.Resources.MessageXMLWarning)
            writer.WriteStartElement("TemplateCollection", "http://www.zallalor.com")
            writer = XmlUtilities.WriteApplicationInfo(writer, "WagesProblemTemplates")
            writer.WriteStartElement("Templates", "http://www.zallalor.com")
            ' Each template becomes one element with three attributes in the fixed order that
            ' OpenCollection relies on when reading.
            For Each item As WagesProblemTemplate In Me.ProblemTemplates
                writer.WriteStartElement("template")
                ' The Boolean and Integer values are converted to strings, such as True to "True"
                ' and 3 to "3", which Boolean.TryParse and Integer.TryParse read back.
                writer.WriteAttributeString("active", item.Active)
                writer.WriteAttributeString("solveFor", item.SolveFor)
                writer.WriteAttributeString("text", item.Text)
                writer.WriteEndElement()
            Next
            ' Closes Templates and then TemplateCollection.
            writer.WriteEndElement()
            writer.WriteEndElement()
            writer.WriteEndDocument()
            writer.Flush()
            Me.ButtonItemSave.Enabled = False
            Return True
        Catch ex As System.IO.IOException
            ' After the warning the function returns False by default.
            Utilities.ShowWarningMessage("File could not be saved. " & "Reason: " & ex.Message)
        Finally
            ' The writer and the stream are closed whether or not the write succeeded.
            If writer Is Nothing = False Then
                Try
                    writer.Close()
                Catch ex As System.IO.IOException : End Try
                writer = Nothing
            End If
            If Not fileStream Is Nothing Then
                fileStream.Close()
                fileStream.Dispose()
            End If
        End Try
    End Function
    Private Function CheckForData() As Boolean
        ' An empty grid has nothing to save.
        If Me.DataGridViewX1.Rows.Count < 1 Then
            Utilities.ShowInfoMessage(My.Resources.MessageNoItemsToSave)
            Return False
        End If
        Dim status As Boolean
        For Each row As DataGridViewRow In Me.DataGridViewX1.Rows
            ' At least one row must have a solve-for value; rows that hold only text do not count.
            If Not String.IsNullOrEmpty(CStr(row.Cells(2).Value)) Then
                status = True : Exit For
            End If
        Next
        If status = True Then
            Return True
        Else
            Utilities.ShowInfoMessage(My.Resources.MessageNoItemsToSave)
            Return False
        End If
    End Function
    Private Sub ShowPreview(ByVal rowIndex As Integer)
        Dim problemText As String = DataGridViewX1.Rows(rowIndex).Cells(3).Value
        Dim solveForIndex As Integer = Me.GetSolveForIndex(CType(Me.DataGridViewX1.Rows(rowIndex).Cells(2).Value, String))
        ' The sample values agree with each other: 40 hours at $10.00 gives $400.00 gross, 20% of
        ' that is $80.00 in deductions, and $400.00 minus $80.00 leaves $320.00 net, matching the
        ' answers from GetSolutionString.
        Dim problemStatement As String = WagesUtilities.GetProblemText("$400.00", "$320.00", "$10.00", "40 hours", "20%", "$80.00", problemText) & ControlChars.NewLine & ControlChars.NewLine
        Dim solution As String = "Solution:  " & GetSolutionString(solveForIndex)
        Dim message As String = problemStatement & solution
        Utilities.ShowInfoMessage(Me, message)
    End Sub
    ''' <summary>
    ''' Fills the pattern with the same sample values as ShowPreview and returns True only when the
    ''' user answers Yes; any other answer falls through and returns False.
    ''' </summary>
    Private Function IsValidTemplate(ByVal pattern As String, ByVal solveFor As Integer) As Boolean
        Dim message1 As String = "This is a sample of how your problem will appear when the tags are replaced with data:" & ControlChars.NewLine & ControlChars.NewLine
        Dim problemStatement As String = WagesUtilities.GetProblemText("$400.00", "$320.00", "$10.00", "40 hours", "20%", "$80.00", pattern) & ControlChars.NewLine & ControlChars.NewLine
        Dim solution As String = "This is the solution:  " & GetSolutionString(solveFor) & ControlChars.NewLine & ControlChars.NewLine
        Dim message2 As String = "Do you want to continue to add this problem template to your template collection?"
        Dim message As String = message1 & problemStatement & solution & message2
        Dim result As DialogResult = Utilities.ShowQuestionMessageYesNo(Me, message)
        If result = DialogResult.Yes Then Return True
    End Function
    ''' <summary>
    ''' An index outside 0 to 5 gives an empty solution string.
    ''' </summary>
    Private Function GetSolutionString(ByVal solveFor As Integer) As String
        Dim solution As String = String.Empty
        Select Case solveFor
            Case 0 : solution = "Gross Pay = $400.00"
            Case 1 : solution = "Net Pay = $320.00"
            Case 2 : solution = "Hourly Rate = $10.00"
            Case 3 : solution = "Hours Worked = 40 hours"
            Case 4 : solution = "Deductions Percent = 20%"
            Case 5 : solution = "Deductions = $80.00"
        End Select
        Return solution
    End Function
End Class
End Namespace
