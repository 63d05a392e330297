' Pairs a decimal Value with an Active flag, both plain stored properties that this class never
' derives or validates.
Namespace Money
''' <summary>
''' SelectedMoneyImage represents a selected money image.
''' </summary>
Public Class SelectedMoneyImage

#Region " Properties "
    Private _value As Decimal
    Public Property Value() As Decimal
        Get
            Return _value
        End Get
        Set(ByVal value As Decimal)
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
#End Region

#Region " Constructors "
    ''' <summary>
    ''' Default constructor.
    ''' </summary>
    Public Sub New()
        MyBase.New()
    End Sub
#End Region

End Class
End Namespace
