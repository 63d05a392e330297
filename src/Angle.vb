''' <summary>
''' Draws an angle on a Graphics surface as two arrow-tipped rays from a shared vertex, with an arc
''' marking the sweep between them, scaled by zoom and shifted by a scroll offset. The constructor
''' or Update sets the angles in degrees. Draw turns them into screen points through GetPoint,
''' measuring counterclockwise from the positive x axis. Clone returns a memberwise copy of the
''' settings.
''' </summary>
Public Class Angle
    Implements ICloneable

#Region " Properties "

    Public Property Width As Integer = 160

    Public Property Height As Integer = 160

    Public Property Left As Integer

    Public Property Top As Integer

    Public Property BaseAngle As Integer = 180

    Public Property SweepAngle As Integer = 45

    Public Property Color As Color = Color.Black

#End Region

#Region " Constructors "

    Public Sub New(baseAngle As Integer, sweepAngle As Integer)
        Me.BaseAngle = baseAngle
        Me.SweepAngle = sweepAngle
    End Sub

#End Region

#Region " Update "

    Public Sub Update(sweepAngle As Integer)
        Me.SweepAngle = sweepAngle
    End Sub

#End Region

#Region " Drawing "

    Public Sub Draw(graphics As Graphics, zoom As Single, offsetLeft As Integer, offsetTop As Integer)
        If graphics Is Nothing Then Throw New ArgumentNullException("graphics")

        Dim hyp As Double

        Dim linePen As New Pen(Color, 1)
        linePen.EndCap = Drawing2D.LineCap.ArrowAnchor
        hyp = 1

        Dim boxHeight As Integer
        Dim boxWidth As Integer
        Dim boxX As Integer
        Dim boxY As Integer

        ' Integer division runs before scaling, so Width 160 at zoom 1.5 gives 80 * 1.5 = 120, and
        ' an odd Width 161 also gives 80 before zoom.
        Dim radius As Integer = CInt((Width \ 2) * zoom)

        ' The vertex sits at the centre of the nominal box, scaled, less the offset. Both axes add
        ' the Width-based radius, so Height does not affect the vertex.
        Dim leftLoc As Integer = CInt((Left * zoom) + radius - offsetLeft)
        Dim topLoc As Integer = CInt((Top * zoom) + radius - offsetTop)

        ' Vertex of the angle
        Dim localOrigin As New Point(leftLoc, topLoc)

        ' Draw the first line of the angle...
        Dim startPoint As Point
        ' hyp is 1, so each ray is exactly radius long.
        startPoint = GetPoint(BaseAngle, radius * hyp, localOrigin)

        graphics.DrawLine(linePen, localOrigin, startPoint)

        ' Draw the second line of the angle...
        Dim endPoint As Point
        ' The second ray sits at BaseAngle + SweepAngle; with the defaults that is 180 + 45 = 225
        ' degrees, which points down and to the left on screen.
        endPoint = GetPoint(SweepAngle + BaseAngle, radius * hyp, localOrigin)

        graphics.DrawLine(linePen, localOrigin, endPoint)

        ' Draw the curved line
        'Keep arc bounds within 30% of nominal width and height
        boxWidth = CInt(Width * 0.3)
        boxHeight = CInt(Height * 0.3)
        ' The arc box is centred on the same nominal centre; with Width 160, boxWidth is 48 and
        ' boxX = Left + 80 - 24 = Left + 56.
        boxX = Left + (Width \ 2) - (boxWidth \ 2)
        boxY = Top + (Height \ 2) - (boxHeight \ 2)

        ' Multiply by the zoom to scale box dimensions
        boxWidth = CInt(boxWidth * zoom)
        boxHeight = CInt(boxHeight * zoom)
        ' The box is laid out in unscaled units and then scaled, while the vertex is scaled first,
        ' so rounding can leave the two a pixel apart.
        boxX = CInt(boxX * zoom) - offsetLeft
        boxY = CInt(boxY * zoom) - offsetTop

        Dim bounds As New Rectangle(boxX, boxY, boxWidth, boxHeight)

        Dim arcPen As New Pen(Color, 1)

        ' GDI+ measures arc angles clockwise because screen y grows downward, so both angles are
        ' negated to match the counterclockwise rays from GetPoint.
        graphics.DrawArc(arcPen, bounds, -BaseAngle, -SweepAngle)

        linePen.Dispose()
        arcPen.Dispose()
    End Sub

    Private Shared Function GetPoint(degrees As Double, radius As Double, center As Point) As Point
        Dim radians As Double
        ' The factor is pi / 180, converting degrees to radians.
        radians = degrees * 0.01745329251994329576923690768489
        ' Y is subtracted because screen y increases downward; at 90 degrees the point lies radius
        ' pixels above the centre.
        Return New Point With {.X = CInt(center.X + Math.Round(radius * Math.Cos(radians))),
                               .Y = CInt(center.Y - Math.Round(radius * Math.Sin(radians)))}
    End Function

#End Region

#Region " Clone "

    Public Function Clone() As Object Implements ICloneable.Clone
        Return MemberwiseClone()
    End Function

#End Region

End Class
