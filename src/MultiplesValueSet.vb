' Holds one multiples exercise's number, how many multiples to list, and the answer text.
' CalculateSolution builds Solution from NumericValue and NumberOfMultiples, so both must be set
' first. Only NumericValue goes to and from XML, and ReadXml does not recompute Solution.
Imports System.Globalization
Imports System.Xml
Imports System.Xml.XPath

Imports ZallaLor.MathResourceStudio5.MyMath


Public Class MultiplesValueSet

    Implements ICloneable

    ' fields:
    Private _numericValue As Integer
    Private _solution As String
    Private _numberOfMultiples As Integer

    ' methods:

    ' solve the problem and assign the value to the solution
    Public Sub CalculateSolution()
        Solution = Utilities.GetMultiples(NumericValue, NumberOfMultiples)
    End Sub


    Public Function WriteXml(ByVal writer As XmlTextWriter) As XmlTextWriter
        'write the node and attributes
        If Not writer Is Nothing Then
            'write the node and attributes
            writer.WriteStartElement("valueSet")
            ' The invariant culture keeps the stored number independent of the user's locale,
            ' matching the invariant parse in ReadXml.
            writer.WriteAttributeString("numericValue", NumericValue.ToString(CultureInfo.InvariantCulture))
            writer.WriteEndElement()
        End If
        Return writer
    End Function


    Public Sub ReadXml(ByVal iterator As XPathNodeIterator)
        If Not iterator Is Nothing Then
            ' The number is read from the current node's first attribute, which is the single
            ' attribute WriteXml emits. A null iterator leaves the value unchanged.
            iterator.Current.MoveToFirstAttribute()
            NumericValue = Utilities.IntegerStringToInvariantInteger(iterator.Current.Value)
        End If
    End Sub


    ''' <summary>
    ''' A shallow copy is enough because every field is an Integer or an immutable String.
    ''' </summary>
    Public Function Clone() As Object Implements System.ICloneable.Clone
        ' copy this one
        Return MemberwiseClone()
    End Function


    Public Property NumericValue() As Integer
        Get
            Return _numericValue
        End Get
        Set(ByVal value As Integer)
            _numericValue = value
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

    Public Property NumberOfMultiples() As Integer
        Get
            Return _numberOfMultiples
        End Get
        Set(ByVal value As Integer)
            _numberOfMultiples = value
        End Set
    End Property

End Class
