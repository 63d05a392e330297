' Holds one input/output pair, the second operand and the operation linking them, and saves or
' restores them as attributes of an XML element. WriteXml writes the four values as strings, with
' the operation stored as its integer value, and ReadXml reads them back by attribute position.
Imports System.Xml

Public Class InputOutputValue
    Public Sub New()
    End Sub
    Private _input1 As Integer
    Public Property Input1() As Integer
        Get
            Return _input1
        End Get
        Set(ByVal value As Integer)
            _input1 = value
        End Set
    End Property
    Private _input2 As Integer
    Public Property Input2() As Integer
        Get
            Return _input2
        End Get
        Set(ByVal value As Integer)
            _input2 = value
        End Set
    End Property
    Private _output As Integer
    Public Property Output() As Integer
        Get
            Return _output
        End Get
        Set(ByVal value As Integer)
            _output = value
        End Set
    End Property
    Private _operation As InputOutputOperationEnumeration
    Public Property Operation() As InputOutputOperationEnumeration
        Get
            Return _operation
        End Get
        Set(ByVal value As InputOutputOperationEnumeration)
            _operation = value
        End Set
    End Property
    ''' <summary>
    ''' Emits one inputOutputValue element with attributes input1, input2, output and operation in
    ''' that order; a Nothing writer writes nothing and is returned as is.
    ''' </summary>
    Public Function WriteXml(ByVal writer As Xml.XmlTextWriter) As Xml.XmlTextWriter
        If writer IsNot Nothing Then
            writer.WriteStartElement("inputOutputValue")
            writer.WriteAttributeString("input1", CStr(Input1))
            writer.WriteAttributeString("input2", CStr(Input2))
            writer.WriteAttributeString("output", CStr(Output))
            writer.WriteAttributeString("operation", CStr(CInt(Operation)))
            writer.WriteEndElement()
        End If
        Return writer
    End Function
    ''' <summary>
    ''' Reads attributes by position rather than by name, so they must appear in the order WriteXml
    ''' writes them. Each value passes through CInt, so a non-numeric attribute throws. For example,
    ''' operation="1" becomes the enumeration member whose value is 1.
    ''' </summary>
    Public Sub ReadXml(ByVal iterator As XPath.XPathNodeIterator)
        If iterator IsNot Nothing Then
            iterator.Current.MoveToFirstAttribute()
            Input1 = CInt(iterator.Current.Value)
            iterator.Current.MoveToNextAttribute()
            Input2 = CInt(iterator.Current.Value)
            iterator.Current.MoveToNextAttribute()
            Output = CInt(iterator.Current.Value)
            iterator.Current.MoveToNextAttribute()
            Operation = CType(CInt(iterator.Current.Value), InputOutputOperationEnumeration)
        End If
    End Sub
End Class
