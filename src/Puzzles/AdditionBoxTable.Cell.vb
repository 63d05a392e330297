' Holds one box of an addition table: its grid indices, its rectangle in unzoomed units, its text,
' its font and two colors. Callers place the cell first, either by setting its location or by
' shifting it, and then call Refresh so that a Font is present. Draw and the four border methods
' all use the same mapping: multiply the stored value by zoom, then subtract the scroll offsets.
' The text is drawn centred in that mapped rectangle. Each border method draws a single edge, so
' the caller chooses which edges a cell shows.
Namespace Puzzles
Partial Class AdditionBoxTable

    Private Class Cell
        Implements ICloneable
        Implements IDisposable

        'CellFields
        Public Property ColumnIndex As Integer
        Public Property RowIndex As Integer
        Public Property Width As Integer
        Public Property Height As Integer
        ''' <summary>
        ''' Left, Top, Width and Height are stored before zoom is applied; the drawing methods scale
        ''' them on every call.
        ''' </summary>
        Public Property Left As Integer
        Public Property Top As Integer
        Public Property Text As String = String.Empty
        Public Property Font As Font
        Public Property Color As Color
        ''' <summary>
        ''' KeyColor is used only for cells marked Answer, and only when the caller asks for the key
        ''' to be drawn.
        ''' </summary>
        Public Property KeyColor As Color
        ''' <summary>
        ''' An Answer cell draws nothing unless Draw receives drawKey as True, which hides the
        ''' solution in the normal view.
        ''' </summary>
        Public Property Answer As Boolean

        Public Sub SetLocationLeft(ByVal left As Integer)
            Me.Left = left
        End Sub

        Public Sub SetLocationTop(ByVal top As Integer)
            Me.Top = top
        End Sub

        Public Sub AdjustLocationLeft(ByVal leftAdjustment As Integer)
            ' These Adjust methods shift the cell relative to where it is now, so a whole table
            ' can move without its layout being worked out again.
            Left += leftAdjustment
        End Sub

        Public Sub AdjustLocationTop(ByVal topAdjustment As Integer)
            Top += topAdjustment
        End Sub

        ''' <summary>
        ''' This must run before Draw, because Draw reads Me.Font, and Font is Nothing until it is
        ''' set.
        ''' </summary>
        Public Sub Refresh(ByVal font As Font, ByVal color As Color, ByVal keyColor As Color)
            Me.Font = font
            Me.Color = color
            Me.KeyColor = keyColor
        End Sub

        Public Sub RefreshKeyColor(ByVal keyColor As Color)
            Me.KeyColor = keyColor
        End Sub

        Public Sub Draw(ByVal graphics As Graphics, ByVal offsetLeft As Integer, ByVal offsetTop As Integer, ByVal zoom As Single, _
                        ByVal myStringFormat As StringFormat, ByVal drawKey As Boolean)

            If graphics Is Nothing Then Throw New ArgumentNullException("graphics")
            If myStringFormat Is Nothing Then Throw New ArgumentNullException("stringFormat")

            'set brush
            Dim mainBrush As New SolidBrush(Me.Color)
            Dim keyBrush As New SolidBrush(Me.KeyColor)
            'set font according to the current zoom
            Dim zoomFont As New Font(Me.Font.Name, Me.Font.Size * zoom, Me.Font.Style)
            'print cell value
            'draw cell value string
            Dim rectangle As RectangleF
            ' For example, Left 100 at zoom 1.5 with offsetLeft 20 gives x = 150 - 20 = 130.
            Dim x As Single = Me.Left * zoom - offsetLeft
            Dim y As Single = Me.Top * zoom - offsetTop
            ' Only the position subtracts an offset; a Width of 40 at zoom 1.5 gives 60.
            Dim rectWidth As Single = Me.Width * zoom
            Dim rectHeight As Single = Me.Height * zoom
            rectangle = New RectangleF(x, y, rectWidth, rectHeight)
            ' The caller's StringFormat is cloned so that setting centred alignment here leaves
            ' the shared instance unchanged; the clone is disposed at the end.
            Dim sf As StringFormat = DirectCast(myStringFormat.Clone, StringFormat)
            sf.Alignment = StringAlignment.Center
            sf.LineAlignment = StringAlignment.Center
            ' An Answer cell uses keyBrush and is drawn only when drawKey is True, while any other
            ' cell always uses mainBrush.
            If Me.Answer Then
                If drawKey = True Then
                    graphics.DrawString(Me.Text, zoomFont, keyBrush, rectangle, sf)
                End If
            Else
                graphics.DrawString(Me.Text, zoomFont, mainBrush, rectangle, sf)
            End If

            ' The brushes, the zoomed font and the format clone are all created on each call, and
            ' each is disposed here.
            mainBrush.Dispose()
            keyBrush.Dispose()
            zoomFont.Dispose()
            sf.Dispose()

        End Sub

        Public Sub DrawBorderTop(ByVal graphics As Graphics, ByVal offsetLeft As Integer, ByVal offsetTop As Integer, ByVal zoom As Single)

            If graphics Is Nothing Then Throw New ArgumentNullException("graphics")

            Dim thickness As Single = 1.0F * zoom
            Dim pen As New Pen(Me.Color, thickness)
            Dim x1 As Single = Me.Left * zoom - offsetLeft
            ' The far end is found by adding Width to Left before scaling, so at zoom 2 with Left
            ' 10 and Width 30 the line ends at 80 minus the offset.
            Dim x2 As Single = ((Me.Left + Me.Width) * zoom) - offsetLeft
            Dim y1 As Single = Me.Top * zoom - offsetTop
            Dim y2 As Single = Me.Top * zoom - offsetTop
            graphics.DrawLine(pen, x1, y1, x2, y2)

            pen.Dispose()

        End Sub

        Public Sub DrawBorderRight(ByVal graphics As Graphics, ByVal offsetLeft As Integer, ByVal offsetTop As Integer, ByVal zoom As Single)

            If graphics Is Nothing Then Throw New ArgumentNullException("graphics")

            Dim thickness As Single = 1.0F * zoom
            Dim pen As New Pen(Me.Color, thickness)
            ' Both x values sit on the right edge, which makes a vertical line from Top down to
            ' Top + Height.
            Dim x1 As Single = ((Me.Left + Me.Width) * zoom) - offsetLeft
            Dim x2 As Single = ((Me.Left + Me.Width) * zoom) - offsetLeft
            Dim y1 As Single = Me.Top * zoom - offsetTop
            Dim y2 As Single = ((Me.Top + Me.Height) * zoom) - offsetTop
            graphics.DrawLine(pen, x1, y1, x2, y2)

            pen.Dispose()

        End Sub

        Public Sub DrawBorderBottom(ByVal graphics As Graphics, ByVal offsetLeft As Integer, ByVal offsetTop As Integer, ByVal zoom As Single)

            If graphics Is Nothing Then Throw New ArgumentNullException("graphics")

            Dim thickness As Single = 1.0F * zoom
            Dim pen As New Pen(Me.Color, thickness)
            Dim x1 As Single = Me.Left * zoom - offsetLeft
            Dim x2 As Single = ((Me.Left + Me.Width) * zoom) - offsetLeft
            ' Both y values sit at Top + Height, which makes a horizontal line along the bottom
            ' edge.
            Dim y1 As Single = ((Me.Top + Me.Height) * zoom) - offsetTop
            Dim y2 As Single = ((Me.Top + Me.Height) * zoom) - offsetTop
            graphics.DrawLine(pen, x1, y1, x2, y2)

            pen.Dispose()

        End Sub

        Public Sub DrawBorderLeft(ByVal graphics As Graphics, ByVal offsetLeft As Integer, ByVal offsetTop As Integer, ByVal zoom As Single)

            If graphics Is Nothing Then Throw New ArgumentNullException("graphics")

            Dim thickness As Single = 1.0F * zoom
            Dim pen As New Pen(Me.Color, thickness)
            ' Both x values sit at Left, which makes a vertical line down the left edge.
            Dim x1 As Single = Me.Left * zoom - offsetLeft
            Dim x2 As Single = Me.Left * zoom - offsetLeft
            Dim y1 As Single = Me.Top * zoom - offsetTop
            Dim y2 As Single = ((Me.Top + Me.Height) * zoom) - offsetTop
            graphics.DrawLine(pen, x1, y1, x2, y2)

            pen.Dispose()

        End Sub

#Region " IClonable.Clone (copy)"

        Public Function Clone() As Object Implements ICloneable.Clone

            ' MemberwiseClone makes a shallow copy, so the copy shares the same Font object but
            ' holds its own position, text and colors.
            Return Me.MemberwiseClone()

        End Function

#End Region

#Region " IDisposable"

        Private disposedValue As Boolean = False    ' To detect redundant calls

        ' This code added by Visual Basic to correctly implement the disposable pattern.
        Protected Overridable Sub Dispose(ByVal disposing As Boolean)

            ' Cell holds no members that need releasing, so Dispose only sets the flag; the Font
            ' is not disposed here.
            If Not Me.disposedValue Then

                If disposing Then

                    'Free other state (managed objects).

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
