' Draws a circle split into quarters by a horizontal and a vertical diameter. Its position and
' size are held in unscaled units, which Draw multiplies by the zoom factor and then shifts by the
' scroll offsets. The Font it owns is released through the IDisposable pattern, and Clone returns
' a shallow copy that shares that same Font object.
Imports ZallaLor.MathResourceStudio5.Enumerations
Imports ZallaLor.MathResourceStudio5.Interfaces
Imports ZallaLor.MathResourceStudio5.MyCollections


Namespace Probability
Public Class Spinner
    Implements ICloneable
    Implements IDisposable

    ''' <summary>
    ''' The default bounding box is 160 by 160 unscaled units, so the spinner stays a circle unless
    ''' Width or Height is changed.
    ''' </summary>
    Private _width As Int32 = 160
    Private _height As Int32 = 160
    Private _left As Int32
    Private _top As Int32
    ''' <summary>
    ''' This Font belongs to the instance and is disposed in Dispose(True). A Font set through the
    ''' property replaces this reference and is disposed in its place.
    ''' </summary>
    Private _font As New Font(FontFamily.GenericSansSerif, 12)
    Private _color As Color = Color.Black

    Public Property Width() As Int32
        Get
            Return _width
        End Get
        Set(ByVal newWidth As Int32)
            _width = newWidth
        End Set
    End Property

    Public Property Height() As Int32
        Get
            Return _height
        End Get
        Set(ByVal newHeight As Int32)
            _height = newHeight
        End Set
    End Property

    Public Property Left() As Int32
        Get
            Return _left
        End Get
        Set(ByVal newLeft As Int32)
            _left = newLeft
        End Set
    End Property

    Public Property Top() As Int32
        Get
            Return _top
        End Get
        Set(ByVal newTop As Int32)
            _top = newTop
        End Set
    End Property

    Public Property Font() As Font
        Get
            Return _font
        End Get
        Set(ByVal newFont As Font)
            _font = newFont
        End Set
    End Property

    Public Property Color() As Color
        Get
            Return _color
        End Get
        Set(ByVal newColor As Color)
            _color = newColor
        End Set
    End Property

    Public Sub Build()
    End Sub


    ''' <summary>
    ''' Each unscaled coordinate is multiplied by zoom and then has its offset subtracted, so the
    ''' offsets are in scaled units. For example, Left 10, zoom 2 and offsetLeft 5 give drawLeft 15,
    ''' and Width 160 at zoom 1.5 gives drawWidth 240.
    ''' </summary>
    Public Sub Draw(ByVal graphics As Graphics, ByVal zoom As Single, ByVal offsetLeft As Integer, ByVal offsetTop As Integer, ByVal myStringFormat As StringFormat)
        If (graphics Is Nothing) Then Throw New ArgumentNullException("graphics")
        If (myStringFormat Is Nothing) Then Throw New ArgumentNullException("stringFormat")

        Dim myPen As New Pen(Color, 1)
        Dim myFont As New Font(Font.Name, Font.Size * zoom, Font.Style)
        Dim drawLeft As Integer = CInt((Left * zoom) - offsetLeft)
        Dim drawTop As Integer = CInt((Top * zoom) - offsetTop)
        Dim drawWidth As Integer = CInt((Width * zoom))
        Dim drawHeight As Integer = CInt((Height * zoom))

        Dim myRectangle As New Rectangle(drawLeft, drawTop, drawWidth, drawHeight)

        graphics.DrawEllipse(myPen, myRectangle)
        ' Both diameters are placed with integer halving, so an odd scaled height such as 241 puts
        ' the horizontal line at drawTop + 120.
        graphics.DrawLine(myPen, drawLeft, drawTop + drawHeight \ 2, drawLeft + drawWidth, drawTop + drawHeight \ 2)
        graphics.DrawLine(myPen, drawLeft + drawWidth \ 2, drawTop, drawLeft + drawWidth \ 2, drawTop + drawHeight)

        Dim mySolidBrush As New SolidBrush(Color)

        mySolidBrush.Dispose()
        myPen.Dispose()
        myFont.Dispose()
    End Sub


    Public Function Clone() As Object Implements System.ICloneable.Clone
        Dim clonedSpinner As Spinner
        ' MemberwiseClone copies field values, so the copy refers to the same Font object as the
        ' source.
        clonedSpinner = CType(Me.MemberwiseClone, Spinner)
        Return clonedSpinner
    End Function


    Private disposedValue As Boolean = False        ' To detect redundant calls

    ''' <summary>
    ''' The flag makes repeated calls harmless: the Font is disposed at most once, and only on the
    ''' explicit path where disposing is True.
    ''' </summary>
    Protected Overridable Sub Dispose(ByVal disposing As Boolean)
        If Not Me.disposedValue Then
            If disposing Then
                _font.Dispose()
            End If
        End If
        Me.disposedValue = True
    End Sub


#Region " IDisposable Support "
    ' Do not change or add Overridable to these methods.
    ' Put cleanup code in Dispose(ByVal disposing As Boolean).
    Public Sub Dispose() Implements IDisposable.Dispose
        Dispose(True)
        ' Dispose(True) has already released the Font, so finalization is suppressed.
        GC.SuppressFinalize(Me)
    End Sub
#End Region
End Class
End Namespace
