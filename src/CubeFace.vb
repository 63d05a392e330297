Imports System.Drawing

''' <summary>
''' A filled rectangle forming the front of a cube.
''' </summary>
Public Class CubeFace
    Implements System.ICloneable, System.IDisposable

#Region "Public Public Input Properties"
    Public Property Top As Integer
    Public Property Left As Integer
    Public Property Width As Integer
    Public Property Height As Integer
    ''' <summary>
    ''' Draw fills with this color, grey unless changed.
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
        ' Adjustments add to the current position, so repeated calls accumulate.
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
        ' The position is scaled by zoom before the unscaled offset is subtracted, so offsets are
        ' in zoomed pixels. Left 40, zoom 1.5 and leftOffset 10 give X = 50; width 20 gives 30.
        Dim X As Single = Me.Left * zoom - leftOffset
        Dim Y As Single = Me.Top * zoom - topOffset
        Dim tWidth As Single = Me.Width * zoom
        Dim tHeight As Single = Me.Height * zoom
        myGraphics.FillRectangle(myBrush, X, Y, tWidth, tHeight)
        myBrush.Dispose()
    End Sub

    Public Function Clone() As Object Implements System.ICloneable.Clone
        ' A shallow copy is enough because all fields, Color included, are value types.
        Dim myClone As CubeFace = Me.MemberwiseClone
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
