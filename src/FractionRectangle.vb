' Builds and paints a fraction bar: Create splits a strip into one cell per unit of the
' denominator and shades the first numerator cells, holding the layout as one Row of Cells plus
' one Column per cell for the vertical dividers. Positions are stored in unscaled units, and the
' SetLocation and AdjustLocation methods push the rectangle's Left and Top down into every row,
' cell and column. They must run after Create, because Create leaves all children at zero. Draw
' then paints the outer bottom and right edges, each row's top edge and shaded cells, and each
' column's left edge, scaling by zoom and subtracting offsets. Clone copies the whole tree so a
' copy can be moved or recolored on its own.
Option Strict On
Imports System.Drawing

Public Class FractionRectangle
    Implements ICloneable, IDisposable

    ''' <summary>
    ''' Each Create call clears and refills both collections; Clone replaces them on the copy and
    ''' Dispose disposes them.
    ''' </summary>
    Private Rows As MyCollections.TCollection(Of Row) = New MyCollections.TCollection(Of Row)
    Private Columns As MyCollections.TCollection(Of Column) = New MyCollections.TCollection(Of Column)

    Public Property Width As Integer
    Public Property Height As Integer
    Public Property Left As Integer
    Public Property Top As Integer
    Public Property Color As Color = Color.White
    ''' <summary>
    ''' Affects only the bottom and right edges drawn here; rows and columns keep their own
    ''' LineWidth and LineColor, which default to 1 and black.
    ''' </summary>
    Public Property LineWidth As Integer = 1
    Public Property LineColor As Color = Color.Black

    ''' <summary>
    ''' Rebuilds the layout from the fraction. For 3/4 with cellSize 10, each cell is 12 by 22 and
    ''' the rectangle is 48 by 22. It gets four 12-wide columns and one 48-wide row whose four
    ''' 12-wide cells have the first three shaded. Children are not positioned here, so a
    ''' SetLocation call must follow.
    ''' </summary>
    Public Sub Create(ByVal fraction As Fractions.Fraction, ByVal asKey As Boolean, ByVal shadingColor As Color, ByVal cellSize As Single)

        Dim denominator As Integer = fraction.Denominator
        Dim numerator As Integer = fraction.Numerator
        ' CInt rounds to the nearest integer with ties going to even, so cellSize 10.5 gives 12.6,
        ' which becomes 13, and the 2.2 factor gives 23.1, which becomes 23.
        Dim cellWidth As Integer = CInt(cellSize * 1.2)
        Dim cellHeight As Integer = CInt(cellSize * 2.2)

        ' numberOfRows holds the count of cells across, one per denominator unit, and
        ' numberOfColumns holds the single strip; Width multiplies by the first and Height by the
        ' second.
        Dim numberOfRows As Integer = denominator
        Dim numberOfColumns As Integer = 1
        Width = cellWidth * numberOfRows
        Height = cellHeight * numberOfColumns

        Dim columnWidth As Integer = cellWidth
        Dim columnHeight As Integer = Height
        Columns.Clear()
        ' One Column per cell, each spanning the full height, supplies the vertical divider at
        ' that cell's left.
        For i = 0 To numberOfRows - 1
            Dim column As Column = New Column(columnWidth, columnHeight)
            Columns.Add(column)
        Next

        Dim rowWidth As Integer = Width
        Dim rowHeight As Integer = cellHeight
        Rows.Clear()
        ' Runs once, since numberOfColumns is 1. Passing Width, an exact multiple of cellWidth,
        ' lets Row divide it back into equal cells with no remainder. A zero denominator gives
        ' Width 0 and no columns, and then Row's integer division by zero throws.
        For i = 0 To numberOfColumns - 1
            Dim row As Row = New Row(rowWidth, rowHeight, denominator, numerator, asKey, shadingColor)
            Rows.Add(row)
        Next

    End Sub

    ''' <summary>
    ''' Every row starts at the same left, while columns are laid out left to right by accumulating
    ''' widths, so column i lands at left + i*cellWidth, matching the left edge of cell i.
    ''' </summary>
    Public Sub SetLocationLeft(ByVal left As Integer)
        Me.Left = left
        For Each row As Row In Rows
            row.SetLocationLeft(left)
        Next
        Dim currentLeft As Integer = left
        For Each column As Column In Columns
            column.SetLocationLeft(currentLeft)
            currentLeft += column.Width
        Next
    End Sub

    ''' <summary>
    ''' Rows are stacked downward by their heights, and Create makes only one, while every column
    ''' starts at the same top.
    ''' </summary>
    Public Sub SetLocationTop(ByVal top As Integer)
        Me.Top = top
        Dim currentTop As Integer = top
        For Each row As Row In Rows
            row.SetLocationTop(currentTop)
            currentTop += row.Height
        Next
        For Each column As Column In Columns
            column.SetLocationTop(top)
        Next
    End Sub

    ''' <summary>
    ''' Shifts the rectangle and all children by the same amount without recomputing the layout, so
    ''' relative positions set earlier are kept.
    ''' </summary>
    Public Sub AdjustLocationLeft(ByVal leftAdjustment As Integer)
        Me.Left += leftAdjustment
        For Each row As Row In Rows
            row.AdjustLocationLeft(leftAdjustment)
        Next
        For Each column As Column In Columns
            column.AdjustLocationLeft(leftAdjustment)
        Next
    End Sub

    Public Sub AdjustLocationTop(ByVal topAdjustment As Integer)
        Me.Top += topAdjustment
        For Each row As Row In Rows
            row.AdjustLocationTop(topAdjustment)
        Next
        For Each column As Column In Columns
            column.AdjustLocationTop(topAdjustment)
        Next
    End Sub

    ''' <summary>
    ''' Sets the shading color of every cell in every row, whether shaded, key or neither; only
    ''' shaded cells are ever painted.
    ''' </summary>
    Public Sub SetKeyColor(ByVal keyColor As Color)
        For Each row As Row In Rows
            row.SetKeyColor(keyColor)
        Next
    End Sub

    ''' <summary>
    ''' Screen coordinates are world units times zoom minus the offset, so offsets are in scaled
    ''' pixels: Left 10, zoom 2 and leftOffset 5 give x 15. The rectangle draws only its bottom and
    ''' right edges, since the top edge comes from the row and the left edge from the first column.
    ''' Columns are drawn after all row content, so dividers appear over shading.
    ''' </summary>
    Public Sub Draw(ByVal myGraphics As Graphics, ByVal leftOffset As Integer, ByVal topOffset As Integer, ByVal zoom As Single, ByVal drawKey As Boolean)
        Dim w As Single = LineWidth * zoom
        ' The pen width scales with zoom so lines keep their proportion, and the pen is disposed
        ' before the children create their own pens.
        Dim thickPen As Pen = New Pen(LineColor, w)
        Dim x1, x2, y1, y2 As Single

        x1 = Left * zoom - leftOffset
        x2 = (Left + Width) * zoom - leftOffset
        y1 = (Top + Height) * zoom - topOffset
        y2 = (Top + Height) * zoom - topOffset
        myGraphics.DrawLine(thickPen, x1, y1, x2, y2)

        x1 = (Left + Width) * zoom - leftOffset
        x2 = (Left + Width) * zoom - leftOffset
        y1 = Top * zoom - topOffset
        y2 = (Top + Height) * zoom - topOffset
        myGraphics.DrawLine(thickPen, x1, y1, x2, y2)
        thickPen.Dispose()

        For Each row As Row In Rows
            row.Draw(myGraphics, leftOffset, topOffset, zoom, drawKey)
        Next

        For Each column As Column In Columns
            column.Draw(myGraphics, leftOffset, topOffset, zoom, drawKey)
        Next
    End Sub

    ''' <summary>
    ''' MemberwiseClone copies the scalar properties. Fresh collections of cloned rows and columns
    ''' then replace the shared references, so moving or recoloring the copy leaves this instance
    ''' untouched.
    ''' </summary>
    Public Function Clone() As Object Implements System.ICloneable.Clone
        Dim newFractionRectangle As FractionRectangle = CType(Me.MemberwiseClone, FractionRectangle)
        Dim newRowCollection As New MyCollections.TCollection(Of Row)
        For Each row As Row In Rows
            newRowCollection.Add(CType(row.Clone, Row))
        Next
        newFractionRectangle.Rows = newRowCollection
        Dim newColumnCollection As New MyCollections.TCollection(Of Column)
        For Each column As Column In Columns
            newColumnCollection.Add(CType(column.Clone, Column))
        Next
        newFractionRectangle.Columns = newColumnCollection
        Return newFractionRectangle
    End Function

#Region "IDisposable Support"

    Private disposedValue As Boolean ' To detect redundant calls

    ' IDisposable
    Protected Overridable Sub Dispose(ByVal disposing As Boolean)
        ' The two collections are disposed only on the first call made from Dispose().
        ' disposedValue is set on every path, so later calls do nothing.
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

    ' This code added by Visual Basic to correctly implement the disposable pattern.
    Public Sub Dispose() Implements IDisposable.Dispose
        ' Do not change this code.  Put cleanup code in Dispose(ByVal disposing As Boolean) above.
        Dispose(True)
        GC.SuppressFinalize(Me)
    End Sub
#End Region

#Region "Column Class"
    ''' <summary>
    ''' A vertical divider: it holds only a position and size and draws a single line down its left
    ''' side.
    ''' </summary>
    Private Class Column
        Implements ICloneable, IDisposable

        Public Sub New(ByVal width As Integer, ByVal height As Integer)
            Me.Width = width
            Me.Height = height
        End Sub

        Public Property Width As Integer
        Public Property Height As Integer
        Public Property Left As Integer
        Public Property Top As Integer
        Public Property LineWidth As Integer = 1
        Public Property LineColor As Color = Color.Black

        Public Sub SetLocationLeft(ByVal left As Integer)
            Me.Left = left
        End Sub

        Public Sub SetLocationTop(ByVal top As Integer)
            Me.Top = top
        End Sub

        Public Sub AdjustLocationLeft(ByVal leftAdjustment As Integer)
            Me.Left += leftAdjustment
        End Sub

        Public Sub AdjustLocationTop(ByVal topAdjustment As Integer)
            Me.Top += topAdjustment
        End Sub

        ''' <summary>
        ''' Draws from Top to Top+Height at the left x, scaled and offset the same way as the
        ''' parent.
        ''' </summary>
        Public Sub Draw(ByVal myGraphics As Graphics, ByVal leftOffset As Integer, ByVal topOffset As Integer, ByVal zoom As Single, ByVal drawKey As Boolean)

            Dim w As Single = LineWidth * zoom
            Dim thickPen As Pen = New Pen(LineColor, w)
            Dim x1, x2, y1, y2 As Single

            x1 = Left * zoom - leftOffset
            x2 = Left * zoom - leftOffset
            y1 = Top * zoom - topOffset
            y2 = (Top + Height) * zoom - topOffset
            myGraphics.DrawLine(thickPen, x1, y1, x2, y2)
            thickPen.Dispose()
        End Sub

        ''' <summary>
        ''' All fields are value types, including Color, so a memberwise copy is independent of the
        ''' original.
        ''' </summary>
        Public Function Clone() As Object Implements System.ICloneable.Clone
            Return Me.MemberwiseClone()
        End Function

#Region "IDisposable Support"

        Private disposedValue As Boolean ' To detect redundant calls

        ' IDisposable
        Protected Overridable Sub Dispose(ByVal disposing As Boolean)
            If Not Me.disposedValue Then
                If disposing Then
                End If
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
#End Region

#Region "Row Class"
    ''' <summary>
    ''' A horizontal strip of equal cells that draws its own top edge and fills only cells marked
    ''' Shaded.
    ''' </summary>
    Private Class Row
        Implements ICloneable, IDisposable

        ''' <summary>
        ''' Cells are created in order from left to right. The first numberOfShadedCells are shaded,
        ''' and also tagged as key when asKey is set. A numerator above the cell count shades every
        ''' cell; zero or a negative value shades none.
        ''' </summary>
        Public Sub New(ByVal width As Integer, ByVal height As Integer, ByVal numberOfCells As Integer, ByVal numberOfShadedCells As Integer, ByVal asKey As Boolean, ByVal shadingColor As Color)
            Me.Width = width
            Me.Height = height
            ' Integer division drops any remainder. Create passes a width that is an exact
            ' multiple of the count, so here the cells fill the row exactly.
            Dim cellWidth As Integer = Me.Width \ numberOfCells
            Dim cellHeight As Integer = Me.Height
            Cells.Clear()
            Dim currentShadedCell As Integer
            For i = 0 To numberOfCells - 1
                Dim cell As Cell = New Cell(cellWidth, cellHeight, shadingColor)
                If currentShadedCell < numberOfShadedCells Then
                    cell.Shaded = True
                    cell.IsKey = asKey
                    currentShadedCell += 1
                End If
                Cells.Add(cell)
            Next
        End Sub

        Public Property Width As Integer
        Public Property Height As Integer
        Public Property Left As Integer
        Public Property Top As Integer
        Public Property Cells As MyCollections.TCollection(Of Cell) = New MyCollections.TCollection(Of Cell)
        Public Property LineWidth As Integer = 1
        Public Property LineColor As Color = Color.Black

        ''' <summary>
        ''' Cells are placed side by side by accumulating widths, so 12-wide cells starting from
        ''' left 0 land at 0, 12, 24 and 36.
        ''' </summary>
        Public Sub SetLocationLeft(ByVal left As Integer)
            Me.Left = left
            Dim currentLeft As Integer = left
            For Each cell As Cell In Cells
                cell.SetLocationLeft(currentLeft)
                currentLeft += cell.Width
            Next
        End Sub

        Public Sub SetLocationTop(ByVal top As Integer)
            Me.Top = top
            For Each Cell As Cell In Cells
                Cell.SetLocationTop(top)
            Next
        End Sub

        Public Sub AdjustLocationLeft(ByVal leftAdjustment As Integer)
            Me.Left += leftAdjustment
            For Each cell As Cell In Cells
                cell.AdjustLocationLeft(leftAdjustment)
            Next
        End Sub

        Public Sub AdjustLocationTop(ByVal topAdjustment As Integer)
            Me.Top += topAdjustment
            For Each Cell As Cell In Cells
                Cell.AdjustLocationTop(topAdjustment)
            Next
        End Sub

        Public Sub SetKeyColor(ByVal keyColor As Color)
            For Each cell As Cell In Cells
                cell.ShadingColor = keyColor
            Next
        End Sub

        Public Sub Draw(ByVal myGraphics As Graphics, ByVal leftOffset As Integer, ByVal topOffset As Integer, ByVal zoom As Single, ByVal drawKey As Boolean)

            Dim w As Single = LineWidth * zoom
            Dim thickPen As Pen = New Pen(LineColor, w)
            Dim x1, x2, y1, y2 As Single

            x1 = Left * zoom - leftOffset
            x2 = (Left + Width) * zoom - leftOffset
            y1 = Top * zoom - topOffset
            y2 = Top * zoom - topOffset
            myGraphics.DrawLine(thickPen, x1, y1, x2, y2)
            thickPen.Dispose()

            ' Unshaded cells are skipped entirely, so whatever is behind them shows through.
            For Each cell As Cell In Cells
                If cell.Shaded Then
                    cell.Draw(myGraphics, leftOffset, topOffset, zoom, drawKey)
                End If
            Next

        End Sub

        ''' <summary>
        ''' Copies the row, then gives the copy its own collection of cloned cells, so shading
        ''' changes on one do not affect the other.
        ''' </summary>
        Public Function Clone() As Object Implements System.ICloneable.Clone
            Dim newRow As Row = CType(Me.MemberwiseClone, Row)
            newRow.Cells = New MyCollections.TCollection(Of Cell)
            For Each cell As Cell In Cells
                newRow.Cells.Add(CType(cell.Clone, Cell))
            Next
            Return newRow
        End Function

#Region "IDisposable Support"

        Private disposedValue As Boolean ' To detect redundant calls

        ' IDisposable
        Protected Overridable Sub Dispose(ByVal disposing As Boolean)
            If Not Me.disposedValue Then
                If disposing Then
                    ' _cells is the backing field of the Cells property.
                    If _cells IsNot Nothing Then
                        _cells.Dispose()
                    End If
                End If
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

    ''' <summary>
    ''' A collection of rows whose Clone copies each row and whose Dispose disposes every non-null
    ''' row before clearing itself.
    ''' </summary>
    Private Class RowCollection
        Inherits ObjectModel.Collection(Of Row)
        Implements ICloneable, IDisposable

        Public Function Clone() As Object Implements System.ICloneable.Clone
            Dim newRowCollection As New RowCollection
            For i = 0 To Count - 1
                Dim row As Row = MyBase.Items(i)
                newRowCollection.Add(CType(row.Clone, Row))
            Next
            Return newRowCollection
        End Function

#Region "IDisposable Support"

        Private disposedValue As Boolean ' To detect redundant calls

        ' IDisposable
        Protected Overridable Sub Dispose(ByVal disposing As Boolean)
            If Not Me.disposedValue Then
                If disposing Then
                    For Each row As Row In Me
                        If row IsNot Nothing Then
                            row.Dispose()
                        End If
                    Next
                    Me.Clear()
                End If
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
#End Region

#Region "Cell Class"
    ''' <summary>
    ''' One unit of the fraction: Shaded decides whether Row draws it, and IsKey whether it is
    ''' hidden when drawKey is false.
    ''' </summary>
    Private Class Cell
        Implements ICloneable, IDisposable

        Public Sub New(ByVal width As Integer, ByVal height As Integer, ByVal shadingColor As Color)
            Me.Width = width
            Me.Height = height
            Me.ShadingColor = shadingColor
        End Sub

        Public Property Width As Integer
        Public Property Height As Integer
        Public Property Left As Integer
        Public Property Top As Integer
        Public Property ShadingColor As Color = Color.Red
        Public Property Shaded As Boolean
        Public Property IsKey As Boolean

        Public Sub SetLocationLeft(ByVal left As Integer)
            Me.Left = left
        End Sub

        Public Sub SetLocationTop(ByVal top As Integer)
            Me.Top = top
        End Sub

        Public Sub AdjustLocationLeft(ByVal leftAdjustment As Integer)
            Me.Left += leftAdjustment
        End Sub

        Public Sub AdjustLocationTop(ByVal topAdjustment As Integer)
            Me.Top += topAdjustment
        End Sub

        Public Sub Draw(ByVal myGraphics As Graphics, ByVal leftOffset As Integer, ByVal topOffset As Integer, ByVal zoom As Single, ByVal drawKey As Boolean)
            ' With drawKey false, cells marked IsKey are skipped; every other shaded cell is
            ' filled.
            If Not drawKey AndAlso IsKey Then
                Return
            End If
            Dim cellBrush As SolidBrush = New SolidBrush(ShadingColor)
            Dim x, y, w, h As Single
            ' The fill spans the whole cell, scaled by zoom and shifted by the offsets, and the
            ' brush is disposed after each fill.
            x = Left * zoom - leftOffset
            y = Top * zoom - topOffset
            w = Width * zoom
            h = Height * zoom
            myGraphics.FillRectangle(cellBrush, x, y, w, h)
            cellBrush.Dispose()
        End Sub

        ''' <summary>
        ''' All properties are value types, so the memberwise copy is independent of the original.
        ''' </summary>
        Public Function Clone() As Object Implements System.ICloneable.Clone
            Return Me.MemberwiseClone()
        End Function

#Region "IDisposable Support"

        Private disposedValue As Boolean ' To detect redundant calls

        ' IDisposable
        Protected Overridable Sub Dispose(ByVal disposing As Boolean)
            If Not Me.disposedValue Then
                If disposing Then
                End If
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
#End Region


End Class
