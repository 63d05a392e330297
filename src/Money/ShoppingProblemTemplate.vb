Namespace Money
''' <summary>
''' A shopping problem template: its text with tags, whether it is selected and what the problem
''' asks for.
''' </summary>
Public Class ShoppingProblemTemplate
    Implements System.ICloneable

    ''' <summary>
    ''' What a template asks for. SolveFor stores these as Integers.
    ''' </summary>
    Public Enum SolveForType
        TotalCost = 0
    End Enum

    Public Property Index As Integer
    Public Property Text As String
    Public Property Active As Boolean
    Public Property SolveFor As Integer

    ''' <summary>
    ''' A shallow copy is enough because the integer and boolean properties are values and strings
    ''' are immutable.
    ''' </summary>
    Public Function Clone() As Object Implements System.ICloneable.Clone

        Return Me.MemberwiseClone()

    End Function

End Class
End Namespace
