' Holds one data point of a line graph: an x label kept as text and an integer y value. It writes
' itself as a valuePair element with two attributes, reads them back by attribute position, and
' clones shallowly.
Option Strict On
Imports System.Xml
Imports System.Xml.XPath

Namespace MakeALineGraph

    Public Class LineGraphValue
        Implements ICloneable

        Private _xValue As String
        Private _yValue As Integer

        Public Property XValue() As String
            Get
                Return Me._xValue
            End Get
            Set(ByVal value As String)
                Me._xValue = value
            End Set
        End Property
        Public Property YValue() As Integer
            Get
                Return Me._yValue
            End Get
            Set(ByVal value As Integer)
                Me._yValue = value
            End Set
        End Property
        ''' <summary>
        ''' Writes &lt;valuePair xValue=… yValue=…/&gt;; a Nothing writer writes nothing. The writer
        ''' is returned so calls can be chained.
        ''' </summary>
        Public Function WriteXml(ByVal writer As XmlTextWriter) As XmlTextWriter
            If writer IsNot Nothing Then
                writer.WriteStartElement("valuePair")
                writer.WriteAttributeString("xValue", XValue)
                writer.WriteAttributeString("yValue", CType(Me.YValue, String))
                writer.WriteEndElement()
            End If
            Return writer
        End Function
        ''' <summary>
        ''' Moves to the first child element of the iterator's current node. It reads attributes by
        ''' position, the first into XValue and the second into YValue, so their order must match
        ''' WriteXml. Text that is not an integer makes the conversion throw.
        ''' </summary>
        Public Sub ReadXml(ByVal iterator As XPathNodeIterator)
            If iterator IsNot Nothing Then
                'xml
                'it's already at the val
                iterator = iterator.Current.SelectChildren(XPathNodeType.Element)
                iterator.MoveNext()
                If iterator IsNot Nothing Then
                    iterator.Current.MoveToFirstAttribute()
                    XValue = iterator.Current.Value
                    iterator.Current.MoveToNextAttribute()
                    YValue = CType(iterator.Current.Value, Integer)
                End If
            End If
        End Sub

        ''' <summary>
        ''' A shallow copy is enough because the fields are a string and an integer.
        ''' </summary>
        Public Function Clone() As Object Implements System.ICloneable.Clone
            Return Me.MemberwiseClone()
        End Function
    End Class

End Namespace
