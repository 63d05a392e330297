' Saves and loads options for section types and elements as small XML files in the application
' data folder, and turns mouse clicks on the rendered page into section, column and element
' selections, each drawn with a highlight. Both save methods build a file name from the
' lower-cased section type or element name, write a fixed header and an Options root element, and
' let the object write its own content through the shared XmlTextWriter. The loaders reverse this:
' they find that Options element and hand an iterator to the object's ReadOptions. Click handling
' scales page layout units by the Zoom percentage and searches page, then section segment, then
' column, then element segment. It updates DocumentData.SelectedObject, the property grid and the
' move buttons, then redraws the page, where the highlight box and section indicators are painted.
Imports System.IO
Imports System.Xml
Imports System.Xml.XPath
Imports System.Globalization
Imports ZallaLor.MathResourceStudio5.DocData
Imports ZallaLor.MathResourceStudio5.Enumerations

Partial Public Class UDocument
    Inherits UserControl

#Region "New, Open, Save, Close Document"
#Region "Load Options"
    ''' <summary>
    ''' Writes one section type's options to "&lt;sectiontype&gt;.xml", for example "\twocolumn.xml"
    ''' for a TwoColumn section. File.Create replaces any existing file. If the file cannot be
    ''' created, the method returns silently and nothing is written.
    ''' </summary>
    Friend Sub SaveSectionOptions(section As DocData.Section)
        ' The name carries a leading backslash so it can be joined directly onto the application
        ' data folder path.
        Dim filename As String = CType("\" & section.SectionType.ToString.ToLower(CultureInfo.CurrentCulture) & ".xml", String)
        Dim writer As XmlTextWriter
        Dim optionsFile As IO.FileStream = Nothing

        ' The outer Try exists only so the stream is disposed. Exceptions thrown while writing,
        ' including any from WriteOptions, still reach the caller.
        Try
            ' Each listed creation failure abandons the save. Exception types not listed here
            ' propagate.
            Try
                optionsFile = File.Create(FileUtilities.AcquireApplicationDataPath & filename)
            Catch ex As ArgumentNullException
                Exit Sub
            Catch ex As ArgumentException
                Exit Sub
            Catch ex As UnauthorizedAccessException
                Exit Sub
            Catch ex As NotSupportedException
                Exit Sub
            Catch ex As DirectoryNotFoundException
                Exit Sub
            Catch ex As PathTooLongException
                Exit Sub
            Catch ex As FileNotFoundException
                Exit Sub
            Catch ex As IO.IOException
                Exit Sub
            End Try


            ' With Encoding.Unicode the output is UTF-16, and that is the encoding the XML
            ' declaration will name.
            writer = New XmlTextWriter(CType(optionsFile, Stream), System.Text.Encoding.Unicode)
            ' uses 4 spaces for indenting
            writer.Formatting = Formatting.Indented
            writer.Indentation = 4

            writer.WriteStartDocument()

            '   Writes the top comments
            writer.WriteComment(My.Resources.TextCompanyWebsite)
            writer.WriteComment(My.Resources.TextCompanyEmail)
            writer.WriteComment(My.Resources.MessageXMLWarning)

            ' The loaders search for this exact local name and namespace. Changing either one here
            ' means saved files are no longer found when loading.
            writer.WriteStartElement("Options", "http://www.zallalor.com")

            'Allow the Section to save its options
            section.WriteOptions(writer)

            writer.WriteEndElement() 'end Options

            writer.WriteEndDocument()
            ' The writer itself is never closed, and the Finally only disposes the stream. This
            ' Flush is therefore what moves the buffered XML into the file before the stream goes
            ' away.
            writer.Flush()  'sends the data to the file
        Finally
            ' This also runs after the early exits above, where optionsFile is still Nothing.
            If optionsFile IsNot Nothing Then optionsFile.Dispose()
        End Try

    End Sub

    ''' <summary>
    ''' Works like SaveSectionOptions but is keyed by the element's name. For example, an element
    ''' named "Addition" writes "\addition.xml". An extra comment holding that name is placed just
    ''' before the root element.
    ''' </summary>
    Friend Sub SaveElementOptions(element As DocData.Element)
        Dim filename As String = CType("\" & element.ElementName.ToLower(CultureInfo.CurrentCulture) & ".xml", String)
        Dim writer As XmlTextWriter
        Dim optionsFile As IO.FileStream = Nothing

        Try
            Try
                optionsFile = File.Create(FileUtilities.AcquireApplicationDataPath & filename)
            Catch ex As ArgumentNullException
                Exit Sub
            Catch ex As ArgumentException
                Exit Sub
            Catch ex As UnauthorizedAccessException
                Exit Sub
            Catch ex As NotSupportedException
                Exit Sub
            Catch ex As DirectoryNotFoundException
                Exit Sub
            Catch ex As PathTooLongException
                Exit Sub
            Catch ex As FileNotFoundException
                Exit Sub
            Catch ex As IO.IOException
                Exit Sub
            End Try

            writer = New XmlTextWriter(CType(optionsFile, Stream), System.Text.Encoding.Unicode)
            ' uses 4 spaces for indenting
            writer.Formatting = Formatting.Indented
            writer.Indentation = 4

            writer.WriteStartDocument()

            '   Writes the top comments
            writer.WriteComment(My.Resources.TextCompanyWebsite)
            writer.WriteComment(My.Resources.TextCompanyEmail)
            writer.WriteComment(My.Resources.MessageXMLWarning)

            ' LoadElementOptions never reads this comment. It locates the Options element by name
            ' and namespace only.
            writer.WriteComment(element.ElementName)
            writer.WriteStartElement("Options", "http://www.zallalor.com")

            'Allow the Element to save its options
            element.WriteOptions(writer)

            writer.WriteEndElement() 'end Options

            writer.WriteEndDocument()
            writer.Flush()  'sends the data to the file
        Finally
            If optionsFile IsNot Nothing Then
                optionsFile.Close()
                optionsFile.Dispose()

            End If
        End Try
    End Sub

    ''' <summary>
    ''' Returns False when the element's file is missing, cannot be opened, or is not well-formed
    ''' XML, and True otherwise. True is returned even when the file holds no Options element, in
    ''' which case the element is left unchanged.
    ''' </summary>
    Private Shared Function LoadElementOptions(newElement As DocData.Element) As Boolean
        Dim returnValue As String
        Dim navDoc As XmlDocument = New XmlDocument()
        Dim newElementDirectory As String = String.Empty
        Dim newFile As String
        Dim optionsFile As FileStream
        Dim editor As XPathNodeIterator
        Dim navNav As XPathNavigator
        newFile = CType("\" & newElement.ElementName.ToLower(CultureInfo.CurrentCulture) & ".xml", String)
        newElementDirectory = FileUtilities.AcquireApplicationDataPath() & newFile

        ' Checking for the file first lets the usual case, where no options have been saved,
        ' return without raising an exception.
        If Not (File.Exists(newElementDirectory)) Then
            Return False
        End If

        Try
            ' FileShare.None keeps other openers out of the file while it is being read.
            optionsFile = File.Open(newElementDirectory, FileMode.Open, FileAccess.Read, FileShare.None)

        Catch ex As ArgumentNullException
            Return False
        Catch ex As ArgumentOutOfRangeException
            Return False
        Catch ex As ArgumentException
            Return False
        Catch ex As UnauthorizedAccessException
            Return False
        Catch ex As NotSupportedException
            Return False
        Catch ex As DirectoryNotFoundException
            Return False
        Catch ex As PathTooLongException
            Return False
        Catch ex As FileNotFoundException
            Return False
        Catch ex As IO.IOException
            Return False
        End Try

        ' With no resolver, the load does not fetch external resources such as DTDs referenced by
        ' the file.
        navDoc.XmlResolver = Nothing
        Try
            navDoc.Load(CType(optionsFile, Stream))
        Catch ex As XmlException
            optionsFile.Close()
            Return False
        End Try

        returnValue = String.Empty
        navNav = navDoc.CreateNavigator()
        ' Because matchSelf is True, the root element itself can match, so the Options root
        ' written by the save methods is found.
        editor = navNav.SelectDescendants("Options", "http://www.zallalor.com", True)
        ' MoveNext moves Current onto the first match before ReadOptions receives the iterator.
        ' Count gives the total number of matches whatever the position, so zero means no Options
        ' element exists.
        editor.MoveNext()

        If editor.Count > 0 Then
            newElement.ReadOptions(editor)
        End If
        optionsFile.Close()

        Return True

    End Function

    ''' <summary>
    ''' The section counterpart of LoadElementOptions. It fails silently instead of returning a
    ''' result. It also passes ReadOptions an iterator over the children of Options rather than over
    ''' Options itself.
    ''' </summary>
    Private Shared Sub LoadSectionOptions(newSection As Section)
        Dim navDoc As XmlDocument = New XmlDocument()
        Dim newColumnTypeDirectory As String = String.Empty
        Dim filename As String
        filename = String.Empty
        Dim optionsFile As FileStream
        Dim editor As XPathNodeIterator
        Dim navNav As XPathNavigator

        ' Only these three section types produce a file name. For any other type the name stays
        ' empty and the path is the data folder itself, which File.Exists reports as False, so the
        ' method exits.
        Select Case newSection.SectionType
            Case SectionTypeEnumeration.OneColumn
                filename = "\" & SectionTypeEnumeration.OneColumn.ToString.ToLower(CultureInfo.InvariantCulture) & ".xml"
            Case SectionTypeEnumeration.TwoColumn
                filename = "\" & SectionTypeEnumeration.TwoColumn.ToString.ToLower(CultureInfo.InvariantCulture) & ".xml"
            Case SectionTypeEnumeration.AutoColumn
                filename = "\" & SectionTypeEnumeration.AutoColumn.ToString.ToLower(CultureInfo.InvariantCulture) & ".xml"
        End Select

        newColumnTypeDirectory = FileUtilities.AcquireApplicationDataPath & filename

        If Not (File.Exists(newColumnTypeDirectory)) Then
            Exit Sub
        End If

        Try
            optionsFile = File.Open(newColumnTypeDirectory, FileMode.Open, FileAccess.Read, FileShare.None)

        Catch ex As ArgumentNullException
            Exit Sub
        Catch ex As ArgumentOutOfRangeException
            Exit Sub
        Catch ex As ArgumentException
            Exit Sub
        Catch ex As UnauthorizedAccessException
            Exit Sub
        Catch ex As NotSupportedException
            Exit Sub
        Catch ex As DirectoryNotFoundException
            Exit Sub
        Catch ex As PathTooLongException
            Exit Sub
        Catch ex As FileNotFoundException
            Exit Sub
        Catch ex As IO.IOException
            Exit Sub
        End Try

        navDoc.XmlResolver = Nothing
        Try
            navDoc.Load(CType(optionsFile, Stream))
        Catch ex As XmlException
            optionsFile.Close()
            Exit Sub
        End Try


        navNav = navDoc.CreateNavigator()
        editor = navNav.SelectDescendants("Options", "http://www.zallalor.com", True)
        editor.MoveNext()
        ' From here the iterator runs over the element children of Options, which are the entries
        ' the section wrote in WriteOptions.
        editor = editor.Current.SelectChildren(XPathNodeType.Element)
        If editor.Count > 0 Then
            newSection.ReadOptions(editor)
        End If
        optionsFile.Close()

    End Sub

#End Region


#End Region

#Region "Element Click & Move"
    ''' <summary>
    ''' Clicks are ignored when there are no pages. An out-of-range page index is clamped to the
    ''' last page before the hit test runs.
    ''' </summary>
    Private Sub PictureBoxDocument_MouseClick(sender As Object, e As MouseEventArgs) Handles PictureBoxDocument.MouseClick
        If DocumentPages.Pages.Count = 0 Then Exit Sub
        If Not IsValidPageIndex(CurrentPageIndex) Then CurrentPageIndex = DocumentPages.Pages.Count - 1
        SetActiveItem(CurrentPageIndex, e.X, e.Y)
        PanelDocumentViewDocumentBase.Focus()
    End Sub

    ''' <summary>
    ''' The Shift key state is read at the moment of the double-click and passed to EditExercise
    ''' together with the click position.
    ''' </summary>
    Private Sub PictureBoxDocument_MouseDoubleClick(sender As Object, e As MouseEventArgs) Handles PictureBoxDocument.MouseDoubleClick
        Dim shiftKeyDown As Boolean = My.Computer.Keyboard.ShiftKeyDown
        EditExercise(CurrentPageIndex, e.X, e.Y, shiftKeyDown)
    End Sub

    ''' <summary>
    ''' The mouse position is in zoomed pixels while layout values are unscaled, so every layout
    ''' value is multiplied by zoomFactor. For example, at Zoom 150 the factor is 1.5, so with
    ''' InsideLeft 50 a click at x=60 is left of 75 and takes the margin branch.
    ''' </summary>
    Private Sub SetActiveItem(pageIndex As Integer, x As Integer, y As Integer)
        Dim dataIndex As Integer
        Dim dataElement As DocData.Element = Nothing

        If DocumentData.Sections.Count < 1 Then Exit Sub
        'Always do any clicking first on the currently active data section
        Dim dataSection As Section
        dataSection = AcquireActiveDataSection()
        Dim currentPage As Page = DocumentPages.Pages(pageIndex)

        'Check for click in column (improper or otherwise),
        'start with the left margin, just activate a section
        Dim zoomFactor As Single = CSng(Me.Zoom * 0.01)
        ' A margin click only activates the section whose vertical band contains y. The bounds are
        ' strict here, but inclusive in the body branch below.
        If x < currentPage.InsideLeft * zoomFactor Then
            For Each sectionSegment As PageSectionSegment In currentPage.SectionSegments
                If y > sectionSegment.Top * zoomFactor And y < (sectionSegment.Top + sectionSegment.Height) * zoomFactor Then
                    DocumentData.ActiveDataSectionIndex = sectionSegment.SectionIndex
                    SelectSection()
                    Exit For
                End If
            Next
        Else
            'x >= InsideLeft
            For Each sectionSegment As PageSectionSegment In currentPage.SectionSegments
                If y >= sectionSegment.Top * zoomFactor And y <= (sectionSegment.Top + sectionSegment.Height) * zoomFactor Then
                    DocumentData.ActiveDataSectionIndex = sectionSegment.SectionIndex
                    ' The section is fetched again because the one fetched above was the
                    ' previously active section.
                    dataSection = AcquireActiveDataSection()
                    ' The column is set before the empty-section check, so clicking an empty
                    ' two-column section still records which column was hit.
                    SetActiveColumn(sectionSegment, x) 'sets the active column for a two column section
                    If dataSection.DataElements.Count < 1 Then 'check after the column is appropriately set
                        SelectSection()
                        Exit For
                    End If
                    For Each sectionColumn As PageSectionColumn In sectionSegment.Columns
                        If x > sectionColumn.Left * zoomFactor And x < (sectionColumn.Left + sectionColumn.Width) * zoomFactor Then
                            For Each elementSegment As PageElementSegment In sectionColumn.ElementSegments
                                ' An element is hit only when both x and y fall inside its scaled
                                ' bounds, edges included.
                                If y >= elementSegment.Top * zoomFactor And y <= (elementSegment.Top + elementSegment.Height) * zoomFactor And
                                x >= elementSegment.Left * zoomFactor And x <= (elementSegment.Left + elementSegment.Width) * zoomFactor Then
                                    dataIndex = elementSegment.DataElementIndex
                                    dataSection.ActiveDataElementIndex = dataIndex
                                    ' If the layout's index has no matching data element, the
                                    ' selection is left as it is and the page is only redrawn.
                                    Try
                                        dataElement = dataSection.DataElements(dataIndex)
                                    Catch ex As ArgumentOutOfRangeException
                                        GoTo RedrawPage
                                    End Try


                                    ' The selection, property grid and move buttons change only
                                    ' when the clicked element's Key differs from the current
                                    ' selection. Clicking the selected element again just redraws.
                                    If dataElement.Key <> DocumentData.SelectedObject.Key Then
                                        DocumentData.SelectedObject = dataElement
                                        LoadElementPropertyGrid(dataElement)
                                        FormWorkspace.UpdateMoveButtons()
                                    End If
                                    GoTo RedrawPage
                                End If
                            Next
                        End If
                    Next
                    'sets the section (active column is set above) if we dont get any hits.
                    SelectSection()
                    Exit For
                End If
            Next
        End If
' Every path reaches this label. The only caller passes CurrentPageIndex as pageIndex, so the
' clicked page is the one redrawn.
RedrawPage:
        DrawPage(CurrentPageIndex)
    End Sub

    ''' <summary>
    ''' Makes the active section the selection. Its Key is rebuilt each time from the one-based
    ''' index and ColumnType, for example "Section 1 " followed by the column type, and
    ''' SetActiveItem compares that Key.
    ''' </summary>
    Private Sub SelectSection()
        Dim dataSection As Section
        dataSection = AcquireActiveDataSection()
        DocumentData.SelectedObject = dataSection
        dataSection.Key = "Section " & CType(dataSection.Index + 1, String) & " " & dataSection.ColumnType
        LoadElementPropertyGrid(dataSection)
        FormWorkspace.UpdateMoveButtons()
    End Sub
    ''' <summary>
    ''' Only TwoColumn sections track a column. The first column whose scaled horizontal range
    ''' strictly contains x becomes active. If no column matches, the previous index is kept.
    ''' </summary>
    Private Sub SetActiveColumn(sectionSegment As PageSectionSegment, x As Integer)
        'This routine should be called only when there is a click on the active data section
        Dim dataSection As DocData.Section = AcquireActiveDataSection()
        If dataSection.SectionType = SectionTypeEnumeration.TwoColumn Then
            Dim zoomFactor As Single = CSng(Me.Zoom * 0.01)
            Dim columnIndex As Integer
            For columnIndex = 0 To sectionSegment.Columns.Count - 1
                Dim sectionColumn As PageSectionColumn = sectionSegment.Columns(columnIndex)
                If x > sectionColumn.Left * zoomFactor And x < (sectionColumn.Left + sectionColumn.Width) * zoomFactor Then
                    dataSection.ActiveSegmentColumnIndex = columnIndex
                    Exit Sub
                End If
            Next
        End If
    End Sub

#Region "Drawing Active Element Surround"
    ''' <summary>
    ''' Looks through this page's segments of the active section for the active element and boxes
    ''' it. AutoColumn sections are searched in every column, while other types are searched only in
    ''' the column at ActiveSegmentColumnIndex. Section indicators are drawn last, over the box.
    ''' </summary>
    Private Sub DrawActiveElementSurround(graphics As Graphics, zoom As Single, page As Integer)

        Dim dataSection As Section = AcquireActiveDataSection()
        If dataSection Is Nothing Then Exit Sub
        Dim dataElement As DocData.Element = dataSection.AcquireActiveDataElement()

        Dim elementTop As Integer
        Dim elementLeft As Integer
        Dim elementWidth As Integer
        Dim elementHeight As Integer
        For Each sectionSegment As PageSectionSegment In DocumentPages.Pages(page).SectionSegments
            If sectionSegment.SectionIndex = dataSection.Index Then
                If dataSection.SectionType = SectionTypeEnumeration.AutoColumn Then
                    For Each sectionColumn As PageSectionColumn In sectionSegment.Columns
                        For Each elementSegment As PageElementSegment In sectionColumn.ElementSegments
                            If elementSegment.DataElementIndex = dataElement.Index Then
                                elementTop = elementSegment.Top
                                elementLeft = elementSegment.Left
                                elementWidth = elementSegment.Width
                                elementHeight = elementSegment.Height

                                DrawBox(elementLeft, elementTop, elementWidth, elementHeight, graphics, zoom)
                                Exit For
                            End If
                        Next
                    Next
                Else
                    Dim column As PageSectionColumn = sectionSegment.Columns(dataSection.ActiveSegmentColumnIndex)
                    For Each elementSegment As PageElementSegment In column.ElementSegments
                        If elementSegment.DataElementIndex = dataElement.Index Then
                            elementTop = elementSegment.Top
                            elementLeft = elementSegment.Left
                            elementWidth = elementSegment.Width
                            elementHeight = elementSegment.Height

                            DrawBox(elementLeft, elementTop, elementWidth, elementHeight, graphics, zoom)
                            Exit For
                        End If
                    Next
                End If
            End If
        Next

        DrawSectionIndicators(graphics, zoom, page)
    End Sub

    ''' <summary>
    ''' Makes the first element segment in the first column of the page's first section segment both
    ''' active and selected, then boxes it. The method returns without changing anything if any of
    ''' those levels is empty.
    ''' </summary>
    Private Sub DrawInitialActiveElementSurround(graphics As Graphics, zoom As Single, pageIndex As Integer)
        If DocumentPages.Pages(pageIndex).SectionSegments.Count < 1 Then Exit Sub
        Dim sectionSegment As PageSectionSegment = DocumentPages.Pages(pageIndex).SectionSegments(0)
        If sectionSegment.Columns.Count < 1 Then Exit Sub
        Dim sectionColumn As PageSectionColumn = sectionSegment.Columns(0)
        If sectionColumn.ElementSegments.Count < 1 Then Exit Sub
        Dim elementSegment As PageElementSegment = sectionColumn.ElementSegments(0)
        Dim sectionIndex As Integer = sectionSegment.SectionIndex
        DocumentData.ActiveDataSectionIndex = sectionIndex
        Dim dataSection As DocData.Section = DocumentData.Sections(sectionIndex)
        dataSection.ActiveDataElementIndex = elementSegment.DataElementIndex
        Dim activeElement As DocData.Element = dataSection.AcquireActiveDataElement()
        DocumentData.SelectedObject = activeElement

        Dim elementTop As Integer
        Dim elementLeft As Integer
        Dim elementWidth As Integer
        Dim elementHeight As Integer

        elementTop = elementSegment.Top
        elementLeft = elementSegment.Left
        elementWidth = elementSegment.Width
        elementHeight = elementSegment.Height

        DrawBox(elementLeft, elementTop, elementWidth, elementHeight, graphics, zoom)
        DrawSectionIndicators(graphics, zoom, pageIndex)
    End Sub

    ''' <summary>
    ''' Draws the box 3 units outside the element on each side, scaled by zoom, which is a factor
    ''' here and not a percentage. Example: an element at (100, 200), sized 50x20, at zoom 1.5 gives
    ''' x=97*1.5=145.5, which CInt rounds to 146, then y=296, width=84 and height=39.
    ''' </summary>
    Private Sub DrawBox(x As Integer, y As Integer, width As Integer, height As Integer, graphics As Graphics, zoom As Single)
        'build a pen to draw rectangles
        Dim m_Colors As Color
        ' A selected element gets a stronger tint, with alpha 120, than a selected section, with
        ' alpha 60.
        If DocumentData.SelectedObject.ObjectType = ObjectTypeEnumeration.Element Then
            m_Colors = Color.FromArgb(120, SystemColors.Highlight)
        Else
            m_Colors = Color.FromArgb(60, SystemColors.Highlight)
        End If

        Dim linePen As Pen = New Pen(m_Colors)
        ' The pen width grows with zoom so the frame keeps the same look at every zoom level.
        linePen.Width = 7.0F * zoom

        x = CInt(CSng((x - 3) * zoom))
        y = CInt(CSng((y - 3) * zoom))
        width = CInt(CSng((width + 6) * zoom))
        height = CInt(CSng((height + 6) * zoom))
        Dim rect As Rectangle = New Rectangle(x, y, width, height)
        graphics.DrawRectangle(linePen, rect)
        linePen.Dispose()
    End Sub
#End Region

    ''' <summary>
    ''' First draws an indicator for every section segment on the page. The active section's
    ''' segments are then drawn again so they are painted last, over the rest. For a TwoColumn
    ''' active section, its active column is also marked in each of its segments.
    ''' </summary>
    Public Sub DrawSectionIndicators(graphics As Graphics, zoom As Single, page As Integer)
        Dim activeSection As DocData.Section
        activeSection = AcquireActiveDataSection()

        For Each sectionSegment As PageSectionSegment In DocumentPages.Pages(page).SectionSegments
            DrawSectionIndicator(graphics, zoom, sectionSegment)
        Next

        For Each activeSegment As PageSectionSegment In DocumentPages.Pages(page).SectionSegments
            If activeSegment.SectionIndex = activeSection.Index Then
                DrawSectionIndicator(graphics, zoom, activeSegment)
            End If
        Next


        If activeSection IsNot Nothing AndAlso activeSection.SectionType = SectionTypeEnumeration.TwoColumn Then
            For Each sectionSegment As PageSectionSegment In DocumentPages.Pages(page).SectionSegments
                If sectionSegment.SectionIndex = activeSection.Index AndAlso sectionSegment.Columns.Count > 0 Then
                    DrawActiveColumnIndicator(graphics, zoom, sectionSegment.Columns(activeSection.ActiveSegmentColumnIndex), activeSection.ActiveSegmentColumnIndex)
                End If
            Next
        End If

    End Sub


#End Region
End Class
