' Sets up and edits an addition exercise over the first two numbers of its number group.
' CalculateSolution adds them into the group's solution and sets its currency, decimal places,
' padding and formatting. Edit loads each number into a BasicAdditionEditor dialog. On OK it
' writes the typed values back into the numbers and then calls CalculateSolution, so the solution
' always matches the edited addends. Clone makes a memberwise copy and passes it on to the
' inherited Clone overload.
Imports ZallaLor.MathResourceStudio5.MyMath

Public Class BasicAdditionDoublesExercise
    Inherits BasicOperationsExercise

    Public Sub New(ByVal numberGroup As NumberGroup)

        MyBase.New(numberGroup)

    End Sub


    ''' <summary>
    ''' Only items 0 and 1 are read; any further numbers in the group are ignored for the sum.
    ''' </summary>
    Public Overrides Sub CalculateSolution()
        Dim first As Number
        Dim second As Number

        Operation = Enumerations.Operation.Addition

        first = NumberGroup.Numbers.Item(0)
        second = NumberGroup.Numbers.Item(1)

        NumberGroup.Solution.DecimalValue = Decimal.Add(first.DecimalValue, second.DecimalValue)
        ' The currency comes from the first addend alone, so a second addend in another currency
        ' does not change it.
        NumberGroup.Solution.Currency = NumberGroup.Numbers(0).Currency
        ' The decimal places are taken from the sum, not from the addends. For example, 1.25 + 2.5
        ' gives 3.75, so the solution has 2 places.
        NumberGroup.Solution.DecimalPlaces = Utilities.GetNumberOfDecimalPlaces(NumberGroup.Solution.DecimalValue)
        ' Padding is on only for vertical layouts, where the decimal points are stacked.
        If NumberGroup.VerticalOrientation = True Then
            NumberGroup.Solution.DecimalPadding = True
        Else
            NumberGroup.Solution.DecimalPadding = False
        End If
        NumberGroup.Solution.SetFormatting()


    End Sub


    Public Overrides Function Edit() As Boolean
        Dim i As Integer
        Dim Num As Number
        Dim num2 As Decimal
        Dim retval As Boolean
        Dim Ed As New BasicAdditionEditor
        Ed.GroupBox1.Text = ExerciseNumber.Text
        i = 0

        ' The editor has exactly two text boxes, so this loop expects at most two numbers.
        For Each Num In NumberGroup.Numbers
            Ed.TextBoxArray(i).Text = Num.DecimalValue
            Ed.TextBoxArray(i).Enabled = True
            i += 1
        Next

        Select Case Ed.ShowDialog
            Case Windows.Forms.DialogResult.OK
                i = 0
                For Each Num In NumberGroup.Numbers
                    ' The dialog only closes with OK once every box parses as a Decimal. The Else
                    ' branch sets an empty box to zero.
                    If Ed.TextBoxArray(i).Text <> String.Empty Then
                        ' Decimal places are taken from the typed value before RemoveDecimals
                        ' stores it as GeneratedValue.
                        num2 = Ed.TextBoxArray(i).Text
                        Num.DecimalPlaces = Utilities.GetNumberOfDecimalPlaces(num2)
                        Num.GeneratedValue = Utilities.RemoveDecimals(num2)
                    Else
                        Num.GeneratedValue = 0
                    End If
                    ' ModifiedValue is reset to the newly generated value, so any earlier
                    ' modification is discarded.
                    Num.ModifiedValue = Num.GeneratedValue
                    Num.SetDecimalFormatting()
                    i += 1
                Next
                CalculateSolution()

                ' retval keeps its default of False for any result other than OK.
                retval = True
        End Select

        Ed.Dispose()

        Return retval

    End Function

    Public Overrides Function Clone() As Object
        Dim myExercise As BasicAdditionDoublesExercise
        myExercise = DirectCast(Me.MemberwiseClone(), BasicAdditionDoublesExercise)
        myExercise = Clone(myExercise)
        Return myExercise


    End Function

End Class
