' Holds a bar graph's value pairs together with a grid-line count and scale range, and saves or
' loads them as a valueSet element. WriteXml writes the three settings as attributes, followed by
' a values element holding one valuePair per entry, each written by BarGraphValue.WriteXml.
' ReadXml reads the settings back in the same attribute order and adds a BarGraphValue for each
' element it finds. Clone copies the settings and swaps in a cloned Values collection.
Imports ZallaLor.MathResourceStudio5.MyCollections
Imports System.Xml
Imports System.Xml.XPath

Namespace MakeABarGraph
    Public Class BarGraphsValueSet
        Implements System.ICloneable

        Public Sub New()

        End Sub

        ''' <summary>
        ''' BarGraphTable.Build reads this list in order to fill its data rows.
        ''' </summary>
        Private _values As New TCollection(Of BarGraphValue)
        Public Property Values() As TCollection(Of BarGraphValue)
            Get

                Return Me._values
            End Get
            Set(ByVal Value As TCollection(Of BarGraphValue))
                Me._values = Value


            End Set
        End Property

        Private _gridLines As Integer
        Public Property GridLines() As Integer
            Get
                GridLines = Me._gridLines
            End Get
            Set(ByVal Value As Integer)
                Me._gridLines = Value
            End Set
        End Property

        Private _scaleStart As Integer
        Public Property ScaleStart() As Integer
            Get
                ScaleStart = Me._scaleStart
            End Get
            Set(ByVal Value As Integer)
                Me._scaleStart = Value
            End Set
        End Property

        Private _scaleEnd As Integer
        Public Property ScaleEnd() As Integer
            Get
                ScaleEnd = Me._scaleEnd
            End Get
            Set(ByVal Value As Integer)
                Me._scaleEnd = Value
            End Set
        End Property

#Region "WriteXML Method"

        Public Function WriteXml(ByVal writer As XmlTextWriter) As XmlTextWriter

            If writer IsNot Nothing Then
                writer.WriteStartElement("valueSet")
                ' Each Integer setting is written as its decimal text.
                writer.WriteAttributeString("gridLines", GridLines)
                writer.WriteAttributeString("scaleStart", ScaleStart)
                writer.WriteAttributeString("scaleEnd", ScaleEnd)

                ' Pairs are nested in a values element inside valueSet, so the two end-element
                ' calls close values and then valueSet.
                writer.WriteStartElement("values")
                For index As Integer = 0 To Me.Values.Count - 1
                    Me.Values(index).WriteXml(writer)
                Next
                writer.WriteEndElement()
                writer.WriteEndElement()
            End If
            Return writer
        End Function
#End Region

#Region "ReadXML Method"

        Public Sub ReadXml(ByVal iterator As XPath.XPathNodeIterator)
            If iterator Is Nothing Then
                Return
            End If

            ' Attributes are read by position, not by name: first GridLines, then ScaleStart, then
            ' ScaleEnd, the order WriteXml writes them.
            iterator.Current.MoveToFirstAttribute()
            Me.GridLines = iterator.Current.Value
            iterator.Current.MoveToNextAttribute()
            Me.ScaleStart = iterator.Current.Value
            iterator.Current.MoveToNextAttribute()
            Me.ScaleEnd = iterator.Current.Value

            ' The navigator is returned from the attribute to its element before the iterator
            ' moves to its next node, whose element children are read as pairs.
            iterator.Current.MoveToParent()
            iterator.MoveNext()

            Dim newTableLine As BarGraphValue
            Dim childNodes As XPathNodeIterator = iterator.Current.SelectChildren(XPathNodeType.Element)
            Do While childNodes.MoveNext
                newTableLine = New BarGraphValue
                newTableLine.ReadXml(childNodes)
                ' Pairs are appended, so values already in the collection are kept.
                Me.Values.Add(newTableLine)
            Loop

            ' At least three grid lines are kept, e.g. a stored 0 or 2 becomes 3.
            If Me.GridLines < 3 Then
                Me.GridLines = 3
            End If

        End Sub

#End Region

#Region "ICloneable Methods"
        Public Function Clone() As Object Implements System.ICloneable.Clone
            Dim myClone As BarGraphsValueSet = Me.MemberwiseClone

            ' MemberwiseClone copied the Values reference; it is replaced by the result of the
            ' collection's own Clone.
            myClone.Values = DirectCast(Me.Values.Clone, TCollection(Of BarGraphValue))

            Return myClone
        End Function
#End Region

    End Class

End Namespace
