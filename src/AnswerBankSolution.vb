''' <summary>
''' Holds one answer bank solution as a display string, a decimal value and the index of the
''' exercise it came from. CompareAnswerBankSolution orders these solutions for sorting by their
''' decimal value alone, so the display string plays no part in the order.
''' </summary>
Public Class AnswerBankSolution

#Region " Properties "

    Private _formattedValue As String
    Public Property FormattedValue() As String
        Get
            Return Me._formattedValue
        End Get
        Set(ByVal Value As String)
            Me._formattedValue = Value
        End Set
    End Property

    Private _decimalValue As Decimal
    Public Property DecimalValue() As Decimal
        Get
            Return Me._decimalValue
        End Get
        Set(ByVal Value As Decimal)
            Me._decimalValue = Value
        End Set
    End Property

    Private _exerciseIndex As Integer
    Public Property ExerciseIndex() As Integer
        Get
            Return Me._exerciseIndex
        End Get
        Set(ByVal Value As Integer)
            Me._exerciseIndex = Value
        End Set
    End Property

#End Region

End Class

''' <summary>
''' Sorts Answer Bank solutions.
''' </summary>
Public Class CompareAnswerBankSolution
    Implements System.Collections.Generic.IComparer(Of AnswerBankSolution)

    Public Function Compare(ByVal x As AnswerBankSolution, ByVal y As AnswerBankSolution) As Integer _
        Implements System.Collections.Generic.IComparer(Of AnswerBankSolution).Compare
        If x Is Nothing AndAlso y Is Nothing Then
            Return 0
        ElseIf x Is Nothing And Not y Is Nothing Then
            ' Nothing sorts after any instance, so null entries end up at the end of an ascending
            ' sort.
            Return 1
        ElseIf Not x Is Nothing And y Is Nothing Then
            Return -1
        Else
            ' Only DecimalValue is compared, so two solutions with equal decimals return 0, and an
            ' unstable sort may swap them.
            Return Decimal.Compare(x.DecimalValue, y.DecimalValue)
        End If
    End Function

End Class
