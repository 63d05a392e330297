' Holds one pair of unit names, a metric one and a US one, and moves them to and from XML as the
' two attributes of a single conversionItem element. WriteXml appends that element to a writer the
' caller supplies and returns the same writer so writes can be chained. ReadXml fills both
' properties from whichever node the caller's iterator is currently on.
Imports System.Xml.XPath

Namespace MetricConversion
Public Class ConversionItem

#Region "PRIVATE FIELDS"
    Private _unitMetric As String = String.Empty
    Private _unitUS As String = String.Empty
#End Region


#Region "PROPERTIES"
    Public Property UnitMetric() As String
        Get
            Return _unitMetric
        End Get
        Set(ByVal value As String)
            _unitMetric = value
        End Set
    End Property

    Public Property UnitUS() As String
        Get
            Return _unitUS
        End Get
        Set(ByVal value As String)
            _unitUS = value
        End Set
    End Property
#End Region


#Region "METHODS"
    Public Function WriteXml(ByVal writer As System.Xml.XmlTextWriter) As System.Xml.XmlTextWriter
        ' A Nothing writer is skipped without error and handed back unchanged.
        If writer Is Nothing = False Then

            writer.WriteStartElement("conversionItem")

            'WRITE unitMetric ATTRIBUTE
            writer.WriteAttributeString("unitMetric", Me.UnitMetric)

            'WRITE unitUS ATTRIBUTE
            writer.WriteAttributeString("unitUS", Me.UnitUS)

            writer.WriteEndElement()
        End If

        Return writer
    End Function

    Public Sub ReadXml(ByVal iterator As XPathNodeIterator)
        ' The caller must already have moved the iterator onto the conversionItem node, because
        ' only Current is read and the iterator is never advanced here.
        If iterator Is Nothing = False Then

            'READ unitMetric ATTRIBUTE
            Me.UnitMetric = iterator.Current.GetAttribute("unitMetric", String.Empty)

            'READ unitUS ATTRIBUTE
            Me.UnitUS = iterator.Current.GetAttribute("unitUS", String.Empty)

            ' The navigator stays on the element for the caller's iteration.
        End If
    End Sub
#End Region

End Class
End Namespace
