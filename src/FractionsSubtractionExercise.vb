''' <summary>
''' Models one fraction subtraction exercise that holds two fractions, computes their difference as
''' the answer, and styles the parts used to show it. The constructor stores the fraction group and
''' passes it to UpdateValues. CalculateSolution reads Fractions(0) and Fractions(1) from that
''' group, so the group needs at least two entries, and writes the result into Solution. Edit
''' repeats the constructor's store-and-update steps, but only on OK, and then recalculates.
''' </summary>
Public Class FractionsSubtractionExercise
    Inherits FractionExercise

    Public Sub New(ByVal fractionValueGroup As Fractions.FractionGroup)
        Me.FractionValueGroup = fractionValueGroup
        Me.UpdateValues(fractionValueGroup)
    End Sub

#Region "Methods"
    Public Overrides Sub RefreshStructureFormat(ByVal font As Font, ByVal reducedFont As Font, ByVal color As Color, ByVal keyColor As System.Drawing.Color)
        MyBase.Fraction1.Update(font, reducedFont, color, keyColor)
        MyBase.Fraction2.Update(font, reducedFont, color, keyColor)
        ' The answer uses keyColor for both of its color arguments, while the operands use color.
        MyBase.Solution.Update(font, reducedFont, keyColor, keyColor)

        Me.Labels("operand").Text = My.Resources.SymbolSubtraction
        Me.Labels("operand").Font = font
        Me.Labels("operand").Color = color
        If Me.Orientation = Enumerations.OrientationEnumeration.Horizontal Then
            Me.Labels("operand").Alignment = StringAlignment.Center
        Else
            Me.Labels("operand").Alignment = StringAlignment.Near
        End If

        ' The equals label is styled only in horizontal layout; in vertical layout it keeps
        ' whatever it had before.
        If Me.Orientation = Enumerations.OrientationEnumeration.Horizontal Then
            Me.Labels("equals").Text = My.Resources.SymbolEquivalent
            Me.Labels("equals").Font = font
            Me.Labels("equals").Color = color
            Me.Labels("equals").Alignment = StringAlignment.Center
        End If

        For Each line As Components.XLine In Me.Lines
            line.Color = color
        Next
    End Sub

    Public Overrides Sub CalculateSolution()
        Dim f1 As Fractions.Fraction = Me.FractionValueGroup.Fractions(0)
        Dim f2 As Fractions.Fraction = Me.FractionValueGroup.Fractions(1)
        Dim solution As Fractions.Fraction = f1 - f2

        If Me.AnswerInLowestTerms Then
            solution.ToLowestTerms()
        End If

        ' The form is chosen after any reduction, and SetValues copies the numerator, denominator
        ' and whole part of that form.
        If Me.AnswerAsMixedNumber Then
            solution.ToMixedNumber()
        Else
            solution.ToImproperFraction()
        End If

        Me.Solution.SetValues(solution.Numerator, solution.Denominator, solution.CardinalNumber)
    End Sub

    Public Overrides Function Edit() As Boolean
        Dim result As Boolean

        'Instantiate an editor instance and initialize it
        Dim editor As New FractionsSubtractionEditor
        editor.GroupBox1.Text = Me.ExerciseNumber.Text
        editor.Setup(Me.FractionValueGroup)

        'show the editor
        Dim dr As DialogResult = editor.ShowDialog

        If dr = Windows.Forms.DialogResult.OK Then
            Me.FractionValueGroup = editor.AcquireEditedValues
            Me.UpdateValues(Me.FractionValueGroup)
            Me.CalculateSolution()
            result = True
        End If

        ' The editor is disposed whatever the result; on any result other than OK, the group and
        ' answer stay unchanged and False is returned.
        editor.Dispose()

        Return result
    End Function

    Public Overrides Function Clone() As Object
        Dim instance As FractionsSubtractionExercise = DirectCast(Me.MemberwiseClone, FractionsSubtractionExercise)
        instance = DirectCast(MyBase.Clone(instance), FractionsSubtractionExercise)

        Return instance
    End Function
#End Region

End Class
