' Backs an options dialog that shows and edits the shared settings held in
' FormWorkspace.AppSettings. Load copies each setting into its control, and the OK handler copies
' the controls back, runs any reset the user ticked, and then refreshes the save-reminder timer,
' the active number-word set and the spelling dictionary from the new values. The reset helpers
' delete XML files from the application data folder. Because every member reads or writes
' FormWorkspace.AppSettings directly, changes take effect in memory at once, with no separate
' apply step.
Imports System.IO
Imports System.Security

Public Class FormOptions

    Private Sub FPreferences_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load

        ' HorizontalDivisionFormat 0, 1 and 2 map to obelus, colon and slash. Any other value
        ' leaves all three buttons unchecked.
        Select Case FormWorkspace.AppSettings.HorizontalDivisionFormat

            Case 0
                Me.RadioButtonObelus.Checked = True

            Case 1
                Me.RadioButtonColon.Checked = True

            Case 2
                Me.RadioButtonSlash.Checked = True

        End Select

        ' Any nonzero VerticalDivisionFormat shows as the Spanish layout, matching the 0 or 1 that
        ' the OK handler writes back.
        If FormWorkspace.AppSettings.VerticalDivisionFormat = 0 Then
            Me.RadioButtonStandard.Checked = True
        Else
            Me.RadioButtonSpanish.Checked = True
        End If

        Me.TextBoxMultiplicationOf.Text = FormWorkspace.AppSettings.MultiplicationOfFormat

        ComboBoxBackupInterval.Items.Add("No Reminder")
        ComboBoxBackupInterval.Items.Add("5 Minutes")
        ComboBoxBackupInterval.Items.Add("10 Minutes")
        ComboBoxBackupInterval.Items.Add("15 Minutes")
        ' The stored BackupInterval is used directly as an index into the four entries added just
        ' above, so it must be 0 to 3. For example, 2 selects "10 Minutes".
        ComboBoxBackupInterval.SelectedIndex = FormWorkspace.AppSettings.BackupInterval

        CheckBoxAutoCheck.Checked = FormWorkspace.AppSettings.AutoSpellchecker

        CheckBoxDigitGrouping.Checked = FormWorkspace.AppSettings.DigitGrouping

        ' Setting the index here raises SelectedIndexChanged, which sets the Edit button's enabled
        ' state for the saved set before the form appears.
        ComboBoxNumberWordSets.SelectedIndex = FormWorkspace.AppSettings.NumberWordsSelected

        LoadDictionaries()

    End Sub

    ''' <summary>
    ''' Binding the list to DataSource selects its first entry. The saved dictionary name then
    ''' replaces that selection only if SpellingUtilities accepts it, so an unknown saved name falls
    ''' back to the first dictionary.
    ''' </summary>
    Public Sub LoadDictionaries()

        ' Rapidspell Object
        Dim Dictionaries As ArrayList
        Dictionaries = SpellingUtilities.GetAvailableSpellCheckDictionaries()

        ComboBoxDictionaries.DataSource = Dictionaries

        ' Set the SpellCheckLanguage
        ' ------------------------------------------------------------------------------
        If (SpellingUtilities.IsValidDictionary(FormWorkspace.AppSettings.SpellingDictionaryName)) Then
            ComboBoxDictionaries.Text = FormWorkspace.AppSettings.SpellingDictionaryName
        End If

    End Sub

    Private Sub ButtonOk_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonOk.Click

        ' The Boolean holds True. Each Case compares True with a radio button's Checked value, so
        ' the first checked button picks the format. If none is checked, the format stays
        ' unchanged.
        Dim direct As Boolean = 1

        Select Case direct

            Case Me.RadioButtonObelus.Checked
                FormWorkspace.AppSettings.HorizontalDivisionFormat = 0
            Case Me.RadioButtonColon.Checked
                FormWorkspace.AppSettings.HorizontalDivisionFormat = 1
            Case Me.RadioButtonSlash.Checked
                FormWorkspace.AppSettings.HorizontalDivisionFormat = 2

        End Select

        If Me.RadioButtonStandard.Checked Then
            FormWorkspace.AppSettings.VerticalDivisionFormat = 0
        Else
            FormWorkspace.AppSettings.VerticalDivisionFormat = 1
        End If


        ' Check to determine what things need to be reset:
        ' ------------------------------------------------ 
        If Me.CheckBoxResetApplication.Checked = True Then
            ResetApplication()
        End If
        If Me.CheckBoxResetDocument.Checked = True Then
            ResetDocument()
        End If
        If Me.CheckBoxResetExerciseSets.Checked = True Then
            ResetExerciseSets()
        End If

        FormWorkspace.AppSettings.MultiplicationOfFormat = Me.TextBoxMultiplicationOf.Text

        ' Update the settings
        ' -------------------------------------------------------------
        FormWorkspace.AppSettings.BackupInterval = ComboBoxBackupInterval.SelectedIndex

        ' Set the timer
        ' -------------------------------------------------------------
        FormWorkspace.SetSaveReminderInterval(Me.ComboBoxBackupInterval.SelectedIndex)

        FormWorkspace.AppSettings.AutoSpellchecker = Me.CheckBoxAutoCheck.Checked

        FormWorkspace.AppSettings.SpellingDictionaryName = Me.ComboBoxDictionaries.Text

        FormWorkspace.AppSettings.DigitGrouping = Me.CheckBoxDigitGrouping.Checked

        FormWorkspace.AppSettings.NumberWordsSelected = Me.ComboBoxNumberWordSets.SelectedIndex

        ' This runs after NumberWordsSelected is updated so that it processes the newly chosen
        ' set. Likewise, the dictionary load below comes after SpellingDictionaryName is set.
        StringUtilities.ProcessCurrentlyActiveNumberWordSet()

        SpellingUtilities.LoadSpellCheckDictionary()

    End Sub

    ''' <summary>
    ''' This deletes the saved application settings file from the application data folder and leaves
    ''' the in-memory AppSettings as they are.
    ''' </summary>
    Private Shared Sub ResetApplication()

        Dim appDataFile As String = String.Empty
        appDataFile = FileUtilities.AcquireApplicationDataPath() & "\appsettings.xml"

        If System.IO.File.Exists(appDataFile) Then
            System.IO.File.Delete(appDataFile)
        End If

        ' Set the global flag so we don't save changes when the application closes
        ' ------------------------------------------------------------------------------ 
        FormWorkspace.BlockSaveAppSettings = True

    End Sub

    Private Shared Sub ResetDocument()

        ' Reset Print Settings
        ' Blow away current Application AppSettings.PrintSettings
        Dim appDataFile As String = String.Empty
        appDataFile = FileUtilities.AcquireApplicationDataPath() & "\docsettings.xml"

        ' Block the backup, delete the file data on disk, kill the in-memory copy
        If System.IO.File.Exists(appDataFile) Then

            ClearGlobalPrintSettings()

            System.IO.File.Delete(appDataFile)

        End If

    End Sub

    ''' <summary>
    ''' This resets the print settings to empty names, zero sizes and margins, and portrait
    ''' orientation.
    ''' </summary>
    Private Shared Sub ClearGlobalPrintSettings()

        ' Set AppSettings print settings back to 0
        FormWorkspace.AppSettings.PrintSettings.PrinterName = String.Empty
        FormWorkspace.AppSettings.PrintSettings.PaperName = String.Empty
        FormWorkspace.AppSettings.PrintSettings.PaperSourceName = String.Empty
        FormWorkspace.AppSettings.PrintSettings.PaperWidth = 0
        FormWorkspace.AppSettings.PrintSettings.PaperHeight = 0
        FormWorkspace.AppSettings.PrintSettings.BoundsWidth = 0
        FormWorkspace.AppSettings.PrintSettings.BoundsHeight = 0
        FormWorkspace.AppSettings.PrintSettings.Landscape = False
        FormWorkspace.AppSettings.PrintSettings.MarginsLeft = 0
        FormWorkspace.AppSettings.PrintSettings.MarginsTop = 0
        FormWorkspace.AppSettings.PrintSettings.MarginsRight = 0
        FormWorkspace.AppSettings.PrintSettings.MarginsBottom = 0

    End Sub

    Private Shared Sub ResetExerciseSets()

        ' Get the file listing for the %appdata%/Math Resource Studio directory
        ' -------------------------------------------------------------------------
        Dim fileInfoList As FileInfo()
        Dim di As DirectoryInfo = New DirectoryInfo(FileUtilities.AcquireApplicationDataPath())

        ' If the folder cannot be listed for any of these reasons, the method returns without
        ' deleting anything.
        Try
            fileInfoList = di.GetFiles
        Catch e As SecurityException
            Return
        Catch e As ArgumentNullException
            Return
        Catch e As DirectoryNotFoundException
            Return
        End Try

        Dim fi As FileInfo
        For Each fi In fileInfoList
            ' Every .xml file in the folder is deleted except the two settings files, which the
            ' other resets handle. The extension test is case-sensitive, so a file ending in
            ' ".XML" is kept.
            If fi.Extension = ".xml" And fi.Name <> "appsettings.xml" And fi.Name <> "docsettings.xml" Then
                fi.Delete()
            End If
        Next

    End Sub

    Private Sub ButtonNumberWordsEdit_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonNumberWordsEdit.Click

        Dim nw As NumberWords

        ' Indexes 3 to 5 select the three editable alternate sets. Lower indexes never reach here
        ' because the Edit button is disabled for them.
        Select Case Me.ComboBoxNumberWordSets.SelectedIndex

            Case 3
                nw = FormWorkspace.AppSettings.NumberWordsAlternate1
            Case 4
                nw = FormWorkspace.AppSettings.NumberWordsAlternate2
            Case 5
                nw = FormWorkspace.AppSettings.NumberWordsAlternate3

        End Select

        Dim answer As DialogResult

        Using mydlg As New FormEditNumberWords(nw)

            answer = mydlg.ShowDialog()

            ' If the results are good, save them!
            ' Save the new Number Words XML file
            ' -------------------------------------------------------
            If answer = Windows.Forms.DialogResult.OK Then
                nw = mydlg.SelectedNumberWords
            End If

        End Using

    End Sub

    Private Sub ComboBoxNumberWordSets_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ComboBoxNumberWordSets.SelectedIndexChanged

        ' Indexes 0 to 2 are the sets that cannot be edited, so editing is offered only for 3 and
        ' above.
        If Me.ComboBoxNumberWordSets.SelectedIndex < 3 Then
            Me.ButtonNumberWordsEdit.Enabled = False
        Else
            Me.ButtonNumberWordsEdit.Enabled = True
        End If

    End Sub
End Class
