' Edits a list of compound interest problem templates in a grid and loads and saves that list as
' an XML file. Each row carries an active flag, a solve-for choice and the template text. The grid
' is the working copy: CollectionToGrid fills it from the template collection, and
' GridToCollection builds a fresh collection from it just before SaveCollection writes the file.
' Grid change events set a shared dirty flag that OkToClose checks before New, Open or closing the
' form, and m_blockGridEvents suppresses that flag while the code itself refills the grid.
' Solve-for values are stored as indexes 0 to 4 and shown as names, converted by a matching pair
' of functions.
Option Strict On
Option Explicit On 

Imports System
Imports System.IO
Imports System.Xml
Imports System.Xml.XPath
Imports System.Collections.Generic
Imports DevComponents.DotNetBar.Controls
Imports ZallaLor.MathResourceStudio5.MyCollections

Namespace ConsumerMath
Public Class CompoundInterestTemplateEditor

    'VARIABLES
    Private m_documentChanged As Boolean
    ''' <summary>
    ''' Empty means the list has not been saved to or opened from a file yet, so Save falls through
    ''' to SaveAs to ask for a location.
    ''' </summary>
    Private m_filePath As String = String.Empty
    ''' <summary>
    ''' Raised while code clears or refills the grid, so the CellValueChanged, RowsAdded and
    ''' RowsRemoved handlers leave the dirty flag and the Save button alone.
    ''' </summary>
    Private m_blockGridEvents As Boolean
    ''' <summary>
    ''' GridToCollection and the default-template load assign a new collection here rather than
    ''' changing the existing one, so the property can later return a different object than the one
    ''' passed to the constructor.
    ''' </summary>
    Private _problemTemplates As TCollection(Of CompoundInterestProblemTemplate)

    'PROPERTIES
    Public ReadOnly Property ProblemTemplates() As TCollection(Of CompoundInterestProblemTemplate)
        Get
            Return _problemTemplates
        End Get
    End Property

    'METHODS
    Public Sub New(ByVal templates As TCollection(Of CompoundInterestProblemTemplate))

        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        'Assign collection
        _problemTemplates = templates

        'File Path
        Dim filePath As String = FileUtilities.VerifyFilePath(My.Forms.FormWorkspace.AppSettings.TemplatesCompoundInterestFilePath)
        ' The verified path is used only when non-empty; otherwise the caption keeps its designer
        ' text and m_filePath stays empty, so the first Save asks for a file.
        If filePath <> String.Empty Then
            Me.Text = "Compound Interest Problem Templates:  " + filePath
            m_filePath = filePath
        End If

        'Add items to Combobox
        Me.ComboBoxExSolveFor.SelectedIndex = 0

        ' Column 2 holds the solve-for choice, and these items must keep the exact spellings
        ' GetSolveForString returns, or the cell values set later would not match a list item.
        Dim cb As DataGridViewComboBoxExColumn = CType(Me.DataGridViewX1.Columns(2), DataGridViewComboBoxExColumn)
        cb.Items.Add("Interest")
        cb.Items.Add("Principal")
        cb.Items.Add("Time")
        cb.Items.Add("Rate")
        cb.Items.Add("Balance")

        'Convert Problem Templates to Grid
        CollectionToGrid()

        'Document Changed 
        m_documentChanged = False

    End Sub
    Private Sub ProblemsAdditionTemplateEditor_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        ' Closing is cancelled whenever OkToClose returns False, which happens when the user picks
        ' Cancel in the save prompt or the save does not complete.
        If OkToClose() = True Then e.Cancel = False Else e.Cancel = True
    End Sub

    'TOOL BAR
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

    'BUTTONS
    Private Sub ButtonOk_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonOk.Click
        'Save File Path
        My.Forms.FormWorkspace.AppSettings.TemplatesCompoundInterestFilePath = m_filePath
    End Sub
    ''' <summary>
    ''' Writing each row's Active cell raises CellValueChanged, so toggling this box marks the
    ''' document changed.
    ''' </summary>
    Private Sub CheckBoxActivate_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CheckBoxActivate.CheckedChanged
        Dim checked As Boolean = Me.CheckBoxActivate.Checked
        Dim row As DataGridViewRow
        For Each row In Me.DataGridViewX1.Rows
            row.Cells(1).Value = checked
        Next
    End Sub
    Private Sub ButtonAdd_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonAdd.Click

        Dim template As String = Me.TextBoxProblem.Text.Trim
        Dim solveFor As Integer = Me.ComboBoxExSolveFor.SelectedIndex
        ' IsValidTemplate shows a sample of the filled-in problem and its answer, and the row is
        ' added only when the user confirms with Yes.
        If IsValidTemplate(template, solveFor) = True Then
            AddToDataGrid(template, solveFor)
            ' Appending the row also raises RowsAdded, which sets this same flag and enables Save
            ' as well.
            m_documentChanged = True
        End If
    End Sub
    Private Sub AddToDataGrid(ByVal value As String, ByVal solveFor As Integer)

        'Add row to grid
        Dim index As Integer
        Me.DataGridViewX1.Rows.Add()

        'Active
        index = Me.DataGridViewX1.RowCount - 1
        ' New templates start active. Cell 1 is Active, cell 2 the solve-for choice and cell 3 the
        ' template text, the same layout CollectionToGrid and GridToCollection use.
        Me.DataGridViewX1.Rows(index).Cells(1).Value = True

        'Template
        Me.DataGridViewX1.Rows(index).Cells(3).Value = value

        'SolveFor
        Dim cell As DataGridViewComboBoxExCell = Nothing
        cell = CType(Me.DataGridViewX1.Rows(index).Cells(2), DataGridViewComboBoxExCell)
        cell.Value = GetSolveForString(solveFor)

        'Deselect Rows
        If Me.DataGridViewX1.SelectedRows.Count > 0 Then
            ' Walks backwards because clearing Selected removes the row from SelectedRows, and a
            ' forward loop would skip entries as the indexes shift.
            For i As Integer = (Me.DataGridViewX1.SelectedRows.Count - 1) To 0 Step -1
                Me.DataGridViewX1.SelectedRows(i).Selected = False
            Next i
        End If
        ' Afterwards the newly added row is the only selected row.
        Me.DataGridViewX1.Rows(Me.DataGridViewX1.Rows.Count - 1).Selected = True

        'Scroll to bottom
        Me.DataGridViewX1.FirstDisplayedScrollingRowIndex = Me.DataGridViewX1.Rows.Count - 1

    End Sub
    ''' <summary>
    ''' Rows.Clear runs before the block flag is raised, so clearing a filled grid fires RowsRemoved
    ''' and marks the document changed. Callers that need a clean state reset the flag afterwards,
    ''' as the constructor does.
    ''' </summary>
    Private Sub CollectionToGrid()

        'Clear Grid
        Me.DataGridViewX1.Rows.Clear()

        'Block Grid Events
        m_blockGridEvents = True

        Dim cell As DataGridViewComboBoxExCell = Nothing

        'Fill Grid
        For i As Integer = 0 To Me.ProblemTemplates.Count - 1
            Me.DataGridViewX1.Rows.Add()
            ' Column 0 is not filled here. It acts as the preview column handled in CellClick.
            Me.DataGridViewX1.Rows(i).Cells(1).Value = Me.ProblemTemplates(i).Active
            Me.DataGridViewX1.Rows(i).Cells(3).Value = Me.ProblemTemplates(i).Text
            cell = CType(Me.DataGridViewX1.Rows(i).Cells(2), DataGridViewComboBoxExCell)
            ' A stored index outside 0 to 4 shows up as "Principal" through GetSolveForString's
            ' default case.
            cell.Value = GetSolveForString(Me.ProblemTemplates(i).SolveFor)
        Next

        'Unblock Grid Events
        m_blockGridEvents = False

    End Sub
    ''' <summary>
    ''' The local variable named ProblemTemplates shadows the property inside this method. Rows are
    ''' gathered into a new list that becomes visible only through the final assignment to
    ''' _problemTemplates.
    ''' </summary>
    Private Sub GridToCollection()

        'Update Grid
        Me.DataGridViewX1.Update()

        'Create collection
        Dim ProblemTemplates As New TCollection(Of CompoundInterestProblemTemplate)
        Dim template As CompoundInterestProblemTemplate, cell As DataGridViewComboBoxExCell = Nothing

        'Fill collection
        For Each row As DataGridViewRow In Me.DataGridViewX1.Rows
            Try
                ' The placeholder new row of an editable grid is never written out.
                If row.IsNewRow = True Then Continue For
                template = New CompoundInterestProblemTemplate
                ' An empty cell leaves the template's default for that field instead of failing
                ' the row.
                If row.Cells(1).Value IsNot Nothing Then template.Active = CType(row.Cells(1).Value, Boolean)
                ' The file stores the numeric index, so the displayed name is converted back
                ' through GetSolveForIndex.
                If row.Cells(2).Value IsNot Nothing Then template.SolveFor = GetSolveForIndex(CStr(row.Cells(2).Value))
                If row.Cells(3).Value IsNot Nothing Then template.Text = CType(row.Cells(3).Value, String)
                ' A NullReferenceException in any of these steps drops only that row, and the loop
                ' continues with the next one.
                ProblemTemplates.Add(template)
            Catch ex As NullReferenceException

            End Try
        Next

        'Set Class Collection
        _problemTemplates = ProblemTemplates

    End Sub
    ''' <summary>
    ''' Maps a stored index to its display name: 0 Interest, 1 Principal, 2 Time, 3 Rate, 4 Balance.
    ''' Any other number, such as 7 or -1, is shown as "Principal".
    ''' </summary>
    Private Function GetSolveForString(ByVal solveFor As Integer) As String

        Select Case solveFor
            Case 0 : Return "Interest"
            Case 1 : Return "Principal"
            Case 2 : Return "Time"
            Case 3 : Return "Rate"
            Case 4 : Return "Balance"
            Case Else : Return "Principal"
        End Select

    End Function
    ''' <summary>
    ''' Reverses GetSolveForString for the five names, with an exact, case-sensitive match. A string
    ''' that matches no case, including Nothing, falls out of the Select and returns Integer's
    ''' default 0, which reads back as "Interest".
    ''' </summary>
    Private Function GetSolveForIndex(ByVal solveFor As String) As Integer

        Select Case solveFor
            Case "Interest" : Return 0
            Case "Principal" : Return 1
            Case "Time" : Return 2
            Case "Rate" : Return 3
            Case "Balance" : Return 4
        End Select

    End Function

    'GRID
    Private Sub DataGridViewX1_CellClick(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles DataGridViewX1.CellClick
        ' Clicking column 0 opens a preview. RowIndex is -1 for the header row, which is excluded.
        If e.ColumnIndex = 0 AndAlso e.RowIndex >= 0 Then ShowPreview(e.RowIndex)
    End Sub
    ''' <summary>
    ''' A user edit, an added row or a removed row marks the document dirty and re-enables Save,
    ''' which SaveCollection, Open and NewCollection turn off again.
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
    Private Sub DeleteSelectedRows()

        'Get user input
        Dim message As String = "Are you sure you want to delete the selected rows?"
        ' Nothing is removed unless the user answers Yes.
        Dim result As DialogResult = Utilities.ShowQuestionMessageYesNo(Me, message)
        If result <> DialogResult.Yes Then Exit Sub

        'Remove each row
        Dim row As DataGridViewRow
        ' The selected rows are taken first because removing a row can clear the selection.
        Dim selectedRows As DataGridViewRow() = Me.DataGridViewX1.SelectedRows.Cast(Of DataGridViewRow)().ToArray()
        ' Each Remove raises RowsRemoved, so deleting rows marks the document changed.
        For i As Integer = (selectedRows.Length - 1) To 0 Step -1
            row = selectedRows(i)
            Me.DataGridViewX1.Rows.Remove(row)
        Next i

    End Sub

    'FILE
    Private Sub NewCollection()

        'Save if necessary
        If OkToClose() = False Then Exit Sub

        'Activate wait cursor
        Me.Cursor = Cursors.WaitCursor
        ' The flag is raised before Rows.Clear, so emptying the grid for a new list does not count
        ' as a change.
        m_blockGridEvents = True

        'Create new collection
        Me.DataGridViewX1.Rows.Clear()
        ' _problemTemplates is left as it is here. The next save rebuilds it from the now empty
        ' grid through GridToCollection.
        Me.ButtonItemSave.Enabled = False
        m_documentChanged = False

        'Set file path
        m_filePath = String.Empty
        Me.Text = "Compound Interest Problem Templates"

        'Activate regular cursor
        m_blockGridEvents = False
        Me.Cursor = Cursors.Default

    End Sub
    Private Sub Open()

        'Save if necessary
        If OkToClose() = False Then Exit Sub

        'Show open file dialog
        Dim path As String = String.Empty
        Dim od As New OpenFileDialog
        od.ValidateNames = True
        od.InitialDirectory = FileUtilities.AcquireDataDirectory()
        od.Filter = "Compound Interest Template Collection (*.xml)|*.xml"
        If od.ShowDialog() = DialogResult.OK Then
            path = od.FileName
            If path Is Nothing Then od.Dispose() : Exit Sub
        Else
            od.Dispose()
            Exit Sub
        End If
        od.Dispose()

        'Pause
        Utilities.PauseForEvents(100)

        'Activate wait cursor
        Me.Cursor = Cursors.WaitCursor
        ' Events stay blocked for the whole load, including the Clear inside CollectionToGrid and
        ' any default set loaded by FileCannotBeOpened.
        m_blockGridEvents = True

        'Open file
        If OpenCollection(path) = True Then
            ' When OpenCollection returns False, the previous file path, caption and dirty flag
            ' are kept, even if the user accepted the default templates.
            m_documentChanged = False
            ButtonItemSave.Enabled = False
            m_filePath = path
            Text = "Compound Interest Problem Templates: " + path
        End If

        'Activate regular cursor
        m_blockGridEvents = False
        Me.Cursor = Cursors.Default

    End Sub
    ''' <summary>
    ''' Returns False when the file cannot be read or its data-file type is not
    ''' "CompoundInterestProblemTemplates", and FileCannotBeOpened may already have swapped in
    ''' defaults. A readable file clears the current collection before it is refilled.
    ''' </summary>
    Private Function OpenCollection(ByVal filePath As String) As Boolean

        'Open File
        Dim doc As New Xml.XmlDocument
        doc = XmlUtilities.GetNewXmlDocumentForRead(filePath)
        If doc Is Nothing Then FileCannotBeOpened() : Return False
        Dim nav As XPathNavigator = doc.CreateNavigator
        Dim match As Boolean = XmlUtilities.DataFileTypeIsMatch(nav, "CompoundInterestProblemTemplates")
        If match = False Then FileCannotBeOpened() : Return False

        'Clear collection
        Me.ProblemTemplates.Clear()

        'Fill Collection
        'Create navigator 
        nav = doc.CreateNavigator
        ' Finds the Templates element in the namespace SaveCollection writes. The following lines
        ' move onto that element and iterate over its child elements.
        Dim templateIterator As XPathNodeIterator = nav.SelectDescendants("Templates", "http://www.zallalor.com", True)

        'Select root node
        templateIterator.MoveNext()

        'Get step iterator
        templateIterator = templateIterator.Current.SelectChildren(XPathNodeType.Element)

        'Step through each step
        Dim template As CompoundInterestProblemTemplate
        Dim active As Boolean
        Dim solveFor As Integer

        If templateIterator.Count > 0 Then
            While templateIterator.MoveNext
                template = New CompoundInterestProblemTemplate
                ' Attributes are read by position, not by name: the first is active, the second
                ' solveFor and the third text, the order SaveCollection writes them in. Elements
                ' without attributes are skipped. MoveToParent then puts the navigator back on the
                ' element, so MoveNext reaches the next sibling.
                If templateIterator.Current.HasAttributes = True Then

                    'Parse Attributes
                    templateIterator.Current.MoveToFirstAttribute()
                    ' A value TryParse rejects leaves the template's default. The "True" and
                    ' "False" written by CStr parse back correctly.
                    If Boolean.TryParse(templateIterator.Current.Value, active) = True Then template.Active = active
                    templateIterator.Current.MoveToNextAttribute()
                    If Integer.TryParse(templateIterator.Current.Value, solveFor) = True Then template.SolveFor = solveFor
                    templateIterator.Current.MoveToNextAttribute()
                    template.Text = templateIterator.Current.Value

                    'Add template to collection
                    Me.ProblemTemplates.Add(template)

                    'Return to parent
                    templateIterator.Current.MoveToParent()
                End If
            End While
        End If

        'Convert collection to grid
        CollectionToGrid()
        ' Reached whether or not any templates were found, so an empty Templates element loads as
        ' an empty grid.
        Return True

    End Function
    Private Sub FileCannotBeOpened()

        Dim message As String = "The problem templates file cannot be opened. The file may be damaged or is not a problem templates file. " + vbCrLf + vbCrLf + _
                    "Do you want to load a default set of templates?"
        Dim result As DialogResult = Utilities.ShowWarningMessageYesNo(message)
        If result = Windows.Forms.DialogResult.Yes Then
            ' The defaults replace both the collection and the grid, but the file path and dirty
            ' flag are left as they were.
            _problemTemplates = CompoundInterestUtilities.GetDefaultTemplates
            CollectionToGrid()
        End If

    End Sub
    ''' <summary>
    ''' Returns True without asking when nothing changed. Yes allows proceeding only if Save
    ''' succeeds, and No discards the changes. Cancel, or any result not listed, returns False.
    ''' </summary>
    Private Function OkToClose() As Boolean

        If m_documentChanged = False Then Return True
        Dim result As DialogResult = Utilities.ShowQuestionMessageYesNoCancel(My.Forms.FormWorkspace, My.Resources.MessageSaveChangesToCollection)
        Select Case result
            Case Windows.Forms.DialogResult.Yes
                If Save() = True Then Return True Else Return False
            Case Windows.Forms.DialogResult.No
                Return True
            Case Windows.Forms.DialogResult.Cancel
                Return False
        End Select

    End Function
    ''' <summary>
    ''' Exit Function returns the default False, so missing data, a cancelled Save As or a failed
    ''' SaveCollection all leave the document dirty.
    ''' </summary>
    Private Function Save() As Boolean

        'Check for data
        If CheckForData() = False Then Exit Function

        'See if this is a new collection
        If m_filePath = String.Empty Then
            If (SaveAs() = True) Then
                m_documentChanged = False
                Return True
            Else
                Exit Function
            End If
        End If

        'If non-empty
        If SaveCollection(m_filePath) = True Then
            m_documentChanged = False
            Return True
        End If

    End Function
    ''' <summary>
    ''' Returns False when there is no data or the dialog is cancelled. m_filePath is replaced as
    ''' soon as a file is chosen, even if writing then fails.
    ''' </summary>
    Private Function SaveAs() As Boolean

        'Check for data
        If CheckForData() = False Then Exit Function

        Dim sd As New SaveFileDialog
        sd.AddExtension = True
        sd.ValidateNames = True
        sd.OverwritePrompt = True
        sd.DefaultExt = ".xml"
        sd.FileName = "compound interest problem templates"
        sd.Filter = "Compound Interest Templates Collection (*.xml)|*.xml"
        sd.InitialDirectory = FileUtilities.AcquireDataDirectory()
        If sd.ShowDialog = DialogResult.OK Then
            If sd.FileName Is Nothing Then sd.Dispose() : Return False
            m_filePath = sd.FileName
        Else
            sd.Dispose()
            Return False
        End If
        sd.Dispose()

        'Give a little space for the Save Dialog box to go away
        Utilities.PauseForEvents(100)

        'SaveCollection
        If SaveCollection(m_filePath) = True Then
            Text = "Compound Interest Problem Templates: " + m_filePath
            ' Unlike a plain Save, a successful Save As also stores the path in the application
            ' settings, as the OK button does.
            My.Forms.FormWorkspace.AppSettings.TemplatesCompoundInterestFilePath = m_filePath
            m_documentChanged = False
            Return True
        End If

    End Function
    Private Function SaveCollection(ByVal filePath As String) As Boolean

        ' Rebuilds the collection from the grid first, so the file always reflects the grid rows
        ' rather than the collection as last loaded.
        GridToCollection()

        Dim fs As System.IO.FileStream = Nothing
        Dim xmlw As XmlTextWriter = Nothing

        Try
            'Open and Attach File
            fs = FileUtilities.OpenFileStreamWrite(filePath, False)
            If fs Is Nothing Then Return False
            ' Encoding.Unicode writes the file as UTF-16.
            xmlw = New System.Xml.XmlTextWriter(fs, System.Text.Encoding.Unicode)

            'Update Grid
            Me.DataGridViewX1.Update()

            'Formatting 
            xmlw.Formatting = Formatting.Indented
            xmlw.Indentation = 4

            'Start Document
            xmlw.WriteStartDocument()
            xmlw.WriteComment(My.Resources.TextCompanyWebsite)
            xmlw.WriteComment(My.Resources.TextCompanyEmail)
            xmlw.WriteComment(My.Resources.MessageXMLWarning)

            'Start Template Collection Element
            xmlw.WriteStartElement("TemplateCollection", "http://www.zallalor.com")
            ' WriteApplicationInfo returns the writer, which is reassigned before writing
            ' continues. OpenCollection checks the type name recorded here.
            xmlw = XmlUtilities.WriteApplicationInfo(xmlw, "CompoundInterestProblemTemplates")

            'Write Templates
            xmlw.WriteStartElement("Templates", "http://www.zallalor.com")
            ' Each template becomes an element such as <template active="True" solveFor="1"
            ' text="..."/> inside Templates, inside TemplateCollection. OpenCollection depends on
            ' the attribute order.
            For Each template As CompoundInterestProblemTemplate In ProblemTemplates
                xmlw.WriteStartElement("template")
                ' CStr on a Boolean gives "True" or "False", which Boolean.TryParse accepts on
                ' load.
                xmlw.WriteAttributeString("active", CStr(template.Active))
                xmlw.WriteAttributeString("solveFor", CStr(template.SolveFor))
                xmlw.WriteAttributeString("text", template.Text)
                xmlw.WriteEndElement()
            Next
            xmlw.WriteEndElement()

            'End Template Collection Element
            xmlw.WriteEndElement()

            'End Document
            xmlw.WriteEndDocument()
            xmlw.Flush()

            'Show Saved File
            ButtonItemSave.Enabled = False

            'Return value
            Return True

        Catch ex As IOException
            ' Only IOException is caught, after which the function returns its default False.
            ' Other exceptions propagate once Finally has closed the writer and the stream.
            Utilities.ShowWarningMessage("File could not be saved. Reason: " + ex.Message)
        Finally
            'Close and dispose of XmlTextWriter
            If xmlw IsNot Nothing Then
                Try
                    xmlw.Close()
                Catch ex As IOException
                End Try
                xmlw = Nothing
            End If

            'Close file stream
            If fs IsNot Nothing Then
                fs.Close()
                fs.Dispose()
            End If
        End Try

    End Function
    ''' <summary>
    ''' Saving needs at least one row with a solve-for choice or text. CStr of an empty cell
    ''' (Nothing) is "", so a row with only the Active box set does not count.
    ''' </summary>
    Private Function CheckForData() As Boolean

        'No rows exist
        If Me.DataGridViewX1.Rows.Count < 1 Then Utilities.ShowInfoMessage(My.Resources.MessageNoItemsToSave) : Return False

        'at least one row has data
        Dim hasData As Boolean
        For Each row As DataGridViewRow In Me.DataGridViewX1.Rows
            If CStr(row.Cells(2).Value) <> String.Empty OrElse CStr(row.Cells(3).Value) <> String.Empty Then hasData = True : Exit For
        Next

        'Return result
        If hasData = True Then
            Return True
        Else
            Utilities.ShowInfoMessage(My.Resources.MessageNoItemsToSave)
            Return False
        End If

    End Function

    'PREVIEW
    Private Sub ShowPreview(ByVal rowIndex As Integer)

        'Gather values
        Dim template As String = CType(Me.DataGridViewX1.Rows(rowIndex).Cells(3).Value, String)
        Dim solveFor As Integer = GetSolveForIndex(CType(Me.DataGridViewX1.Rows(rowIndex).Cells(2).Value, String))
        Dim description As String
        Dim solution As String
        ' The sample figures agree as simple interest: 225 × 0.09 × 6 = 121.50 interest, and 225 +
        ' 121.50 = 346.50 balance. GetSolutionString picks the figure that matches the row's
        ' solve-for choice.
        description = CompoundInterestUtilities.GetProblemText("$225", "9%", "six years", "$121.50", "$346.50", "annually", template)
        solution = "Solution:  " + GetSolutionString(solveFor)
        Utilities.ShowInfoMessage(Me, description + vbCrLf + vbCrLf + solution)

    End Sub

    'VALIDATE VALUE
    Private Function IsValidTemplate(ByVal pattern As String, ByVal solveFor As Integer) As Boolean

        'Test template
        Dim template As String = Me.TextBoxProblem.Text.Trim
        Dim description1 As String = "This is a sample of how your problem will appear when the tags are replaced with data:" + vbCrLf + vbCrLf
        ' Uses the same sample figures as ShowPreview. The text comes from the trimmed text box,
        ' which is also what ButtonAdd_Click passes in as pattern.
        Dim description2 As String = CompoundInterestUtilities.GetProblemText("$225", "9%", "six years", "$121.50", "$346.50", "annually", template) + vbCrLf + vbCrLf

        'solution
        Dim solution As String = "This is the solution:  " + GetSolutionString(solveFor) + vbCrLf + vbCrLf

        'Add to grid?
        Dim result As DialogResult
        Dim addToGrid As String = "Do you want to continue to add this problem template to your template collection?"
        result = Utilities.ShowQuestionMessageYesNo(Me, description1 + description2 + solution + addToGrid)
        ' Any answer other than Yes falls through to the default False, so nothing is added.
        If result = DialogResult.Yes Then Return True

    End Function
    ''' <summary>
    ''' Returns the sample answer for an index; for example, 3 gives "Rate = 9%". Indexes outside 0
    ''' to 4 give an empty string, so the solution line ends after its label.
    ''' </summary>
    Private Function GetSolutionString(ByVal solveFor As Integer) As String

        Select Case solveFor
            Case 0 : Return "Interest = " + "$121.50"
            Case 1 : Return "Principal = " + "$225"
            Case 2 : Return "Time = " + "six years"
            Case 3 : Return "Rate = " + "9%"
            Case 4 : Return "Balance = " + "$346.50"
        End Select
        Return String.Empty
    End Function

End Class
End Namespace
