' Holds one problem's index, text value and active flag, and can copy itself. It writes index and
' active as attributes of a problem XML element and reads them back in the same order; Value is
' neither written nor read.
Imports System.Xml

Namespace Money
''' <summary>
''' A money-related math problem that involves multiplying
''' or dividing items
''' </summary>
Public Class ShoppingProblem
    Implements ICloneable

    Private _index As Integer

    Public Property Index() As Integer
        Get
            Return _index
        End Get
        Set(ByVal value As Integer)
            _index = value
        End Set
    End Property

    Private _value As String

    Public Property Value() As String
        Get
            Return _value
        End Get
        Set(ByVal value As String)
            _value = value
        End Set
    End Property

    Private _active As Boolean

    Public Property Active() As Boolean
        Get
            Return _active
        End Get
        Set(ByVal value As Boolean)
            _active = value
        End Set
    End Property

    Public Function Clone() As Object Implements System.ICloneable.Clone
        ' A shallow copy is enough here, since every field is an Integer, String or Boolean.
        Return Me.MemberwiseClone()
    End Function

    Public Function WriteXml(ByVal writer As System.Xml.XmlTextWriter) As System.Xml.XmlTextWriter
        If Not writer Is Nothing Then
            'Write element start tag
            writer.WriteStartElement("problem")

            'Write attributes
            writer.WriteAttributeString("index", Me.Index.ToString(System.Globalization.CultureInfo.InvariantCulture))
            writer.WriteAttributeString("active", Me.Active)

            'Write element end tag
            writer.WriteEndElement()
        End If
        ' The same writer is returned so calls can be chained; a null writer is passed back
        ' without anything being written.
        Return writer
    End Function

    Public Sub ReadXml(ByVal iterator As System.Xml.XPath.XPathNodeIterator)
        If Not iterator Is Nothing Then
            ' Attributes are read by position, not by name: index must come first and active
            ' second, which is the order WriteXml writes them in.
            iterator.Current.MoveToFirstAttribute()
            ' The index is parsed in the invariant culture to match how WriteXml formats it.
            Index = MyMath.Utilities.IntegerStringToInvariantInteger(iterator.Current.Value())

            iterator.Current.MoveToNextAttribute()
            Active = iterator.Current.Value
        End If
    End Sub
End Class
End Namespace
