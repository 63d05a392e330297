' Keeps a collection of small images in a ListView with checkboxes, where each checkbox holds an
' item's Active flag, and loads or saves that collection as an XML file with each image stored as
' a base64 string. The ListView and its LargeImageList are the working copy; the collection is
' rebuilt from them just before a save, and the ListView is rebuilt from the collection after a
' load. A dirty flag decides whether the Save button is enabled and whether the user is asked to
' save before New, Open or closing the form. Event blocking stops the ListView from marking the
' collection dirty while it is filled by code.
Imports System.Diagnostics
Imports System.Drawing
Imports System.Windows.Forms
Imports System.IO
Imports System.Xml
Imports System.Xml.XPath
Imports ZallaLor.MathResourceStudio5.MyCollections

''' <summary>
''' Dialog for editing an image collection; the caller passes the collection in and reads it back
''' through ImageItems.
''' </summary>
Public Class FormImageSelector

#Region " Member Variables "
    ''' <summary>
    ''' Dirty flag; it is kept in step with the Save button's Enabled state through
    ''' CollectionChanged.
    ''' </summary>
    Private m_collectionChanged As Boolean
    ''' <summary>
    ''' Current save target; an empty value makes Save fall through to SaveAs.
    ''' </summary>
    Private m_filePath As String = String.Empty
    ''' <summary>
    ''' True while the ListView is filled or cleared by code, so ItemChecked does not mark the
    ''' collection dirty.
    ''' </summary>
    Private m_blockListViewEvents As Boolean
    ''' <summary>
    ''' Toggle state for the check-all button; the first click checks every item and the next one
    ''' unchecks them.
    ''' </summary>
    Private m_checkAll As Boolean
#End Region

#Region " Sub New() "

    ''' <summary>
    ''' Shows the passed collection and takes the last used file path from the settings, but does
    ''' not load that file; a later Save writes the passed items to that path.
    ''' </summary>
    Public Sub New(ByVal imageItems As TCollection(Of SmallImageItem))
        MyBase.New()

        Me.InitializeComponent()

        'Set the image collection
        Me._imageItems = imageItems

        ' Stays True until Load, so checkbox changes made while the form is built are not counted
        ' as edits.
        Me.m_blockListViewEvents = True

        'Populate the ListView from the collection
        Me.CollectionToListView()

        'Set the file path
        Dim filePath As String = FileUtilities.VerifyFilePath(FormWorkspace.AppSettings.SmallImageCollectionFilePath)
        ' If VerifyFilePath yields an empty string, only the title is reset and m_filePath stays
        ' empty.
        Me.ChangeFilePath(filePath)

        ' Filling the ListView must not leave the Save button enabled.
        Me.CollectionChanged(False)

    End Sub

#End Region

#Region " Properties "

    ''' <summary>
    ''' Rebuilt as a new object by ListViewToCollection and LoadDefaultImageCollection, so after a
    ''' save the caller may get a different instance than the one it passed in.
    ''' </summary>
    Private _imageItems As TCollection(Of SmallImageItem)
    Public ReadOnly Property ImageItems() As TCollection(Of SmallImageItem)
        Get
            Return Me._imageItems
        End Get

    End Property

#End Region

#Region " OnLoad "

    ''' <summary>
    ''' Restores the bounds that FormClosing stored, then allows checkbox events to mark edits.
    ''' </summary>
    Private Sub FormImageSelector_Load(ByVal sender As Object, ByVal e As EventArgs) Handles MyBase.Load

        'Set the location from the app.config
        Me.Width = FormWorkspace.AppSettings.ImageSelectorLocationSize.Width
        Me.Height = FormWorkspace.AppSettings.ImageSelectorLocationSize.Height
        Me.Left = FormWorkspace.AppSettings.ImageSelectorLocationSize.Left
        Me.Top = FormWorkspace.AppSettings.ImageSelectorLocationSize.Top

        Me.m_blockListViewEvents = False

    End Sub

    ''' <summary>
    ''' Closing goes through the same save prompt as New and Open; bounds are stored only when the
    ''' close goes ahead.
    ''' </summary>
    Private Sub FormImageSelector_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        If Me.OkToClose = True Then
            e.Cancel = False

            'Save the location to the app.config
            FormWorkspace.AppSettings.ImageSelectorLocationSize.Width = Me.Width
            FormWorkspace.AppSettings.ImageSelectorLocationSize.Height = Me.Height
            FormWorkspace.AppSettings.ImageSelectorLocationSize.Left = Me.Left
            FormWorkspace.AppSettings.ImageSelectorLocationSize.Top = Me.Top

        Else
            e.Cancel = True
        End If

    End Sub

#End Region

#Region " Bar1 "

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

    Private Sub ButtonItemAddImages_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonItemAddImages.Click
        Me.AddImages()
    End Sub

    Private Sub ButtonItemDeleteImage_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonItemDeleteImage.Click
        Me.DeleteImages()
    End Sub

    Private Sub ButtonItemCheckAll_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonItemCheckAll.Click
        If Me.ListView1.Items.Count > 0 Then
            If Me.m_checkAll = False Then
                Me.m_checkAll = True
            Else
                Me.m_checkAll = False
            End If
            For Each item As ListViewItem In Me.ListView1.Items
                item.Checked = Me.m_checkAll
            Next
            Me.CollectionChanged(True)

        End If

    End Sub

#End Region

#Region " Support Procedures "

    ''' <summary>
    ''' The Save button is enabled exactly when there are unsaved changes.
    ''' </summary>
    Private Sub CollectionChanged(ByVal isChanged As Boolean)
        Me.m_collectionChanged = isChanged
        Me.ButtonItemSave.Enabled = isChanged
    End Sub

    ''' <summary>
    ''' An empty path only resets the title and leaves m_filePath untouched, which is why
    ''' NewCollection clears m_filePath itself first.
    ''' </summary>
    Private Sub ChangeFilePath(ByVal filePath As String)
        If filePath = String.Empty Then
            Me.Text = "Image Collection"
        Else
            Me.m_filePath = filePath
            FormWorkspace.AppSettings.SmallImageCollectionFilePath = filePath
            Me.Text = "Image Collection:  " & filePath

        End If
    End Sub

    ''' <summary>
    ''' The dialog then closes through FormClosing, which still runs the save prompt.
    ''' </summary>
    Private Sub ButtonOk_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonOk.Click
        'Save the collection file path
        FormWorkspace.AppSettings.SmallImageCollectionFilePath = Me.m_filePath
    End Sub

    ''' <summary>
    ''' Clears only the ListView and its images, not ImageItems; the collection is rebuilt from the
    ''' now empty ListView at the next save.
    ''' </summary>
    Private Sub NewCollection()
        If Me.OkToClose = False Then Exit Sub

        Me.Cursor = Cursors.WaitCursor
        Me.m_blockListViewEvents = True

        ' With no image list, nothing has been shown yet, so there is nothing to clear.
        If Not Me.ListView1.LargeImageList Is Nothing Then
            Me.ListView1.LargeImageList.Images.Clear()
            Me.ListView1.LargeImageList.Images.Keys.Clear()
            Me.ListView1.Items.Clear()
            Me.ListView1.Clear()
        End If

        Me.m_filePath = String.Empty
        Me.ChangeFilePath(String.Empty)
        Me.CollectionChanged(False)

        Me.m_blockListViewEvents = False
        Me.Cursor = Cursors.Default

    End Sub

#Region " Open "

    ''' <summary>
    ''' The file path and dirty flag change only when the read succeeds; on failure
    ''' FileCannotBeOpened may load the default collection while the previous path stays in place.
    ''' </summary>
    Private Sub Open()

        If Me.OkToClose = False Then Exit Sub

        Dim filePath As String = String.Empty

        'Display the dialog
        Dim dlg As New OpenFileDialog
        dlg.ValidateNames = True
        dlg.InitialDirectory = FileUtilities.AcquireDataDirectory
        dlg.Filter = "Image Collection (*.xml)|*.xml"

        If dlg.ShowDialog = Windows.Forms.DialogResult.OK Then
            filePath = dlg.FileName
            If filePath Is Nothing Then
                Exit Sub
            End If
        Else
            Exit Sub
        End If
        dlg.Dispose()

        ' Gives the form time to repaint after the dialog closes, before the slower load starts.
        Utilities.PauseForEvents(100)

        'Open the new file
        Me.Cursor = Cursors.WaitCursor
        Me.m_blockListViewEvents = True

        If Me.OpenCollection(filePath) = True Then
            Me.CollectionChanged(False)
            Me.ChangeFilePath(filePath)
        End If

        Me.m_blockListViewEvents = False
        Me.Cursor = Cursors.Default

    End Sub

    ''' <summary>
    ''' Returns False for an unreadable file or for one whose data type is not ImageItemCollection;
    ''' the current items are cleared only after both checks pass.
    ''' </summary>
    Private Function OpenCollection(ByVal filePath As String) As Boolean
        Dim xmlDoc As New XmlDocument
        xmlDoc = XmlUtilities.GetNewXmlDocumentForRead(filePath)

        If xmlDoc Is Nothing = True Then
            Me.FileCannotBeOpened()
            Return False
        End If

        Dim xmlNav As XPathNavigator = xmlDoc.CreateNavigator

        If XmlUtilities.DataFileTypeIsMatch(xmlNav, "ImageItemCollection") = False Then
            Me.FileCannotBeOpened()
            Return False
        End If

        Me.ImageItems.Clear()

        'Loop through each item
        xmlNav = xmlDoc.CreateNavigator
        ' Takes the first ImageItems element in the namespace that SaveCollection writes, then
        ' walks its child elements.
        Dim xmlIterator As XPathNodeIterator = xmlNav.SelectDescendants("ImageItems", "http://www.zallalor.com", True)
        xmlIterator.MoveNext()
        xmlIterator = xmlIterator.Current.SelectChildren(XPathNodeType.Element)

        'If records exist, add them to the collection
        Dim item As SmallImageItem
        Dim active As Boolean
        ' Child elements with no attributes are skipped.
        If xmlIterator.Count > 0 Then
            While xmlIterator.MoveNext
                item = New SmallImageItem
                If xmlIterator.Current.HasAttributes = True Then
                    ' Attributes are read by position, first active and then image, which matches
                    ' the order SaveCollection writes them in. A value that does not parse, such
                    ' as one other than True or False, leaves Active at its default. The navigator
                    ' moves back to the element afterwards so the iterator continues from there.
                    xmlIterator.Current.MoveToFirstAttribute()

                    'Active
                    If Boolean.TryParse(xmlIterator.Current.Value, active) = True Then
                        item.Active = active
                    End If

                    xmlIterator.Current.MoveToNextAttribute()

                    'Image
                    item.MyImage = ImageUtilities.ImageFromBase64String(xmlIterator.Current.Value)

                    'Add item to the collection
                    Me.ImageItems.Add(item)

                    'Move back to the parent node
                    xmlIterator.Current.MoveToParent()
                End If
            End While
        End If

        'Populate the ListView
        Me.CollectionToListView()

        Return True
    End Function

    ''' <summary>
    ''' Answering Yes replaces the collection with the default set and redraws the ListView, which
    ''' also clears the dirty flag.
    ''' </summary>
    Private Sub FileCannotBeOpened()
        Dim response As DialogResult = Utilities.ShowWarningMessageYesNo("The image collection file cannot be opened. The file may be damaged or is not an image collection file. " & vbCrLf & vbCrLf & "Do you want to load the default image collection?")

        If response = Windows.Forms.DialogResult.Yes Then
            Me.LoadDefaultImageCollection()
        End If

    End Sub

#End Region

    ''' <summary>
    ''' With unsaved changes: Yes returns the result of Save, No allows the action, and Cancel
    ''' blocks it. Any other answer reaches the end of the function and returns the default, False.
    ''' </summary>
    Private Function OkToClose() As Boolean
        If Me.m_collectionChanged = False Then Return True

        Dim response As DialogResult = Utilities.ShowQuestionMessageYesNoCancel(FormWorkspace, My.Resources.MessageSaveChangesToCollection)
        Select Case response
            Case Windows.Forms.DialogResult.Yes
                If Me.Save = True Then
                    Return True
                Else
                    Return False
                End If
            Case Windows.Forms.DialogResult.No
                Return True
            Case Windows.Forms.DialogResult.Cancel
                Return False
            Case Else
                'Do nothing

        End Select

    End Function

#Region " Save and Save As "

    ''' <summary>
    ''' Returns False when there is nothing to save, when the Save As dialog is cancelled, or when
    ''' writing fails; all of these reach the end of the function without a Return.
    ''' </summary>
    Private Function Save() As Boolean
        If Me.CheckForData = False Then
            'Do nothing
        Else
            If Me.m_filePath = String.Empty Then
                If Me.SaveAs Then
                    Return True
                Else
                    'Do nothing
                End If
            Else
                If SaveCollection(Me.m_filePath) Then
                    Return True
                End If
            End If
        End If

    End Function

    ''' <summary>
    ''' Exit Function returns False; on success the chosen path becomes the current path and is
    ''' stored in the settings.
    ''' </summary>
    Private Function SaveAs() As Boolean
        If Me.CheckForData = False Then Exit Function

        Dim filePath As String = String.Empty

        'Display the dialog
        Dim dlg As New SaveFileDialog
        dlg.AddExtension = True
        dlg.ValidateNames = True
        dlg.OverwritePrompt = True
        dlg.DefaultExt = ".xml"
        dlg.FileName = "image collection"
        dlg.Filter = "Image Collection (*.xml)|*.xml"
        dlg.InitialDirectory = FileUtilities.AcquireDataDirectory
        If dlg.ShowDialog = Windows.Forms.DialogResult.OK Then
            If dlg.FileName Is Nothing Then
                Return False
            Else
                filePath = dlg.FileName
            End If
        Else
            Return False
        End If
        dlg.Dispose()

        ' Lets the form repaint after the dialog closes, before the file is written.
        Utilities.PauseForEvents(100)

        'Save the file
        If SaveCollection(filePath) Then
            Me.ChangeFilePath(filePath)
            Return True
        End If

    End Function

    ''' <summary>
    ''' Writes UTF-16 XML: ImageCollection, the application info, then ImageItems with one imageItem
    ''' per entry. Active is written as True or False, which Boolean.TryParse accepts again in
    ''' OpenCollection.
    ''' </summary>
    Private Function SaveCollection(ByVal filePath As String) As Boolean
        ' Syncs ImageItems from the ListView first, so checkbox changes, added images and deleted
        ' images are all written.
        Me.ListViewToCollection()

        Dim fs As FileStream = Nothing
        Dim w As XmlTextWriter = Nothing

        Try
            'Open file stream for write access
            fs = FileUtilities.OpenFileStreamWrite(filePath, False)
            If fs Is Nothing Then Return False

            'Create XML writer
            w = New XmlTextWriter(fs, System.Text.Encoding.Unicode)
            ' Indented output with four spaces per level.
            w.Formatting = Formatting.Indented
            w.Indentation = 4

            'Build XML content
            'Begin file
            w.WriteStartDocument()

            'Write opening comments
            w.WriteComment(My.Resources.TextCompanyWebsite)
            w.WriteComment(My.Resources.TextCompanyEmail)
            w.WriteComment(My.Resources.MessageXMLWarning)

            'Begin ImageCollection
            w.WriteStartElement("ImageCollection", "http://www.zallalor.com")

            'Write the application information
            w = XmlUtilities.WriteApplicationInfo(w, "ImageItemCollection")

            'Write ImageItems
            w.WriteStartElement("ImageItems", "http://www.zallalor.com")

            'Loop through each item and write its attributes
            Dim value As SmallImageItem
            ' Attribute order matters because OpenCollection reads active first and image second.
            For Each value In Me.ImageItems
                w.WriteStartElement("imageItem")
                w.WriteAttributeString("active", value.Active)
                w.WriteAttributeString("image", ImageUtilities.ImageToBase64String(value.MyImage))
                w.WriteEndElement()
            Next

            'End ImageItems
            w.WriteEndElement()

            'End ImageCollection
            w.WriteEndElement()

            'End file
            w.WriteEndDocument()

            'Write XML to file 
            w.Flush()

            ' -- was processed with success
            Me.CollectionChanged(False)
            ' An IOException shows a warning and the function ends without a Return, giving False;
            ' the dirty flag stays set in that case.
            Return True

        Catch ex As IOException
            'Report error and clean up
            Utilities.ShowWarningMessage("File could not be saved. Reason: " & ex.Message)

        Finally
            ' --- Clean up
            If Not w Is Nothing Then
                ' Errors while closing the writer are ignored, so the stream below is still
                ' closed.
                Try
                    w.Close()
                Catch ex As IOException
                    ' --- Ignore any exception raised while writer is closed
                End Try
                w = Nothing
            End If
            If Not fs Is Nothing Then
                fs.Close()
                fs.Dispose()
            End If
        End Try

    End Function

#End Region

    ''' <summary>
    ''' Refuses to save an empty ListView and tells the user why.
    ''' </summary>
    Private Function CheckForData() As Boolean
        'Check if there is data to save
        If Me.ListView1.Items.Count < 1 Then
            Utilities.ShowInfoMessage(My.Resources.MessageNoItemsToSave)
            Return False
        End If

        Return True

    End Function

    ''' <summary>
    ''' Works backwards because removing an item shrinks SelectedItems. Each image is removed by its
    ''' key, not its position, because keys and positions can differ after earlier deletes. The
    ''' collection is marked changed even when nothing was selected.
    ''' </summary>
    Private Sub DeleteImages()

        For Index As Integer = Me.ListView1.SelectedItems.Count - 1 To 0 Step -1
            Dim item As ListViewItem = Me.ListView1.SelectedItems(Index)
            Me.ListView1.LargeImageList.Images.RemoveByKey(item.ImageKey)
            item.Remove()
        Next

        Me.CollectionChanged(True)

    End Sub

    Private Sub AddImages()
        Dim dlg As New OpenFileDialog
        dlg.Filter = "Bitmap Files|*.bmp|GIF|*.gif|JPEG|*.jpg;*.jpeg|PNG|*.png|WMF|*.wmf|All Picture Files (*...)|*.bmp;*.gif;*.jpg;*.jpeg;*.wmf;*.png;*.tif;*.tiff; *.ico"
        ' FilterIndex starts at 1, so 6 selects the sixth filter pair, All Picture Files.
        dlg.FilterIndex = 6
        dlg.Multiselect = True
        dlg.ValidateNames = True
        Dim iIndex As Integer
        Dim iIndexKey As Integer
        Dim iList As New ImageList
        Dim iCount As Integer
        iList.ImageSize = New Size(64, 64)
        ' The existing list is reused so new images join the ones already shown; a newly created
        ' list keeps the 64x64 size.
        If ListView1.LargeImageList IsNot Nothing Then
            iList = ListView1.LargeImageList
        End If

        If ListView1.Items.Count > 0 Then
            iIndex = ListView1.LargeImageList.Images.Count
            ' Keys keep counting up from the last item's key, while the image index is the current
            ' image count. Example: keys 0, 1 and 2 with 1 deleted leave two images, so the next
            ' image goes to index 2 with key 3.
            iIndexKey = CInt(ListView1.Items(ListView1.Items.Count - 1).ImageKey) + 1
        End If

        Dim dr As DialogResult = dlg.ShowDialog
        If dr = DialogResult.OK Then
            Dim lvItem As ListViewItem
            For Each fn As String In dlg.FileNames
                Try
                    lvItem = New ListViewItem
                    lvItem.Checked = True
                    lvItem.ImageKey = iIndexKey
                    Dim img As Image
                    ' The file is scaled to a 64x64 bitmap and the source image is disposed, so
                    ' the file is not kept open.
                    Using src As Image = Image.FromFile(fn)
                        img = ImageUtilities.BitmapFromImage(src, 64, 64)
                    End Using
                    ' The key and index advance only when the add succeeds; a failed file shows a
                    ' message and the loop moves on to the next one.
                    iList.Images.Add(img)
                    iList.Images.SetKeyName(iIndex, iIndexKey)
                    ListView1.Items.Add(lvItem)
                    iIndexKey += 1
                    iIndex += 1
                Catch ex As System.Security.SecurityException
                    MessageBox.Show("Security error. Please contact your administrator for details." & vbCrLf & vbCrLf & _
                    "Error message: " & ex.Message & vbCrLf & vbCrLf & _
                    "Details (send to Support):" & vbCrLf & vbCrLf & ex.StackTrace _
                    )
                Catch ex As Exception
                    MessageBox.Show("Cannot display the image: " & IO.Path.GetFileName(fn) & _
                     ". You may not have permission to read the file, or " & _
                     "it may be corrupt." & _
                     ControlChars.Lf & ControlChars.Lf & "Reported error: " & ex.Message)
                End Try

                ' Lets the UI handle pending events after every 200 files in a large selection.
                iCount += 1
                If iCount = 200 Then
                    Utilities.PauseForEvents(100)
                    iCount = 0
                End If
            Next fn
            ' Needed when the list was created above; otherwise it sets the same list again.
            ListView1.LargeImageList = iList
            CollectionChanged(True)
        End If

    End Sub

    ''' <summary>
    ''' Unchecked items are kept with Active set to False; an item whose image lookup fails is
    ''' dropped.
    ''' </summary>
    Private Sub ListViewToCollection()
        Dim imageCollection As New TCollection(Of SmallImageItem)
        Dim item As SmallImageItem

        For Each image As ListViewItem In ListView1.Items
            Try
                item = New SmallImageItem
                item.Active = image.Checked
                ' Looks the image up by key, which still works after deletes have shifted
                ' positions.
                item.MyImage = ListView1.LargeImageList.Images(image.ImageKey)
                imageCollection.Add(item)
            Catch ex As Exception
                'Can't convert image, so ignore
            End Try
        Next

        ' Replaces the collection object instead of changing it.
        Me._imageItems = imageCollection

    End Sub

    ''' <summary>
    ''' Gives images consecutive keys 0, 1, 2 and so on that match their positions, so AddImages can
    ''' continue from the last key. Entries whose image cannot be added are skipped without taking a
    ''' key.
    ''' </summary>
    Private Sub CollectionToListView()
        Dim index As Integer
        If ListView1.LargeImageList IsNot Nothing Then
            ListView1.LargeImageList.Images.Keys.Clear()
            ListView1.LargeImageList.Images.Clear()
            ListView1.Items.Clear()
            ListView1.Clear()
        Else
            ' The first fill creates the image list at the same 64x64 size that AddImages uses.
            ListView1.LargeImageList = New ImageList
            ListView1.LargeImageList.ImageSize = New Size(64, 64)
        End If

        Dim item As ListViewItem
        For Each image As SmallImageItem In Me.ImageItems
            Try
                item = New ListViewItem
                item.Checked = image.Active
                item.ImageKey = index
                ListView1.LargeImageList.Images.Add(image.MyImage)
                ListView1.LargeImageList.Images.SetKeyName(index, index)
                ListView1.Items.Add(item)
                index += 1
            Catch ex As Exception
                'Can't convert image, so ignore
            End Try
        Next

        ' A freshly filled view always counts as unchanged.
        Me.CollectionChanged(False)

    End Sub

    ''' <summary>
    ''' The default collection replaces the current one, and the refill resets the dirty flag.
    ''' </summary>
    Private Sub LoadDefaultImageCollection()
        Me._imageItems = ImageSelectorUtilities.GetDefaultImageCollection
        Me.CollectionToListView()
    End Sub

#End Region

#Region " ListView "

    ''' <summary>
    ''' Only checkbox changes made by the user count as edits.
    ''' </summary>
    Private Sub ListView1_ItemChecked(ByVal sender As Object, ByVal e As System.Windows.Forms.ItemCheckedEventArgs) Handles ListView1.ItemChecked
        If Me.m_blockListViewEvents = False Then Me.CollectionChanged(True)
    End Sub


#End Region

End Class
