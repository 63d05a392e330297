' Prints document pages with answers, manages undo and redo snapshots, works out zoom levels, asks
' whether to save before closing, and handles the document's context menu. PrintKey sets two
' fields, m_printKey and m_printPageCount, and then starts the print job. The PrintPage handler
' reads and advances those fields for each page and resets the counter when the job ends. Undo and
' Redo replace DocumentData with a stored snapshot, point the property grid at the active element
' or section, and rebuild the view. Menu handlers call the document operation and then refresh the
' workspace's edit, move and undo buttons.
Imports System.ComponentModel
Imports System.Drawing.Printing
Imports ZallaLor.MathResourceStudio5.Enumerations

Partial Public Class UDocument
    Inherits System.Windows.Forms.UserControl

    ''' <summary>
    ''' Prints the given number of copies with answers shown; zero or a negative count returns
    ''' before any state is touched. CShort throws OverflowException for counts above 32767.
    ''' </summary>
    Private Sub PrintKey(ByVal answerKeys As Integer)
        If answerKeys <= 0 Then
            Return
        End If

        m_printKey = True
        MyPrintDocument.PrinterSettings.Copies = CShort(answerKeys)

        ' FromPage is 1-based and Pages is 0-based, so FromPage 3 starts at index 2.
        m_printPageCount = MyPrintDocument.PrinterSettings.FromPage - 1

        Try
            ' Print raises PrintPage once per page until a handler sets HasMorePages to False.
            MyPrintDocument.Print()
        Catch e As Win32Exception
            Utilities.ShowErrorMessage(My.Resources.MessagePrintError)
            ' Do nothing because the user has already been notified.
        Catch e As ArgumentNullException
            ' Do nothing because this error is ok.
        End Try

    End Sub

    ''' <summary>
    ''' Draws one page per call at index m_printPageCount, with m_printKey deciding whether answers
    ''' are drawn, and then moves to the next index.
    ''' </summary>
    Private Sub MyPrintDocumentPrintPage(ByVal sender As System.Object, ByVal e As System.Drawing.Printing.PrintPageEventArgs) Handles MyPrintDocument.PrintPage

        ' Page coordinates include the margins and the origin is the corner of the printable area,
        ' so the offsets are the hard margins (0 under Mono, whose origin is the paper's corner).
        Dim l As Integer = CInt(e.PageSettings.HardMarginX)
        Dim t As Integer = CInt(e.PageSettings.HardMarginY)
        ' Points scaled by 0.72 are the 1/100 inch of Display units; Mono then also draws text at
        ' its true size, where in Display units it draws text 100/72 too large. Mono hands every
        ' page the same Graphics, so the scale is set afresh rather than added.
        e.Graphics.PageUnit = GraphicsUnit.Point
        e.Graphics.ResetTransform()
        e.Graphics.ScaleTransform(0.72F, 0.72F)

        Try
            ' If the index passes the last page, the job ends here and the counter is reset so the
            ' next job starts clean.
            DocumentPages.Pages(m_printPageCount).Draw(e.Graphics, l, t, 1, m_printKey, True)
        Catch ex As ArgumentOutOfRangeException
            e.HasMorePages = False
            m_printPageCount = 0
            Exit Sub
        End Try

        ' In even/odd mode the index steps by 2, so only every other page prints, for example
        ' indexes 0, 2, 4.
        If m_evenOrOddPages = True Then 'Increment for next page
            m_printPageCount += 2
        Else
            m_printPageCount += 1
        End If

        ' ToPage is 1-based while the counter is a 0-based index, so the page at index ToPage-1 is
        ' the last printed. With FromPage 1 and ToPage 3, indexes 0, 1 and 2 print; after index 2
        ' the counter is 3, which is not below 3, so printing stops.
        If m_printPageCount < MyPrintDocument.PrinterSettings.ToPage Then
            e.HasMorePages = True
        Else
            e.HasMorePages = False
            ' Resetting here keeps the next job from starting at the old position.
            m_printPageCount = 0
        End If

    End Sub


    ''' <summary>
    ''' Nothing clears the grid, sets the caption to "Options" and turns off the options checkbox
    ''' and the expand and collapse buttons. Any other object is loaded, its Key becomes the caption
    ''' and those controls are turned back on.
    ''' </summary>
    Public Sub LoadElementPropertyGrid(ByVal docObject As DocData.DocObject)

        If docObject Is Nothing Then
            ElementPropertyGrid.LoadProperties(Nothing)
            Bar1.Text = "Options"

            CheckBoxSaveOptions.Enabled = False
            ToolStripButtonExpandAll.Enabled = False
            ToolStripButtonCollapseAll.Enabled = False

            Exit Sub
        Else
            ElementPropertyGrid.LoadProperties(docObject)
            Bar1.Text = docObject.Key

            CheckBoxSaveOptions.Enabled = True
            ToolStripButtonExpandAll.Enabled = True
            ToolStripButtonCollapseAll.Enabled = True
        End If

    End Sub


    ''' <summary>
    ''' A snapshot is pushed only when adding is not blocked and a current entry already exists.
    ''' Otherwise the data is just recorded as the current state, which sets a baseline without
    ''' creating an undo step.
    ''' </summary>
    Public Sub AddUndo()
        If Not BlockUndoAdd And UndoRedo.CurrentDocData IsNot Nothing Then
            UndoRedo.AddToStack(DocumentData)
            FormWorkspace.UpdateUndoButtons()
        Else
            UndoRedo.SetCurrent(DocumentData)
        End If
    End Sub

    ''' <summary>
    ''' After the snapshot is restored, the grid shows the active element or, failing that, the
    ''' section. With no active section the grid is left unchanged. BuildDocument then redraws from
    ''' the restored data.
    ''' </summary>
    Public Sub Undo()
        DocumentData = UndoRedo.UndoPull()
        Dim s As DocData.Section = AcquireActiveDataSection()
        If s IsNot Nothing Then
            Dim e As DocData.Element = s.AcquireActiveDataElement()
            If e IsNot Nothing Then
                LoadElementPropertyGrid(e)
            Else
                LoadElementPropertyGrid(s)
            End If
        End If
        BuildDocument()
    End Sub

    ''' <summary>
    ''' Same steps as Undo, but the snapshot comes from the redo side of UndoRedo.
    ''' </summary>
    Public Sub Redo()
        DocumentData = UndoRedo.RedoPull()
        Dim s As DocData.Section = AcquireActiveDataSection()
        If s IsNot Nothing Then
            Dim e As DocData.Element = s.AcquireActiveDataElement()
            If e IsNot Nothing Then
                LoadElementPropertyGrid(e)
            Else
                LoadElementPropertyGrid(s)
            End If
        End If
        BuildDocument()
    End Sub

    ''' <summary>
    ''' "width" fits the document width plus a 40-unit allowance into the panel; "page" fits
    ''' whichever dimension is tighter. Any other string returns 0. VB's / gives a Double, which is
    ''' rounded when stored in z. For example, a panel 800 wide and a document 760 wide give
    ''' 800/800*100 = 100.
    ''' </summary>
    Public Function CalculateDocumentZoom(ByVal zoomValue As String) As Integer
        Dim screenW, screenH, docW, docH, z As Integer

        Select Case zoomValue
            Case "width"
                screenW = PanelDocumentViewDocumentBase.Width
                docW = BoundsWidth
                z = (screenW / (docW + 40)) * 100
            Case "page"
                screenW = PanelDocumentViewDocumentBase.Width
                screenH = PanelDocumentViewDocumentBase.Height
                docW = BoundsWidth
                docH = BoundsHeight
                ' The ratios are compared without the allowance. For a panel of 800x600 and a
                ' document of 850x1100, 0.94 is not below 0.55, so height decides: 600/1140*100 =
                ' 52.6, rounded to 53.
                If (screenW / docW) < (screenH / docH) Then
                    z = (screenW / (docW + 40)) * 100
                Else
                    z = (screenH / (docH + 40)) * 100
                End If
        End Select

        Return z

    End Function

    ''' <summary>
    ''' Stores the zoom and redraws the current page at the new size.
    ''' </summary>
    Public Sub ProcessDocumentZoom(ByVal zoomValue As Integer)
        Zoom = zoomValue
        DrawPageWithResize(CurrentPageIndex)
    End Sub

    ''' <summary>
    ''' OK lets the caller close. Cancel is returned when the user cancels or when Save fails. An
    ''' unchanged document returns OK without asking.
    ''' </summary>
    Public Function IsOkToClose() As DialogResult
        If Not Me.IsChanged Then
            Return DialogResult.OK
        End If
        Select Case Utilities.ShowQuestionMessageYesNoCancel(Me, "Do you want to save the changes to " & Me.Title & ".")
            Case Windows.Forms.DialogResult.Yes
                If Not Save() Then
                    Return Windows.Forms.DialogResult.Cancel
                Else
                    Return Windows.Forms.DialogResult.OK
                End If
            Case Windows.Forms.DialogResult.No
                Return Windows.Forms.DialogResult.OK
            Case Windows.Forms.DialogResult.Cancel
                Return Windows.Forms.DialogResult.Cancel
        End Select
    End Function

    ''' <summary>
    ''' Closing only saves the item options; it does not prompt or check for changes.
    ''' </summary>
    Public Sub Close()
        SaveItemOptions()
    End Sub

    ''' <summary>
    ''' Items are matched by their Name strings, so renaming a menu item in the designer silently
    ''' stops its case from running. Items that open a dialog hide the menu first.
    ''' </summary>
    Private Sub ContextMenuStripDisplay_ItemClicked(ByVal sender As System.Object, ByVal e As System.Windows.Forms.ToolStripItemClickedEventArgs) Handles ContextMenuStripDisplay.ItemClicked
        Select Case e.ClickedItem.Name
            Case "GenerateActiveSetToolStripMenuItem"
                GenerateSet()
            Case "GenerateAllSetsToolStripMenuItem"
                ContextMenuStripDisplay.Hide()
                Dim res As DialogResult = Utilities.ShowWarningMessageYesNo("New exercise values will be generated for all exercise sets in the document and any custom edits will be lost." & vbCrLf & vbCrLf & "Do you want to continue?")
                If res = Windows.Forms.DialogResult.Yes Then
                    GenerateSets()
                End If
            Case "AnswerKeyToolStripMenuItem"
                ShowKey()
            Case "CutToolStripMenuItem"
                Cursor.Current = Cursors.WaitCursor
                ' Cut changes the document, so the undo buttons are refreshed as well; Copy leaves
                ' them alone.
                FormWorkspace.ClipboardItem = CutSelectedObject()
                FormWorkspace.UpdateEditButtons()
                FormWorkspace.UpdateMoveButtons()
                FormWorkspace.UpdateUndoButtons()
                Cursor.Current = Cursors.Default
            Case "CopyToolStripMenuItem"
                Cursor.Current = Cursors.WaitCursor
                FormWorkspace.ClipboardItem = CopyActiveObject()
                FormWorkspace.UpdateEditButtons()
                FormWorkspace.UpdateMoveButtons()
                Cursor.Current = Cursors.Default
            Case "DeleteToolStripMenuItem"
                Cursor.Current = Cursors.WaitCursor
                DeleteObject()
                FormWorkspace.UpdateUndoButtons()
                FormWorkspace.UpdateEditButtons()
                FormWorkspace.UpdateMoveButtons()
                Cursor.Current = Cursors.Default
            Case "SaveToolStripMenuItem"
                ContextMenuStripDisplay.Hide()
                If Save() Then
                    ' The tab's tooltip and text are updated only after a successful save, since
                    ' the path or title may have changed.
                    FormWorkspace.TabControlDocuments.SelectedTab.Tooltip = FilePath
                    FormWorkspace.TabControlDocuments.SelectedTab.Text = Title
                End If
            Case "SaveAsToolStripMenuItem"
                ContextMenuStripDisplay.Hide()
                If SaveAs() Then
                    FormWorkspace.TabControlDocuments.SelectedTab.Tooltip = FilePath
                    FormWorkspace.TabControlDocuments.SelectedTab.Text = Title
                End If
            Case "SaveAsQuickDocumentToolStripMenuItem"
                If SaveAsTemplate() Then
                    FormWorkspace.TabControlDocuments.SelectedTab.Tooltip = FilePath
                    FormWorkspace.TabControlDocuments.SelectedTab.Text = Title
                End If
            Case "PrintToolStripMenuItem"
                Print()
            Case "CloseToolStripMenuItem"
                ContextMenuStripDisplay.Hide()
                FormWorkspace.CloseActiveDocument()
        End Select

    End Sub

    ''' <summary>
    ''' Pastes the workspace clipboard item after the selection, then refreshes the buttons that
    ''' depend on the document and clipboard.
    ''' </summary>
    Private Sub PasteAfterToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles PasteAfterToolStripMenuItem.Click
        Cursor.Current = Cursors.WaitCursor
        PasteObject(FormWorkspace.ClipboardItem, PastePositionEnumeration.PasteAfter)
        FormWorkspace.UpdateUndoButtons()
        FormWorkspace.UpdateEditButtons()
        FormWorkspace.UpdateMoveButtons()
        Cursor.Current = Cursors.Default
    End Sub

    Private Sub PasteBeforeToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles PasteBeforeToolStripMenuItem.Click
        Cursor.Current = Cursors.WaitCursor
        PasteObject(FormWorkspace.ClipboardItem, PastePositionEnumeration.PasteBefore)
        FormWorkspace.UpdateUndoButtons()
        FormWorkspace.UpdateEditButtons()
        FormWorkspace.UpdateMoveButtons()
        Cursor.Current = Cursors.Default
    End Sub

    ''' <summary>
    ''' Button states are recalculated each time the menu is shown or hidden, so they match the
    ''' current document.
    ''' </summary>
    Private Sub ContextMenuStripDisplay_VisibleChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ContextMenuStripDisplay.VisibleChanged
        UpdateSaveButton()
        UpdateEditButtons()
    End Sub

    Private Sub UpdateSaveButton()
        SaveToolStripMenuItem.Enabled = Me.IsChanged
    End Sub

    ''' <summary>
    ''' Cut, copy and delete need at least one section. Paste needs something in the workspace
    ''' clipboard.
    ''' </summary>
    Private Sub UpdateEditButtons()
        If DocumentData.Sections.Count > 0 Then
            CutToolStripMenuItem.Enabled = True
            CopyToolStripMenuItem.Enabled = True
            DeleteToolStripMenuItem.Enabled = True
        Else
            CutToolStripMenuItem.Enabled = False
            CopyToolStripMenuItem.Enabled = False
            DeleteToolStripMenuItem.Enabled = False
        End If
        If FormWorkspace.ClipboardItem IsNot Nothing Then
            PasteToolStripMenuItem.Enabled = True
        Else
            PasteToolStripMenuItem.Enabled = False
        End If
    End Sub


    ''' <summary>
    ''' Clicking the panel moves keyboard focus to it from the property grid or other controls.
    ''' </summary>
    Private Sub PanelDocumentViewDocumentBase_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles PanelDocumentViewDocumentBase.Click
        PanelDocumentViewDocumentBase.Focus()
    End Sub

End Class
