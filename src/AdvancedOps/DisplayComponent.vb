' Holds one piece of an expression (its kind, its text, a display string, its font, its colour,
' its size and position, and group and level numbers) and draws it at a zoom level. Callers set
' Value, call Refresh to store the font and colour and measure the text, set Left and Top, and
' then call Draw with the current zoom and scroll offsets. Width, Height, Left and Top are kept in
' unzoomed units. Draw scales them each time it is called, so stored values never change with the
' zoom.
Namespace AdvancedOps
  Public Class DisplayComponent
    Implements ICloneable

#Region " PUBLIC PROPERTIES "

    Private _displayType As AdvancedOpsComponentTypeEnumeration
    Public Property DisplayType() As AdvancedOpsComponentTypeEnumeration
      Get
        Return _displayType
      End Get
      Set(ByVal value As AdvancedOpsComponentTypeEnumeration)
        _displayType = value
      End Set
    End Property

    Private _symbol As Boolean
    Public Property Symbol() As Boolean
      Get
        Return _symbol
      End Get
      Set(ByVal value As Boolean)
        _symbol = value
      End Set
    End Property

    Private _value As String = String.Empty
    Public Property Value() As String
      Get
        Return _value
      End Get
      Set(ByVal value As String)
        _value = value
      End Set
    End Property

    Private _displayValue As String = String.Empty
    Public Property DisplayValue() As String
      Get
        Return _displayValue
      End Get
      Set(ByVal value As String)
        _displayValue = value
      End Set
    End Property

    ''' <summary>
    ''' This stays Nothing until Refresh or the setter assigns it. CalculateDimensions and Draw both
    ''' dereference it, so calling either before a font is set throws.
    ''' </summary>
    Private _font As Font
    Public Property Font() As Font
      Get
        Return _font
      End Get
      Set(ByVal value As Font)
        _font = value
      End Set
    End Property

    Private _color As Color
    Public Property Color() As Color
      Get
        Return _color
      End Get
      Set(ByVal value As Color)
        _color = value
      End Set
    End Property

    ''' <summary>
    ''' Width and Height are set only by CalculateDimensions and measure Value in the stored Font at
    ''' zoom 1. Draw multiplies them by the zoom factor.
    ''' </summary>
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

    ''' <summary>
    ''' Left and Top are unzoomed coordinates assigned by the caller. Draw scales them by zoom and
    ''' then subtracts the caller's offsets.
    ''' </summary>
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

    Private _group As Integer
    Public Property Group() As Integer
      Get
        Return _group
      End Get
      Set(ByVal value As Integer)
        _group = value
      End Set
    End Property

    Private _level As Integer
    Public Property Level() As Integer
      Get
        Return _level
      End Get
      Set(ByVal value As Integer)
        _level = value
      End Set
    End Property

#End Region

#Region " PUBLIC METHODS "

    Public Sub New()

    End Sub

    Public Sub New(ByVal type As AdvancedOpsComponentTypeEnumeration, ByVal value As String)
      Me.DisplayType = type
      Me.Value = value
    End Sub

    ''' <summary>
    ''' The font must be stored before measuring because CalculateDimensions reads Me.Font. Call
    ''' this again after Value changes so that Width and Height match the new text.
    ''' </summary>
    Public Sub Refresh(ByVal font As Font, ByVal color As Color)
      Me.Font = font
      Me.Color = color
      Me.CalculateDimensions()
    End Sub

    Private Sub CalculateDimensions()
      Me.Width = Utilities.GetStringWidthExact(Me.Value, Me.Font)
      ' Height depends on Width, so it must be computed second. Twice the measured width is passed
      ' as the third argument to the height measurement.
      Me.Height = Utilities.GetStringHeight(Me.Value, Me.Font, Me.Width * 2)
    End Sub

    Public Sub Draw(ByVal graphics As Graphics, ByVal offsetLeft As Integer, ByVal offsetTop As Integer, ByVal zoom As Single, ByVal myStringFormat As StringFormat, ByVal drawKey As Boolean)
      If (graphics Is Nothing) Then
        Throw New ArgumentNullException("graphics")
      End If

      If (myStringFormat Is Nothing) Then
        Throw New ArgumentNullException("stringFormat")
      End If

      Dim myBrush As New SolidBrush(Me.Color)
      ' The scaled font is built from the stored font's name, size and style. For example, a
      ' 12-point font at zoom 1.5 becomes 18 points.
      Dim myScaledFont As New Font(Me.Font.Name, Me.Font.Size * zoom, Me.Font.Style)
      ' Position is scaled first and then shifted by the offset. For example, Left 100 at zoom 1.5
      ' with offsetLeft 20 gives 130.
      Dim scaledLeft As Single = Me.Left * zoom - offsetLeft
      Dim scaledTop As Single = Me.Top * zoom - offsetTop
      Dim scaledWidth As Single = Me.Width * zoom
      Dim scaledHeight As Single = Me.Height * zoom
      Dim myRect As New RectangleF(scaledLeft, scaledTop, scaledWidth, scaledHeight)
      Dim drawFormat As StringFormat

      ' The caller's format is cloned so that forcing Near alignment here leaves the caller's
      ' object unchanged. The clone is disposed below together with the brush and the scaled font
      ' that this method created.
      drawFormat = CType(myStringFormat.Clone(), StringFormat)
      drawFormat.Alignment = StringAlignment.Near
      drawFormat.LineAlignment = StringAlignment.Near

      graphics.DrawString(Me.Value, myScaledFont, myBrush, scaledLeft, scaledTop, drawFormat)
      myBrush.Dispose()
      myScaledFont.Dispose()
      drawFormat.Dispose()
    End Sub

    ''' <summary>
    ''' MemberwiseClone gives a shallow copy, so the copy and the original refer to the same Font
    ''' object.
    ''' </summary>
    Public Function Clone() As Object Implements System.ICloneable.Clone
      Return Me.MemberwiseClone()
    End Function

#End Region

  End Class

End Namespace
