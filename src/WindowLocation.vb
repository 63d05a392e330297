Imports System.ComponentModel

''' <summary>
''' Position only, with no size, for windows whose size is not saved. Both coordinates default to
''' 100.
''' </summary>
Public Class WindowLocation

    Public Sub New()
    End Sub
    Private _left As Integer = 100
    ''' <summary>
    ''' Gets or sets the Left Property of the window
    ''' </summary>
    <Browsable(True)> _
    Public Property Left() As Integer
        Get
            Return _left
        End Get
        Set(ByVal Value As Integer)
            _left = Value
        End Set
    End Property
    Private _top As Integer = 100
    ''' <summary>
    ''' Gets or sets the Top Property of the window
    ''' </summary>
    <Browsable(True)> _
    Public Property Top() As Integer
        Get
            Return _top
        End Get
        Set(ByVal Value As Integer)
            _top = Value
        End Set
    End Property

#Region "Write Properites"
    ''' <summary>
    ''' Writes properties in the class.
    ''' </summary>
    Public Function WriteProperties(ByVal writer As System.Xml.XmlTextWriter, ByVal prefix As String) As System.Xml.XmlTextWriter
        ' A Nothing writer is returned unchanged, so the caller's chain of writes continues.
        If Not (writer Is Nothing) Then
            Return XmlUtilities.WriteProperties(writer, Me, prefix)
        End If
        Return writer
    End Function
#End Region ' Write Properites

#Region "Read Properites"
    ''' <summary>
    ''' Reads in values stored in the Xml and sets the class's values.
    ''' </summary>
    Public Sub ReadProperties(ByVal iterator As System.Xml.XPath.XPathNodeIterator, ByVal prefix As String)
        If Not (iterator Is Nothing) Then
            XmlUtilities.ReadProperties(iterator, Me, prefix)
        End If
    End Sub
#End Region ' Read Properites

End Class
