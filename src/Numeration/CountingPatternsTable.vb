' Lays out and draws a grid of counting-pattern cells at a given zoom and scroll offset. Build
' creates the columns, rows and cells, and links each Cell object into its row, its column and the
' flat _cells list, so a change made through any one path is seen by the others. ApplyValues fills
' in the cell text, ApplyHints decides which cells show their number, and Refresh sets sizes,
' fonts and colours. SetLocationLeft and SetLocationTop then place the grid; they need Refresh to
' run first because they divide the table's Width and Height. Draw renders the column lines, the
' row lines, the cell text and the outer right and bottom border.
Imports System.Math

Namespace Numeration
Public Class CountingPatternsTable
    Implements System.ICloneable
#Region "Private Declarations"
    Private _columns As New MyCollections.TCollection(Of Column)
    Private _rows As New MyCollections.TCollection(Of Row)
    ''' <summary>
    ''' Build fills _cells row by row, so index k is row k \ columns, column k Mod columns; with 4
    ''' columns, index 6 is row 1, column 2.
    ''' </summary>
    Private _cells As New MyCollections.TCollection(Of Cell)
    Private _visible As Boolean = True
    Private _width As Integer
    Private _height As Integer
    Private _left As Integer
    Private _top As Integer
    ''' <summary>
    ''' Set by Refresh and ApplyFontColorChange to the normal text colour that was last pushed to
    ''' the cells.
    ''' </summary>
    Private _myColor As Color
#End Region
#Region "Public Properties"
    Public Property Visible() As Boolean
        Get
            Return _visible
        End Get
        Set(ByVal value As Boolean)
            _visible = value
        End Set
    End Property
    Public Property Width() As Integer
        Get
            Return _width
        End Get
        Set(ByVal value As Integer)
            _width = value
        End Set
    End Property
    Public Property Height() As Integer
        Get
            Return _height
        End Get
        Set(ByVal value As Integer)
            _height = value
        End Set
    End Property
    Public Property Left() As Integer
        Get
            Return _left
        End Get
        Set(ByVal value As Integer)
            _left = value
        End Set
    End Property
    Public Property Top() As Integer
        Get
            Return _top
        End Get
        Set(ByVal value As Integer)
            _top = value
        End Set
    End Property
    Public Property MyColor() As Color
        Get
            Return _myColor
        End Get
        Set(ByVal value As Color)
            _myColor = value
        End Set
    End Property
#End Region
#Region "New Method"
    Public Sub New()
    End Sub
#End Region
#Region "Build Method"
    ''' <summary>
    ''' Discards any previous grid and creates numberOfRows × numberOfColumns cells; a zero or
    ''' negative count gives an empty grid. Each new Cell is the same object in its row's Cells, its
    ''' column's Cells and _cells. Because the outer loop runs over rows, each row's list is in
    ''' column order and each column's list is in row order, and ApplyHints relies on that.
    ''' </summary>
    Public Sub Build(ByVal numberOfColumns As Integer, ByVal numberOfRows As Integer)
        _columns.Clear()
        _rows.Clear()
        _cells.Clear()
        For columnCounter As Integer = 0 To numberOfColumns - 1
            Dim column As New Column
            _columns.Add(column)
        Next
        For rowCounter As Integer = 0 To numberOfRows - 1
            Dim row As New Row
            _rows.Add(row)
        Next
        For rowIndex As Integer = 0 To _rows.Count - 1
            For columnIndex As Integer = 0 To _columns.Count - 1
                Dim cell As New Cell
                cell.RowIndex = rowIndex
                _rows(rowIndex).Cells.Add(cell)
                cell.ColumnIndex = columnIndex
                _columns(columnIndex).Cells.Add(cell)
                _cells.Add(cell)
            Next
        Next
    End Sub

#End Region
#Region "ApplyValues Method"
    ''' <summary>
    ''' Writes each value, formatted for the current culture, into _cells in order, so values run
    ''' along the first row, then the second; with 3 columns, value index 4 lands in row 1, column
    ''' 1. Each filled cell is marked as an answer, drawn only with the key, until ApplyHints
    ''' changes the mark. The list must not be longer than the cell count, because _cells is indexed
    ''' directly.
    ''' </summary>
    Public Sub ApplyValues(ByVal values As MyCollections.TCollection(Of Integer))
        For valueCounter As Integer = 0 To values.Count - 1
            If valueCounter < values.Count Then
                _cells(valueCounter).Text = MyMath.Utilities.NumberToCurrentCultureFormat(values(valueCounter))
                _cells(valueCounter).Answer = True
            End If
        Next
    End Sub
#End Region
#Region "Refresh Method"
    ''' <summary>
    ''' Sizes the grid so every cell is a cellSize square: 3 rows, 4 columns and cellSize 40 give
    ''' Height 120, Width 160 and 40 × 40 cells. It also pushes the font and both colours into every
    ''' cell. Cell.Draw reads the cell font, so this must run before any Draw.
    ''' </summary>
    Public Sub Refresh(ByVal font As Font, ByVal color As Color, ByVal keyColor As Color, ByVal cellSize As Integer)
        MyColor = color
        Height = _rows.Count * cellSize
        Width = _columns.Count * cellSize
        Dim cellWidth As Integer
        ' With no columns the integer division throws; the exception is swallowed and cellWidth
        ' stays 0, and there are then no cells to size anyway.
        Try
            cellWidth = Width \ _columns.Count
        Catch ex As DivideByZeroException

        End Try
        Dim cellHeight As Integer
        ' The same guard applies to a grid with no rows.
        Try
            cellHeight = Height \ _rows.Count
        Catch ex As DivideByZeroException

        End Try
        ' Columns span the full table height and rows the full width, so their lines reach across
        ' the whole grid in Draw.
        For Each column As Column In _columns
            column.Height = Height
        Next
        For Each row As Row In _rows
            row.Width = Width
        Next
        For Each cell As Cell In _cells
            cell.Width = cellWidth
            cell.Height = cellHeight
            cell.Refresh(font, color, keyColor)
        Next
    End Sub
#End Region
#Region "ApplyHints Method"
    ''' <summary>
    ''' Walks the cells column by column, top to bottom within a column, and uses one hint per cell.
    ''' With 2 rows, hint 0 is row 0, column 0; hint 1 is row 1, column 0; hint 2 is row 0, column
    ''' 1. This order runs down columns, while _cells and ApplyValues run along rows.
    ''' </summary>
    Public Sub ApplyHints(ByVal hints As MySystem.Hints)
        Dim itemIndex As Integer
        For columnIndex As Integer = 0 To _columns.Count - 1
            For rowIndex As Integer = 0 To _rows.Count - 1
                ' Cells past the last hint keep their current Answer flag, and itemIndex advances
                ' regardless so the mapping stays fixed.
                If hints.Items.Count > itemIndex Then
                    ' An active hint reveals the cell, since Answer False draws its text in the
                    ' normal colour; an inactive hint leaves it as an answer shown only with the
                    ' key.
                    If hints.Items(itemIndex).Active Then
                        ' Indexing the row's Cells by columnIndex relies on Build, or Clone,
                        ' having added them in column order.
                        _rows(rowIndex).Cells(columnIndex).Answer = False
                    Else
                        _rows(rowIndex).Cells(columnIndex).Answer = True
                    End If
                End If
                itemIndex += 1
            Next
        Next
    End Sub
#End Region
#Region "ApplyCountingHints"
    ''' <summary>
    ''' Applies hints with exactly the same column-major mapping and the same Answer rules as
    ''' ApplyHints.
    ''' </summary>
    Public Sub ApplyCountingHints(ByVal hints As MySystem.Hints)
        Dim itemIndex As Integer
        For columnIndex As Integer = 0 To _columns.Count - 1
            For rowIndex As Integer = 0 To _rows.Count - 1
                If hints.Items.Count > itemIndex Then
                    If hints.Items(itemIndex).Active Then
                        _rows(rowIndex).Cells(columnIndex).Answer = False
                    Else
                        _rows(rowIndex).Cells(columnIndex).Answer = True
                    End If
                End If
                itemIndex += 1
            Next
        Next
    End Sub
#End Region
#Region "RefreshKeyColor Method"
    ''' <summary>
    ''' Changes only the colour used for answer text when the key is drawn; fonts, sizes and the
    ''' normal colour stay as they were.
    ''' </summary>
    Public Sub RefreshKeyColor(ByVal keyColor As Color)
        For Each cell As Cell In _cells
            cell.RefreshKeyColor(keyColor)
        Next
    End Sub
#End Region
#Region "SetLocationLeft Method"
    ''' <summary>
    ''' Places the grid 4 units right of left, spaces the column edges at equal steps of Width \
    ''' column count, and gives each cell its column's Left. Width comes from Refresh, so call
    ''' Refresh first; otherwise the step is 0 and all columns share one edge. With left 10, Width
    ''' 160 and 4 columns, Left becomes 14 and the column edges fall at 14, 54, 94 and 134.
    ''' </summary>
    Public Sub SetLocationLeft(ByVal left As Integer)
        Const startOffset As Integer = 4
        Me.Left = left + startOffset
        For Each row As Row In _rows
            ' Every row starts at the table's left edge; rows differ only in Top.
            row.SetLocationLeft(Me.Left)
        Next
        Dim columnLeft As Integer = Me.Left
        Dim columnWidth As Integer
        ' With no columns the division fails and the step stays 0, and the loop below has nothing
        ' to place.
        Try
            columnWidth = Width \ _columns.Count
        Catch ex As DivideByZeroException

        End Try
        For Each column As Column In _columns
            column.SetLocationLeft(columnLeft)
            columnLeft += columnWidth
        Next
        ' Cells are positioned after columns because they copy their column's Left;
        ' Cell.SetLocationLeft also centres any picture using the cell Width that Refresh set.
        For Each cell As Cell In _cells
            cell.SetLocationLeft(_columns(cell.ColumnIndex).Left)
        Next
    End Sub
#End Region
#Region "SetLocationTop Method"
    ''' <summary>
    ''' Works like SetLocationLeft on the vertical axis but adds no 4-unit offset: columns start at
    ''' Top, and rows are spaced Height \ row count apart. With top 20, Height 120 and 3 rows, the
    ''' row tops are 20, 60 and 100. Cells copy their row's Top, so rows are placed first.
    ''' </summary>
    Public Sub SetLocationTop(ByVal top As Integer)
        Me.Top = top
        For Each column As Column In _columns
            column.SetLocationTop(Me.Top)
        Next
        Dim rowTop As Integer = Me.Top
        Dim rowHeight As Integer
        Try
            rowHeight = Height \ _rows.Count
        Catch ex As DivideByZeroException

        End Try
        For Each row As Row In _rows
            row.SetLocationTop(rowTop)
            rowTop += rowHeight
        Next
        For Each cell As Cell In _cells
            cell.SetLocationTop(_rows(cell.RowIndex).Top)
        Next
    End Sub
#End Region
#Region "AdjustLocationLeft Method"
    ''' <summary>
    ''' Shifts the table and every row, column and cell by the same amount, so the relative layout
    ''' is kept and nothing is recomputed from Width. SetLocationLeft, by contrast, adds the 4-unit
    ''' offset and re-spaces the columns.
    ''' </summary>
    Public Sub AdjustLocationLeft(ByVal leftAdjustment As Integer)
        Left += leftAdjustment
        For Each row As Row In _rows
            row.AdjustLocationLeft(leftAdjustment)
        Next
        For Each column As Column In _columns
            column.AdjustLocationLeft(leftAdjustment)
        Next
        For Each cell As Cell In _cells
            cell.AdjustLocationLeft(leftAdjustment)
        Next
    End Sub
#End Region
#Region "AdjustLocationTop Method"
    ''' <summary>
    ''' Shifts the whole grid in the same way on the vertical axis.
    ''' </summary>
    Public Sub AdjustLocationTop(ByVal topAdjustment As Integer)
        Top += topAdjustment
        For Each row As Row In _rows
            row.AdjustLocationTop(topAdjustment)
        Next
        For Each column As Column In _columns
            column.AdjustLocationTop(topAdjustment)
        Next
        For Each cell As Cell In _cells
            cell.AdjustLocationTop(topAdjustment)
        Next
    End Sub
#End Region
#Region "ApplyFontColorChange Method"
    ''' <summary>
    ''' Changes the normal text colour of the table and of every cell; the key colour of answer
    ''' cells stays as it was.
    ''' </summary>
    Public Sub ApplyFontColorChange(ByVal newColor As Color)
        MyColor = newColor
        For Each cell As Cell In _cells
            cell.Color = newColor
        Next
    End Sub
#End Region
#Region "Draw Methods"
    ''' <summary>
    ''' Draws in layers: each column's left line, each row's top line, then the cell text and
    ''' pictures, then DrawBorder for the right and bottom edges, which no column or row line
    ''' covers. Every coordinate maps as logical value × zoom − offset. drawKey decides whether
    ''' answer cells show their text.
    ''' </summary>
    Public Sub Draw(ByVal graphics As Graphics, ByVal offsetLeft As Integer, ByVal offsetTop As Integer, ByVal zoom As Single, ByVal myStringFormat As StringFormat, ByVal drawKey As Boolean)
        For Each column As Column In _columns
            column.Draw(graphics, offsetLeft, offsetTop, zoom)
        Next
        For Each row As Row In _rows
            row.Draw(graphics, offsetLeft, offsetTop, zoom)
        Next
        For Each cell As Cell In _cells
            cell.Draw(graphics, offsetLeft, offsetTop, zoom, myStringFormat, drawKey)
        Next
        DrawBorder(graphics, offsetLeft, offsetTop, zoom)
    End Sub
    ''' <summary>
    ''' Draws the right edge, then the bottom edge. With Left 14, Width 160, Top 20, Height 120,
    ''' zoom 2 and zero offsets, the right edge is at x 348 and runs from y 40 to y 280. The pen
    ''' width scales with zoom so the lines keep their proportion when zoomed.
    ''' </summary>
    Public Sub DrawBorder(ByVal graphics As Graphics, ByVal offsetLeft As Integer, ByVal offsetTop As Integer, ByVal zoom As Single)
        If graphics Is Nothing Then Return
        Dim pen As Pen
        Dim borderWidth As Single = 1.0F * zoom
        pen = New Pen(Color.Black, borderWidth)
        Dim x1 As Single = (Left + Width) * zoom - offsetLeft
        Dim x2 As Single = (Left + Width) * zoom - offsetLeft
        Dim y1 As Single = Top * zoom - offsetTop
        Dim y2 As Single = (Top + Height) * zoom - offsetTop
        graphics.DrawLine(pen, x1, y1, x2, y2)
        x1 = Left * zoom - offsetLeft
        x2 = (Left + Width) * zoom - offsetLeft
        y1 = (Top + Height) * zoom - offsetTop
        y2 = (Top + Height) * zoom - offsetTop
        graphics.DrawLine(pen, x1, y1, x2, y2)
        ' Pens hold GDI resources, so this one is disposed once both lines are drawn.
        pen.Dispose()
    End Sub
#End Region
#Region "Clone Method"
    ''' <summary>
    ''' MemberwiseClone would leave the copy sharing this table's lists, so each list is replaced by
    ''' one holding cloned items. The copy can then be rebuilt, moved or recoloured without touching
    ''' the original.
    ''' </summary>
    Public Function Clone() As Object Implements System.ICloneable.Clone
        Dim iClone As CountingPatternsTable = CType(MemberwiseClone(), CountingPatternsTable)
        Dim columns As New MyCollections.TCollection(Of Column)
        For Each column As Column In _columns
            ' Column.Clone and Row.Clone each copy their own cells, which gives cell objects
            ' separate from the ones cloned into _cells; those per-row and per-column lists are
            ' replaced below.
            columns.Add(CType(column.Clone(), Column))
        Next
        iClone._columns = columns
        Dim rows As New MyCollections.TCollection(Of Row)
        For Each row As Row In _rows
            rows.Add(CType(row.Clone(), Row))
        Next
        iClone._rows = rows
        Dim cells As New MyCollections.TCollection(Of Cell)
        For Each cell As Cell In _cells
            cells.Add(CType(cell.Clone(), Cell))
        Next
        iClone._cells = cells
        ' Rows and columns share the cells of _cells, as after Build.
        For Each row As Row In rows
            row.Cells.Clear()
        Next
        For Each column As Column In columns
            column.Cells.Clear()
        Next
        ' Cells are re-added in _cells order, which is row by row, so each row's list ends up in
        ' column order just as Build leaves it, and _rows(r).Cells(c) stays valid.
        For Each cell As Cell In cells
            rows(cell.RowIndex).Cells.Add(cell)
            columns(cell.ColumnIndex).Cells.Add(cell)
        Next
        Return iClone
    End Function
#End Region
#Region "Column Class"
    ''' <summary>
    ''' One vertical grid line; Build fills its Cells list with the same objects that the table
    ''' keeps in _cells.
    ''' </summary>
    Friend Class Column
        Implements System.ICloneable
#Region "Private Declarations"
        Private _height As Integer
        Private _left As Integer
        Private _top As Integer
        Private _cells As New MyCollections.TCollection(Of Cell)
#End Region
#Region "Public Properties"
        Public Property Height() As Integer
            Get
                Return _height
            End Get
            Set(ByVal value As Integer)
                _height = value
            End Set
        End Property
        Public Property Left() As Integer
            Get
                Return _left
            End Get
            Set(ByVal value As Integer)
                _left = value
            End Set
        End Property
        Public Property Top() As Integer
            Get
                Return _top
            End Get
            Set(ByVal value As Integer)
                _top = value
            End Set
        End Property
        Public Property Cells() As MyCollections.TCollection(Of Cell)
            Get
                Return _cells
            End Get
            Set(ByVal value As MyCollections.TCollection(Of Cell))
                _cells = value
            End Set
        End Property
#End Region
#Region "SetLocationLeft Method"
        Public Sub SetLocationLeft(ByVal left As Integer)
            Me.Left = left
        End Sub
#End Region
#Region "SetLocationTop Method"
        Public Sub SetLocationTop(ByVal top As Integer)
            Me.Top = top
        End Sub
#End Region
#Region "AdjustLocationLeft Method"
        Public Sub AdjustLocationLeft(ByVal leftAdjustment As Integer)
            Left += leftAdjustment
        End Sub
#End Region
#Region "AdjustLocationTop Method"
        Public Sub AdjustLocationTop(ByVal topAdjustment As Integer)
            Top += topAdjustment
        End Sub
#End Region
#Region "Draw Method"
        ''' <summary>
        ''' Draws only the column's left edge, from Top to Top + Height; the grid's right edge comes
        ''' from DrawBorder.
        ''' </summary>
        Public Sub Draw(ByVal graphics As Graphics, ByVal offsetLeft As Integer, ByVal offsetTop As Integer, ByVal zoom As Single)
            Dim pen As Pen
            Dim borderWidth As Single = 1.0F * zoom
            pen = New Pen(Color.Black, borderWidth)
            Dim x1 As Single = Left * zoom - offsetLeft
            Dim x2 As Single = Left * zoom - offsetLeft
            Dim y1 As Single = Top * zoom - offsetTop
            Dim y2 As Single = (Top + Height) * zoom - offsetTop
            graphics.DrawLine(pen, x1, y1, x2, y2)
            pen.Dispose()
        End Sub
#End Region
#Region "Clone Method"
        ''' <summary>
        ''' Copies the cells independently; when the table's Clone calls this, these copies are
        ''' discarded and replaced by the table's own cloned cells.
        ''' </summary>
        Public Function Clone() As Object Implements System.ICloneable.Clone
            Dim iClone As Column = CType(MemberwiseClone(), Column)
            Dim cells As New MyCollections.TCollection(Of Cell)
            For Each cell As Cell In Me.Cells
                cells.Add(CType(cell.Clone(), Cell))
            Next
            iClone.Cells = cells
            Return iClone
        End Function
#End Region
    End Class
#End Region
#Region "Row Class"
    ''' <summary>
    ''' One horizontal grid line; its Cells list holds the same cell objects as the table's _cells,
    ''' in column order.
    ''' </summary>
    Friend Class Row
        Implements System.ICloneable
#Region "Private Declarations"
        Private _width As Integer
        Private _left As Integer
        Private _top As Integer
        Private _cells As New MyCollections.TCollection(Of Cell)
#End Region
#Region "Public Properties"
        Public Property Width() As Integer
            Get
                Return _width
            End Get
            Set(ByVal value As Integer)
                _width = value
            End Set
        End Property
        Public Property Left() As Integer
            Get
                Return _left
            End Get
            Set(ByVal value As Integer)
                _left = value
            End Set
        End Property
        Public Property Top() As Integer
            Get
                Return _top
            End Get
            Set(ByVal value As Integer)
                _top = value
            End Set
        End Property
        Public Property Cells() As MyCollections.TCollection(Of Cell)
            Get
                Return _cells
            End Get
            Set(ByVal value As MyCollections.TCollection(Of Cell))
                _cells = value
            End Set
        End Property
#End Region
#Region "SetLocationLeft Method"
        Public Sub SetLocationLeft(ByVal left As Integer)
            Me.Left = left
        End Sub
#End Region
#Region "SetLocationTop Method"
        Public Sub SetLocationTop(ByVal top As Integer)
            Me.Top = top
        End Sub
#End Region
#Region "AdjustLocationLeft Method"
        Public Sub AdjustLocationLeft(ByVal leftAdjustment As Integer)
            Left += leftAdjustment
        End Sub
#End Region
#Region "AdjustLocationTop Method"
        Public Sub AdjustLocationTop(ByVal topAdjustment As Integer)
            Top += topAdjustment
        End Sub
#End Region
#Region "Draw Method"
        ''' <summary>
        ''' Draws only the row's top edge across Width; DrawBorder draws the bottom edge of the last
        ''' row.
        ''' </summary>
        Public Sub Draw(ByVal graphics As Graphics, ByVal offsetLeft As Integer, ByVal offsetTop As Integer, ByVal zoom As Single)
            Dim pen As Pen
            Dim borderWidth As Single = 1.0F * zoom
            pen = New Pen(Color.Black, borderWidth)
            Dim x1 As Single = Left * zoom - offsetLeft
            Dim x2 As Single = (Left + Width) * zoom - offsetLeft
            Dim y1 As Single = Top * zoom - offsetTop
            Dim y2 As Single = Top * zoom - offsetTop
            graphics.DrawLine(pen, x1, y1, x2, y2)
            pen.Dispose()
        End Sub
#End Region
#Region "Clone Method"
        ''' <summary>
        ''' Makes the same independent cell copy as Column.Clone, and the table's Clone replaces it
        ''' in the same way.
        ''' </summary>
        Public Function Clone() As Object Implements System.ICloneable.Clone
            Dim iClone As Row = CType(MemberwiseClone(), Row)
            Dim cells As New MyCollections.TCollection(Of Cell)
            For Each cell As Cell In Me.Cells
                cells.Add(CType(cell.Clone(), Cell))
            Next
            iClone.Cells = cells
            Return iClone
        End Function
#End Region
    End Class
#End Region
#Region "Cell Class"
    ''' <summary>
    ''' One grid square holding formatted text, an optional picture and its colours. RowIndex and
    ''' ColumnIndex tie it back to its row and column, and the table's layout and Clone methods use
    ''' them to find the owning row and column.
    ''' </summary>
    Friend Class Cell
        Implements System.ICloneable
#Region "Private Declarations"
        Private _columnIndex As Integer
        Private _rowIndex As Integer
        Private _width As Integer
        Private _height As Integer
        Private _left As Integer
        Private _top As Integer
        Private _text As String = String.Empty
        ''' <summary>
        ''' Starts as an empty XPicture; the picture code below runs only after Image has been set.
        ''' </summary>
        Private _picture As New Components.XPicture
        Private _font As Font
        Private _color As Color
        Private _keyColor As Color
        ''' <summary>
        ''' True marks the text as an answer that is drawn only with the key; ApplyValues and
        ''' ApplyHints set it.
        ''' </summary>
        Private _answer As Boolean
#End Region
#Region "Public Properties"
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
        Public Property Width() As Integer
            Get
                Return _width
            End Get
            Set(ByVal value As Integer)
                _width = value
            End Set
        End Property
        Public Property Height() As Integer
            Get
                Return _height
            End Get
            Set(ByVal value As Integer)
                _height = value
            End Set
        End Property
        Public Property Left() As Integer
            Get
                Return _left
            End Get
            Set(ByVal value As Integer)
                _left = value
            End Set
        End Property
        Public Property Top() As Integer
            Get
                Return _top
            End Get
            Set(ByVal value As Integer)
                _top = value
            End Set
        End Property
        Public Property Text() As String
            Get
                Return _text
            End Get
            Set(ByVal value As String)
                _text = value
            End Set
        End Property
        Public Property Picture() As Components.XPicture
            Get
                Return _picture
            End Get
            Set(ByVal value As Components.XPicture)
                _picture = value
            End Set
        End Property
        Public Property Font() As Font
            Get
                Return _font
            End Get
            Set(ByVal value As Font)
                _font = value
            End Set
        End Property
        Public Property Color() As Color
            Get
                Return _color
            End Get
            Set(ByVal value As Color)
                _color = value
            End Set
        End Property
        Public Property KeyColor() As Color
            Get
                Return _keyColor
            End Get
            Set(ByVal value As Color)
                _keyColor = value
            End Set
        End Property
        Public Property Answer() As Boolean
            Get
                Return _answer
            End Get
            Set(ByVal value As Boolean)
                _answer = value
            End Set
        End Property
#End Region
#Region "SetLocationLeft Method"
        ''' <summary>
        ''' Without an image the picture is left where it is. With Left 14, Width 40 and a picture
        ''' Width of 20, the picture goes to 14 + 20 − 10 = 24, centred in the cell, so the cell
        ''' Width must already be set.
        ''' </summary>
        Public Sub SetLocationLeft(ByVal left As Integer)
            Me.Left = left
            If Picture.Image IsNot Nothing Then
                Picture.Left = Me.Left + Me.Width \ 2 - Picture.Width \ 2
            End If
        End Sub
#End Region
#Region "SetLocationTop Method"
        ''' <summary>
        ''' Centres the picture vertically in the same way, using the cell Height.
        ''' </summary>
        Public Sub SetLocationTop(ByVal top As Integer)
            Me.Top = top
            If Picture.Image IsNot Nothing Then
                Picture.Top = Me.Top + Me.Height \ 2 - Picture.Height \ 2
            End If
        End Sub
#End Region
#Region "AdjustLocationLeft Method"
        ''' <summary>
        ''' Moves the picture by the same amount, so it stays centred without any recomputation.
        ''' </summary>
        Public Sub AdjustLocationLeft(ByVal leftAdjustment As Integer)
            Left += leftAdjustment
            If Picture.Image IsNot Nothing Then
                Picture.Left += leftAdjustment
            End If
        End Sub
#End Region
#Region "AdjustLocationTop Method"
        Public Sub AdjustLocationTop(ByVal topAdjustment As Integer)
            Top += topAdjustment
            If Picture.Image IsNot Nothing Then
                Picture.Top += topAdjustment
            End If
        End Sub
#End Region
#Region "Refresh Method"
        ''' <summary>
        ''' The Font is stored by reference, not copied; Draw builds a zoomed font from it each
        ''' time.
        ''' </summary>
        Public Sub Refresh(ByVal font As Font, ByVal color As Color, ByVal keyColor As Color)
            Me.Font = font
            Me.Color = color
            Me.KeyColor = keyColor
        End Sub
#End Region
#Region "RefreshKeyColor Method"
        Public Sub RefreshKeyColor(ByVal keyColor As Color)
            Me.KeyColor = keyColor
        End Sub
#End Region
#Region "Draw Method"
        ''' <summary>
        ''' Draws answer text in the key colour only when drawKey is True and other text in the
        ''' normal colour, centred in the zoomed cell rectangle.
        ''' </summary>
        Public Sub Draw(ByVal graphics As Graphics, ByVal offsetLeft As Integer, ByVal offsetTop As Integer, ByVal zoom As Single, ByVal myStringFormat As StringFormat, ByVal drawKey As Boolean)
            If graphics Is Nothing Then
                Throw New ArgumentNullException("graphics")
            End If
            If myStringFormat Is Nothing Then
                Throw New ArgumentNullException("stringFormat")
            End If
            Dim myBrush As New SolidBrush(Me.Color)
            Dim myKeyBrush As New SolidBrush(Me.KeyColor)
            ' The font is rebuilt at Size × zoom, so 12 at zoom 1.5 becomes 18. Font must already
            ' have been set by Refresh, or reading its Name fails.
            Dim myFont As New Font(Me.Font.Name, Me.Font.Size * zoom, Me.Font.Style)
            Dim borderWidth As Single = 1.0F * zoom
            Dim x As Single = Left * zoom - offsetLeft
            Dim y As Single = Top * zoom - offsetTop
            Dim width As Single = Me.Width * zoom
            Dim height As Single = Me.Height * zoom
            Dim rectangle As New RectangleF(x, y, width, height)
            Dim stringFormat As StringFormat
            ' Working on a clone keeps the centring from changing the caller's StringFormat, which
            ' is passed in again for every cell.
            stringFormat = CType(myStringFormat.Clone(), StringFormat)
            stringFormat.Alignment = StringAlignment.Center
            stringFormat.LineAlignment = StringAlignment.Center
            If Me.Answer Then
                If drawKey = True Then
                    graphics.DrawString(Me.Text, myFont, myKeyBrush, rectangle, stringFormat)
                End If
            Else
                graphics.DrawString(Me.Text, myFont, myBrush, rectangle, stringFormat)
            End If
            ' The picture draws itself from its own stored position, which the location methods
            ' above keep in step with the cell.
            If Me.Picture.Image IsNot Nothing Then
                Me.Picture.Draw(graphics, zoom, offsetLeft, offsetTop)
            End If
            myBrush.Dispose()
            myKeyBrush.Dispose()
            myFont.Dispose()
            stringFormat.Dispose()
        End Sub
#End Region
#Region "Clone Method"
        ''' <summary>
        ''' MemberwiseClone shares the Font and Picture references. The picture is cloned so moving
        ''' the copy leaves the original's picture in place, while the Font stays shared.
        ''' </summary>
        Public Function Clone() As Object Implements System.ICloneable.Clone
            Dim iClone As Cell = CType(MemberwiseClone(), Cell)
            iClone.Picture = CType(Me.Picture.Clone(), Components.XPicture)
            Return iClone
        End Function
#End Region
    End Class
#End Region
End Class
End Namespace
