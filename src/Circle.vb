''' <summary>
''' Draws a circle figure with a horizontal diameter or radius line and a centred text value above
''' that line, scaled by a zoom factor and shifted by an offset. Size, position, colour, font and
''' the shown text are plain properties read only at draw time. The circle owns its font: Clone
''' gives the copy its own font and Dispose releases it.
''' </summary>
Public Class Circle
	Implements ICloneable
	Implements IDisposable

    Public Sub New()

    End Sub

#Region "member variables"

    ''' <summary>
    ''' Default size 160 by 160 in unzoomed units; Draw fits the ellipse into this box, so unequal
    ''' values give an oval.
    ''' </summary>
    Private _width As Integer = 160
    Private _height As Integer = 160


    Private _left As Integer
    Private _top As Integer

    Private _radius As Integer = 5
    Private _font As New System.Drawing.Font(System.Drawing.FontFamily.GenericSansSerif, 12.0F)
    Private _color As System.Drawing.Color = System.Drawing.Color.Black

    ''' <summary>
    ''' Chooses whether Draw puts a full diameter or a half-width radius line under the text.
    ''' </summary>
    Private _displayedValue As CirclesDisplayedValuesEnumeration = CirclesDisplayedValuesEnumeration.Diameter
    Private _value As String = String.Empty

#End Region

#Region "properties"


    Public Property Width() As Integer
        Get
            Return _width
        End Get
        Set(ByVal value As Integer)
            _width = value
        End Set
    End Property

    Public Property Height() As Integer
        Get
            Return _height
        End Get
        Set(ByVal value As Integer)
            _height = value
        End Set
    End Property

    Public Property Left() As Integer
        Get
            Return _left
        End Get
        Set(ByVal value As Integer)
            _left = value
        End Set
    End Property

    Public Property Top() As Integer
        Get
            Return _top
        End Get
        Set(ByVal value As Integer)
            _top = value
        End Set
    End Property

    Public Property Radius() As Integer
        Get
            Return _radius
        End Get
        Set(ByVal value As Integer)
            _radius = value
        End Set
    End Property

    Public Property Font() As System.Drawing.Font
        Get
            Return _font
        End Get
        Set(ByVal value As System.Drawing.Font)
            _font = value
        End Set
    End Property

    Public Property Color() As System.Drawing.Color
        Get
            Return _color
        End Get
        Set(ByVal value As System.Drawing.Color)
            _color = value
        End Set
    End Property

    Public Property DisplayedValue() As CirclesDisplayedValuesEnumeration
        Get
            Return _displayedValue
        End Get
        Set(ByVal value As CirclesDisplayedValuesEnumeration)
            _displayedValue = value
        End Set
    End Property

    Public Property Value() As String
        Get
            Return _value
        End Get
        Set(ByVal value As String)
            _value = value
        End Set
    End Property

#End Region

#Region "methods"


    ''' <summary>
    ''' Positions are zoomed first and the offset subtracted after, so offsets are in zoomed units:
    ''' Left 100, zoom 1.5 and offsetLeft 20 give a drawn left of 130. Both argument checks come
    ''' before any pen or font is created.
    ''' </summary>
    Public Sub Draw(ByVal graphics As System.Drawing.Graphics, ByVal zoom As Single, ByVal offsetLeft As Integer, ByVal offsetTop As Integer, ByVal myStringFormat As System.Drawing.StringFormat)
        If graphics Is Nothing Then
            Throw New System.ArgumentNullException("graphics")
        End If
        If myStringFormat Is Nothing Then
            Throw New System.ArgumentNullException("stringFormat")
        End If

        Dim pen As System.Drawing.Pen = New System.Drawing.Pen(Me.Color, 1.0F)

        ' A scaled copy of the font is made per call so the stored font keeps its unzoomed size.
        Dim font As Drawing.Font = New Drawing.Font(Me.Font.Name, Me.Font.Size * zoom, Me.Font.Style)

        Dim width As Integer
        Dim height As Integer
        Dim left As Integer
        Dim top As Integer

        left = CType(Me.Left * zoom - offsetLeft, Integer)
        top = CType(Me.Top * zoom - offsetTop, Integer)
        width = CType(Me.Width * zoom, Integer)
        height = CType(Me.Height * zoom, Integer)

        Dim rect As New Drawing.Rectangle(left, top, width, height)
        'draw the rectangle
        graphics.DrawEllipse(pen, rect)

        'if desired, draw the diameter
        Dim labelMaxWidth As Integer = CType(Utilities.GetStringWidth(Me.Value, Me.Font) * zoom, Integer)
        ' labelMaxWidth starts as the zoomed text width and is widened to the line's length. A
        ' diameter spans the full zoomed width through the vertical centre; a radius runs from the
        ' left edge to the centre. With any other value the coordinates stay 0.
        Dim lineX1, lineX2, lineY1, lineY2 As Integer
        Select Case Me.DisplayedValue
            Case CirclesDisplayedValuesEnumeration.Diameter
                lineX1 = left
                lineY1 = top + (height \ 2)
                lineX2 = left + width
                lineY2 = top + (height \ 2)
                If width > labelMaxWidth Then labelMaxWidth = width
            Case CirclesDisplayedValuesEnumeration.Radius
                lineX1 = left
                lineY1 = top + (height \ 2)
                lineX2 = left + (width \ 2)
                lineY2 = top + (height \ 2)
                If (width \ 2) > labelMaxWidth Then labelMaxWidth = (width \ 2)
        End Select
        graphics.DrawLine(pen, lineX1, lineY1, lineX2, lineY2)

        'draw the value
        Dim br As New Drawing.SolidBrush(Me.Color)
        Dim labelHeight As Integer
        Dim labelLeft, labelTop As Integer
        Dim drawFormat As System.Drawing.StringFormat
        Dim labelRect As Rectangle

        labelHeight = CType(Utilities.GetStringHeight(Me.Value, Me.Font, width) * zoom, Integer)
        ' The label box is centred on the line's midpoint and its bottom sits on the line, so the
        ' text appears just above it; e.g. a diameter from 130 to 370 with a 240-wide box gives
        ' labelLeft 130.
        labelLeft = ((lineX1 + lineX2) \ 2) - (labelMaxWidth \ 2)
        labelTop = lineY1 - labelHeight

        ' A clone is changed so the caller's StringFormat keeps its own alignment.
        drawFormat = CType(myStringFormat.Clone(), System.Drawing.StringFormat)
        drawFormat.Alignment = System.Drawing.StringAlignment.Center
        drawFormat.LineAlignment = System.Drawing.StringAlignment.Center

        labelRect = New Rectangle(labelLeft, labelTop, labelMaxWidth, labelHeight)

        graphics.DrawString(Me.Value, font, br, labelRect, drawFormat)

        ' Pen, brush, font and format are created on each call and released here.
        br.Dispose()
        drawFormat.Dispose()

        pen.Dispose()
        font.Dispose()

    End Sub

#End Region

#Region " ICloneable Members "

    Public Function Clone() As Object Implements System.ICloneable.Clone

        ' The clone gets its own copy of _font, so disposing either circle leaves the other's font
        ' usable.
        Dim myClone As Circle = CType(Me.MemberwiseClone, Circle)
        If Me._font IsNot Nothing Then myClone._font = CType(Me._font.Clone(), System.Drawing.Font)

        Return myClone

    End Function

#End Region

#Region " IDisposable Members "


	''' <summary>
	''' Disposes the font only once and only when called with disposing True; the flag is set either
	''' way so later calls do nothing.
	''' </summary>
	Protected Overridable Overloads Sub Dispose(ByVal disposing As Boolean)
		If Not Me.disposedValue Then
			If disposing Then
				'dispose managed objects
				Me._font.Dispose()

			End If
		End If
		Me.disposedValue = True
	End Sub

	' Dim disposed so that multiple calls don't cause problems.
	Private disposedValue As Boolean

	''' <summary>
	''' GC.SuppressFinalize tells the runtime no finalizer work remains for this object.
	''' </summary>
	Public Overloads Sub Dispose() Implements IDisposable.Dispose
		Me.Dispose(True)
		GC.SuppressFinalize(Me)
	End Sub

#End Region

End Class
