' A print dialog that works on its own PrinterSettings object instead of the document's.
' PrepareDialog must run first: it replaces that object with a clone of the document's settings,
' applies the document's page orientation, paper size and paper source, fills the copy, collate
' and page-range controls from saved app settings, and lists the installed printers. Picking a
' printer or editing its driver properties changes that same object and raises OnPrinterChanged.
' The Print button checks the page choice and writes FromPage and ToPage back into it. Closing the
' form saves the copy choices only when the save checkbox is ticked.
Imports System.Drawing.Printing, System.ComponentModel
Public Class FormPrintDialog

    'Dialog
    Public Event OnPrinterChanged As EventHandler(Of PrinterChangeEventArgs)
    ''' <summary>
    ''' Passes the dialog's current settings to subscribers, with this form as sender; both printer
    ''' handlers call it after changing MyPrinterSettings.
    ''' </summary>
    Public Sub DoPrinterChanged(ByVal printerSettings As PrinterSettings)
        RaiseEvent OnPrinterChanged(Me, New PrinterChangeEventArgs(printerSettings))
    End Sub

    ''' <summary>
    ''' Starts as a fresh PrinterSettings, so anything that runs before PrepareDialog works on the
    ''' system defaults.
    ''' </summary>
    Private _myPrinterSettings As New PrinterSettings
    Public Property MyPrinterSettings() As PrinterSettings
        Get
            Return _myPrinterSettings
        End Get
        Set(ByVal value As PrinterSettings)
            Me._myPrinterSettings = value
        End Set
    End Property

    ''' <summary>
    ''' Kept equal to IntegerInputDocuments.Value by PrepareDialog and by the control's ValueChanged
    ''' handler.
    ''' </summary>
    Private _documentCopies As Integer
    Public Property DocumentCopies() As Integer
        Get
            Return _documentCopies
        End Get
        Set(ByVal value As Integer)
            _documentCopies = value
        End Set
    End Property

    ''' <summary>
    ''' Kept equal to IntegerInputKeys.Value in the same two ways.
    ''' </summary>
    Private _answerKeyCopies As Integer
    Public Property AnswerKeyCopies() As Integer
        Get
            Return _answerKeyCopies
        End Get
        Set(ByVal value As Integer)
            _answerKeyCopies = value
        End Set
    End Property

    Private Sub FormPrintDialog_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        'Set font
        Me.Font = My.Forms.FormWorkspace.Font
    End Sub

    ''' <summary>
    ''' Fills the dialog from printDocument and saved app settings; call it before the form is
    ''' shown.
    ''' </summary>
    Public Sub PrepareDialog(ByVal printDocument As PrintDocument, ByVal numberOfPages As Integer)

        ' If cloning throws Win32Exception, MyPrinterSettings keeps its previous object and the
        ' steps below carry on with it.
        Try
            'Get a deep copy of the document's printersettings
            MyPrinterSettings = CType(Utilities.DeepClone(printDocument.PrinterSettings), PrinterSettings)
        Catch exception As ComponentModel.Win32Exception
        End Try

        Try
            'Set other printer settings
            Dim pageSettings As PageSettings = MyPrinterSettings.DefaultPageSettings
            pageSettings.Landscape = printDocument.DefaultPageSettings.Landscape
            pageSettings.PaperSize = printDocument.DefaultPageSettings.PaperSize
            pageSettings.PaperSource = printDocument.DefaultPageSettings.PaperSource
            Dim hdevmode As IntPtr = MyPrinterSettings.GetHdevmode(pageSettings)
            MyPrinterSettings.SetHdevmode(hdevmode)
            NativeMethods.GlobalFree(hdevmode)
        Catch exception As InvalidPrinterException
        Catch exception As NotImplementedException
            ' Mono has no DEVMODE; its DefaultPageSettings is one kept object, so the values set
            ' above already hold.
        End Try

        'Initialize settings for previous copy settings
        CheckBoxItemSaveCopySettings.Checked = My.Forms.FormWorkspace.AppSettings.MyPrintDialogSettings.SaveCopySettings

        'Collate
        If My.Forms.FormWorkspace.AppSettings.MyPrintDialogSettings.Collate = True Then
            ' Chooses between the two combo item instances that FormClosing compares against by
            ' reference.
            ComboBoxItemCollating.SelectedItem = ComboItemCollated
        Else
            ComboBoxItemCollating.SelectedItem = ComboItemUnCollated
        End If

        IntegerInputDocuments.Value = My.Forms.FormWorkspace.AppSettings.MyPrintDialogSettings.PrintDocuments
        IntegerInputKeys.Value = My.Forms.FormWorkspace.AppSettings.MyPrintDialogSettings.PrintAnswerKeys

        ' The properties are set directly as well, because ValueChanged does not fire when a
        ' control already holds the saved value.
        DocumentCopies = My.Forms.FormWorkspace.AppSettings.MyPrintDialogSettings.PrintDocuments
        AnswerKeyCopies = My.Forms.FormWorkspace.AppSettings.MyPrintDialogSettings.PrintAnswerKeys

        'Load pages 
        ComboBoxItemPages.SelectedItem = ComboItemAllPages

        ' The page boxes are filled from the workspace's current document, not from the
        ' printDocument argument. Their text only counts when "specific pages" is picked.
        Dim fromPage As Integer = My.Forms.FormWorkspace.MyDocuments.Item(My.Forms.FormWorkspace.CurrentDocumentId).MyPrintDocument.PrinterSettings.FromPage
        Dim toPage As Integer = My.Forms.FormWorkspace.MyDocuments.Item(My.Forms.FormWorkspace.CurrentDocumentId).MyPrintDocument.PrinterSettings.ToPage

        TextBoxItemPagesFrom.Text = CStr(fromPage)
        TextBoxItemPagesTo.Text = CStr(toPage)

        'Load printers
        LoadPrinters()
    End Sub

    ''' <summary>
    ''' Adds one item per installed printer, with the name padded by two spaces. The handlers trim
    ''' that padding before comparing names. If no name matches MyPrinterSettings.PrinterName,
    ''' nothing is selected.
    ''' </summary>
    Private Sub LoadPrinters()
        'Prepare printer combo box
        For Each strPrinter As String In PrinterSettings.InstalledPrinters
            ' A throwaway settings object, used only to ask whether this name is the system
            ' default printer.
            Dim curPS As New PrinterSettings
            curPS.PrinterName = strPrinter
            Dim comboItem = New DevComponents.Editors.ComboItem

            comboItem.Text = "  " & strPrinter

            'Change the icon to the default printer
            If curPS.IsDefaultPrinter Then
                comboItem.Image = My.Resources.PrinterDefault
            Else
                comboItem.Image = My.Resources.Printer2
            End If

            comboItem.TextLineAlignment = StringAlignment.Center
            ComboBoxItemPrinters.Items.Add(comboItem)
            If strPrinter = MyPrinterSettings.PrinterName Then
                ComboBoxItemPrinters.SelectedItem = comboItem
            End If
        Next
    End Sub

#Region " Button events "

    ''' <summary>
    ''' Mono closes a modal form as soon as its DialogResult is set, before a Click handler could
    ''' reset it, so the Print button has no DialogResult of its own: OK is set here once the page
    ''' choice passes; on any validation failure DialogResult stays None and the dialog stays open.
    ''' </summary>
    Private Sub ButtonXPrint_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonXPrint.Click
        'check pages choice
        Dim fromPage As Integer = MyPrinterSettings.FromPage
        Dim toPage As Integer = MyPrinterSettings.ToPage

        'Get min and max pages from the dialog's printer settings
        Dim minPage As Integer = MyPrinterSettings.MinimumPage
        Dim maxPage As Integer = MyPrinterSettings.MaximumPage

        ' A page value of 0 counts as unset. For example, FromPage 0 with MinimumPage 1 gives
        ' fromPage 1, and ToPage 0 with MaximumPage 10 gives toPage 10.
        If fromPage = 0 Then
            fromPage = minPage
        End If

        If toPage = 0 Then
            toPage = maxPage
        End If

        'Set page settings based on user input
        Select Case ComboBoxItemPages.SelectedIndex
            ' Index 0 means all pages: the full minimum-to-maximum range.
            Case 0
                fromPage = minPage
                toPage = maxPage
            ' With min 1 and max 10: "abc" fails parsing, 3 to 12 fails the range check, 5 to 2
            ' fails the order check. Each failure leaves DialogResult as None, so the dialog stays
            ' open.
            Case 1
                'Specific pages
                If Integer.TryParse(TextBoxItemPagesFrom.Text.Trim, fromPage) = False Then
                    Utilities.ShowWarningMessage("Value for 'from page' is not an integer. Please enter an integer value between " & minPage & " and " & maxPage & ".")
                    Me.DialogResult = Windows.Forms.DialogResult.None
                    Exit Sub
                End If

                If Integer.TryParse(TextBoxItemPagesTo.Text.Trim, toPage) = False Then
                    Utilities.ShowWarningMessage("Value for 'to page' is not an integer. Please enter an integer value between " & minPage & " and " & maxPage & ".")
                    Me.DialogResult = Windows.Forms.DialogResult.None
                    Exit Sub
                End If

                If fromPage < minPage Or fromPage > maxPage Or toPage < minPage Or toPage > maxPage Then
                    Utilities.ShowWarningMessage("Custom page range is not within the existing page range. Please enter a value between " & minPage & " and " & maxPage & ".")
                    Me.DialogResult = Windows.Forms.DialogResult.None
                    Exit Sub
                End If

                If fromPage > toPage Then
                    Utilities.ShowWarningMessage("Value for 'from page' is greater than value for 'to page'. Please enter a 'from page' that is not greater than the 'to page'.")
                    Me.DialogResult = Windows.Forms.DialogResult.None
                    Exit Sub
                End If
            ' Odd and even pages differ only in the start page (1 or 2), and both run to maxPage.
            ' Which of the two was picked is kept only in the combo's SelectedIndex.
            Case 2
                'Odd pages
                fromPage = 1
                toPage = maxPage
            Case 3
                'Even pages
                fromPage = 2
                toPage = maxPage
        End Select

        'Set printersettings properties
        MyPrinterSettings.FromPage = fromPage
        ' The chosen range is written only after every check has passed, so a rejected entry
        ' leaves the old FromPage and ToPage unchanged.
        MyPrinterSettings.ToPage = toPage
        Me.DialogResult = Windows.Forms.DialogResult.OK

    End Sub

    ''' <summary>
    ''' Opens the driver properties for the chosen printer, then announces the change. It does
    ''' nothing more than show a message when no printer is chosen or the settings are not valid.
    ''' </summary>
    Private Sub LabelItemPrinterProperties_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles LabelItemPrinterProperties.Click

        'Get selected printer from printer combobox
        If ComboBoxItemPrinters.SelectedIndex <> -1 Then
            'Update the printer settings copy if selected printer is not the same
            If MyPrinterSettings.PrinterName <> ComboBoxItemPrinters.Text.Trim Then
                ' The trimmed combo text is the printer name without the padding added in
                ' LoadPrinters.
                MyPrinterSettings.PrinterName = ComboBoxItemPrinters.Text.Trim
            End If

            If MyPrinterSettings.IsValid = True Then
                OpenPrinterPropertiesDialog(MyPrinterSettings)
                'Raise the event for the printer change
                DoPrinterChanged(MyPrinterSettings)
                ' The printer settings have already been changed and announced, so the cancel
                ' button is relabelled Close.
                ButtonCancel.Text = "Close"
            Else
                MsgBox("Invalid printer settings.", MsgBoxStyle.Information)
            End If
        Else
            'No printer selected
            MsgBox("Choose a printer.", MsgBoxStyle.Information)
        End If

    End Sub

    ''' <summary>
    ''' Locks a DEVMODE handle built from the settings and passes the same pointer as both input and
    ''' output, so DocumentProperties edits the buffer in place. The unlocked handle is then copied
    ''' back into both the printer settings and the default page settings before it is freed. The
    ''' call's result is not checked.
    ''' </summary>
    Private Sub OpenPrinterPropertiesDialog(ByVal settings As PrinterSettings)
        Dim hdevmode As IntPtr
        hdevmode = settings.GetHdevmode(settings.DefaultPageSettings)
        Dim modePtr As IntPtr
        modePtr = NativeMethods.GlobalLock(hdevmode)
        Dim result As Integer
        result = NativeMethods.DocumentProperties(Me.Handle, _
          IntPtr.Zero, settings.PrinterName, modePtr, modePtr, _
          14)
        ' The handle is unlocked before SetHdevmode reads it, and GlobalFree comes last, after
        ' both copies are made.
        result = NativeMethods.GlobalUnlock(hdevmode)
        settings.SetHdevmode(hdevmode)
        settings.DefaultPageSettings.SetHdevmode(hdevmode)
        NativeMethods.GlobalFree(hdevmode)
    End Sub

    Private Sub ComboBoxItemPrinters_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ComboBoxItemPrinters.Click
        ' Reacts to Click, not to a change of selection, and only when the trimmed name differs
        ' from the current one. This avoids raising the event again for the same printer.
        If ComboBoxItemPrinters.Text.Trim <> MyPrinterSettings.PrinterName Then
            MyPrinterSettings.PrinterName = ComboBoxItemPrinters.Text.Trim

            'Raise the event for the printer change
            DoPrinterChanged(MyPrinterSettings)
        End If

    End Sub

#End Region

#Region " Form events "
    ''' <summary>
    ''' Runs on every close, including Cancel. With the checkbox clear, only the flag is reset, and
    ''' the counts and collate value saved earlier stay as they are.
    ''' </summary>
    Private Sub FormPrintDialog_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles MyBase.FormClosing
        'Save copy settings
        If CheckBoxItemSaveCopySettings.Checked Then
            My.Forms.FormWorkspace.AppSettings.MyPrintDialogSettings.SaveCopySettings = True
            My.Forms.FormWorkspace.AppSettings.MyPrintDialogSettings.PrintDocuments = IntegerInputDocuments.Value
            My.Forms.FormWorkspace.AppSettings.MyPrintDialogSettings.PrintAnswerKeys = IntegerInputKeys.Value
            ' A reference comparison against the combo item that PrepareDialog selects for
            ' collated printing.
            If ComboBoxItemCollating.SelectedItem Is ComboItemCollated Then
                My.Forms.FormWorkspace.AppSettings.MyPrintDialogSettings.Collate = True
            Else
                My.Forms.FormWorkspace.AppSettings.MyPrintDialogSettings.Collate = False
            End If
        Else
            My.Forms.FormWorkspace.AppSettings.MyPrintDialogSettings.SaveCopySettings = False

        End If

    End Sub

    Private Sub IntegerInputDocuments_ValueChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles IntegerInputDocuments.ValueChanged
        ' Keeps DocumentCopies in step with the control whenever the user changes it.
        DocumentCopies = IntegerInputDocuments.Value
    End Sub

    Private Sub IntegerInputKeys_ValueChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles IntegerInputKeys.ValueChanged
        ' Keeps AnswerKeyCopies in step with its control in the same way.
        AnswerKeyCopies = IntegerInputKeys.Value
    End Sub
#End Region

End Class
