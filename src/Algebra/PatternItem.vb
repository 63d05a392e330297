' Pairs a string value with an active flag that can be switched on or off, plus a member-wise
' Clone.
Namespace Algebra
Public Class PatternItem
    Implements ICloneable

    Public Sub New()

    End Sub
    Public Property Value() As String
    Public Property Active() As Boolean
    Public Function Clone() As Object Implements System.ICloneable.Clone
        Dim pi As PatternItem
        pi = MemberwiseClone()
        Return pi
    End Function
End Class
End Namespace
