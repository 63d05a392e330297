''' <summary>
''' Holds a value string and a label string, both empty by default. Clone makes a memberwise copy,
''' which is enough here because both fields are strings. The copy and the original can be
''' reassigned independently.
''' </summary>
Public Class MeanMedianModeElement
    Implements ICloneable

    Private _value As String = String.Empty
    Public Property Value() As String
        Get
            Return _value
        End Get
        Set(ByVal value As String)
            _value = value
        End Set
    End Property

    Private _label As String = String.Empty
    Public Property Label() As String
        Get
            Return _label
        End Get
        Set(ByVal value As String)
            _label = value
        End Set
    End Property

    Public Function Clone() As Object Implements ICloneable.Clone

        '#####################################################################################################################################

        Dim copy As MeanMedianModeElement
        copy = Me.MemberwiseClone
        Return copy

        '#####################################################################################################################################

    End Function

End Class
