' Edits a list of subtraction word-problem templates in a grid, where each row holds an active
' flag and the template text, and saves it to or loads it from an XML file. The constructor fills
' the grid from the collection it is given. Grid edits set a shared unsaved-changes flag, and bulk
' loads suppress that through the event-blocking flag. New, Open and closing the form all ask
' OkToClose first, which may save through Save or SaveAs. Saving copies the grid back into the
' collection before writing it, so the grid is the working copy and the collection is rebuilt from
' it.
#Region " Imports "

Imports System.Xml

#End Region

Namespace WordProblems

''' <summary>
''' This class is used to manage editing of basic subtraction problem templates.
''' </summary>
''' <remarks></remarks>
Public Class ProblemsSubtractionTemplateEditor

#Region " Class-level Declarations "

    ''' <summary>
    ''' True once the grid differs from the last load or save. OkToClose uses it to decide whether
    ''' to ask about saving.
    ''' </summary>
    Private m_documentChanged As Boolean
    ''' <summary>
    ''' Path of the current file, empty for an unsaved collection. Save uses SaveAs when this is
    ''' empty, and the OK button stores it as the path to reopen.
    ''' </summary>
    Private m_filePath As String = String.Empty
    ''' <summary>
    ''' While True, the grid's change, add and remove handlers return early, so filling the grid in
    ''' code does not mark the document as changed.
    ''' </summary>
    Private m_blockGridEvents As Boolean

    ''' <summary>
    ''' Replaced wholesale by GridToCollection on every save and by FileCannotBeOpened when defaults
    ''' are loaded, so it only matches the grid right after one of those or a load.
    ''' </summary>
    Private _problemTemplates As MyCollections.TCollection(Of WordProblems.ProblemTemplate)
    Private _numberFormat As NumberFormatType = NumberFormatType.NumbersLessThanTenAsWords

#End Region

#Region " Public Properties "

    Public ReadOnly Property ProblemTemplates() As MyCollections.TCollection(Of WordProblems.ProblemTemplate)
        Get
            Return Me._problemTemplates
        End Get
    End Property

    Public Property NumberFormat() As NumberFormatType
        Get
            Return Me._numberFormat
        End Get
        Set(ByVal value As NumberFormatType)
            Me._numberFormat = value
        End Set
    End Property

#End Region

#Region " Constructors "

    ''' <summary>
    ''' Creates a new collection based on the collection of templates that is passed.
    ''' </summary>
    ''' <param name="templates"></param>
    ''' <remarks></remarks>
    Public Sub New(ByVal templates As MyCollections.TCollection(Of WordProblems.ProblemTemplate), _
        ByVal numberFormat As NumberFormatType)

        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        ' The caller's collection is used as given and shown by CollectionToGrid below.
        Me._problemTemplates = templates

        Me.NumberFormat = numberFormat

        ' The stored path of the last used template file only sets the title and the current path
        ' here. The grid still shows the templates passed in, not that file's contents.
        Dim verifiedFilePath As String = FileUtilities.VerifyFilePath(My.Forms.FormWorkspace.AppSettings.TemplatesSubtractionFilePath)

        If verifiedFilePath <> String.Empty Then
            Me.Text = "Basic Subtraction Problem Templates:  " & verifiedFilePath
            m_filePath = verifiedFilePath
        End If

        Me.CollectionToGrid()

        ' Reset after filling the grid, because the grid's clear happens before events are blocked
        ' and could already have marked the document as changed.
        m_documentChanged = False

    End Sub

#End Region

#Region " Private Methods "

    ''' <summary>
    ''' Appends one row as active, with the given text, then makes it the only selected row and
    ''' scrolls to it. The add is not blocked, so RowsAdded marks the document as changed.
    ''' </summary>
    Private Sub AddToDataGrid(ByVal value As String)

        'Add check box column and beside the column.
        Me.DataGridViewX1.Rows.Add()
        ' Column 1 holds the active check box and column 2 the template text. Column 0 is the
        ' preview column handled in CellClick.
        Me.DataGridViewX1.Rows(Me.DataGridViewX1.RowCount - 1).Cells(1).Value = True
        Me.DataGridViewX1.Rows(Me.DataGridViewX1.RowCount - 1).Cells(2).Value = value

        If Me.DataGridViewX1.SelectedRows.Count > 0 Then
            ' Deselects in reverse order, because each deselection shrinks SelectedRows.
            For index As Integer = Me.DataGridViewX1.SelectedRows.Count - 1 To 0 Step -1
                Me.DataGridViewX1.SelectedRows(index).Selected = False
            Next
        End If

        Me.DataGridViewX1.Rows(Me.DataGridViewX1.Rows.Count - 1).Selected = True
        Me.DataGridViewX1.FirstDisplayedScrollingRowIndex = Me.DataGridViewX1.Rows.Count - 1

    End Sub

    Private Sub ProblemsSubtractionTemplateEditor_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing

        ' Cancels closing when the user chooses Cancel at the save prompt or the save does not
        ' complete.
        If Me.OkToClose Then
            e.Cancel = False
        Else
            e.Cancel = True
        End If

    End Sub

    Private Sub ButtonItemNew_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ButtonItemNew.Click

        Me.NewCollection()

    End Sub

    Private Sub ButtonItemOpen_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ButtonItemOpen.Click
        Me.Open()
    End Sub

    Private Sub ButtonItemSave_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ButtonItemSave.Click
        Me.Save()
    End Sub

    Private Sub ButtonItemSaveAs_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ButtonItemSaveAs.Click
        ' Save already clears the flag itself, but SaveAs does not, so it is cleared here only
        ' when the save succeeded.
        If Me.SaveAs() Then m_documentChanged = False
    End Sub

    Private Sub ButtonItemDeleteRow_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ButtonItemDeleteRow.Click
        Me.DeleteSelectedRows()
    End Sub

    Private Sub ButtonOk_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ButtonOk.Click
        ' save currently opened template collection as user setting. It will be opened next time user opens this editor. 
        FormWorkspace.AppSettings.TemplatesSubtractionFilePath = m_filePath
    End Sub

    Private Sub CheckBoxSelect_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles CheckBoxSelect.CheckedChanged
        Dim val As Boolean = Me.CheckBoxSelect.Checked

        For Each d As DataGridViewRow In Me.DataGridViewX1.Rows
            ' Each change raises CellValueChanged, so toggling this marks the document as changed.
            d.Cells(1).Value = val
        Next
    End Sub

    Private Sub ButtonAdd_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ButtonAdd.Click
        ' IsValidTemplate shows a preview of the trimmed text and returns True only when the user
        ' confirms.
        If Me.IsValidTemplate(Me.TextBoxProblem.Text.Trim) Then

            Me.AddToDataGrid(Me.TextBoxProblem.Text.Trim)
            m_documentChanged = True
        End If

    End Sub

    Private Sub CollectionToGrid()

        ' The grid is rebuilt from scratch, so row indexes match collection indexes in the loop
        ' below.
        Me.DataGridViewX1.Rows.Clear()
        m_blockGridEvents = True

        Dim loopX As Integer
        For loopX = 0 To ProblemTemplates.Count - 1

            Me.DataGridViewX1.Rows.Add()
            ' Rows are addressed by the loop index, which holds because each Add appends one row
            ' to a grid that was just cleared.
            Me.DataGridViewX1.Rows(loopX).Cells(1).Value = ProblemTemplates(loopX).Active
            Me.DataGridViewX1.Rows(loopX).Cells(2).Value = ProblemTemplates(loopX).Text
        Next

        m_blockGridEvents = False

    End Sub

    Private Sub GridToCollection()

        ' Other cell values are read directly below. This only redraws the grid.
        Me.DataGridViewX1.Update()

        Dim newTemplates As New MyCollections.TCollection(Of WordProblems.ProblemTemplate)

        For Each row As DataGridViewRow In Me.DataGridViewX1.Rows
            Try
                ' Skips the grid's placeholder row for new input, so it never becomes an empty
                ' template.
                If row.IsNewRow Then
                    Continue For
                Else
                    Dim template As New WordProblems.ProblemTemplate
                    ' Empty cells keep whatever default a new ProblemTemplate has rather than
                    ' failing the conversion.
                    If row.Cells(1).Value IsNot Nothing Then
                        template.Active = CBool(row.Cells(1).Value)
                    End If

                    If row.Cells(2).Value IsNot Nothing Then
                        template.Text = CStr(row.Cells(2).Value)
                    End If

                    newTemplates.Add(template)
                End If
            Catch ex As NullReferenceException

            End Try
        Next row

        ' Rows become templates in grid order, which is the order the file is written in.
        _problemTemplates = newTemplates

    End Sub

    Private Sub DataGridViewX1_CellClick(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles DataGridViewX1.CellClick

        ' Only clicks on column 0 of a real row preview, because header clicks report row index
        ' -1.
        If e.ColumnIndex = 0 AndAlso e.RowIndex >= 0 Then
            Me.ShowPreview(e.RowIndex)
        End If

    End Sub

    Private Sub DataGridView_CellValueChanged(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles DataGridViewX1.CellValueChanged

        ' The same guard and steps appear in the add and remove handlers below. Any user edit
        ' marks the document as changed and enables Save.
        If m_blockGridEvents Then Return

        m_documentChanged = True
        Me.ButtonItemSave.Enabled = True

    End Sub

    Private Sub DataGridView_RowsAdded(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewRowsAddedEventArgs) Handles DataGridViewX1.RowsAdded

        If m_blockGridEvents Then Return

        m_documentChanged = True
        Me.ButtonItemSave.Enabled = True

    End Sub

    Private Sub DataGridView_RowsRemoved(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewRowsRemovedEventArgs) Handles DataGridViewX1.RowsRemoved

        If m_blockGridEvents Then Return

        m_documentChanged = True
        Me.ButtonItemSave.Enabled = True

    End Sub

    ''' <summary>
    ''' Deletes the currently selected rows.
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub DeleteSelectedRows()

        Dim dlgResult As System.Windows.Forms.DialogResult
        dlgResult = Utilities.ShowQuestionMessageYesNo(Me, "Are you sure you want to delete the selected rows?")

        If dlgResult = Windows.Forms.DialogResult.Yes Then

            Dim SelectedRow As DataGridViewRow

            ' The selected rows are taken first because removing a row can clear the selection.
            Dim selectedRows As DataGridViewRow() = Me.DataGridViewX1.SelectedRows.Cast(Of DataGridViewRow)().ToArray()
            ' Removing a row raises RowsRemoved, which marks the document as changed.
            For index As Integer = selectedRows.Length - 1 To 0 Step -1

                SelectedRow = selectedRows(index)
                Me.DataGridViewX1.Rows.Remove(SelectedRow)

            Next

        End If

    End Sub

    Private Sub NewCollection()

        ' Asks about unsaved changes first. Cancelling, or a save that fails, leaves the current
        ' collection untouched.
        If Not Me.OkToClose Then
            Exit Sub
        End If

        Me.Cursor = Cursors.WaitCursor
        ' Events are blocked so the clear does not mark the empty grid as changed. The collection
        ' itself is not emptied until the next save rebuilds it from the grid.
        m_blockGridEvents = True
        Me.DataGridViewX1.Rows.Clear()

        Me.ButtonItemSave.Enabled = False
        m_filePath = String.Empty
        m_documentChanged = False

        Me.Text = "Basic Subtraction Problem Templates"

        m_blockGridEvents = False
        Me.Cursor = Cursors.Default

    End Sub

    Private Sub Open()

        If Not Me.OkToClose Then
            Exit Sub
        End If


        Dim openFilePath As String = String.Empty

        'select file to open
        Dim openDialog As New OpenFileDialog
        openDialog.ValidateNames = True
        ' The dialog starts in the application's data folder, the same folder SaveAs uses.
        openDialog.InitialDirectory = FileUtilities.AcquireDataDirectory
        openDialog.Filter = "Basic Subtraction Template Collection (*.xml)|*.xml"
        If openDialog.ShowDialog() = System.Windows.Forms.DialogResult.OK Then
            openFilePath = openDialog.FileName
            If openFilePath Is Nothing Then
                openDialog.Dispose()
                Exit Sub
            End If
        Else
            openDialog.Dispose()
            Exit Sub
        End If

        openDialog.Dispose()

        ' Gives the closed dialog time to repaint the form before the load starts.
        Utilities.PauseForEvents(100)
        Me.Cursor = Cursors.WaitCursor

        ' Blocks change tracking for the whole load, including any default templates loaded after
        ' a failed open.
        m_blockGridEvents = True

        ' On failure the previous path, title and change flag are kept, even if default templates
        ' replaced the grid contents.
        If Me.OpenCollection(openFilePath) Then
            m_documentChanged = False
            Me.ButtonItemSave.Enabled = False
            m_filePath = openFilePath
            Me.Text = "Basic Subtraction Problem Templates: " & openFilePath
        End If

        m_blockGridEvents = False
        Me.Cursor = Cursors.Default

    End Sub

    ''' <summary>
    ''' Returns False when the file cannot be read or is not a subtraction template file, after
    ''' offering defaults. Otherwise it replaces the collection and grid with the file's templates.
    ''' It reads the layout that SaveCollection writes.
    ''' </summary>
    Private Function OpenCollection(ByVal filePath As String) As Boolean

        Dim xDoc As New XmlDocument

        'initialize 
        xDoc = XmlUtilities.GetNewXmlDocumentForRead(filePath)

        If xDoc Is Nothing Then
            Me.FileCannotBeOpened()
            Return False
        End If

        Dim xNav As XPath.XPathNavigator = xDoc.CreateNavigator()

        ' Checks the application info that SaveCollection writes, so another template kind is
        ' rejected before the collection is cleared.
        If Not XmlUtilities.DataFileTypeIsMatch(xNav, "SubtractionProblemTemplates") Then
            Me.FileCannotBeOpened()
            Return False
        End If

        Me.ProblemTemplates.Clear()

        'The filename is being opened.
        xNav = xDoc.CreateNavigator()
        Dim xNodes As Xml.XPath.XPathNodeIterator

        ' Finds the first Templates element in the file's namespace, matching the root itself if
        ' needed, and then walks its child elements.
        xNodes = xNav.SelectDescendants("Templates", "http://www.zallalor.com", True)
        xNodes.MoveNext()

        xNodes = xNodes.Current.SelectChildren(XPath.XPathNodeType.Element)

        If xNodes.Count > 0 Then
            Dim active As Boolean
            Dim template As WordProblems.ProblemTemplate

            Do While xNodes.MoveNext() = True
                template = New WordProblems.ProblemTemplate
                ' Elements without attributes are skipped. Attributes are read by position, not by
                ' name: the first is the active flag and the second is the text, the order
                ' SaveCollection writes them in.
                If xNodes.Current.HasAttributes Then

                    xNodes.Current.MoveToFirstAttribute()

                    ' SaveCollection writes the flag as "True" or "False", which TryParse reads
                    ' back. Any other value leaves the template's default Active.
                    If Boolean.TryParse(xNodes.Current.Value, active) Then
                        template.Active = active
                    End If

                    xNodes.Current.MoveToNextAttribute()

                    template.Text = xNodes.Current.Value

                    Me.ProblemTemplates.Add(template)

                    ' Returns the navigator from the attribute to the element so MoveNext
                    ' continues with the next sibling.
                    xNodes.Current.MoveToParent()
                End If
            Loop

        End If

        'Add to grid
        Me.CollectionToGrid()

        Return True

    End Function

    Private Sub FileCannotBeOpened()

        Dim msgResult As DialogResult

        msgResult = Utilities.ShowWarningMessageYesNo("The problem templates file cannot be opened. " & _
        "The file may be damaged or is not a problem templates file. " & ControlChars.NewLine & _
        ControlChars.NewLine & "Do you want to load a default set of templates?")

        If msgResult = Windows.Forms.DialogResult.Yes Then
            ' Replaces the collection with the defaults even though the caller still returns
            ' False.
            Me._problemTemplates = ProblemsSubtractionUtilities.GetDefaultTemplates()
            Me.CollectionToGrid()
        End If

    End Sub

    Private Function OkToClose() As Boolean

        ' Nothing to lose, so no prompt.
        If m_documentChanged = False Then Return True

        Dim msgResult As DialogResult

        msgResult = Utilities.ShowQuestionMessageYesNoCancel(My.Forms.FormWorkspace, _
        My.Resources.MessageSaveChangesToCollection)

        Select Case msgResult
            Case Windows.Forms.DialogResult.Yes
                'save changes
                If Me.Save Then
                    Return True
                Else
                    Return False
                End If

            Case Windows.Forms.DialogResult.No
                'dont save changes
                Return True

            Case Windows.Forms.DialogResult.Cancel
                'cancel save
                Return False

        End Select

    End Function

    Private Function Save() As Boolean

        ' Refuses to save a grid with no rows or only blank texts, after telling the user.
        If Not CheckForData() Then Return False

        ' An unsaved collection has no path yet, so the user picks one in SaveAs.
        If m_filePath = String.Empty Then
            If Me.SaveAs Then
                m_documentChanged = False
                Return True
            Else
                Return False
            End If

        Else
            If SaveCollection(m_filePath) Then
                m_documentChanged = False
                Return True
            Else
                Return False
            End If
        End If

    End Function

    Private Function SaveAs() As Boolean

        If Not CheckForData() Then Return False

        'choose file name
        Dim saveDialog As New SaveFileDialog
        saveDialog.AddExtension = True
        saveDialog.ValidateNames = True
        saveDialog.OverwritePrompt = True
        saveDialog.DefaultExt = ".xml"
        saveDialog.FileName = "basic subtraction problem templates"
        saveDialog.Filter = "Basic Subtraction Templates Collection (*.xml)|*.xml"
        saveDialog.InitialDirectory = FileUtilities.AcquireDataDirectory()

        ' Show the dialog and get result.
        If saveDialog.ShowDialog() = System.Windows.Forms.DialogResult.OK Then
            If saveDialog.FileName Is Nothing Then
                saveDialog.Dispose()
                Return False
            Else
                ' The path is taken before writing, so it is kept even if the write below fails.
                m_filePath = saveDialog.FileName
            End If
        Else
            saveDialog.Dispose()
            Return False
        End If

        saveDialog.Dispose()

        ' Lets the closed dialog repaint before the file is written.
        Utilities.PauseForEvents(100)

        If SaveCollection(m_filePath) Then
            Me.Text = "Basic Subtraction Problem Templates: " & m_filePath
            ' Remembers the new file so the constructor shows this path next time the editor
            ' opens.
            My.Forms.FormWorkspace.AppSettings.TemplatesSubtractionFilePath = m_filePath
            Return True
        End If

    End Function

    Private Function SaveCollection(ByVal filePath As String) As Boolean

        ' Rebuilds the collection from the grid first, so the file holds what the user sees,
        ' including unchecked and edited rows.
        Me.GridToCollection()

        Dim xFileStream As System.IO.FileStream = Nothing
        Dim xWriter As System.Xml.XmlTextWriter = Nothing

        Try
            ' A Nothing stream ends the save with False and no write.
            xFileStream = FileUtilities.OpenFileStreamWrite(filePath, False)
            If xFileStream Is Nothing Then Return False

            ' Writes UTF-16 text, which the file reader detects from the byte order mark.
            xWriter = New Xml.XmlTextWriter(xFileStream, System.Text.Encoding.Unicode)

            Me.DataGridViewX1.Update()

            'write document
            xWriter.Formatting = System.Xml.Formatting.Indented
            xWriter.Indentation = 4

            xWriter.WriteStartDocument()
            xWriter.WriteComment(My.Resources.TextCompanyWebsite)
            xWriter.WriteComment(My.Resources.TextCompanyEmail)
            xWriter.WriteComment(My.Resources.MessageXMLWarning)


            'write for Any element                   
            xWriter.WriteStartElement("TemplateCollection", "http://www.zallalor.com")
            ' The returned writer is reassigned, so the rest of the document is written through
            ' whatever writer the helper returns.
            xWriter = XmlUtilities.WriteApplicationInfo(xWriter, "SubtractionProblemTemplates")

            xWriter.WriteStartElement("Templates", "http://www.zallalor.com")

            For Each template As WordProblems.ProblemTemplate In Me.ProblemTemplates
                xWriter.WriteStartElement("template")
                ' Attribute order matters: OpenCollection reads the first attribute as the flag
                ' and the second as the text.
                xWriter.WriteAttributeString("active", CStr(template.Active))
                xWriter.WriteAttributeString("text", template.Text)
                xWriter.WriteEndElement()
            Next

            ' Closes Templates, then the root.
            xWriter.WriteEndElement()
            xWriter.WriteEndElement() 'end of collection

            xWriter.WriteEndDocument()
            xWriter.Flush()

            ' Only a completed write disables Save. The change flag is cleared by the caller.
            Me.ButtonItemSave.Enabled = False

            Return True

        Catch xIO As System.IO.IOException
            ' Only IO errors are caught here. The function then falls through and returns the
            ' Boolean default, False.
            Utilities.ShowWarningMessage("File could not be saved. Reason: " & xIO.Message)
        Finally
            ' Runs on every path, including the early return, so the writer and the stream are
            ' always released.
            If xWriter IsNot Nothing Then
                Try
                    xWriter.Close()
                Catch ex As System.IO.IOException

                End Try
                xWriter = Nothing
            End If
            If xFileStream IsNot Nothing Then
                xFileStream.Close()
                xFileStream.Dispose()
            End If
        End Try

    End Function

    Private Function CheckForData() As Boolean

        ' Both checks show the same message. A grid with rows whose texts are all blank counts as
        ' empty.
        If Me.DataGridViewX1.Rows.Count < 1 Then
            Utilities.ShowInfoMessage( _
            My.Resources.MessageNoItemsToSave)
            Return False
        End If

        Dim blnFoundText As Boolean
        For Each row As DataGridViewRow In Me.DataGridViewX1.Rows
            ' CStr of an empty cell gives an empty string, so blank rows do not count as data.
            If CStr(row.Cells(2).Value) <> String.Empty Then
                blnFoundText = True
                Exit For
            End If
        Next

        If blnFoundText Then
            Return True
        Else
            Utilities.ShowInfoMessage( _
            My.Resources.MessageNoItemsToSave)
            Return False
        End If

    End Function

    Private Sub ShowPreview(ByVal rowIndex As Integer)

        Dim templateText As String = CStr(Me.DataGridViewX1.Rows(rowIndex).Cells(2).Value)

        ' Fills the row's template with fixed sample values, names and item words, so any template
        ' can be previewed without real data.
        Dim msg As String = ProblemsSubtractionUtilities.GetProblemText(2, 3, 5, templateText, "John", "Jane", _
            "apple", "apples", Me.NumberFormat)

        Utilities.ShowInfoMessage(Me, msg)

    End Sub

    Private Function IsValidTemplate(ByVal pattern As String) As Boolean
        ' The text box is read directly, so the result does not depend on the pattern argument.
        Dim templateText As String = Me.TextBoxProblem.Text.Trim

        Dim msgText As String = "This is a sample of how your problem will appear when the tags are replaced with data:" & ControlChars.NewLine & ControlChars.NewLine
        ' Uses the same fixed sample data as ShowPreview, so the confirmation shows the same
        ' preview the grid would.
        Dim msgProblem As String = ProblemsSubtractionUtilities.GetProblemText(2, 3, 5, templateText, "John", "Jane", _
            "apple", "apples", Me.NumberFormat)
        Dim msgAppend As String = ControlChars.NewLine & ControlChars.NewLine & _
            "Do you want to continue to add this problem template to your template collection?"
        Dim dlgResult As DialogResult = Utilities.ShowQuestionMessageYesNo(Me, msgText & msgProblem & msgAppend)

        ' Any answer other than Yes leaves the function's Boolean default, False, and the template
        ' is not added.
        If dlgResult = Windows.Forms.DialogResult.Yes Then
            Return True
        End If
    End Function

#End Region

End Class

End Namespace
