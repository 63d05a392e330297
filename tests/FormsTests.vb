Imports System.Reflection
Imports System.Drawing.Printing
Imports DevComponents.DotNetBar
Imports ZallaLor.MathResourceStudio5.DocData
Imports ZallaLor.MathResourceStudio5.MyMath

''' <summary>
''' The forms: every form and user control whose layout lives in a .resx opens, and the main window
''' runs a document through the commands a user clicks.
''' </summary>
Public Class FormsTests
    Inherits ProgramTest

    Private Const AnyAccess As BindingFlags = BindingFlags.NonPublic Or BindingFlags.Public Or BindingFlags.Instance

    ''' <summary>It needs an open document; MainWindowRunsADocumentThroughItsCommands covers it.</summary>
    Private Const PrintDialogName As String = "ZallaLor.MathResourceStudio5.FormPrintDialog"

#Region "Helpers"

    ''' <summary>
    ''' Closes any message box the code under test shows, which would otherwise block the run, and
    ''' keeps its text so that the test can fail on it.
    ''' </summary>
    Private Shared Function MessageWatch(ByVal shown As List(Of String)) As Timer
        Dim watch As New Timer With {.Interval = 300}
        AddHandler watch.Tick, Sub()
                                   For Each box As Form In Application.OpenForms.Cast(Of Form)().Where(Function(f) f.GetType().Name.Contains("MessageBox")).ToList()
                                       shown.Add(String.Join(" ", box.Controls.Cast(Of Control)().Select(Function(c) c.Text)) & " " & box.Text)
                                       box.Close()
                                   Next
                               End Sub
        watch.Start()
        Return watch
    End Function

    Private Shared Sub Pump()
        For i As Integer = 1 To 5
            Application.DoEvents()
        Next
    End Sub

    ''' <summary>Clicks a DotNetBar item through the strip item that shows it, as a user's click does.</summary>
    Private Shared Sub ClickItem(ByVal item As BaseItem)
        Dim view As ToolStripItem = CType(GetType(BaseItem).GetProperty("View", AnyAccess).GetValue(item), ToolStripItem)
        Assert.True(view.Visible AndAlso view.Enabled, item.Name & " cannot be clicked")
        Dim host As ToolStripControlHost = TryCast(view, ToolStripControlHost)
        If host Is Nothing Then
            view.PerformClick()
        Else
            GetType(Control).GetMethod("OnClick", AnyAccess).Invoke(host.Control, {System.EventArgs.Empty})
        End If
        Pump()
    End Sub

    ''' <summary>
    ''' Every object the sets of SetReferences hold once generated, and the objects held by the
    ''' items of their collections: the editors take these (a set's templates, names, values table).
    ''' Counting Money is left ungenerated: without its image folder it warns in a message box.
    ''' </summary>
    Private Shared Function SetData() As List(Of Object)
        StringUtilities.ProcessCurrentlyActiveNumberWordSet()
        ' Application.StartupPath is the test host's folder, which has no Dictionaries folder: with
        ' no dictionary named, the spelling forms load none instead of reporting the missing folder.
        FormWorkspace.AppSettings.SpellingDictionaryName = String.Empty
        Dim found As New List(Of Object)
        For Each setRef As SetReference In FormWorkspace.SetReferences.Items
            Dim exerciseSet As Element = CType(Utilities.CreateInstance("ZallaLor.MathResourceStudio5." & setRef.ClassName), Element)
            exerciseSet.BlockMessages = True
            If setRef.ClassName <> "Money.CountingMoney" Then exerciseSet.ExerciseSetGenerate()
            Collect(exerciseSet, found, 0)
        Next
        Return found
    End Function

    Private Shared Sub Collect(ByVal owner As Object, ByVal found As List(Of Object), ByVal depth As Integer)
        Dim t As Type = owner.GetType()
        While t IsNot Nothing
            For Each field As FieldInfo In t.GetFields(AnyAccess Or BindingFlags.DeclaredOnly)
                Dim value As Object = field.GetValue(owner)
                If value Is Nothing OrElse value.GetType().IsPrimitive OrElse TypeOf value Is String Then Continue For
                found.Add(value)
                If depth < 2 AndAlso TypeOf value Is IEnumerable Then
                    For Each member As Object In DirectCast(value, IEnumerable)
                        If member IsNot Nothing AndAlso Not member.GetType().IsPrimitive Then Collect(member, found, depth + 1)
                    Next
                End If
            Next
            t = t.BaseType
        End While
    End Sub

    ''' <summary>A held object of the type, a filled collection before an empty one; a text for the spell check.</summary>
    Private Shared Function Argument(ByVal type As Type, ByVal found As List(Of Object)) As Object
        If type Is GetType(String) Then Return "Ther are two mistakes in this sentense."
        Dim candidates = found.Where(Function(v) type.IsInstanceOfType(v)).ToList()
        Assert.True(candidates.Count > 0, "no set holds a " & type.Name)
        Return candidates.OrderBy(Function(v) If(TypeOf v Is ICollection AndAlso DirectCast(v, ICollection).Count = 0, 1, 0)).First()
    End Function

    Private Shared Function FormsWithResx() As List(Of Type)
        Dim program As Assembly = GetType(FormWorkspace).Assembly
        Dim forms As New List(Of Type)
        For Each name As String In program.GetManifestResourceNames()
            If Not name.EndsWith(".resources") OrElse name = "ZallaLor.MathResourceStudio5.Resources.resources" Then Continue For
            Dim t As Type = program.GetType(name.Substring(0, name.Length - ".resources".Length))
            Assert.True(t IsNot Nothing AndAlso GetType(Control).IsAssignableFrom(t), name & " belongs to no form or control")
            forms.Add(t)
        Next
        Return forms
    End Function

#End Region

    <Fact>
    Public Sub EveryFormWithAResxOpens()
        Dim failures As New List(Of String)
        Dim shown As New List(Of String)
        Dim watch As Timer = MessageWatch(shown)
        Dim found As List(Of Object) = SetData()
        failures.AddRange(shown.Select(Function(text) "generating the sets shows: " & text))
        shown.Clear()
        Dim forms As List(Of Type) = FormsWithResx()
        Assert.Equal(111, forms.Count)
        For Each t As Type In forms.Where(Function(f) f.FullName <> PrintDialogName)
            Try
                ' The constructor the program calls: the one taking the set's data where there is one.
                Dim ctor As ConstructorInfo = t.GetConstructors(AnyAccess).OrderBy(Function(c) c.GetParameters().Length).Last()
                Dim opened As Control = CType(ctor.Invoke(ctor.GetParameters().Select(Function(p) Argument(p.ParameterType, found)).ToArray()), Control)
                Dim window As Form = TryCast(opened, Form)
                If window Is Nothing Then
                    window = New Form()
                    window.Controls.Add(opened)
                End If
                window.Show()
                Pump()
                Threading.Thread.Sleep(400)
                Pump()
                ' A message about missing assets (e.g. an empty clipart folder) is no resource fault.
                shown.Clear()
                Assert.True(opened.Controls.Count = 0 OrElse opened.Controls.Cast(Of Control).Any(Function(c) c.Width > 0 AndAlso c.Height > 0), "no control has a size")
                ' Dispose rather than Close: a close may ask about unsaved changes.
                window.Dispose()
            Catch ex As Exception
                failures.Add(t.Name & ": " & If(ex.InnerException, ex).ToString())
            End Try
        Next
        watch.Dispose()
        Assert.True(failures.Count = 0, String.Join(Environment.NewLine, failures))
    End Sub

    <Fact>
    Public Sub DeleteRowsRemovesExactlyTheSelectedRows()
        Using editor As New MakeABarGraph.DataItemsEditor(MakeABarGraph.MakeBarGraphUtilities.GetDefaultItems())
            editor.Show()
            Pump()
            Dim grid As DataGridView = editor.DataGridViewX1
            Dim names As Func(Of List(Of Object)) = Function() grid.Rows.Cast(Of DataGridViewRow)().Where(Function(r) Not r.IsNewRow).Select(Function(r) r.Cells(0).Value).ToList()
            Dim expected As List(Of Object) = names()
            grid.ClearSelection()
            For Each i As Integer In {0, 2, 3}
                grid.Rows(i).Selected = True
                expected.Remove(grid.Rows(i).Cells(0).Value)
            Next
            ClickItem(editor.ButtonItemDeleteRow)
            Assert.Equal(expected, names())
        End Using
    End Sub

    <Fact>
    Public Sub ShoppingItemsAddWithTwoRowsSelectedSelectsOnlyTheNewRow()
        Using editor As New Money.ShoppingItemsEditor(Money.ShoppingUtilities.GetDefaultShoppingItems())
            editor.Show()
            Pump()
            Dim grid As DataGridView = editor.DataGridView
            grid.ClearSelection()
            grid.Rows(0).Selected = True
            grid.Rows(2).Selected = True
            editor.TextBoxSingular.Text = "kiwi"
            editor.TextBoxPlural.Text = "kiwis"
            editor.TextBoxLowPrice.Text = "1"
            editor.TextBoxHighPrice.Text = "2"
            editor.btnAdd.PerformClick()
            Pump()
            Assert.Equal("kiwi", grid.Rows(grid.RowCount - 1).Cells(1).Value)
            Assert.Equal({grid.RowCount - 1}, grid.SelectedRows.Cast(Of DataGridViewRow)().Select(Function(r) r.Index).ToArray())
            Assert.Equal(String.Empty, editor.TextBoxSingular.Text)
        End Using
    End Sub

    <Fact>
    Public Sub ShoppingItemsDefaultsTakenForAFileOfAnotherKindFillTheGrid()
        Dim path As String = IO.Path.Combine(IO.Path.GetTempPath(), "FormsTests-other.xml")
        IO.File.WriteAllText(path, "<?xml version=""1.0""?><Other/>")
        Dim items As New MyCollections.TCollection(Of Money.ShoppingItem)
        items.Add(New Money.ShoppingItem With {.Singular = "kiwi", .Plural = "kiwis", .Active = True})
        ' Answers Yes to the offer of the default items, as the user does.
        Dim answerYes As New Timer With {.Interval = 300}
        AddHandler answerYes.Tick, Sub()
                                       For Each box As Form In Application.OpenForms.Cast(Of Form)().Where(Function(f) f.GetType().Name.Contains("MessageBox")).ToList()
                                           box.Controls.OfType(Of Button)().First(Function(b) b.Text.Replace("&", "") = "Yes").PerformClick()
                                       Next
                                   End Sub
        Using editor As New Money.ShoppingItemsEditor(items)
            editor.Show()
            Pump()
            answerYes.Start()
            ' The file the user picks in the Open dialog goes to OpenCollection.
            GetType(Money.ShoppingItemsEditor).GetMethod("OpenCollection", AnyAccess).Invoke(editor, {path})
            answerYes.Dispose()
            Pump()
            Dim shown As List(Of Object) = editor.DataGridView.Rows.Cast(Of DataGridViewRow)().Select(Function(r) r.Cells(1).Value).ToList()
            Assert.Equal(Money.ShoppingUtilities.GetDefaultShoppingItems().Select(Function(i) CObj(i.Singular)).ToList(), shown)
        End Using
        IO.File.Delete(path)
    End Sub

    <Fact>
    Public Sub TableDrillEditorsKeepTheValueOfAHeaderTooLargeForAnInteger()
        For Each editorType As Type In {GetType(TableDrillAdditionEditor), GetType(TableDrillSubtractionEditor), GetType(TableDrillMultiplicationEditor), GetType(TableDrillDivisionEditor)}
            Dim table As New ValuesTable
            table.Build(Enumerations.OperationsEnumeration.Addition, 3, 3)
            table.Cells(1).Value = 4
            Using editor As Form = CType(Activator.CreateInstance(editorType, table), Form)
                editor.Show()
                Pump()
                ' "9e9" fits the three-character box when pasted and reads as a number, but is too
                ' large for an Integer. Enter accepts the dialog while the box still has focus, so its
                ' Leave need not have reset the text before Edit calls UpdateValuesTable.
                editor.Controls.Find("tblLayout", True)(0).Controls(1).Text = "9e9"
                Dim drill As Object = editor
                Assert.Same(table, drill.UpdateValuesTable())
                Assert.Equal(4, table.Cells(1).Value)
            End Using
        Next
    End Sub

    <Fact>
    Public Sub MainWindowRunsADocumentThroughItsCommands()
        FormWorkspace.BlockSaveAppSettings = True
        ' Application.StartupPath is the test host's folder, which has no Dictionaries folder: with
        ' no dictionary named, start loads none instead of reporting the missing folder.
        FormWorkspace.AppSettings.SpellingDictionaryName = String.Empty
        Dim workspace As FormWorkspace = ZallaLor.MathResourceStudio5.My.MyProject.Forms.FormWorkspace
        Dim path As String = IO.Path.Combine(IO.Path.GetTempPath(), "FormsTests.mrd")
        ' Start warns once in this host (no printer, no program folders beside it); the watch closes it.
        Dim shown As New List(Of String)
        Dim watch As Timer = MessageWatch(shown)
        Try
            workspace.Show()
            Pump()
            Assert.True(workspace.UStartPageMain.Visible)

            ' The start page's New tile opens a document tab.
            ClickItem(workspace.UStartPageMain.MetroTileItemNew)
            Assert.False(workspace.UStartPageMain.Visible)
            Assert.Equal(1, workspace.MyDocuments.Count)
            Dim doc As UDocument = CType(workspace.TabControlDocuments.SelectedTab.Tag, UDocument)

            ' Insert > exercise set, as the menu builds it from SetReferences.
            Dim setItem As ToolStripItem = workspace.ExerciseSetToolStripMenuItem.DropDownItems.OfType(Of ToolStripMenuItem)() _
                .SelectMany(Function(category) category.DropDownItems.OfType(Of ToolStripMenuItem)()) _
                .First(Function(item) item.Text = "Advanced Addition")
            setItem.PerformClick()
            For i As Integer = 1 To 20
                If doc.DocumentPages.Pages.Count > 1 Then Exit For
                setItem.PerformClick()
            Next
            Pump()
            Dim added As ExerciseSet = Assert.IsType(Of AdvancedAddition)(doc.ElementPropertyGrid.CurrentObject)
            Assert.NotEmpty(added.Items)
            Assert.True(doc.IsChanged)

            ' The options pane holds the property sheet beside the page, and its buttons act on it.
            Assert.True(doc.Bar1.Visible AndAlso doc.Bar1.Width > 0 AndAlso doc.ElementPropertyGrid.Visible)
            doc.ToolStripButtonCollapseAll.PerformClick()
            Assert.False(doc.ElementPropertyGrid.FirstProperty.Property.Expanded)
            doc.ToolStripButtonExpandAll.PerformClick()
            Assert.True(doc.ElementPropertyGrid.FirstProperty.Property.Expanded)

            ' The navigation bar moves between the pages.
            Dim pages As Integer = doc.DocumentPages.Pages.Count
            Assert.True(pages > 1, "twenty sets fill no second page")
            ClickItem(doc.ButtonItemNavigateFirst)
            Assert.Equal("1 of " & pages, doc.LabelNavigatePosition.Text)
            ClickItem(doc.ButtonItemNavigateNext)
            Assert.Equal("2 of " & pages, doc.LabelNavigatePosition.Text)

            ' The print dialog opens on the document and takes a click; closing keeps the copy
            ' settings only when that box is ticked.
            Using dialog As New FormPrintDialog
                dialog.PrepareDialog(doc.MyPrintDocument, pages)
                dialog.Show()
                Pump()
                Dim before As Boolean = dialog.CheckBoxItemSaveCopySettings.Checked
                ClickItem(dialog.CheckBoxItemSaveCopySettings)
                Assert.NotEqual(before, dialog.CheckBoxItemSaveCopySettings.Checked)
                dialog.Close()
                Assert.Equal(Not before, FormWorkspace.AppSettings.MyPrintDialogSettings.SaveCopySettings)
            End Using

            ' Saved, the document closes without asking, and the start page returns.
            doc.FilePath = path
            workspace.SaveToolStripMenuItem.PerformClick()
            Assert.False(doc.IsChanged)
            Assert.True(IO.File.Exists(path))
            workspace.CloseToolStripMenuItem.PerformClick()
            Pump()
            Assert.Empty(workspace.MyDocuments)
            Assert.True(workspace.UStartPageMain.Visible)
        Finally
            workspace.Close()
            watch.Dispose()
            IO.File.Delete(path)
        End Try
    End Sub

    <Fact>
    Public Sub PrintDialogStaysOpenOnARefusedPageRangeAndPrintsTheCorrectedOne()
        Dim shown As New List(Of String)
        Dim watch As Timer = MessageWatch(shown)
        Using dialog As New FormPrintDialog, secondPress As New Timer With {.Interval = 500}
            dialog.MyPrinterSettings.MinimumPage = 1
            dialog.MyPrinterSettings.MaximumPage = 1
            dialog.ComboBoxItemPages.SelectedItem = dialog.ComboItemSpecificPages
            dialog.TextBoxItemPagesFrom.Text = "1"
            dialog.TextBoxItemPagesTo.Text = "5"
            ' Print is the dialog's accept button; the corrected press comes from the dialog's message loop,
            ' as a user's second click does.
            AddHandler secondPress.Tick, Sub()
                                             secondPress.Stop()
                                             dialog.TextBoxItemPagesTo.Text = "1"
                                             dialog.AcceptButton.PerformClick()
                                         End Sub
            AddHandler dialog.Shown, Sub()
                                         dialog.AcceptButton.PerformClick()
                                         secondPress.Start()
                                     End Sub
            Dim result As DialogResult = dialog.ShowDialog()
            watch.Dispose()
            Assert.Equal(1, shown.Count)
            Assert.Equal(DialogResult.OK, result)
            Assert.Equal(1, dialog.MyPrinterSettings.ToPage)
        End Using
    End Sub

End Class
