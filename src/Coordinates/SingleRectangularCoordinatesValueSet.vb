' Groups the coordinates of one exercise with the X and Y axis maxima. CalculateSolution fills
' each coordinate's answer text and letter label. WriteXml nests every coordinate under a
' coordinates element inside valueSet, and ReadXml rebuilds the set from that layout. Clone copies
' the object and swaps in the collection's own Clone of the list.
Imports System.Xml.XPath
Imports ZallaLor.MathResourceStudio5.MyCollections

Namespace Coordinates
Public Class SingleRectangularCoordinatesValueSet
    Implements ICloneable


    Public Property YAxisMaxValue() As Integer
    Public Property XAxisMaxValue() As Integer
    Public Property Coordinates() As TCollection(Of SingleRectangularCoordinate) = New TCollection(Of SingleRectangularCoordinate)


    Public Sub CalculateSolution()

        For i As Integer = 0 To Coordinates.Count - 1
            Coordinates(i).CalculateSolution()
            ' Labels follow list position starting from 1, so reordering or removing coordinates
            ' relabels the rest on the next call.
            Coordinates(i).Label = MyMath.Utilities.GetLetterForNumber(i + 1)
        Next

    End Sub


    Public Function WriteXml(ByVal writer As System.Xml.XmlTextWriter) As System.Xml.XmlTextWriter

        If writer IsNot Nothing Then

            writer.WriteStartElement("valueSet")
            writer.WriteAttributeString("xAxisMaxValue", CStr(XAxisMaxValue))
            writer.WriteAttributeString("yAxisMaxValue", CStr(YAxisMaxValue))
            writer.WriteStartElement("coordinates")
            For i As Integer = 0 To Coordinates.Count - 1
                writer = Coordinates(i).WriteXml(writer)
            Next
            writer.WriteEndElement()
            writer.WriteEndElement()

        End If

        Return writer

    End Function

    ''' <summary>
    ''' Expects the iterator on the valueSet element and reads its two attributes by position, X
    ''' maximum first. It relies on the iterator's next node being the coordinates element.
    ''' Coordinates read are appended without clearing the existing list.
    ''' </summary>
    Public Sub ReadXml(ByVal iterator As System.Xml.XPath.XPathNodeIterator)

        If iterator IsNot Nothing Then

            iterator.Current.MoveToFirstAttribute()
            XAxisMaxValue = CInt(iterator.Current.Value)
            iterator.Current.MoveToNextAttribute()
            YAxisMaxValue = CInt(iterator.Current.Value)

            iterator.Current.MoveToParent()

            iterator.MoveNext()
            Dim tempCoordinate As SingleRectangularCoordinate
            Dim coordinateSelector As XPathNodeIterator = iterator.Current.SelectChildren(XPathNodeType.Element)
            While coordinateSelector.MoveNext
                tempCoordinate = New SingleRectangularCoordinate
                tempCoordinate.ReadXml(coordinateSelector)
                Coordinates.Add(tempCoordinate)
                ' Moves the navigator from the coordinate's attribute back to its element so
                ' MoveNext can reach the next sibling.
                coordinateSelector.Current.MoveToParent()
            End While

        End If


    End Sub


    Public Function Clone() As Object Implements System.ICloneable.Clone

        Dim valueSetCopy As SingleRectangularCoordinatesValueSet = CType(Me.MemberwiseClone, SingleRectangularCoordinatesValueSet)

        valueSetCopy.Coordinates = CType(Coordinates.Clone, TCollection(Of SingleRectangularCoordinate))

        Return valueSetCopy

    End Function

End Class
End Namespace
