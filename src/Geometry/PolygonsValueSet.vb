' Holds one polygon exercise's data (name, side count, image key and answer text) and moves it to
' and from a valueSet XML element. CalculateSolution fills Solution from Name and Sides, so those
' must be set first. WriteXml does not write Solution, so after ReadXml it has to be calculated
' again.
Namespace Geometry
Public Class PolygonsValueSet
    Implements ICloneable

#Region "Declarations"
    Private _imageKey As String = String.Empty
    Private _name As String = String.Empty
    Private _sides As Integer
    Private _solution As String
#End Region

#Region "Properties"
    Public Property Name() As String
        Get
            Return _name
        End Get
        Set(ByVal value As String)
            _name = value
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

    Public Property Solution() As String
        Get
            Return _solution
        End Get
        Set(ByVal value As String)
            _solution = value
        End Set
    End Property

#End Region

#Region "Construction"
    Public Sub New()

    End Sub
#End Region

#Region "Calculate Solution"
    Public Sub CalculateSolution(ByVal task As PolygonsTaskEnumeration)
        Select Case task
            Case PolygonsTaskEnumeration.Identify
                Me.Solution = Me.Name
            Case PolygonsTaskEnumeration.IdentifySidesVertices
                ' For Name "Hexagon" and Sides 6 this gives "Hexagon S=6 V=6", since the side
                ' count is used for the vertex count too. Any other task value leaves Solution as
                ' it was.
                Me.Solution = Name & " S=" & Sides & " V=" & Sides
        End Select
    End Sub
#End Region

    ''' <summary>
    ''' Compares by Name only, so sides and image key are ignored. Differing names fall through to
    ''' the default False.
    ''' </summary>
    Public Function IsEqual(ByVal target As PolygonsValueSet) As Boolean
        'Verify that the target is not nothing.
        If target Is Nothing Then Throw New ArgumentNullException("target")

        If target.Name = Name Then Return True
    End Function

#Region "XML"
    ''' <summary>
    ''' WriteXML writes the XML data to store the polygon value set, which appears within a collection
    ''' XML.
    ''' </summary>
    ''' <param name="writer"></param>
    Public Function WriteXml(ByVal writer As System.Xml.XmlTextWriter) As System.Xml.XmlTextWriter
        'VERIFY THAT THE WRITER IS NOT NOTHING.
        If writer IsNot Nothing Then
            writer.WriteStartElement("valueSet")
            writer.WriteAttributeString("imageKey", _imageKey)
            writer.WriteAttributeString("name", _name)
            ' Sides is written with the invariant culture so that ReadXml's invariant parse reads
            ' it back the same way under any locale.
            writer.WriteAttributeString("sides", _sides.ToString(System.Globalization.CultureInfo.InvariantCulture))
            writer.WriteEndElement()
        End If
        Return writer
    End Function

    Public Sub ReadXml(ByVal iterator As System.Xml.XPath.XPathNodeIterator)
        If iterator IsNot Nothing Then
            With iterator
                ' Attributes are taken by position, not by name, so they must appear in the order
                ' WriteXml emits them: imageKey, name, sides.
                .Current.MoveToFirstAttribute()
                _imageKey = .Current.Value
                .Current.MoveToNextAttribute()
                _name = .Current.Value
                .Current.MoveToNextAttribute()
                _sides = MyMath.Utilities.IntegerStringToInvariantInteger(.Current.Value)
            End With
        End If
    End Sub
#End Region

    Public Function Clone() As Object Implements System.ICloneable.Clone
        ' MemberwiseClone copies all four fields. They are strings and an integer, so the copy
        ' shares no mutable state with the original.
        Return Me.MemberwiseClone()
    End Function
End Class
End Namespace
