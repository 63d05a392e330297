' Describes one coin or note: its face value, the images of its two sides, which side is shown and
' the box it fills. SetDimensions sizes the box from the obverse image, and Draw scales that box
' by the zoom and paints the chosen side. WriteXml and ReadXml persist only the value, image
' index, active flag and side, so images and the box must be set again after loading.
' CompareByValue orders units by Value.
Imports System.Drawing
Imports System.Globalization
Imports System.Xml
Imports System.Xml.XPath
Imports ZallaLor.MathResourceStudio5.MyMath

Namespace Money
''' <summary>
''' Represents a unit image.
''' </summary>
Public Class MoneyUnit
    Implements ICloneable

#Region " Properties "
    ''' <summary>
    ''' Stored and written to XML as an integer; this class never loads an image from it.
    ''' </summary>
    Private _imageIndex As Integer
    Public Property ImageIndex() As Integer
        Get
            Return _imageIndex
        End Get
        Set(ByVal value As Integer)
            _imageIndex = value
        End Set
    End Property

    Private _value As Decimal
    Public Property Value() As Decimal
        Get
            Return _value
        End Get
        Set(ByVal value As Decimal)
            _value = value
        End Set
    End Property

    Private _active As Boolean
    Public Property Active() As Boolean
        Get
            Return _active
        End Get
        Set(ByVal value As Boolean)
            _active = value
        End Set
    End Property

    ''' <summary>
    ''' Selects the image Draw paints: 0 means ObverseImage, and any other value means ReverseImage.
    ''' </summary>
    Private _unitSide As Integer
    Public Property UnitSide() As Integer
        Get
            Return _unitSide
        End Get
        Set(ByVal value As Integer)
            _unitSide = value
        End Set
    End Property

    ''' <summary>
    ''' SetDimensions sizes the unit from this image alone. Clone copies the reference, so a clone
    ''' shares the same Image object.
    ''' </summary>
    Private _obverseImage As Image
    Public Property ObverseImage() As Image
        Get
            Return _obverseImage
        End Get
        Set(ByVal value As Image)
            _obverseImage = value
        End Set
    End Property

    Private _reverseImage As Image
    Public Property ReverseImage() As Image
        Get
            Return _reverseImage
        End Get
        Set(ByVal value As Image)
            _reverseImage = value
        End Set
    End Property

    ''' <summary>
    ''' Width, Height, Left and Top are unzoomed; Draw multiplies all four by the zoom.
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
#End Region

#Region " Constructors "
    ''' <summary>
    ''' Default constructor.
    ''' </summary>
    Public Sub New()
    End Sub
#End Region

#Region " Methods "
    ''' <summary>
    ''' Sets the dimensions of the unit.
    ''' </summary>
    ''' <param name="factor"></param>
    Public Sub SetDimensions(ByVal factor As Integer)
        ' Turns the factor into a scale and takes 0.1 off it. Factor 100 gives 0.9, so a 200 by
        ' 120 obverse image becomes 180 by 108; factor 10 gives 0.
        Dim percentage As Double = factor * 0.01
        percentage = percentage - 0.1

        ' Without an obverse image the previous Width and Height are kept, even when a reverse
        ' image is set.
        If Not Me.ObverseImage Is Nothing Then
            Me.Width = CInt(Me.ObverseImage.Width * percentage)
            Me.Height = CInt(Me.ObverseImage.Height * percentage)
        End If
    End Sub

    ''' <summary>
    ''' Draws the unit on the canvas.
    ''' </summary>
    ''' <param name="graphics"></param>
    ''' <param name="zoom"></param>
    ''' <param name="offsetLeft"></param>
    ''' <param name="offsetTop"></param>
    Public Sub Draw(ByVal graphics As Graphics, ByVal zoom As Single, ByVal offsetLeft As Integer, ByVal offsetTop As Integer)
        If graphics Is Nothing Then
            Throw New ArgumentNullException("graphics")
        End If

        ' Offsets are subtracted after zooming, so they are in screen units: Left 100 at zoom 1.5
        ' with offsetLeft 20 gives 130.
        Dim left As Single = Me.Left * zoom - offsetLeft
        Dim top As Single = Me.Top * zoom - offsetTop
        Dim width As Single = Me.Width * zoom
        Dim height As Single = Me.Height * zoom

        Dim rectangle As New RectangleF(left, top, width, height)

        ' Errors of these two kinds are caught and ignored, so a failing image leaves the unit
        ' undrawn instead of ending the whole paint.
        Try
            If Me.UnitSide = 0 Then
                If Not Me.ObverseImage Is Nothing Then
                    graphics.DrawImage(Me.ObverseImage, rectangle)
                End If
            Else
                If Not Me.ReverseImage Is Nothing Then
                    graphics.DrawImage(Me.ReverseImage, rectangle)
                End If
            End If
        Catch ex As Runtime.InteropServices.ExternalException

        Catch ex As InvalidOperationException

        End Try
    End Sub

    ''' <summary>
    ''' Writes the element node to xml.
    ''' </summary>
    ''' <param name="writer">The XmlTextWriter object.</param>
    ''' <returns>XmlTextWriter.</returns>
    ''' <remarks></remarks>
    Public Function WriteXml(ByVal writer As XmlTextWriter) As XmlTextWriter
        If Not writer Is Nothing Then
            ' Attributes are written in a fixed order because ReadXml reads them by position, not
            ' by name. Numbers use the invariant culture so files read back the same on any
            ' locale.
            writer.WriteStartElement("moneyUnit")
            writer.WriteAttributeString("value", Me.Value.ToString(CultureInfo.InvariantCulture))
            writer.WriteAttributeString("imageIndex", Me.ImageIndex.ToString(CultureInfo.InvariantCulture))
            ' CStr gives True or False, which CBool in ReadXml turns back into the flag.
            writer.WriteAttributeString("active", CStr(Me.Active))
            writer.WriteAttributeString("unitSide", Me.UnitSide.ToString(CultureInfo.InvariantCulture))
            writer.WriteEndElement()
        End If
        Return writer
    End Function

    ''' <summary>
    ''' Reads data from the XPathNodeIterator.
    ''' </summary>
    ''' <param name="iterator">The current node of the XPathNodeIterator.</param>
    ''' <remarks></remarks>
    Public Sub ReadXml(ByVal iterator As XPathNodeIterator)
        If Not iterator Is Nothing Then
            ' Expects the iterator already on a moneyUnit element, and steps through value,
            ' imageIndex, active and unitSide in the order WriteXml wrote them.
            iterator.Current.MoveToFirstAttribute()
            Me.Value = Utilities.DecimalStringToInvariantDecimal(iterator.Current.Value)

            iterator.Current.MoveToNextAttribute()
            Me.ImageIndex = Utilities.IntegerStringToInvariantInteger(iterator.Current.Value)

            iterator.Current.MoveToNextAttribute()
            Me.Active = CBool(iterator.Current.Value)

            iterator.Current.MoveToNextAttribute()
            Me.UnitSide = Utilities.IntegerStringToInvariantInteger(iterator.Current.Value)

            ' Returns the navigator from the last attribute to the element so the caller's
            ' iterator can continue.
            iterator.Current.MoveToParent()
        End If
    End Sub
#End Region

#Region " ICloneable Methods "
    ''' <summary>
    ''' Creates a copy of the item.
    ''' </summary>
    ''' <returns></returns>
    Public Function Clone() As Object Implements System.ICloneable.Clone
        ' Shallow copy: values are duplicated, but both units refer to the same obverse and
        ' reverse Image objects.
        Return Me.MemberwiseClone()
    End Function
#End Region

End Class
End Namespace
