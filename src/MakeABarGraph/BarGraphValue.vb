' Holds one bar's label and integer value, and moves the pair to and from XML as a valuePair
' element with xValue and yValue attributes. BarGraphsValueSet calls WriteXml and ReadXml for each
' pair, and Clone gives a field-by-field copy.
Imports System.Xml
Imports System.Xml.XPath


Namespace MakeABarGraph
    Public Class BarGraphValue
        Implements System.ICloneable

        Public Sub New()

        End Sub

        Private _xValue As String
        Public Property XValue() As String
            Get
                XValue = Me._xValue
            End Get
            Set(ByVal Value As String)
                Me._xValue = Value
            End Set
        End Property

        Private _yValue As Integer
        Public Property YValue() As Integer
            Get
                YValue = Me._yValue
            End Get
            Set(ByVal Value As Integer)
                Me._yValue = Value
            End Set
        End Property

#Region "WriteXML Method"
        ''' <summary>
        ''' Writes the value pair to XML
        ''' </summary>
        Public Function WriteXml(ByVal writer As XmlTextWriter) As XmlTextWriter
            ' A missing writer writes nothing and Nothing is returned; otherwise the same writer
            ' comes back for chaining.
            If writer IsNot Nothing Then
                writer.WriteStartElement("valuePair")
                writer.WriteAttributeString("xValue", Me.XValue)
                ' The Integer is converted to its decimal text, e.g. 7 becomes "7".
                writer.WriteAttributeString("yValue", Me.YValue)
                writer.WriteEndElement()
            End If
            Return writer
        End Function
#End Region


#Region "ReadXML Method"

        ''' <summary>
        ''' Reads the first element child of the iterator's current node and takes its first two
        ''' attributes, in document order, as XValue and YValue. The attribute order must therefore
        ''' match what WriteXml writes.
        ''' </summary>
        Public Sub ReadXml(ByVal iterator As XPath.XPathNodeIterator)
            If iterator IsNot Nothing Then
                Dim nodes As XPathNodeIterator
                nodes = iterator.Current.SelectChildren(XPathNodeType.Element)
                nodes.MoveNext()

                If nodes IsNot Nothing Then
                    nodes.Current.MoveToFirstAttribute()
                    Me.XValue = nodes.Current.Value
                    nodes.Current.MoveToNextAttribute()
                    ' The attribute text is converted implicitly to Integer, so it must hold a
                    ' whole number.
                    Me.YValue = nodes.Current.Value
                End If
            End If
        End Sub

#End Region
#Region "ICloneable Methods"
        Public Function Clone() As Object Implements System.ICloneable.Clone
            Dim myClone As BarGraphValue = Me.MemberwiseClone

            Return myClone
        End Function
#End Region


    End Class
End Namespace
