' Loads a collection of text entries from an XML file into a list view, and lets the user copy one
' into a text box by picking it or drawing one at random. The dialog can also sort the list, open
' another collection file or run the collection editor. The constructor loads the default
' collection file if it exists. m_collectionFilePath records the loaded file so that OpenList and
' ShowEditor can pass it to ShowList, which rebuilds the list from the file.
Imports System.Xml

Namespace Dialogs
Public Class CustomTextSelector

    ''' <summary>
    ''' Path of the collection file now shown; it stays empty until a file has been loaded, and
    ''' ShowEditor reloads only when it is set.
    ''' </summary>
    Private m_collectionFilePath As String = String.Empty

    Public Sub New()

        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        ' Keeps entries in file order until the user asks for a sort.
        ListViewExCollection.Sorting = SortOrder.None
        Dim newFileName As String = FileUtilities.AcquireCustomTextFilePath
        ' When the default file is missing, the path stays empty and the list starts blank.
        If System.IO.File.Exists(newFileName) Then
            m_collectionFilePath = newFileName
            ShowList(m_collectionFilePath)
        End If

        'Add any initialization after the InitializeComponent() call
        Me.KeyPreview = True
    End Sub

    Private Sub CustomTextSelector_Load(ByVal sender As Object, _
                                        ByVal e As System.EventArgs) Handles Me.Load

        'set the default text color from the deserialized program settings
        '
        Me.ForeColor = FontUtilities.GetTextStyleColor

    End Sub

    Private Sub ButtonItemOpen_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonItemOpen.Click
        OpenList()
    End Sub

    'RETRIEVE A RANDOM RESPONSE FROM THE COLLECTION
    '
    Private Sub ButtonItemRandom_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ButtonItemRandom.Click
        ShowRandomText()
    End Sub

    Private Sub ButtonItemSort_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonItemSort.Click
        SortCustomText()
    End Sub

    Private Sub ButtonItemEdit_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonItemEdit.Click
        ShowEditor()
    End Sub

    'SHOW THE HELP TOPICS
    '
    Private Sub MenuHelpTopics_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        Help.ShowHelp(Me, Application.StartupPath & FormWorkspace.HelpFile, HelpNavigator.Topic, "/Custom_Text_Dialog.htm")
    End Sub

    Private Sub ShowEditor()

        ' The editor is modal, so the reload below runs only after it closes and shows any changes
        ' saved to the current file.
        Dim newEditor As New FormEditCustomText
        newEditor.ShowDialog()
        newEditor.Dispose()

        If m_collectionFilePath <> String.Empty Then
            ShowList(m_collectionFilePath)
        End If

    End Sub

    'SHOW A COLLECTION FILE
    '
    Private Sub OpenList()

        Dim objOpenFileDialog As New OpenFileDialog
        With objOpenFileDialog
            .ValidateNames = True
            .InitialDirectory = FileUtilities.AcquireCustomTextDirectory()
            .Filter = "Custom Text (*.vqr)|*.vqr"

            'get the new file path
            '
            If .ShowDialog() = _
                Windows.Forms.DialogResult.OK Then
                ' The chosen path becomes the current collection and is also stored in the
                ' application settings.
                m_collectionFilePath = .FileName
                If m_collectionFilePath IsNot Nothing Then
                    FormWorkspace.AppSettings.CustomTextFile = m_collectionFilePath
                Else
                    ' Cancelling or getting no file name leaves the current list and path as they
                    ' were.
                    Exit Sub 'ABORT
                End If
            Else
                Exit Sub 'ABORT
            End If
        End With
        objOpenFileDialog.Dispose()

        Utilities.PauseForEvents(100)

        ShowList(m_collectionFilePath)

    End Sub

    ''' <summary>
    ''' Reads the file into a DataSet and lists the first column of every row of the first table.
    ''' Any of the caught read errors shows a message naming the file and returns with the old items
    ''' still shown. The Finally block restores the cursor on every exit path, including those early
    ''' returns.
    ''' </summary>
    Public Sub ShowList(ByVal filePath As String)

        Try

            Cursor.Current = Cursors.WaitCursor

            'Do not sort the items
            '
            ListViewExCollection.Sorting = SortOrder.None

            'The source file is an XML file.
            '
            Dim newDataset As New DataSet
            ' The invariant culture keeps DataSet parsing independent of the user's regional
            ' settings.
            newDataset.Locale = System.Globalization.CultureInfo.InvariantCulture
            Try
                Dim readerSettings As New XmlReaderSettings
                ' DTDs are refused and no resolver is set, so no external content is fetched while
                ' reading. A file containing a DTD fails with an XmlException, which the handlers
                ' below report.
                readerSettings.DtdProcessing = DtdProcessing.Prohibit
                readerSettings.XmlResolver = Nothing
                Using reader As XmlReader = XmlReader.Create(filePath, readerSettings)
                    newDataset.ReadXml(reader)
                End Using
            Catch ex As Security.SecurityException
                Utilities.ShowErrorMessage( _
                    My.Resources.MessageTheCustomTextCollectionFile1 & _
                    System.IO.Path.GetFileName(filePath) & _
                    My.Resources.MessageTheCustomTextCollectionFile2)
                Exit Sub
            Catch ex As UriFormatException
                Utilities.ShowErrorMessage( _
                    My.Resources.MessageTheCustomTextCollectionFile1 & _
                    System.IO.Path.GetFileName(filePath) & _
                    My.Resources.MessageTheCustomTextCollectionFile2)
                Exit Sub
            Catch ex As DataException
                Utilities.ShowErrorMessage( _
                    My.Resources.MessageTheCustomTextCollectionFile1 & _
                    System.IO.Path.GetFileName(filePath) & _
                    My.Resources.MessageTheCustomTextCollectionFile2)
                Exit Sub
            Catch ex As XmlException
                Utilities.ShowErrorMessage( _
                    My.Resources.MessageTheCustomTextCollectionFile1 & _
                    System.IO.Path.GetFileName(filePath) & _
                    My.Resources.MessageTheCustomTextCollectionFile2)
                Exit Sub
            Catch ex As System.IO.IOException
                Utilities.ShowErrorMessage( _
                    My.Resources.MessageTheCustomTextCollectionFile1 & _
                    System.IO.Path.GetFileName(filePath) & _
                    My.Resources.MessageTheCustomTextCollectionFile2)
                Exit Sub
            Catch ex As UnauthorizedAccessException
                Utilities.ShowErrorMessage( _
                    My.Resources.MessageTheCustomTextCollectionFile1 & _
                    System.IO.Path.GetFileName(filePath) & _
                    My.Resources.MessageTheCustomTextCollectionFile2)
                Exit Sub
            Catch ex As ArgumentException
                Utilities.ShowErrorMessage( _
                    My.Resources.MessageTheCustomTextCollectionFile1 & _
                    System.IO.Path.GetFileName(filePath) & _
                    My.Resources.MessageTheCustomTextCollectionFile2)
                Exit Sub
            End Try

            'Refresh
            '
            Dim newText As String = String.Empty
            Dim row As System.Data.DataRow

            ' XML that yields no table leaves the previous items in place.
            If Not (newDataset.Tables.Count >= 1) Then Exit Sub
            Dim sourceTable As DataTable = newDataset.Tables(0)
            With ListViewExCollection

                ' BeginUpdate and EndUpdate suppress redrawing while the items are cleared and
                ' re-added in bulk.
                .BeginUpdate()
                .Items.Clear()
                For i As Integer = 0 To sourceTable.Rows.Count - 1

                    row = sourceTable.Rows(i)
                    ' Only the first column counts, so a row holding "Hello" and "x" adds just
                    ' "Hello".
                    newText = row(0).ToString
                    ListViewExCollection.Items.Add(newText.ToString)

                Next
                .EndUpdate()

            End With

        Finally
            Cursor.Current = Cursors.Default
        End Try

    End Sub

    'GET A RANDOM TEXT SELECTION
    '
    Public Sub ShowRandomText()

        With ListViewExCollection
            If .Items.Count > 0 Then
                ' Rnd returns a value of at least 0 and below 1, so the index falls between 0 and
                ' Count - 1. For example, with 5 items and Rnd at 0.83, 5 * 0.83 = 4.15 and Int
                ' gives 4, the last item.
                Dim selection As Integer = CType(Int(.Items.Count * Rnd()), Integer)
                Me.TextBoxXSelection.Text = .Items(selection).Text
            End If
        End With

    End Sub

    Private Sub SortCustomText()

        With ListViewExCollection
            ' Ascending order lasts only until the next ShowList, which resets Sorting to None so
            ' that reloaded items return to file order.
            .Sorting = SortOrder.Ascending
            .Sort()
        End With

    End Sub

    Private Sub ListViewExCollection_ItemSelectionChanged(ByVal sender As Object, ByVal e As System.Windows.Forms.ListViewItemSelectionChangedEventArgs) Handles ListViewExCollection.ItemSelectionChanged

        'get the new selection
        '
        With ListViewExCollection
            ' The event also fires on deselection, and this guard keeps the last chosen text in
            ' the box when nothing is selected.
            If .SelectedItems.Count > 0 Then
                TextBoxXSelection.Text = .SelectedItems(0).Text
            End If
        End With

    End Sub

    Private Sub ButtonOk_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonOk.Click
        ' Setting DialogResult on a modal form closes it and returns OK to the caller.
        Me.DialogResult = Windows.Forms.DialogResult.OK
    End Sub

End Class

End Namespace
