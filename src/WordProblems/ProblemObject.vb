' Holds an index with singular and plural text forms, and can copy itself.
Namespace WordProblems
Public Class ProblemObject
    Implements ICloneable

#Region " DAL "

#Region " Properties "

    Private _index As Integer

    Public Property Index() As Integer
        Get
            Return _index
        End Get
        Set(ByVal value As Integer)
            _index = value
        End Set
    End Property

    ''' <summary>
    ''' Starts as an empty string rather than Nothing, as does the plural field.
    ''' </summary>
    Private _singular As String = String.Empty

    Public Property Singular() As String
        Get
            Return _singular
        End Get
        Set(ByVal value As String)
            _singular = value
        End Set
    End Property

    Private _plural As String = String.Empty

    Public Property Plural() As String
        Get
            Return _plural
        End Get
        Set(ByVal value As String)
            _plural = value
        End Set
    End Property

#End Region

#End Region

    Public Function Clone() As Object Implements System.ICloneable.Clone

        ' MemberwiseClone makes a shallow copy; since .NET strings are immutable, setting a
        ' property on the copy leaves the original unchanged.
        Return Me.MemberwiseClone()

    End Function

End Class
End Namespace
