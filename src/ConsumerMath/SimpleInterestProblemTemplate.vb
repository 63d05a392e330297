' Holds one problem template's settings (an index, its text, an active flag and an integer
' selecting what to solve for) as plain properties over private fields, and copies itself through
' ICloneable.
Namespace ConsumerMath

Public Class SimpleInterestProblemTemplate
    Implements ICloneable
    '
    ' member variables
    '
    Private _index As Integer
    Private _text As String
    Private _active As Boolean
    ''' <summary>
    ''' Stored as given, with no range check, so any integer is accepted.
    ''' </summary>
    Private _solveFor As Integer

    '
    ' construction
    '
    Public Sub New()
    End Sub

    '
    ' properties
    '
    Public Property Index() As Integer
        Get
            Return Me._index
        End Get
        Set(ByVal value As Integer)
            Me._index = value
        End Set
    End Property
    Public Property Text() As String
        Get
            Return Me._text
        End Get
        Set(ByVal value As String)
            Me._text = value
        End Set
    End Property
    Public Property Active() As Boolean
        Get
            Return Me._active
        End Get
        Set(ByVal value As Boolean)
            Me._active = value
        End Set
    End Property
    Public Property SolveFor() As Integer
        Get
            Return Me._solveFor
        End Get
        Set(ByVal value As Integer)
            Me._solveFor = value
        End Set
    End Property


    ''' <summary>
    ''' A memberwise copy is enough, because every field is an Integer, Boolean or immutable String,
    ''' so the copy and the original never share anything that can change.
    ''' </summary>
    Public Function Clone() As Object Implements System.ICloneable.Clone
        Return Me.MemberwiseClone()
    End Function

End Class

End Namespace
