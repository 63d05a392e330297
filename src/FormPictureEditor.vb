' Lets the user browse a folder of image files as clip art thumbnails, load one into a preview,
' paste an image from the clipboard, and resize, cut, copy or delete the previewed picture. The
' form keeps two images: OriginalImage, the picture as loaded or pasted, and ModifiedImage, the
' version shown in PictureBoxPreview. Each resize scales from OriginalImage. On load, a timer
' defers the clip art scan. The scan fills the shared ImageElementUtilities.ClipartItems list and
' FormWorkspace.ImageListPictureEditor in blocks, or reuses them when they are already filled.
' Window bounds and splitter position are read from FormWorkspace.AppSettings at load and written
' back on close, and EnableDisableToolbarButtons runs after most actions so the buttons follow the
' preview and the clipboard.
Imports System.Runtime.InteropServices

Public Class FormPictureEditor
    ''' <summary>
    ''' Used by GetThumbnailImage to draw each thumbnail onto its 64 x 64 canvas; it is created and
    ''' disposed inside each call, so no drawing state carries from one thumbnail to the next.
    ''' </summary>
    Dim m_myGraphics As Drawing.Graphics = Nothing
    ''' <summary>
    ''' Abort delegate passed to every Image.GetThumbnailImage call in this form; it is bound to
    ''' ThumbnailCallback in the Load handler.
    ''' </summary>
    Dim m_dummyCallBack As Image.GetThumbnailImageAbort
    ''' <summary>
    ''' Largest width or height, in pixels, that a newly opened or pasted picture keeps before
    ''' ModifiedImage is scaled down; replaced at load from AppSettings.DefaultImageImportSize and
    ''' by the default size dialog.
    ''' </summary>
    Dim m_defaultImageSize As Integer = 800

#Region " Properties "
    ''' <summary>
    ''' OriginalImage keeps the picture as loaded so every resize starts from the full picture;
    ''' ModifiedImage holds the scaled image currently shown in the preview.
    ''' </summary>
    Private _originalImage As System.Drawing.Image
    Private _modifiedImage As System.Drawing.Image
    ''' <summary>
    ''' The setter stores the reference as given, without copying it and without disposing the image
    ''' it replaces.
    ''' </summary>
    Public Property OriginalImage() As System.Drawing.Image
        Get
            Return Me._originalImage
        End Get
        Set(ByVal value As System.Drawing.Image)
            Me._originalImage = value
        End Set
    End Property

    Public Property ModifiedImage() As System.Drawing.Image
        Get
            Return Me._modifiedImage
        End Get
        Set(ByVal value As System.Drawing.Image)
            Me._modifiedImage = value
        End Set
    End Property

#End Region

    Public Sub New()
        ' This call is required by the Windows Form Designer.
        InitializeComponent()
        ' Add any initialization after the InitializeComponent() call.
    End Sub

#Region " Form Events "

    ''' <summary>
    ''' Restores the saved window bounds and splitter position, then starts Timer1 so the clip art
    ''' scan runs from a later tick instead of inside Load. If a caller set OriginalImage before
    ''' showing the form, that same image object becomes ModifiedImage and the preview; a later
    ''' resize replaces ModifiedImage with a new bitmap and leaves the original alone.
    ''' </summary>
    Private Sub FormPictureEditor_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Me.Width = FormWorkspace.AppSettings.PictureEditorLocationSize.Width
        Me.Height = FormWorkspace.AppSettings.PictureEditorLocationSize.Height
        Me.Left = FormWorkspace.AppSettings.PictureEditorLocationSize.Left
        Me.Top = FormWorkspace.AppSettings.PictureEditorLocationSize.Top
        Me.ExpandableSplitter1.SplitPosition = FormWorkspace.AppSettings.PictureEditorLocationSize.SplitterDistance
        Me.Timer1.Enabled = True
        If Me.OriginalImage IsNot Nothing Then
            Me.ModifiedImage = Me.OriginalImage
            Me.PictureBoxPreview.Image = Me.OriginalImage
        End If
        ' The callback has to exist before any thumbnail is made; Timer1 cannot tick until this
        ' handler returns, so assigning it after enabling the timer is still in time.
        m_dummyCallBack = AddressOf ThumbnailCallback
        EnableDisableToolbarButtons()
        m_defaultImageSize = FormWorkspace.AppSettings.DefaultImageImportSize
    End Sub
    ''' <summary>
    ''' Runs each time the form gains focus, so the Paste buttons reflect clipboard content placed
    ''' there while another window was active. It applies the same tests as the clipboard part of
    ''' EnableDisableToolbarButtons: a file drop enables Paste only if its first file is an image
    ''' file, an enhanced metafile or a bitmap enables it, and anything else disables it.
    ''' </summary>
    Private Sub FormPictureEditor_Activated(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Activated
        ' Handle situation where user has copied an image to the Clipboard while the Picture Editor was not open.
        Dim iData As IDataObject = If(Clipboard.GetDataObject(), New DataObject()) ' Nothing when the clipboard is empty under Mono
        If iData.GetDataPresent(DataFormats.FileDrop) Then
            ' The filename of the copied file is in the clipboard.
            Dim strClipFiles() As String = _
                CType(iData.GetData(DataFormats.FileDrop), String())
            ' Only the first file of a multi-file drop is tested, the same file PasteImage would
            ' load.
            Dim clipFileName As String = strClipFiles(0)
            If ImageUtilities.IsAnImageFile(clipFileName) = True Then
                ButtonItemPaste.Enabled = True
                ContextMenuItemPaste.Enabled = True
            Else
                ButtonItemPaste.Enabled = False
                ContextMenuItemPaste.Enabled = False
            End If
        ElseIf iData.GetDataPresent(DataFormats.EnhancedMetafile) = True OrElse Clipboard.ContainsImage Then
            ButtonItemPaste.Enabled = True
            ContextMenuItemPaste.Enabled = True
        Else
            ButtonItemPaste.Enabled = False
            ContextMenuItemPaste.Enabled = False
        End If
    End Sub
    ''' <summary>
    ''' Writes the current bounds and splitter position into AppSettings so the next Load restores
    ''' them.
    ''' </summary>
    Private Sub FormPictureEditor_FormClosing(ByVal sender As Object, _
    ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        FormWorkspace.AppSettings.PictureEditorLocationSize.Width = Me.Width
        FormWorkspace.AppSettings.PictureEditorLocationSize.Height = Me.Height
        FormWorkspace.AppSettings.PictureEditorLocationSize.Left = Me.Left
        FormWorkspace.AppSettings.PictureEditorLocationSize.Top = Me.Top
        FormWorkspace.AppSettings.PictureEditorLocationSize.SplitterDistance = Me.ExpandableSplitter1.SplitPosition
    End Sub

    ''' <summary>
    ''' Shows a folder picker that starts at the saved clip art folder. On OK, and only if the
    ''' chosen path exists, it stores the path in AppSettings and rescans with
    ''' GetNewClipartWithThumbnails. Cancelling returns at once without touching the list or the
    ''' toolbar.
    ''' </summary>
    Private Sub OpenClipartFolder()
        ' Allows the user to choose the folder the clip art is loaded from.
        Dim clipArtFolder As String = String.Empty
        Dim fBrowserDialog As New FolderBrowserDialog()
        fBrowserDialog.ShowNewFolderButton = False
        fBrowserDialog.Description = "Select a folder with pictures."
        fBrowserDialog.SelectedPath = FormWorkspace.AppSettings.ClipartFolder
        If fBrowserDialog.ShowDialog() = Windows.Forms.DialogResult.OK Then
            clipArtFolder = fBrowserDialog.SelectedPath
        Else
            Exit Sub
        End If
        fBrowserDialog.Dispose()

        Utilities.PauseForEvents(100)
        If System.IO.Directory.Exists(clipArtFolder) = True Then
            FormWorkspace.AppSettings.ClipartFolder = clipArtFolder
            GetNewClipartWithThumbnails()
        End If
        EnableDisableToolbarButtons()
    End Sub
#End Region


#Region " Toolstrip Buttons "


    ''' <summary>
    ''' Disables itself first, so it fires once per opening. If the shared ClipartItems list is
    ''' empty, a full scan with thumbnails runs. Otherwise LoadClipart shows the existing items at
    ''' once, pointing them at the thumbnails already held in FormWorkspace.ImageListPictureEditor,
    ''' and the progress bar is shown full briefly and then reset.
    ''' </summary>
    Private Sub Timer1_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Timer1.Tick
        Me.Timer1.Enabled = False
        ' Handle new files being added since last visit. When the picture editor is not open and the user clicks on a clipart in
        ' the formula editor the timer does not fire and therefore re-load the increased clipart item collection.
        If ImageElementUtilities.ClipartItems.Count = 0 Then
            GetNewClipartWithThumbnails()
        Else
            LoadClipart()
            ProgressBarClipartLoad.Value = ProgressBarClipartLoad.Maximum
            Utilities.PauseForEvents(200)
            ProgressBarClipartLoad.Value = 0
        End If
    End Sub

    ''' <summary>
    ''' Abort callback for Image.GetThumbnailImage; returning False asks for no abort.
    ''' </summary>
    Private Function ThumbnailCallback() As Boolean
        Return False
    End Function

    ''' <summary>
    ''' Rebuilds the clip art list from the folder given by FileUtilities.AcquireClipartFolder in
    ''' two passes. The first pass sorts the files by name. For each file whose extension matches
    ''' the image pattern, it adds a ClipartItem to the shared ClipartItems list and a text-only row
    ''' to the list view, numbering ImageIndex 0, 1, 2 in that order. The second pass loads the same
    ''' files in blocks of about 100, makes a 64 x 64 thumbnail for each, and appends each block to
    ''' FormWorkspace.ImageListPictureEditor, so row n and image n line up. The Finally block resets
    ''' the cursor and progress bar on every exit, early ones included.
    ''' </summary>
    Private Sub GetNewClipartWithThumbnails()
        Windows.Forms.Cursor.Current = Cursors.WaitCursor
        Dim i As Integer
        Dim startIndex As Integer
        Dim prePictureCount As Integer = 0
        Dim wt As FormClipartWait
        Try
            Dim clipartFolder As String = FileUtilities.AcquireClipartFolder
            ' An empty folder path ends the scan before the list view is cleared, so the current
            ' rows stay.
            If clipartFolder = String.Empty Then Exit Sub
            ' Reload all of the clip art
            Me.ListViewClipart.Items.Clear()
            Dim di As System.IO.DirectoryInfo = New System.IO.DirectoryInfo(clipartFolder)
            Dim fiList() As System.IO.FileInfo = Nothing
            Dim filesFound As Boolean = False
            ' Extensions are matched case-insensitively and anchored at the end, so .JPG and .jpeg
            ' match but .jpgx does not.
            Dim re As New System.Text.RegularExpressions.Regex("\.bmp$|\.gif$|\.jpg$|\.jpeg$|\.wmf$|\.png$|\.tif$|\.tiff$", System.Text.RegularExpressions.RegexOptions.IgnoreCase)
            ' Each of the listed I/O or permission failures shows a warning and leaves the scan;
            ' the outer Finally still resets the cursor and progress bar.
            Try
                fiList = di.GetFiles("*.*")
            Catch ex As Security.SecurityException
                Utilities.ShowWarningMessage("Clip art could not be loaded. " & ex.Message)
                Exit Sub
            Catch ex As ArgumentNullException
                Utilities.ShowWarningMessage("Clip art could not be loaded. " & ex.Message)
                Exit Sub
            Catch ex As IO.DirectoryNotFoundException
                Utilities.ShowWarningMessage("Clip art could not be loaded. " & ex.Message)
                Exit Sub
            Catch ex As IO.IOException
                Utilities.ShowWarningMessage("Clip art could not be loaded. " & ex.Message)
                Exit Sub
            Catch ex As UnauthorizedAccessException
                Utilities.ShowWarningMessage("Clip art could not be loaded. " & ex.Message)
                Exit Sub
            Catch ex As NotSupportedException
                Utilities.ShowWarningMessage("Clip art could not be loaded. " & ex.Message)
                Exit Sub
            End Try
            ' An empty folder and a folder with no matching extension both end with the same
            ' message.
            If fiList.Length = 0 Then
                Utilities.ShowInfoMessage(Me, "No images in folder.")
                Exit Sub
            End If
            ' Sorting with String.Compare, which is culture-sensitive and case-sensitive, fixes
            ' the order that both passes walk, so the list-view rows and the thumbnails added
            ' later stay in step.
            System.Array.Sort(Of System.IO.FileInfo)(fiList, AddressOf FileInfoComparison)
            ' Only checks that at least one file matches, stopping at the first match.
            For Each fi As IO.FileInfo In fiList
                If re.IsMatch(fi.Extension) Then
                    filesFound = True
                    Exit For
                End If
            Next
            If filesFound = False Then
                Utilities.ShowInfoMessage(Me, "No images in folder.")
                Exit Sub
            End If
            ' The list view shares FormWorkspace.ImageListPictureEditor, which this method clears
            ' and refills below, so the thumbnails are held outside this form and LoadClipart can
            ' point rows at them on a later opening.
            Me.ListViewClipart.LargeImageList = FormWorkspace.ImageListPictureEditor
            Dim newItem As ClipartItem
            Dim index As Integer = 0
            ' ClipartItems is emptied only here, after the folder checks, so a failed or empty
            ' scan leaves the previous shared list intact.
            ImageElementUtilities.ClipartItems.Clear()
            ' BeginUpdate holds repaints until EndUpdate, so adding many rows does not redraw the
            ' list once per row.
            Me.ListViewClipart.BeginUpdate()
            For Each my_file As IO.FileInfo In fiList
                If re.IsMatch(my_file.Extension) Then
                    newItem = New ClipartItem
                    newItem.FileName = System.IO.Path.GetFileName(my_file.Name)
                    newItem.FilePath = my_file.FullName
                    ' ImageIndex counts only matching files. With a.txt, b.png and c.jpg, the
                    ' items get 0 and 1. The thumbnail pass below must add images in exactly this
                    ' order for those indexes to point at the right pictures.
                    newItem.ImageIndex = index
                    index += 1
                    ImageElementUtilities.ClipartItems.Add(newItem)
                    Dim lvi As New ListViewItem
                    lvi.Text = newItem.FileName
                    ' The full path is kept in the row's Tag; ListViewClipArt_Click reads it back
                    ' to open the file.
                    lvi.Tag = newItem.FilePath
                    Me.ListViewClipart.Items.Add(lvi)
                End If
            Next
            Me.ListViewClipart.EndUpdate()
            Me.ListViewClipart.Refresh()
            ' We can get out early if no image files are found.
            If Me.ListViewClipart.Items.Count = 0 Then Exit Sub
            ' Let the user know things are happening.
            wt = New FormClipartWait
            ' Centres the wait form over this one: with this form at Left 100 and Width 900 and a
            ' wait form 300 wide, Left becomes 100 + (900 - 300) \ 2 = 400.
            wt.Left = Me.Left + (Me.Width - wt.Width) \ 2
            wt.Top = Me.Top + (Me.Height - wt.Height) \ 2
            wt.Show(Me)
            wt.Refresh()
            Utilities.PauseForEvents(200)
            ' The bar runs from 1 to the count of all files, matching or not, and steps once per
            ' thumbnail made.
            Me.ProgressBarClipartLoad.Minimum = 1
            Me.ProgressBarClipartLoad.Maximum = fiList.Length
            Me.ProgressBarClipartLoad.Value = 1
            Me.ProgressBarClipartLoad.Step = 1
            Dim image As Drawing.Image = Nothing
            Dim cloneImage As Drawing.Image = Nothing
            Dim thumbNailImage As Drawing.Image = Nothing
            Dim thumbnailImageList As New List(Of Image)
            Dim imageListIndex As Integer = 0
            Dim listViewIndex As Integer = 0
            ' The shared image list is emptied before the block loop refills it, so thumbnail
            ' positions restart at 0 to match the ImageIndex values set in the first pass.
            FormWorkspace.ImageListPictureEditor.Images.Clear()
            ' Now try to get all of the thumbnails.
            If startIndex + 100 < fiList.Length - 1 Then
                startIndex = startIndex + 100
            Else
                startIndex = fiList.Length - 1
            End If
            ' Each pass handles one block: its thumbnails are collected in thumbnailImageList and
            ' added to the shared image list in one AddRange call, then the list view is refreshed
            ' so the rows gain their pictures block by block.
            Do
                thumbnailImageList.Clear()
                For i = prePictureCount To startIndex
                    ' Non-image files advance i but add no thumbnail and do not move
                    ' listViewIndex, which keeps thumbnails aligned with the rows, since the rows
                    ' hold only matching files.
                    If re.IsMatch(fiList(i).Extension) Then
                        Try
                            ' Embedded colour management is off for thumbnails. A file that is
                            ' missing, cannot be decoded or is rejected by GDI+ is replaced by the
                            ' BadImage resource, so its row still gets a picture and the indexes
                            ' stay aligned.
                            image = Drawing.Image.FromFile(fiList(i).FullName, False)
                        Catch ex As ArgumentOutOfRangeException
                            image = My.Resources.BadImage
                        Catch ex As OutOfMemoryException
                            image = My.Resources.BadImage
                        Catch ex As IO.FileNotFoundException
                            image = My.Resources.BadImage
                        Catch ex As ExternalException
                            image = My.Resources.BadImage
                        End Try
                        If image IsNot Nothing Then
                            ' The clone feeds the thumbnail, and the loaded image is disposed
                            ' straight away, which releases the hold Image.FromFile keeps on the
                            ' file; the clone is disposed right after the thumbnail is made.
                            cloneImage = image.Clone
                            image.Dispose()
                        End If
                        ' GetThumbnailImage returns Nothing when GDI+ runs out of memory; the
                        ' BadImage resource is then used so the row still gets a picture.
                        thumbNailImage = GetThumbnailImage(cloneImage)
                        cloneImage.Dispose()
                        If thumbNailImage Is Nothing Then thumbNailImage = My.Resources.BadImage
                        If thumbNailImage IsNot Nothing Then
                            thumbnailImageList.Add(thumbNailImage)
                            Try
                                ' Gives the row at the current thumbnail count its picture; if no
                                ' such row exists, the ArgumentOutOfRangeException is ignored and
                                ' the scan carries on.
                                Me.ListViewClipart.Items(listViewIndex).ImageIndex = listViewIndex
                            Catch ex As ArgumentOutOfRangeException

                            End Try
                            imageListIndex += 1
                            listViewIndex += 1
                            Me.ProgressBarClipartLoad.PerformStep()
                        End If
                    End If
                Next
                imageListIndex = 0
                Try
                    ' The whole block is added at once; the listed exceptions are caught and
                    ' ignored, so the scan moves on to the next block.
                    FormWorkspace.ImageListPictureEditor.Images.AddRange(thumbnailImageList.ToArray)
                Catch ex As InvalidOperationException

                Catch ex As ArgumentNullException

                Catch ex As ArgumentException

                End Try
                ' A DialogResult of Cancel or OK on this form ends the scan between blocks,
                ' leaving the remaining files without thumbnails.
                If Me.DialogResult = Windows.Forms.DialogResult.Cancel _
                    Or Me.DialogResult = Windows.Forms.DialogResult.OK Then
                    Exit Do
                End If
                Me.ListViewClipart.Refresh()
                ' The next block starts just after the one finished; once the last index has been
                ' handled, the loop ends here.
                If startIndex + 1 < fiList.Length Then
                    prePictureCount = startIndex + 1
                Else
                    Exit Do
                End If
                ' Blocks advance 100 indexes at a time, and the last block is clipped to the final
                ' index, as in the first step above.
                If startIndex + 100 < fiList.Length - 1 Then
                    startIndex = startIndex + 100
                    Utilities.PauseForEvents(100)
                Else
                    startIndex = fiList.Length - 1
                End If
            Loop While i < fiList.Length
            fiList = Nothing
            thumbnailImageList.Clear()
            thumbnailImageList = Nothing
            ' Every Exit Sub above comes before the wait form is created, and Exit Do still leads
            ' here, so the wait form is closed whenever a scan reaches the thumbnail pass.
            wt.Close()
        Finally
            Windows.Forms.Cursor.Current = Cursors.Default
            ' Filling the bar, pausing and then setting it to 0 shows it full briefly before
            ' clearing, as Timer1_Tick does on its cached path.
            Me.ProgressBarClipartLoad.Value = Me.ProgressBarClipartLoad.Maximum
            Utilities.PauseForEvents(200)
            Me.ProgressBarClipartLoad.Value = 0
        End Try
    End Sub

    ''' <summary>
    ''' Comparison for Array.Sort: returns negative, zero or positive as fi1's name sorts before,
    ''' equal to or after fi2's, by String.Compare's rules.
    ''' </summary>
    Private Shared Function FileInfoComparison(ByVal fi1 As IO.FileInfo, ByVal fi2 As IO.FileInfo) As Integer
        Return String.Compare(fi1.Name, fi2.Name)
    End Function

    ''' <summary>
    ''' Returns a 64 x 64 thumbnail for the clip art list. It returns Nothing if GDI+ runs out of
    ''' memory, and then the caller uses a placeholder for that file.
    ''' </summary>
    Private Function GetThumbnailImage(ByVal originalImage As Image) As Image
        Dim thumbNailImage As Image = Nothing
        Dim scale As Double
        Dim width As Integer
        Dim height As Integer
        Dim originalImageWidth As Integer = originalImage.Width
        Dim originalImageHeight As Integer = originalImage.Height
        Dim maxWidth As Integer = 64
        Dim maxHeight As Integer = 64
        ' Taking the smaller ratio makes the longer side 64 and keeps the aspect ratio: 200 x 100
        ' gives Min(0.32, 0.64) = 0.32, so 64 x 32. Smaller images are enlarged the same way: 32 x
        ' 16 gives 2, so again 64 x 32.
        scale = Math.Min((maxWidth / originalImageWidth), (maxHeight / originalImageHeight))
        ' CType from Double to Integer rounds to the nearest whole number, with halves going to
        ' the even one, rather than truncating.
        width = CType(scale * originalImageWidth, Integer)
        height = CType(scale * originalImageHeight, Integer)
        Try
            ' An access violation inside GDI+ gives the BadImage resource, which is then drawn
            ' into the canvas like a real thumbnail. Running out of memory returns Nothing at once
            ' and skips the drawing below.
            thumbNailImage = originalImage.GetThumbnailImage(width, height, m_dummyCallBack, IntPtr.Zero)
        Catch ex As System.AccessViolationException
            thumbNailImage = My.Resources.BadImage
        Catch ex As OutOfMemoryException
            Return Nothing
        End Try
        Try
            Dim newBitmap As Drawing.Image = Nothing
            ' Every thumbnail is drawn on a new white 64 x 64 bitmap, so all entries in the image
            ' list share one size whatever the picture's shape.
            newBitmap = New Drawing.Bitmap(64, 64)
            m_myGraphics = Drawing.Graphics.FromImage(newBitmap)
            m_myGraphics.Clear(Drawing.Color.White)
            Dim xPos As Integer = 0
            Dim yPos As Integer = 0
            ' Ensure that image is centered in the bitmap.
            If thumbNailImage.Width < 64 Then
                ' A 64 x 32 thumbnail gets xPos 0 and yPos (64 - 32) \ 2 = 16, placing it in the
                ' middle band.
                xPos = (64 - thumbNailImage.Width) \ 2
            End If
            If thumbNailImage.Height < 64 Then
                yPos = (64 - thumbNailImage.Height) \ 2
            End If
            m_myGraphics.DrawImage(thumbNailImage, xPos, yPos, thumbNailImage.Width, thumbNailImage.Height)
            Return newBitmap
        Finally
            ' Disposes the graphics and the intermediate thumbnail whether or not drawing
            ' succeeded; only newBitmap, drawn from them, goes back to the caller.
            If m_myGraphics IsNot Nothing Then m_myGraphics.Dispose()
            If thumbNailImage IsNot Nothing Then thumbNailImage.Dispose()
        End Try
    End Function

    ''' <summary>
    ''' Adds list view rows from the shared ClipartItems list, giving each row the ImageIndex
    ''' recorded when its thumbnail was made, so no file is opened. It adds rows without clearing
    ''' the list view first.
    ''' </summary>
    Private Sub LoadClipart()
        ' Display existing clipart items without loading images or image thumbnails.
        Me.ListViewClipart.LargeImageList = FormWorkspace.ImageListPictureEditor
        Me.ListViewClipart.BeginUpdate()
        For Each clipArtItem As ClipartItem In ImageElementUtilities.ClipartItems
            Dim lvi As New ListViewItem
            lvi.Text = clipArtItem.FileName
            lvi.Tag = clipArtItem.FilePath
            lvi.ImageIndex = clipArtItem.ImageIndex
            Me.ListViewClipart.Items.Add(lvi)
        Next
        Me.ListViewClipart.EndUpdate()
        Me.ListViewClipart.Refresh()
    End Sub

    ''' <summary>
    ''' Opens the file whose path is in the first selected row's Tag, if that file still exists,
    ''' with a wait cursor while SelectImage loads it. The toolbar is updated afterwards either way.
    ''' </summary>
    Private Sub ListViewClipArt_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ListViewClipart.Click
        If Me.ListViewClipart.Items.Count > 0 AndAlso Me.ListViewClipart.SelectedItems.Count > 0 Then
            Dim selectedFilePath As String = Me.ListViewClipart.SelectedItems(0).Tag.ToString
            If System.IO.File.Exists(selectedFilePath) Then
                Windows.Forms.Cursor.Current = Cursors.WaitCursor
                Windows.Forms.Cursor.Show()
                SelectImage(selectedFilePath)
                Windows.Forms.Cursor.Current = Cursors.Default
            End If
        End If
        EnableDisableToolbarButtons()
    End Sub

    ''' <summary>
    ''' Loads a picture file into OriginalImage and shows a preview. An empty path or a missing file
    ''' shows the same warning and returns before anything changes. Any load failure yields the
    ''' BadImage resource instead of an error. The loaded image is copied with
    ''' ImageUtilities.CopyImage, and the temporary one is disposed in Finally. ModifiedImage is
    ''' always a separate object from OriginalImage, either scaled or cloned.
    ''' </summary>
    Private Sub SelectImage(ByVal imageFilePath As String)
        If imageFilePath = String.Empty Then
            Utilities.ShowWarningMessage(My.Resources.MessagePictureCannotBeOpened)
            Exit Sub
        End If
        If Not System.IO.File.Exists(imageFilePath) Then
            Utilities.ShowWarningMessage(My.Resources.MessagePictureCannotBeOpened)
            Exit Sub
        End If
        ' Open an image file.
        Dim ext As String = String.Empty
        Try
            ext = System.IO.Path.GetExtension(imageFilePath)
        Catch ex As ArgumentException
            Utilities.ShowWarningMessage(My.Resources.MessagePictureCannotBeOpened)
            Exit Sub
        End Try
        ' Create temporary image so that image file is released.
        Dim tempImage As Drawing.Image = Nothing
        Dim copyImage As Drawing.Image = Nothing
        Try
            ' Extensions that pass this test are loaded through GetMetaFileImageFromFile, which
            ' sizes them to 800 pixels on the longer side before the copy below.
            If ext.ToUpperInvariant = ".WMF" Or ext = ".EMF" Then
                ' Used here for WMF and EMF files.
                tempImage = GetMetaFileImageFromFile(imageFilePath)
            Else
                Try
                    tempImage = Drawing.Image.FromFile(imageFilePath, True)
                    ' useIcm is set to true to use embedded color management information.
                Catch ex As ArgumentOutOfRangeException
                    tempImage = My.Resources.BadImage
                Catch ex As OutOfMemoryException
                    tempImage = My.Resources.BadImage
                Catch ex As IO.FileNotFoundException
                    tempImage = My.Resources.BadImage
                Catch ex As ExternalException
                    tempImage = My.Resources.BadImage
                End Try
            End If
            copyImage = ImageUtilities.CopyImage(tempImage)
            Me.OriginalImage = copyImage
            ' Scale down if the imported picture is too large.
            If Me.OriginalImage.Width > m_defaultImageSize OrElse Me.OriginalImage.Height > m_defaultImageSize Then
                Me.ModifiedImage = ImageUtilities.ScaleImage(Me.OriginalImage, m_defaultImageSize, _
                                                          m_defaultImageSize, True)
            Else
                ' Need a copy of original image so that we can shrink and resize.
                Me.ModifiedImage = ImageUtilities.GetClonedImage(Me.OriginalImage)
            End If
            Me.PictureBoxPreview.Image = Me.ModifiedImage
        Finally
            If tempImage IsNot Nothing Then tempImage.Dispose()
        End Try
    End Sub
#End Region

#Region " Cut, Copy, Paste, Delete "

    ''' <summary>
    ''' Copies to the clipboard before deleting, because DeleteImage removes the image that the copy
    ''' reads.
    ''' </summary>
    Private Sub CutImage()
        If Me.PictureBoxPreview.Image IsNot Nothing Then
            CopyImageToClipboard()
            DeleteImage()
        End If
        EnableDisableToolbarButtons()
    End Sub

    ''' <summary>
    ''' Puts the displayed ModifiedImage, not OriginalImage, on the clipboard, so a cut or copy
    ''' carries the current size.
    ''' </summary>
    Private Sub CopyImageToClipboard()
        If Me.PictureBoxPreview.Image IsNot Nothing Then
            Clipboard.SetImage(Me.PictureBoxPreview.Image)
        End If
    End Sub

    ''' <summary>
    ''' Takes, in order of preference, the first file of a file drop if it is an image file, a
    ''' bitmap offered alongside an enhanced metafile, the enhanced metafile itself converted by
    ''' GetMetaFileImage, or a plain bitmap. The result becomes OriginalImage and is limited to
    ''' m_defaultImageSize as in SelectImage. If nothing usable is found, the current picture is
    ''' left as it is.
    ''' </summary>
    Private Sub PasteImage()
        Try
            Windows.Forms.Cursor.Current = Cursors.WaitCursor
            Dim iData As IDataObject = Clipboard.GetDataObject()
            Dim image As Image = Nothing
            If iData.GetDataPresent(DataFormats.FileDrop) Then
                ' The filename of the copied file is in the clipboard.
                Dim strClipFiles() As String = _
                    CType(iData.GetData(DataFormats.FileDrop), String())
                Dim clipFileName As String = strClipFiles(0)
                If ImageUtilities.IsAnImageFile(clipFileName) = True Then
                    image = Drawing.Image.FromFile(clipFileName)
                End If
            ElseIf iData.GetDataPresent(DataFormats.EnhancedMetafile) = True Then
                ' When a bitmap is offered along with the metafile, that bitmap is used and the
                ' metafile conversion is skipped.
                If Clipboard.ContainsImage Then
                    image = Clipboard.GetImage
                Else
                    image = GetMetaFileImage()
                End If
            ElseIf Clipboard.ContainsImage Then
                image = Clipboard.GetImage
            End If
            If image IsNot Nothing Then
                Me.OriginalImage = image
                If Me.OriginalImage.Width > m_defaultImageSize OrElse Me.OriginalImage.Height > m_defaultImageSize Then
                    Me.ModifiedImage = ImageUtilities.ScaleImage(Me.OriginalImage, m_defaultImageSize, _
                                                              m_defaultImageSize, True)
                Else
                    ' Need a copy of original image so that we can shrink and resize.
                    Me.ModifiedImage = ImageUtilities.GetClonedImage(Me.OriginalImage)
                End If
                Me.PictureBoxPreview.Image = Me.ModifiedImage
            End If
            EnableDisableToolbarButtons()
        Finally
            Windows.Forms.Cursor.Current = Cursors.Default
        End Try
    End Sub

    ''' <summary>
    ''' Reads a metafile handle for clipboard format 14 through NativeMethods and draws it at its
    ''' header bounds onto a white 32-bit bitmap. It then crops the surrounding white with
    ''' ImageUtilities.CropImageWhiteSpace and scales the result to a sixth of its cropped size. It
    ''' returns a clone of that final image, or Nothing when the clipboard cannot be opened or lacks
    ''' that format. All the intermediate images are disposed in Finally, so the caller owns only
    ''' the returned clone.
    ''' </summary>
    Private Function GetMetaFileImage() As Drawing.Image
        Dim tempImage As System.Drawing.Image = Nothing
        Dim myUIntPtr As IntPtr
        Dim imageHeight As Integer
        Dim imageWidth As Integer
        Dim metaFile As System.Drawing.Imaging.Metafile = Nothing
        Dim metaFileImage As Drawing.Bitmap = Nothing
        Dim revisedFile As System.Drawing.Image = Nothing
        Dim dummyImage As System.Drawing.Image = Nothing
        Try
            ' If we are successful copy the metafile
            ' to the bitmap. If not, return nothing.
            If NativeMethods.OpenClipboard(Me.Handle) Then
                ' Use the system clipboard.
                If NativeMethods.IsClipboardFormatAvailable(14) Then
                    ' Copy to a larger container.
                    myUIntPtr = NativeMethods.GetClipboardData(14)
                    ' Close the clipboard.
                    NativeMethods.CloseClipboard()
                    ' Get the metafile image.
                    Try
                        ' Passing False leaves the handle with the clipboard, so disposing
                        ' metaFile in the Finally block does not delete that handle.
                        metaFile = New System.Drawing.Imaging.Metafile(myUIntPtr, False)
                    Catch ex As ArgumentException
                        ' A handle that Metafile rejects ends the paste with a message; Return
                        ' inside Try still runs the Finally block.
                        Utilities.ShowInfoMessage(Me, "Cannot convert the current clipboard data to an image.")
                        Return Nothing
                    End Try
                    ' Use the header.
                    Dim metaFileHeader As System.Drawing.Imaging.MetafileHeader = metaFile.GetMetafileHeader
                    ' Source and target rectangles are both the header bounds, so the metafile is
                    ' drawn at 1:1 without stretching; the high-quality modes affect only how
                    ' edges are rendered.
                    Dim metafileSourceWidth As Integer = metaFileHeader.Bounds.Width
                    Dim metafileSourceHeight As Integer = metaFileHeader.Bounds.Height
                    imageWidth = metaFileHeader.Bounds.Width
                    imageHeight = metaFileHeader.Bounds.Height
                    metaFileImage = New Drawing.Bitmap(imageWidth, imageHeight, Drawing.Imaging.PixelFormat.Format32bppRgb)
                    Dim g As System.Drawing.Graphics = System.Drawing.Graphics.FromImage(metaFileImage)
                    ' Clearing to white first gives uncovered areas a white background, which
                    ' CropImageWhiteSpace then trims.
                    g.Clear(System.Drawing.Color.White)
                    Dim metaFileCopyRect As New Rectangle(0, 0, metafileSourceWidth, metafileSourceHeight)
                    Dim targetCopyRect As New Rectangle(0, 0, imageWidth, imageHeight)
                    g.CompositingQuality = Drawing.Drawing2D.CompositingQuality.HighQuality
                    g.SmoothingMode = Drawing.Drawing2D.SmoothingMode.HighQuality
                    g.InterpolationMode = Drawing.Drawing2D.InterpolationMode.HighQualityBicubic
                    g.DrawImage(metaFile, targetCopyRect, metaFileCopyRect, Drawing.GraphicsUnit.Pixel)
                    g.Dispose()
                    ' SetResolution changes only the DPI stored with the bitmap, not its pixel
                    ' size.
                    metaFileImage.SetResolution(1200, 1200)
                    ' Remove extraneous white and scale using bicubic interpolation and anti-aliasing.
                    revisedFile = ImageUtilities.CropImageWhiteSpace(metaFileImage)
                    ' Integer division by 6: a cropped 1200 x 900 image is scaled to 200 x 150,
                    ' with False as ScaleImage's last argument, the slot EditSize fills with its
                    ' aspect-ratio check box.
                    dummyImage = ImageUtilities.ScaleImage(revisedFile, revisedFile.Size.Width \ 6, revisedFile.Size.Height \ 6, False)
                End If
            End If
            ' The clone is what the caller receives, because dummyImage itself is disposed in
            ' Finally below.
            If dummyImage IsNot Nothing Then tempImage = dummyImage.Clone
        Finally
            If metaFile IsNot Nothing Then metaFile.Dispose()
            If metaFileImage IsNot Nothing Then metaFileImage.Dispose()
            If dummyImage IsNot Nothing Then dummyImage.Dispose()
            If revisedFile IsNot Nothing Then revisedFile.Dispose()
        End Try
        Return tempImage
    End Function

    ''' <summary>
    ''' Loads a metafile from disk and returns a thumbnail whose longer side is 800 pixels, keeping
    ''' the aspect ratio. For example, 2000 x 1000 gives scale 0.4, so 800 x 400, and 400 x 200
    ''' gives 2, so smaller files are enlarged to 800 x 400 too. Any load or thumbnail failure
    ''' returns the BadImage resource. The loaded original is disposed in Finally, so only the
    ''' thumbnail leaves this method.
    ''' </summary>
    Private Function GetMetaFileImageFromFile(ByVal filePath As String) As Drawing.Image
        Dim dummyImage As Drawing.Image = Nothing
        Dim scale As Double
        Dim width As Integer
        Dim height As Integer
        Dim originalImage As Drawing.Image = Nothing
        Try
            originalImage = Drawing.Image.FromFile(filePath, True)
            ' useIcm is set to true to use embedded color management information.
        Catch ex As ArgumentOutOfRangeException
            Return My.Resources.BadImage
        Catch ex As OutOfMemoryException
            Return My.Resources.BadImage
        Catch ex As IO.FileNotFoundException
            Return My.Resources.BadImage
        Catch ex As ExternalException
            Return My.Resources.BadImage
        End Try
        ' Now shrink this image.
        Dim originalImageWidth As Integer = originalImage.Width
        Dim originalImageHeight As Integer = originalImage.Height
        Dim maxWidth As Integer = 800
        Dim maxHeight As Integer = 800
        scale = Math.Min((maxWidth / originalImageWidth), (maxHeight / originalImageHeight))
        width = CType(scale * originalImageWidth, Integer)
        height = CType(scale * originalImageHeight, Integer)
        Try
            dummyImage = originalImage.GetThumbnailImage(width, height, m_dummyCallBack, IntPtr.Zero)
        Catch ex As AccessViolationException
            Return My.Resources.BadImage
        Catch ex As OutOfMemoryException
            Return My.Resources.BadImage
        Finally
            originalImage.Dispose()
        End Try
        Return dummyImage
    End Function

    ''' <summary>
    ''' Clears the preview and both stored images, then updates the toolbar so every button that
    ''' needs a picture is disabled.
    ''' </summary>
    Private Sub DeleteImage()
        Me.PictureBoxPreview.Image = Nothing
        Me.OriginalImage = Nothing
        Me.ModifiedImage = Nothing
        EnableDisableToolbarButtons()
    End Sub
#End Region

#Region " Scale "

    ''' <summary>
    ''' Shrinks the preview by 10% of its current size while either side is over 10, the same rule
    ''' EnableDisableToolbarButtons uses for the Decrease button. Each step scales from
    ''' OriginalImage, not from the last result. For example, 500 x 300 becomes 450 x 270. CInt
    ''' rounds halves to even, so a side of 25 loses 2, not 3.
    ''' </summary>
    Private Sub DecreaseSize()
        If Me.PictureBoxPreview.Image IsNot Nothing Then
            If Me.PictureBoxPreview.Image.Width > 10 Or Me.PictureBoxPreview.Image.Height > 10 Then
                ' Decrease by 10%.
                Dim newX As Integer = Me.PictureBoxPreview.Image.Width - CInt(Me.PictureBoxPreview.Image.Width * 0.1)
                Dim newY As Integer = Me.PictureBoxPreview.Image.Height - CInt(Me.PictureBoxPreview.Image.Height * 0.1)
                Dim newBitmap As Drawing.Bitmap = ImageUtilities.ScaleImage(Me.OriginalImage, newX, newY, False)
                Me.PictureBoxPreview.Image = newBitmap
                Me.ModifiedImage = newBitmap
            End If
            EnableDisableToolbarButtons()
        End If
    End Sub

    ''' <summary>
    ''' Grows the preview by 10% of its current size, scaling from OriginalImage without keeping the
    ''' aspect ratio: 500 x 300 becomes 550 x 330.
    ''' </summary>
    Private Sub IncreaseSize()
        If Me.PictureBoxPreview.Image IsNot Nothing Then
            If Me.PictureBoxPreview.Image.Width < 800 Or Me.PictureBoxPreview.Image.Height < 800 Then
                ' Increase by 10%.
                Dim newX As Integer = Me.PictureBoxPreview.Image.Width + CInt(Me.PictureBoxPreview.Image.Width * 0.1)
                Dim newY As Integer = Me.PictureBoxPreview.Image.Height + CInt(Me.PictureBoxPreview.Image.Height * 0.1)
                Dim newBitmap As Drawing.Bitmap = ImageUtilities.ScaleImage(Me.OriginalImage, newX, newY, False)
                Me.PictureBoxPreview.Image = newBitmap
                Me.ModifiedImage = newBitmap
            End If
            EnableDisableToolbarButtons()
        End If
    End Sub

    ''' <summary>
    ''' Opens FormImageResize preset to the preview's size. Each spinner's Minimum is lowered first
    ''' when the picture is smaller, because setting a NumericUpDown Value below its Minimum throws.
    ''' On OK, it rescales OriginalImage to the chosen size, keeping the aspect ratio if the check
    ''' box is ticked. The dialog is disposed at the end whether or not a picture was present.
    ''' </summary>
    Private Sub EditSize()
        Dim frmImageResize As New FormImageResize
        If Me.PictureBoxPreview.Image IsNot Nothing Then
            If Me.PictureBoxPreview.Image.Size.Width < frmImageResize.NumericUpDownWidth.Minimum Then
                frmImageResize.NumericUpDownWidth.Minimum = Me.PictureBoxPreview.Image.Size.Width
            End If
            If Me.PictureBoxPreview.Image.Size.Height < frmImageResize.NumericUpDownHeight.Minimum Then
                frmImageResize.NumericUpDownHeight.Minimum = Me.PictureBoxPreview.Image.Size.Height
            End If
            frmImageResize.NumericUpDownWidth.Value = Me.PictureBoxPreview.Image.Size.Width
            frmImageResize.NumericUpDownHeight.Value = Me.PictureBoxPreview.Image.Size.Height
            If frmImageResize.ShowDialog() = Windows.Forms.DialogResult.OK Then
                Dim imageWidth As Integer = Convert.ToInt32(frmImageResize.NumericUpDownWidth.Value)
                Dim imageHeight As Integer = Convert.ToInt32(frmImageResize.NumericUpDownHeight.Value)
                Dim maintainAspectRatio As Boolean = frmImageResize.CheckBoxMaintainRatio.Checked
                ' Use the original image for full resolution resizing.
                Dim newBitmap As Drawing.Bitmap = ImageUtilities.ScaleImage(Me.OriginalImage, _
                                               imageWidth, imageHeight, _
                                               maintainAspectRatio)
                Me.PictureBoxPreview.Image = newBitmap
                Me.ModifiedImage = newBitmap
                EnableDisableToolbarButtons()
            End If
        Else
            Utilities.ShowInfoMessage(Me, "No image is available to edit.")
        End If
        frmImageResize.Dispose()
    End Sub

    ''' <summary>
    ''' Updates the size label from the preview's image each time the preview repaints, so other
    ''' code need not keep the label in step.
    ''' </summary>
    Private Sub PictureBoxPreview_Paint(ByVal sender As System.Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles PictureBoxPreview.Paint
        If Me.PictureBoxPreview.Image IsNot Nothing Then
            Me.LabelImageSize.Text = "Image size: width " & Me.PictureBoxPreview.Image.Size.Width _
                & ", height " & Me.PictureBoxPreview.Image.Size.Height
        Else
            Me.LabelImageSize.Text = "Image size: width 0, height 0"
        End If
    End Sub

#End Region

#Region " Ribbon Bar "

    Private Sub ButtonItemOpen_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonItemOpen.Click
        OpenClipartFolder()
    End Sub

    Private Sub ButtonItemRefresh_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonItemRefresh.Click
        GetNewClipartWithThumbnails()
    End Sub

    ''' <summary>
    ''' Cut, Copy, Paste and Delete each share one handler between the toolbar button and its
    ''' context-menu item, so both run the same code.
    ''' </summary>
    Private Sub ButtonItemCut_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonItemCut.Click, _
    ContextMenuItemCut.Click
        CutImage()
    End Sub

    Private Sub ButtonItemCopy_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonItemCopy.Click, _
    ContextMenuItemCopy.Click
        CopyImageToClipboard()
    End Sub

    Private Sub ButtonItemPaste_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonItemPaste.Click, _
    ContextMenuItemPaste.Click
        PasteImage()
    End Sub

    Private Sub ButtonItemDelete_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonItemDelete.Click, _
    ContextMenuItemDelete.Click
        DeleteImage()
    End Sub

    Private Sub ButtonItemEditSize_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonItemEditSize.Click
        EditSize()
    End Sub

    Private Sub ButtonItemIncreaseSize_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonItemIncreaseSize.Click
        IncreaseSize()
    End Sub

    Private Sub ButtonItemDecreaseSize_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonItemDecreaseSize.Click
        DecreaseSize()
    End Sub

    ''' <summary>
    ''' Sets the buttons from two sources: the preview image decides Delete, Cut, Copy and the two
    ''' size buttons, and the clipboard decides Paste. Decrease is enabled while either side exceeds
    ''' 10, and Increase only while both are under 800, so a 900 x 50 picture enables Decrease but
    ''' not Increase. Open, Refresh, Edit Size, Default Size and Help are not changed here.
    ''' </summary>
    Private Sub EnableDisableToolbarButtons()
        If Me.PictureBoxPreview.Image Is Nothing Then
            ' Disable all but Open/Refresh and Paste buttons
            ButtonItemDelete.Enabled = False
            ButtonItemCut.Enabled = False
            ButtonItemCopy.Enabled = False
            ContextMenuItemCopy.Enabled = False
            ContextMenuItemCut.Enabled = False
            ContextMenuItemDelete.Enabled = False
            ButtonItemIncreaseSize.Enabled = False
            ButtonItemDecreaseSize.Enabled = False
        Else
            ButtonItemDelete.Enabled = True
            ButtonItemCut.Enabled = True
            ButtonItemCopy.Enabled = True
            ContextMenuItemCopy.Enabled = True
            ContextMenuItemCut.Enabled = True
            ContextMenuItemDelete.Enabled = True
            If Me.PictureBoxPreview.Image.Height > 10 Or Me.PictureBoxPreview.Image.Width > 10 Then
                ButtonItemDecreaseSize.Enabled = True
            Else
                ButtonItemDecreaseSize.Enabled = False
            End If
            If Me.PictureBoxPreview.Image.Height < 800 And Me.PictureBoxPreview.Image.Width < 800 Then
                ButtonItemIncreaseSize.Enabled = True
            Else
                ButtonItemIncreaseSize.Enabled = False
            End If
        End If
        Dim iData As IDataObject = If(Clipboard.GetDataObject(), New DataObject()) ' Nothing when the clipboard is empty under Mono
        ' This check sees a copied image file as well as a metafile or bitmap on the clipboard.
        If iData.GetDataPresent(DataFormats.FileDrop) Then
            Dim strClipFiles() As String = CType(iData.GetData(DataFormats.FileDrop), String())
            ' Only the first dropped file decides Paste, the same file PasteImage would load.
            ButtonItemPaste.Enabled = ImageUtilities.IsAnImageFile(strClipFiles(0))
            ContextMenuItemPaste.Enabled = ButtonItemPaste.Enabled
        ElseIf iData.GetDataPresent(DataFormats.EnhancedMetafile) = True OrElse Clipboard.ContainsImage Then
            ButtonItemPaste.Enabled = True
            ContextMenuItemPaste.Enabled = True
        Else
            ButtonItemPaste.Enabled = False
            ContextMenuItemPaste.Enabled = False
        End If
    End Sub
    Private Sub ButtonItemHelp_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonItemHelp.Click
        ' The help file path is the application folder joined with FormWorkspace.HelpFile, opened
        ' at the picture_editor topic.
        Help.ShowHelp(Me, Application.StartupPath & FormWorkspace.HelpFile, HelpNavigator.Topic, "/picture_editor.htm")
    End Sub

    ''' <summary>
    ''' Lets the user change the import size limit, ignoring a zero from the dialog. The new limit
    ''' is kept for this form and in AppSettings, and it applies only to later opens and pastes; the
    ''' picture already shown is not rescaled.
    ''' </summary>
    Private Sub ButtonItemDefaultSize_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ButtonItemDefaultSize.Click
        Using frm As New FormDefaultImageSize
            frm.NumericUpDefaultSize.Value = FormWorkspace.AppSettings.DefaultImageImportSize
            If frm.ShowDialog = Windows.Forms.DialogResult.OK Then
                ' Since the user has set the default image size and we are using it the AppSettings might as well save it.
                If frm.NumericUpDefaultSize.Value <> 0 Then
                    m_defaultImageSize = CInt(frm.NumericUpDefaultSize.Value)
                    FormWorkspace.AppSettings.DefaultImageImportSize = CInt(frm.NumericUpDefaultSize.Value)
                End If
            End If
        End Using
    End Sub
#End Region

End Class
