Imports System.Collections.Generic

Namespace Money
''' <summary>
''' Compares money units by their value.
''' </summary>
Public Class CompareByValue
    Implements IComparer(Of MoneyUnit)

    Private _ascending As Boolean

    ''' <summary>
    ''' Creates a new instance of the CompareByValue class.
    ''' </summary>
    ''' <param name="ascending"></param>
    Public Sub New(ByVal ascending As Boolean)
        MyBase.New()
        Me._ascending = ascending
    End Sub

    ''' <summary>
    ''' Compares two objects.
    ''' </summary>
    ''' <param name="x"></param>
    ''' <param name="y"></param>
    ''' <returns></returns>
    Public Function Compare(ByVal x As MoneyUnit, ByVal y As MoneyUnit) As Integer Implements System.Collections.Generic.IComparer(Of MoneyUnit).Compare
        ' The null checks run before the direction swap, so Nothing sorts after every unit in both
        ' ascending and descending order.
        If (x Is Nothing AndAlso y Is Nothing) Then
            Return 0
        ElseIf (x Is Nothing And Not y Is Nothing) Then
            Return 1
        ElseIf (Not x Is Nothing And y Is Nothing) Then
            Return -1
        Else
            Dim MoneyUnit1 As MoneyUnit
            Dim MoneyUnit2 As MoneyUnit

            ' Descending order swaps the operands rather than negating the result.
            If Me._ascending Then
                MoneyUnit1 = x
                MoneyUnit2 = y
            Else
                MoneyUnit1 = y
                MoneyUnit2 = x
            End If

            Return Decimal.Compare(MoneyUnit1.Value, MoneyUnit2.Value)
        End If
    End Function

End Class
End Namespace
