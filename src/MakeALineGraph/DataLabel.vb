Imports System.Xml

Namespace MakeALineGraph
''' <summary>
''' A named label for line graph data. The name is its only state, so saving and reading it
''' round-trips just one attribute.
''' </summary>
Public Class DataLabel
    Implements ICloneable

#Region " Fields "
    Private _name As String
#End Region
#Region " Constructors "
    Public Sub New()
        _name = String.Empty
    End Sub
#End Region
#Region " Properties "
    Public Property Name() As String
        Get
            Return _name
        End Get
        Set(ByVal Value As String)
            _name = Value
        End Set
    End Property
#End Region
#Region " Methods "
    ''' <summary>
    ''' Implement the clone method to copy a Data label object
    ''' and prepare it for drawing. Uses shallow copy
    ''' </summary>
    ''' <returns>a clone of the data label</returns>
    Public Function Clone() As Object Implements ICloneable.Clone
        Dim copy As DataLabel
        ' A member-wise copy is enough because the only field is a String, which is immutable, so
        ' the copy shares nothing that can change.
        copy = DirectCast(MemberwiseClone(), DataLabel)
        Return copy
    End Function
    ''' <summary>
    ''' Write out the exercise spec xml from this data label
    ''' </summary>
    ''' <param name="writer"></param>
    ''' <returns></returns>
    Public Function WriteXml(ByVal writer As XmlTextWriter) As XmlTextWriter

        ' With no writer, nothing is written and the same Nothing is handed back.
        If writer Is Nothing Then
            Return writer
        End If

        writer.WriteStartElement("dataLabel")
        writer.WriteAttributeString("name", Name)
        writer.WriteEndElement()

        Return writer

    End Function
    ''' <summary>
    ''' Reads a data label from an exercise definition xml
    ''' </summary>
    ''' <param name="iterator">the iterator pointing to the data label element to read</param>
    ''' <remarks></remarks>
    Public Sub ReadXml(ByVal iterator As System.Xml.XPath.XPathNodeIterator)
        If iterator Is Nothing Then
            Exit Sub
        End If

        'read whatever attributes there are
        iterator.Current.MoveToFirstAttribute()
        ' WriteXml writes only the name attribute, so the first attribute of the element is read
        ' as the name.
        Name = iterator.Current.Value

    End Sub
#End Region
End Class
End Namespace
