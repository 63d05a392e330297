' Builds and paints a 10 by 10 grid that shows a fraction as shaded hundredths. Create turns the
' fraction into a count of shaded cells, fills rows of ten cells from the top left, and builds ten
' column objects that carry the vertical lines. Create only sizes the parts, so SetLocationLeft
' and SetLocationTop must run afterwards to give each row, column and cell its position, and the
' Adjust methods then shift every part by the same amount. Draw maps model coordinates to the
' screen as value times zoom minus offset, then draws the grid edges, each row with its shaded
' cells, and each column line. Clone copies rows, cells and columns so a copy can be moved or
' recolored on its own.
Imports System.Drawing

Namespace Fractions
    Public Class FractionGrid

        Implements ICloneable, IDisposable

        ''' <summary>
        ''' Ten rows from top to bottom after Create; each row owns its cells, and the cells hold
        ''' the shading state.
        ''' </summary>
        Private Rows As New MyCollections.TCollection(Of Row)
        ''' <summary>
        ''' Ten column objects; each draws only one vertical line at its own Left, and together they
        ''' give the left edge and the inner vertical lines.
        ''' </summary>
        Private Columns As New MyCollections.TCollection(Of Column)

        Public Property Width As Integer
        Public Property Height As Integer
        ''' <summary>
        ''' Setting Left or Top directly moves only the outer border drawn by Draw; use
        ''' SetLocationLeft, SetLocationTop or the Adjust methods so rows, columns and cells follow.
        ''' </summary>
        Public Property Left As Integer
        Public Property Top As Integer
        Public Property Color As Color = Drawing.Color.White
        Public Property LineWidth As Integer = 1
        Public Property LineColor As Color = Drawing.Color.Black

        ''' <summary>
        ''' Clears and rebuilds both collections, so a second call replaces the previous layout. The
        ''' new parts keep Left and Top at zero until SetLocationLeft and SetLocationTop are called.
        ''' </summary>
        Public Sub Create(ByVal fraction As Fraction, ByVal isKey As Boolean, ByVal shadingColor As Color, ByVal keyColor As Color, ByVal cellSize As Single)
            Dim leftOffset As Integer = 100
            Dim topOffset As Integer = 10
            Dim lineWidth As Integer = 1
            ' The Single product is converted to Integer by rounding to nearest, with halves going
            ' to even. cellSize 10 gives 12, and cellSize 10.5 gives 12.6, which rounds to 13, so
            ' Width becomes 130.
            Dim cellWidth As Integer = cellSize * 1.2
            Dim cellHeight As Integer = cellSize * 1.2
            Width = cellWidth * 10
            Height = cellHeight * 10
            'create the columns
            Dim newColumn As Column
            Dim currentLeft As Integer = cellWidth
            Dim currentTop As Integer = Height
            Columns.Clear()
            For i = 0 To 9
                ' Column's constructor takes width and then height, so each column is one cell
                ' wide and spans the full grid height.
                newColumn = New Column(currentLeft, currentTop)
                Columns.Add(newColumn)
            Next
            'create the rows
            Rows.Clear()
            currentLeft = Width
            currentTop = cellHeight
            Dim newRow As Row
            ' This is the number of shaded hundredths, found with integer division. For 3/4 it is
            ' 3 * (100 \ 4) = 75, and for 1/3 it is 1 * 33 = 33, so denominators that do not
            ' divide 100 are truncated. A zero denominator throws DivideByZeroException.
            Dim currentNumber As Integer = fraction.Numerator * (100 \ fraction.Denominator)
            Dim shadedCells As Integer
            For i = 0 To 9
                ' Each row takes at most ten of the remaining cells, so shading fills whole rows
                ' from the top and any remainder goes into one partial row. For 75 the rows get 10
                ' seven times, then 5, then 0 twice. Any amount above 100 is not shown.
                If currentNumber > 9 Then
                    shadedCells = 10
                Else
                    shadedCells = currentNumber
                End If
                currentNumber -= shadedCells
                ' Row's constructor takes width and then height, so each row spans the grid width
                ' and is one cell tall.
                newRow = New Row(currentLeft, currentTop, 10, shadedCells, isKey, shadingColor, keyColor)
                Rows.Add(newRow)
            Next
        End Sub

        ''' <summary>
        ''' Every row shares the grid's left edge and lays its own cells out rightwards from it.
        ''' Columns are placed one column width apart, starting at the grid's left edge.
        ''' </summary>
        Public Sub SetLocationLeft(ByVal left As Integer)
            Me.Left = left
            For Each row In Rows
                row.SetLocationLeft(left)
            Next
            Dim currentLeft As Integer = left
            For Each column In Columns
                column.SetLocationLeft(currentLeft)
                currentLeft += column.Width
            Next
        End Sub

        ''' <summary>
        ''' Rows are stacked downward by row height. Every column starts at the grid's top, so its
        ''' line spans the whole grid height.
        ''' </summary>
        Public Sub SetLocationTop(ByVal top As Integer)
            Me.Top = top
            Dim currentTop As Integer = top
            For Each row In Rows
                row.SetLocationTop(currentTop)
                currentTop += row.Height
            Next
            For Each column In Columns
                column.SetLocationTop(top)
            Next
        End Sub

        ''' <summary>
        ''' Shifts by a delta instead of recomputing the layout, so the spacing set by
        ''' SetLocationLeft is kept while the grid and all its parts move together.
        ''' </summary>
        Public Sub AdjustLocationLeft(ByVal leftAdjustment As Integer)
            Left += leftAdjustment
            For Each row In Rows
                row.AdjustLocationLeft(leftAdjustment)
            Next
            For Each column In Columns
                column.AdjustLocationLeft(leftAdjustment)
            Next
        End Sub

        ''' <summary>
        ''' Same as AdjustLocationLeft, but vertical; the border, rows, cells and columns all move
        ''' by the same amount.
        ''' </summary>
        Public Sub AdjustLocationTop(ByVal topAdjustment As Integer)
            Top += topAdjustment
            For Each row In Rows
                row.AdjustLocationTop(topAdjustment)
            Next
            For Each column In Columns
                column.AdjustLocationTop(topAdjustment)
            Next
        End Sub

        ''' <summary>
        ''' Sets the key color on every cell, shaded or not. The color only shows on cells that were
        ''' created as key cells, and only when Draw is called with drawKey True.
        ''' </summary>
        Public Sub SetKeyColor(ByVal keyColor As Color)
            For Each row In Rows
                row.SetKeyColor(keyColor)
            Next
        End Sub

        ''' <summary>
        ''' The pen width is multiplied by zoom so lines keep their thickness relative to the cells.
        ''' </summary>
        Public Sub Draw(ByVal myGraphics As Graphics, ByVal leftOffset As Integer, ByVal topOffset As Integer, ByVal zoom As Single, ByVal drawKey As Boolean)
            Dim linePen As New Pen(LineColor, LineWidth * zoom)
            Dim gridX1, gridX2, gridY1, gridY2 As Single
            'draw border
            gridX1 = Left * zoom - leftOffset
            gridX2 = (Left + Width) * zoom - leftOffset
            gridY1 = (Top + Height) * zoom - topOffset
            gridY2 = (Top + Height) * zoom - topOffset
            myGraphics.DrawLine(linePen, gridX1, gridY1, gridX2, gridY2)
            gridX1 = (Left + Width) * zoom - leftOffset
            gridX2 = (Left + Width) * zoom - leftOffset
            gridY1 = (Top) * zoom - topOffset
            gridY2 = (Top + Height) * zoom - topOffset
            myGraphics.DrawLine(linePen, gridX1, gridY1, gridX2, gridY2)
            linePen.Dispose()
            ' Columns are drawn after rows, so the vertical lines lie over the cell fills.
            For Each row In Rows
                row.Draw(myGraphics, leftOffset, topOffset, zoom, drawKey)
            Next
            For Each column In Columns
                column.Draw(myGraphics, leftOffset, topOffset, zoom, drawKey)
            Next
        End Sub

        ''' <summary>
        ''' A vertical grid line. Only Left, Top and Height affect drawing; Width is the spacing
        ''' FractionGrid.SetLocationLeft uses to place the next column.
        ''' </summary>
        Public Class Column

            Implements ICloneable, IDisposable

            Public Property Width As Integer
            Public Property Height As Integer
            Public Property Left As Integer
            Public Property Top As Integer
            Public Property LineWidth As Integer = 1
            Public Property LineColor As Color = Drawing.Color.Black

            Public Sub New(ByVal width As Integer, ByVal height As Integer)
                Me.Width = width
                Me.Height = height
            End Sub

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
            ''' Draws one vertical line at Left, from Top down to Top + Height, scaled and offset
            ''' the same way as the grid.
            ''' </summary>
            Public Sub Draw(ByVal myGraphics As Graphics, ByVal leftOffset As Integer, ByVal topOffset As Integer, ByVal zoom As Single, ByVal drawKey As Boolean)
                Dim linePen As New Pen(LineColor, LineWidth * zoom)
                Dim gridX1, gridX2, gridY1, gridY2 As Single
                'draw border
                gridX1 = Left * zoom - leftOffset
                gridX2 = Left * zoom - leftOffset
                gridY1 = Top * zoom - topOffset
                gridY2 = (Top + Height) * zoom - topOffset
                myGraphics.DrawLine(linePen, gridX1, gridY1, gridX2, gridY2)
                linePen.Dispose()
            End Sub

#Region " Clone "

            ''' <summary>
            ''' A memberwise copy is enough here because every field is a value type.
            ''' </summary>
            Public Function Clone() As Object Implements System.ICloneable.Clone
                Dim newColumn As Column
                newColumn = MemberwiseClone()
                Return newColumn
            End Function

#End Region

#Region " IDisposable "

            ' IDisposable
            Protected Overridable Overloads Sub Dispose(ByVal disposing As Boolean)
                ' There is nothing to release, so the method only marks the object as disposed.
                If Not Me.disposedValue Then
                    If disposing Then
                    End If
                End If
                Me.disposedValue = True
            End Sub

#Region " IDisposable Support "
            Private disposedValue As Boolean    ' To detect redundant calls

            ' This code added by Visual Basic to correctly implement the disposable pattern.
            Public Overloads Sub Dispose() Implements IDisposable.Dispose
                ' Do not change this code.  Put cleanup code in Dispose(ByVal disposing As Boolean) above.
                Dispose(True)
                GC.SuppressFinalize(Me)
            End Sub

#End Region

#End Region

        End Class

        ''' <summary>
        ''' A horizontal strip of cells that draws its own top edge and then its shaded cells.
        ''' </summary>
        Private Class Row

            Implements ICloneable, IDisposable

            Public Property Width As Integer
            Public Property Height As Integer
            Public Property Left As Integer
            Public Property Top As Integer
            Public Property Cells As New MyCollections.TCollection(Of Cell)
            Public Property LineWidth As Integer = 1
            Public Property LineColor As Color = Drawing.Color.Black

            ''' <summary>
            ''' The first numberOfShadedCells cells are shaded, so shading fills from the left. A
            ''' count above numberOfCells shades every cell, and a count of zero or less shades
            ''' none. Each cell gets width Width \ numberOfCells and the row's height; its position
            ''' is set later by SetLocationLeft and SetLocationTop.
            ''' </summary>
            Public Sub New(ByVal width As Integer, ByVal height As Integer, ByVal numberOfCells As Integer, ByVal numberOfShadedCells As Integer, ByVal isKey As Boolean, ByVal shadingColor As Color, ByVal keyColor As Color)
                Me.Width = width
                Me.Height = height
                Dim newCell As Cell
                'create all cells
                Dim currentLeft As Integer = Width \ numberOfCells
                Dim currentTop As Integer = Height
                Dim cellShadedCount As Integer
                For i As Integer = 0 To numberOfCells - 1
                    newCell = New Cell(currentLeft, currentTop, shadingColor, keyColor)
                    If cellShadedCount < numberOfShadedCells Then
                        newCell.Shaded = True
                        ' IsKey is set only here, so only shaded cells can be key cells.
                        newCell.IsKey = isKey
                        cellShadedCount += 1
                    End If
                    Cells.Add(newCell)
                Next
            End Sub

            Public Sub SetLocationLeft(ByVal left As Integer)
                Me.Left = left
                Dim currentLeft As Integer = left
                ' Cells are placed edge to edge. With a row at 100 and 12-wide cells, the cells
                ' start at 100, 112, 124 and so on.
                For Each cell In Cells
                    cell.SetLocationLeft(currentLeft)
                    currentLeft += cell.Width
                Next
            End Sub

            Public Sub SetLocationTop(ByVal top As Integer)
                Me.Top = top
                For Each cell In Cells
                    cell.SetLocationTop(top)
                Next
            End Sub

            Public Sub AdjustLocationLeft(ByVal leftAdjustment As Integer)
                Left += leftAdjustment
                For Each cell In Cells
                    cell.AdjustLocationLeft(leftAdjustment)
                Next
            End Sub

            Public Sub AdjustLocationTop(ByVal topAdjustment As Integer)
                Top += topAdjustment
                For Each cell In Cells
                    cell.AdjustLocationTop(topAdjustment)
                Next
            End Sub

            Public Sub SetKeyColor(ByVal keyColor As Color)
                For Each cell In Cells
                    cell.KeyColor = keyColor
                Next
            End Sub

            ''' <summary>
            ''' The top edge is drawn first. Unshaded cells are skipped, so only shaded cells paint
            ''' anything over the background.
            ''' </summary>
            Public Sub Draw(ByVal myGraphics As Graphics, ByVal leftOffset As Integer, ByVal topOffset As Integer, ByVal zoom As Single, ByVal drawKey As Boolean)
                Dim linePen As New Pen(LineColor, LineWidth * zoom)
                Dim gridX1, gridX2, gridY1, gridY2 As Single
                'draw border
                gridX1 = Left * zoom - leftOffset
                gridX2 = (Left + Width) * zoom - leftOffset
                gridY1 = Top * zoom - topOffset
                gridY2 = Top * zoom - topOffset
                myGraphics.DrawLine(linePen, gridX1, gridY1, gridX2, gridY2)
                linePen.Dispose()
                For Each cell In Cells
                    If cell.Shaded Then
                        cell.Draw(myGraphics, leftOffset, topOffset, zoom, drawKey)
                    End If
                Next
            End Sub

#Region " Clone "

            Public Function Clone() As Object Implements System.ICloneable.Clone
                Dim newRow As Row
                ' MemberwiseClone is shallow, so the Cells collection is replaced with one holding
                ' clones of this row's cells.
                newRow = MemberwiseClone()
                newRow.Cells = New MyCollections.TCollection(Of Cell)
                For Each cell In Cells
                    newRow.Cells.Add(cell.Clone)
                Next
                Return newRow
            End Function

#End Region

#Region " IDisposable "

            ' IDisposable
            Protected Overridable Overloads Sub Dispose(ByVal disposing As Boolean)
                If Not Me.disposedValue Then
                    If disposing Then
                        If Cells IsNot Nothing Then
                            Cells.Dispose()
                        End If
                    End If
                End If
                Me.disposedValue = True
            End Sub

#Region " IDisposable Support "
            Private disposedValue As Boolean    ' To detect redundant calls

            ' This code added by Visual Basic to correctly implement the disposable pattern.
            Public Overloads Sub Dispose() Implements IDisposable.Dispose
                ' Do not change this code.  Put cleanup code in Dispose(ByVal disposing As Boolean) above.
                Dispose(True)
                GC.SuppressFinalize(Me)
            End Sub

#End Region

#End Region

        End Class

        ''' <summary>
        ''' One hundredth of the grid, holding whether it is shaded and whether it belongs to the
        ''' key.
        ''' </summary>
        Private Class Cell

            Implements ICloneable, IDisposable

            Public Property Width As Integer
            Public Property Height As Integer
            Public Property Left As Integer
            Public Property Top As Integer
            Public Property ShadingColor As Color = Drawing.Color.CornflowerBlue
            Public Property KeyColor As Color = Drawing.Color.Red
            Public Property Shaded As Boolean
            Public Property IsKey As Boolean

            Public Sub New(ByVal width As Integer, ByVal height As Integer, ByVal shadingColor As Color, ByVal keyColor As Color)
                Me.Width = width
                Me.Height = height
                Me.ShadingColor = shadingColor
                Me.KeyColor = keyColor
            End Sub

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

            Public Sub Draw(ByVal myGraphics As Graphics, ByVal leftOffset As Integer, ByVal topOffset As Integer, ByVal zoom As Single, ByVal drawKey As Boolean)
                ' When drawKey is False, key cells are not drawn at all. When drawKey is True they
                ' are filled with KeyColor, and every other cell passed in is filled with
                ' ShadingColor.
                If IsKey AndAlso drawKey = False Then
                    Exit Sub
                End If
                Dim myBrush As SolidBrush
                If drawKey And IsKey Then
                    myBrush = New SolidBrush(KeyColor)
                Else
                    myBrush = New SolidBrush(ShadingColor)
                End If
                Dim cellX1, cellY1, cellWidth, cellHeight As Single
                ' Position is the model value times zoom minus the offset, and size is scaled by
                ' zoom only. For example, Left 24, zoom 2 and leftOffset 10 give x = 38.
                cellX1 = Left * zoom - leftOffset
                cellY1 = Top * zoom - topOffset
                cellWidth = Width * zoom
                cellHeight = Height * zoom
                myGraphics.FillRectangle(myBrush, cellX1, cellY1, cellWidth, cellHeight)
                myBrush.Dispose()
            End Sub

#Region " Clone "

            ''' <summary>
            ''' Every field is a value type, so the memberwise copy shares nothing with the
            ''' original.
            ''' </summary>
            Public Function Clone() As Object Implements System.ICloneable.Clone
                Dim newCell As Cell
                newCell = MemberwiseClone()
                Return newCell
            End Function

#End Region

#Region " IDisposable "

            ' IDisposable
            Protected Overridable Overloads Sub Dispose(ByVal disposing As Boolean)
                If Not Me.disposedValue Then
                    If disposing Then
                    End If
                End If
                Me.disposedValue = True
            End Sub

#Region " IDisposable Support "
            Private disposedValue As Boolean    ' To detect redundant calls

            ' This code added by Visual Basic to correctly implement the disposable pattern.
            Public Overloads Sub Dispose() Implements IDisposable.Dispose
                ' Do not change this code.  Put cleanup code in Dispose(ByVal disposing As Boolean) above.
                Dispose(True)
                GC.SuppressFinalize(Me)
            End Sub

#End Region

#End Region

        End Class

#Region " Clone "

        ''' <summary>
        ''' MemberwiseClone alone would leave the copy sharing the Rows and Columns collections with
        ''' the original. New collections of cloned rows and columns replace them, and Row.Clone in
        ''' turn copies its cells.
        ''' </summary>
        Public Function Clone() As Object Implements System.ICloneable.Clone
            Dim newFractionGrid As FractionGrid
            newFractionGrid = MemberwiseClone()
            Dim newRows As New MyCollections.TCollection(Of Row)
            For Each row In Rows
                newRows.Add(row.Clone)
            Next
            newFractionGrid.Rows = newRows
            Dim newColumns As New MyCollections.TCollection(Of Column)
            For Each column In Columns
                newColumns.Add(column.Clone)
            Next
            newFractionGrid.Columns = newColumns
            Return newFractionGrid
        End Function

#End Region

#Region " IDisposable "

        ' IDisposable
        Protected Overridable Overloads Sub Dispose(ByVal disposing As Boolean)
            ' Disposes the two collections on the first call only; the flag makes any later call
            ' do nothing.
            If Not Me.disposedValue Then
                If disposing Then
                    If Rows IsNot Nothing Then
                        Rows.Dispose()
                    End If
                    If Columns IsNot Nothing Then
                        Columns.Dispose()
                    End If
                End If
            End If
            Me.disposedValue = True
        End Sub

#Region " IDisposable Support "
        Private disposedValue As Boolean    ' To detect redundant calls

        ' This code added by Visual Basic to correctly implement the disposable pattern.
        Public Overloads Sub Dispose() Implements IDisposable.Dispose
            ' Do not change this code.  Put cleanup code in Dispose(ByVal disposing As Boolean) above.
            Dispose(True)
            GC.SuppressFinalize(Me)
        End Sub

#End Region

#End Region

    End Class

End Namespace
