Imports System.Drawing.Printing
Imports ZallaLor.MathResourceStudio5.Enumerations

''' <summary>
''' The main window. Each open document is a UDocument on its own tab of TabControlDocuments; the
''' start page fills the window while no document is open. The settings and the other members that
''' constructors read (UDocument, ExerciseSet, MyApplicationSettings.ReadProperties) are Shared, so
''' reading them never needs the default instance while it is still being built.
''' </summary>
Partial Public Class FormWorkspace

#Region "Shared members"

    ''' <summary>
    ''' Created once when the class is first used, and the reference never changes afterwards. Load
    ''' fills this object through ReadProperties, and FormClosing writes it back, so every form in
    ''' the program reads and changes the same instance.
    ''' </summary>
    Private Shared ReadOnly _appSettings As New MyApplicationSettings
    ''' <summary>
    ''' Created with the type like _appSettings. BuildExerciseSetMenu and RunTesting both walk its
    ''' Items and filter them through IsSetInEdition, so the Insert menu and the testing run offer
    ''' the same sets.
    ''' </summary>
    Private Shared ReadOnly _setReferences As New SetReferences

    ''' <summary>
    ''' Read from appsettings.xml in Load and written back on exit unless BlockSaveAppSettings.
    ''' </summary>
    Public Shared ReadOnly Property AppSettings() As MyApplicationSettings
        Get
            ' Returns the same shared instance on every call, so a change made through one caller
            ' is seen by all the others.
            Return _appSettings
        End Get
    End Property

    ''' <summary>
    ''' Friend limits the set list to this assembly. The getter only hands out the shared instance
    ''' created at 182.
    ''' </summary>
    Friend Shared ReadOnly Property SetReferences() As SetReferences
        Get
            ' Always the object created with the type. Nothing in this class replaces it.
            Return _setReferences
        End Get
    End Property

    ''' <summary>
    ''' Set by FormOptions after "reset application" deleted appsettings.xml, so exit does not write
    ''' it again.
    ''' </summary>
    Public Shared Property BlockSaveAppSettings() As Boolean

    ''' <summary>
    ''' One clipboard for all documents: the section or element last cut or copied.
    ''' </summary>
    Public Shared Property ClipboardItem() As DocData.DocObject

    ''' <summary>
    ''' The printer shared by all documents; each document copies it and writes it back when its
    ''' page or printer settings change.
    ''' </summary>
    Public Shared Property CurrentPrinterSettings() As PrinterSettings = New PrinterSettings

    ''' <summary>
    ''' Joined to Application.StartupPath without a separator, so it begins with one.
    ''' </summary>
    Public Const HelpFile As String = "\Help.chm"

#End Region

#Region "Documents"

    ''' <summary>
    ''' All open documents, in the order they were opened.
    ''' </summary>
    Public ReadOnly Property MyDocuments() As New MyCollections.DocumentCollection

    ''' <summary>
    ''' ID of the document on the selected tab, or 0 when none is open.
    ''' </summary>
    Public Property CurrentDocumentId() As Long

    ''' <summary>
    ''' Only ever incremented, in AddDocumentTab, so an ID is never reused after its document
    ''' closes. For example, open three documents (IDs 1 to 3) and close the second: the next
    ''' document gets 4. This keeps m_answerKeyShown from applying a closed document's state to a
    ''' new one.
    ''' </summary>
    Private m_lastDocumentId As Long
    ''' <summary>
    ''' Numbers the untitled documents and is never decremented. After New, New, closing both and
    ''' New again, the title is "Document 3". Quick documents opened as templates take their numbers
    ''' from this same counter.
    ''' </summary>
    Private m_untitledCount As Integer

    ''' <summary>
    ''' IDs of the documents whose on-screen answer key is shown. UDocument.ShowKey only toggles, so
    ''' the state is kept here for the Answer Key check mark.
    ''' </summary>
    Private ReadOnly m_answerKeyShown As New HashSet(Of Long)

    ''' <summary>
    ''' Every menu handler starts here. The document is found through the Tag that AddDocumentTab
    ''' stores on the tab. The result is Nothing when no tab is selected, or when the selected tab's
    ''' Tag is not a UDocument.
    ''' </summary>
    Private Function ActiveDocument() As UDocument
        If TabControlDocuments.SelectedTab Is Nothing Then
            Return Nothing
        End If
        Return TryCast(TabControlDocuments.SelectedTab.Tag, UDocument)
    End Function

    ''' <summary>
    ''' A linear search that compares Tag by reference, not by title or path, so two documents with
    ''' the same title are still told apart. Returns Nothing when the document has no tab.
    ''' </summary>
    Private Function FindTab(ByVal doc As UDocument) As DevComponents.DotNetBar.TabItem
        For Each tab As DevComponents.DotNetBar.TabItem In TabControlDocuments.Tabs
            If tab.Tag Is doc Then
                Return tab
            End If
        Next
        Return Nothing
    End Function

    ''' <summary>
    ''' Gives the document its ID, puts it on a new selected tab and adds it to MyDocuments.
    ''' </summary>
    Private Function AddDocumentTab(ByVal doc As UDocument) As DevComponents.DotNetBar.TabItem
        ' Incremented before it is assigned, so the first document gets ID 1. That leaves 0 free
        ' to mean "no document" in CurrentDocumentId.
        m_lastDocumentId += 1
        doc.ID = m_lastDocumentId
        ' Fill makes the document take up the whole panel the tab shows, and follow that panel's
        ' size.
        doc.Dock = DockStyle.Fill

        ' The tab starts with the document's current title. OpenDocument sets the text again after
        ' loading, because the title may change by then.
        Dim tab As DevComponents.DotNetBar.TabItem = TabControlDocuments.CreateTab(doc.Title)
        ' The Tag is the only link from a tab back to its document. ActiveDocument and FindTab
        ' both depend on it.
        tab.Tag = doc
        ' The tooltip is empty for a document that has no file yet. It is refreshed whenever a
        ' save or a load sets FilePath.
        tab.Tooltip = doc.FilePath
        tab.AttachedControl.Controls.Add(doc)
        ' MyDocuments keeps the order in which documents were opened. FormClosing and the save
        ' reminder walk it in that order.
        MyDocuments.Add(doc)
        ' Set before the tab is selected, so the ID already names the new document when the button
        ' states are worked out.
        CurrentDocumentId = doc.ID

        ' Hides the start page and shows the tab control before the new tab is selected, so the
        ' new tab is visible.
        ShowStartPage(False)
        TabControlDocuments.SelectedTab = tab
        ' Runs again here because the new tab is now the active document. NewDocument and
        ' OpenDocument call it once more after their setup has changed the document.
        UpdateAllButtons()
        Return tab
    End Function

    ''' <summary>
    ''' Shared by Close and by a failed Open. It clears every place where a document is recorded:
    ''' the list, the answer-key set, the tab and its panel.
    ''' </summary>
    Private Sub RemoveDocument(ByVal doc As UDocument)
        ' Looked up before anything is removed, while the Tag still points at this document.
        Dim tab As DevComponents.DotNetBar.TabItem = FindTab(doc)
        MyDocuments.Remove(doc)
        ' Drops the answer-key state for this ID. Since IDs are never reused, the entry would
        ' otherwise only linger.
        m_answerKeyShown.Remove(doc.ID)
        If tab IsNot Nothing Then
            ' The panel is held in a local before the tab goes, because the panel is reached
            ' through the tab.
            Dim panel As Control = tab.AttachedControl
            TabControlDocuments.Tabs.Remove(tab)
            panel.Dispose()
        End If
        ' Disposed last, after it has left both the list and the tab, so no remaining reference
        ' from this form points at a disposed control.
        doc.Dispose()

        ' When the last tab closes, the ID goes back to 0 and the start page fills the window
        ' again.
        If TabControlDocuments.Tabs.Count = 0 Then
            CurrentDocumentId = 0
            ShowStartPage(True)
        End If
        UpdateAllButtons()
    End Sub

    ''' <summary>
    ''' UDocument never updates BoundsWidth/BoundsHeight from their defaults, and Fit Width and Fit
    ''' Page read them.
    ''' </summary>
    Private Shared Sub SetDocumentBounds(ByVal doc As UDocument)
        ' Copies the page size in as the bounds that Fit Width and Fit Page use. It is called
        ' after a new document is set up, after a file is loaded, and after Page Setup is
        ' confirmed with OK.
        doc.BoundsWidth = doc.DocumentPages.PageWidth
        doc.BoundsHeight = doc.DocumentPages.PageHeight
    End Sub

    Public Sub NewDocument()
        ' The count grows before it is used, so the first new document is "Document 1".
        m_untitledCount += 1
        Dim doc As New UDocument()
        doc.Title = "Document " & m_untitledCount
        ' The tab is created before FormSetup, so the document is already placed and selected
        ' while it sets itself up.
        AddDocumentTab(doc)

        ' FormSetup comes first, and SetupNewDocument then prepares the empty document.
        ' OpenDocument uses FormSetup plus Open instead of SetupNewDocument.
        doc.FormSetup()
        ' Called once only: it subscribes the document's handlers.
        doc.SetupNewDocument()
        ' Read after setup, once the document's pages exist.
        SetDocumentBounds(doc)

        ' Setup has changed sections and state since AddDocumentTab last refreshed the buttons.
        UpdateAllButtons()
    End Sub

    ''' <summary>
    ''' Only the dialog lives in the Using block. The path it returns goes through OpenDocument, so
    ''' the already-open and version checks still apply.
    ''' </summary>
    Public Sub OpenDocumentDialog()
        Using dialog As New OpenFileDialog
            ' The dialog starts in the program's documents folder rather than wherever the last
            ' dialog was.
            dialog.InitialDirectory = FileUtilities.AcquireDocumentsDirectory
            dialog.Filter = "Document (*.mrd)|*.mrd"
            ' The dialog itself refuses names of files that do not exist, so OpenDocument is
            ' handed only existing paths.
            dialog.CheckFileExists = True
            If dialog.ShowDialog(Me) = Windows.Forms.DialogResult.OK Then
                OpenDocument(dialog.FileName)
            End If
        End Using
    End Sub

    ''' <summary>
    ''' Opens a document file on a new tab. A quick document (isTemplate) opens as a new untitled
    ''' document, so that Save asks for a name instead of writing over the quick document.
    ''' </summary>
    Public Sub OpenDocument(ByVal filePath As String, Optional ByVal isTemplate As Boolean = False)
        ' A file that is already open gets its tab selected instead of being loaded a second time.
        ' Quick documents skip this check, because each one opens as a new untitled copy.
        If Not isTemplate AndAlso IsOpen(filePath) Then
            ' The same case-insensitive comparison as IsOpen, so "C:\A.mrd" and "c:\a.mrd" count
            ' as one file, as they do on Windows.
            For Each doc As UDocument In MyDocuments
                If String.Equals(doc.FilePath, filePath, StringComparison.OrdinalIgnoreCase) Then
                    TabControlDocuments.SelectedTab = FindTab(doc)
                End If
            Next
            ' Returns without loading anything and without changing the button states. Selecting
            ' the tab is the only effect.
            Return
        End If

        ' A result of 0 means the file is not in a document version this program can open. The
        ' warning names the path, and nothing is created.
        If FileUtilities.AcquireCompatibleDocumentVersion(filePath) = 0 Then
            Utilities.ShowWarningMessage(My.Resources.MessageDocumentFileCannotBeOpened & " " & filePath)
            Return
        End If

        ' The wait cursor covers the load and the page build. Every return after this point sets
        ' it back to Default.
        Cursor.Current = Cursors.WaitCursor
        ' Starts out titled with the file name. For quick documents the title is replaced once
        ' loading succeeds.
        Dim newDoc As New UDocument()
        newDoc.Title = IO.Path.GetFileName(filePath)
        ' The tab is kept in a local so its text and tooltip can be set once loading has fixed the
        ' title and path.
        Dim tab As DevComponents.DotNetBar.TabItem = AddDocumentTab(newDoc)
        newDoc.FormSetup()

        ' Open only appends sections, so it runs on this fresh document only.
        If Not newDoc.Open(filePath, isTemplate) Then
            ' A failed load undoes AddDocumentTab: the tab and document go away, and the start
            ' page comes back if this was the only document.
            RemoveDocument(newDoc)
            Cursor.Current = Cursors.Default
            Return
        End If

        ' UDocument never resets this flag, and while it is set every page drawn re-selects its
        ' first element.
        newDoc.OpeningSavedDocument = True
        ' Runs between setting and clearing the flag, so only this setup pass re-selects each
        ' page's first element.
        newDoc.SetupAfterOpenFromFile()
        ' Cleared straight away, so that pages drawn later keep whatever element the user selects.
        newDoc.OpeningSavedDocument = False

        ' A quick document gets the next untitled name and keeps no FilePath. Save then asks for a
        ' name, and the recent-documents list is left unchanged.
        If isTemplate Then
            m_untitledCount += 1
            newDoc.Title = "Document " & m_untitledCount
        Else
            ' Only a real document file records its path. Save writes back to this path, and
            ' IsOpen compares against it.
            newDoc.FilePath = filePath
            newDoc.Title = IO.Path.GetFileName(filePath)
            ' The recent list is updated only after a successful load, so a failed open does not
            ' appear in the Open Recent menu.
            RecentDocumentUtilities.AddToRecentDocuments(filePath)
        End If
        ' The tab was created with the file name. This brings it in line with the final title, for
        ' example "Document 4" for a quick document.
        tab.Text = newDoc.Title
        tab.Tooltip = newDoc.FilePath
        ' Bounds are read once the loaded pages exist, so Fit Width and Fit Page use this
        ' document's page size.
        SetDocumentBounds(newDoc)

        UpdateAllButtons()
        Cursor.Current = Cursors.Default
    End Sub

    ''' <summary>
    ''' True if an open document was loaded from or saved to filePath.
    ''' </summary>
    Public Function IsOpen(ByVal filePath As String) As Boolean
        ' A document that has never been saved matches only if its FilePath happens to equal
        ' filePath. Untitled documents normally match nothing.
        For Each doc As UDocument In MyDocuments
            If String.Equals(doc.FilePath, filePath, StringComparison.OrdinalIgnoreCase) Then
                Return True
            End If
        Next
        Return False
    End Function

    ''' <summary>
    ''' Asks to save a changed document first; Cancel keeps it open.
    ''' </summary>
    Public Sub CloseActiveDocument()
        ' Without an active tab there is nothing to close, and the call does nothing.
        Dim doc As UDocument = ActiveDocument()
        If doc Is Nothing Then
            Return
        End If
        ' IsOkToClose may save the document or ask the user. Cancel leaves both the document and
        ' its tab untouched.
        If doc.IsOkToClose() = Windows.Forms.DialogResult.Cancel Then
            Return
        End If
        ' Close runs on the document first, and RemoveDocument then disposes it and its tab.
        doc.Close()
        RemoveDocument(doc)
    End Sub

    ''' <summary>
    ''' The dialog's Load Default button replaces the properties object with a clone, so the result
    ''' is read back from the dialog rather than from the object passed in.
    ''' </summary>
    Public Sub OpenHeaderFooterDialog(ByVal isHeader As Boolean)
        ' Header and footer belong to the active document only. Other open documents keep their
        ' own.
        Dim doc As UDocument = ActiveDocument()
        If doc Is Nothing Then
            Return
        End If
        ' The same dialog serves both cases. isHeader chooses which load method fills it and which
        ' property is read back.
        Using dialog As New FormDocumentHeaderFooter
            If isHeader Then
                dialog.LoadHeaderProperties(doc.DocumentData.Properties.Header)
            Else
                dialog.LoadFooterProperties(doc.DocumentData.Properties.Footer)
            End If
            If dialog.ShowDialog(Me) = Windows.Forms.DialogResult.OK Then
                If isHeader Then
                    ' Assigning the dialog's object, not editing the one passed in, also covers
                    ' the case where Load Default swapped in a clone.
                    doc.DocumentData.Properties.Header = dialog.HeaderProperties
                Else
                    doc.DocumentData.Properties.Footer = dialog.FooterProperties
                End If
                ' Rebuilds the pages so the new header or footer shows. This runs only after OK;
                ' Cancel changes nothing.
                doc.RefreshNoElementsAndBuild()
            End If
        End Using
    End Sub

    ''' <summary>
    ''' The start page and the tab control are always shown as opposites, and the View menu's check
    ''' mark follows the start page.
    ''' </summary>
    Private Sub ShowStartPage(ByVal visible As Boolean)
        UStartPageMain.Visible = visible
        TabControlDocuments.Visible = Not visible
        StartPageToolStripMenuItem.Checked = visible
    End Sub

    Private Sub TabControlDocuments_SelectedTabChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles TabControlDocuments.SelectedTabChanged
        ' When no tab is selected, CurrentDocumentId is left unchanged here. RemoveDocument sets
        ' it to 0 when the last tab goes.
        Dim doc As UDocument = ActiveDocument()
        If doc IsNot Nothing Then
            ' Keeps the ID in step with the visible tab, because the answer-key check mark is
            ' looked up by this ID.
            CurrentDocumentId = doc.ID
        End If
        ' Every document-dependent menu state is recomputed for the newly selected document.
        UpdateAllButtons()
    End Sub

#End Region

#Region "Button states"

    ''' <summary>
    ''' Recomputes every document-dependent menu state from the selected tab. Disabling a whole top
    ''' menu also disables its shortcuts, because ClickIfEnabled checks the owner menus as well.
    ''' </summary>
    Private Sub UpdateAllButtons()
        Dim hasDocument As Boolean = ActiveDocument() IsNot Nothing
        SaveAsToolStripMenuItem.Enabled = hasDocument
        SaveAsQuickDocumentToolStripMenuItem.Enabled = hasDocument
        PageSetupToolStripMenuItem.Enabled = hasDocument
        PrintToolStripMenuItem.Enabled = hasDocument
        CloseToolStripMenuItem.Enabled = hasDocument
        InsertToolStripMenuItem.Enabled = hasDocument
        ExerciseSetsToolStripMenuItem.Enabled = hasDocument
        FormatToolStripMenuItem.Enabled = hasDocument
        ViewToolStripMenuItem.Enabled = hasDocument
        ' The check mark comes from m_answerKeyShown rather than from the document, since the
        ' document only toggles the key.
        AnswerKeyToolStripMenuItem.Checked = hasDocument AndAlso m_answerKeyShown.Contains(CurrentDocumentId)

        ' These four helpers are also called on their own, after actions that change only part of
        ' the state.
        UpdateSaveButton()
        UpdateEditButtons()
        UpdateMoveButtons()
        UpdateUndoButtons()
    End Sub

    ''' <summary>
    ''' Move Up and Move Down act on the selected element inside its section.
    ''' </summary>
    Public Sub UpdateMoveButtons()
        Dim canMoveUp As Boolean = False
        Dim canMoveDown As Boolean = False
        Dim doc As UDocument = ActiveDocument()
        ' Only an element can move. When a section is selected, or nothing is, both items stay
        ' disabled.
        If doc IsNot Nothing AndAlso doc.DocumentData.SelectedObject IsNot Nothing AndAlso _
            doc.DocumentData.SelectedObject.ObjectType = ObjectTypeEnumeration.Element Then
            Dim activeSection As DocData.Section = doc.AcquireActiveDataSection()
            If activeSection IsNot Nothing Then
                ' With three elements: index 0 allows only Down, index 1 allows both, and index 2
                ' allows only Up. A single element allows neither.
                canMoveUp = activeSection.ActiveDataElementIndex > 0
                canMoveDown = activeSection.ActiveDataElementIndex < activeSection.DataElements.Count - 1
            End If
        End If
        MoveUpToolStripMenuItem.Enabled = canMoveUp
        MoveDownToolStripMenuItem.Enabled = canMoveDown
    End Sub

    ''' <summary>
    ''' The same rule as the document's context menu: cut, copy and delete need a section, paste
    ''' needs something on the clipboard.
    ''' </summary>
    Public Sub UpdateEditButtons()
        Dim doc As UDocument = ActiveDocument()
        ' Whether anything is selected is not checked. Any section in the document is enough to
        ' enable Cut, Copy and Delete.
        Dim hasSections As Boolean = doc IsNot Nothing AndAlso doc.DocumentData.Sections.Count > 0
        CutToolStripMenuItem.Enabled = hasSections
        CopyToolStripMenuItem.Enabled = hasSections
        DeleteToolStripMenuItem.Enabled = hasSections
        ' The clipboard is shared by all documents, so an item cut in one document can be pasted
        ' into another.
        Dim canPaste As Boolean = doc IsNot Nothing AndAlso ClipboardItem IsNot Nothing
        PasteAfterToolStripMenuItem.Enabled = canPaste
        PasteBeforeToolStripMenuItem.Enabled = canPaste
    End Sub

    ''' <summary>
    ''' Undo and Redo must stay disabled on an empty stack: pulling from one would leave the
    ''' document without data.
    ''' </summary>
    Public Sub UpdateUndoButtons()
        Dim doc As UDocument = ActiveDocument()
        ' Reads the stack sizes directly, so the items follow every change that pushes or pops an
        ' entry, as long as this method runs after it.
        UndoToolStripMenuItem.Enabled = doc IsNot Nothing AndAlso doc.UndoRedo.UndoStack.Count > 0
        RedoToolStripMenuItem.Enabled = doc IsNot Nothing AndAlso doc.UndoRedo.RedoStack.Count > 0
    End Sub

    ''' <summary>
    ''' Called from every rebuild, also of documents not yet on the selected tab.
    ''' </summary>
    Public Sub UpdateSaveButton()
        Dim doc As UDocument = ActiveDocument()
        ' Save is enabled only when the active document has unsaved changes. Save As stays enabled
        ' for any open document.
        SaveToolStripMenuItem.Enabled = doc IsNot Nothing AndAlso doc.IsChanged
    End Sub

#End Region

#Region "Start and exit"

    Private Sub FormWorkspace_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        ' The splash screen covers the slow start-up work. Update paints it at once, because the
        ' message loop does not run until Load returns.
        Dim splash As New FormSplash
        splash.Show()
        splash.Update()

        ' Comes first, because every step below reads a setting: folders, the backup interval, the
        ' font, the window place and the defaults.
        AppSettings.ReadProperties()
        FileUtilities.SetupMyDocumentsFolders()
        RecentDocumentUtilities.CheckRecentDocuments()
        SpellingUtilities.LoadSpellCheckDictionary()
        ' BackupInterval is the Options index that SetSaveReminderInterval maps to minutes. Index
        ' 0 leaves the timer stopped.
        SetSaveReminderInterval(AppSettings.BackupInterval)

        Me.Text = My.Application.Info.ProductName
        ' Falls back to 8.25 point regular when the saved interface font is not usable. The
        ' dialogs copy this font in their own Load handlers.
        Me.Font = FontUtilities.GetSafeInterfaceFont(AppSettings.DefaultInterfaceFont, 8.25F, FontStyle.Regular)

        Dim place As WindowLocationSize = AppSettings.AppWindowLocationSize
        ' Restores the saved normal-window bounds first. Maximizing afterwards means a later
        ' restore returns to those bounds.
        Me.Bounds = New Rectangle(place.Left, place.Top, place.Width, place.Height)
        If place.WindowState = FormWindowState.Maximized Then
            Me.WindowState = FormWindowState.Maximized
        End If

        ' The same edition cases, in the same order, as the start page's Buy Now tile.
        Select Case True
            ' Select Case True runs the first case that is True, so an evaluation copy is handled
            ' before the Facts and Basic flags are looked at.
            Case MyGlobalVariables.Evaluation
                BuyNowToolStripMenuItem.Visible = True
            Case MyGlobalVariables.Facts
                BuyNowToolStripMenuItem.Text = "Upgrade to the Basic or Pro Edition"
                BuyNowToolStripMenuItem.Visible = True
            Case MyGlobalVariables.Basic
                BuyNowToolStripMenuItem.Text = "Upgrade to the Pro Edition"
                BuyNowToolStripMenuItem.Visible = True
            Case Else
                ' Other editions have nothing to upgrade to, so the item is hidden. Its Click
                ' handler likewise does nothing for them.
                BuyNowToolStripMenuItem.Visible = False
        End Select

        ' Built once, at start-up, from the edition flags and SetReferences. The menu is not
        ' rebuilt later.
        BuildExerciseSetMenu()
        ' No document is open yet, so the start page fills the window and the document menus start
        ' disabled.
        ShowStartPage(True)
        UpdateAllButtons()

        ' Closed and disposed here, because the splash screen was shown modelessly and is not held
        ' anywhere else.
        splash.Close()
        splash.Dispose()
    End Sub

    ''' <summary>
    ''' A document named on the command line opens once the window is on screen.
    ''' </summary>
    Private Sub FormWorkspace_Shown(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Shown
        ' Without a command-line path nothing opens. A path that is given still goes through the
        ' already-open and version checks in OpenDocument.
        If MyGlobalVariables.OpenWithFilePath <> String.Empty Then
            OpenDocument(MyGlobalVariables.OpenWithFilePath)
        End If
    End Sub

    ''' <summary>
    ''' Every changed document is asked about first; Cancel on any of them stops the exit with all
    ''' documents still open.
    ''' </summary>
    Private Sub FormWorkspace_FormClosing(ByVal sender As Object, ByVal e As FormClosingEventArgs) Handles Me.FormClosing
        ' The first loop only asks. Nothing is closed until every document has agreed, so a Cancel
        ' part way through leaves every document open.
        For Each doc As UDocument In MyDocuments
            If doc.IsChanged Then
                ' Only a changed document gets its tab brought forward, so the user can see which
                ' document the prompt is about.
                TabControlDocuments.SelectedTab = FindTab(doc)
            End If
            If doc.IsOkToClose() = Windows.Forms.DialogResult.Cancel Then
                ' Setting e.Cancel keeps the window open, and returning skips the window-place and
                ' settings writes.
                e.Cancel = True
                Return
            End If
        Next
        ' The second loop runs only after every document has agreed to close.
        For Each doc As UDocument In MyDocuments
            doc.Close()
        Next
        ' Stopped so that the save reminder cannot fire while the window shuts down.
        TimerSaveReminder.Stop()

        Dim place As WindowLocationSize = AppSettings.AppWindowLocationSize
        ' When the window is maximized or minimized, RestoreBounds is the normal-window rectangle.
        ' The next start therefore restores a usable size, not the maximized one.
        Dim bounds As Rectangle = If(Me.WindowState = FormWindowState.Normal, Me.Bounds, Me.RestoreBounds)
        place.Left = bounds.Left
        place.Top = bounds.Top
        place.Width = bounds.Width
        place.Height = bounds.Height
        ' A minimized window is stored as Normal, so the program never starts minimized.
        If Me.WindowState = FormWindowState.Maximized Then
            place.WindowState = FormWindowState.Maximized
        Else
            place.WindowState = FormWindowState.Normal
        End If

        ' Without this check, exit would recreate the appsettings.xml that "reset application" has
        ' just deleted.
        If Not BlockSaveAppSettings Then
            AppSettings.WriteProperties()
        End If
    End Sub

    ''' <summary>
    ''' Index as in the Options dialog: 0 no reminder, 1, 2 and 3 every 5, 10 and 15 minutes.
    ''' </summary>
    Public Sub SetSaveReminderInterval(ByVal index As Integer)
        ' Stopped first, so a changed interval counts from zero. Index 0, or any value other than
        ' 1 to 3, returns with the timer still stopped.
        TimerSaveReminder.Stop()
        Select Case index
            Case 1
                ' The interval is in milliseconds, 60000 to a minute. Index 1 gives 300000, or
                ' five minutes.
                TimerSaveReminder.Interval = 5 * 60000
            Case 2
                TimerSaveReminder.Interval = 10 * 60000
            Case 3
                TimerSaveReminder.Interval = 15 * 60000
            Case Else
                Return
        End Select
        TimerSaveReminder.Start()
    End Sub

    ''' <summary>
    ''' Offers to save each changed document. While another window of the program is in front the
    ''' reminder waits for the next tick.
    ''' </summary>
    Private Sub TimerSaveReminder_Tick(ByVal sender As Object, ByVal e As System.EventArgs) Handles TimerSaveReminder.Tick
        ' Form.ActiveForm is Nothing when another application has the focus, so the reminder also
        ' waits then.
        If Form.ActiveForm IsNot Me Then
            Return
        End If
        ' Stopped while the prompts are open, so further ticks cannot pile up questions. The
        ' restart at the end begins a full new interval.
        TimerSaveReminder.Stop()
        For Each doc As UDocument In MyDocuments
            If doc.IsChanged Then
                ' The user is asked about each changed document in turn, and each one is saved on
                ' Yes.
                If Utilities.ShowQuestionMessageYesNo(Me, "Do you want to save the changes to " & doc.Title & "?") = Windows.Forms.DialogResult.Yes Then
                    ' Always a plain Save. A document that has no file yet goes through Save As,
                    ' and the tab text is updated if it saves.
                    SaveDocument(doc, False)
                End If
            End If
        Next
        TimerSaveReminder.Start()
    End Sub

    ''' <summary>
    ''' Opens the Options dialog; showSpelling opens it on its spelling page.
    ''' </summary>
    Public Function ShowPreferences(ByVal showSpelling As Boolean) As DialogResult
        ' The dialog is shown without an owner. The caller receives its result, for example to
        ' know whether settings were confirmed with OK.
        Using dialog As New FormOptions
            If showSpelling Then
                ' Only the first tab shown changes. Everything else about the dialog is the same
                ' for both callers.
                dialog.TabControl.SelectedTab = dialog.TabPageSpelling
            End If
            Return dialog.ShowDialog()
        End Using
    End Function

#End Region

#Region "Keyboard"

    ''' <summary>
    ''' The shortcuts the document's context menu shows, plus Undo, Redo, Help and the hidden
    ''' Testing command (Ctrl+Shift+T). The editing keys are left to a text box that has the focus.
    ''' </summary>
    Protected Overrides Function ProcessCmdKey(ByRef msg As Message, ByVal keyData As Keys) As Boolean
        ' The keys in this first group work even while a text box has the focus. Returning True
        ' tells Windows Forms the key was handled.
        Select Case keyData
            Case Keys.Control Or Keys.S
                Return ClickIfEnabled(SaveToolStripMenuItem)
            Case Keys.Control Or Keys.P
                Return ClickIfEnabled(PrintToolStripMenuItem)
            Case Keys.Control Or Keys.G
                Return ClickIfEnabled(GenerateSetToolStripMenuItem)
            Case Keys.Control Or Keys.Shift Or Keys.G
                Return ClickIfEnabled(GenerateAllSetsToolStripMenuItem)
            Case Keys.F1
                Return ClickIfEnabled(HelpContentsToolStripMenuItem)
            Case Keys.Control Or Keys.Shift Or Keys.T
                ' The testing command does not depend on any menu item's enabled state, and the
                ' key is always reported as handled.
                RunTesting()
                Return True
        End Select
        ' Undo, Redo, the clipboard keys, Delete and Ctrl+A go to the focused text control. Only
        ' outside text editing do they act on the document.
        If Not IsEditingText() Then
            Select Case keyData
                Case Keys.Control Or Keys.Z
                    Return ClickIfEnabled(UndoToolStripMenuItem)
                Case Keys.Control Or Keys.Y
                    Return ClickIfEnabled(RedoToolStripMenuItem)
                Case Keys.Control Or Keys.X
                    Return ClickIfEnabled(CutToolStripMenuItem)
                Case Keys.Control Or Keys.C
                    Return ClickIfEnabled(CopyToolStripMenuItem)
                Case Keys.Control Or Keys.V
                    Return ClickIfEnabled(PasteAfterToolStripMenuItem)
                Case Keys.Control Or Keys.Shift Or Keys.V
                    Return ClickIfEnabled(PasteBeforeToolStripMenuItem)
                Case Keys.Delete
                    Return ClickIfEnabled(DeleteToolStripMenuItem)
                Case Keys.Control Or Keys.A
                    ' Ctrl+A toggles the answer key here, not Select All, because it is reached
                    ' only when no text control has the focus.
                    Return ClickIfEnabled(AnswerKeyToolStripMenuItem)
            End Select
        End If
        ' Keys that were not handled, including a disabled item's shortcut, go on to the normal
        ' processing.
        Return MyBase.ProcessCmdKey(msg, keyData)
    End Function

    ''' <summary>
    ''' An item counts as enabled only when its menu is enabled too.
    ''' </summary>
    Private Shared Function ClickIfEnabled(ByVal item As ToolStripMenuItem) As Boolean
        ' Walks up the chain of owner items. Undo under a disabled Edit menu, for example, returns
        ' False, and the key is passed on unused.
        Dim owner As ToolStripItem = item
        While owner IsNot Nothing
            If Not owner.Enabled Then
                Return False
            End If
            owner = owner.OwnerItem
        End While
        ' PerformClick raises the item's Click event, so the shortcut runs exactly the handler the
        ' menu would.
        item.PerformClick()
        Return True
    End Function

    Private Function IsEditingText() As Boolean
        Dim focused As Control = Me.ActiveControl
        ' Descends through nested containers, such as a document user control holding a text box,
        ' to the control that actually has the focus.
        While TypeOf focused Is ContainerControl AndAlso DirectCast(focused, ContainerControl).ActiveControl IsNot Nothing
            focused = DirectCast(focused, ContainerControl).ActiveControl
        End While
        ' TextBoxBase covers both TextBox and RichTextBox.
        If TypeOf focused Is TextBoxBase Then
            Return True
        End If
        ' An editable combo box counts as text editing. A DropDownList combo box takes no typed
        ' text, so it does not.
        Return TypeOf focused Is ComboBox AndAlso DirectCast(focused, ComboBox).DropDownStyle <> ComboBoxStyle.DropDownList
    End Function

#End Region

#Region "File"

    Private Sub NewToolStripMenuItem_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles NewToolStripMenuItem.Click
        NewDocument()
    End Sub

    Private Sub OpenToolStripMenuItem_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles OpenToolStripMenuItem.Click
        OpenDocumentDialog()
    End Sub

    Private Sub OpenRecentToolStripMenuItem_DropDownOpening(ByVal sender As Object, ByVal e As System.EventArgs) Handles OpenRecentToolStripMenuItem.DropDownOpening
        ' Rebuilt each time the menu opens, so the list always reflects the current recent
        ' documents.
        OpenRecentToolStripMenuItem.DropDownItems.Clear()
        For Each recent As RecentDocument In AppSettings.RecentDocuments
            Dim item As New ToolStripMenuItem(recent.FileName)
            ' The item shows only the file name. The folder appears as a tooltip, and the full
            ' path travels in Tag.
            item.ToolTipText = recent.FileFolder
            item.Tag = recent.FilePath
            AddHandler item.Click, AddressOf RecentDocumentItem_Click
            OpenRecentToolStripMenuItem.DropDownItems.Add(item)
        Next
        If OpenRecentToolStripMenuItem.DropDownItems.Count = 0 Then
            ' The placeholder item from the designer is added back, so the submenu is never shown
            ' empty.
            OpenRecentToolStripMenuItem.DropDownItems.Add(NoRecentDocumentsToolStripMenuItem)
        End If
    End Sub

    Private Sub RecentDocumentItem_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        ' Tag holds the full path set at 759. OpenDocument then runs its already-open and version
        ' checks on it.
        OpenDocument(CStr(DirectCast(sender, ToolStripMenuItem).Tag))
    End Sub

    ''' <summary>
    ''' Lists the quick documents saved in the Quick Documents folder, with their thumbnails.
    ''' </summary>
    Private Sub QuickDocumentsToolStripMenuItem_DropDownOpening(ByVal sender As Object, ByVal e As System.EventArgs) Handles QuickDocumentsToolStripMenuItem.DropDownOpening
        QuickDocumentsToolStripMenuItem.DropDownItems.Clear()
        ' Listing happens only when the templates folder is known. Otherwise the placeholder is
        ' shown.
        Dim folder As String = FileUtilities.AcquireTemplatesFolder()
        If folder <> String.Empty Then
            For Each path As String In IO.Directory.GetFiles(folder, "*.mrd")
                Dim item As New ToolStripMenuItem(IO.Path.GetFileNameWithoutExtension(path))
                ' The 60 by 75 thumbnail has a page's portrait shape. ImageScaling None keeps it
                ' at that size in the menu.
                item.Image = ImageUtilities.GetThumbnailFromFile(path, 60, 75)
                item.ImageScaling = ToolStripItemImageScaling.None
                item.Tag = path
                AddHandler item.Click, AddressOf QuickDocumentItem_Click
                QuickDocumentsToolStripMenuItem.DropDownItems.Add(item)
            Next
        End If
        If QuickDocumentsToolStripMenuItem.DropDownItems.Count = 0 Then
            QuickDocumentsToolStripMenuItem.DropDownItems.Add(NoQuickDocumentsToolStripMenuItem)
        End If
    End Sub

    Private Sub QuickDocumentItem_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        ' True opens the file as a template, so it becomes a new untitled document and the quick
        ' document file is never overwritten.
        OpenDocument(CStr(DirectCast(sender, ToolStripMenuItem).Tag), True)
    End Sub

    ''' <summary>
    ''' Saves the document (Save As when asAs or when it has no file yet) and shows its new name on
    ''' its tab.
    ''' </summary>
    Private Sub SaveDocument(ByVal doc As UDocument, ByVal asAs As Boolean)
        Dim saved As Boolean
        If asAs Then
            ' Save As is chosen explicitly here. A document with no file also ends up in Save As
            ' through Save.
            saved = doc.SaveAs()
        Else
            saved = doc.Save()
        End If
        ' The tab text and tooltip change only after a successful save, because Save As may have
        ' given the document a new name and path.
        If saved Then
            Dim tab As DevComponents.DotNetBar.TabItem = FindTab(doc)
            tab.Text = doc.Title
            tab.Tooltip = doc.FilePath
        End If
        ' Runs whether or not the save succeeded, so a cancelled Save As leaves the Save item
        ' enabled.
        UpdateSaveButton()
    End Sub

    Private Sub SaveToolStripMenuItem_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles SaveToolStripMenuItem.Click
        Dim doc As UDocument = ActiveDocument()
        If doc IsNot Nothing Then
            SaveDocument(doc, False)
        End If
    End Sub

    Private Sub SaveAsToolStripMenuItem_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles SaveAsToolStripMenuItem.Click
        Dim doc As UDocument = ActiveDocument()
        If doc IsNot Nothing Then
            SaveDocument(doc, True)
        End If
    End Sub

    Private Sub SaveAsQuickDocumentToolStripMenuItem_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles SaveAsQuickDocumentToolStripMenuItem.Click
        Dim doc As UDocument = ActiveDocument()
        If doc IsNot Nothing Then
            ' Saving a quick document leaves this document's title, path and tab unchanged.
            doc.SaveAsTemplate()
        End If
    End Sub

    Private Sub PageSetupToolStripMenuItem_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles PageSetupToolStripMenuItem.Click
        Dim doc As UDocument = ActiveDocument()
        ' Bounds are re-read only after OK, because only then may the page size have changed.
        If doc IsNot Nothing AndAlso doc.PageSetup() = Windows.Forms.DialogResult.OK Then
            SetDocumentBounds(doc)
        End If
    End Sub

    Private Sub PrintToolStripMenuItem_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles PrintToolStripMenuItem.Click
        Dim doc As UDocument = ActiveDocument()
        If doc IsNot Nothing Then
            doc.Print()
        End If
    End Sub

    Private Sub CloseToolStripMenuItem_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles CloseToolStripMenuItem.Click
        CloseActiveDocument()
    End Sub

    Private Sub OptionsToolStripMenuItem_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles OptionsToolStripMenuItem.Click
        ShowPreferences(False)
    End Sub

    Private Sub ExitToolStripMenuItem_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ExitToolStripMenuItem.Click
        ' Close raises FormClosing, so the exit menu gives the same save prompts as closing the
        ' window.
        Me.Close()
    End Sub

#End Region

#Region "Edit"

    Private Sub UndoToolStripMenuItem_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles UndoToolStripMenuItem.Click
        Dim doc As UDocument = ActiveDocument()
        ' Checked again here, because pulling from an empty stack would leave the document without
        ' data.
        If doc Is Nothing OrElse doc.UndoRedo.UndoStack.Count = 0 Then
            Return
        End If
        doc.Undo()
        ' Undo can change sections, the selection and both stacks, so every button is recomputed.
        UpdateAllButtons()
    End Sub

    Private Sub RedoToolStripMenuItem_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles RedoToolStripMenuItem.Click
        Dim doc As UDocument = ActiveDocument()
        If doc Is Nothing OrElse doc.UndoRedo.RedoStack.Count = 0 Then
            Return
        End If
        doc.Redo()
        UpdateAllButtons()
    End Sub

    Private Sub CutToolStripMenuItem_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles CutToolStripMenuItem.Click
        Dim doc As UDocument = ActiveDocument()
        If doc Is Nothing Then
            Return
        End If
        Cursor.Current = Cursors.WaitCursor
        ' The cut item replaces whatever was on the shared clipboard, for every document.
        ClipboardItem = doc.CutSelectedObject()
        UpdateAllButtons()
        Cursor.Current = Cursors.Default
    End Sub

    Private Sub CopyToolStripMenuItem_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles CopyToolStripMenuItem.Click
        Dim doc As UDocument = ActiveDocument()
        If doc Is Nothing Then
            Return
        End If
        ' Copying leaves the document unchanged, so only the edit and move buttons are refreshed,
        ' not undo or save.
        ClipboardItem = doc.CopyActiveObject()
        UpdateEditButtons()
        UpdateMoveButtons()
    End Sub

    Private Sub PasteAfterToolStripMenuItem_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles PasteAfterToolStripMenuItem.Click
        PasteClipboardItem(PastePositionEnumeration.PasteAfter)
    End Sub

    Private Sub PasteBeforeToolStripMenuItem_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles PasteBeforeToolStripMenuItem.Click
        PasteClipboardItem(PastePositionEnumeration.PasteBefore)
    End Sub

    Private Sub PasteClipboardItem(ByVal position As PastePositionEnumeration)
        Dim doc As UDocument = ActiveDocument()
        ' Both are checked, because the shared clipboard stays empty until something has been cut
        ' or copied.
        If doc Is Nothing OrElse ClipboardItem Is Nothing Then
            Return
        End If
        Cursor.Current = Cursors.WaitCursor
        ' The same clipboard object is passed on each time, so it can be pasted repeatedly.
        doc.PasteObject(ClipboardItem, position)
        UpdateAllButtons()
        Cursor.Current = Cursors.Default
    End Sub

    Private Sub DeleteToolStripMenuItem_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles DeleteToolStripMenuItem.Click
        Dim doc As UDocument = ActiveDocument()
        If doc Is Nothing Then
            Return
        End If
        Cursor.Current = Cursors.WaitCursor
        ' DeleteObject acts on the document's own selection, which is why no object is passed.
        doc.DeleteObject()
        UpdateAllButtons()
        Cursor.Current = Cursors.Default
    End Sub

    Private Sub MoveUpToolStripMenuItem_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles MoveUpToolStripMenuItem.Click
        Dim doc As UDocument = ActiveDocument()
        If doc IsNot Nothing Then
            ' Only the undo buttons are refreshed after a move.
            doc.MoveItemUp()
            UpdateUndoButtons()
        End If
    End Sub

    Private Sub MoveDownToolStripMenuItem_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles MoveDownToolStripMenuItem.Click
        Dim doc As UDocument = ActiveDocument()
        If doc IsNot Nothing Then
            doc.MoveItemDown()
            UpdateUndoButtons()
        End If
    End Sub

#End Region

#Region "Insert"

    ''' <summary>
    ''' One submenu per ListCategory. The edition filter is the one documents apply when they are
    ''' opened (UDocument.IsValidElement): Facts shows only FactsSet entries, Basic only BasicSet
    ''' entries, and every other edition all of them.
    ''' </summary>
    Private Sub BuildExerciseSetMenu()
        ' Cleared first, because the menu is built only once, at start-up.
        ExerciseSetToolStripMenuItem.DropDownItems.Clear()
        ' Maps each category name to its submenu. A submenu is created for the first set of its
        ' category, so submenus appear in the order of their first set in Items.
        Dim categories As New Dictionary(Of String, ToolStripMenuItem)
        For Each setRef As SetReference In SetReferences.Items
            If IsSetInEdition(setRef) Then
                Dim categoryItem As ToolStripMenuItem = Nothing
                ' For example, sets A (category X), B (Y) and C (X) produce submenu X holding A
                ' and C, then submenu Y holding B.
                If Not categories.TryGetValue(setRef.ListCategory, categoryItem) Then
                    categoryItem = New ToolStripMenuItem(setRef.ListCategory)
                    categories.Add(setRef.ListCategory, categoryItem)
                    ExerciseSetToolStripMenuItem.DropDownItems.Add(categoryItem)
                End If
                Dim item As New ToolStripMenuItem(setRef.ListName)
                AddHandler item.Click, AddressOf ExerciseSetItem_Click
                categoryItem.DropDownItems.Add(item)
            End If
        Next
    End Sub

    ''' <summary>
    ''' Select Case True takes the first True flag, so when Facts is set, BasicSet is never looked
    ''' at.
    ''' </summary>
    Private Shared Function IsSetInEdition(ByVal setRef As SetReference) As Boolean
        Select Case True
            Case MyGlobalVariables.Facts
                Return setRef.FactsSet
            Case MyGlobalVariables.Basic
                Return setRef.BasicSet
            Case Else
                Return True
        End Select
    End Function

    Private Sub ExerciseSetItem_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        Dim doc As UDocument = ActiveDocument()
        If doc Is Nothing Then
            Return
        End If
        Cursor.Current = Cursors.WaitCursor
        ' The item caption is the set's ListName, which AddSetElement receives directly.
        doc.AddSetElement(DirectCast(sender, ToolStripMenuItem).Text, False)
        UpdateAllButtons()
        Cursor.Current = Cursors.Default
    End Sub

    Private Sub SectionItem_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles _
        OneColumnSectionToolStripMenuItem.Click, TwoColumnSectionToolStripMenuItem.Click, AutoColumnSectionToolStripMenuItem.Click
        Dim doc As UDocument = ActiveDocument()
        If doc Is Nothing Then
            Return
        End If
        ' Else covers the AutoColumn item, the third sender listed in Handles.
        If sender Is OneColumnSectionToolStripMenuItem Then
            doc.AddSection(SectionTypeEnumeration.OneColumn)
        ElseIf sender Is TwoColumnSectionToolStripMenuItem Then
            doc.AddSection(SectionTypeEnumeration.TwoColumn)
        Else
            doc.AddSection(SectionTypeEnumeration.AutoColumn)
        End If
        UpdateAllButtons()
    End Sub

    ''' <summary>
    ''' The item captions are the exact names AddDesignElement accepts.
    ''' </summary>
    Private Sub DesignElementItem_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles _
        HorizontalLineToolStripMenuItem.Click, TextBlockToolStripMenuItem.Click, TitleToolStripMenuItem.Click, _
        VerticalSpaceToolStripMenuItem.Click, NumberLineToolStripMenuItem.Click, FractionLineToolStripMenuItem.Click
        Dim doc As UDocument = ActiveDocument()
        If doc Is Nothing Then
            Return
        End If
        ' Passing the caption ties each item's text to a name AddDesignElement accepts. Renaming
        ' an item also changes what it asks for.
        doc.AddDesignElement(DirectCast(sender, ToolStripMenuItem).Text)
        UpdateAllButtons()
    End Sub

    Private Sub CustomTextToolStripMenuItem_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles CustomTextToolStripMenuItem.Click
        Dim doc As UDocument = ActiveDocument()
        If doc Is Nothing Then
            Return
        End If
        ' Custom text has its own method, with no name passed.
        doc.AddCustomTextDesignElement()
        UpdateAllButtons()
    End Sub

    Private Sub PictureToolStripMenuItem_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles PictureToolStripMenuItem.Click
        Dim doc As UDocument = ActiveDocument()
        If doc Is Nothing Then
            Return
        End If
        Using editor As New FormPictureEditor
            ' Nothing is added when the editor produced no image, or when it was cancelled.
            If editor.ShowDialog(Me) = Windows.Forms.DialogResult.OK AndAlso editor.ModifiedImage IsNot Nothing Then
                ' The document gets a clone, so its image does not depend on the editor, which the
                ' Using block disposes.
                doc.AddPictureDesignElement(ImageUtilities.GetClonedImage(editor.ModifiedImage))
            End If
        End Using
        ' Runs even when the editor was cancelled.
        UpdateAllButtons()
    End Sub

    ''' <summary>
    ''' Lists the design groups saved in the Design Objects folder, with their thumbnails.
    ''' </summary>
    Private Sub DesignGroupToolStripMenuItem_DropDownOpening(ByVal sender As Object, ByVal e As System.EventArgs) Handles DesignGroupToolStripMenuItem.DropDownOpening
        DesignGroupToolStripMenuItem.DropDownItems.Clear()
        ' Unlike the templates folder, this path is built here and checked for existence before it
        ' is listed.
        Dim folder As String = FileUtilities.AcquireValriTecDocumentsPath() & "\Design Objects"
        If IO.Directory.Exists(folder) Then
            For Each path As String In IO.Directory.GetFiles(folder, "*.dsg")
                Dim item As New ToolStripMenuItem(IO.Path.GetFileNameWithoutExtension(path))
                ' Design groups get square 60 by 60 thumbnails, shown unscaled.
                item.Image = ImageUtilities.GetThumbnailFromFile(path, 60, 60)
                item.ImageScaling = ToolStripItemImageScaling.None
                item.Tag = path
                AddHandler item.Click, AddressOf DesignGroupItem_Click
                DesignGroupToolStripMenuItem.DropDownItems.Add(item)
            Next
        End If
        If DesignGroupToolStripMenuItem.DropDownItems.Count = 0 Then
            ' The designer placeholder is added back when no .dsg files exist.
            DesignGroupToolStripMenuItem.DropDownItems.Add(NoDesignGroupsToolStripMenuItem)
        End If
    End Sub

    Private Sub DesignGroupItem_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        Dim doc As UDocument = ActiveDocument()
        If doc Is Nothing Then
            Return
        End If
        Cursor.Current = Cursors.WaitCursor
        ' Tag holds the full .dsg path set at 1064.
        doc.LoadDesignGroup(CStr(DirectCast(sender, ToolStripMenuItem).Tag))
        UpdateAllButtons()
        Cursor.Current = Cursors.Default
    End Sub

    Private Sub SaveDesignGroupToolStripMenuItem_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles SaveDesignGroupToolStripMenuItem.Click
        Dim doc As UDocument = ActiveDocument()
        If doc IsNot Nothing Then
            ' The naming and file writing happen inside SaveDesignGroup. No menu state changes
            ' afterwards.
            doc.SaveDesignGroup()
        End If
    End Sub

#End Region

#Region "Exercise sets"

    Private Sub GenerateSetToolStripMenuItem_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles GenerateSetToolStripMenuItem.Click
        Dim doc As UDocument = ActiveDocument()
        If doc IsNot Nothing Then
            ' GenerateSet replaces the values of one set, and UpdateAllButtons then refreshes save
            ' and undo.
            doc.GenerateSet()
            UpdateAllButtons()
        End If
    End Sub

    ''' <summary>
    ''' Asks first, with the document context menu's warning.
    ''' </summary>
    Private Sub GenerateAllSetsToolStripMenuItem_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles GenerateAllSetsToolStripMenuItem.Click
        Dim doc As UDocument = ActiveDocument()
        If doc Is Nothing Then
            Return
        End If
        ' Generating all sets starts only after Yes. No or closing the box changes nothing.
        If Utilities.ShowWarningMessageYesNo("New exercise values will be generated for all exercise sets in the document and any custom edits will be lost." & vbCrLf & vbCrLf & "Do you want to continue?") = Windows.Forms.DialogResult.Yes Then
            doc.GenerateSets()
            UpdateAllButtons()
        End If
    End Sub

    Private Sub ShuffleSetToolStripMenuItem_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ShuffleSetToolStripMenuItem.Click
        Dim doc As UDocument = ActiveDocument()
        If doc IsNot Nothing Then
            ' ShuffleSet works on one set, and ShuffleSets on every set in the document.
            doc.ShuffleSet()
            UpdateAllButtons()
        End If
    End Sub

    Private Sub ShuffleAllSetsToolStripMenuItem_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ShuffleAllSetsToolStripMenuItem.Click
        Dim doc As UDocument = ActiveDocument()
        If doc IsNot Nothing Then
            doc.ShuffleSets()
            UpdateAllButtons()
        End If
    End Sub

    Private Sub AnswerKeyToolStripMenuItem_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles AnswerKeyToolStripMenuItem.Click
        Dim doc As UDocument = ActiveDocument()
        If doc Is Nothing Then
            Return
        End If
        ' The document toggles its key first, and then the set is flipped the same way.
        doc.ShowKey()
        ' Remove returns False when the ID is absent, and the ID is then added. The first click
        ' adds it and the second removes it.
        If Not m_answerKeyShown.Remove(doc.ID) Then
            m_answerKeyShown.Add(doc.ID)
        End If
        ' Set directly for this document, so the check mark changes without a full button update.
        AnswerKeyToolStripMenuItem.Checked = m_answerKeyShown.Contains(doc.ID)
    End Sub

    Private Sub AnswerBanksItem_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles _
        ShowAnswerBanksToolStripMenuItem.Click, HideAnswerBanksToolStripMenuItem.Click
        Dim doc As UDocument = ActiveDocument()
        If doc IsNot Nothing Then
            ' One handler serves both items: the Show item passes True and the Hide item passes
            ' False.
            doc.ShowAnswerBanks(sender Is ShowAnswerBanksToolStripMenuItem)
            UpdateAllButtons()
        End If
    End Sub

    Private Sub AnswerLinesItem_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles _
        ShowAnswerLinesToolStripMenuItem.Click, HideAnswerLinesToolStripMenuItem.Click
        Dim doc As UDocument = ActiveDocument()
        If doc IsNot Nothing Then
            ' The same True and False split as the answer banks, for the Show and Hide answer-line
            ' items.
            doc.ApplySetAnswerLines(sender Is ShowAnswerLinesToolStripMenuItem)
            UpdateAllButtons()
        End If
    End Sub

#End Region

#Region "Format"

    Private Sub HeaderToolStripMenuItem_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles HeaderToolStripMenuItem.Click
        ' The button refresh runs after the dialog even on Cancel or when no document is open. In
        ' those cases it only recomputes the same states.
        OpenHeaderFooterDialog(True)
        UpdateAllButtons()
    End Sub

    Private Sub FooterToolStripMenuItem_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles FooterToolStripMenuItem.Click
        OpenHeaderFooterDialog(False)
        UpdateAllButtons()
    End Sub

    Private Sub FontsToolStripMenuItem_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles FontsToolStripMenuItem.Click
        Dim doc As UDocument = ActiveDocument()
        If doc Is Nothing Then
            Return
        End If
        Using dialog As New FormFontFormat
            If dialog.ShowDialog(Me) = Windows.Forms.DialogResult.OK Then
                ' The seven Apply To boxes are read the same way as in the font-colour handler.
                Dim applyTo As Structures.ApplyFormatChange = AcquireApplyTo(dialog.CheckBoxExercises, dialog.CheckBoxNumbering, _
                    dialog.CheckBoxInstructions, dialog.CheckBoxAnswerBanks, dialog.CheckBoxTextBlocks, dialog.CheckBoxTitles, dialog.CheckBoxQuotes)
                ' The font is taken from the sample label, so whatever the sample shows is what
                ' gets applied.
                doc.ApplyFontChange(applyTo, dialog.LabelSampleText.Font)
                UpdateAllButtons()
            End If
        End Using
    End Sub

    Private Sub FontColorsToolStripMenuItem_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles FontColorsToolStripMenuItem.Click
        Dim doc As UDocument = ActiveDocument()
        If doc Is Nothing Then
            Return
        End If
        Using dialog As New FormFontColorFormat
            If dialog.ShowDialog(Me) = Windows.Forms.DialogResult.OK Then
                Dim applyTo As Structures.ApplyFormatChange = AcquireApplyTo(dialog.CheckBoxExercises, dialog.CheckBoxNumbering, _
                    dialog.CheckBoxInstructions, dialog.CheckBoxAnswerBanks, dialog.CheckBoxTextBlocks, dialog.CheckBoxTitles, dialog.CheckBoxQuotes)
                ' The colour comes from the picker button, for the same parts the font dialog
                ' would use.
                doc.ApplyFontColorChange(applyTo, dialog.ColorPickerButton1.SelectedColor)
                UpdateAllButtons()
            End If
        End Using
    End Sub

    ''' <summary>
    ''' The parts of the document a font or font colour change applies to, as ticked in the
    ''' dialog's Apply To boxes.
    ''' </summary>
    Private Shared Function AcquireApplyTo(ByVal exercises As CheckBox, ByVal numbering As CheckBox, ByVal instructions As CheckBox, _
        ByVal answerBanks As CheckBox, ByVal textBlocks As CheckBox, ByVal titles As CheckBox, ByVal quotes As CheckBox) As Structures.ApplyFormatChange
        ' A new structure each time, with every field set from a check box, so nothing carries
        ' over from an earlier call.
        Dim applyTo As New Structures.ApplyFormatChange
        applyTo.Exercises = exercises.Checked
        applyTo.Numbering = numbering.Checked
        applyTo.Instructions = instructions.Checked
        applyTo.AnswerBanks = answerBanks.Checked
        applyTo.TextBlocks = textBlocks.Checked
        applyTo.Titles = titles.Checked
        applyTo.Quotes = quotes.Checked
        Return applyTo
    End Function

    ''' <summary>
    ''' The colour becomes the document's key colour and the default for new documents.
    ''' </summary>
    Private Sub KeyColorToolStripMenuItem_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles KeyColorToolStripMenuItem.Click
        Dim doc As UDocument = ActiveDocument()
        If doc Is Nothing Then
            Return
        End If
        Using dialog As New ColorDialog
            ' The dialog opens on the document's current key colour.
            dialog.Color = doc.DocumentData.Properties.MyKeyColor
            If dialog.ShowDialog(Me) = Windows.Forms.DialogResult.OK Then
                doc.DocumentData.Properties.MyKeyColor = dialog.Color
                ' Stored in the settings, so documents created later start with this colour.
                AppSettings.KeyColor = dialog.Color
                ' The document's property is set first, and ApplyKeyColorChange then redraws with
                ' the same colour.
                doc.ApplyKeyColorChange(dialog.Color)
                UpdateAllButtons()
            End If
        End Using
    End Sub

    Private Sub FormatToolStripMenuItem_DropDownOpening(ByVal sender As Object, ByVal e As System.EventArgs) Handles FormatToolStripMenuItem.DropDownOpening
        ' With no document there is nothing to reflect, and the menu is disabled by
        ' UpdateAllButtons anyway.
        Dim doc As UDocument = ActiveDocument()
        If doc Is Nothing Then
            Return
        End If
        ' The check marks are read from the active document each time the menu opens, so switching
        ' tabs shows that document's numbering.
        Dim numbering As NumberingSystemEnumeration = doc.DocumentData.Properties.Numbering
        NumberingNoneToolStripMenuItem.Checked = numbering = NumberingSystemEnumeration.None
        NumberingDocumentToolStripMenuItem.Checked = numbering = NumberingSystemEnumeration.Document
        NumberingExerciseSetToolStripMenuItem.Checked = numbering = NumberingSystemEnumeration.ExerciseSet
        NumberingExerciseSetLetterOnlyToolStripMenuItem.Checked = numbering = NumberingSystemEnumeration.ExerciseSetLetterOnly
        ' Numbering style is a separate group from the numbering system, so one item in each group
        ' is checked.
        Dim style As NumberingStyle = doc.DocumentData.Properties.NumberingStyle
        NumberingStylePeriodToolStripMenuItem.Checked = style = NumberingStyle.Period
        NumberingStyleParenthesisToolStripMenuItem.Checked = style = NumberingStyle.Parenthesis
        NumberingStyleCircleToolStripMenuItem.Checked = style = NumberingStyle.Circle
    End Sub

    ''' <summary>
    ''' The numbering system becomes the document's and the default for new documents.
    ''' </summary>
    Private Sub NumberingItem_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles _
        NumberingNoneToolStripMenuItem.Click, NumberingDocumentToolStripMenuItem.Click, _
        NumberingExerciseSetToolStripMenuItem.Click, NumberingExerciseSetLetterOnlyToolStripMenuItem.Click
        Dim doc As UDocument = ActiveDocument()
        If doc Is Nothing Then
            Return
        End If
        Dim numbering As NumberingSystemEnumeration
        If sender Is NumberingNoneToolStripMenuItem Then
            numbering = NumberingSystemEnumeration.None
        ElseIf sender Is NumberingDocumentToolStripMenuItem Then
            numbering = NumberingSystemEnumeration.Document
        ElseIf sender Is NumberingExerciseSetToolStripMenuItem Then
            numbering = NumberingSystemEnumeration.ExerciseSet
        Else
            ' Else covers the fourth sender listed in Handles, the letter-only item.
            numbering = NumberingSystemEnumeration.ExerciseSetLetterOnly
        End If
        doc.DocumentData.Properties.Numbering = numbering
        ' The settings copy is what new documents take as their default.
        AppSettings.Numbering = numbering
        ' Rebuilds every page so the numbers are redrawn.
        doc.RefreshNoElementsAndBuild()
        UpdateAllButtons()
    End Sub

    Private Sub NumberingStyleItem_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles _
        NumberingStylePeriodToolStripMenuItem.Click, NumberingStyleParenthesisToolStripMenuItem.Click, _
        NumberingStyleCircleToolStripMenuItem.Click
        Dim doc As UDocument = ActiveDocument()
        If doc Is Nothing Then
            Return
        End If
        Dim style As NumberingStyle
        If sender Is NumberingStylePeriodToolStripMenuItem Then
            style = NumberingStyle.Period
        ElseIf sender Is NumberingStyleParenthesisToolStripMenuItem Then
            style = NumberingStyle.Parenthesis
        Else
            ' Else covers the circle item, the third sender listed in Handles.
            style = NumberingStyle.Circle
        End If
        doc.DocumentData.Properties.NumberingStyle = style
        ' Kept as the default for new documents, like the numbering system.
        AppSettings.NumberingStyle = style
        doc.RefreshNoElementsAndBuild()
        UpdateAllButtons()
    End Sub

#End Region

#Region "View"

    ''' <summary>
    ''' The zoom is kept as the default for documents opened later.
    ''' </summary>
    Private Sub SetZoom(ByVal doc As UDocument, ByVal zoom As Integer)
        ' Values of zero or less are ignored, so neither the view nor the stored default changes.
        If zoom <= 0 Then
            Return
        End If
        doc.ProcessDocumentZoom(zoom)
        AppSettings.DocumentZoom = zoom
    End Sub

    Private Sub ZoomItem_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles _
        Zoom50ToolStripMenuItem.Click, Zoom70ToolStripMenuItem.Click, Zoom100ToolStripMenuItem.Click, _
        Zoom150ToolStripMenuItem.Click, Zoom200ToolStripMenuItem.Click
        Dim doc As UDocument = ActiveDocument()
        ' Val reads only the leading number, so "150%" gives 150 and a caption with no number
        ' gives 0, which SetZoom ignores.
        If doc IsNot Nothing Then
            ' The captions are the percentages, e.g. "150%".
            SetZoom(doc, CInt(Val(DirectCast(sender, ToolStripMenuItem).Text)))
        End If
    End Sub

    Private Sub FitWidthToolStripMenuItem_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles FitWidthToolStripMenuItem.Click
        Dim doc As UDocument = ActiveDocument()
        If doc IsNot Nothing Then
            ' The fit zoom is calculated from BoundsWidth, which SetDocumentBounds keeps equal to
            ' the page width.
            SetZoom(doc, doc.CalculateDocumentZoom("width"))
        End If
    End Sub

    Private Sub FitPageToolStripMenuItem_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles FitPageToolStripMenuItem.Click
        Dim doc As UDocument = ActiveDocument()
        If doc IsNot Nothing Then
            ' Fit Page also uses BoundsHeight, so both bounds must match the current page size.
            SetZoom(doc, doc.CalculateDocumentZoom("page"))
        End If
    End Sub

    Private Sub PageItem_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles _
        FirstPageToolStripMenuItem.Click, PreviousPageToolStripMenuItem.Click, _
        NextPageToolStripMenuItem.Click, LastPageToolStripMenuItem.Click
        Dim doc As UDocument = ActiveDocument()
        If doc Is Nothing Then
            Return
        End If
        If sender Is FirstPageToolStripMenuItem Then
            doc.NavigateFirst()
        ElseIf sender Is PreviousPageToolStripMenuItem Then
            doc.NavigatePrevious()
        ElseIf sender Is NextPageToolStripMenuItem Then
            doc.NavigateNext()
        Else
            ' Else covers the Last Page item, the fourth sender listed in Handles.
            doc.NavigateLast()
        End If
    End Sub

#End Region

#Region "Help"

    Private Sub HelpContentsToolStripMenuItem_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles HelpContentsToolStripMenuItem.Click
        ' HelpFile starts with a backslash, because StartupPath has no trailing separator.
        Help.ShowHelp(Me, Application.StartupPath & HelpFile, HelpNavigator.TableOfContents)
    End Sub

    ''' <summary>
    ''' Shows or hides the start page over the documents; with no document open it stays.
    ''' </summary>
    Private Sub StartPageToolStripMenuItem_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles StartPageToolStripMenuItem.Click
        ' The start page is shown or hidden with documents open. It stays shown with no document;
        ' examples: visible with tabs hides it, visible with none keeps it, hidden shows it.
        ShowStartPage(Not UStartPageMain.Visible OrElse TabControlDocuments.Tabs.Count = 0)
    End Sub

    Private Sub CheckForUpdatesToolStripMenuItem_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles CheckForUpdatesToolStripMenuItem.Click
        ' Shown modally, with this window as owner.
        Using frm As New FormUpdate
            frm.ShowDialog(Me)
        End Using
    End Sub

    Private Sub AboutToolStripMenuItem_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles AboutToolStripMenuItem.Click
        ' Shown modally, like the update check, and disposed when it closes.
        Using frm As New FormAbout
            frm.ShowDialog(Me)
        End Using
    End Sub

    Private Sub WebsiteToolStripMenuItem_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles WebsiteToolStripMenuItem.Click
        ' Opens the product website in the default browser.
        Utilities.OpenInBrowser(New Uri("http://www.mathpublisher.example?utm_source=app&utm_medium=website&utm_campaign=appmath5"))
    End Sub

    Private Sub SupportToolStripMenuItem_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles SupportToolStripMenuItem.Click
        ' Opens the support site in the default browser.
        Utilities.OpenInBrowser(New Uri("http://support.mathpublisher.example"))
    End Sub

    Private Sub TutorialsToolStripMenuItem_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles TutorialsToolStripMenuItem.Click
        ' Opens the tutorials page in the default browser.
        Utilities.OpenInBrowser(New Uri("http://www.mathpublisher.example/learning/math5?utm_source=app&utm_medium=tutorials&utm_campaign=appmath5"))
    End Sub

    ''' <summary>
    ''' The same links, by edition, as the start page's Buy Now tile.
    ''' </summary>
    Private Sub BuyNowToolStripMenuItem_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles BuyNowToolStripMenuItem.Click
        ' An evaluation copy goes to the store. Facts and Basic go to the account page to upgrade.
        ' Any other edition does nothing, and its item is hidden anyway.
        Select Case True
            Case MyGlobalVariables.Evaluation
                Utilities.OpenInBrowser(New Uri("http://www.mathpublisher.example/store?utm_source=app&utm_medium=buy&utm_campaign=appmath5"))
            Case MyGlobalVariables.Facts, MyGlobalVariables.Basic
                Utilities.OpenInBrowser(New Uri("http://www.mathpublisher.example/customers/myaccount.aspx?utm_source=app&utm_medium=buy&utm_campaign=appmath5"))
        End Select
    End Sub

#End Region

#Region "Testing"

    Private Sub TestingToolStripMenuItem_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles TestingToolStripMenuItem.Click
        ' Same as Ctrl+Shift+T, which works regardless of menu state.
        RunTesting()
    End Sub

    ''' <summary>
    ''' Builds documents as FormTesting asks: per document the sections, and per section the design
    ''' elements and exercise sets, cycling through the section types, the six design elements and
    ''' the exercise sets of this edition; then generate-all and shuffle-all the given number of
    ''' times and, if ticked, the answer banks shown. Without Documents ticked the work goes into
    ''' the active document (a new one if none is open); without Sections into its active section.
    ''' The delay is read as seconds and waited after each element, generate-all and shuffle-all.
    ''' </summary>
    Private Sub RunTesting()
        ' A box that is not ticked gives a count of 0. Val turns text that is not a number into 0
        ' as well, so that step is skipped.
        Dim documents, sections, designElements, exerciseSets, generateAll, shuffleAll, delay As Integer
        Dim answerBanks As Boolean
        Using frm As New FormTesting
            If frm.ShowDialog(Me) <> Windows.Forms.DialogResult.OK Then
                Return
            End If
            documents = If(frm.CheckBoxDocuments.Checked, CInt(Val(frm.TextBoxDocuments.Text)), 0)
            sections = If(frm.CheckBoxSections.Checked, CInt(Val(frm.TextBoxSections.Text)), 0)
            designElements = If(frm.CheckBoxDesignElements.Checked, CInt(Val(frm.TextBoxDesignElements.Text)), 0)
            exerciseSets = If(frm.CheckBoxExerciseSets.Checked, CInt(Val(frm.TextBoxExerciseSets.Text)), 0)
            generateAll = If(frm.CheckBoxGenerateAll.Checked, CInt(Val(frm.TextBoxGenerateAll.Text)), 0)
            shuffleAll = If(frm.CheckBoxShuffleAll.Checked, CInt(Val(frm.TextBoxShuffleAll.Text)), 0)
            ' The delay is entered in seconds. "1.5" gives 1500 milliseconds, and an empty box
            ' gives 0, which means no sleep.
            delay = CInt(Val(frm.ComboBoxSetDelay.Text) * 1000)
            answerBanks = frm.CheckBoxAnswerBanks.Checked
        End Using

        ' Filtered the same way as the Insert menu, so the test adds only sets this edition
        ' offers.
        Dim setNames As New List(Of String)
        For Each setRef As SetReference In SetReferences.Items
            If IsSetInEdition(setRef) Then
                setNames.Add(setRef.ListName)
            End If
        Next
        ' These are the captions of the Insert menu's design items, the names AddDesignElement
        ' accepts.
        Dim designNames() As String = {"Horizontal Line", "Text Block", "Title", "Vertical Space", "Number Line", "Fraction Line"}
        Dim sectionTypes() As SectionTypeEnumeration = {SectionTypeEnumeration.OneColumn, SectionTypeEnumeration.TwoColumn, SectionTypeEnumeration.AutoColumn}
        ' Both indexes carry on across sections and documents. With four elements per section, the
        ' second section starts at the fifth name, wraps to the first, and ends on the second
        ' name.
        Dim setIndex As Integer = 0
        Dim designIndex As Integer = 0

        ' Runs once when Documents is not ticked, so the work still happens in one document.
        For d As Integer = 1 To Math.Max(documents, 1)
            ' A new document is created for each pass when Documents is ticked, or once when no
            ' document is open.
            If documents > 0 OrElse ActiveDocument() Is Nothing Then
                NewDocument()
            End If
            ' NewDocument selects its new tab, so this is the newly made document, or otherwise
            ' the one already active.
            Dim doc As UDocument = ActiveDocument()
            For s As Integer = 1 To Math.Max(sections, 1)
                If sections > 0 Then
                    ' Section types cycle from OneColumn within each document. The fourth section
                    ' of a document is OneColumn again.
                    doc.AddSection(sectionTypes((s - 1) Mod sectionTypes.Length))
                End If
                For i As Integer = 1 To designElements
                    doc.AddDesignElement(designNames(designIndex Mod designNames.Length))
                    designIndex += 1
                    WaitForTesting(delay)
                Next
                For i As Integer = 1 To exerciseSets
                    ' True is passed here, where the Insert menu passes False.
                    doc.AddSetElement(setNames(setIndex Mod setNames.Count), True)
                    setIndex += 1
                    WaitForTesting(delay)
                Next
            Next
            ' Generate-all and shuffle-all run once per document, after all its sections, not once
            ' per section.
            For i As Integer = 1 To generateAll
                doc.GenerateSets()
                WaitForTesting(delay)
            Next
            For i As Integer = 1 To shuffleAll
                doc.ShuffleSets()
                WaitForTesting(delay)
            Next
            If answerBanks Then
                ' The answer banks are shown for each document that was built, when the box is
                ' ticked.
                doc.ShowAnswerBanks(True)
            End If
        Next
        ' A single button refresh at the end covers all the documents and changes made above.
        UpdateAllButtons()
    End Sub

    Private Shared Sub WaitForTesting(ByVal milliseconds As Integer)
        ' DoEvents lets the window repaint and handle messages between steps, so the progress is
        ' visible. The sleep that follows blocks the interface for the whole delay.
        Application.DoEvents()
        If milliseconds > 0 Then
            Threading.Thread.Sleep(milliseconds)
        End If
    End Sub

#End Region

End Class
