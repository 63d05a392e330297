Imports ZallaLor.MathResourceStudio5.MyMath

''' <summary>
''' One Make a Sum exercise, first addend + ? = sum. NumberGroup holds the first addend at index
''' 0 and the sum at index 1; the missing addend is the solution. It is laid out as an addition
''' whose second addend is the hidden value.
''' </summary>
Public Class MakeSumExercise
    Inherits BasicOperationsExercise

    Public Sub New(ByVal numberGroup As NumberGroup)

        MyBase.New(numberGroup)
        ' The second addend is the blank. This must be set before CreateStructure.
        HiddenValue = 1

    End Sub

    ''' <summary>
    ''' The missing addend is the sum minus the first addend: 7 and 12 give 5.
    ''' </summary>
    Public Overrides Sub CalculateSolution()

        Operation = Enumerations.Operation.Addition

        Dim firstAddend As Number = NumberGroup.Numbers.Item(0)
        Dim sum As Number = NumberGroup.Numbers.Item(1)

        NumberGroup.Solution.DecimalValue = Decimal.Subtract(sum.DecimalValue, firstAddend.DecimalValue)
        NumberGroup.Solution.Currency = False
        NumberGroup.Solution.DecimalPlaces = Utilities.GetNumberOfDecimalPlaces(NumberGroup.Solution.DecimalValue)
        NumberGroup.Solution.DecimalPadding = False
        NumberGroup.Solution.SetFormatting()

    End Sub

    ''' <summary>
    ''' The base layout shows Numbers(1) as the second addend and the solution after the equals
    ''' sign. Here the blank (second addend) holds the missing addend and the sum follows the
    ''' equals sign.
    ''' </summary>
    Public Overrides Sub RefreshStructureFormat(ByVal font As Font, ByVal color As Color, ByVal keyColor As Color)

        MyBase.RefreshStructureFormat(font, color, keyColor)

        Labels("value2").Text = NumberGroup.Solution.FormattedValue
        Labels("value2").CalculateDimensions()
        Labels("answer").Text = NumberGroup.Numbers(1).FormattedValue
        Labels("answer").CalculateDimensions()

    End Sub

    Public Overrides Function AcquireFormattedSolution() As String
        Return NumberGroup.Solution.FormattedValue
    End Function

    Public Overrides Function AcquireAnswerLabelWidth() As Integer
        Return Labels("value2").Width
    End Function

    ''' <summary>
    ''' The answer line is the line under the blank: style 0 draws it, style 2 draws no mark.
    ''' </summary>
    Public Overrides Sub SetAnswerLineVisibility(ByVal visible As Boolean)
        If visible Then
            HiddenValueStyle = 0
        Else
            HiddenValueStyle = 2
        End If
    End Sub

    ''' <summary>
    ''' Returns True only when the user confirms with OK; on Cancel the numbers and solution stay
    ''' unchanged. Box 1 is the first addend and box 2 the sum.
    ''' </summary>
    Public Overrides Function Edit() As Boolean
        Dim i As Integer
        Dim value As Decimal
        Using editor As New MakeSumEditor
        editor.GroupBox1.Text = ExerciseNumber.Text

        For i = 0 To NumberGroup.Numbers.Count - 1
            editor.TextBoxArray(i).Text = NumberGroup.Numbers(i).DecimalValue
        Next

        If editor.ShowDialog() <> Windows.Forms.DialogResult.OK Then Return False

        For i = 0 To NumberGroup.Numbers.Count - 1
            Dim n As Number = NumberGroup.Numbers(i)
            If editor.TextBoxArray(i).Text <> String.Empty Then
                value = editor.TextBoxArray(i).Text
                n.DecimalPlaces = Utilities.GetNumberOfDecimalPlaces(value)
                n.GeneratedValue = Utilities.RemoveDecimals(value)
            Else
                ' An empty box stores zero.
                n.GeneratedValue = 0
            End If
            n.ModifiedValue = n.GeneratedValue
            n.SetDecimalFormatting()
        Next
        End Using
        CalculateSolution()

        Return True
    End Function

    Public Overrides Function Clone() As Object
        Dim myExercise As MakeSumExercise
        myExercise = DirectCast(Me.MemberwiseClone(), MakeSumExercise)
        myExercise = Clone(myExercise)
        Return myExercise
    End Function

End Class
