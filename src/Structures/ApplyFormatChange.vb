' Holds nine Boolean flags, one for each element category its properties name, and gives the
' structure value equality. Equals, = and <> all compare these same nine properties.
Namespace Structures
    ''' <summary>
    ''' Defnies the Apply Format change structure.
    ''' </summary>
    Public Structure ApplyFormatChange

        Public Property Exercises() As Boolean

        Public Property Numbering() As Boolean

        Public Property Instructions() As Boolean

        Public Property AnswerBanks() As Boolean

        Public Property TextBlocks() As Boolean

        Public Property Quotes() As Boolean

        Public Property Titles() As Boolean

        Public Property DividerLines() As Boolean

        Public Property LayoutTables() As Boolean

        Public Overrides Function Equals(ByVal obj As Object) As Boolean
            ' A non-matching type or Nothing is never equal; otherwise the check falls to the =
            ' operator.
            If obj Is Nothing OrElse Not Me.GetType().Equals(obj.GetType()) Then
                Return False
            End If

            Return Me = CType(obj, ApplyFormatChange)
        End Function

        Public Overrides Function GetHashCode() As Integer
            ' A constant keeps equal values hashing alike, as Equals requires, so every value gets
            ' the same hash.
            Return 0
        End Function

        Public Shared Operator =(ByVal obj1 As ApplyFormatChange, ByVal obj2 As ApplyFormatChange) As Boolean
            ' And does not short-circuit, so all nine pairs are compared. If any pair differs, the
            ' operator falls through and returns the default False.
            If obj1.Exercises = obj2.Exercises And _
              obj1.Numbering = obj2.Numbering And _
              obj1.Instructions = obj2.Instructions And _
              obj1.AnswerBanks = obj2.AnswerBanks And _
              obj1.TextBlocks = obj2.TextBlocks And _
              obj1.Quotes = obj2.Quotes And _
              obj1.Titles = obj2.Titles And _
              obj1.DividerLines = obj2.DividerLines And _
              obj1.LayoutTables = obj2.LayoutTables Then
                Return True
            End If
        End Operator

        Public Shared Operator <>(ByVal obj1 As ApplyFormatChange, ByVal obj2 As ApplyFormatChange) As Boolean
            ' OrElse stops at the first differing flag and returns True; if all nine match, it
            ' falls through to False.
            If obj1.Exercises <> obj2.Exercises OrElse _
              obj1.Numbering <> obj2.Numbering OrElse _
              obj1.Instructions <> obj2.Instructions OrElse _
              obj1.AnswerBanks <> obj2.AnswerBanks OrElse _
              obj1.TextBlocks <> obj2.TextBlocks OrElse _
              obj1.Quotes <> obj2.Quotes OrElse _
              obj1.Titles <> obj2.Titles OrElse _
              obj1.DividerLines <> obj2.DividerLines OrElse _
              obj1.LayoutTables <> obj2.LayoutTables Then
                Return True
            End If
        End Operator
    End Structure
End Namespace
