Imports System.ComponentModel
Imports System.Drawing.Printing

Partial Public Class UDocument
    Inherits UserControl

#Region "Drawing"

    Private Sub DrawPage(ByVal pageIndex As Integer)

        ' Zoom is a percentage. 150 gives 1.5, so an 850-wide page draws 1275 pixels wide.
        Dim newZoom As Single = CSng(Zoom * 0.01)

        ' The bitmap and its Graphics are created only once. Later calls reuse them at the first
        ' size, so a zoom or paper change must go through DrawPageWithResize.
        If PictureBoxDocument.Image Is Nothing Then

            Dim bmpSize As New Size
            bmpSize.Width = CInt(DocumentPages.PageWidth * newZoom)
            bmpSize.Height = CInt(DocumentPages.PageHeight * newZoom)
            'This section fixes problem if someone uses and Imperial choice which results with errors
            Try
                ' Bitmap throws ArgumentException for a zero or too large size. The fallback keeps
                ' the 8.5 by 11 proportion at 425 by 550 pixels.
                PictureBoxDocument.Image = New System.Drawing.Bitmap(bmpSize.Width, bmpSize.Height)
            Catch ex As System.ArgumentException
                '8.5 and 11
                bmpSize.Width = 425
                bmpSize.Height = 550
                PictureBoxDocument.Image = New System.Drawing.Bitmap(bmpSize.Width, bmpSize.Height)
            End Try
            PictureBoxDocument.Size = bmpSize
            m_myGraphics = System.Drawing.Graphics.FromImage(PictureBoxDocument.Image)

        End If

        ' The bitmap is reused, so clearing stops the previous page showing through.
        m_myGraphics.Clear(System.Drawing.Color.White)

        DocumentPages.Pages(pageIndex).Draw(m_myGraphics, 0, 0, newZoom, m_answerKey, False)
        If OpeningSavedDocument Then
            DrawInitialActiveElementSurround(m_myGraphics, newZoom, pageIndex)
        Else
            DrawActiveElementSurround(m_myGraphics, newZoom, pageIndex)
        End If

        PictureBoxDocument.Show()
        ' The image was changed in place, so the control is repainted at once.
        PictureBoxDocument.Refresh()

        ' Only DrawPage updates navigation; the resize path leaves it to the caller.
        UpdateNavigationState()

    End Sub

    ''' <summary>
    ''' Always builds a new bitmap at the current zoom and paper size, replacing the shown image and
    ''' m_myGraphics.
    ''' </summary>
    Private Sub DrawPageWithResize(ByVal pageNumber As Integer)

        Dim newZoom As Single = CSng(Zoom * 0.01)
        Dim newHeight As Integer = CInt(DocumentPages.PageHeight * newZoom)
        Dim newWidth As Integer = CInt(DocumentPages.PageWidth * newZoom)

        Dim bmpSize As New Size
        bmpSize.Width = newWidth
        bmpSize.Height = newHeight

        Dim oldImage As System.Drawing.Image = PictureBoxDocument.Image
        Dim oldGraphics As System.Drawing.Graphics = m_myGraphics

        Try
            PictureBoxDocument.Image = New System.Drawing.Bitmap(bmpSize.Width, bmpSize.Height)
        Catch ex As System.ArgumentException
            '8.5 and 11
            bmpSize.Width = 425
            bmpSize.Height = 550
            PictureBoxDocument.Image = New System.Drawing.Bitmap(bmpSize.Width, bmpSize.Height)
        End Try

        PictureBoxDocument.Size = bmpSize

        m_myGraphics = System.Drawing.Graphics.FromImage(PictureBoxDocument.Image)

        If oldGraphics IsNot Nothing Then oldGraphics.Dispose()
        If oldImage IsNot Nothing Then oldImage.Dispose()

        m_myGraphics.Clear(System.Drawing.Color.White)

        'The document drawing process
        DocumentPages.Pages(pageNumber).Draw(m_myGraphics, 0, 0, newZoom, m_answerKey, False)
        If OpeningSavedDocument Then
            DrawInitialActiveElementSurround(m_myGraphics, newZoom, pageNumber)
        Else
            DrawActiveElementSurround(m_myGraphics, newZoom, pageNumber)
        End If

        PictureBoxDocument.Show()
        PictureBoxDocument.Refresh()

    End Sub

#End Region

#Region "Printing Methods"

    Public Sub SetPrinterAndPageSettings()

        ' Starts from the workspace's current printer settings, so any earlier printer change on
        ' this document is replaced.
        MyPrintDocument.PrinterSettings = CType(Utilities.DeepClone(FormWorkspace.CurrentPrinterSettings), PrinterSettings)

        'Some file include an invalid papername so we default to the MyPrinSetting.System default value
        If DocumentPages.PrintSettings.PaperName.Trim() <> String.Empty Then
            'This bit of manipulation tests the specified custom paper size
            Dim papersizefound As Boolean
            Dim realPageSizeSame As Boolean
            Try
                For Each item As PaperSize In MyPrintDocument.PrinterSettings.PaperSizes
                    ' Matching is by the PaperKind enum name, such as "Letter" or "A4", not by the
                    ' printer's display name. A custom paper has Kind Custom, so its stored name
                    ' never matches and it falls through to the custom size below.
                    If item.Kind.ToString() = DocumentPages.PrintSettings.PaperName.Trim() Then
                        MyPrintDocument.DefaultPageSettings.PaperSize = item
                        papersizefound = True
                        ' Both sides are in hundredths of an inch. When the printer's paper of
                        ' that kind has other dimensions, the flag is set and the paper is
                        ' replaced below by one with the document's own size, so the page is not
                        ' scaled.
                        If item.Width = DocumentPages.PrintSettings.PaperWidth And item.Height = DocumentPages.PrintSettings.PaperHeight Then
                            'Real value is same as RMS value do not set just use it
                            'if this is false then need to change it to avoid scaling of the imported document
                        Else
                            'Real value default is different than the rms can change it
                            'need to over ride it to avoid the scaling
                            realPageSizeSame = True
                        End If
                        Exit For
                    End If
                Next
            Catch e As Printing.InvalidPrinterException
            Catch ex As AccessViolationException
            End Try

            If papersizefound = False Then
                ' PaperSize takes a name, then width and height in hundredths of an inch.
                Dim paperSize As New PaperSize(DocumentPages.PrintSettings.PaperName, DocumentPages.PrintSettings.PaperWidth, DocumentPages.PrintSettings.PaperHeight)
                MyPrintDocument.DefaultPageSettings.PaperSize = paperSize
            End If

            If realPageSizeSame = True Then
                Dim paperSize As New PaperSize(DocumentPages.PrintSettings.PaperName, DocumentPages.PrintSettings.PaperWidth, DocumentPages.PrintSettings.PaperHeight)
                MyPrintDocument.DefaultPageSettings.PaperSize = paperSize
            End If

            ' Margins are in hundredths of an inch; 100 is one inch.
            MyPrintDocument.DefaultPageSettings.Landscape = DocumentPages.PrintSettings.Landscape
            MyPrintDocument.DefaultPageSettings.Margins.Left = DocumentPages.PrintSettings.MarginsLeft
            MyPrintDocument.DefaultPageSettings.Margins.Top = DocumentPages.PrintSettings.MarginsTop
            MyPrintDocument.DefaultPageSettings.Margins.Right = DocumentPages.PrintSettings.MarginsRight
            MyPrintDocument.DefaultPageSettings.Margins.Bottom = DocumentPages.PrintSettings.MarginsBottom

        Else
            'Printers are not installed
            'Create a custom Paper Size by passing in required information.
            If Not PrintUtilities.PrinterInstalled() Then
                ' Named "Letter", but its size comes from the stored document dimensions, not from
                ' the Letter standard.
                Dim letterPaper As New PaperSize("Letter", DocumentPages.PrintSettings.PaperWidth, DocumentPages.PrintSettings.PaperHeight)
                'Assign it to the default PaperSize for the Document.
                MyPrintDocument.DefaultPageSettings.PaperSize = letterPaper
            End If
        End If

        'Set the dimensions of the documentpages class
        Dim paperWidth, paperHeight As Integer
        ' Reading the paper size can throw when the printer is unavailable. Each dimension then
        ' falls back to the stored document value.
        Try
            paperWidth = MyPrintDocument.DefaultPageSettings.PaperSize.Width
        Catch ex As AccessViolationException
            paperWidth = DocumentPages.PrintSettings.PaperWidth
        Catch e As Printing.InvalidPrinterException
            paperWidth = DocumentPages.PrintSettings.PaperWidth
        End Try
        Try
            paperHeight = MyPrintDocument.DefaultPageSettings.PaperSize.Height
        Catch ex As AccessViolationException
            paperHeight = DocumentPages.PrintSettings.PaperHeight
        Catch e As Printing.InvalidPrinterException
            paperHeight = DocumentPages.PrintSettings.PaperHeight
        End Try
        DocumentPages.SetPageDimensions(MyPrintDocument.DefaultPageSettings.Landscape, _
                                        paperWidth, _
                                        paperHeight)

    End Sub

    Public Function PageSetup() As DialogResult

        If Not PrintUtilities.PrinterInstalled() Then
            Utilities.ShowWarningMessage("Printer cannot be located.")
            Return Windows.Forms.DialogResult.Cancel
        End If

        If Not PrintUtilities.IsValidPrinter(MyPrintDocument.PrinterSettings.PrinterName()) Then
            Utilities.ShowWarningMessage("Printer cannot be accessed.")
            Return Windows.Forms.DialogResult.Cancel
        End If

        Using PageSetupDialog As New PageSetupDialog()

            'Set the Document property to a PrintDocument for which the PageSettings values are to applied to.
            PageSetupDialog.Document = MyPrintDocument

            ' In metric regions the margins are scaled from thousandths of an inch to hundredths
            ' of a millimetre before the dialog opens, so 100 (one inch) becomes 254. On OK the
            ' dialog's values are kept as returned. Only on cancel is the scaling undone, 254 back
            ' to 100.
            If System.Globalization.RegionInfo.CurrentRegion.IsMetric = True Then
                'Convert the units back to 1/100ths of an inch.
                PageSetupDialog.PageSettings.Margins = PrinterUnitConvert.Convert(PageSetupDialog.PageSettings.Margins, _
                        PrinterUnit.ThousandthsOfAnInch, PrinterUnit.HundredthsOfAMillimeter)
            End If

            Try

                ' ShowDialog can throw InvalidPrinterException, which is reported below as a
                ' cancel.
                If PageSetupDialog.ShowDialog(FormWorkspace) = Windows.Forms.DialogResult.OK Then

                    'Get current printersettings.rawkind, in case it is a global setting
                    Dim currentPagePaperSizeKind As Integer = PageSetupDialog.PrinterSettings.DefaultPageSettings.PaperSize.RawKind
                    Dim currentPagePaperName As String = PageSetupDialog.PrinterSettings.DefaultPageSettings.PaperSize.Kind.ToString()

                    UpdateAfterPagePrinterChange()

                    Return DialogResult.OK

                Else

                    ' Undoes the pre-dialog scaling so a cancelled dialog leaves the margins as
                    ' they were.
                    If System.Globalization.RegionInfo.CurrentRegion.IsMetric = True Then
                        'Convert to 1/100ths of an inch without changing the PrinterUnit value of Display.
                        PageSetupDialog.PageSettings.Margins = PrinterUnitConvert.Convert(PageSetupDialog.PageSettings.Margins, _
                                PrinterUnit.HundredthsOfAMillimeter, PrinterUnit.ThousandthsOfAnInch)
                    End If

                    Return Windows.Forms.DialogResult.Cancel


                End If
            Catch ex As Printing.InvalidPrinterException
                Utilities.ShowWarningMessage("Printer is invalid or not installed. At least one valid printer must be installed to access the page setup.")
                Return Windows.Forms.DialogResult.Cancel
            End Try

        End Using

    End Function

    Private Sub UpdateAfterPagePrinterChange()

        ' Order matters here: the settings are stored, then the document is rebuilt with them,
        ' then the page index is checked against the new page count before redrawing.
        UpdatePageSettings()

        'Rebuild the document
        BuildDocument()

        'reset the current page;   document must always have at least one page
        If CurrentPageIndex > DocumentPages.Pages.Count - 1 Then
            CurrentPageIndex = 0
        End If

        DrawPageWithResize(CurrentPageIndex)

    End Sub

    Private Sub UpdatePageSettings()

        ' Each group has its own Try, so one failing read does not skip the others. On failure the
        ' stored value is left unchanged.
        Try
            DocumentPages.PrintSettings.Landscape = MyPrintDocument.DefaultPageSettings.Landscape
        Catch e As Win32Exception
        End Try

        Try
            DocumentPages.PrintSettings.MarginsLeft = MyPrintDocument.DefaultPageSettings.Margins.Left
            DocumentPages.PrintSettings.MarginsTop = MyPrintDocument.DefaultPageSettings.Margins.Top
            DocumentPages.PrintSettings.MarginsRight = MyPrintDocument.DefaultPageSettings.Margins.Right
            DocumentPages.PrintSettings.MarginsBottom = MyPrintDocument.DefaultPageSettings.Margins.Bottom
        Catch ex As Win32Exception
        End Try

        Try
            DocumentPages.PrintSettings.PaperHeight = MyPrintDocument.DefaultPageSettings.PaperSize.Height
            DocumentPages.PrintSettings.PaperWidth = MyPrintDocument.DefaultPageSettings.PaperSize.Width
        Catch ex As Win32Exception
        End Try

        Try
            DocumentPages.PrintSettings.PaperName = MyPrintDocument.DefaultPageSettings.PaperSize.PaperName
        Catch ex As Win32Exception
        End Try

        Try
            DocumentPages.PrintSettings.PrinterName = MyPrintDocument.DefaultPageSettings.PrinterSettings.PrinterName
        Catch ex As Win32Exception
        End Try

        Try
            DocumentPages.PrintSettings.BoundsHeight = MyPrintDocument.DefaultPageSettings.Bounds.Height
            DocumentPages.PrintSettings.BoundsWidth = MyPrintDocument.DefaultPageSettings.Bounds.Width
        Catch e As Printing.InvalidPrinterException
            ' Without a reachable printer the printable bounds are taken as the whole paper.
            DocumentPages.PrintSettings.BoundsHeight = DocumentPages.PrintSettings.PaperHeight
            DocumentPages.PrintSettings.BoundsWidth = DocumentPages.PrintSettings.PaperWidth
        Catch ex As Win32Exception
            'Printers not installed
            DocumentPages.PrintSettings.BoundsHeight = DocumentPages.PrintSettings.PaperHeight
            DocumentPages.PrintSettings.BoundsWidth = DocumentPages.PrintSettings.PaperWidth
        End Try

        'Added to insure the documentpages class has all the new print information - landscape, paperheight, paperwidth
        DocumentPages.SetPageDimensions(MyPrintDocument.DefaultPageSettings.Landscape, _
                    MyPrintDocument.DefaultPageSettings.PaperSize.Width, _
                    MyPrintDocument.DefaultPageSettings.PaperSize.Height)

        SetGobalPrintProperties()
    End Sub

    Private Sub SetGobalPrintProperties()
        'Refresh the global printer values
        FormWorkspace.CurrentPrinterSettings = CType(Utilities.DeepClone(Me.MyPrintDocument.PrinterSettings), PrinterSettings)

        'update global acceptable printersetting variables (includes all but "copies" and "collate")
        FormWorkspace.AppSettings.PrintSettings.Landscape = DocumentPages.PrintSettings.Landscape
        FormWorkspace.AppSettings.PrintSettings.MarginsLeft = DocumentPages.PrintSettings.MarginsLeft
        FormWorkspace.AppSettings.PrintSettings.MarginsTop = DocumentPages.PrintSettings.MarginsTop
        FormWorkspace.AppSettings.PrintSettings.MarginsRight = DocumentPages.PrintSettings.MarginsRight
        FormWorkspace.AppSettings.PrintSettings.MarginsBottom = DocumentPages.PrintSettings.MarginsBottom
        FormWorkspace.AppSettings.PrintSettings.PaperHeight = DocumentPages.PrintSettings.PaperHeight
        FormWorkspace.AppSettings.PrintSettings.PaperWidth = DocumentPages.PrintSettings.PaperWidth
        FormWorkspace.AppSettings.PrintSettings.PaperName = DocumentPages.PrintSettings.PaperName
        FormWorkspace.AppSettings.PrintSettings.PrinterName = DocumentPages.PrintSettings.PrinterName
        FormWorkspace.AppSettings.PrintSettings.BoundsHeight = DocumentPages.PrintSettings.BoundsHeight
        FormWorkspace.AppSettings.PrintSettings.BoundsWidth = DocumentPages.PrintSettings.BoundsWidth
        FormWorkspace.AppSettings.PrintSettings.PaperSourceName = DocumentPages.PrintSettings.PaperSourceName
    End Sub

    Private Sub LoadGlobalPrintProperties()
        'Global values override Local print setting values
        If FormWorkspace.AppSettings.GlobalPrintSettingsActive Then
            'MyPrintDocument.PrinterSettings
            DocumentPages.PrintSettings.PrinterName = FormWorkspace.AppSettings.PrintSettings.PrinterName
            DocumentPages.PrintSettings.PaperName = FormWorkspace.AppSettings.PrintSettings.PaperName
            DocumentPages.PrintSettings.PaperSourceName = FormWorkspace.AppSettings.PrintSettings.PaperSourceName
            DocumentPages.PrintSettings.PaperWidth = FormWorkspace.AppSettings.PrintSettings.PaperWidth
            DocumentPages.PrintSettings.PaperHeight = FormWorkspace.AppSettings.PrintSettings.PaperHeight
            DocumentPages.PrintSettings.BoundsWidth = FormWorkspace.AppSettings.PrintSettings.BoundsWidth
            DocumentPages.PrintSettings.BoundsHeight = FormWorkspace.AppSettings.PrintSettings.BoundsHeight

            'MyPrintDocument.DefaultPageSettings
            DocumentPages.PrintSettings.Landscape = FormWorkspace.AppSettings.PrintSettings.Landscape
            DocumentPages.PrintSettings.MarginsLeft = FormWorkspace.AppSettings.PrintSettings.MarginsLeft
            DocumentPages.PrintSettings.MarginsTop = FormWorkspace.AppSettings.PrintSettings.MarginsTop
            DocumentPages.PrintSettings.MarginsRight = FormWorkspace.AppSettings.PrintSettings.MarginsRight
            DocumentPages.PrintSettings.MarginsBottom = FormWorkspace.AppSettings.PrintSettings.MarginsBottom
        Else
            'save the print setting values within the acceptable printersetting variables (includes all but "copies" and "collate")
            FormWorkspace.AppSettings.PrintSettings.PrinterName = DocumentPages.PrintSettings.PrinterName
            FormWorkspace.AppSettings.PrintSettings.PaperName = DocumentPages.PrintSettings.PaperName
            FormWorkspace.AppSettings.PrintSettings.PaperSourceName = DocumentPages.PrintSettings.PaperSourceName
            FormWorkspace.AppSettings.PrintSettings.PaperWidth = DocumentPages.PrintSettings.PaperWidth
            FormWorkspace.AppSettings.PrintSettings.PaperHeight = DocumentPages.PrintSettings.PaperHeight
            FormWorkspace.AppSettings.PrintSettings.BoundsWidth = DocumentPages.PrintSettings.BoundsWidth
            FormWorkspace.AppSettings.PrintSettings.BoundsHeight = DocumentPages.PrintSettings.BoundsHeight

            'MyPrintDocument.DefaultPageSettings
            FormWorkspace.AppSettings.PrintSettings.Landscape = DocumentPages.PrintSettings.Landscape
            FormWorkspace.AppSettings.PrintSettings.MarginsLeft = DocumentPages.PrintSettings.MarginsLeft
            FormWorkspace.AppSettings.PrintSettings.MarginsTop = DocumentPages.PrintSettings.MarginsTop
            FormWorkspace.AppSettings.PrintSettings.MarginsRight = DocumentPages.PrintSettings.MarginsRight
            FormWorkspace.AppSettings.PrintSettings.MarginsBottom = DocumentPages.PrintSettings.MarginsBottom

            'Lastly, enable global print settings.
            FormWorkspace.AppSettings.GlobalPrintSettingsActive = True
        End If
    End Sub

    Private Sub OnPrinterChanged(ByVal sender As Object, ByVal e As PrinterChangeEventArgs)
        Cursor.Current = Cursors.WaitCursor
        Try

            ' The new printer settings carry their own default margins. The document's margins are
            ' put back first, because UpdateAfterPagePrinterChange reads them back into the
            ' document and would otherwise store the printer's margins.
            Me.MyPrintDocument.PrinterSettings = e.PrinterSettings
            MyPrintDocument.DefaultPageSettings.Margins.Left = DocumentPages.PrintSettings.MarginsLeft
            MyPrintDocument.DefaultPageSettings.Margins.Top = DocumentPages.PrintSettings.MarginsTop
            MyPrintDocument.DefaultPageSettings.Margins.Right = DocumentPages.PrintSettings.MarginsRight
            MyPrintDocument.DefaultPageSettings.Margins.Bottom = DocumentPages.PrintSettings.MarginsBottom
            UpdateAfterPagePrinterChange()
        Finally
            ' Restores the cursor even when the rebuild throws.
            Cursor.Current = Cursors.Default
        End Try
    End Sub

    Public Sub Print()

        If Not PrintUtilities.PrinterInstalled Then
            Utilities.ShowWarningMessage(My.Resources.MessagePrinterNotAvailable)
        ElseIf Not PrintUtilities.IsValidPrinter(MyPrintDocument.PrinterSettings.PrinterName) Then
            Utilities.ShowWarningMessage(My.Resources.MessagePrinterNotAvailable)
        Else
            Using frm As New FormPrintDialog
                frm.Text = "Print Document"
                'Global aware which printer is set to go to
                If MyPrintDocument.PrinterSettings.PrinterName <> FormWorkspace.CurrentPrinterSettings.PrinterName Then
                    MyPrintDocument.PrinterSettings.PrinterName = FormWorkspace.CurrentPrinterSettings.PrinterName
                End If
                'Set the minimum and maximum page numbers.
                MyPrintDocument.PrinterSettings.MinimumPage = 1
                MyPrintDocument.PrinterSettings.MaximumPage = Me.DocumentPages.Pages.Count
                MyPrintDocument.PrinterSettings.FromPage = 1
                MyPrintDocument.PrinterSettings.ToPage = Me.DocumentPages.Pages.Count

                'Set the PrintController property to StandardPrintController.
                'This will turn off the print dialog box that is usually popped up by PrintDocument object has it is printing.
                MyPrintDocument.PrintController = New StandardPrintController()
                'Set the OriginAtMargins property to False (Mono ignores it)
                'Page coordinates include the margins, so they are drawn from the printable area's corner (see MyPrintDocumentPrintPage).
                MyPrintDocument.OriginAtMargins = False

                'here we set up the form so the user can see if the document will be more than one page
                'or is multi page document so the user can select whether to print even pages, odd pages, or all pages
                'we also set the number of copies.  
                frm.PrepareDialog(Me.MyPrintDocument, DocumentPages.Pages.Count)

                'handles changes to the printer which trigger changes to the printer settings.   
                AddHandler frm.OnPrinterChanged, AddressOf OnPrinterChanged

                If frm.ShowDialog() = Windows.Forms.DialogResult.OK Then

                    ' update the printer settings and page settings from the dailog box
                    frm.Refresh()
                    Me.MyPrintDocument.PrinterSettings = CType(Utilities.DeepClone(frm.MyPrinterSettings), PrinterSettings)
                    ' The page settings are taken from the dialog separately, after the printer
                    ' settings are assigned.
                    MyPrintDocument.DefaultPageSettings = CType(Utilities.DeepClone(frm.MyPrinterSettings.DefaultPageSettings), PageSettings)

                    ' The selection is compared by reference with the dialog's combo items.
                    If frm.ComboBoxItemCollating.SelectedItem Is frm.ComboItemCollated Then
                        MyPrintDocument.PrinterSettings.Collate = True
                    Else
                        MyPrintDocument.PrinterSettings.Collate = False
                    End If

                    'here we print even and odd pages if the user has that option
                    m_evenOrOddPages = False
                    If Me.DocumentPages.Pages.Count > 1 Then
                        If frm.ComboBoxItemPages.SelectedItem Is frm.ComboItemOddPages OrElse frm.ComboBoxItemPages.SelectedItem Is frm.ComboItemEvenPages Then
                            m_evenOrOddPages = True
                        End If
                    End If

                    If Not frm.CheckBoxItemRegenerate.Checked Then
                        ProcessPrintJob(frm.DocumentCopies, frm.AnswerKeyCopies)
                    Else
                        ProcessRegeneratePrintJob(frm.DocumentCopies, frm.AnswerKeyCopies)
                    End If

                End If
            End Using
        End If

    End Sub

    ''' <summary>
    ''' Processes the job and determines whether to send the complete document to the printer
    ''' or print a single page.
    ''' </summary>
    Public Sub ProcessPrintJob(ByVal documents As Integer, ByVal answerKeys As Integer)
        ' send whole document to print queue if the printer supports more than one copy; otherwise, print one page at a time.
        If MyPrintDocument.PrinterSettings.MaximumCopies > 1 Then
            Try
                PrintDocument(documents)
                PrintKey(answerKeys)
            Catch e As Printing.InvalidPrinterException
                Utilities.ShowWarningMessage("Printer is not available.")

            End Try
        Else
            Try
                For i = 0 To documents - 1
                    PrintDocument(1)
                Next
                For i = 0 To answerKeys - 1
                    PrintKey(1)
                Next
            Catch ex As Printing.InvalidPrinterException
                Utilities.ShowWarningMessage("Printer is not available.")
            End Try
        End If
    End Sub

    ''' <summary>
    ''' Mail Merge printing where the print job goes one at a time all the way into the printer buffer
    ''' </summary>
    Public Sub ProcessRegeneratePrintJob(ByVal documents As Integer, ByVal answerKeys As Integer)

        Dim i As Integer
        Try
            ' Every set is its own one-copy job. PrintDocument does not reset Collate, so it stays
            ' true afterwards.
            MyPrintDocument.PrinterSettings.Copies = 1
            MyPrintDocument.PrinterSettings.Collate = True

            For i = 0 To documents - 1
                PrintDocument(1)

                ' At most one answer key goes with each set, whatever the answerKeys count. With
                ' documents 0, nothing prints, not even keys.
                If answerKeys > 0 Then
                    PrintKey(1)
                End If
                ' New sets are generated between prints but not after the last. With documents 3
                ' the order is print, regenerate, print, regenerate, print, so the screen shows
                ' the last set printed.
                If i <> documents - 1 Then
                    Me.GenerateSets()
                End If
            Next

        Catch e As Printing.InvalidPrinterException
            Utilities.ShowWarningMessage("Printer is not available.")
        End Try
    End Sub

    Private Sub PrintDocument(ByVal documents As Integer)

        ' If no print is to be done then return 
        If documents <= 0 Then Return

        ' Marks this job as the document rather than the answer key.
        Me.m_printKey = False

        'Set the number of copies to be printed.
        MyPrintDocument.PrinterSettings.Copies = CShort(documents)

        'sets the page counter to 0 for printing
        m_printPageCount = MyPrintDocument.PrinterSettings.FromPage - 1

        'calls the Begin_Printing event - starts the printing process.  
        Try
            MyPrintDocument.Print()
        Catch ex As Win32Exception
            Utilities.ShowErrorMessage(My.Resources.MessagePrintError)
        End Try

    End Sub

#End Region

End Class
