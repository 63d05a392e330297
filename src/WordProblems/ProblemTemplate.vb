' Holds one word-problem template as an index, its text and an active flag, and can produce a copy
' of itself.
Namespace WordProblems

    Public Class ProblemTemplate
        Implements ICloneable

        Public Sub New()

        End Sub

#Region " Public Properties "

        Private _index As Integer

        Public Property Index() As Integer
            Get
                Return Me._index
            End Get
            Set(ByVal Value As Integer)
                Me._index = Value
            End Set
        End Property

        Private _text As String

        Public Property Text() As String
            Get
                Return Me._text
            End Get
            Set(ByVal Value As String)
                Me._text = Value
            End Set
        End Property

        Private _active As Boolean

        Public Property Active() As Boolean
            Get
                Return Me._active
            End Get
            Set(ByVal Value As Boolean)
                Me._active = Value
            End Set
        End Property

#End Region

#Region " Methods "

        ''' <summary>
        ''' MemberwiseClone copies all three fields, and the copy shares the same text string; since
        ''' strings are immutable, setting Text on one object doesn't change the other.
        ''' </summary>
        Public Function Clone() As Object Implements System.ICloneable.Clone
            Return Me.MemberwiseClone()
        End Function


#End Region

    End Class


End Namespace
