''' <summary>
''' Holds a single HideEvaluation setting. ResetInfoPops sets it back to False, and it is saved to
''' and loaded from XML by passing this object to XmlUtilities under the name "InfoPops".
''' </summary>
Public Class InfoPops

#Region "Properties"

    Private _hideEvaluation As Boolean
    <System.ComponentModel.Browsable(True)> _
    Public Property HideEvaluation() As Boolean
        Get
            Return _hideEvaluation
        End Get
        Set(ByVal value As Boolean)
            _hideEvaluation = value
        End Set
    End Property

#End Region

#Region "Methods"

    Public Sub ResetInfoPops()
        Me.HideEvaluation = False
    End Sub

#End Region

#Region "Serialization"

    Public Function WriteProperties(ByVal writer As System.Xml.XmlTextWriter) As System.Xml.XmlTextWriter

        ' A Nothing writer is returned as Nothing, and nothing is written.
        If writer IsNot Nothing Then

            writer = XmlUtilities.WriteProperties(writer, Me, "InfoPops")

        End If

        Return writer

    End Function

    Public Sub ReadProperties(ByVal iterator As System.Xml.XPath.XPathNodeIterator)

        ' A Nothing iterator leaves the current setting unchanged.
        If iterator IsNot Nothing Then

            XmlUtilities.ReadProperties(iterator, Me, "InfoPops")

        End If

    End Sub

#End Region

End Class
