' Holds one fact-family entry, made of two operands, a result and an operation code, and moves it
' to and from XML. WriteXml emits an inputOutputValue element with four attributes, and ReadXml
' reads them back by position rather than by name. The two methods must therefore keep the order
' input1, input2, output, operation.
Namespace BasicNumberOperations
Public Class FactFamiliesValue

    Public Sub New()

    End Sub

    Private _element1 As Integer
    Public Property Element1() As Integer
        Get
            Return _element1
        End Get
        Set(ByVal Value As Integer)
            _element1 = Value
        End Set
    End Property

    Private _element2 As Integer
    Public Property Element2() As Integer
        Get
            Return _element2
        End Get
        Set(ByVal Value As Integer)
            _element2 = Value
        End Set
    End Property

    Private _result As Integer
    Public Property Result() As Integer
        Get
            Return _result
        End Get
        Set(ByVal Value As Integer)
            _result = Value
        End Set
    End Property

    Private _operation As Integer
    Public Property Operation() As Integer
        Get
            Return _operation
        End Get
        Set(ByVal Value As Integer)
            _operation = Value
        End Set
    End Property

    Public Function WriteXml(ByVal writer As System.Xml.XmlTextWriter) As System.Xml.XmlTextWriter
        ' A Nothing writer writes nothing and is returned as is; otherwise the same writer is
        ' returned so calls can be chained.
        If (Not writer Is Nothing) Then
            writer.WriteStartElement("inputOutputValue")
            writer.WriteAttributeString("input1", Me.Element1)
            writer.WriteAttributeString("input2", Me.Element2)
            writer.WriteAttributeString("output", Me.Result)
            writer.WriteAttributeString("operation", Me.Operation)
            writer.WriteEndElement()
        End If
        Return writer
    End Function
    Public Sub ReadXml(ByVal iterator As System.Xml.XPath.XPathNodeIterator)
        ' iterator.Current must already be on the element, because the method moves straight to
        ' its attributes without calling MoveNext.
        If iterator Is Nothing Then Return
        iterator.Current.MoveToFirstAttribute()
        ' Attribute text is converted to Integer implicitly, so a non-numeric value throws
        ' InvalidCastException partway through, leaving earlier properties already assigned.
        Me.Element1 = iterator.Current.Value
        iterator.Current.MoveToNextAttribute()
        Me.Element2 = iterator.Current.Value
        iterator.Current.MoveToNextAttribute()
        Me.Result = iterator.Current.Value
        iterator.Current.MoveToNextAttribute()
        Me.Operation = iterator.Current.Value
    End Sub

End Class
End Namespace
