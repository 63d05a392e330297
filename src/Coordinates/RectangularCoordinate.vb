' Holds one plotted point as an integer X/Y pair, with layout, label, answer-text and task fields.
' CalculateSolution formats the pair as answer text. WriteXml and ReadXml round-trip only the two
' coordinates, as attributes of a coordinate element, and Clone makes a memberwise copy.
Imports System.Xml.XPath

Namespace Coordinates
Public Class RectangularCoordinate
    Implements ICloneable


    Public Property [CoordinateX]() As Integer
    Public Property [CoordinateY]() As Integer
    Public Property Row() As Integer
    Public Property Column() As Integer
    Public Property Top() As Single
    Public Property Left() As Single
    Public Property Label() As String = String.Empty
    Public Property Solution() As String = String.Empty
    Public Property Task() As Integer


    Public Sub CalculateSolution()
        ' For X = 3 and Y = -2 this produces "(3, -2)".
        Solution = "(" & CoordinateX & ", " & CoordinateY & ")"
    End Sub


    Public Function Clone() As Object Implements System.ICloneable.Clone

        Return Me.MemberwiseClone()

    End Function


    Public Function WriteXml(ByVal writer As System.Xml.XmlTextWriter) As System.Xml.XmlTextWriter

        If writer IsNot Nothing Then

            writer.WriteStartElement("coordinate")
            writer.WriteAttributeString("coordinateX", CStr(CoordinateX))
            writer.WriteAttributeString("coordinateY", CStr(CoordinateY))
            writer.WriteEndElement()

        End If

        Return writer

    End Function
    ''' <summary>
    ''' Attributes are read by position, not by name: the first becomes X and the second Y, the
    ''' order WriteXml writes them in. The iterator's current navigator is left on the second
    ''' attribute, so a caller walking sibling elements must move it back to the parent.
    ''' </summary>
    Public Sub ReadXml(ByVal iterator As System.Xml.XPath.XPathNodeIterator)

        If iterator IsNot Nothing Then

            iterator.Current.MoveToFirstAttribute()
            CoordinateX = CInt(iterator.Current.Value)
            iterator.Current.MoveToNextAttribute()
            CoordinateY = CInt(iterator.Current.Value)

        End If


    End Sub


End Class
End Namespace
