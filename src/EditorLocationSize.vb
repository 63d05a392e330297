Imports System.ComponentModel

''' <summary>
''' Same fields as WindowLocationSize, with smaller defaults: 750 x 500 at (100, 100), state 2 and
''' splitter 250.
''' </summary>
Public Class EditorLocationSize

    Public Sub New()
    End Sub
    Private _width As Integer = 750
    ''' <summary>
    ''' Gets or sets the width of the window
    ''' </summary>
    ''' <value>Integer</value>
    ''' <returns>Integer</returns>
    <Browsable(True)> _
    Public Property Width() As Integer
        Get
            Return _width
        End Get
        Set(ByVal Value As Integer)
            _width = Value
        End Set
    End Property
    Private _height As Integer = 500
    ''' <summary>
    ''' Gets or sets the height of the window
    ''' </summary>
    ''' <value>Integer</value>
    ''' <returns>Integer</returns>
    <Browsable(True)> _
    Public Property Height() As Integer
        Get
            Return _height
        End Get
        Set(ByVal Value As Integer)
            _height = Value
        End Set
    End Property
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
    Private _windowState As Integer = 2
    ''' <summary>
    ''' Gets or sets the Windowstate of the window
    ''' </summary>
    <Browsable(True)> _
    Public Property WindowState() As Integer
        Get
            Return _windowState
        End Get
        Set(ByVal Value As Integer)
            _windowState = Value
        End Set
    End Property

    Private _splitterDistance As Integer = 250
    ''' <summary>
    ''' Gets or sets the SplitterDistance Property of the window
    ''' </summary>
    <Browsable(True)> _
    Public Property SplitterDistance() As Integer
        Get
            Return _splitterDistance
        End Get
        Set(ByVal Value As Integer)
            _splitterDistance = Value
        End Set
    End Property

#Region "Write Properites"
    ''' <summary>
    ''' Writes properties in the class.
    ''' </summary>
    Public Function WriteProperties(ByVal writer As System.Xml.XmlTextWriter, ByVal prefix As String) As System.Xml.XmlTextWriter
        ' A Nothing writer is returned unchanged, and nothing is written for this object.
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
        ' With no iterator nothing is read, and the defaults remain.
        If Not (iterator Is Nothing) Then
            XmlUtilities.ReadProperties(iterator, Me, prefix)
        End If
    End Sub
#End Region ' Read Properites

End Class
