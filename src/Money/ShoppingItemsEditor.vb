' Shows a list of shopping items (an active flag, singular and plural names, and low and high
' prices) in an editable grid, and loads and saves the list as an XML file. The constructor fills
' the grid from the given collection. Grid change events then set m_documentChanged, except while
' m_blockGridEvents is True. Saving first rebuilds the collection from the grid with
' GridToCollection and then writes XML. Opening reads XML into ShoppingItems and refills the grid.
' OkToClose runs before opening, before starting a new list and before an OK close, and offers to
' save unsaved edits.
Imports ZallaLor.MathResourceStudio5.MyCollections
Imports System.Globalization
Imports System.Xml
Imports System.Xml.XPath
Imports System.IO

Namespace Money
Public Class ShoppingItemsEditor

#Region "Variables"

    ''' <summary>
    ''' Set by the grid change handlers and cleared after a successful open or a save through the
    ''' parameterless SaveCollection; OkToClose prompts only while it is True.
    ''' </summary>
    Private m_documentChanged As Boolean
    ''' <summary>
    ''' Starts True so the rows the constructor adds through CollectionToGrid do not count as user
    ''' edits; the constructor clears it once the grid is filled.
    ''' </summary>
    Private m_blockGridEvents As Boolean = True
    ''' <summary>
    ''' Empty means no file has been chosen yet, which makes SaveCollection go through the Save As
    ''' dialog.
    ''' </summary>
    Private m_filePath As String = String.Empty
    Private _shoppingItems As New TCollection(Of ShoppingItem)


    ''' <summary>
    ''' GridToCollection and FileCannotBeOpened assign a new collection to the field, so after a
    ''' save or a default load this property returns that new collection rather than the one passed
    ''' to the constructor.
    ''' </summary>
    Public ReadOnly Property ShoppingItems() As TCollection(Of ShoppingItem)
        Get
            Return _shoppingItems
        End Get
    End Property

    ''' <summary>
    ''' The starting file path comes from the application settings and is shown in TextBoxFile; it
    ''' is not read from disk here.
    ''' </summary>
    Public Sub New(ByVal shoppingItems As TCollection(Of ShoppingItem))
        InitializeComponent()

        ' Lets the form's KeyDown handler see the Ctrl shortcuts before the focused control does.
        KeyPreview = True
        _shoppingItems = shoppingItems

        m_filePath = FormWorkspace.AppSettings.ShoppingItemsFilePath
        TextBoxFile.Text = m_filePath
        CollectionToGrid()
        m_blockGridEvents = False
    End Sub

#End Region ' Variables


#Region "Form events"

    ''' <summary>
    ''' Checks run only when the form closes with DialogResult OK; any other close skips them. The
    ''' active-item check comes first, and declining or failing the save prompt cancels the close.
    ''' </summary>
    Private Sub Editor_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        If DialogResult = DialogResult.OK Then

            'first check for at least one active item
            If Not AtLeastOneShoppingItemActive() Then
                Utilities.ShowWarningMessage("At least one shopping item must be active.")
                e.Cancel = True
                Return
            End If

            If Not OkToClose() Then
                e.Cancel = True
                Return
            End If
        End If
    End Sub

    ''' <summary>
    ''' Ctrl+R removes the selected rows, Ctrl+O opens a file and Ctrl+N starts a new list. Other
    ''' keys pass through.
    ''' </summary>
    Private Sub Editor_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown
        If e.Control Then
            Select Case e.KeyCode

                Case Keys.R  ' remove rows
                    DeleteSelectedRows()
                    Return
                Case Keys.O   ' open collection
                    OpenCollectionDialog()
                    Return
                Case Keys.N    'new collection
                    NewCollection()
                    Return
            End Select
        End If
    End Sub

#End Region ' Form events


#Region "Button clicks"

    Private Sub btnNew_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnNew.Click
        NewCollection()
    End Sub

    Private Sub btnOpen_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOpen.Click
        OpenCollectionDialog()
    End Sub


    Private Sub btnRemoveRows_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnRemoveRows.Click
        DeleteSelectedRows()
    End Sub

    Private Sub btnSave_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSave.Click
        SaveCollection()
    End Sub

    Private Sub btnSaveAs_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSaveAs.Click
        SaveCollectionAs()
    End Sub

#End Region ' Button clicks


#Region "Open collection"

    ''' <summary>
    ''' OkToClose runs first, so unsaved edits can be saved before the grid is replaced. The dialog
    ''' is disposed on both the cancel and the OK path.
    ''' </summary>
    Private Sub OpenCollectionDialog()
        If Not OkToClose() Then Return

        Dim fileName As String = String.Empty
        Dim openDialog As New OpenFileDialog
        Dim result As DialogResult

        openDialog.ValidateNames = True
        openDialog.InitialDirectory = FileUtilities.AcquireDataDirectory
        openDialog.Filter = "Shopping Items (*.xml)|*.xml"
        result = openDialog.ShowDialog()
        If result = Windows.Forms.DialogResult.OK Then
            fileName = openDialog.FileName
            If fileName Is Nothing Then Return
        Else
            openDialog.Dispose()
            Return
        End If
        openDialog.Dispose()
        ' Gives the closed dialog time to clear from the screen before the load starts.
        Utilities.PauseForEvents(100)

        Me.Cursor = Cursors.WaitCursor
        ' Blocks the grid events so the rows added by loading do not mark the document as changed.
        m_blockGridEvents = True
        ' The path, the save button and the changed flag are updated only on success. If the load
        ' fails but the user accepts the defaults, the grid shows the defaults while the previous
        ' path stays.
        If OpenCollection(fileName) Then
            m_documentChanged = False
            btnSave.Enabled = False
            m_filePath = fileName
            TextBoxFile.Text = fileName
        End If
        m_blockGridEvents = False
        Me.Cursor = Cursors.Default
    End Sub

    ''' <summary>
    ''' Reads the file and checks that it is a shopping item collection, using the same
    ''' "ShoppingItemCollection" value that WriteInfo writes as fileType. It then takes the first
    ''' ShoppingItems element in the fixed namespace, and ShoppingItem.ReadXml reads each child
    ''' element of it into a new item. Returns False when the file cannot be read or has the wrong
    ''' type.
    ''' </summary>
    Private Function OpenCollection(ByVal filePath As String) As Boolean
        Dim myXmlDocument As New XmlDocument
        myXmlDocument = XmlUtilities.GetNewXmlDocumentForRead(filePath)
        If myXmlDocument Is Nothing Then
            FileCannotBeOpened()
            Return False
        Else
            Dim nav As XPathNavigator = myXmlDocument.CreateNavigator
            If Not XmlUtilities.DataFileTypeIsMatch(nav, "ShoppingItemCollection") Then
                FileCannotBeOpened()
                Return False
            Else
                ' The existing items are cleared only after the type check passes, so a rejected
                ' file leaves the current items as they were, unless defaults are loaded.
                ShoppingItems.Clear()
                nav = myXmlDocument.CreateNavigator
                Dim shoppingItemsIterator As XPathNodeIterator = nav.SelectDescendants("ShoppingItems", "http://www.zallalor.com", True)
                ' Moves to the first matching ShoppingItems element; Current is then used as the
                ' parent of the item elements.
                shoppingItemsIterator.MoveNext()
                shoppingItemsIterator = shoppingItemsIterator.Current.SelectChildren(XPathNodeType.Element)
                If (shoppingItemsIterator.Count > 0) Then
                    Dim item As ShoppingItem
                    While shoppingItemsIterator.MoveNext()
                        item = New ShoppingItem()
                        item.ReadXml(shoppingItemsIterator)
                        ShoppingItems.Add(item)
                        shoppingItemsIterator.Current.MoveToParent()
                    End While
                End If
                CollectionToGrid()
            End If
        End If
        Return True
    End Function

    ''' <summary>
    ''' Writes one grid row per item in column order: active, singular, plural, low price and high
    ''' price. Prices are stored as text in the current culture's N2 format; for example, 1234.5
    ''' becomes "1,234.50" under en-US.
    ''' </summary>
    Private Sub CollectionToGrid()
        DataGridView.Rows.Clear()
        ' Rows.Clear above runs before this block is set, so its RowsRemoved event is ignored only
        ' if the caller has already blocked events. The flag is always False on exit, whatever it
        ' was on entry.
        m_blockGridEvents = True
        For i As Int32 = 0 To ShoppingItems.Count - 1
            DataGridView.Rows.Add()
            DataGridView.Rows(i).Cells(0).Value = ShoppingItems(i).Active
            DataGridView.Rows(i).Cells(1).Value = ShoppingItems(i).Singular
            DataGridView.Rows(i).Cells(2).Value = ShoppingItems(i).Plural
            DataGridView.Rows(i).Cells(3).Value = ShoppingItems(i).LowPrice.ToString("N2", CultureInfo.CurrentCulture)
            DataGridView.Rows(i).Cells(4).Value = ShoppingItems(i).HighPrice.ToString("N2", CultureInfo.CurrentCulture)
        Next

        m_blockGridEvents = False
    End Sub


    ''' <summary>
    ''' Builds a new collection from the grid rows and skips the placeholder new row. An empty cell
    ''' leaves the ShoppingItem default for that field. The price text is converted with CDec in the
    ''' current culture, so "1,234.50" goes back to 1234.5 under en-US.
    ''' </summary>
    Private Sub GridToCollection()
        DataGridView.Update()
        Dim newItems As New TCollection(Of ShoppingItem)
        Dim item As ShoppingItem

        For Each row As DataGridViewRow In DataGridView.Rows
            Try
                If row.IsNewRow Then Continue For
                item = New ShoppingItem
                If row.Cells(0).Value IsNot Nothing Then item.Active = CBool(row.Cells(0).Value)
                If row.Cells(1).Value IsNot Nothing Then item.Singular = CStr(row.Cells(1).Value)
                If row.Cells(2).Value IsNot Nothing Then item.Plural = CStr(row.Cells(2).Value)
                If row.Cells(3).Value IsNot Nothing Then item.LowPrice = CDec(row.Cells(3).Value)
                If row.Cells(4).Value IsNot Nothing Then item.HighPrice = CDec(row.Cells(4).Value)
                ' Only NullReferenceException is caught; a row that raises it is left out of the
                ' new collection.
                newItems.Add(item)
            Catch ex As NullReferenceException
            End Try
        Next
        ' Replaces the collection instead of changing it in place, so ShoppingItems returns this
        ' new instance from now on.
        _shoppingItems = newItems   ' assign to property
    End Sub

    ''' <summary>
    ''' Yes replaces the items with ShoppingUtilities defaults and refills the grid; No leaves the
    ''' grid unchanged. Either way the caller still gets False, so the file path is not updated.
    ''' </summary>
    Private Sub FileCannotBeOpened()
        Dim result As DialogResult = MessageBox.Show("The shopping items data file cannot be opened. It may be corrupt or is not a shopping items list. " & vbNewLine _
                         & "Do you want to load a default set of shopping items?", _
                         My.Application.Info.ProductName, _
                         MessageBoxButtons.YesNo, _
                         MessageBoxIcon.Exclamation, _
                         MessageBoxDefaultButton.Button1, _
                         Utilities.GetMessageBoxOptions())
        If result = Windows.Forms.DialogResult.Yes Then
            _shoppingItems = ShoppingUtilities.GetDefaultShoppingItems
            CollectionToGrid()
        End If
    End Sub

#End Region ' Open collection


#Region "New Collection"

    ''' <summary>
    ''' Returns True at once when nothing has changed. Yes returns the save result, so cancelling
    ''' the Save As dialog aborts the caller's action. No discards the edits, and Cancel returns
    ''' False.
    ''' </summary>
    Private Function OkToClose() As Boolean
        If Not m_documentChanged Then Return True
        Dim result As DialogResult = MessageBox.Show(My.Resources.MessageSaveChangesToFile, My.Application.Info.ProductName, MessageBoxButtons.YesNoCancel, MessageBoxIcon.Exclamation, MessageBoxDefaultButton.Button1, Utilities.GetMessageBoxOptions())
        Select Case result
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
            ' Any other result falls through to the Function's default return value of False.
            Case Else
        End Select
    End Function

    ''' <summary>
    ''' Clears the grid and the stored path with events blocked. ShoppingItems and TextBoxFile are
    ''' left as they are, and the next save goes through Save As because the path is empty.
    ''' </summary>
    Private Sub NewCollection()
        If Not OkToClose() Then Return
        Me.Cursor = Cursors.WaitCursor
        m_blockGridEvents = True
        DataGridView.Rows.Clear()
        btnSave.Enabled = False
        m_filePath = String.Empty
        m_blockGridEvents = False
        Me.Cursor = Cursors.Default
    End Sub

#End Region ' New Collection


#Region "XML writer"

    ''' <summary>
    ''' CheckForData must pass first. With no path the call goes through Save As; otherwise it
    ''' writes to the current path. The function returns the default False when the save is
    ''' cancelled.
    ''' </summary>
    Private Function SaveCollection() As Boolean
        If Not CheckForData() Then Return False
        If (m_filePath = String.Empty) Then
            If SaveCollectionAs() Then
                m_documentChanged = False
                Return True
            End If
        Else
            If SaveCollection(m_filePath) Then
                m_documentChanged = False
                Return True
            End If
        End If
    End Function

    ''' <summary>
    ''' The OverwritePrompt dialog asks before replacing an existing file. The chosen path is stored
    ''' before writing, and after a successful write it is saved to the application settings, so the
    ''' constructor uses it next time.
    ''' </summary>
    Private Function SaveCollectionAs() As Boolean
        If Not CheckForData() Then
            Return False
        End If

        Dim saveDialog As New SaveFileDialog
        Dim saveResult As DialogResult

        saveDialog.AddExtension = True
        saveDialog.ValidateNames = True
        saveDialog.OverwritePrompt = True
        saveDialog.DefaultExt = ".xml"
        saveDialog.FileName = "shopping items"
        saveDialog.Filter = "Shopping Items (*.xml)|*.xml"
        saveDialog.InitialDirectory = FileUtilities.AcquireDataDirectory
        saveResult = saveDialog.ShowDialog()
        If saveResult = Windows.Forms.DialogResult.OK Then
            If saveDialog.FileName Is Nothing Then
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
        If SaveCollection(m_filePath) Then
            TextBoxFile.Text = m_filePath
            FormWorkspace.AppSettings.ShoppingItemsFilePath = m_filePath
            Return True
        End If
    End Function

    ''' <summary>
    ''' Rebuilds the collection from the grid first, so the file reflects what is on screen.
    ''' File.Create truncates an existing file. The output is UTF-16 (Encoding.Unicode), indented by
    ''' four spaces: three comments, then the root ShoppingItemCollection element containing Info
    ''' and ShoppingItems, each item written by its own WriteXml.
    ''' </summary>
    Private Function SaveCollection(ByVal filePath As String) As Boolean
        GridToCollection()
        Dim fileStream As FileStream = System.IO.File.Create(filePath)
        Dim writer As New XmlTextWriter(fileStream, System.Text.Encoding.Unicode)
        writer.Formatting = Formatting.Indented
        writer.Indentation = 4
        writer.WriteStartDocument()
        writer.WriteComment(My.Resources.TextCompanyWebsite)
        writer.WriteComment(My.Resources.TextCompanyEmail)
        writer.WriteComment(My.Resources.MessageXMLWarning)
        writer.WriteStartElement("ShoppingItemCollection", "http://www.zallalor.com")
        writer = WriteInfo(writer)
        writer.WriteStartElement("ShoppingItems", "http://www.zallalor.com")
        For Each onePair As ShoppingItem In ShoppingItems
            writer = onePair.WriteXml(writer)
        Next
        ' The first WriteEndElement closes ShoppingItems and the second closes the root element.
        writer.WriteEndElement()
        writer.WriteEndElement()
        writer.WriteEndDocument()
        ' Flushes the writer so the buffered XML reaches the stream before the stream is closed.
        writer.Flush()
        fileStream.Close()
        Return True
    End Function

    ''' <summary>
    ''' Writes the Info block with the product name, the four version parts and a fileType of
    ''' "ShoppingItemCollection", which is the value OpenCollection checks when loading.
    ''' </summary>
    Private Shared Function WriteInfo(ByVal writer As XmlTextWriter) As XmlTextWriter
        writer.WriteStartElement("Info", "http://www.zallalor.com")
        Dim versionMajor As Int32 = My.Application.Info.Version.Major
        Dim versionMinor As Int32 = My.Application.Info.Version.Minor
        Dim versionBuild As Int32 = My.Application.Info.Version.Build
        Dim versionRevision As Int32 = My.Application.Info.Version.Revision
        writer.WriteElementString("application", My.Application.Info.ProductName)
        writer.WriteElementString("versionMajor", CStr(versionMajor))
        writer.WriteElementString("versionMinor", CStr(versionMinor))
        writer.WriteElementString("versionBuild", CStr(versionBuild))
        writer.WriteElementString("versionRevision", CStr(versionRevision))
        writer.WriteElementString("fileType", "ShoppingItemCollection")
        writer.WriteEndElement()
        Return writer
    End Function

    ''' <summary>
    ''' Requires at least one row with a non-empty singular name in column 1. An empty grid, or rows
    ''' whose singular cells are all blank, shows the no-items message and returns False, which
    ''' stops both save paths.
    ''' </summary>
    Private Function CheckForData() As Boolean
        If DataGridView.Rows.Count < 1 Then
            MessageBox.Show(My.Resources.MessageNoItemsToSave, _
                        My.Application.Info.ProductName, _
                         MessageBoxButtons.OK, _
                         MessageBoxIcon.Exclamation, _
                         MessageBoxDefaultButton.Button1, _
                         Utilities.GetMessageBoxOptions())
            Return False
        End If
        Dim hasData As Boolean
        For Each row As DataGridViewRow In Me.DataGridView.Rows
            If Not String.IsNullOrEmpty(CStr(row.Cells(1).Value)) Then
                hasData = True
                Exit For
            End If
        Next
        If hasData Then
            Return True
        Else
            MessageBox.Show(My.Resources.MessageNoItemsToSave, _
                        My.Application.Info.ProductName, _
                         MessageBoxButtons.OK, _
                         MessageBoxIcon.Exclamation, _
                         MessageBoxDefaultButton.Button1, _
                         Utilities.GetMessageBoxOptions())
            Return False
        End If
    End Function


#End Region ' XML writer


#Region "Delete rows"

    ''' <summary>
    ''' Works from a copy of the selection and removes from the end backwards. Each removal fires
    ''' RowsRemoved, which marks the document as changed.
    ''' </summary>
    Private Sub DeleteSelectedRows()
        Dim row As DataGridViewRow
        ' The selected rows are taken first because removing a row can clear the selection.
        Dim selectedRows As DataGridViewRow() = Me.DataGridView.SelectedRows.Cast(Of DataGridViewRow)().ToArray()
        For count As Int32 = selectedRows.Length - 1 To 0 Step -1
            row = selectedRows(count)
            DataGridView.Rows.Remove(row)
        Next
    End Sub

#End Region ' Delete rows


#Region "Validate DataGrid"

    ''' <summary>
    ''' Setting e.Cancel keeps the user in the cell until the value is acceptable. Names in columns
    ''' 1 and 2 must not be blank, and prices in columns 3 and 4 must parse as decimals. The check
    ''' box column is not checked.
    ''' </summary>
    Private Sub DataGridView_CellValidating(ByVal sender As Object, ByVal e As DataGridViewCellValidatingEventArgs) Handles DataGridView.CellValidating
        Select Case e.ColumnIndex
            Case 1, 2
                If CStr(e.FormattedValue).Trim = String.Empty Then
                    e.Cancel = True
                    Utilities.ShowWarningMessage("Value cannot be blank.")
                End If

            Case 3, 4
                If Not IsValidDecimal(CStr(e.FormattedValue)) Then
                    e.Cancel = True
                    Utilities.ShowWarningMessage(My.Resources.MessageNotValidNumber)
                End If
        End Select
    End Sub

    ''' <summary>
    ''' Decimal.TryParse uses the current culture and allows group separators, so N2 text such as
    ''' "1,234.50" under en-US is accepted. A failed parse reaches the end of the Function and
    ''' returns the default False.
    ''' </summary>
    Private Shared Function IsValidDecimal(ByVal value As String) As Boolean
        Dim result As Decimal
        If Decimal.TryParse(value, result) Then
            Return True
        End If
    End Function
#End Region ' Validate DataGrid

#Region "Grid Cell changed events"

    ''' <summary>
    ''' Ignored while loading; otherwise marks the document as changed and enables Save.
    ''' </summary>
    Private Sub DataGridView_CellValueChanged(ByVal sender As Object, ByVal e As DataGridViewCellEventArgs) Handles DataGridView.CellValueChanged
        If m_blockGridEvents Then Return
        m_documentChanged = True
        btnSave.Enabled = True
    End Sub

    Private Sub DataGridView_CellValuePushed(ByVal sender As Object, ByVal e As DataGridViewCellValueEventArgs) Handles DataGridView.CellValuePushed
        If m_blockGridEvents Then Return
        m_documentChanged = True
        btnSave.Enabled = True
    End Sub

#End Region ' Grid Cell changed events


#Region "Allow only decimal characters"
    ''' <summary>
    ''' Accepts digits (any character Char.IsNumber allows), control keys such as Backspace, and the
    ''' current decimal separator. Any other key is suppressed and a message is shown, so a minus
    ''' sign or a group separator cannot be typed. A repeated separator is not blocked here and is
    ''' caught later by the decimal parse.
    ''' </summary>
    Private Shared Sub CheckCharacter(ByVal e As KeyPressEventArgs)
        Dim separator As Char = MyMath.Utilities.GetCurrentDecimalSeparator()
        If Char.IsNumber(e.KeyChar) = True _
            OrElse Char.IsControl(e.KeyChar) = True _
            OrElse e.KeyChar = separator Then

            e.Handled = False
        Else
            e.Handled = True
            MessageBox.Show(My.Resources.MesssageInvalidCharacter, Application.ProductName, MessageBoxButtons.OK, MessageBoxIcon.Asterisk, MessageBoxDefaultButton.Button1, Utilities.GetMessageBoxOptions)
        End If
    End Sub

    Private Sub CheckCell(ByVal sender As Object, ByVal e As KeyPressEventArgs)
        CheckCharacter(e)
    End Sub

#End Region ' Allow only decimal characters


#Region "Grid - other events"

    ''' <summary>
    ''' The editing control can be reused from cell to cell, so the handler is removed first to
    ''' avoid attaching it twice. It is then attached only for the price columns, indexes 3 and 4.
    ''' </summary>
    Private Sub DataGridView_EditingControlShowing(ByVal sender As Object, ByVal e As DataGridViewEditingControlShowingEventArgs) Handles DataGridView.EditingControlShowing
        RemoveHandler e.Control.KeyPress, AddressOf CheckCell
        If DataGridView.CurrentCell.ColumnIndex > 2 Then
            AddHandler e.Control.KeyPress, AddressOf CheckCell
        End If
    End Sub

    ''' <summary>
    ''' Rows added by loading are ignored; rows added by the user or by AddDataToGrid mark the
    ''' document as changed.
    ''' </summary>
    Private Sub DataGridView_RowsAdded(ByVal sender As Object, ByVal e As DataGridViewRowsAddedEventArgs) Handles DataGridView.RowsAdded
        If m_blockGridEvents Then Return
        m_documentChanged = True
        btnSave.Enabled = True
    End Sub

    Private Sub DataGridView_RowsRemoved(ByVal sender As Object, ByVal e As DataGridViewRowsRemovedEventArgs) Handles DataGridView.RowsRemoved
        If m_blockGridEvents Then Return
        m_documentChanged = True
        btnSave.Enabled = True
    End Sub

#End Region ' Grid other events


#Region "Add data to grid"

    Private Sub btnAdd_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnAdd.Click
        If DataIsValid() Then
            AddDataToGrid()
        End If
    End Sub

    ''' <summary>
    ''' A blank field gets the focus without a message, while an unparseable price shows a warning.
    ''' Both prices are trimmed before the decimal check.
    ''' </summary>
    Private Function DataIsValid() As Boolean
        If TextBoxSingular.Text.Trim = String.Empty Then
            TextBoxSingular.Select()
            Return False
        End If
        If TextBoxPlural.Text.Trim = String.Empty Then
            TextBoxPlural.Select()
            Return False
        End If
        If TextBoxLowPrice.Text.Trim = String.Empty Then
            TextBoxLowPrice.Select()
            Return False
        End If
        If TextBoxHighPrice.Text.Trim = String.Empty Then
            TextBoxHighPrice.Select()
            Return False
        End If
        If Not IsValidDecimal(TextBoxLowPrice.Text.Trim) Then
            Utilities.ShowWarningMessage(My.Resources.MessageLowPriceNotValid)
            Return False
        End If
        If Not IsValidDecimal(TextBoxHighPrice.Text.Trim) Then
            Utilities.ShowWarningMessage(My.Resources.MessageHighPriceNotValid)
            Return False
        End If
        Return True
    End Function

    ''' <summary>
    ''' Appends an active row and reformats the prices as N2, so "3.5" is stored as "3.50". Events
    ''' are not blocked here, so the change handlers mark the document as changed. The new row then
    ''' becomes the only selection and is scrolled into view, and the input boxes are cleared for
    ''' the next entry.
    ''' </summary>
    Private Sub AddDataToGrid()
        DataGridView.Rows.Add()
        Dim lowPriceText, highPriceText As String
        DataGridView.Rows(DataGridView.RowCount - 1).Cells(0).Value = True
        DataGridView.Rows(DataGridView.RowCount - 1).Cells(1).Value = TextBoxSingular.Text.Trim
        DataGridView.Rows(DataGridView.RowCount - 1).Cells(2).Value = TextBoxPlural.Text.Trim
        lowPriceText = CDec(TextBoxLowPrice.Text.Trim).ToString(("N2"), CultureInfo.CurrentCulture)
        highPriceText = CDec(TextBoxHighPrice.Text.Trim).ToString(("N2"), CultureInfo.CurrentCulture)
        DataGridView.Rows(DataGridView.RowCount - 1).Cells(3).Value = lowPriceText
        DataGridView.Rows(DataGridView.RowCount - 1).Cells(4).Value = highPriceText
        If DataGridView.SelectedRows.Count > 0 Then
            For count As Int32 = DataGridView.SelectedRows.Count - 1 To 0 Step -1
                DataGridView.SelectedRows(count).Selected = False
            Next
        End If
        DataGridView.Rows(DataGridView.Rows.Count - 1).Selected = True
        DataGridView.FirstDisplayedScrollingRowIndex = DataGridView.Rows.Count - 1
        TextBoxSingular.Text = String.Empty
        TextBoxPlural.Text = String.Empty
        TextBoxLowPrice.Text = String.Empty
        TextBoxHighPrice.Text = String.Empty
        TextBoxSingular.Focus()
        TextBoxSingular.SelectionStart = 0
    End Sub

    Private Sub TextBoxLowPrice_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBoxLowPrice.KeyPress
        CheckCharacter(e)
    End Sub

    Private Sub TextBoxHighPrice_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBoxHighPrice.KeyPress
        CheckCharacter(e)
    End Sub

#End Region ' Add data to grid


#Region "CheckBoxSelect"

    ''' <summary>
    ''' Sets the active cell on every row. When events are not blocked, each change fires
    ''' CellValueChanged and marks the document as changed.
    ''' </summary>
    Private Sub CheckBoxSelect_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles CheckBoxSelect.CheckedChanged
        Dim check As Boolean = CheckBoxSelect.Checked
        For Each row As DataGridViewRow In DataGridView.Rows
            row.Cells(0).Value = check
        Next
    End Sub

    ''' <summary>
    ''' Returns True at the first row whose active cell converts to True. If no row qualifies,
    ''' including an empty grid, it returns the Function's default False, which blocks an OK close.
    ''' </summary>
    Private Function AtLeastOneShoppingItemActive() As Boolean
        DataGridView.Update()
        For Each row As DataGridViewRow In DataGridView.Rows
            Try
                If row.IsNewRow Then Continue For
                If row.Cells(0).Value IsNot Nothing AndAlso _
                            CBool(row.Cells(0).Value) Then
                    Return True
                End If
            Catch ex As NullReferenceException
            End Try
        Next
    End Function
#End Region ' CheckBoxSelect
End Class
End Namespace
