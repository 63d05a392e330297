' Holds a list of InputOutputValue items and writes or reads them as a valueSet element wrapping
' an inputOutputValues element, with each item delegating to its own XML methods.
Imports System.Xml

Public Class InputOutputValueSet
    Implements ICloneable
    Public Sub New()
    End Sub
    Private _inputOutputValues As New MyCollections.TCollection(Of InputOutputValue)
    Friend Property InputOutputValues() As MyCollections.TCollection(Of InputOutputValue)
        Get
            Return _inputOutputValues
        End Get
        Set(ByVal value As MyCollections.TCollection(Of InputOutputValue))
            _inputOutputValues = value
        End Set
    End Property

    ''' <summary>
    ''' Items are written in collection order inside the two nested elements, and both elements are
    ''' closed afterward; with no items, the two empty elements are still written.
    ''' </summary>
    Public Function WriteXml(ByVal writer As Xml.XmlTextWriter) As Xml.XmlTextWriter
        If writer IsNot Nothing Then
            writer.WriteStartElement("valueSet")
            writer.WriteStartElement("inputOutputValues")
            For Each ioValue As InputOutputValue In InputOutputValues
                writer = ioValue.WriteXml(writer)
            Next
            writer.WriteEndElement()
            writer.WriteEndElement()
        End If
        Return writer
    End Function
    ''' <summary>
    ''' Moves from the current node to its first child element, then builds one InputOutputValue per
    ''' child element of that node and appends it. Reading therefore adds to any items already held
    ''' rather than replacing them.
    ''' </summary>
    Public Sub ReadXml(ByVal iterator As XPath.XPathNodeIterator)
        If iterator IsNot Nothing Then
            iterator = iterator.Current.SelectChildren(XPath.XPathNodeType.Element)
            iterator.MoveNext()
            Dim it2 As System.Xml.XPath.XPathNodeIterator
            Dim it As System.Xml.XPath.XPathNodeIterator
            it = iterator.Current.SelectChildren(XPath.XPathNodeType.Element)
            If it.Count > 0 Then
                Do While it.MoveNext
                    it2 = it.Current.SelectChildren(XPath.XPathNodeType.Element)
                    Dim ioValue As New InputOutputValue
                    ioValue.ReadXml(it2)
                    InputOutputValues.Add(ioValue)
                Loop
            End If
        End If
    End Sub
    ''' <summary>
    ''' MemberwiseClone copies only the reference, so the clone and the original share the same
    ''' InputOutputValues collection.
    ''' </summary>
    Public Function Clone() As Object Implements System.ICloneable.Clone
        Return MemberwiseClone()
    End Function
End Class
