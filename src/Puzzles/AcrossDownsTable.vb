' Lays out and paints a grid of text cells for an across-and-down puzzle, and keeps a set of item
' values that can be saved to and loaded from XML. AcrossDownsTable owns three lists that Build
' fills: columns, rows, and a flat row-major list of cells. Each cell object is also placed in its
' row's list and its column's list. The expected order of calls is Build, then Refresh to size
' everything from one cell size and give the cells their font and colours, then SetLocationLeft
' and SetLocationTop to place columns, rows and cells, and then ApplyItems and Draw. Drawing is
' layered: cells fill and write their text, each column draws its left edge, each row draws its
' top edge, and DrawBorder adds the right and bottom edges; AcrossDownsValueSet holds the item
' list that ApplyItems reads and round-trips it through a valueSet element.
Imports Microsoft.VisualBasic
Imports System
Imports System.Drawing
Imports Microsoft.Win32
Imports System.ComponentModel
Imports System.Xml
Imports System.Xml.XPath
Imports ZallaLor.MathResourceStudio5.MyCollections
Imports ZallaLor.MathResourceStudio5.Components

Namespace Puzzles
    ''' <summary>
    ''' Holds the grid's overall bounds in unzoomed units; the child rows, columns and cells are
    ''' positioned from these bounds and move together with them.
    ''' </summary>
    Public Class AcrossDownsTable
        Implements ICloneable, IDisposable

#Region "Public Fields"

        Public Sub New()

        End Sub

        Private _visible As Boolean = True
        Public Property Visible() As Boolean
            Get
                Return _visible
            End Get
            Set(ByVal value As Boolean)
                _visible = value
            End Set
        End Property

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

        Private _myColor As Color
        Public Property MyColor() As Color
            Get
                Return _myColor
            End Get
            Set(ByVal value As Color)
                _myColor = value
            End Set
        End Property

#End Region

#Region "Private Fields"

        ''' <summary>
        ''' Columns in left-to-right order; index m matches the ColumnIndex stored in each cell,
        ''' which SetLocationLeft uses to look up the column's Left.
        ''' </summary>
        Private _columns As New TCollection(Of Column)

        ''' <summary>
        ''' Rows in top-to-bottom order; index i matches each cell's RowIndex, which SetLocationTop
        ''' uses to look up the row's Top.
        ''' </summary>
        Private _rows As New TCollection(Of Row)

        ''' <summary>
        ''' Every cell once, in the row-major order Build adds them, so index = row * column count +
        ''' column; ApplyItems relies on this order.
        ''' </summary>
        Private _cells As New TCollection(Of Cell)

#End Region

#Region "Public Methods"

        ''' <summary>
        ''' Discards any previous grid, creates the columns and rows, then one cell per row/column
        ''' pair. Zero or negative counts leave the loops empty and give an empty grid. All sizes
        ''' and positions stay zero until Refresh and the SetLocation methods run.
        ''' </summary>
        Public Sub Build(ByVal numberOfColumns As Integer, ByVal numberOfRows As Integer)
            _columns.Clear()
            _rows.Clear()
            _cells.Clear()
            ''Columns add
            Dim _column As Column
            For m As Integer = 0 To numberOfColumns - 1
                _column = New Column
                _columns.Add(_column)
            Next
            ''Row Add
            Dim _row As Row
            For i As Integer = 0 To numberOfRows - 1
                _row = New Row
                _rows.Add(_row)
            Next
            ''Cell Add
            Dim _cell As Cell
            ' Row-major order: for 3 columns and 2 rows the cells go in as (0,0), (0,1), (0,2),
            ' (1,0) and so on, so _cells index 4 is row 1, column 1.
            For i As Integer = 0 To _rows.Count - 1
                For m As Integer = 0 To _columns.Count - 1
                    ' The same Cell instance is shared by its row, its column and the flat list,
                    ' so a change made through any one of them is seen by all three.
                    _cell = New Cell()
                    _cell.RowIndex = i
                    _rows(i).Cells.Add(_cell)
                    _cell.ColumnIndex = m
                    _columns(m).Cells.Add(_cell)
                    _cells.Add(_cell)
                Next
            Next
        End Sub
        ''' <summary>
        ''' Sets the overall size from the current counts and one square cell size, then pushes
        ''' sizes, font and colours down to every part. Example: 7 columns, 5 rows and cellSize 30
        ''' give Width 210, Height 150, and each cell 30 by 30. Must follow Build, since it reads
        ''' the counts.
        ''' </summary>
        Public Sub Refresh(ByVal font As Font, ByVal color As Color, ByVal keyColor As Color, ByVal cellSize As Integer)
            MyColor = color
            Height = _rows.Count * cellSize
            Width = _columns.Count * cellSize
            ''Refresh Cell Widths
            Dim widthCell As Integer
            ' With no columns the integer division throws; the exception is swallowed and
            ' widthCell stays 0, which has no effect because Build then made no cells either.
            Try
                widthCell = Width \ _columns.Count
            Catch ex As DivideByZeroException

            End Try

            ''Refresh Cell Height
            Dim heightCell As Integer
            Try
                heightCell = Height \ _rows.Count
            Catch ex As DivideByZeroException

            End Try

            ''Refresh Each Column Size
            For Each c As Column In _columns
                ' Columns span the full table height and rows the full width; these lengths become
                ' the lines drawn by Column.Draw and Row.Draw.
                c.Height = Height
            Next

            ''Refresh Each Row Size
            For Each r As Row In _rows
                r.Width = Width
            Next

            ''Refresh Each Cell
            For Each cell As Cell In _cells
                cell.Width = widthCell
                cell.Height = heightCell
                cell.Refresh(font, color, keyColor)
            Next
        End Sub
        ''' <summary>
        ''' Copies the text and answer flag of the first 49 items into the first 49 cells in
        ''' row-major order, so both the item list and the grid need at least 49 entries, as a 7 by
        ''' 7 grid has. Any items or cells beyond index 48 are left untouched.
        ''' </summary>
        Public Sub ApplyItems(ByVal items As TCollection(Of AcrossDownItem))
            For i As Integer = 0 To 49 - 1
                _cells(i).Text = items(i).StringValue
                _cells(i).Answer = items(i).Answer
            Next
        End Sub
        ''' <summary>
        ''' Only the key colour changes; the text colour and font stay as the last Refresh left
        ''' them.
        ''' </summary>
        Public Sub RefreshKeyColor(ByVal keyColor As Color)
            For Each cell As Cell In _cells
                cell.RefreshKeyColor(keyColor)
            Next
        End Sub
        ''' <summary>
        ''' Places the table 4 units to the right of the requested left, then lays the columns side
        ''' by side from there. Example: left 100, Width 210 and 7 columns give Me.Left 104 and
        ''' columns at 104, 134, … 284. Refresh must have set Width first; otherwise contentWidth is
        ''' 0 and every column stacks at the same left.
        ''' </summary>
        Public Sub SetLocationLeft(ByVal left As Integer)
            Dim leftOffset As Integer = 4
            Me.Left = left + leftOffset
            ''Refresh Each Row Left
            For Each _r As Row In _rows
                ' Rows start at the table's left edge, and their horizontal lines run from there
                ' across Width.
                _r.SetLocationLeft(Me.Left)
            Next

            ''Refresh Each Column
            Dim cellLeft As Integer = Me.Left
            Dim contentWidth As Integer
            Try
                contentWidth = Width \ _columns.Count
            Catch ex As DivideByZeroException

            End Try
            ' Each column's Left is a running sum, so column m sits at Me.Left + m * contentWidth.
            For Each _c As Column In _columns
                _c.SetLocationLeft(cellLeft)
                cellLeft = cellLeft + contentWidth
            Next

            ''Refresh Each Cell
            For Each cell As Cell In _cells
                ' Cells take their column's Left instead of recomputing it, so the columns must be
                ' placed first, as above; each cell also re-centres its picture.
                cell.SetLocationLeft(_columns(cell.ColumnIndex).Left)
            Next

        End Sub
        ''' <summary>
        ''' Vertical counterpart of SetLocationLeft, but without the 4-unit offset: columns start at
        ''' the table top and row r sits at top + r * (Height \ row count). Example: top 50, Height
        ''' 150 and 5 rows put the rows at 50, 80, 110, 140 and 170.
        ''' </summary>
        Public Sub SetLocationTop(ByVal top As Integer)
            Me.Top = top

            ''Refresh Each Column Top
            For Each _c As Column In _columns
                _c.SetLocationTop(Me.Top)
            Next

            ''Refresh Each Row
            Dim cellTop As Integer = Me.Top
            Dim contentHeight As Integer
            Try
                contentHeight = Height \ _rows.Count
            Catch ex As DivideByZeroException

            End Try
            For Each _r As Row In _rows
                _r.SetLocationTop(cellTop)
                cellTop = cellTop + contentHeight
            Next

            ''Refresh Each Cell
            For Each cell As Cell In _cells
                ' Cells take their row's Top, so the rows must be placed by the loop above before
                ' this runs.
                cell.SetLocationTop(_rows(cell.RowIndex).Top)
            Next

        End Sub
        ''' <summary>
        ''' Shifts the table and every row, column and cell by the same amount instead of laying
        ''' them out again, so spacing and the picture offsets inside cells are kept. A negative
        ''' value moves left.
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
        ''' <summary>
        ''' Same as AdjustLocationLeft on the vertical axis; a negative value moves up.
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
        ''' <summary>
        ''' Changes only the text colour of the cells; unlike Refresh it leaves the font, key colour
        ''' and sizes as they are.
        ''' </summary>
        Public Sub ApplyFontColorChange(ByVal newColor As Color)
            MyColor = newColor
            For Each cell As Cell In _cells
                cell.Color = newColor
            Next
        End Sub
        ''' <summary>
        ''' Paint order matters: cells first, because blank cells fill their rectangle, then the
        ''' grid lines over them so the fills do not hide them. The offsets are subtracted after
        ''' scaling by zoom, so they are in zoomed units, while positions are unzoomed.
        ''' </summary>
        Public Sub Draw(ByVal graphics As Graphics, ByVal offsetLeft As Integer, ByVal offsetTop As Integer, ByVal zoom As Single, ByVal myStringFormat As StringFormat, ByVal drawKey As Boolean)

            For Each cell As Cell In _cells
                cell.Draw(graphics, offsetLeft, offsetTop, zoom, myStringFormat, drawKey)
            Next
            For Each column As Column In _columns
                column.Draw(graphics, offsetLeft, offsetTop, zoom)
            Next
            For Each row As Row In _rows
                row.Draw(graphics, offsetLeft, offsetTop, zoom)
            Next
            ' Columns draw only left edges and rows only top edges, so the border adds the right
            ' and bottom edges to close the grid.
            DrawBorder(graphics, offsetLeft, offsetTop, zoom)
        End Sub
        ''' <summary>
        ''' Draws two lines: the right edge and the bottom edge of the table. Example: Left 104,
        ''' Width 210, zoom 2 and offsetLeft 8 give x = 314 * 2 - 8 = 620 for the right edge.
        ''' </summary>
        Public Sub DrawBorder(ByVal graphics As Graphics, ByVal offsetLeft As Integer, ByVal offsetTop As Integer, ByVal zoom As Single)

            If graphics Is Nothing Then
                Throw New ArgumentNullException("graphics")
            End If
            ' The line width scales with zoom, so the border keeps the same visual weight at any
            ' zoom.
            Dim _width As Single = 1 * zoom
            Dim myPen As New Pen(System.Drawing.Color.Black, _width)

            Dim pX1 As Single = (Me.Left + Me.Width) * zoom - offsetLeft
            Dim pY1 As Single = Me.Top * zoom - offsetTop
            Dim pX2 As Single = (Me.Left + Me.Width) * zoom - offsetLeft
            Dim pY2 As Single = (Me.Top + Me.Height) * zoom - offsetTop
            graphics.DrawLine(myPen, pX1, pY1, pX2, pY2)

            pX1 = Me.Left * zoom - offsetLeft
            pY1 = (Me.Top + Me.Height) * zoom - offsetTop
            pX2 = (Me.Left + Me.Width) * zoom - offsetLeft
            pY2 = (Me.Top + Me.Height) * zoom - offsetTop

            graphics.DrawLine(myPen, pX1, pY1, pX2, pY2)
            myPen.Dispose()
        End Sub
        ''' <summary>
        ''' Starts from a shallow copy for the scalar properties, then replaces each of the three
        ''' lists with a new list of element clones, so the copy can be moved or recoloured without
        ''' touching the original's rows, columns or cells. Each list is cloned on its own, element
        ''' by element.
        ''' </summary>
        Public Function Clone() As Object Implements System.ICloneable.Clone
            Dim clonedItem As AcrossDownsTable = DirectCast(MyBase.MemberwiseClone(), AcrossDownsTable)
            Dim columns2 As New TCollection(Of Column)
            For Each item As Column In Me._columns
                columns2.Add(DirectCast(item.Clone(), Column))
            Next
            clonedItem._columns = columns2
            Dim rows2 As New TCollection(Of Row)
            For Each item As Row In Me._rows
                rows2.Add(DirectCast(item.Clone(), Row))
            Next
            clonedItem._rows = rows2
            Dim cells2 As New TCollection(Of Cell)
            For Each item As Cell In Me._cells
                cells2.Add(DirectCast(item.Clone(), Cell))
            Next
            clonedItem._cells = cells2
            Return clonedItem

        End Function

#End Region

#Region "IDisposable"

        ''' <summary>
        ''' Disposes the three lists only on the first call with disposing True; disposedValue makes
        ''' any later call do nothing.
        ''' </summary>
        Protected Overridable Overloads Sub Dispose(ByVal disposing As Boolean)
            If Not Me.disposedValue Then
                If disposing Then
                    _columns.Dispose()
                    _rows.Dispose()
                    _cells.Dispose()
                End If
            End If
            Me.disposedValue = True
        End Sub

#Region " IDisposable Support "
        ' Do not change or add Overridable to these methods.
        ' Put cleanup code in Dispose(ByVal disposing As Boolean).
        Public Overloads Sub Dispose() Implements IDisposable.Dispose
            Dispose(True)
            GC.SuppressFinalize(Me)
        End Sub
#End Region
        Private disposedValue As Boolean ' To detect redundant calls

#End Region

#Region "Child Classes"

        ''' <summary>
        ''' One vertical grid line: it stores its position and height and keeps the cells that Build
        ''' placed in its column.
        ''' </summary>
        Private Class Column
            Implements ICloneable, IDisposable

#Region "Public Fields"

            Private _height As Integer
            Public Property Height() As Integer
                Get
                    Return _height
                End Get
                Set(ByVal value As Integer)
                    _height = value
                End Set
            End Property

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

            Private _cells As New TCollection(Of Cell)
            Public Property Cells() As TCollection(Of Cell)
                Get
                    Return _cells
                End Get
                Set(ByVal value As TCollection(Of Cell))
                    _cells = value
                End Set
            End Property

#End Region

#Region "Public Methods"

            Public Sub SetLocationLeft(ByVal left As Integer)
                Me.Left = left
            End Sub
            Public Sub SetLocationTop(ByVal top As Integer)
                Me.Top = top
            End Sub
            Public Sub AdjustLocationLeft(ByVal leftAdjustment As Integer)
                Left += leftAdjustment
            End Sub
            Public Sub AdjustLocationTop(ByVal topAdjustment As Integer)
                Top += topAdjustment
            End Sub
            ''' <summary>
            ''' Draws a vertical line at Left from Top down by Height, scaled by zoom and shifted by
            ''' the offsets. Example: Left 134, Top 50, Height 150, zoom 1 and no offsets give a
            ''' line from (134,50) to (134,200).
            ''' </summary>
            Public Sub Draw(ByVal graphics As Graphics, ByVal offsetLeft As Integer, _
                    ByVal offsetTop As Integer, ByVal zoom As Single)
                If graphics Is Nothing Then
                    Throw New ArgumentNullException("graphics")
                End If
                Dim _width As Single = 1 * zoom
                Dim myPen As New Pen(System.Drawing.Color.Black, _width)
                Dim pX1 As Single = Me.Left * zoom - offsetLeft
                Dim pY1 As Single = Me.Top * zoom - offsetTop
                Dim pX2 As Single = Me.Left * zoom - offsetLeft
                Dim pY2 As Single = (Me.Top + Me.Height) * zoom - offsetTop
                graphics.DrawLine(myPen, pX1, pY1, pX2, pY2)
                myPen.Dispose()
            End Sub
            ''' <summary>
            ''' Shallow copy, then a fresh Cells list of cell clones, so the copy does not share the
            ''' list with the original.
            ''' </summary>
            Public Function Clone() As Object Implements System.ICloneable.Clone
                Dim clonedItem As Column = DirectCast(MyBase.MemberwiseClone(), Column)
                Dim cells2 As New TCollection(Of Cell)
                For Each item As Cell In Me.Cells
                    cells2.Add(DirectCast(item.Clone(), Cell))
                Next
                clonedItem.Cells = cells2
                Return clonedItem
            End Function

#End Region

#Region "IDisposable"

            ''' <summary>
            ''' Only the cell list is disposed here; disposedValue stops a repeat.
            ''' </summary>
            Protected Overridable Overloads Sub Dispose(ByVal disposing As Boolean)
                If Not Me.disposedValue Then
                    If disposing Then
                        _cells.Dispose()
                    End If
                End If
                Me.disposedValue = True
            End Sub

#Region " IDisposable Support "
            ' Do not change or add Overridable to these methods.
            ' Put cleanup code in Dispose(ByVal disposing As Boolean).
            Public Overloads Sub Dispose() Implements IDisposable.Dispose
                Dispose(True)
                GC.SuppressFinalize(Me)
            End Sub
#End Region
            Private disposedValue As Boolean ' To detect redundant calls

#End Region

        End Class

        ''' <summary>
        ''' One horizontal grid line with its left, top and width, plus the cells that Build placed
        ''' in its row.
        ''' </summary>
        Private Class Row
            Implements ICloneable, IDisposable

#Region "Public Fields"

            Private _Width As Integer
            Public Property Width() As Integer
                Get
                    Return _Width
                End Get
                Set(ByVal value As Integer)
                    _Width = value
                End Set
            End Property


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

            Private _cells As New TCollection(Of Cell)
            Public Property Cells() As TCollection(Of Cell)
                Get
                    Return _cells
                End Get
                Set(ByVal value As TCollection(Of Cell))
                    _cells = value
                End Set
            End Property

#End Region

#Region "Public Methods"

            Public Sub SetLocationLeft(ByVal left As Integer)
                Me.Left = left
            End Sub
            Public Sub SetLocationTop(ByVal top As Integer)
                Me.Top = top
            End Sub
            Public Sub AdjustLocationLeft(ByVal leftAdjustment As Integer)
                Left += leftAdjustment
            End Sub
            Public Sub AdjustLocationTop(ByVal topAdjustment As Integer)
                Top += topAdjustment
            End Sub
            ''' <summary>
            ''' Draws a horizontal line at Top from Left across Width. Example: Left 104, Top 80,
            ''' Width 210, zoom 2 and no offsets give a line from (208,160) to (628,160).
            ''' </summary>
            Public Sub Draw(ByVal graphics As Graphics, ByVal offsetLeft As Integer, _
                    ByVal offsetTop As Integer, ByVal zoom As Single)
                If graphics Is Nothing Then
                    Throw New ArgumentNullException("graphics")
                End If
                Dim _width As Single = 1 * zoom
                Dim myPen As New Pen(System.Drawing.Color.Black, _width)
                Dim pX1 As Single = Me.Left * zoom - offsetLeft
                Dim pY1 As Single = Me.Top * zoom - offsetTop
                Dim pX2 As Single = (Me.Left + Me.Width) * zoom - offsetLeft
                Dim pY2 As Single = Me.Top * zoom - offsetTop
                graphics.DrawLine(myPen, pX1, pY1, pX2, pY2)
                myPen.Dispose()
            End Sub
            ''' <summary>
            ''' Shallow copy, then a fresh Cells list of cell clones, as in Column.Clone.
            ''' </summary>
            Public Function Clone() As Object Implements System.ICloneable.Clone
                Dim clonedItem As Row = DirectCast(MyBase.MemberwiseClone(), Row)
                Dim cells2 As New TCollection(Of Cell)
                For Each item As Cell In Me.Cells
                    cells2.Add(DirectCast(item.Clone(), Cell))
                Next
                clonedItem.Cells = cells2
                Return clonedItem
            End Function

#End Region

#Region "IDisposable"

            ''' <summary>
            ''' Only the cell list is disposed here; disposedValue stops a repeat.
            ''' </summary>
            Protected Overridable Overloads Sub Dispose(ByVal disposing As Boolean)
                If Not Me.disposedValue Then
                    If disposing Then
                        _cells.Dispose()
                    End If
                End If
                Me.disposedValue = True
            End Sub

#Region " IDisposable Support "
            ' Do not change or add Overridable to these methods.
            ' Put cleanup code in Dispose(ByVal disposing As Boolean).
            Public Overloads Sub Dispose() Implements IDisposable.Dispose
                Dispose(True)
                GC.SuppressFinalize(Me)
            End Sub
#End Region
            Private disposedValue As Boolean ' To detect redundant calls

#End Region

        End Class

        ''' <summary>
        ''' A single grid square: its row and column index come from Build, its bounds from Refresh
        ''' and the SetLocation calls, its text and answer flag from ApplyItems, and it has an
        ''' optional picture kept centred in the square.
        ''' </summary>
        Private Class Cell
            Implements ICloneable, IDisposable

#Region "Public Fields"

            Private _columnIndex As Integer
            Public Property ColumnIndex() As Integer
                Get
                    Return _columnIndex
                End Get
                Set(ByVal value As Integer)
                    _columnIndex = value
                End Set
            End Property

            Private _rowIndex As Integer
            Public Property RowIndex() As Integer
                Get
                    Return _rowIndex
                End Get
                Set(ByVal value As Integer)
                    _rowIndex = value
                End Set
            End Property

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

            Private _text As String = String.Empty
            Public Property Text() As String
                Get
                    Return _text
                End Get
                Set(ByVal value As String)
                    _text = value
                End Set
            End Property

            Private _picture As New XPicture
            Public Property Picture() As XPicture
                Get
                    Return _picture
                End Get
                Set(ByVal value As XPicture)
                    _picture = value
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

            Private _keyColor As Color
            Public Property KeyColor() As Color
                Get
                    Return _keyColor
                End Get
                Set(ByVal value As Color)
                    _keyColor = value
                End Set
            End Property

            Private _answer As Boolean
            Public Property Answer() As Boolean
                Get
                    Return _answer
                End Get
                Set(ByVal value As Boolean)
                    _answer = value
                End Set
            End Property

#End Region

#Region "Public Methods"

            ''' <summary>
            ''' Moves the cell and, when the picture has an image, centres the picture horizontally
            ''' using integer halves. Example: Left 104, Width 30 and picture width 10 give picture
            ''' Left 104 + 15 - 5 = 114. Width must be set before this call for the centring to be
            ''' right.
            ''' </summary>
            Public Sub SetLocationLeft(ByVal left As Integer)
                Me.Left = left
                If Me.Picture.Image IsNot Nothing Then
                    Picture.Left = Me.Left + Me.Width \ 2 - Me.Picture.Width \ 2
                End If
            End Sub
            ''' <summary>
            ''' Vertical counterpart: for Top 80, Height 30 and picture height 10, the picture Top
            ''' becomes 80 + 15 - 5 = 90.
            ''' </summary>
            Public Sub SetLocationTop(ByVal top As Integer)
                Me.Top = top
                If Me.Picture.Image IsNot Nothing Then
                    Picture.Top = Me.Top + Me.Height \ 2 - Me.Picture.Height \ 2
                End If
            End Sub
            ''' <summary>
            ''' Shifts the picture by the same amount instead of re-centring it, which keeps its
            ''' current offset inside the cell.
            ''' </summary>
            Public Sub AdjustLocationLeft(ByVal leftAdjustment As Integer)
                Me.Left += leftAdjustment
                If Me.Picture.Image IsNot Nothing Then
                    Me.Picture.Left += leftAdjustment
                End If
            End Sub
            Public Sub AdjustLocationTop(ByVal topAdjustment As Integer)
                Me.Top += topAdjustment
                If Me.Picture.Image IsNot Nothing Then
                    Me.Picture.Top += topAdjustment
                End If
            End Sub
            ''' <summary>
            ''' Called by AcrossDownsTable.Refresh with the same Font for every cell. Draw needs the
            ''' Font set here, since it reads Font.Name and Font.Size.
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
            ''' Paints one cell in screen space: the rectangle is its position and size scaled by
            ''' zoom, minus the offsets. Answer cells show their text only when drawKey is True, and
            ''' then in KeyColor; all other cells always show their text in Color. The picture, if
            ''' any, is drawn last, on top.
            ''' </summary>
            Public Sub Draw(ByVal graphics As Graphics, ByVal offsetLeft As Integer, _
                    ByVal offsetTop As Integer, ByVal zoom As Single, _
                    ByVal myStringFormat As StringFormat, ByVal drawKey As Boolean)
                If graphics Is Nothing Then
                    Throw New ArgumentNullException("graphics")
                End If
                If myStringFormat Is Nothing Then
                    Throw New ArgumentNullException("stringFormat")
                End If
                Dim solidBrush As New SolidBrush(Me.Color)
                Dim keySolidBrush As New SolidBrush(Me.KeyColor)
                Dim blankSolidBrush As New SolidBrush(System.Drawing.Color.DarkGray)
                ' A new font at Size * zoom so the text grows with the grid; for example, size 12
                ' at zoom 1.5 becomes 18.
                Dim zoomedFont As New Font(Me.Font.Name, Me.Font.Size * zoom, Me.Font.Style)

                Dim rect As New RectangleF( _
                    Me.Left * zoom - offsetLeft, _
                    Me.Top * zoom - offsetTop, _
                    Me.Width * zoom, _
                    Me.Height * zoom)
                ' Whitespace-only text counts as blank, and the whole cell rectangle is shaded
                ' dark gray.
                If Me.Text.Trim = String.Empty Then
                    graphics.FillRectangle(blankSolidBrush, rect)
                End If

                Dim stringFormat As StringFormat
                ' Works on a clone so that setting centre alignment does not change the caller's
                ' StringFormat, which the table passes to every cell.
                stringFormat = DirectCast(myStringFormat.Clone(), StringFormat)
                stringFormat.Alignment = StringAlignment.Center
                stringFormat.LineAlignment = StringAlignment.Center
                If Me.Answer Then
                    If drawKey Then
                        graphics.DrawString(Me.Text, zoomedFont, keySolidBrush, rect, stringFormat)
                    End If
                Else
                    graphics.DrawString(Me.Text, zoomedFont, solidBrush, rect, stringFormat)
                End If

                ''Draw Picture
                If Me.Picture.Image IsNot Nothing Then
                    Me.Picture.Draw(graphics, zoom, offsetLeft, offsetTop)
                End If
                ' Every brush, font and format created above is released here on each call.
                solidBrush.Dispose()
                keySolidBrush.Dispose()
                blankSolidBrush.Dispose()
                zoomedFont.Dispose()
                stringFormat.Dispose()
            End Sub
            ''' <summary>
            ''' MemberwiseClone copies the scalar values and shares the Font reference; only Picture
            ''' is cloned, so the copy can move its picture on its own.
            ''' </summary>
            Public Function Clone() As Object Implements System.ICloneable.Clone
                Dim clonedItem As Cell = DirectCast(MyBase.MemberwiseClone(), Cell)
                ''Deep cloning
                clonedItem.Picture = DirectCast(Me.Picture.Clone(), XPicture)
                Return clonedItem
            End Function

#End Region

#Region "IDisposable"

            ''' <summary>
            ''' Disposes the picture but not the font, since Refresh hands the same Font to every
            ''' cell.
            ''' </summary>
            Protected Overridable Overloads Sub Dispose(ByVal disposing As Boolean)
                If Not Me.disposedValue Then
                    If disposing Then
                        If _picture IsNot Nothing Then
                            _picture.Dispose()
                        End If
                    End If
                End If
                Me.disposedValue = True
            End Sub

#Region " IDisposable Support "
            ' Do not change or add Overridable to these methods.
            ' Put cleanup code in Dispose(ByVal disposing As Boolean).
            Public Overloads Sub Dispose() Implements IDisposable.Dispose
                Dispose(True)
                GC.SuppressFinalize(Me)
            End Sub
#End Region
            Private disposedValue As Boolean ' To detect redundant calls

#End Region

        End Class

#End Region

    End Class

    ''' <summary>
    ''' The list of items for one puzzle, written to and read from a valueSet element of item
    ''' elements, and passed to AcrossDownsTable.ApplyItems.
    ''' </summary>
    Public Class AcrossDownsValueSet
        Implements ICloneable, IDisposable

#Region "Fields"

        Private _items As New TCollection(Of AcrossDownItem)
        Public ReadOnly Property Items() As TCollection(Of AcrossDownItem)
            Get
                Return _items
            End Get
        End Property

#End Region

#Region "Methods"

        ''' <summary>
        ''' Stores the caller's collection itself rather than a copy, so changes made through either
        ''' reference are seen by both.
        ''' </summary>
        Public Sub AddItems(ByVal items As TCollection(Of AcrossDownItem))
            Me._items = items
        End Sub
        ''' <summary>
        ''' Writes a valueSet element with one item element per item, holding value and answer
        ''' attributes; answer is CStr of a Boolean, for example "True". A Nothing writer writes
        ''' nothing and is returned as it is; the same writer is returned so calls can be chained.
        ''' </summary>
        Public Function WriteXml(ByVal writer As XmlTextWriter) As XmlTextWriter
            If writer IsNot Nothing Then
                writer.WriteStartElement("valueSet")
                For Each item As AcrossDownItem In Me.Items
                    writer.WriteStartElement("item")
                    writer.WriteAttributeString("value", item.StringValue)
                    writer.WriteAttributeString("answer", CStr(item.Answer))
                    writer.WriteEndElement()
                Next
                writer.WriteEndElement()
            End If
            Return writer
        End Function
        ''' <summary>
        ''' Expects iterator.Current to be the valueSet element. Clears the list first, then builds
        ''' one item per child element, reading the attributes by position: the first becomes
        ''' StringValue and the second becomes Answer through CBool, so the attribute order must
        ''' match WriteXml. A Nothing iterator leaves Items unchanged.
        ''' </summary>
        Public Sub ReadXml(ByVal iterator As XPathNodeIterator)
            If iterator IsNot Nothing Then
                Me.Items.Clear()
                Dim item As AcrossDownItem
                Dim childNodes As XPathNodeIterator = iterator.Current.SelectChildren(XPathNodeType.Element)
                If childNodes.Count > 0 Then
                    While childNodes.MoveNext()
                        item = New AcrossDownItem
                        childNodes.Current.MoveToFirstAttribute()
                        item.StringValue = childNodes.Current.Value

                        childNodes.Current.MoveToNextAttribute()
                        item.Answer = CBool(childNodes.Current.Value)

                        Me.Items.Add(item)
                        ' Returns from the attribute to the item element, so that MoveNext can
                        ' advance to the next sibling.
                        childNodes.Current.MoveToParent()
                    End While
                End If
            End If
        End Sub
        ''' <summary>
        ''' Builds new items that copy NumericValue, StringValue and Answer, so the clone's list and
        ''' items are separate objects from the original's.
        ''' </summary>
        Public Function Clone() As Object Implements System.ICloneable.Clone
            Dim clonedItem As AcrossDownsValueSet = DirectCast(Me.MemberwiseClone(), AcrossDownsValueSet)
            Dim copiedItems As New TCollection(Of AcrossDownItem)
            Dim copy As AcrossDownItem
            For Each item As AcrossDownItem In Me._items
                copy = New AcrossDownItem
                copy.NumericValue = item.NumericValue
                copy.StringValue = item.StringValue
                copy.Answer = item.Answer
                copiedItems.Add(copy)
            Next
            clonedItem._items = copiedItems
            Return clonedItem
        End Function

#End Region

#Region "IDisposable"

        ''' <summary>
        ''' Disposes the item list on the first call only; disposedValue makes later calls do
        ''' nothing.
        ''' </summary>
        Protected Overridable Overloads Sub Dispose(ByVal disposing As Boolean)
            If Not Me.disposedValue Then
                If disposing Then
                    _items.Dispose()
                End If
            End If
            Me.disposedValue = True
        End Sub

#Region " IDisposable Support "
        ' Do not change or add Overridable to these methods.
        ' Put cleanup code in Dispose(ByVal disposing As Boolean).
        Public Overloads Sub Dispose() Implements IDisposable.Dispose
            Dispose(True)
            GC.SuppressFinalize(Me)
        End Sub
#End Region
        Private disposedValue As Boolean ' To detect redundant calls

#End Region

    End Class
End Namespace
