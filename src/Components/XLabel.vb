' Holds a positioned piece of text and draws it onto a Graphics surface in several forms: plain,
' inside a circle, inside a box, rotated, or as a hidden answer marked by an underline or box.
' Geometry is kept in unzoomed units. Each draw method scales Left, Top, Width and Height by zoom
' and subtracts the scroll offsets, so one label serves every zoom and scroll position. Width and
' Height come from the measuring methods, and height measurement wraps the text to the current
' Width, so the width must be settled first. Draw methods clone the caller's StringFormat, apply
' the label's own alignments to the clone and dispose the GDI objects they create.
Imports System.Drawing.Drawing2D
Imports ZallaLor.MathResourceStudio5.Enumerations

Namespace Components
  Public Class XLabel
    Implements ICloneable
    Implements IDisposable

#Region "Properties"
    ''' <summary>
    ''' Identifies the label for XLabelCollection's lookup by key; the collection's Add overloads
    ''' set it.
    ''' </summary>
    Private _key As String = String.Empty
    Public Property Key() As String
      Get
        Return _key
      End Get
      Set(ByVal value As String)
        _key = value
      End Set
    End Property

    ''' <summary>
    ''' Set by the three-argument Add overload of XLabelCollection; no drawing code here reads it.
    ''' </summary>
    Private _labelType As String = String.Empty
    Public Property LabelType() As String
      Get
        Return _labelType
      End Get
      Set(ByVal value As String)
        _labelType = value
      End Set
    End Property

    ''' <summary>
    ''' Defaults to True. When False, every draw method except DrawAnswerEllipse returns without
    ''' drawing.
    ''' </summary>
    Private _visible As Boolean = True
    Public Property Visible() As Boolean
      Get
        Return _visible
      End Get
      Set(ByVal value As Boolean)
        _visible = value
      End Set
    End Property

    ''' <summary>
    ''' Unzoomed width. CalculateWidth overwrites it from the measured text, and CalculateHeight
    ''' wraps the text to it.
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

    Private _text As String = String.Empty
    Public Property Text() As String
      Get
        Return _text
      End Get
      Set(ByVal value As String)
        _text = value
      End Set
    End Property

    Private _tag1 As String = String.Empty
    Public Property Tag1() As String
      Get
        Return _tag1
      End Get
      Set(ByVal value As String)
        _tag1 = value
      End Set
    End Property

    ''' <summary>
    ''' May be Nothing. The draw methods then fall back to a 14-point sans-serif font that is not
    ''' scaled by zoom. Dispose disposes this font.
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

    ''' <summary>
    ''' Colour of the text and of the outlines drawn by DrawInBox and DrawInEllipse.
    ''' </summary>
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
    ''' Colour of the answer circle, and of the answer text that DrawHiddenValue shows when drawKey
    ''' is True.
    ''' </summary>
    Private _keyColor As Color
    Public Property KeyColor() As Color
      Get
        Return _keyColor
      End Get
      Set(ByVal value As Color)
        _keyColor = value
      End Set
    End Property

    ''' <summary>
    ''' Copied onto a clone of the caller's StringFormat at each draw, so it overrides the format's
    ''' Alignment for this label only.
    ''' </summary>
    Private _alignment As StringAlignment = StringAlignment.Near
    Public Property Alignment() As StringAlignment
      Get
        Return _alignment
      End Get
      Set(ByVal value As StringAlignment)
        _alignment = value
      End Set
    End Property

    Private _lineAlignment As StringAlignment = StringAlignment.Near
    Public Property LineAlignment() As StringAlignment
      Get
        Return _lineAlignment
      End Get
      Set(ByVal value As StringAlignment)
        _lineAlignment = value
      End Set
    End Property

    Private _drawInRectangle As Boolean
    Public Property DrawInRectangle() As Boolean
      Get
        Return _drawInRectangle
      End Get
      Set(ByVal value As Boolean)
        _drawInRectangle = value
      End Set
    End Property

    ''' <summary>
    ''' When True, Draw hands the whole job to DrawInEllipse and draws nothing itself.
    ''' </summary>
    Private _drawInCircle As Boolean
    Public Property DrawInCircle() As Boolean
      Get
        Return _drawInCircle
      End Get
      Set(ByVal value As Boolean)
        _drawInCircle = value
      End Set
    End Property

    ''' <summary>
    ''' Read only by Draw, which circles the text rectangle in KeyColor when drawKey is also True.
    ''' </summary>
    Private _drawAnswerCircle As Boolean
    Public Property DrawAnswerCircle() As Boolean
      Get
        Return _drawAnswerCircle
      End Get
      Set(ByVal value As Boolean)
        _drawAnswerCircle = value
      End Set
    End Property

    Private _parentSetIndex As Integer
    Public Property ParentSetIndex() As Integer
      Get
        Return _parentSetIndex
      End Get
      Set(ByVal value As Integer)
        _parentSetIndex = value
      End Set
    End Property

    Private _columnIndex As Integer
    Public Property ColumnIndex() As Integer
      Get
        Return _columnIndex
      End Get
      Set(ByVal value As Integer)
        _columnIndex = value
      End Set
    End Property

    ''' <summary>
    ''' The value 2 makes DrawHiddenValue mark the span from HiddenValueX1 to HiddenValueX2 instead
    ''' of the label's own bounds.
    ''' </summary>
    Private _hiddenValue As Integer
    Public Property HiddenValue() As Integer
      Get
        Return _hiddenValue
      End Get
      Set(ByVal value As Integer)
        _hiddenValue = value
      End Set
    End Property

    ''' <summary>
    ''' Unzoomed x coordinate where the marked span starts when HiddenValue is 2; HiddenValueX2 is
    ''' where it ends.
    ''' </summary>
    Private _hiddenValueX1 As Integer
    Public Property HiddenValueX1() As Integer
      Get
        Return _hiddenValueX1
      End Get
      Set(ByVal value As Integer)
        _hiddenValueX1 = value
      End Set
    End Property

    Private _hiddenValueX2 As Integer
    Public Property HiddenValueX2() As Integer
      Get
        Return _hiddenValueX2
      End Get
      Set(ByVal value As Integer)
        _hiddenValueX2 = value
      End Set
    End Property

    Public Sub New()
    End Sub

    ''' <summary>
    ''' Measures the width first and then the height, because CalculateHeight wraps the text to
    ''' whatever Width holds.
    ''' </summary>
    Public Sub New(ByVal text As String, ByVal font As Font, ByVal color As Color)
      _text = text
      _font = font
      _color = color

      Width = CalculateWidth()
      Height = CalculateHeight()
    End Sub

    ''' <summary>
    ''' Keeps the supplied width and measures only the height, so text longer than that width is
    ''' measured over several lines.
    ''' </summary>
    Public Sub New(ByVal text As String, ByVal font As Font, ByVal color As Color, ByVal width As Integer)
      _text = text
      _font = font
      _color = color
      _width = width

      Height = CalculateHeight()
    End Sub

    ''' <summary>
    ''' Replaces the font reference without disposing the previous font.
    ''' </summary>
    Public Sub RefreshFormat(ByVal font As Font, ByVal color As Color)
      Me.Font = font
      Me.Color = color
    End Sub

    Public Sub ChangeFontToUnderlineStyle()
      ' Builds a new font with underline added to the current style; Font must not be Nothing
      ' here, and the previous font is replaced without being disposed.
      Dim newStyle As FontStyle = Font.Style + FontStyle.Underline
      Dim underlinedFont As New Font(Font.Name, Font.Size, newStyle)
      Font = underlinedFont
    End Sub

#End Region

#Region "Measure"
    ''' <summary>
    ''' The order matters, because CalculateHeight reads the Width that CalculateWidth has just
    ''' stored. Both results are kept in the properties, so the return values can be ignored.
    ''' </summary>
    Public Sub CalculateDimensions()
      CalculateWidth()
      CalculateHeight()
    End Sub

    Public Function CalculateWidth() As Integer
      Width = Utilities.GetStringWidth(_text, _font)
      Return Width
    End Function

    ''' <summary>
    ''' Returns the measurement without storing it in Width.
    ''' </summary>
    Public Function ExactWidth() As Integer
      Return Utilities.GetStringWidthExact(_text, _font)
    End Function

    Public Function CalculateHeight() As Integer
      ' The result depends on the stored Width, so call CalculateWidth or set Width before calling
      ' this.
      Height = Utilities.GetStringHeight(_text, _font, Width)
      Return Height
    End Function
#End Region

#Region "Draw"
    Public Sub Draw(ByVal graphics As Graphics, ByVal offsetLeft As Integer, ByVal offsetTop As Integer, ByVal zoom As Single, ByVal myStringFormat As StringFormat, ByVal drawKey As Boolean)
      If graphics Is Nothing Then Throw New ArgumentNullException("graphics")
      If myStringFormat Is Nothing Then Throw New ArgumentNullException("stringFormat")

      If Not Visible Then
        Exit Sub
      End If

      ' Circled labels are drawn entirely by DrawInEllipse, which takes no drawKey and so never
      ' draws the answer circle.
      If DrawInCircle = True Then
        DrawInEllipse(graphics, offsetLeft, offsetTop, zoom, myStringFormat)
        Exit Sub
      End If

      Dim solidBrush As New SolidBrush(Color)
      Dim pen As New Pen(Color)

      Dim myFont As Font = Nothing
      ' Reading Font.Name throws NullReferenceException when Font is Nothing. The fallback size is
      ' fixed at 14 and is not multiplied by zoom.
      Try
        myFont = New Font(Font.Name, Font.Size * zoom, Font.Style)
      Catch ex As NullReferenceException
        myFont = FontUtilities.GetFullStyleSansSerifFont(14)
      End Try

      ' Scales by zoom and then shifts by the scroll offset: Left 50, zoom 1.5 and offsetLeft 20
      ' give 55.
      Dim left As Single = Me.Left * zoom - offsetLeft
      Dim top As Single = Me.Top * zoom - offsetTop
      Dim width As Single = Me.Width * zoom
      Dim height As Single = Me.Height * zoom
      Dim rectangle As New RectangleF(left, top, width, height)

      ' The clone takes the label's alignment and the NoWrap flag, so the caller's shared format
      ' is left unchanged; the clone is disposed at the end.
      Dim clonedStringFormat As StringFormat = CType(myStringFormat.Clone(), StringFormat)
      clonedStringFormat.Alignment = Alignment
      clonedStringFormat.LineAlignment = LineAlignment
      KeepMeasuredLineWhole(clonedStringFormat)
      graphics.DrawString(Text, myFont, solidBrush, rectangle, clonedStringFormat)

      ' The answer circle is the ellipse inscribed in the text rectangle, so a wide, short label
      ' gets a flat ellipse.
      If drawKey AndAlso Me.DrawAnswerCircle Then
        Dim redPen As New Pen(KeyColor)
        graphics.DrawEllipse(redPen, rectangle)
        redPen.Dispose()
      End If

      solidBrush.Dispose()
      pen.Dispose()
      myFont.Dispose()
      clonedStringFormat.Dispose()
    End Sub

    ''' <summary>
    ''' Draws the text turned a quarter turn so that it reads from bottom to top, anchored at the
    ''' label's Left shifted left by its height.
    ''' </summary>
    Public Sub DrawRotated(ByVal graphics As Graphics, ByVal offsetLeft As Integer, ByVal offsetTop As Integer, ByVal zoom As Single, ByVal myStringFormat As StringFormat, ByVal drawKey As Boolean, ByVal angle As Single)
      If graphics Is Nothing Then Throw New ArgumentNullException("graphics")
      If myStringFormat Is Nothing Then Throw New ArgumentNullException("stringFormat")
      If Visible = False Then
        Exit Sub
      End If

      Dim solidBrush As New SolidBrush(Color)

      Dim myFont As Font = Nothing
      Try
        myFont = New Font(Font.Name, Font.Size * zoom, Font.Style)
      Catch ex As NullReferenceException
        myFont = FontUtilities.GetFullStyleSansSerifFont(14)
      End Try

      Dim left As Single = Me.Left * zoom - offsetLeft
      Dim top As Single = Me.Top * zoom - offsetTop
      Dim width As Single = Me.Width * zoom
      Dim height As Single = Me.Height * zoom

      Dim clonedStringFormat As StringFormat = CType(myStringFormat.Clone(), StringFormat)
      clonedStringFormat.Alignment = Alignment
      clonedStringFormat.LineAlignment = LineAlignment

      ' Save and Restore bracket the translation and rotation, so drawing done afterwards on the
      ' same Graphics is not rotated.
      Dim graphicsState As GraphicsState = graphics.Save()
      graphics.TranslateTransform(left - height, top)
      graphics.RotateTransform(270)
      graphics.TextRenderingHint = System.Drawing.Text.TextRenderingHint.AntiAlias
      ' Drawn from a point rather than into a rectangle, so the text is not wrapped to Width and
      ' the alignments act relative to that point.
      graphics.DrawString(Text, myFont, solidBrush, 0, 0, clonedStringFormat)
      graphics.Restore(graphicsState)

      solidBrush.Dispose()
      myFont.Dispose()
      clonedStringFormat.Dispose()
    End Sub

    ''' <summary>
    ''' Always draws the box outline, but draws the text only when drawKey is True, so the question
    ''' page shows an empty box and the answer key fills it.
    ''' </summary>
    Public Sub DrawInBox(ByVal graphics As Graphics, ByVal offsetLeft As Integer, ByVal offsetTop As Integer, ByVal zoom As Single, ByVal myStringFormat As StringFormat, ByVal drawKey As Boolean)
      If graphics Is Nothing Then Throw New ArgumentNullException("graphics")
      If myStringFormat Is Nothing Then Throw New ArgumentNullException("stringFormat")

      If Not Visible Then
        Exit Sub
      End If

      Dim solidBrush As New SolidBrush(Color)
      Dim pen As New Pen(Color)

      ' CInt rounds to the nearest whole number, with ties going to the even number (2.5 gives 2),
      ' so the box lands on whole pixels.
      Dim x As Integer = CInt(Me.Left * zoom - offsetLeft)
      Dim y As Integer = CInt(Me.Top * zoom - offsetTop)
      Dim width As Integer = CInt(Me.Width * zoom)
      Dim height As Integer = CInt(Me.Height * zoom)
      Dim rectangle As New Rectangle(x, y, width, height)
      graphics.DrawRectangle(pen, rectangle)

      If drawKey Then
        Dim myFont As Font = Nothing
        Try
          myFont = New Font(Font.Name, Font.Size * zoom, Font.Style)
        Catch ex As NullReferenceException
          myFont = FontUtilities.GetFullStyleSansSerifFont(14)
        End Try
        Dim clonedStringFormat As StringFormat = CType(myStringFormat.Clone(), StringFormat)
        clonedStringFormat.Alignment = Me.Alignment
        clonedStringFormat.LineAlignment = Me.LineAlignment
        KeepMeasuredLineWhole(clonedStringFormat)
        graphics.DrawString(Text, myFont, solidBrush, rectangle, clonedStringFormat)
        myFont.Dispose()
        clonedStringFormat.Dispose()
      End If

      solidBrush.Dispose()
      pen.Dispose()
    End Sub

    ''' <summary>
    ''' Draws a circle whose diameter is Width, since the height is also taken from Width, starting
    ''' at Left and Top. It then centres the text rectangle vertically inside the circle.
    ''' </summary>
    Public Sub DrawInEllipse(ByVal graphics As Graphics, ByVal offsetLeft As Integer, ByVal offsetTop As Integer, ByVal zoom As Single, ByVal myStringFormat As StringFormat)
      If graphics Is Nothing Then Throw New ArgumentNullException("graphics")
      If myStringFormat Is Nothing Then Throw New ArgumentNullException("stringFormat")
      If Not Visible Then
        Exit Sub
      End If

      Dim solidBrush As New SolidBrush(Color)
      Dim pen As New Pen(Color)

      Dim myFont As Font = Nothing
      Try
        myFont = New Font(Font.Name, Font.Size * zoom, Font.Style)
      Catch ex As NullReferenceException
        myFont = FontUtilities.GetFullStyleSansSerifFont(14)
      End Try

      Dim left As Single = Me.Left * zoom - offsetLeft
      Dim top As Single = Me.Top * zoom - offsetTop
      Dim width As Single = Me.Width * zoom
      Dim height As Single = Me.Width * zoom
      Dim rectangle As New RectangleF(left, top, width, height)
      graphics.DrawEllipse(pen, rectangle)

      left = Me.Left * zoom - offsetLeft
      ' Moves the text down by half the difference between Width and Height. With Top 100, Width
      ' 40, Height 20, zoom 1 and offset 0, the text starts at 110, so its middle at 120 matches
      ' the circle's centre.
      top = CSng((Me.Top + Me.Width / 2 - Me.Height / 2) * zoom - offsetTop)
      width = Me.Width * zoom
      height = Me.Height * zoom
      rectangle = New RectangleF(left, top, width, height)
      Dim clonedStringFormat As StringFormat = CType(myStringFormat.Clone(), StringFormat)
      clonedStringFormat.Alignment = Alignment
      clonedStringFormat.LineAlignment = LineAlignment
      KeepMeasuredLineWhole(clonedStringFormat)
      graphics.DrawString(Text, myFont, solidBrush, rectangle, clonedStringFormat)

      solidBrush.Dispose()
      pen.Dispose()
      myFont.Dispose()
      clonedStringFormat.Dispose()
    End Sub

    ''' <summary>
    ''' Draws only the KeyColor circle, with diameter Width, and checks neither Visible nor the
    ''' text.
    ''' </summary>
    Public Sub DrawAnswerEllipse(ByVal graphics As Graphics, ByVal offsetLeft As Integer, ByVal offsetTop As Integer, ByVal zoom As Single)
      If graphics Is Nothing Then Throw New ArgumentNullException("graphics")

      Dim redPen As New Pen(KeyColor)
      Dim left As Single = Me.Left * zoom - offsetLeft
      Dim top As Single = Me.Top * zoom - offsetTop
      Dim width As Single = Me.Width * zoom
      Dim height As Single = Me.Width * zoom
      Dim rectangle As New RectangleF(left, top, width, height)
      graphics.DrawEllipse(redPen, rectangle)
      redPen.Dispose()
    End Sub

    ''' <summary>
    ''' Lays out the text in KeyColor when drawKey is True and with a transparent brush otherwise,
    ''' so the answer keeps its place but stays unseen. It then marks the spot in lineColor: style 0
    ''' draws an underline, style 1 draws a box, and any other value draws no mark.
    ''' </summary>
    Public Sub DrawHiddenValue(ByVal graphics As Graphics, ByVal offsetLeft As Integer, ByVal offsetTop As Integer, ByVal zoom As Single, ByVal myStringFormat As StringFormat, ByVal hiddenValueStyle As Integer, ByVal drawKey As Boolean, ByVal lineColor As System.Drawing.Color)
      If graphics Is Nothing Then Throw New ArgumentNullException("graphics")
      If myStringFormat Is Nothing Then Throw New ArgumentNullException("stringFormat")

      If Not Visible Then
        Exit Sub
      End If

      Dim solidBrush As SolidBrush = Nothing
      Dim pen As New Pen(lineColor)

      Dim myFont As Font = Nothing
      Try
        myFont = New Font(Font.Name, Font.Size * zoom, Font.Style)
      Catch ex As NullReferenceException
        myFont = FontUtilities.GetFullStyleSansSerifFont(14)
      End Try

      Dim left As Single = Me.Left * zoom - offsetLeft
      Dim top As Single = Me.Top * zoom - offsetTop
      Dim width As Single = Me.Width * zoom
      Dim height As Single = Me.Height * zoom
      Dim rectangle As New RectangleF(left, top, width, height)
      Dim clonedStringFormat As StringFormat = CType(myStringFormat.Clone(), StringFormat)
      clonedStringFormat.Alignment = Alignment
      clonedStringFormat.LineAlignment = LineAlignment
      KeepMeasuredLineWhole(clonedStringFormat)

      If drawKey Then
        solidBrush = New SolidBrush(KeyColor)
      Else
        solidBrush = New SolidBrush(Color.Transparent)
      End If
      graphics.DrawString(Text, myFont, solidBrush, rectangle, clonedStringFormat)

      ' Marks between the two stored x coordinates, over the label's full height.
      If Me.HiddenValue = 2 Then
        Dim x1 As Integer = CInt(Me.HiddenValueX1 * zoom - offsetLeft)
        Dim x2 As Integer = CInt(Me.HiddenValueX2 * zoom - offsetLeft)
        Dim y1 As Integer = CInt(Me.Top * zoom - offsetTop)
        Dim y2 As Integer = CInt((Me.Top + Me.Height) * zoom - offsetTop)
        Dim r As Rectangle = New Rectangle(x1, y1, x2 - x1, y2 - y1)
        Select Case hiddenValueStyle
          Case 0
            graphics.DrawLine(pen, x1, y2, x2, y2)
          Case 1
            graphics.DrawRectangle(pen, r)
        End Select
      Else
        ' Marks the label's own bounds, widened: the mark starts 1 unit right of Left and ends 3
        ' units past the right edge. With Left 10, Width 30, zoom 2 and offset 0 it runs from 22
        ' to 86, while the text box runs from 20 to 80.
        left = (Me.Left + 1) * zoom - offsetLeft
        top = Me.Top * zoom - offsetTop
        width = (Me.Width + 2) * zoom
        height = Me.Height * zoom
        Select Case hiddenValueStyle
          Case 0
            graphics.DrawLine(pen, left, top + height, left + width, top + height)
          Case 1
            graphics.DrawRectangle(pen, left, top, width, height)
        End Select
      End If


      solidBrush.Dispose()
      pen.Dispose()
      myFont.Dispose()
      clonedStringFormat.Dispose()
    End Sub

    ''' <summary>
    ''' Text that was measured to fit Width on one line is drawn on one line. Drawn at a zoom, its
    ''' glyph widths are rounded to whole pixels of the zoomed font and can come out a pixel wider
    ''' than Width * zoom, which would wrap "of" to "o". Longer text still wraps at the width.
    ''' </summary>
    Private Sub KeepMeasuredLineWhole(ByVal format As StringFormat)
      ' Text is measured at its unzoomed size against the unzoomed Width, and NoWrap is added to
      ' the format's existing flags rather than replacing them.
      If Font Is Nothing OrElse String.IsNullOrEmpty(Text) Then Exit Sub
      If Utilities.GetStringWidthNoBuffer(Text, Font) <= Width Then
        format.FormatFlags = format.FormatFlags Or StringFormatFlags.NoWrap
      End If
    End Sub
#End Region

    ''' <summary>
    ''' Shallow copy: the clone shares the same Font object, so disposing either label disposes the
    ''' font the other still draws with.
    ''' </summary>
    Public Function Clone() As Object Implements System.ICloneable.Clone
      Return Me.MemberwiseClone()
    End Function

#Region "IDisposable Implementation"

    Private disposedValue As Boolean

    ''' <summary>
    ''' Disposes only the Font. Because disposedValue is set after the first call, later calls do
    ''' nothing.
    ''' </summary>
    Protected Overridable Sub Dispose(ByVal disposing As Boolean)
      If Not Me.disposedValue Then
        If disposing Then
          If _font IsNot Nothing Then _font.Dispose()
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
