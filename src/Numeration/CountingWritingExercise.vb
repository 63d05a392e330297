' Lays out and draws a one-row counting table for a worksheet exercise, with an exercise number
' beside it. CountUpDownExercise owns a CountUpDownTable and a CountUpDownValueSet.
' RefreshStructureFormat rebuilds the table from the value set, and the layout calls that follow
' (CalculateDimensions, SetLocationLeft, SetLocationTop) read the sizes it stores. The table holds
' Column, Row and Cell objects; Build puts the same Cell instances into the table's flat list and
' into each row's and column's list. Each cell is either always drawn, in the font color, or drawn
' only with the key, in the key color.
Imports ZallaLor.MathResourceStudio5.MyCollections
Imports ZallaLor.MathResourceStudio5.MyMath
Imports ZallaLor.MathResourceStudio5.Components
Imports System.Drawing
Imports ZallaLor.MathResourceStudio5.Items
Imports System.Windows.Forms

Namespace Numeration
    ''' <summary>
    ''' An exercise made of an exercise number at the left and a grid of counting cells to its
    ''' right, offset by the numbering area width.
    ''' </summary>
    Public Class CountUpDownExercise : Inherits Exercise

#Region "Declarations"
        ''' <summary>
        ''' Rebuilt from scratch by RefreshStructureFormat, so its cells always follow the value set
        ''' at the time of the last refresh.
        ''' </summary>
        Private _table As CountUpDownTable = New CountUpDownTable
        Private _valueSet As CountUpDownValueSet = New CountUpDownValueSet
#End Region

#Region "Constructors"
        ''' <summary>
        ''' The value set passed in replaces the one created by the field initializer, so the
        ''' exercise and the caller share this instance.
        ''' </summary>
        Public Sub New(valueSet As CountUpDownValueSet)
            MyBase.New()
            _valueSet = valueSet
        End Sub
#End Region

#Region "Methods"
        ''' <summary>
        ''' Must run before CalculateDimensions and the SetLocation calls, because those read the
        ''' table's Width and Height, which only Refresh sets.
        ''' </summary>
        Public Sub RefreshStructureFormat(font As Font, color As Color, keyColor As Color,
                                  cellSize As Integer)
            ' One column per count and a single row, so cell index, column index and hint index
            ' all coincide for this table.
            _table.Build(_valueSet.NumberOfCounts, 1)
            _table.ApplyValues(_valueSet.Values)
            ' Runs after ApplyValues because ApplyValues marks every filled cell as an answer;
            ' hints then turn selected cells back into always-visible cells.
            _table.ApplyHints(_valueSet.Hints)
            ' Sizes every cell as a square of cellSize and gives each cell its own copy of the
            ' font.
            _table.Refresh(font, color, keyColor, cellSize)
        End Sub
        ''' <summary>
        ''' Inner size is the grid alone; the outer width adds the numbering area to the left of the
        ''' grid.
        ''' </summary>
        Public Overrides Sub CalculateDimensions()
            InnerHeight = _table.Height
            InnerWidth = _table.Width
            OuterWidth = _table.Width + ExerciseNumberingAreaWidth
        End Sub
        Public Overrides Sub SetLocationLeft(left As Integer, columnWidth As Integer)
            MyBase.SetLocationLeft(left, columnWidth)
            ' The grid starts after the numbering area; the table adds its own padding on top of
            ' this.
            _table.SetLocationLeft(left + ExerciseNumberingAreaWidth)
        End Sub
        Public Overrides Sub SetLocationTop(top As Integer)
            MyBase.SetLocationTop(top)
            ' The grid shares its top with the exercise; no vertical offset is applied.
            _table.SetLocationTop(top)
        End Sub
        ''' <summary>
        ''' Only the cells are updated; the table keeps no key color of its own.
        ''' </summary>
        Public Overrides Sub ApplyKeyColorChange(keyColor As Color)
            _table.RefreshKeyColor(keyColor)
        End Sub
        ''' <summary>
        ''' Returns True only when the dialog is confirmed with a start value; the table is not
        ''' rebuilt here, so cells show the new values only after RefreshStructureFormat runs again.
        ''' </summary>
        Public Overrides Function Edit() As Boolean
            Using editor As New CountUpDownEditor
            'Transfer the before info
            editor.GroupBox1.Text = ExerciseNumber.Text
            ' The dialog is prefilled with the current start and step so cancelling leaves the
            ' value set unchanged.
            editor.TextBox1.Text = _valueSet.CountFrom
            editor.TextBox2.Text = _valueSet.CountBy
            'Show the after info
            If editor.ShowDialog() = DialogResult.OK AndAlso editor.TextBox1.Text <> String.Empty Then
                _valueSet.CountFrom = editor.TextBox1.Text.Trim
                _valueSet.CountBy = editor.TextBox2.Text.Trim
                ' Recomputes the value set's values from the new start and step before True is
                ' returned.
                _valueSet.CalculateSolution()
                Return True
            End If
            End Using

            ' Reached on Cancel, or on OK with an empty start box.
            Return False

        End Function
        Public Overrides Sub ApplyFontColorChange(newColor As Color)
            _table.ApplyFontColorChange(newColor)
        End Sub
        Public Overrides Sub AdjustLocationLeft(leftAdjustment As Integer)
            MyBase.AdjustLocationLeft(leftAdjustment)
            _table.AdjustLocationLeft(leftAdjustment)
        End Sub
        Public Overrides Sub AdjustLocationTop(topAdjustment As Integer)
            MyBase.AdjustLocationTop(topAdjustment)
            _table.AdjustLocationTop(topAdjustment)
        End Sub
        ''' <summary>
        ''' MemberwiseClone alone would leave the copy sharing the value set, table and exercise
        ''' number with this exercise; each is replaced with its own clone so edits to one copy do
        ''' not reach the other.
        ''' </summary>
        Public Overrides Function Clone() As Object
            Dim c As CountUpDownExercise = MyBase.MemberwiseClone
            c._valueSet = _valueSet.Clone
            c._table = _table.Clone
            c.ExerciseNumber = ExerciseNumber.Clone
            Return c
        End Function
        ''' <summary>
        ''' The number is drawn first, then the grid, both with the same offset and zoom.
        ''' </summary>
        Public Overrides Sub Draw(graphics As Graphics,
                                  offsetLeft As Integer,
                                  offsetTop As Integer,
                                  zoom As Single,
                                  myStringFormat As StringFormat,
                                  drawKey As Boolean)

            ExerciseNumber.Draw(graphics, offsetLeft, offsetTop, zoom, myStringFormat, drawKey)
            _table.Draw(graphics, offsetLeft, offsetTop, zoom, myStringFormat, drawKey)

        End Sub
        Public Overrides Function WriteXml(writer As Xml.XmlTextWriter) As Xml.XmlTextWriter
            Return Nothing
        End Function

#End Region

    End Class
#Region "Components"
    ''' <summary>
    ''' Grid of cells laid out in page units; positions are scaled by zoom and shifted by the
    ''' offsets only when drawn.
    ''' </summary>
    Public Class CountUpDownTable : Implements ICloneable
#Region "Declarations"

        ''' <summary>
        ''' Columns and rows carry positions and grid lines; the text lives only in the cells.
        ''' </summary>
        Private _columns As New TCollection(Of Column)
        Private _rows As New TCollection(Of Row)
        ''' <summary>
        ''' Flat list in row-major order: the cell at (row r, column c) sits at index r * column
        ''' count + c, as filled by Build.
        ''' </summary>
        Private _cells As New TCollection(Of Cell)
        Private _visible As Boolean = True
        Private _width As Integer
        Private _height As Integer
        Private _left As Integer
        Private _top As Integer
        Private _myColor As Color

#End Region

#Region "Properties"

        Public Property Visible As Boolean
            Get
                Return _visible
            End Get
            Set(ByVal value As Boolean)
                _visible = value
            End Set
        End Property
        Public Property Width As Integer
            Get
                Return _width
            End Get
            Set(ByVal value As Integer)
                _width = value
            End Set
        End Property
        Public Property Height As Integer
            Get
                Return _height
            End Get
            Set(ByVal value As Integer)
                _height = value
            End Set
        End Property
        Public Property Left As Integer
            Get
                Return _left
            End Get
            Set(ByVal value As Integer)
                _left = value
            End Set
        End Property
        Public Property Top As Integer
            Get
                Return _top
            End Get
            Set(ByVal value As Integer)
                _top = value
            End Set
        End Property
        Public Property MyColor As Color
            Get
                Return _myColor
            End Get
            Set(ByVal value As Color)
                _myColor = value
            End Set
        End Property

#End Region

#Region "Constructors"

#End Region

#Region "Methods"
        ''' <summary>
        ''' Discards any previous grid, so Build can be called on every refresh; zero columns or
        ''' rows leave the grid empty.
        ''' </summary>
        Public Sub Build(numberOfColumns As Integer, numberOfRows As Integer)
            _columns.Clear()
            _rows.Clear()
            _cells.Clear()

            'Create and add the columns
            Dim columnIndex As Integer
            For columnIndex = 0 To numberOfColumns - 1
                Dim newColumn As New Column
                _columns.Add(newColumn)
            Next

            'Create and add the rows
            Dim rowIndex As Integer
            For rowIndex = 0 To numberOfRows - 1
                Dim newRow As New Row
                _rows.Add(newRow)
            Next

            'Create, add, and index the cells
            Dim newCell As Cell
            ' Rows outer, columns inner: for 2 rows and 3 columns the flat list is
            ' (0,0),(0,1),(0,2),(1,0),(1,1),(1,2).
            For rowIndex = 0 To _rows.Count - 1
                For columnIndex = 0 To _columns.Count - 1
                    newCell = New Cell
                    newCell.RowIndex = rowIndex
                    ' The same Cell object goes into its row, its column and the flat list, so a
                    ' change made through any one of them is seen by the other two.
                    _rows(rowIndex).Cells.Add(newCell)
                    newCell.ColumnIndex = columnIndex
                    _columns(columnIndex).Cells.Add(newCell)
                    _cells.Add(newCell)
                Next
            Next

        End Sub
        ''' <summary>
        ''' Fills cells in flat-list order and marks each filled cell as an answer, so it is drawn
        ''' only with the key unless ApplyHints later clears the flag.
        ''' </summary>
        Public Sub ApplyValues(values As TCollection(Of Integer))
            For index = 0 To values.Count - 1
                Try
                    ' If indexing past the last cell raises ArgumentOutOfRangeException it is
                    ' caught and the loop goes on, so values beyond the cell count have no effect.
                    _cells(index).Text = Utilities.NumberToCurrentCultureFormat(values(index))
                    _cells(index).Answer = True
                Catch ex As ArgumentOutOfRangeException

                End Try

            Next

        End Sub
        ''' <summary>
        ''' Sizes follow from cellSize alone: 5 columns, 1 row, cellSize 30 gives Width 150, Height
        ''' 30 and 30 by 30 cells.
        ''' </summary>
        Public Overloads Sub Refresh(font As Font, color As Color, keyColor As Color, cellSize As Integer)

            'Set the container dimensions
            MyColor = color
            ' MyColor is stored here and in ApplyFontColorChange; drawing in this file uses each
            ' cell's own color.
            Height = _rows.Count * cellSize
            Width = _columns.Count * cellSize

            'Prepopulate the cell, column, and row sizes
            Dim cellWidth As Integer
            ' Integer division by zero raises DivideByZeroException; with no columns it is caught
            ' and cellWidth stays 0, though with no columns there are also no cells to size.
            Try
                cellWidth = Width \ _columns.Count
            Catch ex As DivideByZeroException

            End Try
            Dim cellHeight As Integer
            Try
                cellHeight = Height \ _rows.Count
            Catch ex As DivideByZeroException

            End Try

            'Set the column dimensions
            For Each tableColumn In _columns
                ' Every column spans the full table height, which is what its vertical grid line
                ' uses.
                tableColumn.Height = Height
            Next

            'Set the row dimensions
            For Each tableRow In _rows
                ' Every row spans the full table width for its horizontal grid line.
                tableRow.Width = Width
            Next

            'Set the cell dimensions and refresh them
            For Each tableCell In _cells
                tableCell.Width = cellWidth
                tableCell.Height = cellHeight
                ' Each cell gets a separate Font copy, so later changes to one cell's font do not
                ' touch the caller's font or other cells.
                tableCell.Refresh(font.Clone, color, keyColor)
            Next

        End Sub
        ''' <summary>
        ''' Maps hints to cells: an active hint makes the cell always visible, an inactive one hides
        ''' it unless the key is drawn.
        ''' </summary>
        Public Sub ApplyHints(hints As MySystem.Hints)
            Dim hintIndex As Integer

            ' Columns outer, rows inner, so hint k goes to column k \ rowCount, row k mod
            ' rowCount; with one row, hint k goes to column k.
            For columnIndex = 0 To _columns.Count - 1
                For rowIndex = 0 To _rows.Count - 1
                    ' When there are fewer hints than cells, the remaining cells keep the Answer
                    ' flag ApplyValues gave them.
                    If hints.Items.Count > hintIndex Then
                        If hints.Items.Item(hintIndex).Active Then
                            ' Reached through the row's list; because Build shares Cell instances,
                            ' this is the same cell the flat list draws.
                            _rows(rowIndex).Cells(columnIndex).Answer = False
                        Else
                            _rows(rowIndex).Cells(columnIndex).Answer = True
                        End If
                    End If
                    ' Advanced for every cell, whether or not a hint existed, so hints stay
                    ' aligned with their grid positions.
                    hintIndex += 1
                Next
            Next

        End Sub
        ''' <summary>
        ''' Only the key color changes; text, font and the Answer flags stay as they were.
        ''' </summary>
        Public Sub RefreshKeyColor(keyColor As Color)
            For Each tableCell In _cells
                tableCell.RefreshKeyColor(keyColor)
            Next
        End Sub
        ''' <summary>
        ''' Needs Width from Refresh: with left 100, Width 150 and 5 columns, the table starts at
        ''' 104 and columns at 104, 134, 164, 194, 224.
        ''' </summary>
        Public Sub SetLocationLeft(left As Integer)
            'Set the container directly
            Dim cellPadding As Integer = 4
            Me.Left = left + cellPadding

            'Set the row locations
            For Each tableRow In _rows
                ' All rows start at the padded left edge, since each row spans the full width.
                tableRow.SetLocationLeft(Me.Left)
            Next

            'Prepopulate the cell, column, and row sizes
            Dim columnWidth As Integer
            Try
                ' With zero columns the DivideByZeroException is caught, columnWidth stays 0 and
                ' there are no columns to place.
                columnWidth = Width \ _columns.Count
            Catch ex As DivideByZeroException

            End Try

            'Set the column locations and widths
            Dim columnLeft As Integer = Me.Left
            For Each tableColumn In _columns
                tableColumn.SetLocationLeft(columnLeft)
                columnLeft += columnWidth
            Next

            'Set the cell locations and widths
            For Each tableCell In _cells
                ' Each cell takes the left of the column named by its ColumnIndex, so indexes set
                ' in Build must match the column list.
                tableCell.SetLocationLeft(_columns(tableCell.ColumnIndex).Left)
            Next

        End Sub
        ''' <summary>
        ''' Rows are stacked from the table top at Height \ rowCount apart, and each cell then takes
        ''' its row's top.
        ''' </summary>
        Public Sub SetLocationTop(top As Integer)
            'Set the container directly
            Me.Top = top

            'Set the column locations
            For Each tableColumn In _columns
                ' Every column starts at the table top because each spans the full height.
                tableColumn.SetLocationTop(Me.Top)
            Next

            'Prepopulate the cell, column, and row sizes
            Dim rowTop As Integer = Me.Top
            Dim rowHeight As Integer
            Try
                ' With zero rows the exception is caught and rowHeight stays 0.
                rowHeight = Height \ _rows.Count
            Catch ex As DivideByZeroException

            End Try

            'Set the row locations and widths
            For Each tableRow In _rows
                tableRow.SetLocationTop(rowTop)
                rowTop += rowHeight
            Next

            'Set the cell locations and widths
            For Each tableCell In _cells
                ' Each cell takes the top of the row named by its RowIndex.
                tableCell.SetLocationTop(_rows(tableCell.RowIndex).Top)
            Next

        End Sub
        ''' <summary>
        ''' Shifts the table, its rows, columns and cells by the same amount, keeping their relative
        ''' layout.
        ''' </summary>
        Public Sub AdjustLocationLeft(leftAdjustment As Integer)
            'Set the container directly
            Left += leftAdjustment

            'Set the row locations
            For Each tableRow In _rows
                ' Because rows, columns and cells are each shifted once, a Cell shared by several
                ' lists still moves only once, through the flat list.
                tableRow.AdjustLocationLeft(leftAdjustment)
            Next

            'Set the column locations and widths
            For Each tableColumn In _columns
                tableColumn.AdjustLocationLeft(leftAdjustment)
            Next

            'Set the cell locations and widths
            For Each tableCell In _cells
                tableCell.AdjustLocationLeft(leftAdjustment)
            Next
        End Sub
        ''' <summary>
        ''' Vertical counterpart of AdjustLocationLeft.
        ''' </summary>
        Public Sub AdjustLocationTop(topAdjustment As Integer)
            'Set the container directly
            Top += topAdjustment

            'Set the row locations
            For Each tableRow In _rows
                tableRow.AdjustLocationTop(topAdjustment)
            Next

            'Set the column locations and widths
            For Each tableColumn In _columns
                tableColumn.AdjustLocationTop(topAdjustment)
            Next

            'Set the cell locations and widths
            For Each tableCell In _cells
                tableCell.AdjustLocationTop(topAdjustment)
            Next

        End Sub
        ''' <summary>
        ''' The key color is left unchanged, so answer cells drawn with the key keep their key
        ''' color.
        ''' </summary>
        Public Sub ApplyFontColorChange(newColor As Color)
            MyColor = newColor
            For Each tableCell In _cells
                tableCell.Color = newColor
            Next
        End Sub
        ''' <summary>
        ''' Columns draw their left edges and rows their top edges; DrawBorder then adds the right
        ''' and bottom edges to close the grid.
        ''' </summary>
        Public Sub Draw(graphics As Graphics,
                        offsetLeft As Integer,
                        offsetTop As Integer,
                        zoom As Single,
                        myStringFormat As StringFormat,
                        drawKey As Boolean)

            For Each tableColumn In _columns
                tableColumn.Draw(graphics, offsetLeft, offsetTop, zoom)
            Next

            For Each tableRow In _rows
                tableRow.Draw(graphics, offsetLeft, offsetTop, zoom)
            Next

            ' Cells are drawn after the lines, so text can overlap the lines.
            For Each tableCell In _cells
                tableCell.Draw(graphics, offsetLeft, offsetTop, zoom, myStringFormat, drawKey)
            Next

            DrawBorder(graphics, offsetLeft, offsetTop, zoom)

        End Sub
        ''' <summary>
        ''' Draws only the right and bottom edges; the left and top edges come from the first column
        ''' and first row.
        ''' </summary>
        Public Sub DrawBorder(graphics As Graphics, offsetLeft As Integer, offsetTop As Integer, zoom As Single)
            ' Unlike Draw, which passes graphics to the columns first, this returns quietly when
            ' no Graphics is supplied.
            If graphics Is Nothing Then Return
            Dim borderWidth As Single = 1
            ' Line width scales with zoom: zoom 2 gives a 2-pixel pen.
            borderWidth = borderWidth * zoom
            Dim borderPen As New Pen(Drawing.Color.Black, borderWidth)
            Dim x1 As Single
            Dim x2 As Single
            Dim y1 As Single
            Dim y2 As Single

            ' Page coordinates are scaled first and then offset, so the offsets are in output
            ' pixels: Left 104, Width 150, zoom 2, offsetLeft 50 gives x = 458.
            x1 = (Left + Width) * zoom - offsetLeft
            x2 = (Left + Width) * zoom - offsetLeft
            y1 = Top * zoom - offsetTop
            y2 = (Top + Height) * zoom - offsetTop
            graphics.DrawLine(borderPen, x1, y1, x2, y2)

            ' Bottom edge runs across the full width at Top + Height.
            x1 = Left * zoom - offsetLeft
            x2 = (Left + Width) * zoom - offsetLeft
            y1 = (Top + Height) * zoom - offsetTop
            y2 = (Top + Height) * zoom - offsetTop
            graphics.DrawLine(borderPen, x1, y1, x2, y2)

            borderPen.Dispose()

        End Sub
        ''' <summary>
        ''' MemberwiseClone copies the sizes and colors; the three collections are replaced so the
        ''' copy does not share lists with the source.
        ''' </summary>
        Public Function Clone() As Object Implements ICloneable.Clone
            Dim t As CountUpDownTable = MyBase.MemberwiseClone
            Dim columns As New TCollection(Of Column)
            For Each tableColumn In _columns
                columns.Add(tableColumn.Clone)
            Next
            t._columns = columns

            Dim rows As New TCollection(Of Row)
            For Each tableRow In _rows
                rows.Add(tableRow.Clone)
            Next
            t._rows = rows

            Dim cells As New TCollection(Of Cell)
            For Each tableCell In _cells
                cells.Add(tableCell.Clone)
            Next
            t._cells = cells

            Return t

        End Function


#End Region

#Region "Table Column"
        ''' <summary>
        ''' Holds a column's position and full-table height, and draws the vertical line at its left
        ''' edge.
        ''' </summary>
        Friend Class Column : Implements ICloneable
#Region "Declarations"

            Private _height As Integer
            Private _left As Integer
            Private _top As Integer
            Private _cells As New TCollection(Of Cell)

#End Region

#Region "Properties"

            Public Property Height As Integer
                Get
                    Return _height
                End Get
                Set(ByVal value As Integer)
                    _height = value
                End Set
            End Property
            Public Property Left As Integer
                Get
                    Return _left
                End Get
                Set(ByVal value As Integer)
                    _left = value
                End Set
            End Property
            Public Property Top As Integer
                Get
                    Return _top
                End Get
                Set(ByVal value As Integer)
                    _top = value
                End Set
            End Property
            Public Property Cells As TCollection(Of Cell)
                Get
                    Return _cells
                End Get
                Set(ByVal value As TCollection(Of Cell))
                    _cells = value
                End Set
            End Property

#End Region

#Region "Constructors"

#End Region

#Region "Methods"
            Public Sub SetLocationLeft(left As Integer)
                Me.Left = left
            End Sub
            Public Sub SetLocationTop(top As Integer)
                Me.Top = top
            End Sub
            Public Sub AdjustLocationLeft(leftAdjustment As Integer)
                Left += leftAdjustment
            End Sub
            Public Sub AdjustLocationTop(topAdjustment As Integer)
                Top += topAdjustment
            End Sub
            ''' <summary>
            ''' Vertical line from Top to Top + Height at the column's left, with pen width scaled
            ''' by zoom.
            ''' </summary>
            Public Sub Draw(graphics As Graphics, offsetLeft As Integer, offsetTop As Integer, zoom As Single)
                Dim borderWidth As Single = 1
                borderWidth = borderWidth * zoom
                Dim borderPen As New Pen(Drawing.Color.Black, borderWidth)
                Dim x1 As Single
                Dim x2 As Single
                Dim y1 As Single
                Dim y2 As Single

                x1 = Left * zoom - offsetLeft
                x2 = Left * zoom - offsetLeft
                y1 = Top * zoom - offsetTop
                y2 = (Top + Height) * zoom - offsetTop
                graphics.DrawLine(borderPen, x1, y1, x2, y2)

                borderPen.Dispose()
            End Sub
            ''' <summary>
            ''' The copy gets its own list of cloned cells instead of sharing the source's list.
            ''' </summary>
            Public Function Clone() As Object Implements ICloneable.Clone
                Dim c As Column = MyBase.MemberwiseClone
                Dim clonedCells As New TCollection(Of Cell)
                For Each tableCell In Me.Cells
                    clonedCells.Add(tableCell.Clone)
                Next
                c.Cells = clonedCells

                Return c

            End Function
#End Region
        End Class
#End Region
#Region "Table Row"
        ''' <summary>
        ''' Holds a row's position and full-table width, and draws the horizontal line at its top
        ''' edge.
        ''' </summary>
        Friend Class Row : Implements ICloneable

#Region "Declarations"

            Private _width As Integer
            Private _left As Integer
            Private _top As Integer
            Private _cells As New TCollection(Of Cell)

#End Region

#Region "Properties"

            Public Property Width As Integer
                Get
                    Return _width
                End Get
                Set(ByVal value As Integer)
                    _width = value
                End Set
            End Property
            Public Property Left As Integer
                Get
                    Return _left
                End Get
                Set(ByVal value As Integer)
                    _left = value
                End Set
            End Property
            Public Property Top As Integer
                Get
                    Return _top
                End Get
                Set(ByVal value As Integer)
                    _top = value
                End Set
            End Property
            Public Property Cells As TCollection(Of Cell)
                Get
                    Return _cells
                End Get
                Set(ByVal value As TCollection(Of Cell))
                    _cells = value
                End Set
            End Property

#End Region

#Region "Constructors"
#End Region

#Region "Methods"
            Public Sub SetLocationLeft(left As Integer)
                Me.Left = left
            End Sub
            Public Sub SetLocationTop(top As Integer)
                Me.Top = top
            End Sub
            Public Sub AdjustLocationLeft(leftAdjustment As Integer)
                Left += leftAdjustment
            End Sub
            Public Sub AdjustLocationTop(topAdjustment As Integer)
                Top += topAdjustment
            End Sub
            ''' <summary>
            ''' Horizontal line from Left to Left + Width at the row's top, scaled and offset the
            ''' same way as the border.
            ''' </summary>
            Public Sub Draw(graphics As Graphics, offsetLeft As Integer, offsetTop As Integer, zoom As Single)
                Dim borderWidth As Single = 1
                borderWidth = borderWidth * zoom
                Dim borderPen As New Pen(Drawing.Color.Black, borderWidth)
                Dim x1 As Single
                Dim x2 As Single
                Dim y1 As Single
                Dim y2 As Single

                x1 = (Left) * zoom - offsetLeft
                x2 = (Left + Width) * zoom - offsetLeft
                y1 = Top * zoom - offsetTop
                y2 = Top * zoom - offsetTop
                graphics.DrawLine(borderPen, x1, y1, x2, y2)

                borderPen.Dispose()
            End Sub
            ''' <summary>
            ''' As with Column, the cell list is rebuilt from clones so the copy owns its cells.
            ''' </summary>
            Public Function Clone() As Object Implements ICloneable.Clone
                Dim c As Row = MyBase.MemberwiseClone
                Dim clonedCells As New TCollection(Of Cell)
                For Each tableCell In Me.Cells
                    clonedCells.Add(tableCell.Clone)
                Next
                c.Cells = clonedCells

                Return c

            End Function

#End Region

        End Class
#End Region
#Region "Table Cell"
        ''' <summary>
        ''' One grid cell: its position and size, its text, an optional picture, and the colors and
        ''' font used to draw it.
        ''' </summary>
        Friend Class Cell : Implements ICloneable
#Region "Declarations"

            Private _columnIndex As Integer
            Private _rowIndex As Integer
            Private _width As Integer
            Private _height As Integer
            Private _left As Integer
            Private _top As Integer
            Private _text As String = String.Empty
            ''' <summary>
            ''' A picture is only placed and drawn when its Image is set; otherwise it is ignored.
            ''' </summary>
            Private _picture As New XPicture
            Private _font As Font
            Private _color As Color
            Private _keyColor As Color
            ''' <summary>
            ''' True marks the cell as a key answer, drawn only when the key is requested; False
            ''' means it is always drawn in the normal color.
            ''' </summary>
            Private _answer As Boolean

#End Region

#Region "Properties"

            Public Property ColumnIndex As Integer
                Get
                    Return _columnIndex
                End Get
                Set(ByVal value As Integer)
                    _columnIndex = value
                End Set
            End Property
            Public Property RowIndex As Integer
                Get
                    Return _rowIndex
                End Get
                Set(ByVal value As Integer)
                    _rowIndex = value
                End Set
            End Property
            Public Property Width As Integer
                Get
                    Return _width
                End Get
                Set(ByVal value As Integer)
                    _width = value
                End Set
            End Property
            Public Property Height As Integer
                Get
                    Return _height
                End Get
                Set(ByVal value As Integer)
                    _height = value
                End Set
            End Property
            Public Property Left As Integer
                Get
                    Return _left
                End Get
                Set(ByVal value As Integer)
                    _left = value
                End Set
            End Property
            Public Property Top As Integer
                Get
                    Return _top
                End Get
                Set(ByVal value As Integer)
                    _top = value
                End Set
            End Property
            Public Property Text As String
                Get
                    Return _text
                End Get
                Set(ByVal value As String)
                    _text = value
                End Set
            End Property
            Public Property Picture As XPicture
                Get
                    Return _picture
                End Get
                Set(ByVal value As XPicture)
                    _picture = value
                End Set
            End Property
            Public Property Font As Font
                Get
                    Return _font
                End Get
                Set(ByVal value As Font)
                    _font = value
                End Set
            End Property
            Public Property Color As Color
                Get
                    Return _color
                End Get
                Set(ByVal value As Color)
                    _color = value
                End Set
            End Property
            Public Property KeyColor As Color
                Get
                    Return _keyColor
                End Get
                Set(ByVal value As Color)
                    _keyColor = value
                End Set
            End Property

            Public Property Answer As Boolean
                Get
                    Return _answer
                End Get
                Set(ByVal value As Boolean)
                    _answer = value
                End Set
            End Property

#End Region

#Region "Constructors"

#End Region

#Region "Methods"
            ''' <summary>
            ''' When a picture is present it is centred across the cell: Left 104, Width 30, picture
            ''' width 20 gives picture left 109.
            ''' </summary>
            Public Sub SetLocationLeft(left As Integer)
                Me.Left = left
                If Not Me.Picture.Image Is Nothing Then
                    Me.Picture.Left = Me.Left + (Width \ 2) - (Me.Picture.Width \ 2)
                End If
            End Sub
            ''' <summary>
            ''' Vertical centring of the picture, using the cell height set by Refresh.
            ''' </summary>
            Public Sub SetLocationTop(top As Integer)
                Me.Top = top
                If Not Me.Picture.Image Is Nothing Then
                    Me.Picture.Top = Me.Top + (Height \ 2) - (Me.Picture.Height \ 2)
                End If
            End Sub
            ''' <summary>
            ''' Moves the picture by the same amount so it stays centred without recomputing.
            ''' </summary>
            Public Sub AdjustLocationLeft(leftAdjustment As Integer)
                Left += leftAdjustment
                If Not Me.Picture.Image Is Nothing Then
                    Me.Picture.Left += leftAdjustment
                End If
            End Sub
            Public Sub AdjustLocationTop(topAdjustment As Integer)
                Top += topAdjustment
                If Not Me.Picture.Image Is Nothing Then
                    Me.Picture.Top += topAdjustment
                End If
            End Sub
            ''' <summary>
            ''' Stores the font object as given; the table passes a fresh clone for each cell.
            ''' </summary>
            Public Overloads Sub Refresh(font As Font, color As Color, keyColor As Color)
                Me.Font = font
                Me.Color = color
                Me.KeyColor = keyColor
            End Sub
            Public Sub RefreshKeyColor(keyColor As Color)
                Me.KeyColor = keyColor
            End Sub
            ''' <summary>
            ''' Draws the text centred in the cell rectangle, scaled by zoom, then the picture if
            ''' one is set.
            ''' </summary>
            Public Overloads Sub Draw(graphics As Graphics,
                                      offsetLeft As Integer,
                                      offsetTop As Integer,
                                      zoom As Single,
                                      myStringFormat As StringFormat,
                                      drawKey As Boolean)

                'Make sure the input parameters aren't nothing
                Try
                    ' These ArgumentNullExceptions are not caught by the NullReferenceException
                    ' handler at the end, so they reach the caller.
                    If graphics Is Nothing Then Throw New ArgumentNullException("graphics")
                    If myStringFormat Is Nothing Then Throw New ArgumentNullException("stringFormat")

                    'Set up the brushes and pens
                    Dim drawFont As Font
                    Dim textBrush As New SolidBrush(Color)
                    Dim keyBrush As New SolidBrush(KeyColor)
                    ' Font size scales with zoom: 12 points at zoom 1.5 becomes 18; a cell with no
                    ' font raises NullReferenceException here and is skipped by the handler.
                    drawFont = New Font(_font.Name, _font.Size * zoom, _font.Style)

                    'Set up the layout rectangle and a scaled stringFormat
                    Dim layoutRect As RectangleF
                    Dim layoutLeft As Single = Left * zoom - offsetLeft
                    Dim layoutTop As Single = Top * zoom - offsetTop
                    Dim layoutWidth As Single = Me.Width * zoom
                    Dim layoutHeight As Single = Me.Height * zoom
                    layoutRect = New RectangleF(layoutLeft, layoutTop, layoutWidth, layoutHeight)
                    ' The caller's format is cloned so forcing centre alignment here does not
                    ' change it for later callers.
                    Dim format As StringFormat = myStringFormat.Clone
                    format.Alignment = StringAlignment.Center
                    format.LineAlignment = StringAlignment.Center

                    'Draw the text
                    If Answer Then
                        ' Answer cells appear only when the key is drawn, in the key color; other
                        ' cells are drawn in the normal color every time.
                        If drawKey Then
                            graphics.DrawString(Text, drawFont, keyBrush, layoutRect, format)
                        End If
                    Else
                        graphics.DrawString(Text, drawFont, textBrush, layoutRect, format)
                    End If

                    If Not Picture.Image Is Nothing Then
                        ' The picture takes zoom before the offsets, an argument order unlike the
                        ' other Draw calls.
                        Picture.Draw(graphics, zoom, offsetLeft, offsetTop)
                    End If

                    'Dispose of the objects
                    textBrush.Dispose()
                    keyBrush.Dispose()
                    drawFont.Dispose()
                    format.Dispose()

                Catch ex As NullReferenceException

                End Try
            End Sub

            ''' <summary>
            ''' The picture is cloned so the copy can move it independently; other fields come from
            ''' MemberwiseClone.
            ''' </summary>
            Public Function Clone() As Object Implements ICloneable.Clone
                Dim c As Cell = MyBase.MemberwiseClone
                c.Picture = Me.Picture.Clone
                Return c
            End Function

#End Region

        End Class
#End Region

    End Class
#End Region
End Namespace
