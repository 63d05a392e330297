Imports System.Drawing
Imports System.Drawing.Drawing2D
''' <summary>
''' A parallelogram outline drawn above a face to form a cube's top.
''' </summary>
Public Class CubeTop
    Implements System.ICloneable, System.IDisposable

#Region "Public Public Input Properties"
    Public Property Top As Integer
    Public Property Left As Integer
    Public Property Width As Integer
    Public Property Height As Integer
    ''' <summary>
    ''' Draw strokes with a fixed red pen, so this Color does not change the outline.
    ''' </summary>
    Public Property Color As Color = Color.Gray
#End Region

#Region "Control Dimensions"
    Public Sub SetLocationLeft(ByVal left As Integer)
        Me.Left = left
    End Sub

    Public Sub SetLocationTop(ByVal top As Integer)
        Me.Top = top
    End Sub

    ''' <summary>
    ''' Adjusts the location of the control in order to enable a more granular
    ''' approach to adjusting the location relative to its proper position.
    ''' </summary>
    ''' <param name="leftAdjustment">adjustment relative to the center column</param>
    ''' <remarks></remarks>
    Public Sub AdjustLocationLeft(ByVal leftAdjustment As Integer)
        Me.Left = Me.Left + leftAdjustment
    End Sub

    ''' <summary>
    ''' Adjusts the location of the control in order to enable a more granular
    ''' approach to adjusting the location relative to its proper position.
    ''' </summary>
    ''' <param name="topAdjustment">top adjustment relative to the center of the row</param>
    ''' <remarks></remarks>
    Public Sub AdjustLocationTop(ByVal topAdjustment As Integer)
        Me.Top = Me.Top + topAdjustment
    End Sub
#End Region

    Public Sub Draw(ByVal myGraphics As Graphics, ByVal leftOffset As Integer, ByVal topOffset As Integer, ByVal zoom As Single, ByVal drawKey As Boolean)
        Dim myBrush As New SolidBrush(Me.Color)
        ' Scaling works as in CubeFace: the position is zoomed first, then the offset is
        ' subtracted.
        Dim X As Single = Me.Left * zoom - leftOffset
        Dim Y As Single = Me.Top * zoom - topOffset
        Dim tWidth As Single = Me.Width * zoom
        Dim tHeight As Single = Me.Height * zoom

        ' Top is the bottom edge of the parallelogram, and the shape rises a quarter of the width
        ' and height up and to the right. X 0, Y 100 and size 40 give P1 (0,100), P2 (10,90), P3
        ' (50,90) and P4 (40,100).
        Dim myP1 As New PointF(X, Y)
        Dim myP2 As New PointF(X + tWidth * 0.25, Y - tHeight * 0.25)
        Dim myP3 As New PointF(X + tWidth * 1.25, Y - tHeight * 0.25)
        Dim myP4 As New PointF(X + tWidth, Y)
        Dim myGraphicsPath As New GraphicsPath
        myGraphicsPath.StartFigure()
        myGraphicsPath.AddLine(myP1, myP2)
        myGraphicsPath.AddLine(myP2, myP3)
        myGraphicsPath.AddLine(myP3, myP4)
        ' CloseFigure adds the fourth edge, from P4 back to P1.
        myGraphicsPath.CloseFigure()

        ' The 2-pixel pen width is not multiplied by zoom, so the outline stays the same thickness
        ' at every zoom.
        Using myPen As New Pen(Color.FromArgb(255, 255, 0, 0), 2.0F)
            myGraphics.DrawPath(myPen, myGraphicsPath)
        End Using
        myGraphicsPath.Dispose()
        myBrush.Dispose()
    End Sub

    Public Function Clone() As Object Implements System.ICloneable.Clone
        Dim myClone As CubeTop = Me.MemberwiseClone
        Return myClone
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
