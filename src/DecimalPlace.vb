''' <summary>
''' A number of Decimal Places as might be used for rounding.
''' </summary>
''' <remarks></remarks>
Public Class DecimalPlace
    Implements ICloneable
    Public Property Value() As Integer

    Public Property Selected() As Boolean

    ''' <summary>
    ''' Value starts at 0 and Selected starts at False.
    ''' </summary>
    Public Sub New()

    End Sub

    Public Sub New(ByVal value As Integer)
        Me.Value = value
    End Sub

    ''' <summary>
    ''' Both properties are value types, so the copy is fully independent.
    ''' </summary>
    Public Function Clone() As Object Implements ICloneable.Clone
        Return MyBase.MemberwiseClone
    End Function
End Class
