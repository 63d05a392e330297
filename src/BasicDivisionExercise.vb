Imports ZallaLor.MathResourceStudio5.MyMath

''' <summary>
''' Division exercise of BasicDivision: dividend ÷ divisor = quotient.
''' </summary>
Public Class BasicDivisionExercise
    Inherits BasicOperationsExercise

    Public Sub New(ByVal numberGroup As NumberGroup)

        MyBase.New(numberGroup)

    End Sub

    ''' <summary>
    ''' Needs at least two numbers, since Item(1) throws otherwise. Generated exercises divide
    ''' exactly; an edited pair that does not is rounded to two places, and a zero divisor gives 0.
    ''' </summary>
    Public Overrides Sub CalculateSolution()
        Dim first As Number
        Dim second As Number

        Operation = Enumerations.OperationsEnumeration.Division

        first = NumberGroup.Numbers.Item(0)
        second = NumberGroup.Numbers.Item(1)

        If second.DecimalValue = 0 Then
            NumberGroup.Solution.DecimalValue = 0
        Else
            NumberGroup.Solution.DecimalValue = Decimal.Round(Decimal.Divide(first.DecimalValue, second.DecimalValue), 2, MidpointRounding.AwayFromZero)
        End If
        NumberGroup.Solution.Currency = NumberGroup.Numbers(0).Currency
        NumberGroup.Solution.DecimalPlaces = Utilities.GetNumberOfDecimalPlaces(NumberGroup.Solution.DecimalValue)
        NumberGroup.Solution.DecimalPadding = False
        NumberGroup.Solution.SetFormatting()

    End Sub

    ''' <summary>
    ''' Returns True only when the user confirms with OK and the divisor is not zero; otherwise the
    ''' numbers and solution stay unchanged.
    ''' </summary>
    Public Overrides Function Edit() As Boolean
        Return BasicOperationsSupport.EditNumbers(Me, "Dividend:", "Divisor:", False)
    End Function

    Public Overrides Function Clone() As Object
        Dim myExercise As BasicDivisionExercise
        myExercise = DirectCast(Me.MemberwiseClone(), BasicDivisionExercise)
        myExercise = Clone(myExercise)
        Return myExercise
    End Function

End Class
