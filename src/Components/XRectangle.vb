' Describes an outline rectangle in unzoomed units and draws it at a zoom and scroll offset. It
' keeps no GDI objects between draws.
Namespace Components
  Public Class XRectangle
    Implements ICloneable

#Region "Properties"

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

    Private _color As Color = Color.Black
    Public Property Color() As Color
      Get
        Return _color
      End Get
      Set(ByVal value As Color)
        _color = value
      End Set
    End Property

    Public Sub Draw(ByVal graphics As Graphics, ByVal offsetLeft As Integer, ByVal offsetTop As Integer, ByVal zoom As Single)
      If graphics Is Nothing Then Throw New ArgumentNullException("graphics")
      ' Pen width scales with zoom: at zoom 1.5 the outline is 1.5 pixels wide.
      Dim pen As New Pen(Me.Color, 1.0F * zoom)
      ' Scales by zoom and then shifts by the scroll offset: Left 40, zoom 2 and offsetLeft 30
      ' give 50.
      Dim left As Single = Me.Left * zoom - offsetLeft
      Dim top As Single = Me.Top * zoom - offsetTop
      Dim width As Single = Me.Width * zoom
      Dim height As Single = Me.Height * zoom
      graphics.DrawRectangle(pen, left, top, width, height)
      pen.Dispose()
    End Sub

#End Region

    ''' <summary>
    ''' Every field is a value type, so this shallow copy is fully independent.
    ''' </summary>
    Public Function Clone() As Object Implements System.ICloneable.Clone
      Return Me.MemberwiseClone()
    End Function

  End Class
End Namespace
