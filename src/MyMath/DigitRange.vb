' Holds a Long lower and upper bound as two independent properties, with no check that Min stays
' at or below Max.
Namespace MyMath
Public Class DigitRange

    Public Sub New()
    End Sub

#Region "PROPERTIES"

    Private _min As Long
    Public Property Min() As Long
        Get
            Return Me._min
        End Get
        Set(ByVal value As Long)
            Me._min = value
        End Set
    End Property

    Private _max As Long
    Public Property Max() As Long
        Get
            Return Me._max
        End Get
        Set(ByVal value As Long)
            Me._max = value
        End Set
    End Property

#End Region

End Class
End Namespace
