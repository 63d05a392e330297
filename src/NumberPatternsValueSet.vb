' Holds the pattern and solution text for one exercise and moves it to and from a valueSet XML
' element that has two attributes.
Imports System.Xml
Imports System.Xml.XPath

Public Class NumberPatternsValueSet
    Implements ICloneable

#Region "Properties"
    Private _pattern As String
    Public Property Pattern() As String
        Get
            Return _pattern
        End Get
        Set(ByVal value As String)
            _pattern = value
        End Set
    End Property

    Private _solution As String
    Public Property Solution() As String
        Get
            Return _solution
        End Get
        Set(ByVal value As String)
            _solution = value
        End Set
    End Property
#End Region

    Public Sub New()

    End Sub

    Public Function WriteXml(ByVal writer As XmlTextWriter) As XmlTextWriter
        ' A Nothing writer writes nothing and is returned as Nothing.
        If Not writer Is Nothing Then
            writer.WriteStartElement("valueSet")

            writer.WriteAttributeString("pattern", Pattern)
            writer.WriteAttributeString("solution", Solution)

            writer.WriteEndElement()
        End If
        Return writer
    End Function

    Public Sub ReadXml(ByVal iterator As System.Xml.XPath.XPathNodeIterator)
        ' Attributes are read by position, not by name: the first becomes Pattern and the second
        ' becomes Solution, matching the order WriteXml uses. The iterator must already be on the
        ' element.
        If Not iterator Is Nothing Then
            iterator.Current.MoveToFirstAttribute()
            Pattern = iterator.Current.Value
            iterator.Current.MoveToNextAttribute()
            Solution = iterator.Current.Value
        End If
    End Sub

    Public Function Clone() As Object Implements System.ICloneable.Clone
        ' A memberwise copy is enough here, because both fields are strings and strings are
        ' immutable.
        Dim copy As NumberPatternsValueSet = MyClass.MemberwiseClone

        Return copy
    End Function
End Class
