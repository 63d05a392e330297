''' <summary>
''' Holds an application name, four integer version parts and a separate version string, each behind
''' a plain read/write property with no validation. Both strings start as empty strings rather than
''' Nothing, and the integer parts start at zero.
''' </summary>
Public Class FileVersionInfo
    Private _applicationName As String = String.Empty
    Private _majorVersion As Integer
    Private _minorVersion As Integer
    Private _buildVersion As Integer
    Private _revisionVersion As Integer
    Private _version As String = String.Empty

    Public Property ApplicationName() As String
        Get
            Return _applicationName
        End Get
        Set(ByVal Value As String)
            _applicationName = Value
        End Set
    End Property
    Public Property MajorVersion() As Integer
        Get
            Return _majorVersion
        End Get
        Set(ByVal Value As Integer)
            _majorVersion = Value
        End Set
    End Property
    Public Property MinorVersion() As Integer
        Get
            Return _minorVersion
        End Get
        Set(ByVal Value As Integer)
            _minorVersion = Value
        End Set
    End Property
    Public Property BuildVersion() As Integer
        Get
            Return _buildVersion
        End Get
        Set(ByVal Value As Integer)
            _buildVersion = Value
        End Set
    End Property
    Public Property RevisionVersion() As Integer
        Get
            Return _revisionVersion
        End Get
        Set(ByVal Value As Integer)
            _revisionVersion = Value
        End Set
    End Property
    ''' <summary>
    ''' Version is stored on its own: setting the four numeric parts never updates it, and setting
    ''' it never parses into them, so callers keep the two in step themselves.
    ''' </summary>
    Public Property Version() As String
        Get
            Return _version
        End Get
        Set(ByVal Value As String)
            _version = Value
        End Set
    End Property
End Class
