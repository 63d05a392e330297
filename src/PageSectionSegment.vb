Imports System.Drawing.Drawing2D
Imports ZallaLor.MathResourceStudio5.MyCollections
Imports ZallaLor.MathResourceStudio5.Properties.Common

''' <summary>
''' The part of one section that lies on one page, in page coordinates (1/100 inch, margins
''' included). One-column sections have one column; two-column and auto-flow sections have two.
''' A section that continues on the next page gets a new segment there.
''' </summary>
Public Class PageSectionSegment


    Public Property SectionIndex As Integer
    Public Property PageNumber As Integer
    Public Property Left As Integer
    Public Property Top As Integer
    Public Property Width As Integer
    Public Property Height As Integer
    Public ReadOnly Property Columns As New TCollection(Of PageSectionColumn)
    Public Property BackgroundColor As Color = Color.White
    Public Property Border As BorderProperties
    Friend Property IsFirstSegment As Boolean
    Friend Property IsLastSegment As Boolean

    ''' <summary>
    ''' Draws the background, the border and every element segment. The top border is drawn on the
    ''' section's first segment only and the bottom border on its last.
    ''' </summary>
    Public Sub Draw(ByVal graphics As Graphics, ByVal offsetLeft As Integer, ByVal offsetTop As Integer, ByVal zoom As Single, ByVal myStringFormat As StringFormat, ByVal drawKey As Boolean, ByVal printing As Boolean)
        FillBackground(graphics, BackgroundColor, Left, Top, Width, Height, offsetLeft, offsetTop, zoom)
        DrawBorder(graphics, Border, Left, Top, Width, Height, offsetLeft, offsetTop, zoom, IsFirstSegment, IsLastSegment)
        For Each column As PageSectionColumn In Columns
            For Each elementSegment As PageElementSegment In column.ElementSegments
                elementSegment.Draw(graphics, offsetLeft, offsetTop, zoom, myStringFormat, drawKey, printing)
            Next
        Next
    End Sub

    ''' <summary>
    ''' White (the default of sections and elements) is not painted, so an element shows the
    ''' colour of the section it sits on.
    ''' </summary>
    Friend Shared Sub FillBackground(ByVal graphics As Graphics, ByVal backColor As Color, ByVal left As Integer, ByVal top As Integer, ByVal width As Integer, ByVal height As Integer, ByVal offsetLeft As Integer, ByVal offsetTop As Integer, ByVal zoom As Single)
        If backColor.A = 0 OrElse backColor.ToArgb() = Color.White.ToArgb() Then Exit Sub
        Using brush As New SolidBrush(backColor)
            graphics.FillRectangle(brush, left * zoom - offsetLeft, top * zoom - offsetTop, width * zoom, height * zoom)
        End Using
    End Sub

    ''' <summary>
    ''' Draws the shown sides inside the box, LineWidth units thick. A rounded border needs all
    ''' four sides (and both ends of the section on this segment).
    ''' </summary>
    Friend Shared Sub DrawBorder(ByVal graphics As Graphics, ByVal border As BorderProperties, ByVal left As Integer, ByVal top As Integer, ByVal width As Integer, ByVal height As Integer, ByVal offsetLeft As Integer, ByVal offsetTop As Integer, ByVal zoom As Single, ByVal drawTop As Boolean, ByVal drawBottom As Boolean)
        If border Is Nothing OrElse border.LineWidth <= 0 Then Exit Sub
        Dim half As Single = border.LineWidth / 2.0F
        Dim x1 As Single = (left + half) * zoom - offsetLeft
        Dim y1 As Single = (top + half) * zoom - offsetTop
        Dim x2 As Single = (left + width - half) * zoom - offsetLeft
        Dim y2 As Single = (top + height - half) * zoom - offsetTop
        Using pen As New Pen(border.MyColor, border.LineWidth * zoom)
            Dim diameter As Single = Math.Min(20 * zoom, Math.Min(x2 - x1, y2 - y1))
            If border.Rounded AndAlso border.Left AndAlso border.Right AndAlso border.Top AndAlso border.Bottom _
                AndAlso drawTop AndAlso drawBottom AndAlso diameter > 0 Then
                Using path As New GraphicsPath
                    path.AddArc(x1, y1, diameter, diameter, 180, 90)
                    path.AddArc(x2 - diameter, y1, diameter, diameter, 270, 90)
                    path.AddArc(x2 - diameter, y2 - diameter, diameter, diameter, 0, 90)
                    path.AddArc(x1, y2 - diameter, diameter, diameter, 90, 90)
                    path.CloseFigure()
                    graphics.DrawPath(pen, path)
                End Using
                Exit Sub
            End If
            If border.Left Then graphics.DrawLine(pen, x1, y1, x1, y2)
            If border.Right Then graphics.DrawLine(pen, x2, y1, x2, y2)
            If border.Top AndAlso drawTop Then graphics.DrawLine(pen, x1, y1, x2, y1)
            If border.Bottom AndAlso drawBottom Then graphics.DrawLine(pen, x1, y2, x2, y2)
        End Using
    End Sub

End Class
