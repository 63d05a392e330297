Imports System.Xml
Imports System.Xml.XPath

Namespace Coordinates
    Public Class RectangularCoordinatesValueSet
        Implements ICloneable

        Public Property YAxisMaxValue As Integer
        Public Property XAxisMaxValue As Integer
        Public Property Coordinates As New MyCollections.TCollection(Of RectangularCoordinate)

        ''' <summary>
        ''' Labels come from position, starting at 1 for the first coordinate, so reordering or
        ''' removing coordinates relabels the rest.
        ''' </summary>
        Public Sub CalculateSolution()
            For i As Integer = 0 To Coordinates.Count - 1
                Coordinates(i).CalculateSolution()
                Coordinates(i).Label = MyMath.Utilities.GetLetterForNumber(i + 1)
            Next
        End Sub

        ''' <summary>
        ''' Writes the two axis limits as attributes, in the order ReadXml expects, followed by a
        ''' coordinates element. A Nothing writer writes nothing and is returned as is.
        ''' </summary>
        Public Function WriteXml(writer As XmlTextWriter) As XmlTextWriter
            If writer IsNot Nothing Then
                'write the value set
                writer.WriteStartElement("valueSet")
                writer.WriteAttributeString("xAxisMaxValue", CStr(XAxisMaxValue))
                writer.WriteAttributeString("yAxisMaxValue", CStr(YAxisMaxValue))

                writer.WriteStartElement("coordinates")
                For i As Integer = 0 To Coordinates.Count - 1
                    writer = Coordinates(i).WriteXml(writer)
                Next
                writer.WriteEndElement() 'end coordinates

                'end value set
                writer.WriteEndElement()
            End If
            Return writer
        End Function

        Public Sub ReadXml(iterator As XPathNodeIterator)
            If iterator IsNot Nothing Then
                Dim coordinate As RectangularCoordinate

                'read value set
                iterator.Current.MoveToFirstAttribute()
                XAxisMaxValue = CInt(iterator.Current.Value)
                iterator.Current.MoveToNextAttribute()
                YAxisMaxValue = CInt(iterator.Current.Value)
                iterator.Current.MoveToParent()

                'get the next node iterator which consists of the coordinates
                iterator.MoveNext()
                Dim iteratorCoordinates As XPathNodeIterator = iterator.Current.SelectChildren(XPathNodeType.Element)

                'iterator over each coordinate to import
                While iteratorCoordinates.MoveNext()
                    coordinate = New RectangularCoordinate()
                    coordinate.ReadXml(iteratorCoordinates)
                    ' Read coordinates are appended, so any already in the set are kept.
                    Coordinates.Add(coordinate)
                    iteratorCoordinates.Current.MoveToParent() 'you must move to parent after reading each coordinate, so ReadXml is set to the proper current node
                End While
            End If
        End Sub

        Public Function Clone() As Object Implements ICloneable.Clone
            ' MemberwiseClone alone would leave both sets holding the same Coordinates collection.
            Dim valueSet As RectangularCoordinatesValueSet = DirectCast(MemberwiseClone(), RectangularCoordinatesValueSet)
            valueSet.Coordinates = DirectCast(Coordinates.Clone(), MyCollections.TCollection(Of RectangularCoordinate))
            Return valueSet
        End Function
    End Class
End Namespace
