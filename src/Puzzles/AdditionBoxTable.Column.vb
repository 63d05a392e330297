Namespace Puzzles
Partial Class AdditionBoxTable

    ''' <summary>
    ''' A vertical grid line. After Build, its Cells hold the same Cell objects as the table's
    ''' myCells.
    ''' </summary>
    Private Class Column
        Implements ICloneable
        Implements IDisposable

        'ColumnFields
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
        ''' Draws only the left edge, over Height. The right edge comes from the next column or from
        ''' the table's DrawBorder.
        ''' </summary>
        Public Sub Draw(ByVal graphics As Graphics, ByVal offsetLeft As Integer, ByVal offsetTop As Integer, ByVal zoom As Single)

            If graphics Is Nothing Then Throw New ArgumentNullException("graphics")

            Dim thickness As Single = 1.0F * zoom
            Dim pen As New Pen(Color.Black, thickness)
            Dim x1 As Single = Me.Left * zoom - offsetLeft
            Dim x2 As Single = Me.Left * zoom - offsetLeft
            Dim y1 As Single = Me.Top * zoom - offsetTop
            Dim y2 As Single = ((Me.Top + Me.Height) * zoom) - offsetTop
            graphics.DrawLine(pen, x1, y1, x2, y2)

            pen.Dispose()

        End Sub

#Region " IClonable.Clone (copy)"

        ''' <summary>
        ''' Cells are cloned so that the copy's list does not share Cell objects with the original.
        ''' </summary>
        Public Function Clone() As Object Implements ICloneable.Clone

            Dim copy As Column = DirectCast(Me.MemberwiseClone, Column)

            'clone cells
            Dim clonedCells As New MyCollections.TCollection(Of Cell)
            For Each cell As Cell In Me.Cells
                clonedCells.Add(DirectCast(cell.Clone, Cell))
            Next
            copy.Cells = clonedCells

            Return copy

        End Function

#End Region

#Region " IDisposable"

        Private disposedValue As Boolean = False    ' To detect redundant calls

        ' This code added by Visual Basic to correctly implement the disposable pattern.
        Protected Overridable Sub Dispose(ByVal disposing As Boolean)

            If Not Me.disposedValue Then

                ' _Cells is the backing field of the Cells property.
                If disposing Then

                    'Free other state (managed objects).
                    Me._Cells.Dispose()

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

End Class
End Namespace
