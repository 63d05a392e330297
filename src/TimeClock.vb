' Two positioned clock widgets, one analog and one digital, hold an hour and a minute and render
' onto a Graphics surface, scaled by a zoom factor and shifted by scroll offsets. Callers set the
' time through the constructor or Update, then call Refresh to rebuild derived state, then call
' Draw. For the analog clock that state is the face metafile and the AM/PM text; for the digital
' clock it is the formatted time string and the box height. Passing drawKey uses KeyColor and
' shows the hands or text even on an inactive clock. The analog clock owns its metafile and
' releases it on Refresh and Dispose.
Option Explicit On
Option Strict On

Imports System.Drawing.Imaging
Imports System.Runtime.InteropServices

''' <summary>
''' Analog clock drawn as a square face image with hour and minute hands, plus an AM/PM label when
''' the clock type is Hour24; position and diameter are in unzoomed units.
''' </summary>
Public Class AnalogClock
    Implements ICloneable, IDisposable

    ''' <summary>
    ''' Hand lengths are fractions of the face radius, so the hands scale with Diameter and zoom.
    ''' </summary>
    Private Const MinuteHandLength As Double = 0.9
    Private Const HourHandLength As Double = 0.7

    ''' <summary>
    ''' Metafile owned by this instance; Refresh replaces it and Dispose releases it.
    ''' </summary>
    Private _clockFaceImage As Metafile
    Private _clockFace As Integer
    Private _clockType As TimeClockEnumeration
    ''' <summary>
    ''' Label drawn below the centre; only Refresh writes it, and only when ClockType is Hour24.
    ''' </summary>
    Private _amPM As String
    Private _active As Boolean
    ''' <summary>
    ''' Edge length of the square face, before zoom is applied.
    ''' </summary>
    Private _diameter As Integer = 160
    Private _left As Integer
    Private _top As Integer
    Private _minutes As Integer = 15
    Private _hour As Integer = 10
    Private _font As Font
    Private _color As Color = Color.Black
    Private _keyColor As Color = Color.Black

    Property ClockFaceImage() As Metafile
        Get
            Return _clockFaceImage
        End Get
        Set(ByVal value As Metafile)
            _clockFaceImage = value
        End Set
    End Property

    Property ClockFace() As Integer
        Get
            Return _clockFace
        End Get
        Set(ByVal value As Integer)
            _clockFace = value
        End Set
    End Property

    Property ClockType() As TimeClockEnumeration
        Get
            Return _clockType
        End Get
        Set(ByVal value As TimeClockEnumeration)
            _clockType = value
        End Set
    End Property

    Property AmPM() As String
        Get
            Return _amPM
        End Get
        Set(ByVal value As String)
            _amPM = value
        End Set
    End Property

    Property Active() As Boolean
        Get
            Return _active
        End Get
        Set(ByVal value As Boolean)
            _active = value
        End Set
    End Property

    Property Diameter() As Integer
        Get
            Return _diameter
        End Get
        Set(ByVal value As Integer)
            _diameter = value
        End Set
    End Property

    Property Left() As Integer
        Get
            Return _left
        End Get
        Set(ByVal value As Integer)
            _left = value
        End Set
    End Property

    Property Top() As Integer
        Get
            Return _top
        End Get
        Set(ByVal value As Integer)
            _top = value
        End Set
    End Property

    Property Minutes() As Integer
        Get
            Return _minutes
        End Get
        Set(ByVal value As Integer)
            _minutes = value
        End Set
    End Property

    Property Hour() As Integer
        Get
            Return _hour
        End Get
        Set(ByVal value As Integer)
            _hour = value
        End Set
    End Property

    Property Font() As Font
        Get
            Return _font
        End Get
        Set(ByVal value As Font)
            _font = value
        End Set
    End Property

    Property Color() As Color
        Get
            Return _color
        End Get
        Set(ByVal value As Color)
            _color = value
        End Set
    End Property

    Property KeyColor() As Color
        Get
            Return _keyColor
        End Get
        Set(ByVal value As Color)
            _keyColor = value
        End Set
    End Property


    ''' <summary>
    ''' The face image is not loaded here, so Refresh must run before the first Draw or the face is
    ''' missing.
    ''' </summary>
    Public Sub New(ByVal minutes As Integer, ByVal hour As Integer)


        Font = FontUtilities.GetFullStyleSansSerifFont(12.0F)

        'set time
        Me.Minutes = minutes
        Me.Hour = hour

    End Sub

    ''' <summary>
    ''' Only stores the values. Draw reads Hour and Minutes directly, so the hands follow at once,
    ''' but AmPM changes only after Refresh.
    ''' </summary>
    Public Sub Update(ByVal minutes As Integer, ByVal hour As Integer)

        Me.Minutes = minutes
        Me.Hour = hour

    End Sub

    Public Sub Refresh()

        ' Face indexes outside 0 to 3 fall back to the standard face. A new metafile is loaded
        ' on every call, and the previous one is disposed first.
        If _clockFaceImage IsNot Nothing Then
            _clockFaceImage.Dispose()
        End If
        Select Case ClockFace
            Case 0
                ClockFaceImage = Utilities.GetMetaImageFromAssembly("clockstandard.wmf")
            Case 1
                ClockFaceImage = Utilities.GetMetaImageFromAssembly("clockminimal.wmf")
            Case 2
                ClockFaceImage = Utilities.GetMetaImageFromAssembly("clockroman.wmf")
            Case 3
                ClockFaceImage = Utilities.GetMetaImageFromAssembly("clocknominutes.wmf")
            Case Else
                ClockFaceImage = Utilities.GetMetaImageFromAssembly("clockstandard.wmf")
        End Select

        ' Hour 9 gives the AM text and hour 15 the PM text; for any other clock type the previous
        ' AmPM value is left unchanged.
        If ClockType = TimeClockEnumeration.Hour24 Then
            If Hour < 12 Then
                AmPM = My.Resources.TimeAm
            Else
                AmPM = My.Resources.TimePm
            End If
        End If

    End Sub

    ''' <summary>
    ''' Draws the face into the zoomed rectangle, then the hour hand, the minute hand and, for
    ''' Hour24, the AM/PM label; the hands appear only when Active or drawKey is set.
    ''' </summary>
    Public Sub Draw(ByVal graphics As Graphics, ByVal zoom As Single, ByVal offsetLeft As Integer, ByVal offsetTop As Integer, _
                    ByVal myStringFormat As StringFormat, ByVal drawKey As Boolean)

        If graphics Is Nothing Then
            Throw New ArgumentNullException("graphics")
        End If

        If myStringFormat Is Nothing Then
            Throw New ArgumentNullException("stringFormat")
        End If

        Dim hourpen As Pen
        Dim minutepen As Pen
        Dim drawingRectangle As RectangleF
        Dim drawingRectangleHeight As Single

        'positions
        Dim drawLeft As Single = (Me.Left * zoom) - offsetLeft
        Dim drawTop As Single = (Me.Top * zoom) - offsetTop
        Dim drawWidth As Single = (Me.Diameter * zoom)

        'clock face
        drawingRectangleHeight = Me.Diameter * zoom
        drawingRectangle = New RectangleF(drawLeft, drawTop, drawWidth, drawingRectangleHeight)

        ' If the face cannot be drawn, these two exception types are swallowed, so the hands are
        ' still drawn over an empty area.
        Try
            graphics.DrawImage(Me.ClockFaceImage, drawingRectangle)
        Catch ex As ExternalException
        Catch ex As ArgumentException

        End Try

        ' Both pens start black; the colour and width are set later, only on the branch that
        ' actually draws the hands.
        minutepen = New Pen(Color.Black)
        hourpen = New Pen(Color.Black)

        minutepen.EndCap = Drawing2D.LineCap.ArrowAnchor
        minutepen.StartCap = Drawing2D.LineCap.RoundAnchor

        hourpen.EndCap = Drawing2D.LineCap.ArrowAnchor
        hourpen.StartCap = Drawing2D.LineCap.RoundAnchor

        'clock hands
        If Me.Active = True Or drawKey = True Then

            ' Integer division runs before zoom: Diameter 161 halves to 80, and zoom 1.5 gives a
            ' radius of 120.
            Dim diameterHalf As Integer = CInt((Me.Diameter \ 2) * zoom)
            Dim leftCenter As Integer = CInt((Me.Left * zoom) + diameterHalf - offsetLeft)
            Dim topCenter As Integer = CInt((Me.Top * zoom) + diameterHalf - offsetTop)

            Dim center As Point = New Point(leftCenter, topCenter)

            If (drawKey) Then
                minutepen.Color = Me.KeyColor
                hourpen.Color = Me.KeyColor
            Else
                minutepen.Color = Me.Color
                hourpen.Color = Me.Color
            End If

            ' Line widths scale with the radius: a radius of 80 gives a minute pen of about 2.67
            ' and an hour pen of 4.
            minutepen.Width = CSng(diameterHalf / 30)
            hourpen.Width = CSng(diameterHalf / 20)

            ' The hour hand is drawn first, so the thinner minute hand lies on top where the two
            ' overlap.
            Dim HourPoint As Point = GetPoint(GetHourDegrees(), (diameterHalf * HourHandLength), center)
            graphics.DrawLine(hourpen, center, HourPoint)

            Dim MinutePoint As Point = GetPoint(GetMinuteDegrees(), (diameterHalf * MinuteHandLength), center)
            graphics.DrawLine(minutepen, center, MinutePoint)

            If Me.ClockType = TimeClockEnumeration.Hour24 Then
                DrawAmPM(graphics, zoom, offsetLeft, offsetTop, myStringFormat, drawKey)
            End If

        End If

        minutepen.Dispose()
        hourpen.Dispose()

    End Sub

    ''' <summary>
    ''' The label is centred horizontally on the clock and its top sits 60% of the diameter below
    ''' the clock top. With Left 0, Diameter 160, zoom 1 and a text width of 20, the box starts at
    ''' 70, 96.
    ''' </summary>
    Public Sub DrawAmPM(ByVal graphics As Graphics, ByVal zoom As Single, ByVal offsetLeft As Integer, ByVal offsetTop As Integer, _
                ByVal myStringFormat As StringFormat, ByVal drawKey As Boolean)

        If graphics Is Nothing Then
            Throw New ArgumentNullException("graphics")
        End If

        If myStringFormat Is Nothing Then
            Throw New ArgumentNullException("stringFormat")
        End If

        Dim timeFont As Font
        Dim timeBrush As SolidBrush
        Dim timeStringFormat As StringFormat
        Dim timeRectangle As Rectangle

        If (drawKey) Then
            timeBrush = New SolidBrush(Me.KeyColor)
        Else
            timeBrush = New SolidBrush(Me.Color)
        End If

        timeFont = New Font(Me.Font.Name, Me.Font.Size * zoom, Me.Font.Style)
        ' The caller's format is cloned so that forcing centre alignment here does not alter it.
        timeStringFormat = CType(myStringFormat.Clone(), StringFormat)
        timeStringFormat.Alignment = StringAlignment.Center
        timeStringFormat.LineAlignment = StringAlignment.Center

        ' Text size is measured with the unzoomed font and then scaled, while drawing uses a font
        ' already scaled by zoom.
        Dim textWidth As Integer = CInt(Utilities.GetStringWidth(Me.AmPM, Me.Font) * zoom)
        Dim textHeight As Integer = CInt(Utilities.GetStringHeight(Me.AmPM, Me.Font, textWidth) * zoom)
        Dim textLeft As Integer = CInt((Me.Left + (Me.Diameter \ 2)) * zoom - (textWidth \ 2) - offsetLeft)
        Dim textTop As Integer = CInt((Me.Top + (Me.Diameter * 0.6)) * zoom - offsetTop)

        timeRectangle = New Rectangle(textLeft, textTop, textWidth, textHeight)

        graphics.DrawString(Me.AmPM, timeFont, timeBrush, timeRectangle, timeStringFormat)

        timeBrush.Dispose()
        timeFont.Dispose()
        timeStringFormat.Dispose()

    End Sub

    ''' <summary>
    ''' Angles follow the maths convention, with 0 degrees at three o'clock and positive values
    ''' counter-clockwise. Y is subtracted because screen Y grows downward: 90 degrees, radius 50
    ''' and centre 100,100 give 100,50.
    ''' </summary>
    Private Shared Function GetPoint(ByVal Degrees As Double, ByVal Radius As Double, ByVal Center As Point) As Point

        Dim radians As Double = Degrees * (Math.PI / 180)
        Dim p As New Point
        p.X = CInt(Center.X + Math.Round(Radius * Math.Cos(radians)))
        p.Y = CInt(Center.Y - Math.Round(Radius * Math.Sin(radians)))

        Return p

    End Function

    ''' <summary>
    ''' Each hour is 30 degrees and minutes move the hand between hours. At 3:30, 3.5 / 3 * 90 =
    ''' 105, so 90 - 105 = -15 degrees, just below three o'clock. Hour 15 gives -360, the same
    ''' direction as hour 3.
    ''' </summary>
    Private Function GetHourDegrees() As Double
        Return 90.0 - _
                ((CDbl(Me.Hour) + (CDbl(Me.Minutes) / 60)) / 3.0 * 90.0)
    End Function

    ''' <summary>
    ''' Each minute is 6 degrees: minute 15 gives 0, which is three o'clock, and minute 30 gives
    ''' -90, which is six o'clock.
    ''' </summary>
    Private Function GetMinuteDegrees() As Double
        Return 90.0 - _
               ((CDbl(Me.Minutes) / 15) * 90.0)
    End Function

    ''' <summary>
    ''' MemberwiseClone shares reference fields such as Font with the original; the metafile alone
    ''' is copied, so disposing one clock leaves the other's face intact.
    ''' </summary>
    Public Function Clone() As Object Implements System.ICloneable.Clone

        Dim NewClock As AnalogClock
        NewClock = CType(Me.MemberwiseClone(), AnalogClock)

        Try
            NewClock.ClockFaceImage = CType(Me.ClockFaceImage.Clone(), Metafile)
        Catch ex As OutOfMemoryException
        End Try

        Return NewClock

    End Function

#Region "Disposal Code"
    ''' <summary>
    ''' Set after the first Dispose so that later calls release nothing twice.
    ''' </summary>
    Private disposedValue As Boolean = False        ' To detect redundant calls

    ' IDisposable
    Protected Overridable Sub Dispose(ByVal disposing As Boolean)
        ' The metafile is released only on an explicit Dispose (disposing True), not when called
        ' with False.
        If Not Me.disposedValue Then
            If disposing Then
                If _clockFaceImage IsNot Nothing Then
                    _clockFaceImage.Dispose()
                End If
            End If
        End If

        Me.disposedValue = True
    End Sub

#Region " IDisposable Support "
    ' Do not change this code.  Put cleanup code in Dispose(ByVal disposing As Boolean) above.
    Public Sub Dispose() Implements IDisposable.Dispose
        ' Do not change this code.  Put cleanup code in Dispose(ByVal disposing As Boolean) above.
        Dispose(True)
        ' Suppressing finalization is harmless here, since all cleanup has already run in
        ' Dispose(True).
        GC.SuppressFinalize(Me)
    End Sub
#End Region
#End Region

End Class

''' <summary>
''' Digital clock drawn as an outlined box of caller-set Width, with the time text centred inside
''' it; Refresh derives both the text and the box Height.
''' </summary>
Public Class DigitalClock
    Implements ICloneable

    Private _active As Boolean
    Private _clockType As TimeClockEnumeration
    ''' <summary>
    ''' Chooses between the colon and no-colon forms, and is read only when ClockType is Hour24.
    ''' </summary>
    Private _format24Hour As TimeFormat24HourEnumeration
    ''' <summary>
    ''' Set by the caller; Refresh wraps the text to this width when it measures Height.
    ''' </summary>
    Private _width As Integer
    Private _height As Integer
    Private _left As Integer
    Private _top As Integer
    Private _minutes As Integer = 15
    Private _hour As Integer = 10
    ''' <summary>
    ''' Replaced by Refresh, which builds the string from Hour and Minutes.
    ''' </summary>
    Private _time As String = "10:10"
    Private _font As Font
    Private _color As Color = Color.Black
    Private _keyColor As Color = Color.Black


    Public Property Active() As Boolean
        Get
            Return _active
        End Get
        Set(ByVal value As Boolean)
            _active = value
        End Set
    End Property

    Property ClockType() As TimeClockEnumeration
        Get
            Return _clockType
        End Get
        Set(ByVal value As TimeClockEnumeration)
            _clockType = value
        End Set
    End Property

    Property Format24Hour() As TimeFormat24HourEnumeration
        Get
            Return _format24Hour
        End Get
        Set(ByVal value As TimeFormat24HourEnumeration)
            _format24Hour = value
        End Set
    End Property

    Property Width() As Integer
        Get
            Return _width
        End Get
        Set(ByVal value As Integer)
            _width = value
        End Set
    End Property

    Property Height() As Integer
        Get
            Return _height
        End Get
        Set(ByVal value As Integer)
            _height = value
        End Set
    End Property

    Property Left() As Integer
        Get
            Return _left
        End Get
        Set(ByVal value As Integer)
            _left = value
        End Set
    End Property

    Property Top() As Integer
        Get
            Return _top
        End Get
        Set(ByVal value As Integer)
            _top = value
        End Set
    End Property

    Property Minutes() As Integer
        Get
            Return _minutes
        End Get
        Set(ByVal value As Integer)
            _minutes = value
        End Set
    End Property

    Property Hour() As Integer
        Get
            Return _hour
        End Get
        Set(ByVal value As Integer)
            _hour = value
        End Set
    End Property

    Property Time() As String
        Get
            Return _time
        End Get
        Set(ByVal value As String)
            _time = value
        End Set
    End Property

    Property Font() As Font
        Get
            Return _font
        End Get
        Set(ByVal value As Font)
            _font = value
        End Set
    End Property
    
    Property Color() As Color
        Get
            Return _color
        End Get
        Set(ByVal value As Color)
            _color = value
        End Set
    End Property

    Property KeyColor() As Color
        Get
            Return _keyColor
        End Get
        Set(ByVal value As Color)
            _keyColor = value
        End Set
    End Property

    ''' <summary>
    ''' Time and Height stay at their defaults until Refresh runs.
    ''' </summary>
    Public Sub New(ByVal minutes As Integer, ByVal hour As Integer)

        Font = FontUtilities.GetFullStyleSansSerifFont(12.0F)

        'set time
        Me.Minutes = minutes
        Me.Hour = hour

    End Sub

    Public Sub Update(ByVal minutes As Integer, ByVal hour As Integer)

        Me.Minutes = minutes
        Me.Hour = hour

    End Sub

    ''' <summary>
    ''' Minutes are always padded to two digits, but hours only for Hour24. So 9:05 gives "9:05" for
    ''' other clock types, "09:05" for Hour24 and "0905" with NoColon. Height is the measured text
    ''' height plus 10%, so 30 becomes 33.
    ''' </summary>
    Public Sub Refresh()

        Dim sMinutes As String
        Dim sHour As String

        sMinutes = String.Empty
        sHour = String.Empty

        If (Me.Minutes < 10) Then
            sMinutes = CStr(0) & CStr(Me.Minutes)
        Else
            sMinutes = CStr(Me.Minutes)
        End If

        If Me.ClockType = TimeClockEnumeration.Hour24 Then
            If (Me.Hour < 10) Then
                sHour = CStr(0) & CStr(Me.Hour)
            Else
                sHour = CStr(Me.Hour)
            End If
        Else
            sHour = CStr(Me.Hour)
        End If
        
        ' Both conditions are evaluated, but only Hour24 combined with NoColon drops the colon.
        If Me.ClockType = TimeClockEnumeration.Hour24 And Me.Format24Hour = TimeFormat24HourEnumeration.NoColon Then
            Me.Time = sHour & sMinutes
        Else
            Me.Time = sHour & ":" & sMinutes
        End If

        'outer rectangle height
        Me.Height = Utilities.GetStringHeight(Me.Time, Me.Font, Me.Width)
        'add space to appearance
        Me.Height += CInt((Me.Height * 0.1))

    End Sub

    ''' <summary>
    ''' The outline is always drawn; the time text is drawn only when Active or drawKey is set, and
    ''' Refresh must have run first to set Time and Height.
    ''' </summary>
    Public Sub Draw(ByVal graphics As Graphics, ByVal zoom As Single, ByVal offsetLeft As Integer, ByVal offsetTop As Integer, _
                   ByVal myStringFormat As StringFormat, ByVal drawKey As Boolean)

        If graphics Is Nothing Then
            Throw New ArgumentNullException("graphics")
        End If

        If myStringFormat Is Nothing Then
            Throw New ArgumentNullException("stringFormat")
        End If

        Dim timeFont As Font
        ' The outline always uses Color; KeyColor affects only the text brush.
        Dim timePen As New Pen(Me.Color, 1.0F)
        Dim timeBrush As SolidBrush
        Dim timeStringFormat As StringFormat

        Dim timeRectangle As Rectangle
        Dim drawTop As Integer
        Dim drawLeft As Integer
        Dim drawWidth As Integer
        Dim drawHeight As Integer

        If (drawKey) Then
            timeBrush = New SolidBrush(Me.KeyColor)
        Else
            timeBrush = New SolidBrush(Me.Color)
        End If

        timeFont = New Font(Me.Font.Name, Me.Font.Size * zoom, Me.Font.Style)
        timeStringFormat = CType(myStringFormat.Clone(), StringFormat)
        timeStringFormat.Alignment = StringAlignment.Center
        timeStringFormat.LineAlignment = StringAlignment.Center

        ' Same mapping as the analog clock: each value is zoomed first, then the scroll offset is
        ' subtracted.
        drawLeft = CInt((Me.Left * zoom) - offsetLeft)
        drawTop = CInt((Me.Top * zoom) - offsetTop)
        drawWidth = CInt(Me.Width * zoom)
        drawHeight = CInt(Me.Height * zoom)
        timeRectangle = New Rectangle(drawLeft, drawTop, drawWidth, drawHeight)

        graphics.DrawRectangle(timePen, timeRectangle)

        If Me.Active = True Or drawKey = True Then
            graphics.DrawString(Me.Time, timeFont, timeBrush, timeRectangle, timeStringFormat)
        End If

        timeBrush.Dispose()
        timePen.Dispose()
        timeFont.Dispose()
        timeStringFormat.Dispose()

    End Sub

    ''' <summary>
    ''' A shallow copy; Font and all other fields are shared or copied as MemberwiseClone leaves
    ''' them.
    ''' </summary>
    Public Function Clone() As Object Implements System.ICloneable.Clone

        Dim NewClock As DigitalClock

        NewClock = CType(Me.MemberwiseClone(), DigitalClock)

        Return NewClock

    End Function

End Class
