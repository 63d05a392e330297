Imports System.Drawing
Imports System.Drawing.Drawing2D

''' <summary>
''' A cube drawn as a filled face with an outlined top over it.
''' </summary>
Public Class Cube
    Implements System.ICloneable, System.IDisposable

#Region "Public Public Input Properties"
    Public Property Top As Integer
    Public Property Left As Integer
    Public Property Width As Integer
    Public Property Height As Integer
#End Region

    ''' <summary>
    ''' Each part keeps its own position and size. Nothing here passes the cube's Top, Left, Width
    ''' or Height to them, so moving the cube does not move its parts.
    ''' </summary>
    Public Property MyFace As New CubeFace
    Public Property MySide As New CubeSide
    Public Property MyTop As New CubeTop

    ''' <summary>
    ''' Only the size is set here; Top and Left start at 0.
    ''' </summary>
    Sub New(ByVal width As Integer, ByVal height As Integer)
        Me.Width = width
        Me.Height = height
    End Sub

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

    ''' <summary>
    ''' The face is filled first, so the top's outline is painted over it and never hidden.
    ''' </summary>
    Public Sub Draw(ByVal myGraphics As Graphics, ByVal leftOffset As Integer, ByVal topOffset As Integer, ByVal zoom As Single, ByVal drawKey As Boolean)
        Me.MyFace.Draw(myGraphics, leftOffset, topOffset, zoom, drawKey)
        Me.MyTop.Draw(myGraphics, leftOffset, topOffset, zoom, drawKey)
    End Sub

    ''' <summary>
    ''' MemberwiseClone shares MyFace, MySide and MyTop with the original, so moving a part of the
    ''' copy also moves the original's part.
    ''' </summary>
    Public Function Clone() As Object Implements System.ICloneable.Clone
        Dim myClone As Cube = Me.MemberwiseClone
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
