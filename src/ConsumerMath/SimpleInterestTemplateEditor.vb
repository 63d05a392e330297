Imports System.Xml
Imports DevComponents.DotNetBar.Controls
Imports ZallaLor.MathResourceStudio5.MyCollections

Namespace ConsumerMath
Public Class SimpleInterestTemplateEditor

#Region "Member Variables"
    Private m_documentChanged As Boolean
    Private m_filePath As String = String.Empty
    Private m_blockGridEvents As Boolean
#End Region

#Region "Public Properties"
    Private _problemTemplates As TCollection(Of SimpleInterestProblemTemplate)
    ''' <summary>
    ''' The grid is copied into this collection only when a save runs. Edits left unsaved when the
    ''' user answers No at the close prompt are not in it.
    ''' </summary>
    Public ReadOnly Property ProblemTemplates() As TCollection(Of SimpleInterestProblemTemplate)
        Get
            Return _problemTemplates
        End Get
    End Property
#End Region

#Region "Constructor"
    Public Sub New(ByVal templates As TCollection(Of SimpleInterestProblemTemplate))

        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        '
        'Assign the pointer to the template collection
        '
        _problemTemplates = templates

        ' Try to get the template file path from the user settings. 

        Dim path As String = FileUtilities.VerifyFilePath(FormWorkspace.AppSettings.TemplatesSimpleInterestFilePath)
        ' Only the title and the save target come from the stored path. The grid shows the
        ' collection passed in, not that file's contents.
        If path <> String.Empty Then
            Me.Text = "Simple Interest Problem Templates:  " & path
            m_filePath = path
        End If
        ' The selected index is used directly as the solve-for code, so this list must stay in the
        ' order of GetSolveForString.
        ComboBoxExSolveFor.SelectedIndex = 0

        '
        'Add the solve for options
        '
        Dim solveForColumn As DataGridViewComboBoxExColumn = CType(DataGridViewX1.Columns(2), DataGridViewComboBoxExColumn)
        With solveForColumn
            .Items.Add("Interest")
            .Items.Add("Principal")
            .Items.Add("Time")
            .Items.Add("Rate")
            .Items.Add("Balance")
        End With

        '
        'Load the collection to the data grid
        '
        CollectionToGrid()
        m_documentChanged = False

    End Sub
#End Region

#Region "Event Handlers"

    ''' <summary>
    ''' Every way of closing, OK included, goes through the save prompt. Answering Cancel there
    ''' keeps the dialog open.
    ''' </summary>
    Private Sub ProblemsAdditionTemplateEditor_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        If OkToClose() = True Then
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

    Private Sub ButtonOk_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonOk.Click
        FormWorkspace.AppSettings.TemplatesSimpleInterestFilePath = m_filePath
    End Sub

    Private Sub CheckBoxActivate_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles CheckBoxActivate.CheckedChanged
        'Change every rows Active status to equal the Active checkbox
        Dim activate As Boolean = CheckBoxActivate.Checked
        For Each row As DataGridViewRow In DataGridViewX1.Rows
            ' Setting these cells raises CellValueChanged, which marks the document changed and
            ' enables Save.
            row.Cells(1).Value = activate
        Next
    End Sub

    Private Sub ButtonAdd_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonAdd.Click
        If IsValidTemplate(TextBoxProblem.Text.Trim, ComboBoxExSolveFor.SelectedIndex) = True Then
            AddToDataGrid(TextBoxProblem.Text.Trim, ComboBoxExSolveFor.SelectedIndex)
            m_documentChanged = True
        End If
    End Sub

    Private Sub AddToDataGrid(ByVal value As String, ByVal solveFor As Integer)
        'This adds items that are inputed in the textbox item into the DataGridView.
        DataGridViewX1.Rows.Add()

        'the value is set to true so that it will display a checkmark in the checkbox column and completes the template control.
        DataGridViewX1.Rows(DataGridViewX1.RowCount - 1).Cells(1).Value = True

        'this line add the item to the datagridview.
        DataGridViewX1.Rows(DataGridViewX1.RowCount - 1).Cells(3).Value = value

        'Solve for
        Dim cell As DataGridViewComboBoxExCell = Nothing
        cell = CType(DataGridViewX1.Rows(DataGridViewX1.RowCount - 1).Cells(2), DataGridViewComboBoxExCell)
        cell.Value = GetSolveForString(solveFor)

        'this code selects the row that displays in the datagridview control.
        If DataGridViewX1.SelectedRows.Count > 0 Then
            'Make sure to unselect any already selected row
            For i As Integer = DataGridViewX1.SelectedRows.Count - 1 To 0 Step -1
                ' Deselecting removes the row from SelectedRows, so the loop walks backwards to
                ' keep the indexes valid.
                DataGridViewX1.SelectedRows(i).Selected = False
            Next
        End If
        ' With AllowUserToAddRows off there is no placeholder row, so the last row is the one just
        ' added.
        DataGridViewX1.Rows(DataGridViewX1.Rows.Count - 1).Selected = True
        'this code displays the row that you selected in the datagridview.
        DataGridViewX1.FirstDisplayedScrollingRowIndex = DataGridViewX1.Rows.Count - 1

    End Sub
#End Region

#Region "Class Methods"

    Private Sub CollectionToGrid()
        ' Push the template objects from the collection to the data grid

        'clear any current rows in the data grid
        DataGridViewX1.Rows.Clear()

        ' Programmatic filling must not count as an edit; the added, removed and changed handlers
        ' check this flag. The Clear above runs before the flag is set.
        m_blockGridEvents = True

        Dim cell As DataGridViewComboBoxExCell = Nothing
        For i As Integer = 0 To ProblemTemplates.Count - 1
            DataGridViewX1.Rows.Add()
            DataGridViewX1.Rows(i).Cells(1).Value = ProblemTemplates(i).Active
            DataGridViewX1.Rows(i).Cells(3).Value = ProblemTemplates(i).Text
            'Solve for
            cell = CType(DataGridViewX1.Rows(i).Cells(2), DataGridViewComboBoxExCell)
            cell.Value = GetSolveForString(ProblemTemplates(i).SolveFor)
        Next

        ' This resets the flag even when a caller such as Open set it first.
        m_blockGridEvents = False

    End Sub

    Private Sub GridToCollection()
        ' Update the grid and save the items in the data grid to the collection
        DataGridViewX1.Update()

        Dim updatedTemplates As New TCollection(Of SimpleInterestProblemTemplate)
        Dim cell As DataGridViewComboBoxExCell = Nothing
        Dim root As SimpleInterestProblemTemplate
        For Each row As DataGridViewRow In DataGridViewX1.Rows
            Try
                If row.IsNewRow = True Then
                    Continue For
                End If
                root = New SimpleInterestProblemTemplate
                If row.Cells(1).Value IsNot Nothing Then
                    root.Active = CBool(row.Cells(1).Value)
                End If
                If row.Cells(2).Value IsNot Nothing Then
                    root.SolveFor = GetSolveForIndex(CStr(row.Cells(2).Value))
                End If
                If row.Cells(3).Value IsNot Nothing Then
                    root.Text = CStr(row.Cells(3).Value)
                End If
                updatedTemplates.Add(root)
            Catch ex As NullReferenceException

            End Try
        Next
        ' The field now points at a new collection, and the object passed to New is not updated.
        ' Callers must read ProblemTemplates after the dialog closes.
        _problemTemplates = updatedTemplates
    End Sub

    ''' <summary>
    ''' Indexes 0 to 4 are the codes stored in the solveFor attribute. They must follow the order of
    ''' the column items added in New and of ComboBoxExSolveFor. Any other index shows as Principal,
    ''' so a bad code loaded from a file is saved back as 1.
    ''' </summary>
    Private Function GetSolveForString(ByVal solveFor As Integer) As String
        Select Case solveFor
            Case 0
                Return "Interest"
            Case 1
                Return "Principal"
            Case 2
                Return "Time"
            Case 3
                Return "Rate"
            Case 4
                Return "Balance"
            Case Else
                Return "Principal"
        End Select
    End Function

    ''' <summary>
    ''' A string that matches no case falls out of the Select, and the function returns the Integer
    ''' default 0. An empty or unknown cell therefore becomes Interest.
    ''' </summary>
    Private Function GetSolveForIndex(ByVal solveFor As String) As Integer
        Select Case solveFor
            Case "Interest"
                Return 0
            Case "Principal"
                Return 1
            Case "Time"
                Return 2
            Case "Rate"
                Return 3
            Case "Balance"
                Return 4
        End Select
    End Function

    Private Sub DataGridViewX1_CellClick(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles DataGridViewX1.CellClick
        Dim columnIndex As Integer = e.ColumnIndex
        ' RowIndex is -1 for a header click, which has no row to preview.
        If columnIndex = 0 AndAlso e.RowIndex >= 0 Then
            ShowPreview(e.RowIndex)
        End If
    End Sub

    Private Sub DataGridView_CellValueChanged(ByVal sender As System.Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles DataGridViewX1.CellValueChanged
        If m_blockGridEvents = True Then
            Exit Sub
        End If
        m_documentChanged = True
        ButtonItemSave.Enabled = True
    End Sub

    Private Sub DataGridView_RowsAdded(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewRowsAddedEventArgs) Handles DataGridViewX1.RowsAdded
        If m_blockGridEvents = True Then
            Exit Sub
        End If
        m_documentChanged = True
        ButtonItemSave.Enabled = True
    End Sub

    Private Sub DataGridView_RowsRemoved(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewRowsRemovedEventArgs) Handles DataGridViewX1.RowsRemoved
        If m_blockGridEvents = True Then
            Exit Sub
        End If
        m_documentChanged = True
        ButtonItemSave.Enabled = True
    End Sub

    Private Sub DeleteSelectedRows()
        Dim Result As DialogResult
        Result = Utilities.ShowQuestionMessageYesNo(Me, "Are you sure you want to delete the selected rows?")
        If Result = Windows.Forms.DialogResult.Yes Then
            Dim row As DataGridViewRow
            ' The selected rows are taken first because removing a row can clear the selection.
            Dim selectedRows As DataGridViewRow() = DataGridViewX1.SelectedRows.Cast(Of DataGridViewRow)().ToArray()
            For i As Integer = selectedRows.Length - 1 To 0 Step -1
                row = selectedRows(i)
                DataGridViewX1.Rows.Remove(row)
            Next
        End If
    End Sub

#Region "File Handling"

    Private Sub NewCollection()
        ' Clears the data grid removing any prior set of templates

        If OkToClose() = False Then
            Exit Sub
        End If

        Me.Cursor = Cursors.WaitCursor
        m_blockGridEvents = True

        DataGridViewX1.Rows.Clear()
        ButtonItemSave.Enabled = False
        m_documentChanged = False

        m_filePath = String.Empty
        Me.Text = "Simple Interest Problem Templates"

        m_blockGridEvents = False
        Me.Cursor = Cursors.Default


    End Sub

    Private Sub Open()
        ' Replaces the current template collection with the collection selected 
        ' by the user

        Dim filePath As String = String.Empty

        If OkToClose() = False Then
            Exit Sub
        End If

        Dim openDialog As New OpenFileDialog
        openDialog.ValidateNames = True
        openDialog.InitialDirectory = FileUtilities.AcquireDataDirectory()
        openDialog.Filter = "Simple Interest Template Collection (*.xml)|*.xml"

        If openDialog.ShowDialog() = DialogResult.OK Then
            filePath = openDialog.FileName
            If filePath Is Nothing Then
                openDialog.Dispose()
                Exit Sub
            End If

        Else
            openDialog.Dispose()
            Exit Sub
        End If
        openDialog.Dispose()

        Utilities.PauseForEvents(100)

        Me.Cursor = Cursors.WaitCursor
        m_blockGridEvents = True

        ' Open the collection. 
        If OpenCollection(filePath) = True Then


            ' The loaded file becomes the new unchanged state.
            m_documentChanged = False
            ButtonItemSave.Enabled = False
            m_filePath = filePath
            Me.Text = "Simple Interest Problem Templates: " & filePath
        End If
        m_blockGridEvents = False
        Me.Cursor = Cursors.Default

    End Sub

    Private Function OpenCollection(ByVal filePath As String) As Boolean

        ' Gets a Simple Interest template collection from the data file and 
        ' stores it in the grid. 

        Dim xmlDoc As New XmlDocument
        Dim nodeav As Boolean
        Dim nodepi As Xml.XPath.XPathNodeIterator
        Dim nodeNav As Xml.XPath.XPathNavigator
        Dim nodeInt As Integer
        Dim template As SimpleInterestProblemTemplate

        xmlDoc = XmlUtilities.GetNewXmlDocumentForRead(filePath)
        If xmlDoc Is Nothing Then

            ' There was a problem opening the file. The file may not exist or 
            ' there may be something wrong with it. Notify the user and ask if 
            ' they want to load the default collection. 
            FileCannotBeOpened()
            Return False

        Else
            ' Check that it is a simple interest templates file. 
            nodeNav = xmlDoc.CreateNavigator
            ' This type string must match the one SaveCollection passes to WriteApplicationInfo,
            ' or files this dialog writes will be refused.
            If Not XmlUtilities.DataFileTypeIsMatch(nodeNav, "SimpleInterestProblemTemplates") Then

                FileCannotBeOpened()
                Return False

            Else
                '
                'Clear the current list of templates
                '
                ProblemTemplates.Clear()

                ' This file is a problem templates file. 


                ' Create an iterator over the child nodes of /TemplateCollection/Templates. 


                nodeNav = xmlDoc.CreateNavigator
                ' The element name and namespace must match what SaveCollection writes. Every
                ' element child of Templates is read, whatever its name.
                nodepi = nodeNav.SelectDescendants("Templates", "http://www.zallalor.com", True)
                nodepi.MoveNext()
                nodepi = nodepi.Current.SelectChildren(Xml.XPath.XPathNodeType.Element)

                ' Only continue if there are templates 
                If nodepi.Count > 0 Then

                    While nodepi.MoveNext

                        ' A fresh template is made for each element. A value that fails to parse
                        ' keeps the new object's default rather than the previous template's
                        ' value.
                        template = New SimpleInterestProblemTemplate

                        ' Get each attribute of each template.

                        If nodepi.Current.HasAttributes Then
                            ' Attributes are read by position, not by name: first active, then
                            ' solveFor, then text. This is the order SaveCollection writes them
                            ' in. Reordering the writes, or a file with attributes in another
                            ' order, puts the values in the wrong fields.
                            nodepi.Current.MoveToFirstAttribute()
                            If Boolean.TryParse(nodepi.Current.Value, nodeav) Then
                                template.Active = nodeav
                            End If
                            nodepi.Current.MoveToNextAttribute()

                            If Integer.TryParse(nodepi.Current.Value, nodeInt) Then
                                template.SolveFor = nodeInt
                            End If
                            nodepi.Current.MoveToNextAttribute()

                            template.Text = nodepi.Current.Value

                            ProblemTemplates.Add(template)

                            ' Returns from the attributes to the element so the iterator can move
                            ' on to the next sibling.
                            nodepi.Current.MoveToParent()
                        End If

                    End While

                End If

                ' Put the collection on the page. 
                CollectionToGrid()

                Return True
            End If
        End If

    End Function

    Private Sub FileCannotBeOpened()

        Dim result As DialogResult
        result = Utilities.ShowWarningMessageYesNo("The problem templates file cannot be opened. The file may be damaged or is not a problem templates file. " _
            & vbCrLf & vbCrLf & "Do you want to load a default set of templates?")
        If result = Windows.Forms.DialogResult.Yes Then
            ' The defaults replace both the collection and the grid. Open then returns False, so
            ' the file path and title keep their previous values.
            _problemTemplates = SimpleInterestUtilities.GetDefaultTemplates
            CollectionToGrid()
        End If
    End Sub

    Private Function OkToClose() As Boolean

        ' If the document has not changed since it was last saved, then 
        ' don't bother the user -- just let them move on to whatever they wanted
        ' to do. 

        If m_documentChanged = False Then
            Return True
        End If

        ' Ask the user if they want to save their template collection 
        Dim result As DialogResult = Utilities.ShowQuestionMessageYesNoCancel(FormWorkspace, My.Resources.MessageSaveChangesToCollection)

        ' Process the answer. 
        Select Case result
            Case Windows.Forms.DialogResult.Yes
                ' Save the collection and let the user go on to whatever they 
                ' wanted to do. 
                If Save() = True Then
                    Return True
                Else
                    Return False
                End If

            Case Windows.Forms.DialogResult.No
                ' Don't save and let the user go on to whatever they wanted
                ' to do. 
                Return True

            Case Windows.Forms.DialogResult.Cancel
                ' Keep the template list as is. That is, say NO to whatever 
        End Select
        ' Cancel falls through to here, so the close, new or open that called this does not go
        ' ahead.
        Return False
    End Function

    Private Function Save() As Boolean
        ' Saves the current tmplate collection. If there has been no 
        ' prior save, then SaveAs is used to save the collection. 

        If CheckForData() = False Then
            Return False
        End If

        If m_filePath = String.Empty Then

            If SaveAs() = True Then
                m_documentChanged = False
                Return True
            Else
                Return False
            End If

        Else

            ' When SaveCollection fails, the function ends without a Return and yields False.
            ' SaveAs behaves the same way.
            If SaveCollection(m_filePath) = True Then
                m_documentChanged = False
                Return True
            End If

        End If

    End Function

    Private Function SaveAs() As Boolean
        ' Saves the current problem template collection to a file designated by the user.

        If CheckForData() = False Then
            Return False
        End If

        'Display the SaveAs dialog box
        Dim saveDialog As New SaveFileDialog

        saveDialog.AddExtension = True
        saveDialog.ValidateNames = True
        saveDialog.OverwritePrompt = True
        saveDialog.DefaultExt = ".xml"
        saveDialog.FileName = "simple interest problem templates"
        saveDialog.Filter = "Simple Interest Templates Collection (*.xml)|*.xml"

        'opens the savefile dialog box
        saveDialog.InitialDirectory = FileUtilities.AcquireDataDirectory()
        If saveDialog.ShowDialog() = DialogResult.OK Then
            If saveDialog.FileName Is Nothing Then
                saveDialog.Dispose()
                Return False
            Else
                m_filePath = saveDialog.FileName
            End If

        Else
            saveDialog.Dispose()
            Return False
        End If

        saveDialog.Dispose()

        Utilities.PauseForEvents(100)

        ' Saves the current problem templates to the specified file. 
        If SaveCollection(m_filePath) = True Then
            Me.Text = "Simple Interest Problem Templates: " & m_filePath
            FormWorkspace.AppSettings.TemplatesSimpleInterestFilePath = m_filePath
            m_documentChanged = False
            Return True
        End If

    End Function

    Private Function SaveCollection(ByVal filePath As String) As Boolean
        '
        'Save the collection to this file. Return True on success
        '
        GridToCollection()
        Dim fs As System.IO.FileStream = Nothing
        Dim xmlOut As XmlTextWriter = Nothing

        Try
            'try to open the file. if file could not be opened let user know
            fs = FileUtilities.OpenFileStreamWrite(filePath, False)
            If fs Is Nothing Then
                Return False
            End If

            ' Encoding.Unicode writes the file as UTF-16.
            xmlOut = New XmlTextWriter(fs, System.Text.Encoding.Unicode)

            DataGridViewX1.Update()

            With xmlOut
                .Formatting = Formatting.Indented
                .Indentation = 4

                .WriteStartDocument()

                .WriteComment(My.Resources.TextCompanyWebsite)
                .WriteComment(My.Resources.TextCompanyEmail)
                .WriteComment(My.Resources.MessageXMLWarning)

                ' The root and Templates elements share the namespace that OpenCollection searches
                ' for.
                .WriteStartElement("TemplateCollection", "http://www.zallalor.com")

                xmlOut = XmlUtilities.WriteApplicationInfo(xmlOut, "SimpleInterestProblemTemplates")

                .WriteStartElement("Templates", "http://www.zallalor.com")

                For Each template As SimpleInterestProblemTemplate In ProblemTemplates
                    .WriteStartElement("template")
                    ' CStr(Boolean) gives "True" or "False", which Boolean.TryParse in
                    ' OpenCollection accepts. Keep this attribute order in step with the
                    ' positional reads there.
                    .WriteAttributeString("active", CStr(template.Active))
                    .WriteAttributeString("solveFor", CStr(template.SolveFor))
                    .WriteAttributeString("text", template.Text)
                    .WriteEndElement()
                Next

                .WriteEndElement() 'ends Templates
                .WriteEndElement() 'ends Template collection
                .WriteEndDocument()
                .Flush()
            End With

            ButtonItemSave.Enabled = False
            Return True

        Catch ex As IO.IOException
            Utilities.ShowWarningMessage("File could not be saved. Reason: " & ex.Message)
        Finally
            ' Be sure to close the file.
            If Not xmlOut Is Nothing Then
                Try
                    xmlOut.Close()
                Catch ex As IO.IOException
                End Try
                xmlOut = Nothing
            End If
            If Not fs Is Nothing Then
                fs.Close()
                fs.Dispose()
            End If
        End Try
    End Function

    Private Function CheckForData() As Boolean

        ' Both Save and SaveAs run this check, so an empty grid is never written.
        If DataGridViewX1.Rows.Count < 1 Then
            Utilities.ShowInfoMessage(My.Resources.MessageNoItemsToSave)
            Return False
        End If

        Dim data As Boolean
        For Each row As DataGridViewRow In DataGridViewX1.Rows
            If CStr(row.Cells(2).Value) <> String.Empty Then
                data = True
                Exit For
            End If
        Next

        If data = True Then
            Return True
        Else
            Utilities.ShowInfoMessage(My.Resources.MessageNoItemsToSave)
            Return False
        End If
    End Function

#End Region

    Private Sub ShowPreview(ByVal rowIndex As Integer)
        'Display a preview message of how the template will be formatted
        'with all numeric tags replaced. 
        Dim templateText As String = CStr(DataGridViewX1.Rows(rowIndex).Cells(3).Value)
        Dim solveFor As Integer = GetSolveForIndex(CStr(DataGridViewX1.Rows(rowIndex).Cells(2).Value))
        ' The sample values agree with each other: 225 × 0.09 × 6 = 121.50 interest, and 225 +
        ' 121.50 = 346.50 balance. Whichever quantity is solved for, the preview and its solution
        ' stay consistent. Keep them in step with IsValidTemplate and GetSolutionString.
        Dim preview As String = SimpleInterestUtilities.GetProblemText("$225", "9%", "six years", "$121.50", "$346.50", templateText) & vbCrLf & vbCrLf
        Dim solution As String = "Solution:  " & GetSolutionString(solveFor)
        Utilities.ShowInfoMessage(Me, preview & solution)
    End Sub

    ''' <summary>
    ''' No check of the tags is made. The template is accepted only when the user answers Yes to the
    ''' preview; No returns the default False.
    ''' </summary>
    Private Function IsValidTemplate(ByVal pattern As String, ByVal solveFor As Integer) As Boolean
        'Check to see that the pattern contains required attributes
        Dim preText As String = "This is a sample of how your problem will appear when the tags are replaced with data:" _
            & vbCrLf & vbCrLf
        Dim preview As String = SimpleInterestUtilities.GetProblemText("$225", "9%", "six years", "$121.50", "$346.50", TextBoxProblem.Text.Trim) & vbCrLf & vbCrLf
        Dim solutionText As String = "This is the solution:  " & GetSolutionString(solveFor) & vbCrLf & vbCrLf
        Dim addTemplateText As String = "Do you want to continue to add this problem template to your template collection?"

        Dim result As DialogResult = Utilities.ShowQuestionMessageYesNo(Me, preText & preview & solutionText & addTemplateText)
        If result = Windows.Forms.DialogResult.Yes Then
            Return True
        End If
    End Function

    ''' <summary>
    ''' Unlike GetSolveForString, an index outside 0 to 4 gives an empty string here rather than
    ''' Principal.
    ''' </summary>
    Private Function GetSolutionString(ByVal solveFor As Integer) As String
        Dim Solution As String = String.Empty
        Select Case solveFor
            Case 0
                Solution = "Interest = " & "$121.50"
            Case 1
                Solution = "Principal = " & "$225"
            Case 2
                Solution = "Time = " & "six years"
            Case 3
                Solution = "Rate = " & "9%"
            Case 4
                Solution = "Balance = " & "$346.50"
        End Select
        Return Solution

    End Function

#End Region

End Class
End Namespace
