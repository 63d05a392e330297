Imports ZallaLor.MathResourceStudio5.MyMath

Namespace Puzzles
Partial Public Class AdditionBoxTable
    Implements ICloneable
    Implements IDisposable

    ''' <summary>
    ''' Main grid lines and cells. Build adds each new Cell to its row, to its column and to
    ''' myCells, so all three collections hold the same Cell objects.
    ''' </summary>
    Private myColumns As New MyCollections.TCollection(Of Column)
    Private myRows As New MyCollections.TCollection(Of Row)
    Private myCells As New MyCollections.TCollection(Of Cell)
    ''' <summary>
    ''' Totals outside the grid: one cell per row in the answer column, one per column in the answer
    ''' row, and one for each diagonal.
    ''' </summary>
    Private myAnswerColumn As New Column
    Private myAnswerRow As New Row
    Private myDiagonalDownCell As New Cell
    Private myDiagonalUpCell As New Cell
    ''' <summary>
    ''' Number of characters the cell width is sized for. ApplyValues sets it to the longest total,
    ''' but never below 2.
    ''' </summary>
    Private m_maxTextLength As Integer = 2 'length in number of characters
    Private m_cellWidth, m_cellHeight As Integer
    ''' <summary>
    ''' m_valuesTop is the top of the main grid, below the up-diagonal cell. DrawBorder reads it, so
    ''' every move of Top must move it too.
    ''' </summary>
    Private m_valuesHeight, m_valuesWidth, m_valuesTop As Integer

    'TableFields
    Public Property Visible As Boolean = True
    Public Property Width As Integer
    Public Property Height As Integer
    Public Property Left As Integer
    Public Property Top As Integer
    Public Property MyColor As Color

    ''' <summary>
    ''' Rebuilds rows, columns and cells for a new values table but sets no sizes or positions. Call
    ''' Refresh, then SetLocationLeft and SetLocationTop, before Draw.
    ''' </summary>
    Public Sub Build(valuesTable As AdditionBoxValuesTable)

        myColumns.Clear()
        myRows.Clear()
        myCells.Clear()

        Dim cell As Cell
        Dim column As Column
        Dim row As Row

        'create main table columns
        For i As Integer = 0 To valuesTable.Columns.Count - 1
            column = New Column
            myColumns.Add(column)
        Next
        'create main table rows
        For i As Integer = 0 To valuesTable.Rows.Count - 1
            row = New Row
            myRows.Add(row)
        Next

        'create main table cells
        For r As Integer = 0 To myRows.Count - 1
            For c As Integer = 0 To myColumns.Count - 1
                cell = New Cell
                cell.RowIndex = r
                myRows(r).Cells.Add(cell)
                cell.ColumnIndex = c
                myColumns(c).Cells.Add(cell)
                myCells.Add(cell)
            Next
        Next

        'create main answe row
        myAnswerRow.Cells.Clear()
        ' Answer row cells carry only a ColumnIndex, and answer column cells carry only a
        ' RowIndex.
        For c As Integer = 0 To myColumns.Count - 1
            cell = New Cell
            cell.ColumnIndex = c
            myAnswerRow.Cells.Add(cell)
        Next

        'create main answer column
        myAnswerColumn.Cells.Clear()
        For r As Integer = 0 To myRows.Count - 1
            cell = New Cell
            cell.RowIndex = r
            myAnswerColumn.Cells.Add(cell)
        Next

        'apply values
        ApplyValues(valuesTable)

    End Sub

    ''' <summary>
    ''' Copies texts and answer flags. Only the totals are measured for width, not the main grid
    ''' values.
    ''' </summary>
    Private Sub ApplyValues(valuesTable As AdditionBoxValuesTable)

        Dim maxLength As Integer

        'main cells
        For Each valuesCell As AdditionBoxValuesTable.Cell In valuesTable.Cells
            myCells(valuesCell.Index).Text = MyMath.Utilities.NumberToCurrentCultureFormat(valuesCell.Value)
            myCells(valuesCell.Index).Answer = valuesCell.Answer
        Next
        'adjust cell widths if answer column values are large
        For r As Integer = 0 To valuesTable.AnswerColumn.Cells.Count - 1
            myAnswerColumn.Cells(r).Text = MyMath.Utilities.NumberToCurrentCultureFormat(valuesTable.AnswerColumn.Cells(r).Value)
            If myAnswerColumn.Cells(r).Text.Length > maxLength Then maxLength = myAnswerColumn.Cells(r).Text.Length
        Next
        'adjust cell widths if answer row values are too large
        For c As Integer = 0 To valuesTable.AnswerRow.Cells.Count - 1
            myAnswerRow.Cells(c).Text = MyMath.Utilities.NumberToCurrentCultureFormat(valuesTable.AnswerRow.Cells(c).Value)
            If myAnswerRow.Cells(c).Text.Length > maxLength Then maxLength = myAnswerRow.Cells(c).Text.Length
        Next
        'diagonal down cell
        myDiagonalDownCell.Text = MyMath.Utilities.NumberToCurrentCultureFormat(valuesTable.AnswerDiagonalDown.Value)
        If myDiagonalDownCell.Text.Length > maxLength Then maxLength = myDiagonalDownCell.Text.Length
        'diagonal up cell
        myDiagonalUpCell.Text = MyMath.Utilities.NumberToCurrentCultureFormat(valuesTable.AnswerDiagonalUp.Value)
        If myDiagonalUpCell.Text.Length > maxLength Then maxLength = myDiagonalUpCell.Text.Length

        ' Totals of 1 or 2 characters keep the 2-character minimum. For example, a longest total
        ' formatted as "1250" gives 4.
        If maxLength > 2 Then m_maxTextLength = maxLength Else m_maxTextLength = 2

    End Sub

    ''' <summary>
    ''' Must run before SetLocationLeft and SetLocationTop, which place cells using m_cellWidth and
    ''' m_cellHeight. It must also run before Draw, which scales the font set here.
    ''' </summary>
    Public Sub Refresh(ByVal font As Font, ByVal color As Color, ByVal keyColor As Color)

        'get maximum cell width
        MyColor = color
        ' Measures a run of 9s m_maxTextLength long, plus 8 pixels of margin. For example, a
        ' length of 3 measures "999".
        Dim text As String = String.Empty
        For i As Integer = 0 To m_maxTextLength - 1
            text &= "9"
        Next
        m_cellWidth = StringUtilities.GetBufferedStringWidth(text, font) + 8 'based on width of column

        'get maximum cell height
        m_cellHeight = CInt(font.Height * 1.6)

        'set values table's dimension
        m_valuesWidth = myColumns.Count * m_cellWidth
        ' Cell height is 1.6 font heights, so a font height of 20 gives 32.
        m_valuesHeight = myRows.Count * m_cellHeight

        'set table's dimensions
        Height = m_valuesHeight + CInt(m_cellHeight * 1.25) + CInt(m_cellHeight * 1.25)
        ' Height is the grid plus 1.25 cells for the up-diagonal row above and 1.25 cells for the
        ' answer row below. The extra quarter cell is the gap used in SetLocationTop. For example,
        ' a cell height of 32 adds 40 + 40. Width adds a single 1.25-cell answer column.
        Width = m_valuesWidth + CInt(m_cellWidth * 1.25)

        'set column row dimensions
        For Each column As Column In myColumns
            ' Each column or row draws one line this long, spanning the whole grid.
            column.Height = myRows.Count * m_cellHeight
        Next
        'set row dimensions
        For Each row As Row In myRows
            row.Width = myColumns.Count * m_cellWidth
        Next
        'set main cell dimensions
        For Each cell As Cell In myCells
            ' Every cell, totals included, gets the same size so totals line up with the grid.
            cell.Width = m_cellWidth
            cell.Height = m_cellHeight
            cell.Refresh(font, color, keyColor)
        Next

        'set answer column dimensions
        myAnswerColumn.Height = myRows.Count * m_cellHeight
        For Each cell As Cell In myAnswerColumn.Cells
            cell.Width = m_cellWidth
            cell.Height = m_cellHeight
            cell.Refresh(font, color, keyColor)
        Next
        'set answer row dimensions
        myAnswerRow.Width = myColumns.Count * m_cellWidth
        For Each cell As Cell In myAnswerRow.Cells
            cell.Width = m_cellWidth
            cell.Height = m_cellHeight
            cell.Refresh(font, color, keyColor)
        Next
        'set answer diagonal down cell value
        myDiagonalDownCell.Width = m_cellWidth
        myDiagonalDownCell.Height = m_cellHeight
        myDiagonalDownCell.Refresh(font, color, keyColor)
        'set answer diagonal up cell value
        myDiagonalUpCell.Width = m_cellWidth
        myDiagonalUpCell.Height = m_cellHeight
        myDiagonalUpCell.Refresh(font, color, keyColor)

    End Sub

    ''' <summary>
    ''' Changes only the answer colour. Layout and the main colour are left as they are.
    ''' </summary>
    Public Sub RefreshKeyColor(ByVal keyColor As Color)

        'set main cell values
        For Each cell As Cell In myCells
            cell.RefreshKeyColor(keyColor)
        Next
        'set answer column values
        For Each cell As Cell In myAnswerColumn.Cells
            cell.RefreshKeyColor(keyColor)
        Next
        'set answer row values
        For Each cell As Cell In myAnswerRow.Cells
            cell.RefreshKeyColor(keyColor)
        Next
        'set answer diagonal down cell value
        myDiagonalDownCell.RefreshKeyColor(keyColor)
        'set answer diagonal up cell value
        myDiagonalUpCell.RefreshKeyColor(keyColor)

    End Sub

    ''' <summary>
    ''' Lays everything out from the given left plus a 4-pixel inset.
    ''' </summary>
    Public Sub SetLocationLeft(ByVal left As Integer)

        'set table
        Me.Left = left + 4

        'set rows
        Dim columnLeft As Integer = Me.Left
        ' Every row line starts at the grid's left edge.
        For Each row As Row In myRows
            row.SetLocationLeft(columnLeft)
        Next
        'set columns
        For Each column As Column In myColumns
            column.SetLocationLeft(columnLeft)
            columnLeft += m_cellWidth
        Next
        'set answer column
        For Each cell As Cell In myAnswerColumn.Cells
            ' columnLeft is now the grid's right edge. The answer column and both diagonal cells
            ' sit a quarter cell to its right.
            cell.SetLocationLeft(columnLeft + CInt(m_cellWidth * 0.25))
        Next
        'set answer column's diagonal down
        myDiagonalDownCell.SetLocationLeft(columnLeft + CInt(m_cellWidth * 0.25))
        'set answer column's diagonal up
        myDiagonalUpCell.SetLocationLeft(columnLeft + CInt(m_cellWidth * 0.25))

        'set answer row
        columnLeft = Me.Left
        ' Answer row cells line up under the grid columns.
        For Each cell As Cell In myAnswerRow.Cells
            cell.SetLocationLeft(columnLeft)
            columnLeft += m_cellWidth
        Next

        'set cells
        For Each cell As Cell In myCells
            ' Copies the column Left values set in the loop above, so this loop must stay last.
            cell.SetLocationLeft(myColumns(cell.ColumnIndex).Left)
        Next

    End Sub

    Public Sub SetLocationTop(ByVal top As Integer)

        'set members
        Me.Top = top
        ' The grid starts one and a quarter cells below Top, leaving room for the up-diagonal
        ' cell. For example, Top 100 and cell height 32 give 100 + 32 + 8 = 140.
        m_valuesTop = Me.Top + (m_cellHeight + CInt(m_cellHeight * 0.25))

        'setting up cell diagonal's location here's easier
        myDiagonalUpCell.SetLocationTop(Me.Top)

        'set answer column cells
        Dim rowTop As Integer = m_valuesTop
        For Each cell As Cell In myAnswerColumn.Cells
            cell.SetLocationTop(rowTop)
            rowTop += m_cellHeight
        Next

        'set column row cells
        rowTop = m_valuesTop
        ' Every column line starts at the grid top. rowTop is not advanced here.
        For Each column As Column In myColumns
            column.SetLocationTop(rowTop)
        Next
        'set rows
        For Each row As Row In myRows
            row.SetLocationTop(rowTop)
            rowTop += m_cellHeight
        Next

        'set answer row
        For Each cell As Cell In myAnswerRow.Cells
            ' rowTop is now the grid's bottom edge. The answer row and the down-diagonal cell sit
            ' a quarter cell below it.
            cell.SetLocationTop(rowTop + CInt(m_cellHeight * 0.25))
        Next

        'set answer column's diagonal down
        myDiagonalDownCell.SetLocationTop(rowTop + CInt(m_cellHeight * 0.25))

        For Each cell As Cell In myCells
            ' Copies the row Top values set above, so this loop must stay last.
            cell.SetLocationTop(myRows(cell.RowIndex).Top)
        Next

    End Sub

    ''' <summary>
    ''' Shifts everything by a delta without re-measuring, keeping the spacing set by
    ''' SetLocationLeft.
    ''' </summary>
    Public Sub AdjustLocationLeft(ByVal leftAdjustment As Integer)

        'adjust table
        Left += leftAdjustment

        'adjust rows
        For Each row As Row In myRows
            row.AdjustLocationLeft(leftAdjustment)
        Next
        'adjust columns
        For Each column As Column In myColumns
            column.AdjustLocationLeft(leftAdjustment)
        Next

        'adjust main cells
        For Each cell As Cell In myCells
            cell.AdjustLocationLeft(leftAdjustment)
        Next
        'adjust answer row
        For Each cell As Cell In myAnswerRow.Cells
            cell.AdjustLocationLeft(leftAdjustment)
        Next

        'adjust answer column
        For Each cell As Cell In myAnswerColumn.Cells
            cell.AdjustLocationLeft(leftAdjustment)
        Next
        'set answer column's diagonal down
        myDiagonalDownCell.AdjustLocationLeft(leftAdjustment)
        'set answer column's diagonal up
        myDiagonalUpCell.AdjustLocationLeft(leftAdjustment)

    End Sub

    Public Sub AdjustLocationTop(ByVal topAdjustment As Integer)

        Top += topAdjustment
        ' DrawBorder reads m_valuesTop, so it has to move with Top.
        m_valuesTop += topAdjustment

        'adjust rows
        For Each row As Row In myRows
            row.AdjustLocationTop(topAdjustment)
        Next
        'adjust columns
        For Each column As Column In myColumns
            column.AdjustLocationTop(topAdjustment)
        Next

        'adjust main cells
        For Each cell As Cell In myCells
            cell.AdjustLocationTop(topAdjustment)
        Next
        'adjust answer row
        For Each cell As Cell In myAnswerRow.Cells
            cell.AdjustLocationTop(topAdjustment)
        Next

        'adjust answer column
        For Each cell As Cell In myAnswerColumn.Cells
            cell.AdjustLocationTop(topAdjustment)
        Next
        'adjust answer column's diagonal down
        myDiagonalDownCell.AdjustLocationTop(topAdjustment)
        'adjust answer column's diagonal up
        myDiagonalUpCell.AdjustLocationTop(topAdjustment)

    End Sub

    ''' <summary>
    ''' The answer colour is left as it is, and grid lines stay black.
    ''' </summary>
    Public Sub ApplyFontColorChange(ByVal newColor As Color)

        MyColor = newColor

        'main cells
        For Each cell As Cell In myCells
            cell.Color = newColor
        Next
        'main answer row
        For Each cell As Cell In myAnswerRow.Cells
            cell.Color = newColor
        Next
        'main answer column
        For Each cell As Cell In myAnswerColumn.Cells
            cell.Color = newColor
        Next
        'main answer column's diagonal down
        myDiagonalDownCell.Color = newColor
        'main answer column's diagonal up
        myDiagonalUpCell.Color = newColor

    End Sub

    ''' <summary>
    ''' Needs Refresh and both SetLocation calls first, and at least one row and one column, because
    ''' Cells(0) of the answer row and answer column is used.
    ''' </summary>
    Public Sub Draw(ByVal graphics As Graphics, ByVal offsetLeft As Integer, ByVal offsetTop As Integer, ByVal zoom As Single, _
                    ByVal myStringFormat As StringFormat, ByVal drawKey As Boolean)

        'draw cells
        For Each cell As Cell In myCells
            cell.Draw(graphics, offsetLeft, offsetTop, zoom, myStringFormat, drawKey)
        Next

        'draw columns
        For Each column As Column In myColumns
            ' Columns draw only their left edge and rows only their top edge. DrawBorder adds the
            ' grid's right and bottom edges at the end.
            column.Draw(graphics, offsetLeft, offsetTop, zoom)
        Next
        'draw rows
        For Each row As Row In myRows
            row.Draw(graphics, offsetLeft, offsetTop, zoom)
        Next

        'draw answer row cells
        myAnswerRow.Cells(0).DrawBorderLeft(graphics, offsetLeft, offsetTop, zoom)
        ' Each answer row cell draws its top, right and bottom borders, because each right edge is
        ' the next cell's left edge. The first cell's left edge is drawn once, just above.
        For Each cell As Cell In myAnswerRow.Cells
            cell.Draw(graphics, offsetLeft, offsetTop, zoom, myStringFormat, drawKey)
            cell.DrawBorderTop(graphics, offsetLeft, offsetTop, zoom)
            cell.DrawBorderRight(graphics, offsetLeft, offsetTop, zoom)
            cell.DrawBorderBottom(graphics, offsetLeft, offsetTop, zoom)
        Next

        'draw answer column cells
        myAnswerColumn.Cells(0).DrawBorderTop(graphics, offsetLeft, offsetTop, zoom)
        For Each cell As Cell In myAnswerColumn.Cells
            cell.Draw(graphics, offsetLeft, offsetTop, zoom, myStringFormat, drawKey)
            cell.DrawBorderLeft(graphics, offsetLeft, offsetTop, zoom)
            cell.DrawBorderBottom(graphics, offsetLeft, offsetTop, zoom)
            cell.DrawBorderRight(graphics, offsetLeft, offsetTop, zoom)
        Next

        'draw diagonal values and borders
        'cross division down
        myDiagonalDownCell.Draw(graphics, offsetLeft, offsetTop, zoom, myStringFormat, drawKey)
        myDiagonalDownCell.DrawBorderLeft(graphics, offsetLeft, offsetTop, zoom)
        myDiagonalDownCell.DrawBorderBottom(graphics, offsetLeft, offsetTop, zoom)
        myDiagonalDownCell.DrawBorderRight(graphics, offsetLeft, offsetTop, zoom)
        myDiagonalDownCell.DrawBorderTop(graphics, offsetLeft, offsetTop, zoom)
        'cross division up
        myDiagonalUpCell.Draw(graphics, offsetLeft, offsetTop, zoom, myStringFormat, drawKey)
        myDiagonalUpCell.DrawBorderLeft(graphics, offsetLeft, offsetTop, zoom)
        myDiagonalUpCell.DrawBorderBottom(graphics, offsetLeft, offsetTop, zoom)
        myDiagonalUpCell.DrawBorderRight(graphics, offsetLeft, offsetTop, zoom)
        myDiagonalUpCell.DrawBorderTop(graphics, offsetLeft, offsetTop, zoom)

        'draw main values borders = optional
        DrawBorder(graphics, offsetLeft, offsetTop, zoom)

    End Sub

    ''' <summary>
    ''' Draws the grid's right and bottom edges in black. Coordinates are scaled by zoom and then
    ''' the offset is subtracted. For example, Left 100, zoom 2 and offsetLeft 50 give x = 150.
    ''' </summary>
    Public Sub DrawBorder(ByVal graphics As Graphics, ByVal offsetLeft As Integer, ByVal offsetTop As Integer, ByVal zoom As Single)

        If graphics Is Nothing Then Throw New ArgumentNullException("graphics")

        Dim thickness As Single = 1.0F * zoom
        Dim pen As New Pen(Color.Black, thickness)
        Dim x1 As Single
        Dim x2 As Single
        Dim y1 As Single
        Dim y2 As Single

        'right
        x1 = (Me.Left + m_valuesWidth) * zoom - offsetLeft
        x2 = ((Me.Left + m_valuesWidth) * zoom) - offsetLeft
        y1 = (m_valuesTop * zoom) - offsetTop
        y2 = ((m_valuesTop + m_valuesHeight) * zoom) - offsetTop
        graphics.DrawLine(pen, x1, y1, x2, y2)

        'bottom
        x1 = Me.Left * zoom - offsetLeft
        x2 = ((Me.Left + m_valuesWidth) * zoom) - offsetLeft
        y1 = ((m_valuesTop + m_valuesHeight) * zoom) - offsetTop
        y2 = ((m_valuesTop + m_valuesHeight) * zoom) - offsetTop
        graphics.DrawLine(pen, x1, y1, x2, y2)

        pen.Dispose()

    End Sub

#Region " IClonable.Clone (copy)"

    ''' <summary>
    ''' MemberwiseClone shares references, so each collection and each totals cell is replaced by a
    ''' clone. This keeps the copy's layout apart from the original's.
    ''' </summary>
    Public Function Clone() As Object Implements ICloneable.Clone

        Dim copy As AdditionBoxTable = DirectCast(Me.MemberwiseClone, AdditionBoxTable)

        'clone columns
        Dim columns As New MyCollections.TCollection(Of Column)
        For Each column As Column In Me.myColumns
            columns.Add(DirectCast(column.Clone, Column))
        Next
        copy.myColumns = columns

        'clone rows
        Dim rows As New MyCollections.TCollection(Of Row)
        For Each row As Row In Me.myRows
            rows.Add(DirectCast(row.Clone, Row))
        Next
        copy.myRows = rows

        'clone cells
        Dim cells As New MyCollections.TCollection(Of Cell)
        For Each cell As Cell In Me.myCells
            cells.Add(DirectCast(cell.Clone, Cell))
        Next
        copy.myCells = cells

        copy.myAnswerColumn = DirectCast(Me.myAnswerColumn.Clone, Column)
        copy.myAnswerRow = DirectCast(Me.myAnswerRow.Clone, Row)
        copy.myDiagonalDownCell = DirectCast(Me.myDiagonalDownCell.Clone, Cell)
        copy.myDiagonalUpCell = DirectCast(Me.myDiagonalUpCell.Clone, Cell)

        Return copy

    End Function

#End Region

#Region " IDisposable"

    Private disposedValue As Boolean = False    ' To detect redundant calls

    ' This code added by Visual Basic to correctly implement the disposable pattern.
    Protected Overridable Sub Dispose(ByVal disposing As Boolean)

        ' Disposes the collections and totals cells once. Later calls do nothing.
        If Not Me.disposedValue Then

            If disposing Then

                'Free other state (managed objects).
                Me.myColumns.Dispose()
                Me.myRows.Dispose()
                Me.myCells.Dispose()
                Me.myAnswerColumn.Dispose()
                Me.myAnswerRow.Dispose()
                myDiagonalDownCell.Dispose()
                myDiagonalUpCell.Dispose()

            End If

            ' Free your own state (unmanaged objects).
            ' Set large fields to null.
        End If
        Me.disposedValue = True

    End Sub

    ' This code added by Visual Basic to correctly implement the disposable pattern.
    Public Sub Dispose() Implements IDisposable.Dispose
        ' Do not change this code.  Put cleanup code in Dispose(ByVal disposing As Boolean) above.
        Dispose(True)
        GC.SuppressFinalize(Me)
    End Sub

#End Region

End Class
End Namespace
