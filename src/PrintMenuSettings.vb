Imports System.ComponentModel

''' <summary>
''' Options remembered from the print menu. Both counts default to 1 and Collate defaults to True.
''' </summary>
Public Class PrintMenuSettings

    Public Sub New()
    End Sub
    Private _saveCopySettings As Boolean
    ''' <summary>
    ''' Gets or sets the Use Save Copy Settings value.
    ''' </summary>
    <Browsable(True)> _
    Public Property SaveCopySettings() As Boolean
        Get
            Return _saveCopySettings
        End Get
        Set(ByVal Value As Boolean)
            _saveCopySettings = Value
        End Set
    End Property
    Private _printDocuments As Integer = 1
    ''' <summary>
    ''' Gets or sets the Print Documents value.
    ''' </summary>
    <Browsable(True)> _
    Public Property PrintDocuments() As Integer
        Get
            Return _printDocuments
        End Get
        Set(ByVal Value As Integer)
            _printDocuments = Value
        End Set
    End Property
    Private _printAnswerKeys As Integer = 1
    ''' <summary>
    ''' Gets or sets the Print AnswerKeys value.
    ''' </summary>
    <Browsable(True)> _
    Public Property PrintAnswerKeys() As Integer
        Get
            Return _printAnswerKeys
        End Get
        Set(ByVal Value As Integer)
            _printAnswerKeys = Value
        End Set
    End Property
    Private _collate As Boolean = True
    ''' <summary>
    ''' Gets or sets the Collate Option.
    ''' </summary>
    ''' <value>Boolean</value>
    ''' <returns>Boolean</returns>
    <Browsable(True)> _
    Public Property Collate() As Boolean
        Get
            Return _collate
        End Get
        Set(ByVal value As Boolean)
            _collate = value
        End Set
    End Property

#Region "Write Properites"
    ''' <summary>
    ''' Writes properties in the class.
    ''' </summary>
    Public Function WriteProperties(ByVal writer As System.Xml.XmlTextWriter) As System.Xml.XmlTextWriter
        ' The prefix is fixed here, while ReadProperties takes its prefix from the caller. The
        ' caller must pass "PrintMenuSettings" to read back what this writes.
        If Not (writer Is Nothing) Then
            Return XmlUtilities.WriteProperties(writer, Me, "PrintMenuSettings")
        End If
        Return writer
    End Function
#End Region ' Write Properites

#Region "Read Properites"
    ''' <summary>
    ''' Reads in values stored in the Xml and sets the class's values.
    ''' </summary>
    Public Sub ReadProperties(ByVal iterator As System.Xml.XPath.XPathNodeIterator, ByVal prefix As String)
        ' With no iterator nothing is read, and the current values remain.
        If Not (iterator Is Nothing) Then
            XmlUtilities.ReadProperties(iterator, Me, prefix)
        End If
    End Sub
#End Region ' Read Properites

End Class
