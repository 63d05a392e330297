' Wraps a two-fraction multiplication exercise. The constructor loads the group into the displayed
' fractions, and CalculateSolution multiplies them and fills Solution. Edit lets the user change
' both fractions in a dialog, then recomputes. RefreshStructureFormat restyles the fractions,
' symbols and lines and can run again whenever fonts or colors change.
Imports System.Windows.Forms
Imports ZallaLor.MathResourceStudio5.Fractions

Public Class FractionsMultiplicationExercise
    Inherits FractionExercise


    Public Sub New(ByVal fractionValueGroup As Fractions.FractionGroup)
        Me.FractionValueGroup = fractionValueGroup

        UpdateValues(fractionValueGroup)
    End Sub

    Public Overrides Sub RefreshStructureFormat(ByVal font As System.Drawing.Font, ByVal reducedFont As System.Drawing.Font, ByVal color As System.Drawing.Color, ByVal keyColor As System.Drawing.Color)
        Fraction1.Update(font, reducedFont, color, keyColor)
        Fraction2.Update(font, reducedFont, color, keyColor)

        ' Both color arguments get keyColor, so the solution is drawn wholly in the key color
        ' rather than the regular text color.
        Solution.Update(font, reducedFont, keyColor, keyColor)
        Labels("operand").Text = My.Resources.SymbolMultiplication
        Labels("operand").Font = font
        Labels("operand").Color = color
        Labels("operand").Alignment = StringAlignment.Center
        ' The equals label is styled only in horizontal layout; in other orientations it is left
        ' untouched.
        If Orientation = Enumerations.OrientationEnumeration.Horizontal Then
            Labels("equals").Text = My.Resources.SymbolEquivalent
            Labels("equals").Font = font
            Labels("equals").Color = color
            Labels("equals").Alignment = StringAlignment.Center
        End If
        For Each l As Components.XLine In Lines
            l.Color = color
        Next

    End Sub

    Public Overrides Sub CalculateSolution()
        Dim a As Fractions.Fraction = FractionValueGroup.Fractions(0)
        Dim b As Fractions.Fraction = FractionValueGroup.Fractions(1)

        Dim c As Fractions.Fraction = a * b

        ' Reduction runs first, then exactly one of ToMixedNumber or ToImproperFraction picks the
        ' final form.
        If AnswerInLowestTerms = True Then c.ToLowestTerms()
        If AnswerAsMixedNumber = True Then
            c.ToMixedNumber()
        Else
            c.ToImproperFraction()
        End If
        Solution.SetValues(c.Numerator, c.Denominator, c.CardinalNumber)

    End Sub


    Public Overrides Function Edit() As Boolean

        'Render dialog and optionally update values.

        Using myEditor As New FractionsMultiplicationEditor
        Dim displayEditorResult As DialogResult

        myEditor.GroupBox1.Text = ExerciseNumber.Text
        myEditor.Setup(FractionValueGroup)
        ' The editor's FormClosing handler cancels an OK close while any box fails IsValidEdit, so
        ' an OK result here means the boxes passed validation.
        displayEditorResult = myEditor.ShowDialog()

        If displayEditorResult = DialogResult.OK Then

            ' The group is replaced rather than edited in place, then pushed to the display before
            ' the solution is recomputed.
            FractionValueGroup = myEditor.AcquireEditedValues()
            UpdateValues(FractionValueGroup)
            CalculateSolution()

            Return True
        Else

            Return False
        End If
        End Using

    End Function

    Public Overrides Function Clone() As Object
        Dim c As FractionsMultiplicationExercise = CType(MemberwiseClone(), FractionsMultiplicationExercise)

        c = CType(Clone(c), FractionsMultiplicationExercise)

        Return c

    End Function
End Class
