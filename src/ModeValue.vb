''' <summary>
''' Pairs a decimal value with the number of times it occurs. Clone makes a memberwise copy, which
''' fully duplicates the object, since both fields are value types.
''' </summary>
Public Class ModeValue
    Implements ICloneable

    Private _value As Decimal
    Public Property Value() As Decimal
        Get
            Return _value
        End Get
        Set(ByVal value As Decimal)
            _value = value
        End Set
    End Property

    Private _occurrences As Integer
    Public Property Occurrences() As Integer
        Get
            Return _occurrences
        End Get
        Set(ByVal value As Integer)
            _occurrences = value
        End Set
    End Property

    Public Function Clone() As Object Implements ICloneable.Clone

        '#####################################################################################################################################

        Dim copy As ModeValue
        copy = Me.MemberwiseClone
        Return copy

        '#####################################################################################################################################

    End Function

End Class
