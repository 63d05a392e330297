''' <summary>
''' Pairs a string Value with an Active flag, and Clone returns a memberwise copy; PlaceValue saves
''' and restores only the Active flag of each item in its RoundToCollection.
''' </summary>
Public Class PatternItem : Implements ICloneable

    Private [_value] As String
    Public Property [Value]() As String
        Get
            Return [_value]
        End Get
        Set(ByVal value As String)
            [_value] = value
        End Set
    End Property

    Private [_active] As Boolean
    Public Property Active() As Boolean
        Get
            Return [_active]
        End Get
        Set(ByVal value As Boolean)
            [_active] = value
        End Set
    End Property

#Region "ICloneable Members"

    Public Function Clone() As Object Implements System.ICloneable.Clone
        Return DirectCast(Me.MemberwiseClone, PatternItem)
    End Function

#End Region

End Class
