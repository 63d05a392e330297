Imports ZallaLor.MathResourceStudio5.Components
Imports ZallaLor.MathResourceStudio5.Enumerations
Imports ZallaLor.MathResourceStudio5.MyCollections
Imports ZallaLor.MathResourceStudio5.Properties.Common

''' <summary>
''' The pages of a document and their page settings. BuildDocument clears Pages, constructs the
''' header and footer, adds the first page and then paginates each display section in order.
''' All values are in 1/100 inch, in page coordinates with the margins included.
''' </summary>
Public Class DocumentPages
    Implements IDisposable

    ''' <summary>
    ''' Inner height given to a section segment that holds no element, so it can be seen and
    ''' clicked.
    ''' </summary>
    Private Const EmptySectionHeight As Integer = 50

    ''' <summary>
    ''' Top of the free space on the last page.
    ''' </summary>
    Private _cursorTop As Integer

    Public ReadOnly Property Pages As New TCollection(Of Page)
    Public ReadOnly Property PrintSettings As New PrintSettings
    ''' <summary>
    ''' Paper size after orientation, set by SetPageDimensions. The defaults are Letter.
    ''' </summary>
    Public Property PageWidth As Integer = 850
    Public Property PageHeight As Integer = 1100
    Friend Property Header As PageBand
    Friend Property Footer As PageBand
    ''' <summary>
    ''' The number of exercises in the document, shown by the &lt;m&gt; tag.
    ''' </summary>
    Friend Property TotalMarks As Integer

    Public ReadOnly Property PageInsideWidth As Integer
        Get
            Return PageWidth - PrintSettings.MarginsLeft - PrintSettings.MarginsRight
        End Get
    End Property

    Public ReadOnly Property PageInsideHeight As Integer
        Get
            Return PageHeight - PrintSettings.MarginsTop - PrintSettings.MarginsBottom
        End Get
    End Property

    ''' <summary>
    ''' The paper sizes are portrait; landscape swaps them. The margins come from PrintSettings.
    ''' </summary>
    Public Sub SetPageDimensions(ByVal landscape As Boolean, ByVal paperWidth As Integer, ByVal paperHeight As Integer)
        If landscape Then
            PageWidth = paperHeight
            PageHeight = paperWidth
        Else
            PageWidth = paperWidth
            PageHeight = paperHeight
        End If
    End Sub

    Public Sub ConstructHeader(ByVal headerProperties As DocumentHeaderProperties)
        If headerProperties Is Nothing Then Throw New ArgumentNullException("headerProperties")
        If Header IsNot Nothing Then Header.Dispose()
        Header = New PageBand(False, headerProperties.Visible, headerProperties.StartPage, headerProperties.Padding, headerProperties.Fields, headerProperties.Line)
    End Sub

    Public Sub ConstructFooter(ByVal footerProperties As DocumentFooterProperties)
        If footerProperties Is Nothing Then Throw New ArgumentNullException("footerProperties")
        If Footer IsNot Nothing Then Footer.Dispose()
        Footer = New PageBand(True, footerProperties.Visible, footerProperties.StartPage, footerProperties.Padding, footerProperties.Fields, footerProperties.Line)
    End Sub

    ''' <summary>
    ''' Appends an empty page and moves the layout cursor to the top of its content area. The
    ''' first page of a build also restarts the exercise count.
    ''' </summary>
    Public Sub AddNewPage()
        If Pages.Count = 0 Then TotalMarks = 0
        Dim newPage As New Page(Me, Pages.Count)
        newPage.Width = PageWidth
        newPage.Height = PageHeight
        newPage.InsideLeft = PrintSettings.MarginsLeft
        newPage.InsideTop = PrintSettings.MarginsTop
        newPage.InsideWidth = PageInsideWidth
        newPage.InsideHeight = PageInsideHeight
        If Header IsNot Nothing Then newPage.HeaderHeight = Header.HeightOnPage(newPage.Index)
        If Footer IsNot Nothing Then newPage.FooterHeight = Footer.HeightOnPage(newPage.Index)
        Pages.Add(newPage)
        _cursorTop = newPage.ContentTop
    End Sub

#Region "Pagination"

    Private ReadOnly Property LastPage As Page
        Get
            Return Pages(Pages.Count - 1)
        End Get
    End Property

    ''' <summary>
    ''' Lays the section out below what the last page holds, adding pages as needed. Rows are
    ''' never split; an element that does not fit continues in the next column (auto-flow) or on
    ''' the next page. The columns of a two-column section flow on their own, and both continue
    ''' on the next page when either overflows. Every item is moved to page coordinates once.
    ''' </summary>
    Public Sub AddDisplaySectionToPages(ByVal section As DisplaySection)
        If section Is Nothing Then Throw New ArgumentNullException("section")
        If Pages.Count = 0 Then AddNewPage()
        If section.StartOnNewPage AndAlso LastPage.SectionSegments.Count > 0 Then AddNewPage()

        Dim isEmpty As Boolean = True
        For Each column As DisplayColumn In section.Columns
            If column.Elements.Count > 0 Then isEmpty = False
        Next
        Dim insets As Integer = (section.Border.LineWidth * 2) + section.Padding.Top + section.Padding.Bottom
        If isEmpty AndAlso LastPage.SectionSegments.Count > 0 AndAlso _cursorTop + insets + EmptySectionHeight > LastPage.ContentBottom Then
            AddNewPage()
        End If

        ' Next element and row to place, for each display column.
        Dim elementIndexes(section.Columns.Count - 1) As Integer
        Dim rowIndexes(section.Columns.Count - 1) As Integer
        Dim isFirst As Boolean = True
        Do
            Dim page As Page = LastPage
            Dim segment As PageSectionSegment = OpenSegment(section, page, isFirst)
            Dim done As Boolean
            Select Case section.SectionType
                Case SectionTypeEnumeration.TwoColumn
                    Dim leftDone As Boolean = FlowColumn(section, 0, elementIndexes(0), rowIndexes(0), segment.Columns(0), segment, page)
                    Dim rightDone As Boolean = FlowColumn(section, 1, elementIndexes(1), rowIndexes(1), segment.Columns(1), segment, page)
                    done = leftDone AndAlso rightDone
                Case SectionTypeEnumeration.AutoColumn
                    done = FlowColumn(section, 0, elementIndexes(0), rowIndexes(0), segment.Columns(0), segment, page) _
                        OrElse FlowColumn(section, 0, elementIndexes(0), rowIndexes(0), segment.Columns(1), segment, page)
                Case Else
                    done = FlowColumn(section, 0, elementIndexes(0), rowIndexes(0), segment.Columns(0), segment, page)
            End Select

            If Not done AndAlso Not HasElementSegments(segment) Then
                ' Nothing fitted below what the page already holds: the section starts on the
                ' next page.
                page.SectionSegments.Remove(segment)
            Else
                CloseSegment(section, segment, done)
                isFirst = False
            End If
            If done Then Exit Do
            AddNewPage()
        Loop
    End Sub

    Private Function OpenSegment(ByVal section As DisplaySection, ByVal page As Page, ByVal isFirst As Boolean) As PageSectionSegment
        Dim segment As New PageSectionSegment
        segment.SectionIndex = section.Index
        segment.PageNumber = page.Index
        segment.Left = page.InsideLeft
        segment.Width = page.InsideWidth
        segment.Top = _cursorTop
        segment.BackgroundColor = section.BackgroundColor
        segment.Border = section.Border
        segment.IsFirstSegment = isFirst

        Dim columnLeft As Integer = segment.Left + section.Border.LineWidth + section.Padding.Left
        Dim columnTop As Integer = segment.Top + section.Border.LineWidth + section.Padding.Top
        Dim firstWidth As Integer = section.Columns(0).Width
        AddPageColumn(segment, columnLeft, columnTop, firstWidth)
        ' An auto-flow section has one display column and two page columns of its width.
        If section.SectionType = SectionTypeEnumeration.TwoColumn OrElse section.SectionType = SectionTypeEnumeration.AutoColumn Then
            AddPageColumn(segment, columnLeft + firstWidth + section.ColumnSpacing, columnTop, section.Columns(section.Columns.Count - 1).Width)
        End If
        page.SectionSegments.Add(segment)
        Return segment
    End Function

    Private Shared Sub AddPageColumn(ByVal segment As PageSectionSegment, ByVal left As Integer, ByVal top As Integer, ByVal width As Integer)
        Dim column As New PageSectionColumn
        column.Left = left
        column.Top = top
        column.Width = width
        segment.Columns.Add(column)
    End Sub

    ''' <summary>
    ''' Places the display column's elements, from the given element and row on, into the page
    ''' column until one does not fit. Returns True when the display column is finished. A row that
    ''' is too tall for an empty column at the top of a page is placed anyway, so the layout always
    ''' moves on.
    ''' </summary>
    Private Function FlowColumn(ByVal section As DisplaySection, ByVal displayColumnIndex As Integer,
                                ByRef elementIndex As Integer, ByRef rowIndex As Integer,
                                ByVal column As PageSectionColumn, ByVal segment As PageSectionSegment,
                                ByVal page As Page) As Boolean
        Dim displayColumn As DisplayColumn = section.Columns(displayColumnIndex)
        Dim limit As Integer = page.ContentBottom - section.Padding.Bottom - section.Border.LineWidth
        Dim atPageTop As Boolean = (segment.Top = page.ContentTop)

        Do While elementIndex < displayColumn.Elements.Count
            Dim element As DisplayElement = displayColumn.Elements(elementIndex)
            Dim topInset As Integer = element.Border.LineWidth + element.Padding.Top
            Dim bottomInset As Integer = element.Padding.Bottom + element.Border.LineWidth
            Dim elementTop As Integer = column.Bottom
            Dim rowTop As Integer = elementTop + topInset
            Dim mustPlace As Boolean = atPageTop AndAlso column.ElementSegments.Count = 0
            Dim elementSegment As PageElementSegment = Nothing

            If element.Rows.Count = 0 Then
                If rowTop + bottomInset > limit AndAlso Not mustPlace Then Return False
                elementSegment = NewElementSegment(section, element, column, elementTop, page, True)
            End If
            Do While rowIndex < element.Rows.Count
                Dim row As DisplayRow = element.Rows(rowIndex)
                If rowTop + row.Height + bottomInset > limit AndAlso Not (mustPlace AndAlso elementSegment Is Nothing) Then Exit Do
                If elementSegment Is Nothing Then
                    elementSegment = NewElementSegment(section, element, column, elementTop, page, rowIndex = 0)
                End If
                TotalMarks += elementSegment.AddRow(row, rowTop, page.Index)
                rowTop += row.Height
                rowIndex += 1
            Loop
            If elementSegment Is Nothing Then Return False

            elementSegment.Height = rowTop - elementTop + bottomInset
            elementSegment.IsLastSegment = (rowIndex >= element.Rows.Count)
            column.ElementSegments.Add(elementSegment)
            If Not elementSegment.IsLastSegment Then Return False
            elementIndex += 1
            rowIndex = 0
        Loop
        Return True
    End Function

    ''' <summary>
    ''' The licence flag counts only once it has been taken from the element's class.
    ''' </summary>
    Private Shared Function NewElementSegment(ByVal section As DisplaySection, ByVal element As DisplayElement, ByVal column As PageSectionColumn,
                                              ByVal top As Integer, ByVal page As Page, ByVal isFirst As Boolean) As PageElementSegment
        Return New PageElementSegment(element, column.Left, top, page.Index, isFirst,
                                      section.PrintFlagsFromClasses AndAlso element.OkToPrintForLimited)
    End Function

    Private Shared Function HasElementSegments(ByVal segment As PageSectionSegment) As Boolean
        For Each column As PageSectionColumn In segment.Columns
            If column.ElementSegments.Count > 0 Then Return True
        Next
        Return False
    End Function

    ''' <summary>
    ''' All columns get the height of the tallest, so their outlines line up; the cursor moves
    ''' below the segment.
    ''' </summary>
    Private Sub CloseSegment(ByVal section As DisplaySection, ByVal segment As PageSectionSegment, ByVal done As Boolean)
        Dim innerTop As Integer = segment.Columns(0).Top
        Dim innerBottom As Integer = innerTop
        If Not HasElementSegments(segment) Then innerBottom += EmptySectionHeight
        For Each column As PageSectionColumn In segment.Columns
            innerBottom = Math.Max(innerBottom, column.Bottom)
        Next
        For Each column As PageSectionColumn In segment.Columns
            column.Height = innerBottom - column.Top
        Next
        segment.Height = innerBottom - segment.Top + section.Padding.Bottom + section.Border.LineWidth
        segment.IsLastSegment = done
        _cursorTop = segment.Top + segment.Height
    End Sub

#End Region

#Region "Header and footer"

    ''' <summary>
    ''' A header or footer built from its properties: three fields (left, centre and right), the
    ''' rule line and the padding towards the content. The labels hold their own font copies. The
    ''' tags are replaced per page on copies of the labels when drawing.
    ''' </summary>
    Friend Class PageBand
        Implements IDisposable

        Private ReadOnly _isFooter As Boolean
        Private ReadOnly _visible As Boolean
        Private ReadOnly _startPage As Integer
        Private ReadOnly _padding As Integer
        Private ReadOnly _textHeight As Integer
        Private ReadOnly _line As LineProperties
        Private ReadOnly _labels As New XLabelCollection

        Friend Sub New(ByVal isFooter As Boolean, ByVal visible As Boolean, ByVal startPage As Integer, ByVal padding As Integer,
                       ByVal fields As FieldProperties, ByVal line As LineProperties)
            _isFooter = isFooter
            _visible = visible
            _startPage = startPage
            _padding = padding
            _line = DirectCast(line.Clone(), LineProperties)
            _textHeight = FontUtilities.GetFontHeight(fields.MyFont)
            AddLabel(fields.Field1, fields, StringAlignment.Near)
            AddLabel(fields.Field2, fields, StringAlignment.Center)
            AddLabel(fields.Field3, fields, StringAlignment.Far)
        End Sub

        Private Sub AddLabel(ByVal text As String, ByVal fields As FieldProperties, ByVal alignment As StringAlignment)
            Dim label As New XLabel
            label.Text = text
            label.Font = DirectCast(fields.MyFont.Clone(), Font)
            label.Color = fields.MyColor
            label.Alignment = alignment
            _labels.Add(label)
        End Sub

        ''' <summary>
        ''' Shown on page index i when visible and i + 1 is at least StartPage; otherwise 0.
        ''' </summary>
        Friend Function HeightOnPage(ByVal pageIndex As Integer) As Integer
            If Not _visible OrElse pageIndex + 1 < _startPage Then Return 0
            Dim height As Integer = _textHeight + _padding
            If _line.Visible Then height += _line.LinePadding + _line.LineWidth
            Return height
        End Function

        ''' <summary>
        ''' Header: text at the top of the inside area, then the line. Footer: the line, then the
        ''' text at the bottom. &lt;d&gt; becomes the date, &lt;p&gt; the page number and
        ''' &lt;m&gt; the number of exercises.
        ''' </summary>
        Friend Sub Draw(ByVal graphics As Graphics, ByVal page As Page, ByVal offsetLeft As Integer, ByVal offsetTop As Integer,
                        ByVal zoom As Single, ByVal myStringFormat As StringFormat, ByVal totalMarks As Integer)
            Dim height As Integer = If(_isFooter, page.FooterHeight, page.HeaderHeight)
            If height = 0 Then Exit Sub
            Dim lineSpace As Integer = If(_line.Visible, _line.LinePadding + _line.LineWidth, 0)
            Dim textTop, lineTop As Integer
            If _isFooter Then
                textTop = page.InsideTop + page.InsideHeight - _textHeight
                lineTop = textTop - lineSpace
            Else
                textTop = page.InsideTop
                lineTop = textTop + _textHeight + _line.LinePadding
            End If

            ' The copies share the template's fonts and are never disposed.
            Dim pageLabels As XLabelCollection = DirectCast(_labels.Clone(), XLabelCollection)
            StringUtilities.InsertDate("d", "<d>", pageLabels)
            StringUtilities.InsertPageNumber(page.Index + 1, pageLabels)
            StringUtilities.InsertMarks(CStr(totalMarks), pageLabels)
            For Each label As XLabel In pageLabels
                label.Left = page.InsideLeft
                label.Top = textTop
                label.Width = page.InsideWidth
                label.Height = _textHeight
                label.Draw(graphics, offsetLeft, offsetTop, zoom, myStringFormat, False)
            Next

            If _line.Visible AndAlso _line.LineWidth > 0 Then
                Using pen As New Pen(_line.MyColor, _line.LineWidth * zoom)
                    Dim y As Single = (lineTop + _line.LineWidth / 2.0F) * zoom - offsetTop
                    graphics.DrawLine(pen, page.InsideLeft * zoom - offsetLeft, y, (page.InsideLeft + page.InsideWidth) * zoom - offsetLeft, y)
                End Using
            End If
        End Sub

        Public Sub Dispose() Implements IDisposable.Dispose
            _labels.Dispose()
        End Sub
    End Class

#End Region

#Region "IDisposable Support"
    Private disposedValue As Boolean ' To detect redundant calls

    Protected Overridable Sub Dispose(disposing As Boolean)
        If Not Me.disposedValue Then
            If disposing Then
                If Header IsNot Nothing Then Header.Dispose()
                If Footer IsNot Nothing Then Footer.Dispose()
                Pages.Clear()
            End If
        End If
        Me.disposedValue = True
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        ' Do not change this code.  Put cleanup code in Dispose(disposing As Boolean) above.
        Dispose(True)
        GC.SuppressFinalize(Me)
    End Sub
#End Region

End Class
