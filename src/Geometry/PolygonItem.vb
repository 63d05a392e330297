' Holds a polygon's name, active flag and side count and round-trips them through one XML element,
' whose attributes are written and read in the fixed order name, active, sides.
Imports System.Globalization
Imports System.Xml
Imports System.Xml.XPath

Namespace Geometry
Public Class PolygonItem
   Implements ICloneable

   Private _name As String
   Private _active As Boolean
   Private _sides As Integer

   Public Sub New()
      _name = String.Empty
   End Sub

   Public Property Name() As String
      Get
         Return _name
      End Get
      Set(ByVal value As String)
         _name = value
      End Set
   End Property

   Public Property Active() As Boolean
      Get
         Return _active
      End Get
      Set(ByVal value As Boolean)
         _active = value
      End Set
   End Property

   Public Property Sides() As Integer
      Get
         Return _sides
      End Get
      Set(ByVal value As Integer)
         _sides = value
      End Set
   End Property

   ''' <summary>
   ''' Writes nothing when writer is Nothing and returns the writer either way; Active is written in
   ''' its string form, True or False, which ReadXml converts back with CType.
   ''' </summary>
   Public Function WriteXml(ByVal writer As XmlTextWriter) As XmlTextWriter
      If (Not writer Is Nothing) Then
         ' Points
         writer.WriteStartElement("polygon")
         writer.WriteAttributeString("name", Name)
         writer.WriteAttributeString("active", CType(Active, String))
         writer.WriteAttributeString("sides", Sides.ToString(CultureInfo.InvariantCulture))
         writer.WriteEndElement()   ' Polygon
      End If

      Return (writer)
   End Function

   Public Sub ReadXml(ByVal iterator As XPathNodeIterator)
      If (Not iterator Is Nothing) Then
         ' Attributes are read by position, not by name, so an element whose attributes are
         ' reordered or missing fills the wrong properties.
         iterator.Current.MoveToFirstAttribute()
         Name = iterator.Current.Value

         iterator.Current.MoveToNextAttribute()
         Active = CType(iterator.Current.Value, Boolean)

         iterator.Current.MoveToNextAttribute()
         Sides = MyMath.Utilities.IntegerStringToInvariantInteger(iterator.Current.Value)
      End If
   End Sub

   ''' <summary>
   ''' A shallow copy is enough because every field is a String or a value type.
   ''' </summary>
   Public Function Clone() As Object Implements System.ICloneable.Clone
      Dim polygon As PolygonItem = CType(Me.MemberwiseClone(), PolygonItem)
      Return (polygon)
   End Function
End Class
End Namespace
