' Holds an image with a placement rectangle in unzoomed units. Draw stretches the whole image into
' that rectangle at the given zoom and scroll offset. The picture owns its Image: Dispose disposes
' it, and clones share it.
Namespace Components
  Public Class XPicture
    Implements ICloneable
    Implements IDisposable

#Region "Properties"
    ''' <summary>
    ''' Defaults to False, unlike the Visible default of the label, line and symbol classes.
    ''' </summary>
    Private _visible As Boolean
    Public Property Visible() As Boolean
      Get
        Return _visible
      End Get
      Set(ByVal value As Boolean)
        _visible = value
      End Set
    End Property

    Private _width As Integer
    Public Property Width() As Integer
      Get
        Return _width
      End Get
      Set(ByVal value As Integer)
        _width = value
      End Set
    End Property

    Private _height As Integer
    Public Property Height() As Integer
      Get
        Return _height
      End Get
      Set(ByVal value As Integer)
        _height = value
      End Set
    End Property


    Private _left As Integer
    Public Property Left() As Integer
      Get
        Return _left
      End Get
      Set(ByVal value As Integer)
        _left = value
      End Set
    End Property


    Private _top As Integer
    Public Property Top() As Integer
      Get
        Return _top
      End Get
      Set(ByVal value As Integer)
        _top = value
      End Set
    End Property

    Private _align As Integer
    Public Property Align() As Integer
      Get
        Return _align
      End Get
      Set(ByVal value As Integer)
        _align = value
      End Set
    End Property

    Private _image As Image
    Public Property Image() As Image
      Get
        Return _image
      End Get
      Set(ByVal value As Image)
        _image = value
      End Set
    End Property

#End Region

    ''' <summary>
    ''' Takes zoom before the offsets, the reverse of the parameter order used by the draw methods
    ''' of XLabel, XLine and XRectangle.
    ''' </summary>
    Public Sub Draw(ByVal graphics As Graphics, ByVal zoom As Single, ByVal offsetLeft As Integer, ByVal offsetTop As Integer)
      If graphics Is Nothing Then Throw New ArgumentNullException("graphics")

      ' Reads the image size, so Image must be set before Draw. The whole source image is
      ' stretched to Width by Height scaled by zoom.
      Dim sourceRect As New RectangleF(0, 0, CSng(_image.Width), CSng(_image.Height))
      Dim left As Single = Me.Left * zoom - offsetLeft
      Dim top As Single = Me.Top * zoom - offsetTop
      Dim width As Single = Me.Width * zoom
      Dim height As Single = Me.Height * zoom
      Dim destRect As New RectangleF(left, top, width, height)
      Try
        ' A GDI+ ExternalException is swallowed, so the method returns with the picture undrawn
        ' instead of throwing to the caller.
        graphics.DrawImage(Me.Image, destRect, sourceRect, GraphicsUnit.Pixel)
      Catch ex As Runtime.InteropServices.ExternalException
        ' just eat this error
      End Try
    End Sub

    ''' <summary>
    ''' Shallow copy: the clone shares the Image, so disposing either picture disposes the image of
    ''' both.
    ''' </summary>
    Public Function Clone() As Object Implements System.ICloneable.Clone
      Return Me.MemberwiseClone()
    End Function

#Region "IDisposable Implementation"

    Private disposedValue As Boolean

    ''' <summary>
    ''' Disposes the image only on the first call.
    ''' </summary>
    Protected Overridable Sub Dispose(ByVal disposing As Boolean)
      If Not Me.disposedValue Then
        If disposing Then
          If Image IsNot Nothing Then
            Image.Dispose()
          End If
        End If
      End If
      Me.disposedValue = True
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
      Dispose(True)
      GC.SuppressFinalize(Me)
    End Sub

#End Region

  End Class
End Namespace
