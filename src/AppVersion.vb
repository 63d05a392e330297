''' <summary>
''' Holds four integer version parts, each a plain get and set over its own private field that
''' starts at zero. Nothing checks ranges or ties the parts together, so negative or out-of-order
''' values are stored exactly as given.
''' </summary>
Public Class AppVersion
    Public Sub New()
    End Sub

    Private _major As Integer
    Public Property Major() As Integer
        Get
            Return _major
        End Get
        Set(ByVal Value As Integer)
            _major = Value
        End Set
    End Property
    Private _minor As Integer
    Public Property Minor() As Integer
        Get
            Return _minor
        End Get
        Set(ByVal Value As Integer)
            _minor = Value
        End Set
    End Property
    Private _build As Integer
    Public Property Build() As Integer
        Get
            Return _build
        End Get
        Set(ByVal Value As Integer)
            _build = Value
        End Set
    End Property
    Private _revision As Integer
    Public Property Revision() As Integer
        Get
            Return _revision
        End Get
        Set(ByVal Value As Integer)
            _revision = Value
        End Set
    End Property
End Class
