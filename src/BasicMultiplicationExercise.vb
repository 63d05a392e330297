' Turns a number group into a multiplication exercise: CalculateSolution multiplies the group's
' first two numbers and stores the product as the group's solution, Edit hands the exercise to the
' shared basic-operations editor with the factor labels, and Clone copies the exercise.
Imports ZallaLor.MathResourceStudio5.MyMath

''' <summary>
''' Multiplication exercise of BasicMultiplication: multiplicand × multiplier = product.
''' </summary>
Public Class BasicMultiplicationExercise
    Inherits BasicOperationsExercise

    Public Sub New(ByVal numberGroup As NumberGroup)

        MyBase.New(numberGroup)

    End Sub

    Public Overrides Sub CalculateSolution()
        Dim first As Number
        Dim second As Number

        Operation = Enumerations.OperationsEnumeration.Multiplication

        first = NumberGroup.Numbers.Item(0)
        second = NumberGroup.Numbers.Item(1)

        ' Decimal arithmetic keeps the product exact, so 1.5 × 1.5 gives 2.25; a product beyond
        ' the Decimal range throws OverflowException.
        NumberGroup.Solution.DecimalValue = Decimal.Multiply(first.DecimalValue, second.DecimalValue)
        ' The currency comes from the multiplicand only; the multiplier's currency is ignored.
        NumberGroup.Solution.Currency = NumberGroup.Numbers(0).Currency
        ' Places are counted from the product itself, so this must follow the product and come
        ' before SetFormatting.
        NumberGroup.Solution.DecimalPlaces = Utilities.GetNumberOfDecimalPlaces(NumberGroup.Solution.DecimalValue)
        If NumberGroup.VerticalOrientation = True Then
            NumberGroup.Solution.DecimalPadding = True
        Else
            NumberGroup.Solution.DecimalPadding = False
        End If
        NumberGroup.Solution.SetFormatting()

    End Sub

    Public Overrides Function Edit() As Boolean
        Return BasicOperationsSupport.EditNumbers(Me, "Multiplicand:", "Multiplier:", True)
    End Function

    Public Overrides Function Clone() As Object
        Dim myExercise As BasicMultiplicationExercise
        myExercise = DirectCast(Me.MemberwiseClone(), BasicMultiplicationExercise)
        ' The base Clone overload finishes the shallow copy made by MemberwiseClone.
        myExercise = Clone(myExercise)
        Return myExercise
    End Function

End Class
