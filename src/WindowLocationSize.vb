Imports System.ComponentModel

''' <summary>
''' Saved position, size, state and splitter distance of a resizable window. The defaults are 780 x
''' 580 at (100, 100), with state 2 and splitter 450.
''' </summary>
Public Class WindowLocationSize

    Public Sub New()
    End Sub
    Private _width As Integer = 780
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
    Private _height As Integer = 580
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
    ''' <summary>
    ''' This is stored as a plain Integer. Nothing in this class limits it to particular values.
    ''' </summary>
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

    Private _splitterDistance As Integer = 450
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

#Region "Write Properties"
    ''' <summary>
    ''' Writes properties in the class.
    ''' </summary>
    Public Function WriteProperties(ByVal writer As System.Xml.XmlTextWriter, ByVal prefix As String) As System.Xml.XmlTextWriter
        ' A Nothing writer comes back unchanged, so chained calls continue without writing
        ' anything for this object.
        If Not (writer Is Nothing) Then
            Return XmlUtilities.WriteProperties(writer, Me, prefix)
        End If
        Return writer
    End Function
#End Region ' Write Properties

#Region "Read Properties"
    ''' <summary>
    ''' Reads in values stored in the Xml and sets the class's values.
    ''' </summary>
    Public Sub ReadProperties(ByVal iterator As System.Xml.XPath.XPathNodeIterator, ByVal prefix As String)
        ' With no iterator nothing is read, and the current values remain.
        If Not (iterator Is Nothing) Then
            XmlUtilities.ReadProperties(iterator, Me, prefix)
        End If
    End Sub
#End Region ' Read Properties

End Class
