' Holds one named data label and saves or loads it as a dataItem element whose name attribute
' carries the text.
Imports System.Xml

Namespace MakeABarGraph
    Public Class DataLabel
        Implements ICloneable
        Private _name As String
        Public Sub New()
            ' The name starts as an empty string rather than Nothing.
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
        ''' <summary>
        ''' A shallow copy is enough here because the only field is a string.
        ''' </summary>
        Public Function Clone() As Object Implements System.ICloneable.Clone
            Return MemberwiseClone()
        End Function
        Public Function WriteXml(ByVal writer As XmlTextWriter) As XmlTextWriter
            ' When the writer is Nothing, nothing is written and Nothing is returned.
            If writer IsNot Nothing Then
                writer.WriteStartElement("dataItem")
                writer.WriteAttributeString("name", Name)
                writer.WriteEndElement() 'dataItem
            End If
            Return writer
        End Function
        Public Sub ReadXml(ByVal iterator As System.Xml.XPath.XPathNodeIterator)
            If iterator IsNot Nothing Then
                ' Takes the first attribute whatever its name, so the name must be the element's
                ' first attribute.
                iterator.Current.MoveToFirstAttribute()
                Name = iterator.Current.Value
            End If
        End Sub
    End Class
End Namespace
