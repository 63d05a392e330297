' Lays out and paints a multiplication-box puzzle as a grid of value cells, with an answer column
' to the right, an answer row below, and two diagonal cells: one above the answer column and one
' below it. Build creates the cell structure from a values table and fills in the texts. Refresh
' then sizes every cell from the font and the widest answer text. SetLocationLeft and
' SetLocationTop place everything, and Draw paints the cells, the black grid lines and the outer
' border. Refresh must run before the location methods, because they step by the cell size it
' computes.
Namespace Puzzles
Public Class MultiplicationBoxTable
    Implements ICloneable

#Region "Private Members"

    ''' <summary>
    ''' Each grid cell created by Build is held three times: in its row's Cells, in its column's
    ''' Cells and in myCells, so all three refer to the same Cell objects.
    ''' </summary>
    Private myColumns As New MyCollections.TCollection(Of Column)
    Private myRows As New MyCollections.TCollection(Of Row)
    ''' <summary>
    ''' Filled row by row, so a cell's position is rowNumber * columnCount + columnNumber; with 3
    ''' columns, row 1, column 2 sits at position 5.
    ''' </summary>
    Private myCells As New MyCollections.TCollection(Of Cell)
    ''' <summary>
    ''' The answer column, answer row and both diagonal cells are created once with the table and
    ''' reused on every rebuild; Build clears only the cells of the answer column and answer row.
    ''' </summary>
    Private myAnswerColumn As New Column
    Private myAnswerRow As New Row
    Private myDiagonalDownCell As New Cell
    Private myDiagonalUpCell As New Cell

    ''' <summary>
    ''' Number of characters the cell width is sized for; ApplyValues recomputes it, and it is never
    ''' below 2.
    ''' </summary>
    Private m_maxTextLength As Integer = 2

    Private m_cellWidth As Integer

    Private m_cellHeight As Integer

    ''' <summary>
    ''' Pixel size of the value grid alone, excluding the answer row, answer column and diagonals;
    ''' DrawBorder uses both to place the right and bottom border lines.
    ''' </summary>
    Private m_valuesHeight As Integer
    Private m_valuesWidth As Integer

    ''' <summary>
    ''' Top of the value grid, which sits one and a quarter cell heights below Top to leave room for
    ''' the upper diagonal cell; DrawBorder reads it.
    ''' </summary>
    Private m_valuesTop As Integer
#End Region

#Region "Properties"

    Public Property Visible As Boolean = True

    Public Property Width As Integer

    Public Property Height As Integer

    Public Property Left As Integer

    Public Property Top As Integer

    Public Property MyColor As Color

#End Region

    ''' <summary>
    ''' The values table must contain at least one row and one column: Draw reads the first cell of
    ''' the answer row and of the answer column.
    ''' </summary>
    Public Sub Build(ByVal valuesTable As MultiplicationBoxValuesTable)
        'clear variables to allow for rebuilding
        myColumns.Clear()
        myRows.Clear()
        myCells.Clear()
        'establish cells, rows, and columns
        For columnIndex As Integer = 0 To valuesTable.Columns.Count - 1
            Dim column As New Column
            myColumns.Add(column)
        Next
        For rowIndex As Integer = 0 To valuesTable.Rows.Count - 1
            Dim row As New Row
            myRows.Add(row)
        Next

        ' Cells are made row-major so that the Index of a values-table cell, used in ApplyValues,
        ' points at the matching entry in myCells.
        For rowNumber As Integer = 0 To myRows.Count - 1
            For columnNumber As Integer = 0 To myColumns.Count - 1
                Dim cell As New Cell
                cell.RowIndex = rowNumber
                myRows(rowNumber).Cells.Add(cell)
                cell.ColumnIndex = columnNumber
                myColumns(columnNumber).Cells.Add(cell)
                myCells.Add(cell)
            Next
        Next

        ' Answer row cells carry only a ColumnIndex and answer column cells only a RowIndex; each
        ' has one answer cell per grid column or per grid row.
        myAnswerRow.Cells.Clear()
        For columnNumber As Integer = 0 To myColumns.Count - 1
            Dim cell As New Cell
            cell.ColumnIndex = columnNumber
            myAnswerRow.Cells.Add(cell)

        Next
        myAnswerColumn.Cells.Clear()
        For rowNumber As Integer = 0 To myRows.Count - 1
            Dim cell As New Cell
            cell.RowIndex = rowNumber
            myAnswerColumn.Cells.Add(cell)
        Next


        ApplyValues(valuesTable)

    End Sub

    ''' <summary>
    ''' Formats every number in the current culture's format. Grid cells also take the values
    ''' table's Answer flag, which Cell.Draw uses to hide or colour them.
    ''' </summary>
    Private Sub ApplyValues(ByVal valuesTable As MultiplicationBoxValuesTable)
        ' Starts at 0 on each call, so a rebuild with shorter answers can shrink the cells back to
        ' the two-character minimum.
        Dim maxTextLength As Integer
        For Each cell As MultiplicationBoxValuesTable.Cell In valuesTable.Cells
            ' Looks up myCells by the values table's own Index, so that table must number its
            ' cells in the same row-major order that Build used.
            myCells(cell.Index).Text = MyMath.Utilities.NumberToCurrentCultureFormat(cell.Value)
            myCells(cell.Index).Answer = cell.Answer

        Next

        For rowIndex As Integer = 0 To valuesTable.AnswerColumn.Cells.Count - 1
            myAnswerColumn.Cells(rowIndex).Text = MyMath.Utilities.NumberToCurrentCultureFormat(valuesTable.AnswerColumn.Cells(rowIndex).Value)
            If myAnswerColumn.Cells(rowIndex).Text.Length > maxTextLength Then
                maxTextLength = myAnswerColumn.Cells(rowIndex).Text.Length
            End If
        Next

        For columnIndex As Integer = 0 To valuesTable.AnswerRow.Cells.Count - 1
            myAnswerRow.Cells(columnIndex).Text = MyMath.Utilities.NumberToCurrentCultureFormat(valuesTable.AnswerRow.Cells(columnIndex).Value)
            If myAnswerRow.Cells(columnIndex).Text.Length > maxTextLength Then
                maxTextLength = myAnswerRow.Cells(columnIndex).Text.Length
            End If
        Next
        myDiagonalDownCell.Text = MyMath.Utilities.NumberToCurrentCultureFormat(valuesTable.AnswerDiagonalDown.Value)
        If myDiagonalDownCell.Text.Length > maxTextLength Then
            maxTextLength = myDiagonalDownCell.Text.Length
        End If
        myDiagonalUpCell.Text = MyMath.Utilities.NumberToCurrentCultureFormat(valuesTable.AnswerDiagonalUp.Value)
        If myDiagonalUpCell.Text.Length > maxTextLength Then
            maxTextLength = myDiagonalUpCell.Text.Length
        End If

        ' Only the answer row, answer column and diagonal texts set the width; grid values do not.
        ' Lengths of two or fewer set m_maxTextLength to 2, the value it starts at.
        m_maxTextLength = Math.Max(2, maxTextLength)
    End Sub

    ''' <summary>
    ''' Must be called after Build and before SetLocationLeft, SetLocationTop or Draw: it sets the
    ''' cell sizes those methods step by, and the Font that Cell.Draw reads.
    ''' </summary>
    Public Sub Refresh(ByVal font As Font, ByVal color As Color, ByVal keyColor As Color)
        MyColor = color

        Dim answerString As String = String.Empty
        ' The width is measured on a run of nines as long as the longest answer text, for example
        ' "999" when m_maxTextLength is 3, so every cell has the same width whatever digits it
        ' holds.
        For columnIndex As Integer = 0 To m_maxTextLength - 1
            answerString &= "9"
        Next
        ' The 8 pixels added are padding around the measured text.
        m_cellWidth = StringUtilities.GetBufferedStringWidth(answerString, font) + 8

        ' With a font height of 15, the cell height is CInt(24.0) = 24.
        m_cellHeight = CInt(font.Height * 1.6)

        m_valuesWidth = myColumns.Count * m_cellWidth
        m_valuesHeight = myRows.Count * m_cellHeight

        ' Adds one and a quarter cell heights for the upper diagonal row and the same again for
        ' the answer row below. With a cell height of 20 and 3 rows: 60 + 25 + 25 = 110.
        Height = m_valuesHeight + CInt(m_cellHeight * 1.25) + CInt(m_cellHeight * 1.25)
        ' Adds one and a quarter cell widths for the answer column at the right.
        Width = m_valuesWidth + CInt(m_cellWidth * 1.25)

        For Each column As Column In myColumns
            column.Height = myRows.Count * m_cellHeight
        Next
        For Each row As Row In myRows
            row.Width = myColumns.Count * m_cellWidth
        Next
        For Each cell As Cell In myCells
            cell.Width = m_cellWidth
            cell.Height = m_cellHeight
            ' Grid and answer cells all get the same size, font, colour and key colour; only the
            ' Answer flag set by ApplyValues makes them draw differently.
            cell.Refresh(font, color, keyColor)
        Next
        myAnswerColumn.Height = myRows.Count * m_cellHeight
        For Each cell As Cell In myAnswerColumn.Cells
            cell.Width = m_cellWidth
            cell.Height = m_cellHeight
            cell.Refresh(font, color, keyColor)
        Next
        myAnswerRow.Width = myColumns.Count * m_cellWidth
        For Each cell As Cell In myAnswerRow.Cells
            cell.Width = m_cellWidth
            cell.Height = m_cellHeight
            cell.Refresh(font, color, keyColor)
        Next
        myDiagonalDownCell.Width = m_cellWidth
        myDiagonalDownCell.Height = m_cellHeight
        myDiagonalDownCell.Refresh(font, color, keyColor)
        myDiagonalUpCell.Width = m_cellWidth
        myDiagonalUpCell.Height = m_cellHeight
        myDiagonalUpCell.Refresh(font, color, keyColor)


    End Sub
    ''' <summary>
    ''' Changes only the colour used for answer cells when the key is drawn; the text colour and the
    ''' sizes stay as they are.
    ''' </summary>
    Public Sub RefreshKeyColor(ByVal keyColor As Color)
        For Each cell As Cell In myCells
            cell.RefreshKeyColor(keyColor)
        Next
        For Each cell As Cell In myAnswerColumn.Cells
            cell.RefreshKeyColor(keyColor)
        Next
        For Each cell As Cell In myAnswerRow.Cells
            cell.RefreshKeyColor(keyColor)
        Next
        myDiagonalDownCell.RefreshKeyColor(keyColor)
        myDiagonalUpCell.RefreshKeyColor(keyColor)

    End Sub
    ''' <summary>
    ''' Adds a 4-pixel margin to the given left edge. Each row starts at that edge, and the columns
    ''' then step right by one cell width.
    ''' </summary>
    Public Sub SetLocationLeft(ByVal left As Integer)
        Me.Left = left + 4
        Dim leftValue As Integer = Me.Left
        For Each row As Row In myRows
            row.SetLocationLeft(leftValue)
        Next
        ' After this loop leftValue is the right edge of the grid. For example, with Left 104, a
        ' cell width of 40 and 3 columns it ends at 224.
        For Each column As Column In myColumns
            column.SetLocationLeft(leftValue)
            leftValue += m_cellWidth
        Next

        ' The answer column and both diagonal cells go a quarter cell width past the grid's right
        ' edge; in the example above that is 224 + 10 = 234.
        For Each cell As Cell In myAnswerColumn.Cells
            cell.SetLocationLeft(leftValue + CInt(m_cellWidth * 0.25))
        Next
        myDiagonalDownCell.SetLocationLeft(leftValue + CInt(m_cellWidth * 0.25))
        myDiagonalUpCell.SetLocationLeft(leftValue + CInt(m_cellWidth * 0.25))
        ' The answer row lines up under the grid columns, so it restarts from the table's left
        ' edge.
        leftValue = Me.Left
        For Each cell As Cell In myAnswerRow.Cells
            cell.SetLocationLeft(leftValue)
            leftValue += m_cellWidth
        Next
        ' Grid cells copy their column's Left, so the columns must already be placed by the loop
        ' above.
        For Each cell As Cell In myCells
            cell.SetLocationLeft(myColumns(cell.ColumnIndex).Left)
        Next

    End Sub
    ''' <summary>
    ''' Unlike SetLocationLeft, no margin is added here. The upper diagonal cell sits at Top, and
    ''' the value grid starts one and a quarter cell heights lower.
    ''' </summary>
    Public Sub SetLocationTop(ByVal top As Integer)
        Me.Top = top
        m_valuesTop = Me.Top + (m_cellHeight + CInt(m_cellHeight * 0.25))
        myDiagonalUpCell.SetLocationTop(Me.Top)
        Dim topValue As Integer = m_valuesTop
        ' The answer column cells are stacked from the grid's top, one per grid row, so each lines
        ' up with its row.
        For Each cell As Cell In myAnswerColumn.Cells
            cell.SetLocationTop(topValue)
            topValue += m_cellHeight
        Next

        topValue = m_valuesTop
        ' Every column starts at the grid's top; their heights were set by Refresh.
        For Each column As Column In myColumns
            column.SetLocationTop(topValue)
        Next

        ' After this loop topValue is the grid's bottom edge, which the answer row and the lower
        ' diagonal are placed from.
        For Each row As Row In myRows
            row.SetLocationTop(topValue)
            topValue += m_cellHeight
        Next

        For Each cell As Cell In myAnswerRow.Cells
            ' The answer row and the lower diagonal sit a quarter cell height below the grid.
            cell.SetLocationTop(topValue + CInt(m_cellHeight * 0.25))
        Next
        myDiagonalDownCell.SetLocationTop(topValue + CInt(m_cellHeight * 0.25))

        ' Grid cells copy their row's Top, so the rows must be placed first.
        For Each cell As Cell In myCells
            cell.SetLocationTop(myRows(cell.RowIndex).Top)
        Next


    End Sub

    ''' <summary>
    ''' Moves every part by the same amount instead of recomputing the layout, so the relative
    ''' spacing from SetLocationLeft is kept.
    ''' </summary>
    Public Sub AdjustLocationLeft(ByVal leftAdjustment As Integer)
        Left += leftAdjustment

        For Each row As Row In myRows
            row.AdjustLocationLeft(leftAdjustment)
        Next
        For Each column As Column In myColumns
            column.AdjustLocationLeft(leftAdjustment)
        Next
        For Each cell As Cell In myCells
            cell.AdjustLocationLeft(leftAdjustment)
        Next
        For Each cell As Cell In myAnswerRow.Cells
            cell.AdjustLocationLeft(leftAdjustment)
        Next
        For Each cell As Cell In myAnswerColumn.Cells
            cell.AdjustLocationLeft(leftAdjustment)
        Next
        myDiagonalDownCell.AdjustLocationLeft(leftAdjustment)
        myDiagonalUpCell.AdjustLocationLeft(leftAdjustment)


    End Sub
    Public Sub AdjustLocationTop(ByVal topAdjustment As Integer)
        Top += topAdjustment
        ' m_valuesTop must move with the cells because DrawBorder reads it. No similar field needs
        ' moving for left shifts, since DrawBorder works from Left.
        m_valuesTop += topAdjustment
        For Each row As Row In myRows
            row.AdjustLocationTop(topAdjustment)
        Next
        For Each column As Column In myColumns
            column.AdjustLocationTop(topAdjustment)
        Next
        For Each cell As Cell In myCells
            cell.AdjustLocationTop(topAdjustment)
        Next
        For Each cell As Cell In myAnswerRow.Cells
            cell.AdjustLocationTop(topAdjustment)
        Next
        For Each cell As Cell In myAnswerColumn.Cells
            cell.AdjustLocationTop(topAdjustment)
        Next
        myDiagonalDownCell.AdjustLocationTop(topAdjustment)
        myDiagonalUpCell.AdjustLocationTop(topAdjustment)


    End Sub
    ''' <summary>
    ''' Sets the text and cell-border colour of every cell. The key colour is left alone, and the
    ''' row, column and outer border lines stay black.
    ''' </summary>
    Public Sub ApplyFontColorChange(ByVal newColor As Color)
        MyColor = newColor
        For Each cell As Cell In myCells
            cell.Color = newColor
        Next
        For Each cell As Cell In myAnswerRow.Cells
            cell.Color = newColor
        Next
        For Each cell As Cell In myAnswerColumn.Cells
            cell.Color = newColor
        Next
        myDiagonalDownCell.Color = newColor
        myDiagonalUpCell.Color = newColor
    End Sub
    ''' <summary>
    ''' Screen coordinates are layout coordinates times zoom minus the offset. Grid cells draw only
    ''' their text; the lines between them come from the columns' left lines, the rows' top lines
    ''' and DrawBorder's right and bottom lines.
    ''' </summary>
    Public Sub Draw(ByVal graphics As Graphics, ByVal offsetLeft As Integer, ByVal offsetTop As Integer, ByVal zoom As Single, ByVal myStringFormat As StringFormat, ByVal drawKey As Boolean)
        For Each cell As Cell In myCells
            cell.Draw(graphics, offsetLeft, offsetTop, zoom, myStringFormat, drawKey)
        Next
        For Each column As Column In myColumns
            column.Draw(graphics, offsetLeft, offsetTop, zoom)
        Next
        For Each row As Row In myRows
            row.Draw(graphics, offsetLeft, offsetTop, zoom)
        Next

        ' The first answer cell's left line is drawn once. After that each cell draws its own
        ' right line, which is also the left edge of the next cell, so no line is drawn twice.
        myAnswerRow.Cells(0).DrawBorderLeft(graphics, offsetLeft, offsetTop, zoom)
        For Each cell As Cell In myAnswerRow.Cells

            cell.Draw(graphics, offsetLeft, offsetTop, zoom, myStringFormat, drawKey)
            cell.DrawBorderTop(graphics, offsetLeft, offsetTop, zoom)
            cell.DrawBorderRight(graphics, offsetLeft, offsetTop, zoom)
            cell.DrawBorderBottom(graphics, offsetLeft, offsetTop, zoom)
        Next


        ' The same idea applied vertically: the top line is drawn once, and each answer column
        ' cell's bottom line is the next cell's top.
        myAnswerColumn.Cells(0).DrawBorderTop(graphics, offsetLeft, offsetTop, zoom)
        For Each cell As Cell In myAnswerColumn.Cells
            cell.Draw(graphics, offsetLeft, offsetTop, zoom, myStringFormat, drawKey)

            cell.DrawBorderLeft(graphics, offsetLeft, offsetTop, zoom)

            cell.DrawBorderBottom(graphics, offsetLeft, offsetTop, zoom)
            cell.DrawBorderRight(graphics, offsetLeft, offsetTop, zoom)

        Next
        ' The two diagonal cells stand alone, so each draws all four of its borders.
        myDiagonalDownCell.Draw(graphics, offsetLeft, offsetTop, zoom, myStringFormat, drawKey)
        myDiagonalDownCell.DrawBorderLeft(graphics, offsetLeft, offsetTop, zoom)

        myDiagonalDownCell.DrawBorderBottom(graphics, offsetLeft, offsetTop, zoom)
        myDiagonalDownCell.DrawBorderRight(graphics, offsetLeft, offsetTop, zoom)
        myDiagonalDownCell.DrawBorderTop(graphics, offsetLeft, offsetTop, zoom)
        myDiagonalUpCell.Draw(graphics, offsetLeft, offsetTop, zoom, myStringFormat, drawKey)
        myDiagonalUpCell.DrawBorderLeft(graphics, offsetLeft, offsetTop, zoom)
        myDiagonalUpCell.DrawBorderBottom(graphics, offsetLeft, offsetTop, zoom)

        myDiagonalUpCell.DrawBorderRight(graphics, offsetLeft, offsetTop, zoom)
        myDiagonalUpCell.DrawBorderTop(graphics, offsetLeft, offsetTop, zoom)


        DrawBorder(graphics, offsetLeft, offsetTop, zoom)
    End Sub

    ''' <summary>
    ''' Closes the grid with its right and bottom lines, which no column or row draws. For example,
    ''' with Left 104, a values width of 120, zoom 2 and offsetLeft 50, the right line is at x = 224
    ''' * 2 - 50 = 398.
    ''' </summary>
    Public Sub DrawBorder(ByVal graphics As Graphics, ByVal offsetLeft As Integer, ByVal offsetTop As Integer, ByVal zoom As Single)
        If graphics Is Nothing Then
            Throw New ArgumentNullException("graphics")
        End If
        Dim borderPen As Pen
        Dim borderPenWidth As Single
        ' The pen width scales with zoom, so lines keep their look relative to the cells.
        borderPenWidth = 1.0F * zoom

        borderPen = New Pen(Color.Black, borderPenWidth)

        Dim x1 As Single
        Dim x2 As Single
        Dim y1 As Single
        Dim y2 As Single

        x1 = (Me.Left + m_valuesWidth) * zoom - offsetLeft
        x2 = (Me.Left + m_valuesWidth) * zoom - offsetLeft
        y1 = (m_valuesTop) * zoom - offsetTop
        y2 = (m_valuesTop + m_valuesHeight) * zoom - offsetTop

        'draw right border
        graphics.DrawLine(borderPen, x1, y1, x2, y2)
        x1 = (Me.Left) * zoom - offsetLeft
        x2 = (Me.Left + m_valuesWidth) * zoom - offsetLeft
        y1 = (m_valuesTop + m_valuesHeight) * zoom - offsetTop
        y2 = (m_valuesTop + m_valuesHeight) * zoom - offsetTop

        'draw bottom border
        graphics.DrawLine(borderPen, x1, y1, x2, y2)

        borderPen.Dispose()

    End Sub
#Region "ICloneable Members"

    ''' <summary>
    ''' MemberwiseClone copies the sizes, positions and properties, and each collection and special
    ''' cell is then replaced with fresh copies. Rows, columns and myCells clone their cells
    ''' separately. In the copy, one grid cell is therefore three distinct objects, and changing the
    ''' one in myCells does not change the ones held by its row or column.
    ''' </summary>
    Public Function Clone() As Object Implements System.ICloneable.Clone
        Dim result As MultiplicationBoxTable = CType(MemberwiseClone(), MultiplicationBoxTable)
        Dim clonedColumns As New MyCollections.TCollection(Of Column)
        For Each column As Column In myColumns
            clonedColumns.Add(CType(column.Clone(), Column))
        Next
        result.myColumns = clonedColumns

        Dim clonedRows As New MyCollections.TCollection(Of Row)
        For Each row As Row In myRows
            clonedRows.Add(CType(row.Clone(), Row))
        Next
        result.myRows = clonedRows

        Dim clonedCells As New MyCollections.TCollection(Of Cell)
        For Each cell As Cell In myCells
            clonedCells.Add(CType(cell.Clone(), Cell))
        Next
        result.myCells = clonedCells

        result.myAnswerColumn = CType(myAnswerColumn.Clone(), Column)
        result.myAnswerRow = CType(myAnswerRow.Clone(), Row)
        result.myDiagonalDownCell = CType(myDiagonalDownCell.Clone(), Cell)
        result.myDiagonalUpCell = CType(myDiagonalUpCell.Clone(), Cell)

        Return result
    End Function

#End Region


    ''' <summary>
    ''' Holds the height and position of one grid column and draws only its left vertical line; the
    ''' line to its right belongs to the next column or to DrawBorder.
    ''' </summary>
    Private Class Column
        Implements ICloneable

        Public Property Height As Integer

        Public Property Left As Integer


        Public Property Top As Integer

        Public Property Cells As New MyCollections.TCollection(Of Cell)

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
        ''' The line runs from Top down to Top + Height in black, whatever the cell colour.
        ''' </summary>
        Public Sub Draw(ByVal graphics As Graphics, ByVal offsetLeft As Integer, ByVal offsetTop As Integer, ByVal zoom As Single)
            If graphics Is Nothing Then
                Throw New ArgumentNullException("graphics")
            End If
            Dim borderPen As Pen
            Dim borderPenWidth As Single
            borderPenWidth = 1.0F * zoom

            borderPen = New Pen(Color.Black, borderPenWidth)

            Dim x1, x2, y1, y2 As Single

            x1 = Left * zoom - offsetLeft

            x2 = Left * zoom - offsetLeft

            y1 = (Top) * zoom - offsetTop
            y2 = (Top + Height) * zoom - offsetTop
            graphics.DrawLine(borderPen, x1, y1, x2, y2)
            borderPen.Dispose()

        End Sub

#Region "ICloneable Members"

        ''' <summary>
        ''' Copies the cell list with new Cell copies, so the cloned column does not share cells
        ''' with the original.
        ''' </summary>
        Public Function Clone() As Object Implements System.ICloneable.Clone
            Dim result As Column = CType(MemberwiseClone(), Column)
            Dim clonedCells As New MyCollections.TCollection(Of Cell)
            For Each cell As Cell In Cells
                clonedCells.Add(CType(cell.Clone(), Cell))
            Next
            result.Cells = clonedCells


            Return result
        End Function

#End Region
    End Class
    ''' <summary>
    ''' Holds the width and position of one grid row and draws only its top horizontal line; the
    ''' line below it belongs to the next row or to DrawBorder.
    ''' </summary>
    Private Class Row
        Implements ICloneable


        Public Property Width As Integer


        Public Property Left As Integer


        Public Property Top As Integer

        Public Property Cells As New MyCollections.TCollection(Of Cell)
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
        Public Sub Draw(ByVal graphics As Graphics, ByVal offsetLeft As Integer, ByVal offsetTop As Integer, ByVal zoom As Single)
            If graphics Is Nothing Then
                Throw New ArgumentNullException("graphics")
            End If
            Dim borderPen As Pen
            Dim borderPenWidth As Single
            borderPenWidth = 1.0F * zoom

            borderPen = New Pen(Color.Black, borderPenWidth)

            Dim x1, x2, y1, y2 As Single




            x1 = (Left) * zoom - offsetLeft
            x2 = (Left + Width) * zoom - offsetLeft
            y1 = Top * zoom - offsetTop
            y2 = Top * zoom - offsetTop
            'draw top border
            graphics.DrawLine(borderPen, x1, y1, x2, y2)
            borderPen.Dispose()

        End Sub

#Region "ICloneable Members"

        ''' <summary>
        ''' Copies the cell list with new Cell copies, as Column.Clone does.
        ''' </summary>
        Public Function Clone() As Object Implements System.ICloneable.Clone
            Dim result As Row = CType(MemberwiseClone(), Row)
            Dim clonedCells As New MyCollections.TCollection(Of Cell)
            For Each cell As Cell In Cells
                clonedCells.Add(CType(cell.Clone(), Cell))
            Next
            result.Cells = clonedCells

            Return result
        End Function

#End Region
    End Class
    ''' <summary>
    ''' Holds the text, size, position and colours of one box. Each border side is drawn by a
    ''' separate method, so the table can choose which edges each group of cells shows.
    ''' </summary>
    Private Class Cell
        Implements ICloneable

        ''' <summary>
        ''' Set by Build only for grid cells and answer row cells; SetLocationLeft uses it to find
        ''' the cell's column.
        ''' </summary>
        Public Property ColumnIndex As Integer


        ''' <summary>
        ''' Set by Build only for grid cells and answer column cells; SetLocationTop uses it to find
        ''' the cell's row.
        ''' </summary>
        Public Property RowIndex As Integer


        Public Property Width As Integer


        Public Property Height As Integer


        Public Property Left As Integer


        Public Property Top As Integer


        Public Property Text As String = String.Empty

        Public Property Font As Font


        Public Property Color As Color

        Public Property KeyColor As Color
        ''' <summary>
        ''' Set only on grid cells, by ApplyValues. Answer row, answer column and diagonal cells
        ''' keep False and so always draw in Color.
        ''' </summary>
        Public Property Answer As Boolean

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
        Public Sub Refresh(ByVal font As Font, ByVal color As Color, ByVal keyColor As Color)
            Me.Font = font
            Me.Color = color
            Me.KeyColor = keyColor
        End Sub
        Public Sub RefreshKeyColor(ByVal keyColor As Color)

            Me.KeyColor = keyColor
        End Sub
        ''' <summary>
        ''' Font must have been set by Refresh first, since its name, size and style are read to
        ''' build a zoomed copy on each call.
        ''' </summary>
        Public Sub Draw(ByVal graphics As Graphics, ByVal offsetLeft As Integer, ByVal offsetTop As Integer, ByVal zoom As Single, ByVal myStringFormat As StringFormat, ByVal drawKey As Boolean)
            If graphics Is Nothing Then
                Throw New ArgumentNullException("graphics")
            End If
            If myStringFormat Is Nothing Then
                Throw New ArgumentNullException("stringFormat")
            End If

            Dim brush As New SolidBrush(Me.Color)
            Dim keyBrush As New SolidBrush(Me.KeyColor)
            ' The font size is multiplied by zoom. This font is created on each call and disposed
            ' at the end.
            Dim zoomFont As New Font(Me.Font.Name, Me.Font.Size * zoom, Me.Font.Style)


            Dim rectanglef As RectangleF


            Dim rectangleX, rectangleY As Single
            Dim rectangleWidth, rectangleHeight As Single


            rectangleX = (Me.Left) * zoom - offsetLeft
            rectangleY = (Me.Top) * zoom - offsetTop
            rectangleWidth = Me.Width * zoom
            rectangleHeight = Me.Height * zoom

            rectanglef = New RectangleF(rectangleX, rectangleY, rectangleWidth, rectangleHeight)


            'draw the actual text
            Dim myStringFormat2 As StringFormat = CType(myStringFormat.Clone(), StringFormat)
            myStringFormat2.Alignment = StringAlignment.Center
            myStringFormat2.LineAlignment = StringAlignment.Center
            ' Answer cells show their text, in the key colour, only when drawKey is True, and are
            ' otherwise left blank. Other cells always draw in Color.
            If Answer Then
                If drawKey Then
                    graphics.DrawString(Me.Text, zoomFont, keyBrush, rectanglef, myStringFormat2)
                End If
            Else
                graphics.DrawString(Me.Text, zoomFont, brush, rectanglef, myStringFormat2)
            End If

            brush.Dispose()
            keyBrush.Dispose()
            zoomFont.Dispose()
            myStringFormat2.Dispose()

        End Sub
        ''' <summary>
        ''' Border lines use the cell's own Color, unlike the black grid lines, and their pen width
        ''' scales with zoom.
        ''' </summary>
        Public Sub DrawBorderTop(ByVal graphics As Graphics, ByVal offsetLeft As Integer, ByVal offsetTop As Integer, ByVal zoom As Single)
            If graphics Is Nothing Then
                Throw New ArgumentNullException("graphics")
            End If
            Dim borderPen As Pen
            Dim borderPenWidth As Single
            borderPenWidth = 1.0F * zoom

            borderPen = New Pen(Me.Color, borderPenWidth)

            Dim x1, x2, y1, y2 As Single


            x1 = (Me.Left) * zoom - offsetLeft
            x2 = (Me.Left + Me.Width) * zoom - offsetLeft
            y1 = Me.Top * zoom - offsetTop
            y2 = Me.Top * zoom - offsetTop
            'draw top border
            graphics.DrawLine(borderPen, x1, y1, x2, y2)
            borderPen.Dispose()

        End Sub
        Public Sub DrawBorderRight(ByVal graphics As Graphics, ByVal offsetLeft As Integer, ByVal offsetTop As Integer, ByVal zoom As Single)
            If graphics Is Nothing Then
                Throw New ArgumentNullException("graphics")
            End If
            Dim borderPen As Pen
            Dim borderPenWidth As Single
            borderPenWidth = 1.0F * zoom

            borderPen = New Pen(Me.Color, borderPenWidth)

            Dim x1, x2, y1, y2 As Single

            'draw rightborder
            x1 = (Me.Left + Me.Width) * zoom - offsetLeft
            x2 = (Me.Left + Me.Width) * zoom - offsetLeft
            y1 = (Me.Top) * zoom - offsetTop
            y2 = (Me.Top + Me.Height) * zoom - offsetTop
            graphics.DrawLine(borderPen, x1, y1, x2, y2)
            borderPen.Dispose()

        End Sub

        Public Sub DrawBorderBottom(ByVal graphics As Graphics, ByVal offsetLeft As Integer, ByVal offsetTop As Integer, ByVal zoom As Single)
            If graphics Is Nothing Then
                Throw New ArgumentNullException("graphics")
            End If
            Dim borderPen As Pen
            Dim borderPenWidth As Single
            borderPenWidth = 1.0F * zoom

            borderPen = New Pen(Me.Color, borderPenWidth)

            Dim x1, x2, y1, y2 As Single


            'draw bottom border
            x1 = (Me.Left) * zoom - offsetLeft
            x2 = (Me.Left + Me.Width) * zoom - offsetLeft
            y1 = (Me.Top + Me.Height) * zoom - offsetTop
            y2 = (Me.Top + Me.Height) * zoom - offsetTop

            graphics.DrawLine(borderPen, x1, y1, x2, y2)
            borderPen.Dispose()

        End Sub
        Public Sub DrawBorderLeft(ByVal graphics As Graphics, ByVal offsetLeft As Integer, ByVal offsetTop As Integer, ByVal zoom As Single)
            If graphics Is Nothing Then
                Throw New ArgumentNullException("graphics")
            End If
            Dim borderPen As Pen
            Dim borderPenWidth As Single
            borderPenWidth = 1.0F * zoom

            borderPen = New Pen(Me.Color, borderPenWidth)

            Dim x1, x2, y1, y2 As Single

            'draw leftborder
            x1 = (Me.Left) * zoom - offsetLeft
            x2 = (Me.Left) * zoom - offsetLeft
            y1 = (Me.Top) * zoom - offsetTop
            y2 = (Me.Top + Me.Height) * zoom - offsetTop
            graphics.DrawLine(borderPen, x1, y1, x2, y2)
            borderPen.Dispose()

        End Sub

#Region "ICloneable Members"

        ''' <summary>
        ''' A shallow copy: the Font reference is shared with the original, and only the value
        ''' fields and the Text reference are copied.
        ''' </summary>
        Public Function Clone() As Object Implements System.ICloneable.Clone
            Return MemberwiseClone()
        End Function

#End Region
    End Class
End Class
End Namespace
