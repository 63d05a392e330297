' Holds the settings for one right-triangle exercise: the drawn width and height, a scale factor,
' the measurement unit, the index of the hidden side and whether the triangle is mirrored. A new
' instance picks the hidden side and the mirroring at random, so each exercise starts different.
' WriteXml stores width, height, scale, hidden side and mirroring as attributes of one valueSet
' element, and ReadXml restores them from the iterator's current node. Clone copies the fields, so
' the copy can be edited without changing the original.
Imports System.Globalization
Imports System.Xml
Imports System.Xml.XPath
Imports ZallaLor.MathResourceStudio5.MyMath

Namespace Geometry.Pythagorean

  Public Class PythagoreanTheoremValueSet
    Implements ICloneable

    Private _shapeWidth As Integer
    Private _shapeHeight As Integer
    ''' <summary>
    ''' Multiplies the drawn size to give the lengths shown to the student. For example, a width of
    ''' 200 with an adjustment of 0.05 gives a base of 10.
    ''' </summary>
    Private _valuesAdjustment As Decimal
    Private _measurementUnit As String
    ''' <summary>
    ''' Which side the shapes hide: 0 is the base, 1 the side and 2 the hypotenuse.
    ''' </summary>
    Private _missingSide As Integer

    Public Property ShapeWidth() As Integer
      Get
        Return _shapeWidth
      End Get
      Set(ByVal value As Integer)
        _shapeWidth = value
      End Set
    End Property

    Public Property ShapeHeight() As Integer
      Get
        Return _shapeHeight
      End Get
      Set(ByVal value As Integer)
        _shapeHeight = value
      End Set
    End Property

    Public Property ValuesAdjustment() As Decimal
      Get
        Return _valuesAdjustment
      End Get
      Set(ByVal value As Decimal)
        _valuesAdjustment = value
      End Set
    End Property

    Public Property MeasurementUnit() As String
      Get
        Return _measurementUnit
      End Get
      Set(ByVal value As String)
        _measurementUnit = value
      End Set
    End Property

    Public Property MissingSide() As Integer
      Get
        Return _missingSide
      End Get
      Set(ByVal value As Integer)
        _missingSide = value
      End Set
    End Property

    ''' <summary>
    ''' True draws the mirrored triangle; kept here so the exercise is drawn the same way after
    ''' reopening.
    ''' </summary>
    Public Property Flipped As Boolean

    Public Sub New()
      _measurementUnit = String.Empty
      Flipped = (GetRandomInteger(0, 2) = 1)
      _missingSide = GetRandomInteger(0, 3)
    End Sub

    Public Function WriteXml(ByVal writer As XmlTextWriter) As XmlTextWriter
      If writer Is Nothing = False Then
        writer.WriteStartElement("valueSet")
        ' Invariant culture keeps a value such as 0.05 from being written as "0,05" on another
        ' locale, so ReadXml can parse it back.
        writer.WriteAttributeString("shapeWidth", ShapeWidth.ToString(CultureInfo.InvariantCulture))
        writer.WriteAttributeString("shapeHeight", ShapeHeight.ToString(CultureInfo.InvariantCulture))
        writer.WriteAttributeString("valuesAdjustment", ValuesAdjustment.ToString(CultureInfo.InvariantCulture))
        writer.WriteAttributeString("missingSide", MissingSide.ToString(CultureInfo.InvariantCulture))
        ' CStr gives "True" or "False", which ReadXml compares against "True".
        writer.WriteAttributeString("flipped", CStr(Flipped))
        writer.WriteEndElement()
      End If
      Return writer
    End Function

    Public Sub ReadXml(ByVal iterator As XPathNodeIterator)
      If iterator Is Nothing = False Then
        ' Attributes are taken by position, not by name, in the order WriteXml writes them: width,
        ' height, adjustment, missing side. Flipped is read by name (False when absent).
        Flipped = (iterator.Current.GetAttribute("flipped", String.Empty) = "True")
        iterator.Current.MoveToFirstAttribute()
        ShapeWidth = IntegerStringToInvariantInteger(iterator.Current.Value)
        iterator.Current.MoveToNextAttribute()
        ShapeHeight = IntegerStringToInvariantInteger(iterator.Current.Value)
        iterator.Current.MoveToNextAttribute()
        ValuesAdjustment = DecimalStringToInvariantDecimal(iterator.Current.Value)
        iterator.Current.MoveToNextAttribute()
        MissingSide = IntegerStringToInvariantInteger(iterator.Current.Value)
      End If
    End Sub

    Public Function Clone() As Object Implements System.ICloneable.Clone
      Dim shallow As PythagoreanTheoremValueSet
      ' A member-by-member copy is enough here because every field is a value type or an immutable
      ' string.
      shallow = DirectCast(MemberwiseClone(), PythagoreanTheoremValueSet)
      Return shallow
    End Function

  End Class

End Namespace
