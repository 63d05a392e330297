' Holds one wages problem template's index, text, active flag and SolveFor value, and clones it as
' a shallow copy.
Namespace ConsumerMath
Public Class WagesProblemTemplate
    Implements System.ICloneable

    Public Property Index As Integer
    Public Property Text As String
    Public Property Active As Boolean
    Public Property SolveFor As Integer

    Public Function Clone() As Object Implements System.ICloneable.Clone

        Return Me.MemberwiseClone()

    End Function

End Class
End Namespace
