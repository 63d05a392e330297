' Lays out and paints one square sheet of graph paper with GDI+. The sheet is a grid of vertical
' lines, horizontal lines and text cells, framed by four strips of label cells. Build creates the
' rows, columns and grid cells, plus one more label cell per strip than there are grid lines.
' Refresh sizes everything from the font and graph size and writes the labels. SetLocationLeft and
' SetLocationTop turn those sizes into positions, the Adjust methods shift them, and Draw paints
' the sheet at a zoom and scroll offset. The calls must come in that order, because each step
' reads fields the one before it sets.
Namespace GraphPaper
''' <summary>
''' Each grid cell object is held in three places at once: the flat _cells list, its row's Cells
''' list and its column's Cells list.
''' </summary>
Public Class LineGraph
    Implements ICloneable

    ''' <summary>
    ''' One vertical grid line, given by a left position, a top and a height in unzoomed units. The
    ''' left and right label strips also use this type, but only its Cells list.
    ''' </summary>
    Private Class Column
        Implements ICloneable

        ''' <summary>
        ''' For grid columns this is the inner grid height that Refresh assigns, so the line spans
        ''' the whole grid.
        ''' </summary>
        Private _height As Single
        Private _left As Single
        Private _top As Single
        ''' <summary>
        ''' For a grid column this lists the cells of that column, top to bottom. For a label strip
        ''' it lists the label cells.
        ''' </summary>
        Private _cells As MyCollections.TCollection(Of Cell) = New MyCollections.TCollection(Of Cell)

        Public Property Height() As Single
            Get
                Return Me._height
            End Get
            Set(ByVal value As Single)
                Me._height = value
            End Set
        End Property

        Public Property Left() As Single
            Get
                Return Me._left
            End Get
            Set(ByVal value As Single)
                Me._left = value
            End Set
        End Property

        Public Property Top() As Single
            Get
                Return Me._top
            End Get
            Set(ByVal value As Single)
                Me._top = value
            End Set
        End Property

        Public Property Cells() As MyCollections.TCollection(Of Cell)
            Get
                Return Me._cells
            End Get
            Set(ByVal value As MyCollections.TCollection(Of Cell))
                Me._cells = value
            End Set
        End Property

        Public Sub SetLocationLeft(ByVal left As Single)
            Me.Left = left
        End Sub

        Public Sub SetLocationTop(ByVal top As Single)
            Me.Top = top
        End Sub

        ''' <summary>
        ''' The Integer delta is added to a Single position, so a fractional left that
        ''' SetLocationLeft set earlier is kept.
        ''' </summary>
        Public Sub AdjustLocationLeft(ByVal leftAdjustment As Integer)
            Me.Left += leftAdjustment
        End Sub

        Public Sub AdjustLocationTop(ByVal topAdjustment As Integer)
            Me.Top += topAdjustment
        End Sub


        ''' <summary>
        ''' Draws a single vertical line from Top to Top + Height at x = Left. Positions are scaled
        ''' by zoom first and then shifted by an offset given in zoomed units.
        ''' </summary>
        Public Sub Draw(ByVal graphics As Graphics, ByVal offsetLeft As Integer, ByVal offsetTop As Integer, ByVal zoom As Single)
            If graphics Is Nothing Then Throw New ArgumentNullException("graphics")

            Dim blackPen As Pen
            ' The pen width grows with zoom, so at zoom 2 the line is 2 pixels wide.
            Dim penWidth As Single = 1 * zoom
            blackPen = New Pen(Color.Black, penWidth)

            ' Both x values are the same, which makes the line vertical. Example: Left 30, zoom 2,
            ' offsetLeft 10 gives x = 30 * 2 - 10 = 50.
            Dim X As Single = Me.Left * zoom - offsetLeft
            Dim X1 As Single = Me.Left * zoom - offsetLeft
            Dim Y As Single = Me.Top * zoom - offsetTop
            Dim Y1 As Single = (Me.Top + Me.Height) * zoom - offsetTop
            graphics.DrawLine(blackPen, X, Y, X1, Y1)
            ' The pen is created on each call, so it is disposed here rather than kept.
            blackPen.Dispose()
        End Sub

        ''' <summary>
        ''' Copies the column and gives the copy a new list of cloned cells, so changing a cell in
        ''' the copy does not change the original's cells.
        ''' </summary>
        Public Function Clone() As Object Implements System.ICloneable.Clone
            Dim mClone As Column = CType(MyBase.MemberwiseClone, Column)

            ' We should also make a clone of the collection
            Dim clones As New MyCollections.TCollection(Of Cell)

            Dim cell As Cell
            For Each cell In Me.Cells
                clones.Add(CType(cell.Clone, Cell))
            Next
            ' Now set the clone's collecttion to be the collection of clones.
            mClone.Cells = clones

            Return mClone
        End Function
    End Class

    ''' <summary>
    ''' One horizontal grid line, given by a left position, a top and a width. The top and bottom
    ''' label strips also use this type, but only its Cells list.
    ''' </summary>
    Private Class Row
        Implements ICloneable

        ''' <summary>
        ''' For grid rows this is the inner grid width from Refresh, so every row line spans the
        ''' full grid.
        ''' </summary>
        Private _width As Single
        Private _left As Single
        Private _top As Single
        Private _cells As MyCollections.TCollection(Of Cell) = New MyCollections.TCollection(Of Cell)

        Public Property Width() As Single
            Get
                Return Me._width
            End Get
            Set(ByVal value As Single)
                Me._width = value
            End Set
        End Property

        Public Property Left() As Single
            Get
                Return Me._left
            End Get
            Set(ByVal value As Single)
                Me._left = value
            End Set
        End Property

        Public Property Top() As Single
            Get
                Return Me._top
            End Get
            Set(ByVal value As Single)
                Me._top = value
            End Set
        End Property

        Public Property Cells() As MyCollections.TCollection(Of Cell)
            Get
                Return Me._cells
            End Get
            Set(ByVal value As MyCollections.TCollection(Of Cell))
                Me._cells = value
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
        ''' Draws a single horizontal line from Left to Left + Width at y = Top, with zoom and
        ''' offset applied in the same way as Column.Draw.
        ''' </summary>
        Public Sub Draw(ByVal graphics As Graphics, ByVal offsetLeft As Integer, ByVal offsetTop As Integer, ByVal zoom As Single)
            If graphics Is Nothing Then Throw New ArgumentNullException("graphics")

            Dim blackPen As Pen
            Dim penWidth As Single = 1 * zoom
            blackPen = New Pen(Color.Black, penWidth)

            Dim X As Single = Me.Left * zoom - offsetLeft
            ' Example: Left 30, Width 360, zoom 1, offsetLeft 0 gives a line from x 30 to x 390.
            Dim X1 As Single = (Me.Left + Me.Width) * zoom - offsetLeft
            Dim Y As Single = Me.Top * zoom - offsetTop
            Dim Y1 As Single = Me.Top * zoom - offsetTop
            graphics.DrawLine(blackPen, X, Y, X1, Y1)
            blackPen.Dispose()
        End Sub

        ''' <summary>
        ''' Copies the row and clones each of its cells into a new list, in the same way as
        ''' Column.Clone.
        ''' </summary>
        Public Function Clone() As Object Implements System.ICloneable.Clone
            Dim mClone As Row = CType(MyBase.MemberwiseClone, Row)

            ' We should also make a clone of the collection
            Dim clones As New MyCollections.TCollection(Of Cell)

            Dim cell As Cell
            For Each cell In Me.Cells
                clones.Add(CType(cell.Clone, Cell))
            Next
            ' Now set the clone's collecttion to be the collection of clones.
            mClone.Cells = clones

            Return mClone
        End Function
    End Class

    ''' <summary>
    ''' A rectangle of text, used both for grid cells and for the coordinate labels around the grid.
    ''' Its position and size are in unzoomed units and are scaled only when it is drawn.
    ''' </summary>
    Private Class Cell
        Implements ICloneable
        ''' <summary>
        ''' These indices place the cell in the grid. SetLocationLeft and SetLocationTop use them to
        ''' look up the matching column's Left and row's Top. Label cells set only one of the two.
        ''' </summary>
        Private _columnIndex As Integer
        Private _rowIndex As Integer
        Private _width As Single
        Private _height As Single
        Private _left As Single
        Private _top As Single
        ''' <summary>
        ''' Starts empty, so a cell that never gets a label draws nothing instead of passing Nothing
        ''' to DrawString.
        ''' </summary>
        Private _text As String = String.Empty
        ''' <summary>
        ''' Draw reads Font.Name and Font.Size without a check, so Refresh must set this before the
        ''' first Draw.
        ''' </summary>
        Private _font As Font
        Private _color As Color
        ''' <summary>
        ''' Brush color used for cells whose Answer flag is True. Those cells are drawn only when
        ''' Draw is asked to show the key.
        ''' </summary>
        Private _keyColor As Color
        Private _alignment As StringAlignment
        Private _lineAlignment As StringAlignment
        Private _answer As Boolean

        Public Property ColumnIndex() As Integer
            Get
                Return _columnIndex
            End Get
            Set(ByVal value As Integer)
                _columnIndex = value
            End Set
        End Property

        Public Property RowIndex() As Integer
            Get
                Return _rowIndex
            End Get
            Set(ByVal value As Integer)
                _rowIndex = value
            End Set
        End Property

        Public Property Width() As Single
            Get
                Return Me._width
            End Get
            Set(ByVal value As Single)
                Me._width = value
            End Set
        End Property

        Public Property Height() As Single
            Get
                Return Me._height
            End Get
            Set(ByVal value As Single)
                Me._height = value
            End Set
        End Property

        Public Property Left() As Single
            Get
                Return Me._left
            End Get
            Set(ByVal value As Single)
                Me._left = value
            End Set
        End Property

        Public Property Top() As Single
            Get
                Return Me._top
            End Get
            Set(ByVal value As Single)
                Me._top = value
            End Set
        End Property

        Public Property Text() As String
            Get
                Return Me._text
            End Get
            Set(ByVal value As String)
                Me._text = value
            End Set
        End Property

        Public Property Font() As Font
            Get
                Return Me._font
            End Get
            Set(ByVal value As Font)
                Me._font = value
            End Set
        End Property

        Public Property Color() As Color
            Get
                Return Me._color
            End Get
            Set(ByVal value As Color)
                Me._color = value
            End Set
        End Property

        Public Property KeyColor() As Color
            Get
                Return Me._keyColor
            End Get
            Set(ByVal value As Color)
                Me._keyColor = value
            End Set
        End Property


        Public Property Alignment() As StringAlignment
            Get
                Return Me._alignment
            End Get
            Set(ByVal value As StringAlignment)
                Me._alignment = value
            End Set
        End Property

        Public Property LineAlignment() As StringAlignment
            Get
                Return Me._lineAlignment
            End Get
            Set(ByVal value As StringAlignment)
                Me._lineAlignment = value
            End Set
        End Property

        Public ReadOnly Property Answer() As Boolean
            Get
                Return Me._answer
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
        ''' Called from LineGraph.Refresh for every grid and label cell, so all of them share one
        ''' font and one pair of colors.
        ''' </summary>
        Public Sub Refresh(ByVal font As Font, ByVal color As Color, ByVal keyColor As Color)
            Me.Font = font
            Me.Color = color
            Me.KeyColor = keyColor
        End Sub

        ''' <summary>
        ''' Changes only the key color and leaves the font and normal color as they are.
        ''' </summary>
        Public Sub RefreshKeyColor(ByVal keyColor As Color)
            Me.KeyColor = keyColor
        End Sub


        ''' <summary>
        ''' Draws the cell's text inside its rectangle, scaled by zoom and shifted by the offset.
        ''' Throws when the graphics or string format argument is Nothing.
        ''' </summary>
        Public Sub Draw(ByVal graphics As Graphics, ByVal offsetLeft As Integer, ByVal offsetTop As Integer, ByVal zoom As Single, ByVal myStringFormat As StringFormat, ByVal drawKey As Boolean)
            If graphics Is Nothing Then Throw New ArgumentNullException("graphics")
            If myStringFormat Is Nothing Then Throw New ArgumentNullException("stringFormat")

            ' Both brushes are created on every call so that either branch below can use one. All
            ' of the GDI+ objects made here are disposed at the end.
            Dim solidBrush As New SolidBrush(Me.Color)
            Dim solidBrushKey As New SolidBrush(Me.KeyColor)

            ' A new font at the zoomed size. Example: a 10 point font at zoom 1.5 is drawn at 15
            ' points, so the text grows along with the lines.
            Dim adjustedFont As New Font(Me.Font.Name, Me.Font.Size * zoom, Me.Font.Style)

            Dim left1 As Single
            Dim top As Single
            Dim width As Single
            Dim height As Single
            ' Only the origin has the offset subtracted. Width and height are just scaled.
            ' Example: Left 40, zoom 2, offsetLeft 30 gives a rectangle left of 50.
            left1 = Me.Left * zoom - offsetLeft
            top = Me.Top * zoom - offsetTop
            width = Me.Width * zoom
            height = Me.Height * zoom
            Dim rect As RectangleF = New RectangleF(left1, top, width, height)

            ' The caller's format is cloned before this cell's own alignments are applied, so the
            ' shared format passed to every cell is left unchanged.
            Dim cellFormat As StringFormat = CType(myStringFormat.Clone(), StringFormat)
            cellFormat.Alignment = Me.Alignment
            cellFormat.LineAlignment = Me.LineAlignment

            ' An Answer cell is drawn in the key color, and only when drawKey is True. Any other
            ' cell is drawn in its normal color.
            If Me.Answer = True Then
                If drawKey = True Then
                    graphics.DrawString(Me.Text, adjustedFont, solidBrushKey, rect, cellFormat)
                End If
            Else
                graphics.DrawString(Me.Text, adjustedFont, solidBrush, rect, cellFormat)
            End If

            solidBrush.Dispose()
            solidBrushKey.Dispose()
            adjustedFont.Dispose()
            cellFormat.Dispose()
        End Sub

        ''' <summary>
        ''' A shallow copy. The Font reference is shared with the original, while the value fields,
        ''' such as position, size, indices and colors, are copied.
        ''' </summary>
        Public Function Clone() As Object Implements System.ICloneable.Clone
            Return MyBase.MemberwiseClone()
        End Function
    End Class

    ''' <summary>
    ''' Width of the left and right label strips, taken from the measured width of a coordinate
    ''' string.
    ''' </summary>
    Private _coordinateWidth As Single
    ''' <summary>
    ''' Height of the top and bottom label strips, taken from the measured height plus 2.
    ''' </summary>
    Private _coordinateHeight As Single
    ''' <summary>
    ''' Inner size divided by the number of columns, and by the number of rows for row height.
    ''' Refresh sets both.
    ''' </summary>
    Private _columnWidth As Single
    Private _rowHeight As Single
    ''' <summary>
    ''' Size of the grid area once the label strips are taken off the graph size.
    ''' </summary>
    Private _innerWidth As Single
    Private _innerHeight As Single
    ''' <summary>
    ''' Top-left corner of the grid area. SetLocationLeft and SetLocationTop set it, the Adjust
    ''' methods shift it, and DrawBorder and the dot style read it.
    ''' </summary>
    Private _innerLeft As Single
    Private _innerTop As Single


    ''' <summary>
    ''' Grid structure from Build. The same Cell objects appear in _cells and in each row's and
    ''' column's Cells list.
    ''' </summary>
    Private _columns As MyCollections.TCollection(Of Column) = New MyCollections.TCollection(Of Column)
    Private _rows As MyCollections.TCollection(Of Row) = New MyCollections.TCollection(Of Row)
    Private _cells As MyCollections.TCollection(Of Cell) = New MyCollections.TCollection(Of Cell)

    ''' <summary>
    ''' Label strips. Left and right hold one cell per horizontal grid line. Top and bottom hold one
    ''' cell per vertical grid line.
    ''' </summary>
    Private _leftCoordinates As Column = New Column
    Private _rightCoordinates As Column = New Column
    Private _topCoordinates As Row = New Row
    Private _bottomCoordinates As Row = New Row

    ''' <summary>
    ''' Chosen in Refresh. Dots draws only intersection points, and any other value draws full
    ''' lines, cell text and the border.
    ''' </summary>
    Private _graphLineStyle As GraphingLineStyleEnumeration

    ' All LineGraphs are visible when they are created
    Private _visible As Boolean = True

    Public Property Visible() As Boolean
        Get
            Return Me._visible
        End Get
        Set(ByVal value As Boolean)
            Me._visible = value
        End Set
    End Property

    ''' <summary>
    ''' Refresh sets both Width and Height to the same graphSize, so the sheet is square.
    ''' </summary>
    Private _width As Integer
    Public Property Width() As Integer
        Get
            Return Me._width
        End Get
        Set(ByVal value As Integer)
            Me._width = value
        End Set
    End Property


    Private _height As Integer
    Public Property Height() As Integer
        Get
            Return Me._height
        End Get
        Set(ByVal value As Integer)
            Me._height = value
        End Set
    End Property

    Private _left As Integer
    Public Property Left() As Integer
        Get
            Return Me._left
        End Get
        Set(ByVal value As Integer)
            Me._left = value
        End Set
    End Property

    Private _top As Integer
    Public Property Top() As Integer
        Get
            Return Me._top
        End Get
        Set(ByVal value As Integer)
            Me._top = value
        End Set
    End Property

    ''' <summary>
    ''' Recreates the grid from scratch for the given counts. Grid cells are built row by row, so
    ''' _cells is in row-major order. A count of zero or less gives no rows or columns.
    ''' </summary>
    Public Sub Build(ByVal numberOfColumns As Integer, ByVal numberOfRows As Integer)
        ' This is here for the sake of consistency with other graph papers.

        Dim currentCell As Cell
        Dim currentColumn As Column
        Dim counter As Integer
        Dim currentRow As Row
        Dim rowCounter As Integer
        Dim columnCounter As Integer


        ' Everything is cleared first, so calling Build again does not leave stale cells from an
        ' earlier size.
        Me._columns.Clear()
        Me._rows.Clear()
        Me._cells.Clear()
        Me._leftCoordinates.Cells.Clear()
        Me._rightCoordinates.Cells.Clear()
        Me._topCoordinates.Cells.Clear()
        Me._bottomCoordinates.Cells.Clear()

        For counter = 0 To numberOfColumns - 1

            currentColumn = New Column

            Me._columns.Add(currentColumn)
        Next

        For counter = 0 To numberOfRows - 1

            currentRow = New Row

            Me._rows.Add(currentRow)
        Next

        ' Example: 2 rows and 3 columns give 6 cells. Their (row, column) pairs are (0,0), (0,1),
        ' (0,2), (1,0) and so on, and each is added to its row, its column and _cells.
        For rowCounter = 0 To Me._rows.Count - 1

            For columnCounter = 0 To Me._columns.Count - 1

                currentCell = New Cell
                currentCell.RowIndex = rowCounter
                ' this is potentially redundant
                Me._rows(rowCounter).Cells.Add(currentCell)
                currentCell.ColumnIndex = columnCounter
                Me._columns(columnCounter).Cells.Add(currentCell)

                Me._cells.Add(currentCell)
            Next
        Next


        ' Build coordinate cells
        numberOfRows = Me._rows.Count
        ' The counts are read back from the collections, so a negative argument becomes 0 here.
        numberOfColumns = Me._columns.Count
        ' The loop runs to the count inclusive, making one more label cell than there are rows.
        ' Example: 10 rows give 11 left labels, one for each horizontal line including the bottom
        ' edge.
        For rowCounter = 0 To numberOfRows
            currentCell = New Cell
            currentCell.RowIndex = rowCounter
            Me._leftCoordinates.Cells.Add(currentCell)
        Next

        For rowCounter = 0 To numberOfRows
            currentCell = New Cell
            currentCell.RowIndex = rowCounter
            Me._rightCoordinates.Cells.Add(currentCell)
        Next

        ' Likewise, 6 columns give 7 bottom and 7 top labels, one for each vertical line including
        ' the right edge.
        For columnCounter = 0 To numberOfColumns
            currentCell = New Cell
            currentCell.ColumnIndex = columnCounter
            Me._bottomCoordinates.Cells.Add(currentCell)
        Next


        For columnCounter = 0 To numberOfColumns
            currentCell = New Cell
            currentCell.ColumnIndex = columnCounter
            Me._topCoordinates.Cells.Add(currentCell)
        Next
    End Sub

    ''' <summary>
    ''' Sizes every part from graphSize and the font, restyles every cell and rewrites the labels.
    ''' It reads the row and column counts, so Build must come first, and SetLocationLeft and
    ''' SetLocationTop must follow to place the parts.
    ''' </summary>
    Public Sub Refresh(ByVal font As Font, ByVal color As Color, ByVal keyColor As Color, ByVal mirrorCoordinates As Boolean, ByVal graphSize As Integer, ByVal horizontalVisible As Boolean, ByVal horizontalStyle As GraphingCoordinateStyleEnumeration, ByVal horizontalOrder As GraphingOrderEnumeration, ByVal horizontalStartPoint As Integer, ByVal horizontalIncrement As Integer, ByVal verticalVisible As Boolean, ByVal verticalStyle As GraphingCoordinateStyleEnumeration, ByVal verticalOrder As GraphingOrderEnumeration, ByVal verticalStartPoint As Integer, ByVal verticalIncrement As Integer, ByVal graphLineStyle As GraphingLineStyleEnumeration)

        Me._graphLineStyle = graphLineStyle

        ' The label strip sizes are measured first, because the inner grid size below is what is
        ' left after taking them off.
        Me._coordinateWidth = Me.CalculateYCoordinateWidth(verticalStartPoint, verticalIncrement, font)
        ' The vertical start and increment size the left and right strips. The horizontal ones
        ' size the top and bottom strips.
        Me._coordinateHeight = Me.CalculateXCoordinateHeight(horizontalStartPoint, horizontalIncrement, font) + 2

        Me.Height = graphSize
        Me.Width = graphSize

        ' Trying to adjust inner dimensions to fit our width
        Me._innerWidth = graphSize - (Me._coordinateWidth * 2)
        ' Strips sit on both sides. Example: graphSize 400 and a strip width of 20 give an inner
        ' width of 400 - 2 * 20 = 360.
        Me._innerHeight = graphSize - (Me._coordinateHeight * 2)

        Try
            ' Example: an inner width of 360 with 6 columns gives a column width of 60.
            Me._columnWidth = Me._innerWidth / Me._columns.Count
        Catch ex As DivideByZeroException
        End Try

        Try
            Me._rowHeight = Me._innerHeight / Me._rows.Count
        Catch ex As DivideByZeroException
        End Try


        Dim currentColumn As Column
        For Each currentColumn In Me._columns
            ' Every grid line spans the full inner area: columns reach the inner height and rows
            ' reach the inner width.
            currentColumn.Height = _innerHeight
        Next

        Dim currentRow As Row
        For Each currentRow In Me._rows
            currentRow.Width = _innerWidth
        Next

        Dim currentCell As Cell
        ' Grid cells get the column width and row height, so each one fills exactly one grid
        ' square.
        For Each currentCell In Me._cells
            ' Set all cell's height to RowHeight and width to ColumnWidth
            currentCell.Width = Me._columnWidth
            currentCell.Height = Me._rowHeight
            currentCell.Refresh(font, color, keyColor)
        Next

        ' Set coordinate properties
        currentCell = Nothing
        For Each currentCell In Me._leftCoordinates.Cells
            ' Left and right labels are as wide as their strip and one row high, so SetLocationTop
            ' can center each one on a horizontal line.
            currentCell.Width = Me._coordinateWidth
            currentCell.Height = Me._rowHeight
            currentCell.Refresh(font, color, keyColor)
        Next

        currentCell = Nothing
        For Each currentCell In Me._rightCoordinates.Cells
            currentCell.Width = Me._coordinateWidth
            currentCell.Height = Me._rowHeight
            currentCell.Refresh(font, color, keyColor)
        Next

        currentCell = Nothing
        For Each currentCell In Me._topCoordinates.Cells
            ' Top and bottom labels are one column wide and as high as their strip, so
            ' SetLocationLeft can center each one on a vertical line.
            currentCell.Width = Me._columnWidth
            currentCell.Height = Me._coordinateHeight
            currentCell.Refresh(font, color, keyColor)
        Next

        currentCell = Nothing
        For Each currentCell In Me._bottomCoordinates.Cells
            currentCell.Width = Me._columnWidth
            currentCell.Height = Me._coordinateHeight
            currentCell.Refresh(font, color, keyColor)
        Next

        ' apply coordinates
        If verticalVisible = True Then
            ' When an axis is hidden its label text is not rewritten here, so any text already in
            ' those cells stays.
            Me.ApplyYCoordinates(verticalStyle, verticalOrder, verticalStartPoint, verticalIncrement, mirrorCoordinates)
        End If
        If horizontalVisible = True Then
            Me.ApplyXCoordinates(horizontalStyle, horizontalOrder, horizontalStartPoint, horizontalIncrement, mirrorCoordinates)
        End If
    End Sub

    ''' <summary>
    ''' Measures the widest expected vertical label to size the left and right strips.
    ''' </summary>
    Private Function CalculateYCoordinateWidth(ByVal startPoint As Integer, ByVal increment As Integer, ByVal font As Font) As Integer
        Dim maxCoordinate As Integer = startPoint
        Dim counter As Integer
        ' The loop runs Count + 1 times, so the result is startPoint + (rows + 1) * increment.
        ' Example: start 0, increment 5 and 10 rows give 55.
        For counter = 0 To Me._rows.Count
            maxCoordinate += increment
        Next

        ' The value is measured as plain digits through Utilities, even when the labels are shown
        ' as letters.
        Dim numberWidth As Integer = Utilities.GetStringWidth(CStr(maxCoordinate), font)

        Return numberWidth
    End Function

    ''' <summary>
    ''' Measures the height of the largest expected horizontal label. The column count drives the
    ''' loop in the same way as for rows.
    ''' </summary>
    Private Function CalculateXCoordinateHeight(ByVal startPoint As Integer, ByVal increment As Integer, ByVal font As Font) As Integer
        Dim maxCoordinate As Integer = startPoint
        Dim counter As Integer
        For counter = 0 To Me._columns.Count
            maxCoordinate += increment
        Next

        Dim numberWidth As Integer = Utilities.GetStringWidth(CStr(maxCoordinate), font)
        ' The measured width is passed on so the height is measured for a string of that width.
        Dim numberHeight As Integer = Utilities.GetStringHeight(CStr(maxCoordinate), font, numberWidth)
        Return numberHeight
    End Function

    ''' <summary>
    ''' Writes the text and alignment of the left label strip, and of the right strip when mirroring
    ''' is on. It walks the cells in an order that depends on direction, adding the increment at
    ''' each step.
    ''' </summary>
    Private Sub ApplyYCoordinates(ByVal style As GraphingCoordinateStyleEnumeration, ByVal order As GraphingOrderEnumeration, ByVal startPoint As Integer, ByVal increment As Integer, ByVal mirrorCoordinates As Boolean)

        Dim cell As Cell
        Dim styleStart As Integer
        Dim styleStop As Integer
        Dim styleStep As Integer
        Dim coordinate As Integer = startPoint
        Dim textAlignment As StringAlignment = StringAlignment.Center
        Dim lineAlignment As StringAlignment = StringAlignment.Center
        ' Left labels are positioned top to bottom by index. Ascending therefore fills from the
        ' last index upward, so values grow toward the top. Example: 3 rows, start 0, increment 5
        ' give index 3 = 0, 2 = 5, 1 = 10, 0 = 15.
        Select Case order
            Case GraphingOrderEnumeration.Ascending
                styleStart = Me._leftCoordinates.Cells.Count - 1
                styleStop = 0
                styleStep = -1

            Case GraphingOrderEnumeration.Descending
                styleStart = 0
                styleStop = Me._leftCoordinates.Cells.Count - 1
                styleStep = 1
        End Select


        Dim counter As Integer
        For counter = styleStart To styleStop Step styleStep
            cell = Me._leftCoordinates.Cells(counter)
            cell.Alignment = textAlignment
            cell.LineAlignment = lineAlignment
            Select Case style

                Case GraphingCoordinateStyleEnumeration.Numbers
                    cell.Text = coordinate.ToString

                Case GraphingCoordinateStyleEnumeration.Letters

                    If startPoint < 1 Then
                        ' When the start is below 1, the value is shifted so the first label maps
                        ' to 1. Example: start -2 gives -2 + 2 + 1 = 1, then 2, 3 and so on with
                        ' increment 1.
                        cell.Text = MyMath.Utilities.GetLetterForNumber(coordinate + System.Math.Abs(startPoint) + 1)
                    Else
                        cell.Text = MyMath.Utilities.GetLetterForNumber(coordinate)
                    End If
            End Select
            ' Any other style value leaves the cell's text as it was, but the coordinate still
            ' advances.
            coordinate += increment
        Next


        ' The count is reset so the right strip repeats exactly the same labels in the same order.
        ' Both strips were built with the same number of cells.
        coordinate = startPoint
        If mirrorCoordinates Then
            For counter = styleStart To styleStop Step styleStep
                cell = Me._rightCoordinates.Cells(counter)
                cell.Alignment = textAlignment
                cell.LineAlignment = lineAlignment
                Select Case style

                    Case GraphingCoordinateStyleEnumeration.Numbers
                        cell.Text = coordinate.ToString

                    Case GraphingCoordinateStyleEnumeration.Letters

                        If startPoint < 1 Then
                            cell.Text = MyMath.Utilities.GetLetterForNumber(coordinate + System.Math.Abs(startPoint) + 1)
                        Else
                            cell.Text = MyMath.Utilities.GetLetterForNumber(coordinate)
                        End If

                End Select
                coordinate += increment
            Next

        End If
    End Sub

    ''' <summary>
    ''' Same as ApplyYCoordinates but for the bottom strip, and for the top strip when mirroring is
    ''' on.
    ''' </summary>
    Private Sub ApplyXCoordinates(ByVal style As GraphingCoordinateStyleEnumeration, ByVal order As GraphingOrderEnumeration, ByVal startPoint As Integer, ByVal increment As Integer, ByVal mirrorCoordinates As Boolean)

        Dim cell As Cell
        Dim styleStart As Integer
        Dim styleStop As Integer
        Dim styleStep As Integer
        Dim coordinate As Integer = startPoint
        Dim textAlignment As StringAlignment = StringAlignment.Center
        Dim lineAlignment As StringAlignment = StringAlignment.Center
        Select Case order
            ' Bottom labels are positioned left to right by index, so Ascending walks forward and
            ' values grow to the right. Example: start 1, increment 1 and 3 columns give 1, 2, 3,
            ' 4.
            Case GraphingOrderEnumeration.Ascending
                styleStart = 0
                ' The bottom strip's count also bounds the loop over the top strip below. This
                ' works because Build gives both strips columns + 1 cells.
                styleStop = Me._bottomCoordinates.Cells.Count - 1
                styleStep = 1

            Case GraphingOrderEnumeration.Descending
                styleStart = Me._bottomCoordinates.Cells.Count - 1
                styleStop = 0
                styleStep = -1
        End Select


        Dim counter As Integer
        For counter = styleStart To styleStop Step styleStep
            cell = Me._bottomCoordinates.Cells(counter)
            cell.Alignment = textAlignment
            cell.LineAlignment = lineAlignment
            Select Case style

                Case GraphingCoordinateStyleEnumeration.Numbers
                    cell.Text = coordinate.ToString

                Case GraphingCoordinateStyleEnumeration.Letters

                    If startPoint < 1 Then
                        cell.Text = MyMath.Utilities.GetLetterForNumber(coordinate + System.Math.Abs(startPoint) + 1)
                    Else
                        cell.Text = MyMath.Utilities.GetLetterForNumber(coordinate)
                    End If
            End Select
            coordinate += increment
        Next

        coordinate = startPoint
        If mirrorCoordinates Then
            For counter = styleStart To styleStop Step styleStep
                cell = Me._topCoordinates.Cells(counter)
                cell.Alignment = textAlignment
                cell.LineAlignment = lineAlignment
                Select Case style

                    Case GraphingCoordinateStyleEnumeration.Numbers
                        cell.Text = coordinate.ToString

                    Case GraphingCoordinateStyleEnumeration.Letters

                        If startPoint < 1 Then
                            cell.Text = MyMath.Utilities.GetLetterForNumber(coordinate + System.Math.Abs(startPoint) + 1)
                        Else
                            cell.Text = MyMath.Utilities.GetLetterForNumber(coordinate)
                        End If
                End Select
                coordinate += increment
            Next

        End If
    End Sub

    ''' <summary>
    ''' Only grid cells take the new key color. Label cells keep the key color from the last
    ''' Refresh.
    ''' </summary>
    Public Sub RefreshKeyColor(ByVal keyColor As System.Drawing.Color)
        Dim cell As Cell
        For Each cell In Me._cells
            cell.RefreshKeyColor(keyColor)
        Next
    End Sub

    ''' <summary>
    ''' Turns the sizes from Refresh into horizontal positions for every part, starting from the
    ''' outer left edge of the sheet.
    ''' </summary>
    Public Sub SetLocationLeft(ByVal left As Integer)
        Me.Left = left

        'set location for coordinate properties
        Me._innerLeft = left + Me._coordinateWidth
        ' The grid starts after the left label strip. Every row line starts there, and column
        ' lines step right by the column width.
        Dim aLeft As Single = left + Me._coordinateWidth
        Dim width As Single = Me._columnWidth

        Dim row As Row
        For Each row In Me._rows
            row.SetLocationLeft(aLeft)
        Next

        Dim column As Column
        ' Example: left 10, strip width 20 and column width 60 place the columns at 30, 90, 150
        ' and so on.
        For Each column In Me._columns
            column.SetLocationLeft(aLeft)
            aLeft += width
        Next

        'set cell properties
        Dim cell As Cell
        ' Cells copy their column's left, so the columns must be placed before this loop.
        For Each cell In Me._cells
            cell.SetLocationLeft(Me._columns(cell.ColumnIndex).Left)
        Next

        'set left coordinate properties
        For Each cell In Me._leftCoordinates.Cells
            ' Left labels sit 2 units left of the sheet edge.
            cell.SetLocationLeft(left - 2)
        Next

        'set right coordinate properties
        For Each cell In Me._rightCoordinates.Cells
            ' Example: left 10, inner width 360 and strip width 20 put the right labels at 10 +
            ' 360 + 20 + 2 = 392.
            cell.SetLocationLeft(left + Me._innerWidth + Me._coordinateWidth + 2)
        Next

        ' set top coordinate properties
        aLeft = left + Me._coordinateWidth - Me._columnWidth / 2
        ' Labels start half a column before the grid so each one is centered on a vertical line.
        ' With the numbers above they start at 0, 60, 120, centered on 30, 90, 150.
        For Each cell In Me._topCoordinates.Cells
            cell.SetLocationLeft(aLeft)
            aLeft += width
        Next

        ' set bottom coordinate properties
        aLeft = left + Me._coordinateWidth - Me._columnWidth / 2
        For Each cell In Me._bottomCoordinates.Cells
            cell.SetLocationLeft(aLeft)
            aLeft += width
        Next

    End Sub

    ''' <summary>
    ''' The vertical counterpart of SetLocationLeft. Row lines step down by the row height from
    ''' below the top strip, and cells copy their row's top.
    ''' </summary>
    Public Sub SetLocationTop(ByVal top As Integer)
        Me.Top = top

        'set location for coordinate properties
        Me._innerTop = top + Me._coordinateHeight
        Dim aTop As Single = top + Me._coordinateHeight
        Dim height As Single = Me._rowHeight

        Dim column As Column
        For Each column In Me._columns
            column.SetLocationTop(aTop)
        Next

        Dim row As Row
        For Each row In Me._rows
            row.SetLocationTop(aTop)
            aTop += height
        Next

        'set cell properties
        Dim cell As Cell
        For Each cell In Me._cells
            ' Rows must be placed before this loop, because cells read their row's top.
            cell.SetLocationTop(Me._rows(cell.RowIndex).Top)
        Next

        'set top coordinate properties
        For Each cell In Me._topCoordinates.Cells
            cell.SetLocationTop(top - 2)
        Next

        'set bottom coordinate properties
        For Each cell In Me._bottomCoordinates.Cells
            ' Bottom labels are placed below the grid and the bottom strip's height plus 4.
            ' Example: top 0, inner height 360 and strip height 14 give 378.
            cell.SetLocationTop(top + Me._innerHeight + Me._coordinateHeight + 4)
        Next

        ' set left coordinate properties
        aTop = top + Me._coordinateHeight - Me._rowHeight / 2
        ' Starting half a row above the grid centers each left label on a horizontal line,
        ' including the top and bottom edges.
        For Each cell In Me._leftCoordinates.Cells
            cell.SetLocationTop(aTop)
            aTop += height
        Next

        ' set right coordinate properties
        aTop = top + Me._coordinateHeight - Me._rowHeight / 2
        For Each cell In Me._rightCoordinates.Cells
            cell.SetLocationTop(aTop)
            aTop += height
        Next

    End Sub

    ''' <summary>
    ''' Moves the whole sheet sideways by a delta without recomputing the layout.
    ''' Row.AdjustLocationLeft moves only the row's own position, so each shared cell is moved once,
    ''' through _cells.
    ''' </summary>
    Public Sub AdjustLocationLeft(ByVal leftAdjustment As Integer)
        Me.Left += leftAdjustment
        Me._innerLeft += leftAdjustment

        Dim row As Row
        For Each row In Me._rows
            row.AdjustLocationLeft(leftAdjustment)
        Next

        Dim column As Column
        For Each column In Me._columns
            column.AdjustLocationLeft(leftAdjustment)
        Next

        Dim cell As Cell
        For Each cell In Me._cells
            cell.AdjustLocationLeft(leftAdjustment)
        Next

        For Each cell In Me._leftCoordinates.Cells
            cell.AdjustLocationLeft(leftAdjustment)
        Next

        For Each cell In Me._rightCoordinates.Cells
            cell.AdjustLocationLeft(leftAdjustment)
        Next

        For Each cell In Me._topCoordinates.Cells
            cell.AdjustLocationLeft(leftAdjustment)
        Next

        For Each cell In Me._bottomCoordinates.Cells
            cell.AdjustLocationLeft(leftAdjustment)
        Next
    End Sub

    ''' <summary>
    ''' The vertical counterpart of AdjustLocationLeft. It shifts the sheet, the inner corner, every
    ''' line and every cell by the same delta.
    ''' </summary>
    Public Sub AdjustLocationTop(ByVal topAdjustment As Integer)
        Me.Top += topAdjustment
        Me._innerTop += topAdjustment

        Dim row As Row
        For Each row In Me._rows
            row.AdjustLocationTop(topAdjustment)
        Next

        Dim column As Column
        For Each column In Me._columns
            column.AdjustLocationTop(topAdjustment)
        Next

        Dim cell As Cell
        For Each cell In Me._cells
            cell.AdjustLocationTop(topAdjustment)
        Next

        For Each cell In Me._leftCoordinates.Cells
            cell.AdjustLocationTop(topAdjustment)
        Next

        For Each cell In Me._rightCoordinates.Cells
            cell.AdjustLocationTop(topAdjustment)
        Next

        For Each cell In Me._topCoordinates.Cells
            cell.AdjustLocationTop(topAdjustment)
        Next

        For Each cell In Me._bottomCoordinates.Cells
            cell.AdjustLocationTop(topAdjustment)
        Next
    End Sub

    ''' <summary>
    ''' Changes the normal text color of grid and label cells. Fonts and key colors stay as they
    ''' are.
    ''' </summary>
    Public Sub ApplyFontColorChange(ByVal color As Color)
        Dim cell As Cell
        For Each cell In Me._cells
            cell.Color = color
        Next

        For Each cell In Me._bottomCoordinates.Cells
            cell.Color = color
        Next

        For Each cell In Me._topCoordinates.Cells
            cell.Color = color
        Next

        For Each cell In Me._leftCoordinates.Cells
            cell.Color = color
        Next

        For Each cell In Me._rightCoordinates.Cells
            cell.Color = color
        Next

    End Sub

    ''' <summary>
    ''' Paints the sheet with the given zoom and offset. Either dots or lines, cell text and border
    ''' are drawn, and the four label strips are drawn in both cases.
    ''' </summary>
    Public Sub Draw(ByVal graphics As Graphics, ByVal offsetLeft As Integer, ByVal offsetTop As Integer, ByVal zoom As Single, ByVal myStringFormat As StringFormat, ByVal drawKey As Boolean)

        ' Dot style marks each grid intersection with a small filled circle. No lines, border or
        ' grid cell text are drawn.
        If Me._graphLineStyle = GraphingLineStyleEnumeration.Dots Then

            Dim blackBrush As New SolidBrush(Color.Black)
            Dim x As Single
            Dim y As Single
            Dim column As Column

            For Each column In Me._columns
                ' A dot 2 units across that starts 0.5 before the point is centered half a unit
                ' past it. Example: column left 30 at zoom 1 gives an ellipse from 29.5 to 31.5.
                x = (column.Left - 0.5) * zoom - offsetLeft
                Dim row As Row
                For Each row In Me._rows

                    y = (row.Top - 0.5) * zoom - offsetTop
                    graphics.FillEllipse(blackBrush, x, y, 2 * zoom, 2 * zoom)
                Next
            Next

            ' Columns and rows mark only their left and top lines, so the right edge, the bottom
            ' edge and the far corner get separate dots here.
            x = (Me._innerLeft + Me._innerWidth - 0.5) * zoom - offsetLeft
            Dim inneRow As Row
            For Each inneRow In Me._rows
                y = (inneRow.Top - 0.5) * zoom - offsetTop
                graphics.FillEllipse(blackBrush, x, y, 2 * zoom, 2 * zoom)
            Next

            y = (Me._innerTop + Me._innerHeight - 0.5) * zoom - offsetTop

            Dim inneColumn As Column
            For Each inneColumn In Me._columns
                x = (inneColumn.Left - 0.5) * zoom - offsetLeft
                graphics.FillEllipse(blackBrush, x, y, 2 * zoom, 2 * zoom)
            Next

            x = (Me._innerLeft + Me._innerWidth - 0.5) * zoom - offsetLeft
            y = (Me._innerTop + Me._innerHeight - 0.5) * zoom - offsetTop
            graphics.FillEllipse(blackBrush, x, y, 2 * zoom, 2 * zoom)
            blackBrush.Dispose()

        Else

            ' Each column and row draws only its own left or top line. DrawBorder below adds the
            ' right and bottom edges to close the grid.
            Dim column As Column
            For Each column In Me._columns
                column.Draw(graphics, offsetLeft, offsetTop, zoom)
            Next

            Dim row As Row
            For Each row In Me._rows
                row.Draw(graphics, offsetLeft, offsetTop, zoom)
            Next

            'draw the Cells in cell collection
            Dim cell As Cell
            For Each cell In Me._cells
                cell.Draw(graphics, offsetLeft, offsetTop, zoom, myStringFormat, drawKey)
            Next

            Me.DrawBorder(graphics, offsetLeft, offsetTop, zoom)
        End If


        'draw the coordinates cells
        Dim coordCell As Cell
        ' Label cells go through the same Cell.Draw, so labels scale with zoom in the same way as
        ' grid text.
        For Each coordCell In Me._leftCoordinates.Cells
            coordCell.Draw(graphics, offsetLeft, offsetTop, zoom, myStringFormat, drawKey)
        Next

        For Each coordCell In Me._rightCoordinates.Cells
            coordCell.Draw(graphics, offsetLeft, offsetTop, zoom, myStringFormat, drawKey)
        Next

        For Each coordCell In Me._topCoordinates.Cells
            coordCell.Draw(graphics, offsetLeft, offsetTop, zoom, myStringFormat, drawKey)
        Next

        For Each coordCell In Me._bottomCoordinates.Cells
            coordCell.Draw(graphics, offsetLeft, offsetTop, zoom, myStringFormat, drawKey)
        Next

    End Sub

    ''' <summary>
    ''' Draws the right and bottom edges of the grid area, using the inner corner and inner size
    ''' that SetLocationLeft and SetLocationTop stored.
    ''' </summary>
    Public Sub DrawBorder(ByVal graphics As Graphics, ByVal offsetLeft As Integer, ByVal offsetTop As Integer, ByVal zoom As Single)
        If graphics Is Nothing Then Throw New ArgumentNullException("graphics")

        Dim blackPen As Pen
        Dim penWidth As Single = 1 * zoom
        blackPen = New Pen(Color.Black, penWidth)

        ' Right edge: a vertical line at innerLeft + innerWidth that runs from innerTop down to
        ' innerTop + innerHeight.
        Dim x, x1, y, y1 As Single

        ' DRAW RIGHT BORDER
        x = (Me._innerLeft + Me._innerWidth) * zoom - offsetLeft
        x1 = (Me._innerLeft + Me._innerWidth) * zoom - offsetLeft
        y = Me._innerTop * zoom - offsetTop
        y1 = (Me._innerTop + Me._innerHeight) * zoom - offsetTop
        graphics.DrawLine(blackPen, x, y, x1, y1)


        'draw bottom Border
        x = Me._innerLeft * zoom - offsetLeft
        ' Bottom edge: a horizontal line at innerTop + innerHeight that runs across the full inner
        ' width.
        x1 = (Me._innerLeft + Me._innerWidth) * zoom - offsetLeft
        y = (Me._innerTop + Me._innerHeight) * zoom - offsetTop
        y1 = (Me._innerTop + Me._innerHeight) * zoom - offsetTop
        graphics.DrawLine(blackPen, x, y, x1, y1)

        blackPen.Dispose()
    End Sub


    Public Function Clone() As Object Implements System.ICloneable.Clone
        ' Columns, rows and grid cells are copied into new collections. The coordinate Column and
        ' Row fields are cloned as well.
        Dim mClone As LineGraph = CType(MyBase.MemberwiseClone, LineGraph)

        ' We should also make a clone of the Columns collection
        Dim clonedColumns As New MyCollections.TCollection(Of Column)

        ' Each cloned column and row copies its own Cells list, so in the copy those lists hold
        ' different objects from the cloned _cells list.
        Dim column As Column
        For Each column In Me._columns
            clonedColumns.Add(CType(column.Clone, Column))
        Next
        ' Now set the clone's collecttion to be the collection of cloned columns.
        mClone._columns = clonedColumns

        ' We should also make a clone of the Rows collection
        Dim clonedRows As New MyCollections.TCollection(Of Row)

        Dim row As Row
        For Each row In Me._rows
            clonedRows.Add(CType(row.Clone, Row))
        Next
        ' Now set the clone's collecttion to be the collection of cloned rows.
        mClone._rows = clonedRows

        ' We should also make a clone of the Cells collection
        Dim clonedCells As New MyCollections.TCollection(Of Cell)

        Dim cell As Cell
        For Each cell In Me._cells
            clonedCells.Add(CType(cell.Clone, Cell))
        Next
        ' Now set the clone's collecttion to be the collection of cloned cells.
        mClone._cells = clonedCells

        ' The label strips are cloned through Column.Clone and Row.Clone, which also clone their
        ' label cells.
        mClone._leftCoordinates = CType(Me._leftCoordinates.Clone, Column)
        mClone._rightCoordinates = CType(Me._rightCoordinates.Clone, Column)
        mClone._topCoordinates = CType(Me._topCoordinates.Clone, Row)
        mClone._bottomCoordinates = CType(Me._bottomCoordinates.Clone, Row)

        Return mClone
    End Function
End Class
End Namespace
