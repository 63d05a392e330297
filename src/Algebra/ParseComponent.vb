' Holds one parsed algebra token: its component type, the types of its neighbours, raw and display
' text, and group and level numbers.
Namespace Algebra
Public Class ParseComponent
    Implements ICloneable

    Public Property ParseType() As AlgebraComponentTypeEnumeration
    Public Property LeadingComponent() As AlgebraComponentTypeEnumeration
    Public Property FollowingComponent() As AlgebraComponentTypeEnumeration
    Public Property Symbol() As Boolean
    Public Property Value() As String = String.Empty
    Public Property DisplayValue() As String = String.Empty
    Public Property Group() As Integer
    Public Property Level() As Integer

    Public Sub New()

    End Sub
    Public Sub New(ByVal type As AlgebraComponentTypeEnumeration, ByVal value As String)
        ParseType = type
        Me.Value = value
    End Sub
    ''' <summary>
    ''' MemberwiseClone gives an independent copy, since every property is an enum, Boolean, Integer
    ''' or immutable String.
    ''' </summary>
    Public Function Clone() As Object Implements System.ICloneable.Clone
        Dim pc As ParseComponent
        pc = MemberwiseClone()
        Return pc
    End Function
End Class
End Namespace
