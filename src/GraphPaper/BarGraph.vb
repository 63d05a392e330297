' Lays out and paints a square grid of columns and rows with a cell at each crossing, framed by
' four strips of axis labels, and can copy the whole structure. Build creates the structure.
' Refresh sizes it from a font and the label settings, then writes the label text. SetLocationLeft
' and SetLocationTop fix absolute positions from those sizes, and Draw renders lines or dots and
' then every cell's text, scaled by a zoom factor and shifted by an offset. After Build, each grid
' cell object is referenced at once from its row, its column and the flat cell list, so a change
' through one path shows in the others. The calls have to come in that order, because each step
' reads fields that the step before it set.
Namespace GraphPaper
    ''' <summary>
    ''' Positions are stored in unscaled units; zoom and offsets are applied only while drawing.
    ''' </summary>
    Public Class BarGraph
        Implements ICloneable

        ''' <summary>
        ''' Width reserved on each side for the left and right label strips, measured from the
        ''' longest vertical label in Refresh.
        ''' </summary>
        Private _coordinateWidth As Single
        ''' <summary>
        ''' Height reserved above and below the grid for the top and bottom label strips: the
        ''' measured label text height plus 2.
        ''' </summary>
        Private _coordinateHeight As Single
        ''' <summary>
        ''' Grid width divided by the column count; it is also the width of each top and bottom
        ''' label cell and the step between column lines.
        ''' </summary>
        Private _columnWidth As Single
        ''' <summary>
        ''' Grid height divided by the row count; it is also the height of each side label cell and
        ''' the step between row lines.
        ''' </summary>
        Private _rowHeight As Single
        ''' <summary>
        ''' Size of the grid area inside the label strips: graphSize minus both strips on that axis.
        ''' </summary>
        Private _innerWidth As Single
        Private _innerHeight As Single
        ''' <summary>
        ''' Absolute position of the grid's upper-left corner, set by SetLocationLeft and
        ''' SetLocationTop and shifted by the Adjust methods; Draw and DrawBorder use it to place
        ''' the right and bottom edges.
        ''' </summary>
        Private _innerLeft As Single
        Private _innerTop As Single

        ''' <summary>
        ''' Grid lines; each column's Cells list holds that column's grid cells, one per row, and
        ''' each row's list holds one per column.
        ''' </summary>
        Private _columns As New MyCollections.TCollection(Of Column)
        Private _rows As New MyCollections.TCollection(Of Row)
        ''' <summary>
        ''' Flat list of every grid cell, filled row by row; these are the same objects that sit in
        ''' the row and column lists.
        ''' </summary>
        Private _cells As New MyCollections.TCollection(Of Cell)
        ''' <summary>
        ''' Label strips: the left and right strips are Column objects holding one cell per row, and
        ''' the top and bottom strips are Row objects holding one cell per column. This class works
        ''' only with their Cells lists.
        ''' </summary>
        Private _leftCoordinates As New Column
        Private _rightCoordinates As New Column
        Private _topCoordinates As New Row
        Private _bottomCoordinates As New Row
        ''' <summary>
        ''' Stored by Refresh; Draw switches between dot and line rendering on this value.
        ''' </summary>
        Private _graphLineStyle As GraphingLineStyleEnumeration

        Private _visible As Boolean = True
        Public Property Visible() As Boolean
            Get
                Return _visible
            End Get
            Set(ByVal value As Boolean)
                _visible = value
            End Set
        End Property
        ''' <summary>
        ''' Refresh sets Width and Height both to graphSize, so the graph is square; the layout code
        ''' reads the inner sizes, not these.
        ''' </summary>
        Private _width As Integer
        Public Property Width() As Integer
            Get
                Return _width
            End Get
            Set(ByVal value As Integer)
                _width = value
            End Set
        End Property
        Private _height As Integer
        Public Property Height() As Integer
            Get
                Return _height
            End Get
            Set(ByVal value As Integer)
                _height = value
            End Set
        End Property
        ''' <summary>
        ''' Left and Top hold the outer corner, label strips included; SetLocationLeft and
        ''' SetLocationTop set them, and the Adjust methods shift them.
        ''' </summary>
        Private _left As Integer
        Public Property Left() As Integer
            Get
                Return _left
            End Get
            Set(ByVal value As Integer)
                _left = value
            End Set
        End Property
        Private _top As Integer
        Public Property Top() As Integer
            Get
                Return _top
            End Get
            Set(ByVal value As Integer)
                _top = value
            End Set
        End Property

        ''' <summary>
        ''' Discards any existing structure and creates numberOfColumns × numberOfRows grid cells
        ''' plus the label cells; sizes, positions and text stay unset until Refresh and the
        ''' SetLocation methods run. Zero or negative counts give empty loops and so an empty grid.
        ''' </summary>
        Public Sub Build(ByVal numberOfColumns As Integer, ByVal numberOfRows As Integer)
            _columns.Clear()
            _rows.Clear()
            _cells.Clear()
            _leftCoordinates.Cells.Clear()
            _rightCoordinates.Cells.Clear()
            _topCoordinates.Cells.Clear()
            _bottomCoordinates.Cells.Clear()

            Dim column As Column
            For index1 As Integer = 0 To numberOfColumns - 1
                column = New Column
                _columns.Add(column)
            Next
            Dim row As Row
            For index1 As Integer = 0 To numberOfRows - 1
                row = New Row
                _rows.Add(row)
            Next

            Dim cell As Cell
            For index1 As Integer = 0 To _rows.Count - 1
                For index2 As Integer = 0 To _columns.Count - 1

                    ' One Cell object is added to its row, its column and the flat list, so the
                    ' three collections share it; RowIndex and ColumnIndex let SetLocationLeft and
                    ' SetLocationTop find the cell's column and row later.
                    cell = New Cell
                    cell.RowIndex = index1
                    _rows(index1).Cells.Add(cell)
                    cell.ColumnIndex = index2
                    _columns(index2).Cells.Add(cell)
                    _cells.Add(cell)

                Next
            Next

            ' Label cells are separate objects, not shared with the grid. Each side strip gets one
            ' cell per row with RowIndex set, and the top and bottom strips one cell per column
            ' with ColumnIndex set. Example: 4 columns and 3 rows give 12 grid cells, 3 cells in
            ' each side strip and 4 in each of the top and bottom strips.
            Dim tempRowIndex As Integer = _rows.Count - 1
            Dim tempColumnIndex As Integer = _columns.Count - 1
            For index1 As Integer = 0 To tempRowIndex
                cell = New Cell
                cell.RowIndex = index1
                _leftCoordinates.Cells.Add(cell)
            Next
            For index1 As Integer = 0 To tempRowIndex
                cell = New Cell
                cell.RowIndex = index1
                _rightCoordinates.Cells.Add(cell)
            Next
            For index1 As Integer = 0 To tempColumnIndex
                cell = New Cell
                cell.ColumnIndex = index1
                _bottomCoordinates.Cells.Add(cell)
            Next
            For index1 As Integer = 0 To tempColumnIndex
                cell = New Cell
                cell.ColumnIndex = index1
                _topCoordinates.Cells.Add(cell)
            Next
        End Sub

        ''' <summary>
        ''' Recomputes all sizes from graphSize and the font, pushes the font and colors into every
        ''' cell, then writes the label text for each visible axis. Example: graphSize 400 and a
        ''' label width of 20 give an inner width of 360; with 10 columns each column is 36 wide.
        ''' Build must run first, because the label sizes depend on the row and column counts.
        ''' </summary>
        Public Sub Refresh(ByVal font As Font, ByVal color As Color, ByVal keyColor As Color, ByVal mirrorCoordinates As Boolean, ByVal graphSize As Integer, ByVal horizontalVisible As Boolean, ByVal horizontalStyle As GraphingCoordinateStyleEnumeration, ByVal horizontalOrder As GraphingOrderEnumeration, ByVal horizontalStartPoint As Integer, ByVal horizontalIncrement As Integer, ByVal verticalVisible As Boolean, ByVal verticalStyle As GraphingCoordinateStyleEnumeration, ByVal verticalOrder As GraphingOrderEnumeration, ByVal verticalStartPoint As Integer, ByVal verticalIncrement As Integer, ByVal graphLineStyle As GraphingLineStyleEnumeration)
            _graphLineStyle = graphLineStyle
            ' The vertical labels sit in the left and right strips, so their widest text sets the
            ' strip width; the horizontal labels set the strip height.
            _coordinateWidth = CalculateYCoordinateWidth(verticalStartPoint, verticalIncrement, font)
            _coordinateHeight = CalculateXCoordinateHeight(horizontalStartPoint, horizontalIncrement, font) + 2
            Me.Height = graphSize
            Me.Width = graphSize
            ' Both strips come out of graphSize, one on each side.
            _innerWidth = graphSize - _coordinateWidth * 2
            _innerHeight = graphSize - _coordinateHeight * 2

            Try
                _columnWidth = _innerWidth / _columns.Count
            Catch ex1 As DivideByZeroException

            End Try
            Try
                _rowHeight = _innerHeight / _rows.Count
            Catch ex1 As DivideByZeroException

            End Try

            ' Column lines span the full grid height, and row lines span the full grid width.
            For Each column As Column In _columns
                column.Height = _innerHeight
            Next
            For Each Row As Row In _rows
                Row.Width = _innerWidth
            Next

            ' Grid cells fill one column-by-row box; side label cells are strip-wide and row-high;
            ' top and bottom label cells are column-wide and strip-high. Every cell also gets the
            ' same font, text color and key color.
            For Each Cell As Cell In _cells
                Cell.Width = _columnWidth
                Cell.Height = _rowHeight
                Cell.Refresh(font, color, keyColor)
            Next
            For Each Cell As Cell In _leftCoordinates.Cells
                Cell.Width = _coordinateWidth
                Cell.Height = _rowHeight
                Cell.Refresh(font, color, keyColor)
            Next
            For Each Cell As Cell In _rightCoordinates.Cells
                Cell.Width = _coordinateWidth
                Cell.Height = _rowHeight
                Cell.Refresh(font, color, keyColor)
            Next
            For Each Cell As Cell In _topCoordinates.Cells
                Cell.Width = _columnWidth
                Cell.Height = _coordinateHeight
                Cell.Refresh(font, color, keyColor)
            Next
            For Each Cell As Cell In _bottomCoordinates.Cells
                Cell.Width = _columnWidth
                Cell.Height = _coordinateHeight
                Cell.Refresh(font, color, keyColor)
            Next

            ' Label text is written only when its axis is visible; the label cells still exist and
            ' are drawn with whatever text they already hold.
            If verticalVisible Then
                ApplyYCoordinates(verticalStyle, verticalOrder, verticalStartPoint, verticalIncrement, mirrorCoordinates)
            End If
            If horizontalVisible Then
                ApplyXCoordinates(horizontalStyle, horizontalOrder, horizontalStartPoint, horizontalIncrement, mirrorCoordinates)
            End If
        End Sub
        ''' <summary>
        ''' Estimates the widest vertical label as the value after Count + 1 increments, since the
        ''' loop runs from 0 to Count inclusive. Example: start 0, increment 5 and 10 rows give 0 +
        ''' 11 × 5 = 55, so the width of the text "55" is returned.
        ''' </summary>
        Private Function CalculateYCoordinateWidth(ByVal startPoint As Integer, ByVal increment As Integer, ByVal font As Font) As Integer
            Dim coordinates As Integer = startPoint
            For index As Integer = 0 To _rows.Count
                coordinates += increment
            Next
            Return Utilities.GetStringWidth(CStr(coordinates), font)
        End Function
        ''' <summary>
        ''' Uses the same count for the horizontal axis, then measures the height of that text with
        ''' its own measured width passed in.
        ''' </summary>
        Private Function CalculateXCoordinateHeight(ByVal startPoint As Integer, ByVal increment As Integer, ByVal font As Font) As Integer
            Dim coordinates As Integer = startPoint
            For index As Integer = 0 To _columns.Count
                coordinates += increment
            Next
            Dim width As Integer = Utilities.GetStringWidth(CStr(coordinates), font)
            Return Utilities.GetStringHeight(CStr(coordinates), font, width)
        End Function
        ''' <summary>
        ''' Writes the vertical labels into the left strip and, when mirrored, the same sequence
        ''' into the right strip. Ascending walks the strip from its last cell, which is placed
        ''' lowest, up to the first, so the bottom row gets startPoint and values grow upward;
        ''' Descending puts startPoint at the top. Example: 3 rows, start 1, increment 2, Ascending
        ''' gives bottom 1, middle 3, top 5.
        ''' </summary>
        Private Sub ApplyYCoordinates(ByVal style As GraphingCoordinateStyleEnumeration, ByVal order As GraphingOrderEnumeration, ByVal startPoint As Integer, ByVal increment As Integer, ByVal mirrorCoordinates As Boolean)
            Dim cell As Cell
            Dim startIndex As Integer, endIndex As Integer, loopIncrement As Integer
            Dim coordinate As Integer = startPoint
            Dim alignment As StringAlignment = StringAlignment.Center
            Dim lineAlignment As StringAlignment = StringAlignment.Center

            Select Case order
                Case GraphingOrderEnumeration.Ascending
                    startIndex = _leftCoordinates.Cells.Count - 1
                    endIndex = 0
                    loopIncrement = -1
                Case GraphingOrderEnumeration.Descending
                    startIndex = 0
                    endIndex = _leftCoordinates.Cells.Count - 1
                    loopIncrement = 1
            End Select
            For index As Integer = startIndex To endIndex Step loopIncrement
                cell = _leftCoordinates.Cells(index)
                cell.Alignment = alignment
                cell.LineAlignment = lineAlignment
                Select Case style
                    Case GraphingCoordinateStyleEnumeration.Numbers
                        ' The Integer is converted to its decimal text on assignment.
                        cell.Text = coordinate
                    Case GraphingCoordinateStyleEnumeration.Letters
                        ' For letters, the value is shifted when startPoint is below 1, so the
                        ' first label passes 1. Example: startPoint -2 gives -2 + 2 + 1 = 1, and
                        ' the next label gets 1 + increment; startPoint 0 gives 0 + 0 + 1 = 1.
                        ' From 1 upward the coordinate is passed unchanged.
                        If startPoint < 1 Then
                            cell.Text = MyMath.Utilities.GetLetterForNumber(coordinate + Math.Abs(startPoint) + 1)
                        Else
                            cell.Text = MyMath.Utilities.GetLetterForNumber(coordinate)
                        End If
                End Select

                coordinate += increment
            Next

            ' Restarts from startPoint so the right strip repeats exactly the left strip's labels,
            ' in the same order.
            coordinate = startPoint
            If mirrorCoordinates Then
                For index As Integer = startIndex To endIndex Step loopIncrement
                    cell = _rightCoordinates.Cells(index)
                    cell.Alignment = alignment
                    cell.LineAlignment = lineAlignment
                    Select Case style
                        Case GraphingCoordinateStyleEnumeration.Numbers
                            cell.Text = coordinate
                        Case GraphingCoordinateStyleEnumeration.Letters
                            If startPoint < 1 Then
                                cell.Text = MyMath.Utilities.GetLetterForNumber(coordinate + Math.Abs(startPoint) + 1)
                            Else
                                cell.Text = MyMath.Utilities.GetLetterForNumber(coordinate)
                            End If
                    End Select

                    coordinate += increment
                Next
            End If
        End Sub
        ''' <summary>
        ''' Ascending writes left to right across the bottom strip, Descending right to left;
        ''' mirrored labels go to the top strip in the same order. Example: 4 columns, start 0,
        ''' increment 10, Descending gives 30, 20, 10, 0 from left to right.
        ''' </summary>
        Private Sub ApplyXCoordinates(ByVal style As GraphingCoordinateStyleEnumeration, ByVal order As GraphingOrderEnumeration, ByVal startPoint As Integer, ByVal increment As Integer, ByVal mirrorCoordinates As Boolean)
            Dim cell As Cell
            Dim startIndex As Integer, endIndex As Integer, loopIncrement As Integer
            Dim coordinate As Integer = startPoint
            Dim alignment As StringAlignment = StringAlignment.Center
            Dim lineAlignment As StringAlignment = StringAlignment.Center

            Select Case order
                Case GraphingOrderEnumeration.Ascending
                    startIndex = 0
                    endIndex = _bottomCoordinates.Cells.Count - 1
                    loopIncrement = 1
                Case GraphingOrderEnumeration.Descending
                    startIndex = _bottomCoordinates.Cells.Count - 1
                    endIndex = 0
                    loopIncrement = -1
            End Select
            For index As Integer = startIndex To endIndex Step loopIncrement
                cell = _bottomCoordinates.Cells(index)
                cell.Alignment = alignment
                cell.LineAlignment = lineAlignment
                Select Case style
                    Case GraphingCoordinateStyleEnumeration.Numbers
                        cell.Text = coordinate
                    Case GraphingCoordinateStyleEnumeration.Letters
                        If startPoint < 1 Then
                            cell.Text = MyMath.Utilities.GetLetterForNumber(coordinate + Math.Abs(startPoint) + 1)
                        Else
                            cell.Text = MyMath.Utilities.GetLetterForNumber(coordinate)
                        End If
                End Select

                coordinate += increment
            Next

            ' Resets so the top strip repeats the bottom strip's labels.
            coordinate = startPoint
            If mirrorCoordinates Then
                For index As Integer = startIndex To endIndex Step loopIncrement
                    cell = _topCoordinates.Cells(index)
                    cell.Alignment = alignment
                    cell.LineAlignment = lineAlignment
                    Select Case style
                        Case GraphingCoordinateStyleEnumeration.Numbers
                            cell.Text = coordinate
                        Case GraphingCoordinateStyleEnumeration.Letters
                            If startPoint < 1 Then
                                cell.Text = MyMath.Utilities.GetLetterForNumber(coordinate + Math.Abs(startPoint) + 1)
                            Else
                                cell.Text = MyMath.Utilities.GetLetterForNumber(coordinate)
                            End If
                    End Select

                    coordinate += increment
                Next
            End If
        End Sub
        ''' <summary>
        ''' Only grid cells take the new key color; label cells keep the one Refresh gave them.
        ''' Cell.Draw uses the key color for answer cells.
        ''' </summary>
        Public Sub RefreshKeyColor(ByVal keyColor As Color)
            For Each cell As Cell In _cells
                cell.RefreshKeyColor(keyColor)
            Next
        End Sub
        ''' <summary>
        ''' Places everything horizontally from the graph's outer left edge. Refresh must run first,
        ''' because the steps use _coordinateWidth and _columnWidth. Example: left 10, strip width
        ''' 20 and column width 36 put the grid edge and first column at 30, and the next columns at
        ''' 66 and 102.
        ''' </summary>
        Public Sub SetLocationLeft(ByVal left As Integer)
            Me.Left = left
            _innerLeft = left + _coordinateWidth
            Dim temp As Single = left + _coordinateWidth
            Dim columnAdvance As Single = _columnWidth

            ' Every row line starts at the grid's left edge, while the columns step right by one
            ' column width each.
            For Each Row As Row In _rows
                Row.SetLocationLeft(temp)
            Next
            For Each Column As Column In _columns
                Column.SetLocationLeft(temp)
                temp += columnAdvance
            Next

            ' Grid cells copy the left of their column, so the columns must be placed before this
            ' loop.
            For Each cell As Cell In _cells
                cell.SetLocationLeft(_columns(cell.ColumnIndex).Left)
            Next
            ' The left strip starts 2 units left of the outer edge, and the right strip 2 units
            ' right of the grid's right edge.
            For Each cell As Cell In _leftCoordinates.Cells
                cell.SetLocationLeft(left - 2)
            Next
            For Each cell As Cell In _rightCoordinates.Cells
                cell.SetLocationLeft(left + _innerWidth + _coordinateWidth + 2)
            Next

            ' Top and bottom labels step like the columns, so each label lines up over or under
            ' its column.
            temp = left + _coordinateWidth
            For Each cell As Cell In _topCoordinates.Cells
                cell.SetLocationLeft(temp)
                temp += columnAdvance
            Next
            temp = left + _coordinateWidth
            For Each cell As Cell In _bottomCoordinates.Cells
                cell.SetLocationLeft(temp)
                temp += columnAdvance
            Next
        End Sub
        ''' <summary>
        ''' Vertical counterpart of SetLocationLeft, also run after Refresh: rows step down by the
        ''' row height from just below the top strip, and every column line starts there.
        ''' </summary>
        Public Sub SetLocationTop(ByVal top As Integer)
            Me.Top = top
            _innerTop = top + _coordinateHeight
            Dim temp As Single = top + _coordinateHeight
            Dim rowAdvance As Single = _rowHeight

            For Each Column As Column In _columns
                Column.SetLocationTop(temp)
            Next
            For Each Row As Row In _rows
                Row.SetLocationTop(temp)
                temp += rowAdvance
            Next

            ' Grid cells take the top of their row, which the loop above has just set.
            For Each cell As Cell In _cells
                cell.SetLocationTop(_rows(cell.RowIndex).Top)
            Next
            ' The top strip starts 2 units above the outer top; the bottom strip goes 4 units
            ' below the grid's bottom edge.
            For Each cell As Cell In _topCoordinates.Cells
                cell.SetLocationTop(top - 2)
            Next
            For Each cell As Cell In _bottomCoordinates.Cells
                cell.SetLocationTop(top + _innerHeight + _coordinateHeight + 4)
            Next

            ' Side labels step down like the rows, so each one lines up with its row.
            temp = top + _coordinateHeight
            For Each cell As Cell In _leftCoordinates.Cells
                cell.SetLocationTop(temp)
                temp += rowAdvance
            Next
            temp = top + _coordinateHeight
            For Each cell As Cell In _rightCoordinates.Cells
                cell.SetLocationTop(temp)
                temp += rowAdvance
            Next
        End Sub
        ''' <summary>
        ''' Shifts every stored position by the same amount without recomputing any size, so the
        ''' layout keeps its shape; only whole units can be added.
        ''' </summary>
        Public Sub AdjustLocationLeft(ByVal leftAdjustment As Integer)
            Me.Left += leftAdjustment
            _innerLeft += leftAdjustment

            For Each Row As Row In _rows
                Row.AdjustLocationLeft(leftAdjustment)
            Next
            For Each Column As Column In _columns
                Column.AdjustLocationLeft(leftAdjustment)
            Next

            For Each cell As Cell In _cells
                cell.AdjustLocationLeft(leftAdjustment)
            Next
            For Each cell As Cell In _leftCoordinates.Cells
                cell.AdjustLocationLeft(leftAdjustment)
            Next
            For Each cell As Cell In _rightCoordinates.Cells
                cell.AdjustLocationLeft(leftAdjustment)
            Next
            For Each cell As Cell In _topCoordinates.Cells
                cell.AdjustLocationLeft(leftAdjustment)
            Next
            For Each cell As Cell In _bottomCoordinates.Cells
                cell.AdjustLocationLeft(leftAdjustment)
            Next
        End Sub
        ''' <summary>
        ''' Vertical counterpart of AdjustLocationLeft, moving the same set of positions.
        ''' </summary>
        Public Sub AdjustLocationTop(ByVal topAdjustment As Integer)
            Me.Top += topAdjustment
            _innerTop += topAdjustment

            For Each Row As Row In _rows
                Row.AdjustLocationTop(topAdjustment)
            Next
            For Each Column As Column In _columns
                Column.AdjustLocationTop(topAdjustment)
            Next

            For Each cell As Cell In _cells
                cell.AdjustLocationTop(topAdjustment)
            Next
            For Each cell As Cell In _leftCoordinates.Cells
                cell.AdjustLocationTop(topAdjustment)
            Next
            For Each cell As Cell In _rightCoordinates.Cells
                cell.AdjustLocationTop(topAdjustment)
            Next
            For Each cell As Cell In _topCoordinates.Cells
                cell.AdjustLocationTop(topAdjustment)
            Next
            For Each cell As Cell In _bottomCoordinates.Cells
                cell.AdjustLocationTop(topAdjustment)
            Next
        End Sub
        ''' <summary>
        ''' Sets the text color of grid and label cells alike; key colors are left alone.
        ''' </summary>
        Public Sub ApplyFontColorChange(ByVal color As Color)
            For Each cell As Cell In _cells
                cell.Color = color
            Next
            For Each cell As Cell In _bottomCoordinates.Cells
                cell.Color = color
            Next
            For Each cell As Cell In _topCoordinates.Cells
                cell.Color = color
            Next
            For Each cell As Cell In _leftCoordinates.Cells
                cell.Color = color
            Next
            For Each cell As Cell In _rightCoordinates.Cells
                cell.Color = color
            Next
        End Sub
        ''' <summary>
        ''' Paints in two passes: first the lines or dots, then the text of every grid and label
        ''' cell on top. Each stored coordinate x is drawn at x × zoom − offset.
        ''' </summary>
        Public Sub Draw(ByVal graphics As Graphics, ByVal offsetLeft As Integer, ByVal offsetTop As Integer, ByVal zoom As Single, ByVal myStringFormat As StringFormat, ByVal drawKey As Boolean)
            ' Dots mode draws a dot where each column line meets each row line. It then adds the
            ' right-edge dots for each row, the bottom-edge dots for each column and the
            ' bottom-right corner, because columns and rows mark only their left and top lines.
            If _graphLineStyle = GraphingLineStyleEnumeration.Dots Then
                Dim left As Single, top As Single
                Dim brush As New SolidBrush(Color.Black)
                For Each column As Column In _columns
                    ' Each dot's box starts half a unit up and left of the point and is 2 units
                    ' wide, scaled by zoom.
                    left = (column.Left - 0.5) * zoom - offsetLeft
                    For Each Row As Row In _rows
                        top = (Row.Top - 0.5) * zoom - offsetTop
                        graphics.FillEllipse(brush, left, top, 2 * zoom, 2 * zoom)
                    Next
                Next
                ' x of the grid's right edge, used for the dots that close each row.
                left = (_innerLeft + _innerWidth - 0.5) * zoom - offsetLeft
                For Each Row As Row In _rows
                    top = (Row.Top - 0.5) * zoom - offsetTop
                    graphics.FillEllipse(brush, left, top, 2 * zoom, 2 * zoom)
                Next
                top = (_innerTop + _innerHeight - 0.5) * zoom - offsetTop
                For Each column As Column In _columns
                    left = (column.Left - 0.5) * zoom - offsetLeft
                    graphics.FillEllipse(brush, left, top, 2 * zoom, 2 * zoom)
                Next
                left = (_innerLeft + _innerWidth - 0.5) * zoom - offsetLeft
                top = (_innerTop + _innerHeight - 0.5) * zoom - offsetTop
                graphics.FillEllipse(brush, left, top, 2 * zoom, 2 * zoom)
                brush.Dispose()
            Else
                ' Each column draws its left line and each row its top line; DrawBorder adds the
                ' right and bottom edges to close the grid.
                For Each column As Column In _columns
                    column.Draw(graphics, offsetLeft, offsetTop, zoom)
                Next
                For Each Row As Row In _rows
                    Row.Draw(graphics, offsetLeft, offsetTop, zoom)
                Next

                Me.DrawBorder(graphics, offsetLeft, offsetTop, zoom)
            End If

            ' Cells are drawn in both modes, after the lines, so text sits above them.
            For Each cell As Cell In _cells
                cell.Draw(graphics, offsetLeft, offsetTop, zoom, myStringFormat, drawKey)
            Next
            For Each cell As Cell In _leftCoordinates.Cells
                cell.Draw(graphics, offsetLeft, offsetTop, zoom, myStringFormat, drawKey)
            Next
            For Each cell As Cell In _rightCoordinates.Cells
                cell.Draw(graphics, offsetLeft, offsetTop, zoom, myStringFormat, drawKey)
            Next
            For Each cell As Cell In _topCoordinates.Cells
                cell.Draw(graphics, offsetLeft, offsetTop, zoom, myStringFormat, drawKey)
            Next
            For Each cell As Cell In _bottomCoordinates.Cells
                cell.Draw(graphics, offsetLeft, offsetTop, zoom, myStringFormat, drawKey)
            Next
        End Sub
        ''' <summary>
        ''' Draws only the right and bottom edges of the grid, with a 1-unit pen scaled by zoom; the
        ''' left and top edges come from the first column and row.
        ''' </summary>
        Public Sub DrawBorder(ByVal graphics As Graphics, ByVal offsetLeft As Integer, ByVal offsetTop As Integer, ByVal zoom As Single)
            If graphics Is Nothing Then Throw New ArgumentNullException("graphics")

            Dim pen As Pen
            Dim penWidth As Single = 1 * zoom
            pen = New Pen(Color.Black, penWidth)

            Dim x1 As Single = (_innerLeft + _innerWidth) * zoom - offsetLeft
            Dim x2 As Single = (_innerLeft + _innerWidth) * zoom - offsetLeft
            Dim y1 As Single = _innerTop * zoom - offsetTop
            Dim y2 As Single = (_innerTop + _innerHeight) * zoom - offsetTop
            graphics.DrawLine(pen, x1, y1, x2, y2)

            x1 = _innerLeft * zoom - offsetLeft
            x2 = (_innerLeft + _innerWidth) * zoom - offsetLeft
            y1 = (_innerTop + _innerHeight) * zoom - offsetTop
            y2 = (_innerTop + _innerHeight) * zoom - offsetTop
            graphics.DrawLine(pen, x1, y1, x2, y2)

            pen.Dispose()
        End Sub
        ''' <summary>
        ''' Columns, rows and grid cells are copied into new lists. The four label sets are also
        ''' cloned, so the copy and the original hold separate label objects.
        ''' </summary>
        Public Function Clone() As Object Implements ICloneable.Clone
            ' MemberwiseClone copies the sizes and positions; the collections are then replaced so
            ' the copy does not share lists with the original. Each list is cloned on its own, so
            ' the grid cells in the copy's flat list are different objects from those in the
            ' copy's rows and columns.
            Dim copiedBarGraph As BarGraph = CType(Me.MemberwiseClone(), BarGraph)

            Dim newColumns As New MyCollections.TCollection(Of Column)
            For Each Column As Column In _columns
                newColumns.Add(CType(Column.Clone(), Column))
            Next
            copiedBarGraph._columns = newColumns

            Dim newRows As New MyCollections.TCollection(Of Row)
            For Each Row As Row In _rows
                newRows.Add(CType(Row.Clone(), Row))
            Next
            copiedBarGraph._rows = newRows

            Dim newCells As New MyCollections.TCollection(Of Cell)
            For Each cell As Cell In _cells
                newCells.Add(CType(cell.Clone(), Cell))
            Next
            copiedBarGraph._cells = newCells

            copiedBarGraph._leftCoordinates = CType(_leftCoordinates.Clone(), Column)
            copiedBarGraph._rightCoordinates = CType(_rightCoordinates.Clone(), Column)
            copiedBarGraph._topCoordinates = CType(_topCoordinates.Clone(), Row)
            copiedBarGraph._bottomCoordinates = CType(_bottomCoordinates.Clone(), Row)

            Return copiedBarGraph
        End Function

        ''' <summary>
        ''' Vertical grid line at Left, running from Top down Height; also used for the side label
        ''' strips.
        ''' </summary>
        Private Class Column
            Implements ICloneable

            Private _height As Single
            Public Property Height() As Single
                Get
                    Return _height
                End Get
                Set(ByVal value As Single)
                    _height = value
                End Set
            End Property
            Private _left As Single
            Public Property Left() As Single
                Get
                    Return _left
                End Get
                Set(ByVal value As Single)
                    _left = value
                End Set
            End Property
            Private _top As Single
            Public Property Top() As Single
                Get
                    Return _top
                End Get
                Set(ByVal value As Single)
                    _top = value
                End Set
            End Property
            Private _cells As New MyCollections.TCollection(Of Cell)
            Public Property Cells() As MyCollections.TCollection(Of Cell)
                Get
                    Return _cells
                End Get
                Set(ByVal value As MyCollections.TCollection(Of Cell))
                    _cells = value
                End Set
            End Property
            Public Sub SetLocationLeft(ByVal left As Single)
                Me.Left = left
            End Sub
            Public Sub SetLocationTop(ByVal top As Single)
                Me.Top = top
            End Sub
            ''' <summary>
            ''' The Adjust methods add to the current position, while the Set methods replace it.
            ''' </summary>
            Public Sub AdjustLocationLeft(ByVal leftAdjustment As Integer)
                Me.Left += leftAdjustment
            End Sub
            Public Sub AdjustLocationTop(ByVal topAdjustment As Integer)
                Me.Top += topAdjustment
            End Sub
            ''' <summary>
            ''' Draws a single vertical line at Left from Top to Top + Height, scaled by zoom and
            ''' shifted by the offsets.
            ''' </summary>
            Public Sub Draw(ByVal graphics As Graphics, ByVal offsetLeft As Integer, ByVal offsetTop As Integer, ByVal zoom As Single)
                If graphics Is Nothing Then Throw New ArgumentNullException("graphics")

                Dim pen As Pen
                Dim penWidth As Single = 1 * zoom
                pen = New Pen(Color.Black, penWidth)

                Dim x1 As Single = Me.Left * zoom - offsetLeft
                Dim x2 As Single = Me.Left * zoom - offsetLeft
                Dim y1 As Single = Me.Top * zoom - offsetTop
                Dim y2 As Single = (Me.Top + Me.Height) * zoom - offsetTop
                graphics.DrawLine(pen, x1, y1, x2, y2)

                pen.Dispose()
            End Sub
            ''' <summary>
            ''' The copy gets its own Cells list holding a clone of each cell.
            ''' </summary>
            Public Function Clone() As Object Implements ICloneable.Clone
                Dim copiedColumn As Column = CType(Me.MemberwiseClone(), Column)

                Dim newCells As New MyCollections.TCollection(Of Cell)
                For Each cell As Cell In Me.Cells
                    newCells.Add(CType(cell.Clone(), Cell))
                Next
                copiedColumn.Cells = newCells

                Return copiedColumn
            End Function
        End Class
        ''' <summary>
        ''' Horizontal grid line at Top, running from Left across Width; also used for the top and
        ''' bottom label strips.
        ''' </summary>
        Private Class Row
            Implements ICloneable

            Private _width As Single
            Public Property Width() As Single
                Get
                    Return _width
                End Get
                Set(ByVal value As Single)
                    _width = value
                End Set
            End Property
            Private _left As Single
            Public Property Left() As Single
                Get
                    Return _left
                End Get
                Set(ByVal value As Single)
                    _left = value
                End Set
            End Property
            Private _top As Single
            Public Property Top() As Single
                Get
                    Return _top
                End Get
                Set(ByVal value As Single)
                    _top = value
                End Set
            End Property
            Private _cells As New MyCollections.TCollection(Of Cell)
            Public Property Cells() As MyCollections.TCollection(Of Cell)
                Get
                    Return _cells
                End Get
                Set(ByVal value As MyCollections.TCollection(Of Cell))
                    _cells = value
                End Set
            End Property
            Public Sub SetLocationLeft(ByVal left As Single)
                Me.Left = left
            End Sub
            Public Sub SetLocationTop(ByVal top As Single)
                Me.Top = top
            End Sub
            Public Sub AdjustLocationLeft(ByVal leftAdjustment As Integer)
                Me.Left += leftAdjustment
            End Sub
            Public Sub AdjustLocationTop(ByVal topAdjustment As Integer)
                Me.Top += topAdjustment
            End Sub
            ''' <summary>
            ''' Draws a single horizontal line at Top from Left to Left + Width, scaled by zoom and
            ''' shifted by the offsets.
            ''' </summary>
            Public Sub Draw(ByVal graphics As Graphics, ByVal offsetLeft As Integer, ByVal offsetTop As Integer, ByVal zoom As Single)
                If graphics Is Nothing Then Throw New ArgumentNullException("graphics")

                Dim pen As Pen
                Dim penWidth As Single = 1 * zoom
                pen = New Pen(Color.Black, penWidth)

                Dim x1 As Single = Me.Left * zoom - offsetLeft
                Dim x2 As Single = (Me.Left + Me.Width) * zoom - offsetLeft
                Dim y1 As Single = Me.Top * zoom - offsetTop
                Dim y2 As Single = Me.Top * zoom - offsetTop
                graphics.DrawLine(pen, x1, y1, x2, y2)

                pen.Dispose()
            End Sub
            ''' <summary>
            ''' As with Column, the copy gets a fresh Cells list of cloned cells.
            ''' </summary>
            Public Function Clone() As Object Implements ICloneable.Clone
                Dim copiedRow As Row = CType(Me.MemberwiseClone(), Row)

                Dim newCells As New MyCollections.TCollection(Of Cell)
                For Each cell As Cell In Me.Cells
                    newCells.Add(CType(cell.Clone(), Cell))
                Next
                copiedRow.Cells = newCells

                Return copiedRow
            End Function
        End Class
        ''' <summary>
        ''' A text box: grid cells and label cells alike carry a position, a size, a font, colors
        ''' and alignments, and Draw paints Text into that box.
        ''' </summary>
        Private Class Cell
            Implements ICloneable

            ''' <summary>
            ''' Index of the owning column, set by Build; side label cells never get one, so theirs
            ''' stays 0.
            ''' </summary>
            Private _columnIndex As Integer
            Public Property ColumnIndex() As Integer
                Get
                    Return _columnIndex
                End Get
                Set(ByVal value As Integer)
                    _columnIndex = value
                End Set
            End Property
            ''' <summary>
            ''' Index of the owning row, set by Build; top and bottom label cells never get one, so
            ''' theirs stays 0.
            ''' </summary>
            Private _rowIndex As Integer
            Public Property RowIndex() As Integer
                Get
                    Return _rowIndex
                End Get
                Set(ByVal value As Integer)
                    _rowIndex = value
                End Set
            End Property
            Private _width As Single
            Public Property Width() As Single
                Get
                    Return _width
                End Get
                Set(ByVal value As Single)
                    _width = value
                End Set
            End Property
            Private _height As Single
            Public Property Height() As Single
                Get
                    Return _height
                End Get
                Set(ByVal value As Single)
                    _height = value
                End Set
            End Property
            Private _left As Single
            Public Property Left() As Single
                Get
                    Return _left
                End Get
                Set(ByVal value As Single)
                    _left = value
                End Set
            End Property
            Private _top As Single
            Public Property Top() As Single
                Get
                    Return _top
                End Get
                Set(ByVal value As Single)
                    _top = value
                End Set
            End Property
            ''' <summary>
            ''' Starts empty; in this class only ApplyXCoordinates and ApplyYCoordinates write it.
            ''' </summary>
            Private _text As String = String.Empty
            Public Property Text() As String
                Get
                    Return _text
                End Get
                Set(ByVal value As String)
                    _text = value
                End Set
            End Property
            Private _font As Font
            Public Property Font() As Font
                Get
                    Return _font
                End Get
                Set(ByVal value As Font)
                    _font = value
                End Set
            End Property
            Private _color As Color
            Public Property Color() As Color
                Get
                    Return _color
                End Get
                Set(ByVal value As Color)
                    _color = value
                End Set
            End Property
            ''' <summary>
            ''' Color used in place of Color when the cell is an answer and the key is drawn.
            ''' </summary>
            Private _keyColor As Color
            Public Property KeyColor() As Color
                Get
                    Return _keyColor
                End Get
                Set(ByVal value As Color)
                    _keyColor = value
                End Set
            End Property
            Private _alignment As StringAlignment
            Public Property Alignment() As StringAlignment
                Get
                    Return _alignment
                End Get
                Set(ByVal value As StringAlignment)
                    _alignment = value
                End Set
            End Property
            Private _lineAlignment As StringAlignment
            Public Property LineAlignment() As StringAlignment
                Get
                    Return _lineAlignment
                End Get
                Set(ByVal value As StringAlignment)
                    _lineAlignment = value
                End Set
            End Property

            ''' <summary>
            ''' Read-only here; Draw uses it to choose between the key color and the normal color.
            ''' </summary>
            Private _answer As Boolean
            Public ReadOnly Property Answer() As Boolean
                Get
                    Return _answer
                End Get
            End Property

            Public Sub SetLocationLeft(ByVal left As Single)
                Me.Left = left
            End Sub
            Public Sub SetLocationTop(ByVal top As Single)
                Me.Top = top
            End Sub
            Public Sub AdjustLocationLeft(ByVal leftAdjustment As Integer)
                Me.Left += leftAdjustment
            End Sub
            Public Sub AdjustLocationTop(ByVal topAdjustment As Integer)
                Me.Top += topAdjustment
            End Sub

            ''' <summary>
            ''' Must run before Draw, because Draw reads Font to build its scaled font.
            ''' </summary>
            Public Sub Refresh(ByVal font As Font, ByVal color As Color, ByVal keyColor As Color)
                Me.Font = font
                Me.Color = color
                Me.KeyColor = keyColor
            End Sub
            Public Sub RefreshKeyColor(ByVal keyColor As Color)
                Me.KeyColor = keyColor
            End Sub
            ''' <summary>
            ''' Scales the font size and the box by zoom, shifts the box by the offsets and draws
            ''' Text inside it. Example: font size 10 at zoom 1.5 draws at 15, and a cell at left 30
            ''' with offset 20 is drawn at 25.
            ''' </summary>
            Public Sub Draw(ByVal graphics As Graphics, ByVal offsetLeft As Integer, ByVal offsetTop As Integer, ByVal zoom As Single, ByVal myStringFormat As StringFormat, ByVal drawKey As Boolean)
                If graphics Is Nothing Then Throw New ArgumentNullException("graphics")
                If myStringFormat Is Nothing Then Throw New ArgumentNullException("stringFormat")

                Dim backColorBrush As New SolidBrush(Me.Color)
                Dim keyColorBrush As New SolidBrush(Me.KeyColor)

                Dim font As New Font(Me.Font.Name, (Me.Font.Size * zoom), Me.Font.Style)
                Dim left As Single = Me.Left * zoom - offsetLeft
                Dim top As Single = Me.Top * zoom - offsetTop
                Dim width As Single = (Me.Width) * zoom
                Dim height As Single = (Me.Height) * zoom
                Dim rectangleF As New RectangleF(left, top, width, height)

                ' The caller's format is cloned so that the per-cell alignments set here do not
                ' change it for other cells.
                Dim stringFormat As StringFormat = DirectCast(myStringFormat.Clone(), StringFormat)
                stringFormat.Alignment = Me.Alignment
                stringFormat.LineAlignment = Me.LineAlignment
                ' Answer cells are drawn in the key color, and only when drawKey is set; other
                ' cells always draw in Color.
                If Me.Answer Then
                    If drawKey Then
                        graphics.DrawString(Me.Text, font, keyColorBrush, rectangleF, stringFormat)
                    End If
                Else
                    graphics.DrawString(Me.Text, font, backColorBrush, rectangleF, stringFormat)
                End If

                ' The brushes, the scaled font and the cloned format are created on every call and
                ' disposed here.
                backColorBrush.Dispose()
                keyColorBrush.Dispose()
                font.Dispose()
                stringFormat.Dispose()
            End Sub
            ''' <summary>
            ''' Shallow copy: value fields are copied, and the Font reference is shared with the
            ''' original.
            ''' </summary>
            Public Function Clone() As Object Implements ICloneable.Clone
                Return Me.MemberwiseClone()
            End Function

        End Class

    End Class
End Namespace
