Imports System.Drawing.Imaging
Imports System.Reflection
Imports System.Runtime.InteropServices
Imports VisualHint.SmartPropertyGrid
Imports ZallaLor.MathResourceStudio5.DocData
Imports ZallaLor.MathResourceStudio5.Enumerations

''' <summary>
''' The document engine (pagination, header and footer, licence banner) driven through UDocument as
''' the workspace drives it, and the property sheet's edit path (MyPropertyGridCollection).
''' </summary>
Public Class EngineTests
    Inherits ProgramTest

    ''' <summary>
    ''' Includes both Instance and Static with both access levels, so the GetMethod call in
    ''' TypeIntoRow finds CommitText however it is declared.
    ''' </summary>
    Private Const AnyAccess As BindingFlags = BindingFlags.NonPublic Or BindingFlags.Public Or BindingFlags.Instance Or BindingFlags.Static

#Region "Helpers"

    ''' <summary>
    ''' A document set up as FormWorkspace.NewDocument does.
    ''' </summary>
    Private Shared Function NewDocument() As UDocument
        Dim doc As New UDocument()
        ' FormSetup runs before SetupNewDocument. The pagination test relies on the result having
        ' exactly one page, and the others rely on it having an active section.
        doc.FormSetup()
        doc.SetupNewDocument()
        Return doc
    End Function

    ''' <summary>Adds count sets of the list name to the active section, as the set gallery does.</summary>
    Private Shared Sub AddSets(ByVal doc As UDocument, ByVal listName As String, ByVal count As Integer)
        For i As Integer = 1 To count
            ' Every caller passes True here. The sets go to the active section and its active
            ' column, so a test that changes ActiveSegmentColumnIndex between calls steers the
            ' later sets.
            doc.AddSetElement(listName, True)
        Next
    End Sub

    ''' <summary>
    ''' Checks what every layout must hold: segments and items carry their page's index and lie
    ''' in the content area between header and footer, each item is placed once inside its element
    ''' segment, the items of a display row share one page, and every exercise is placed.
    ''' </summary>
    Private Shared Sub AssertLaidOut(ByVal doc As UDocument)
        ' Collects every item met on a page. A False from Add means an item was placed twice, and
        ' the last pass checks that every data item ended up in this set.
        Dim placed As New HashSet(Of Items.Item)
        For Each pg As Page In doc.DocumentPages.Pages
            ' The content area runs from InsideTop plus the header to InsideTop plus InsideHeight
            ' minus the footer. For example, InsideTop 50, header 40, InsideHeight 1000 and footer
            ' 30 give a content area from 90 to 1020, with both ends inclusive.
            Dim contentTop As Integer = pg.InsideTop + pg.HeaderHeight
            Dim contentBottom As Integer = pg.InsideTop + pg.InsideHeight - pg.FooterHeight
            For Each seg As PageSectionSegment In pg.SectionSegments
                Assert.Equal(pg.Index, seg.PageNumber)
                Assert.True(seg.Top >= contentTop AndAlso seg.Top + seg.Height <= contentBottom, "section segment outside the content area")
                For Each col As PageSectionColumn In seg.Columns
                    For Each es As PageElementSegment In col.ElementSegments
                        Assert.Equal(pg.Index, es.PageNumber)
                        Assert.Equal(col.Left, es.Left)
                        ' The bottom is checked against the section segment rather than the
                        ' column, so only the top edge is tied to the column.
                        Assert.True(es.Top >= col.Top AndAlso es.Top + es.Height <= seg.Top + seg.Height, "element segment outside its section segment")
                        For Each it As Items.Item In es.Items
                            Assert.True(placed.Add(it), "item placed twice")
                            Assert.Equal(pg.Index, it.PageNumber)
                            Assert.True(it.Top >= es.Top AndAlso it.Top + it.Height <= es.Top + es.Height, "item outside its element segment")
                        Next
                    Next
                Next
            Next
        Next
        ' Walks the display tree. Each row's items must give exactly one distinct page number, so
        ' a row is never split across pages. An empty row also fails, because Single needs exactly
        ' one value.
        For Each section As DisplaySection In doc.DocumentDisplay.Sections
            For Each column As DisplayColumn In section.Columns
                For Each element As DisplayElement In column.Elements
                    For Each row As DisplayRow In element.Rows
                        Assert.Single(row.MyItems.Select(Function(it) it.PageNumber).Distinct())
                    Next
                Next
            Next
        Next
        ' Any item of any data element that pagination left off every page fails here.
        For Each section As Section In doc.DocumentData.Sections
            For Each element As Element In section.DataElements
                For Each it As Items.Item In element.Items
                    Assert.Contains(it, placed)
                Next
            Next
        Next
    End Sub

    ''' <summary>The page drawn at zoom 1 as ARGB pixels, row by row.</summary>
    Private Shared Function Render(ByVal pg As Page, ByVal drawKey As Boolean, ByVal printing As Boolean) As Integer()
        ' The bitmap is cleared to white before drawing, so pixels that neither render paints
        ' compare equal between two calls.
        Using bmp As New Bitmap(pg.Width, pg.Height, PixelFormat.Format32bppArgb)
            Using g As Graphics = Graphics.FromImage(bmp)
                g.Clear(Color.White)
                ' Drawing at offset 0,0 with zoom 1.0 makes page coordinates equal pixel
                ' coordinates, which HeaderBand and the banner box rely on.
                pg.Draw(g, 0, 0, 1.0F, drawKey, printing)
            End Using
            ' For 32bpp ARGB each row is exactly Width*4 bytes, so copying Width*Height integers
            ' from Scan0 gives the rows back to back with no padding.
            Dim data As BitmapData = bmp.LockBits(New Rectangle(0, 0, bmp.Width, bmp.Height), ImageLockMode.ReadOnly, PixelFormat.Format32bppArgb)
            Dim pixels(bmp.Width * bmp.Height - 1) As Integer
            Marshal.Copy(data.Scan0, pixels, 0, pixels.Length)
            ' The bits are unlocked before the Using block disposes the bitmap.
            bmp.UnlockBits(data)
            Return pixels
        End Using
    End Function

    ''' <summary>The smallest rectangle holding every pixel that differs (empty when none does).</summary>
    Private Shared Function DiffBounds(ByVal a As Integer(), ByVal b As Integer(), ByVal width As Integer) As Rectangle
        ' The bounds start inverted. A right edge of -1 after the loop means no pixel differed.
        Dim left As Integer = Integer.MaxValue, top As Integer = Integer.MaxValue, right As Integer = -1, bottom As Integer = -1
        For i As Integer = 0 To a.Length - 1
            If a(i) <> b(i) Then
                ' Index i lies at column i Mod width and row i \ width. With width 100, index 250
                ' is x 50, y 2.
                left = Math.Min(left, i Mod width) : right = Math.Max(right, i Mod width)
                top = Math.Min(top, i \ width) : bottom = Math.Max(bottom, i \ width)
            End If
        Next
        If right < 0 Then Return Rectangle.Empty
        ' The right and bottom edges are exclusive. A single differing pixel at (50,2) gives a 1x1
        ' rectangle at 50,2. Both arrays are expected to have the same length.
        Return Rectangle.FromLTRB(left, top, right + 1, bottom + 1)
    End Function

    ''' <summary>The pixels of the header band of the page.</summary>
    Private Shared Function HeaderBand(ByVal doc As UDocument, ByVal pageIndex As Integer) As Integer()
        Dim pg As Page = doc.DocumentPages.Pages(pageIndex)
        ' Skips InsideTop whole rows, then takes HeaderHeight rows across the full page width.
        ' With width 800, InsideTop 50 and header 40, it skips 40000 pixels and takes 32000.
        Return Render(pg, False, False).Skip(pg.InsideTop * pg.Width).Take(pg.HeaderHeight * pg.Width).ToArray()
    End Function

    Private Shared Function ElementSegmentsOf(ByVal doc As UDocument) As List(Of PageElementSegment)
        ' Flattens pages, then section segments, then columns, then element segments. The list is
        ' therefore in page order, with the left column's segments before the right column's
        ' within each section segment.
        Return (From pg In doc.DocumentPages.Pages, seg In pg.SectionSegments, col In seg.Columns, es In col.ElementSegments Select es).ToList()
    End Function

#End Region

#Region "Pagination"

    <Fact>
    Public Sub OneColumnSetsContinueOnTheNextPageWithoutSplittingRows()
        Dim doc As UDocument = NewDocument()
        Assert.Single(doc.DocumentPages.Pages)
        AddSets(doc, "Basic Addition", 5)
        ' The last set, still active, grows past the end of the first page.
        CType(doc.AcquireActiveDataSection().AcquireActiveDataElement(), ExerciseSet).NumberOfExercises = 100
        ' Regenerates the active set at 100 exercises. The next call then adds a sixth set after
        ' it.
        doc.GenerateSet()
        AddSets(doc, "Basic Addition", 1)

        Assert.Equal(2, doc.DocumentPages.Pages.Count)
        AssertLaidOut(doc)
        Dim segments As List(Of PageElementSegment) = ElementSegmentsOf(doc)
        ' Seven segments for six elements. Elements 0 to 3 lie on page 0. Element 4 is split
        ' between the end of page 0 and the start of page 1, and element 5 follows it on page 1.
        Assert.Equal({0, 1, 2, 3, 4, 4, 5}, segments.Select(Function(es) es.DataElementIndex))
        Assert.Equal({0, 0, 0, 0, 0, 1, 1}, segments.Select(Function(es) es.PageNumber))
    End Sub

    <Fact>
    Public Sub TwoColumnSectionKeepsEachColumnsElementsAndAlwaysHasTwoColumns()
        Dim doc As UDocument = NewDocument()
        ' The section the sets land in is read back below as Sections(0).
        doc.AddSection(SectionTypeEnumeration.TwoColumn)
        AddSets(doc, "Basic Addition", 12)
        ' A click in the right column makes it the one new elements go to.
        doc.AcquireActiveDataSection().ActiveSegmentColumnIndex = 1
        AddSets(doc, "Basic Subtraction", 2)

        Assert.True(doc.DocumentPages.Pages.Count >= 2)
        AssertLaidOut(doc)
        Dim section As Section = doc.DocumentData.Sections(0)
        For Each pg As Page In doc.DocumentPages.Pages
            For Each seg As PageSectionSegment In pg.SectionSegments
                Assert.Equal(2, seg.Columns.Count)
                ' The right column starts at least ColumnSpacing past the left column's right
                ' edge.
                Assert.True(seg.Columns(1).Left >= seg.Columns(0).Left + seg.Columns(0).Width + section.ColumnSpacing)
                For columnIndex As Integer = 0 To 1
                    For Each es As PageElementSegment In seg.Columns(columnIndex).ElementSegments
                        ' Each element segment must sit in the column its data element is assigned
                        ' to, even after the left column runs onto a new page.
                        Assert.Equal(columnIndex, section.DataElements(es.DataElementIndex).AssignedColumnIndex)
                    Next
                Next
            Next
        Next
        ' The long left column goes on to the next page; the short right one stays on the first.
        Assert.NotEmpty(doc.DocumentPages.Pages(1).SectionSegments(0).Columns(0).ElementSegments)
        ' Exactly two segments, one for each subtraction set added after the switch to the right
        ' column.
        Assert.Equal(2, doc.DocumentPages.Pages(0).SectionSegments(0).Columns(1).ElementSegments.Count)
    End Sub

    <Fact>
    Public Sub AutoFlowSectionFillsTheLeftColumnThenTheRightThenTheNextPage()
        Dim doc As UDocument = NewDocument()
        doc.AddSection(SectionTypeEnumeration.AutoColumn)
        AddSets(doc, "Basic Addition", 20)

        Assert.True(doc.DocumentPages.Pages.Count >= 2)
        AssertLaidOut(doc)
        Dim first As PageSectionSegment = doc.DocumentPages.Pages(0).SectionSegments(0)
        Assert.Equal(2, first.Columns.Count)
        Assert.NotEmpty(first.Columns(0).ElementSegments)
        Assert.NotEmpty(first.Columns(1).ElementSegments)
        ' Reading left column, right column, next page gives the elements in their order.
        Dim order As List(Of Integer) = ElementSegmentsOf(doc).Select(Function(es) es.DataElementIndex).ToList()
        ' The order equals its sorted copy, so element indices never decrease along the reading
        ' order. The Distinct check then requires each of the 20 elements to appear, with any
        ' split pieces next to each other.
        Assert.Equal(order.OrderBy(Function(i) i), order)
        Assert.Equal(Enumerable.Range(0, 20), order.Distinct())
    End Sub

    <Fact>
    Public Sub EmptySectionGetsASegmentAndStartOnNewPageMovesItToANewPage()
        Dim doc As UDocument = NewDocument()
        AddSets(doc, "Basic Addition", 1)
        ' The new section follows the set on the same page, and it is still empty.
        doc.AddSection(SectionTypeEnumeration.OneColumn)

        Dim pages = doc.DocumentPages.Pages
        Assert.Single(pages)
        Assert.Equal({0, 1}, pages(0).SectionSegments.Select(Function(s) s.SectionIndex))
        ' Even with no elements, the section gets a segment of positive height.
        Assert.True(pages(0).SectionSegments(1).Height > 0)

        doc.DocumentData.Sections(1).StartOnNewPage = True
        ' The asserts below read the same pages collection fetched before this rebuild, so they
        ' rely on the rebuild updating that collection in place.
        doc.RefreshNoElementsAndBuild()
        Assert.Equal(2, pages.Count)
        Assert.Equal({0}, pages(0).SectionSegments.Select(Function(s) s.SectionIndex))
        Assert.Equal({1}, pages(1).SectionSegments.Select(Function(s) s.SectionIndex))
        ' On its new page the section starts right under the header, at the top of the content
        ' area.
        Assert.Equal(pages(1).InsideTop + pages(1).HeaderHeight, pages(1).SectionSegments(0).Top)
    End Sub

#End Region

#Region "Header and footer"

    <Fact>
    Public Sub HeaderTagsAreReplacedPerPageAndBandsShowFromTheirStartPage()
        Dim doc As UDocument = NewDocument()
        AddSets(doc, "Basic Addition", 12)
        Dim header As DocumentHeaderProperties = doc.DocumentData.Properties.Header
        ' A header StartPage of 1 shows the header from page index 0. A footer StartPage of 2
        ' leaves page index 0 without a footer, as the asserts below check.
        header.StartPage = 1
        header.Fields.Field1 = "Page <p>"
        header.Fields.Field2 = "<m> marks"
        header.Fields.Field3 = "<d>"
        doc.DocumentData.Properties.Footer.StartPage = 2
        doc.RefreshNoElementsAndBuild()

        Dim pages = doc.DocumentPages.Pages
        Assert.True(pages.Count >= 2)
        Assert.True(pages(0).HeaderHeight > 0 AndAlso pages(1).HeaderHeight > 0)
        Assert.Equal(0, pages(0).FooterHeight)
        Assert.True(pages(1).FooterHeight > 0)
        Dim tagged0 As Integer() = HeaderBand(doc, 0)
        Dim tagged1 As Integer() = HeaderBand(doc, 1)

        ' The same bands written out by hand: page number per page, the exercises of the document.
        Dim exercises As Integer = doc.DocumentData.Sections(0).DataElements.Cast(Of ExerciseSet).Sum(Function(es) es.Items.Count)
        header.Fields.Field2 = exercises & " marks"
        ' "d" is the short date pattern of the current culture, the format expected for the date
        ' tag.
        header.Fields.Field3 = Now.Date.ToString("d", Globalization.CultureInfo.CurrentCulture)
        header.Fields.Field1 = "Page 1"
        doc.RefreshNoElementsAndBuild()
        ' Each header band is compared pixel for pixel with the tagged render of the same page,
        ' after the page-number field has been written out for that page.
        Assert.Equal(HeaderBand(doc, 0), tagged0)
        header.Fields.Field1 = "Page 2"
        doc.RefreshNoElementsAndBuild()
        Assert.Equal(HeaderBand(doc, 1), tagged1)
    End Sub

#End Region

#Region "Licence banner"

    <Fact>
    Public Sub PrintingInTheEvaluationEditionBannersOnlySetsWhoseClassRequiresIt()
        Dim doc As UDocument = NewDocument()
        AddSets(doc, "Basic Addition", 1)
        AddSets(doc, "Multiple Addends", 1)
        ' Element 0 is the Basic Addition set, the one expected to carry the banner. Element 1 is
        ' the Multiple Addends set, expected to print without it.
        Dim limited As Element = doc.DocumentData.Sections(0).DataElements(0)
        ' A document or options file may carry the flag; it must not lift the banner.
        limited.OkToPrintForLimited = True
        doc.RefreshNoElementsAndBuild()

        Dim segments As List(Of PageElementSegment) = ElementSegmentsOf(doc)
        Dim limitedSegment As PageElementSegment = segments.Single(Function(es) es.DataElementIndex = 0)
        Dim limitedBox As New Rectangle(limitedSegment.Left, limitedSegment.Top, limitedSegment.Width, limitedSegment.Height)
        ' The segment's flag stays False even though the element's own flag was set True just
        ' above.
        Assert.False(limitedSegment.OkToPrintForLimited)
        Assert.True(segments.Single(Function(es) es.DataElementIndex = 1).OkToPrintForLimited)

        Dim pg As Page = doc.DocumentPages.Pages(0)
        For Each drawKey As Boolean In {False, True}
            ' The screen and print renders differ only where the banner is drawn. Their difference
            ' must be non-empty and lie inside the limited set's segment, whether or not the key
            ' is drawn.
            Dim banner As Rectangle = DiffBounds(Render(pg, drawKey, False), Render(pg, drawKey, True), pg.Width)
            Assert.False(banner.IsEmpty, "no banner on the printed page")
            Assert.True(limitedBox.Contains(banner), "banner outside the limited set")
        Next
    End Sub

#End Region

#Region "Property sheet"

    Private Shared Function FindRow(ByVal rows As PropertyEnumerator, ByVal label As String) As [Property]
        ' Depth-first search. It checks each sibling's display name, then recurses into that
        ' sibling's children before moving to the next sibling. It returns the first match in that
        ' order, or Nothing when no row matches.
        Dim e As PropertyEnumerator = rows.GetSiblingEnumerator()
        Do While e <> e.RightBound
            If e.Property.DisplayName = label Then Return e.Property
            Dim found As [Property] = FindRow(e.Children, label)
            If found IsNot Nothing Then Return found
            e.MoveNext()
        Loop
        Return Nothing
    End Function

    ''' <summary>What the row's in-place editor does on Enter with the typed text (Friend in the stand-in).</summary>
    Private Shared Function TypeIntoRow(ByVal grid As PropertyGrid, ByVal row As [Property], ByVal text As String) As Boolean
        ' Calls CommitText with the row and the typed text. Its Boolean result says whether the
        ' value was accepted.
        Return CBool(GetType(PropertyGrid).GetMethod("CommitText", AnyAccess).Invoke(grid, New Object() {row, text}))
    End Function

    <Fact>
    Public Sub EditingNumberOfExercisesInTheSheetRegeneratesTheSetAndRefusesOutOfRangeValues()
        Dim doc As UDocument = NewDocument()
        AddSets(doc, "Basic Addition", 1)
        Dim exerciseSet As ExerciseSet = CType(doc.DocumentData.Sections(0).DataElements(0), ExerciseSet)
        ' Adding a set makes it the sheet's current object, so the row found below edits this set.
        Assert.Same(exerciseSet, doc.ElementPropertyGrid.CurrentObject)
        Dim row As [Property] = FindRow(doc.ElementPropertyGrid.FirstProperty, "Number of Exercises")
        Assert.NotNull(row)
        ' A snapshot of the old items, used to show that the edit replaces them rather than
        ' resizing the list.
        Dim oldItems As List(Of Items.Item) = exerciseSet.Items.Cast(Of Items.Item).ToList()

        Assert.True(TypeIntoRow(doc.ElementPropertyGrid, row, "25"))
        Assert.Equal(25, exerciseSet.NumberOfExercises)
        Assert.Equal(25, exerciseSet.Items.Count)
        ' None of the 25 items is an old instance, so accepting the value regenerated the set.
        Assert.DoesNotContain(exerciseSet.Items.Cast(Of Items.Item), Function(it) oldItems.Contains(it))
        AssertLaidOut(doc)

        Dim newItems As List(Of Items.Item) = exerciseSet.Items.Cast(Of Items.Item).ToList()
        ' 101 and 0 are refused as out of range, and "many" as not a number. After each refusal
        ' the count and the very same item instances must be unchanged.
        For Each refused As String In {"101", "0", "many"}
            Assert.False(TypeIntoRow(doc.ElementPropertyGrid, row, refused))
        Next
        Assert.Equal(25, exerciseSet.NumberOfExercises)
        Assert.Equal(newItems, exerciseSet.Items.Cast(Of Items.Item))
    End Sub

#End Region

#Region "Copied elements"

    <Fact>
    Public Sub DeletingAPastedCopyLeavesTheOriginalDrawable()
        Dim doc As UDocument = NewDocument()
        doc.AddDesignElement("Title")
        Dim original As Element = doc.AcquireActiveDataSection().AcquireActiveDataElement()
        doc.PasteObject(doc.CopyActiveObject(), PastePositionEnumeration.PasteBefore)
        ' Removes the active object. The Single assertion shows that this was the pasted copy,
        ' leaving only the original.
        doc.DeleteObject()

        Assert.Same(original, doc.DocumentData.Sections(0).DataElements.Cast(Of Element).Single())
        doc.RefreshAllElementsAndBuild()
        ' A full rebuild and layout check shows that the original still draws after its copy is
        ' gone.
        AssertLaidOut(doc)
    End Sub

    <Fact>
    Public Sub DeletingATextBlockAfterAFontChangeLeavesTheOtherDrawable()
        Dim doc As UDocument = NewDocument()
        doc.AddDesignElement("Text Block")
        doc.AddDesignElement("Text Block")
        ' Only TextBlocks is set, so the 16-point font applies to the two text blocks. The active
        ' one is then deleted, and the other must still lay out.
        Dim applyTo As New Structures.ApplyFormatChange With {.TextBlocks = True}
        doc.ApplyFontChange(applyTo, FontUtilities.GetInitialDefaultFont(16))
        doc.DeleteObject()

        doc.RefreshAllElementsAndBuild()
        AssertLaidOut(doc)
    End Sub

#End Region

#Region "Rows and fonts"

    <Fact>
    Public Sub ZeroExercisesPerRowGivesEachExerciseItsOwnRow()
        Dim doc As UDocument = NewDocument()
        AddSets(doc, "Basic Addition", 1)
        Dim exerciseSet As ExerciseSet = CType(doc.DocumentData.Sections(0).DataElements(0), ExerciseSet)
        ' The count is held as a string. "0" is expected to put each exercise on its own row, so
        ' the exercises must have positive heights and distinct Top values.
        exerciseSet.ExercisesPerRow = "0"
        doc.RefreshAllElementsAndBuild()
        Dim exercises As List(Of Items.Exercise) = exerciseSet.Items.Cast(Of Items.Exercise).ToList()
        Assert.All(exercises, Sub(e) Assert.True(e.Height > 0))
        Assert.Equal(exercises.Count, exercises.Select(Function(e) e.Top).Distinct().Count())
    End Sub

    <Fact>
    Public Sub FontFromString_NameWithoutSizeLoadsAt12Points()
        ' The name comes from a default font so that it exists on the machine. The string carries
        ' no size, so the font is expected to load at 12 points.
        Dim name As String = FontUtilities.GetInitialDefaultFont(10).Name
        Using loaded As Font = FontUtilities.GetFontFromString(name)
            Assert.Equal(12.0F, loaded.Size)
        End Using
    End Sub

#End Region

#Region "Active column"

    <Fact>
    Public Sub ActiveColumnWidthIsTheWidthOfTheColumnTheActiveElementIsLaidOutIn()
        Dim doc As UDocument = NewDocument()
        doc.AddSection(SectionTypeEnumeration.TwoColumn)
        Dim section As Section = doc.AcquireActiveDataSection()
        ' The width of 30 makes the two columns unequal, as the first assert checks, so returning
        ' the wrong column's width would be caught.
        section.ColumnWidth = 30
        doc.AddDesignElement("Title")
        section.ActiveSegmentColumnIndex = 1
        doc.AddDesignElement("Text Block")
        doc.RefreshAllElementsAndBuild()

        Dim columns As List(Of DisplayColumn) = doc.DocumentDisplay.Sections(section.Index).Columns.Cast(Of DisplayColumn).ToList()
        Assert.True(columns(0).Width < columns(1).Width)
        For Each column As DisplayColumn In columns
            ' Each column holds exactly one laid-out element. Making that element active must
            ' yield that column's width.
            Dim laidOut As DisplayElement = Assert.Single(column.Elements.Cast(Of DisplayElement))
            section.ActiveDataElementIndex = laidOut.DataElementIndex
            Assert.Equal(column.Width, doc.AcquireActiveColumnWidth())
        Next
    End Sub

#End Region

#Region "Saving"

    <Fact>
    Public Sub SaveToAFolderThatIsGoneReportsTheSaveAsItFallsBackTo()
        Dim doc As UDocument = NewDocument()
        doc.Title = "gone.mrd"
        ' The folder has a fresh GUID name and is never created, so saving to this path cannot
        ' succeed. Save is expected to fall back to the Save As dialog, whose name box then shows
        ' the document's title.
        doc.FilePath = IO.Path.Combine(IO.Path.GetTempPath(), Guid.NewGuid().ToString("N"), "gone.mrd")
        Dim path As String = IO.Path.Combine(IO.Path.GetTempPath(), "saved-" & Guid.NewGuid().ToString("N") & ".mrd")
        ' Types the new name into the Save As dialog and presses Save, as a user does.
        Dim watch As New Timer With {.Interval = 300}
        AddHandler watch.Tick, Sub()
                                   ' OpenForms is copied to a list first, because the click can
                                   ' close forms while the loop runs.
                                   For Each window As Form In Application.OpenForms.Cast(Of Form)().ToList()
                                       Dim nameBox As ComboBox = window.Controls.OfType(Of ComboBox)().FirstOrDefault(Function(c) c.Text = "gone.mrd")
                                       If nameBox IsNot Nothing Then
                                           nameBox.Text = path
                                           Dim saveButton As Button = window.Controls.OfType(Of Button)().Single(Function(b) b.Text = "Save")
                                           ' The click is posted rather than called, so it runs
                                           ' after this Tick handler returns.
                                           window.BeginInvoke(New Action(AddressOf saveButton.PerformClick))
                                       End If
                                   Next
                               End Sub
        watch.Start()
        Try
            Assert.True(doc.Save())
        Finally
            ' The timer is disposed and the saved file removed whether or not Save succeeded.
            ' File.Delete does not throw when the file is missing.
            watch.Dispose()
            IO.File.Delete(path)
        End Try
        ' The path typed into the dialog becomes the document's new file path.
        Assert.Equal(path, doc.FilePath)
    End Sub

#End Region

End Class
