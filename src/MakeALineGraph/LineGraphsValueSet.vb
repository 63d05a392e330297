' Holds a line graph's data points together with its grid-line count and scale range, and persists
' them as a valueSet element. That element carries three attributes and a values child holding one
' valuePair per point. LineGraphTable.Build reads Values to make its data rows.
Option Strict On
Imports System.Xml
Imports System.Xml.XPath
Imports ZallaLor.MathResourceStudio5.MyCollections

Namespace MakeALineGraph
    Public Class LineGraphsValueSet
        Implements ICloneable
        Private _values As New TCollection(Of LineGraphValue)
        Private _gridLines As Integer
        Private _scaleStart As Integer
        Private _scaleEnd As Integer

        Public Property Values() As TCollection(Of LineGraphValue)
            Get
                Return Me._values
            End Get
            Set(ByVal value As TCollection(Of LineGraphValue))
                Me._values = value
            End Set
        End Property
        Public Property GridLines() As Integer
            Get
                Return Me._gridLines
            End Get
            Set(ByVal value As Integer)
                Me._gridLines = value
            End Set
        End Property
        Public Property ScaleStart() As Integer
            Get
                Return Me._scaleStart
            End Get
            Set(ByVal value As Integer)
                Me._scaleStart = value
            End Set
        End Property
        Public Property ScaleEnd() As Integer
            Get
                Return Me._scaleEnd
            End Get
            Set(ByVal value As Integer)
                Me._scaleEnd = value
            End Set
        End Property
        ''' <summary>
        ''' Produces &lt;valueSet gridLines scaleStart
        ''' scaleEnd&gt;&lt;values&gt;&lt;valuePair/&gt;…&lt;/values&gt;&lt;/valueSet&gt;, with each
        ''' point writing its own element in list order.
        ''' </summary>
        Public Function WriteXml(ByVal writer As XmlTextWriter) As XmlTextWriter
            If writer IsNot Nothing Then
                writer.WriteStartElement("valueSet")
                writer.WriteAttributeString("gridLines", CType(GridLines, String))
                writer.WriteAttributeString("scaleStart", CType(ScaleStart, String))
                writer.WriteAttributeString("scaleEnd", CType(ScaleEnd, String))
                writer.WriteStartElement("values")
                For i As Integer = 0 To Values.Count - 1
                    Values(i).WriteXml(writer)
                Next
                writer.WriteEndElement()
                writer.WriteEndElement()
            End If
            Return writer
        End Function
        ''' <summary>
        ''' Expects the iterator's current node to be the valueSet element, with attributes in the
        ''' written order gridLines, scaleStart, scaleEnd, since they are read by position.
        ''' MoveToParent returns the navigator from the last attribute to the element.
        ''' </summary>
        Public Sub ReadXml(ByVal iterator As XPathNodeIterator)
            If iterator IsNot Nothing Then
                'xml
                '<valueSet gridLines="5" scaleStart="0" scaleEnd="20">
                iterator.Current.MoveToFirstAttribute()
                GridLines = CType(iterator.Current.Value, Integer)
                iterator.Current.MoveToNextAttribute()
                ScaleStart = CType(iterator.Current.Value, Integer)
                iterator.Current.MoveToNextAttribute()
                ScaleEnd = CType(iterator.Current.Value, Integer)
                iterator.Current.MoveToParent()
                ' Depends on the iterator's next node being the values element whose child
                ' elements are the points.
                iterator.MoveNext() 'values
                Dim v As LineGraphValue
                Dim iter As XPathNodeIterator = iterator.Current.SelectChildren(XPathNodeType.Element)
                ' Points are appended, and existing Values are kept, so reading into a set that
                ' already holds data adds to it.
                While iter.MoveNext()
                    v = New LineGraphValue
                    v.ReadXml(iter)
                    Me.Values.Add(v)
                End While
                ' The grid-line count is raised to at least 3 after loading. Example: a stored 1
                ' becomes 3. WriteXml does not apply this minimum.
                If GridLines < 3 Then
                    GridLines = 3
                End If
            End If
        End Sub
        ''' <summary>
        ''' MemberwiseClone alone would leave both sets pointing at one Values collection, so the
        ''' copy's Values is replaced with that collection's own Clone.
        ''' </summary>
        Public Function Clone() As Object Implements System.ICloneable.Clone
            Dim vsClone As LineGraphsValueSet = CType(Me.MemberwiseClone(), LineGraphsValueSet)
            vsClone.Values = CType(Me.Values.Clone(), TCollection(Of LineGraphValue))
            Return vsClone
        End Function
    End Class
End Namespace
