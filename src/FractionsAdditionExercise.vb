''' <summary>
''' Addition exercise built on FractionExercise: it holds a two-fraction group, lays out the
''' addends, the operator and the answer, and computes the sum into the Solution component. Edit is
''' the path for user changes. It sends the group through FractionsAdditionEditor and, on OK,
''' refreshes the values and recomputes the solution.
''' </summary>
Public Class FractionsAdditionExercise
    Inherits FractionExercise

    Public Sub New(ByVal fractionValueGroup As Fractions.FractionGroup)
        Me.FractionValueGroup = fractionValueGroup
        UpdateValues(fractionValueGroup)
    End Sub

    Public Overrides Sub RefreshStructureFormat(ByVal font As Font, ByVal reducedFont As Font, ByVal color As Drawing.Color, ByVal keyColor As Drawing.Color)
        Me.Fraction1.Update(font, reducedFont, color, keyColor)
        Me.Fraction2.Update(font, reducedFont, color, keyColor)
        ' Unlike the two operands, the solution is drawn in keyColor for both of its colour
        ' arguments.
        Me.Solution.Update(font, reducedFont, keyColor, keyColor)

        ' Symbols
        Me.Labels("operand").Text = My.Resources.SymbolAddition
        Me.Labels("operand").Font = font
        Me.Labels("operand").Color = color
        ' The operator symbol is centred in horizontal layout and left-aligned otherwise; the
        ' equals label is only set up in horizontal layout.
        If Me.Orientation = Enumerations.OrientationEnumeration.Horizontal = True Then
            Me.Labels("operand").Alignment = StringAlignment.Center
        Else
            Me.Labels("operand").Alignment = StringAlignment.Near
        End If
        If Me.Orientation = Enumerations.OrientationEnumeration.Horizontal = True Then
            Me.Labels("equals").Text = My.Resources.SymbolEquivalent
            Me.Labels("equals").Font = font
            Me.Labels("equals").Color = color
            Me.Labels("equals").Alignment = StringAlignment.Center
        End If

        ' Lines
        For Each line As Components.XLine In Me.Lines
            line.Color = color
        Next
    End Sub

    Public Overrides Sub CalculateSolution()
        Dim augend As Fractions.Fraction = Me.FractionValueGroup.Fractions(0)
        Dim addend As Fractions.Fraction = Me.FractionValueGroup.Fractions(1)
        ' Uses the Fraction type's + operator; lowest terms are applied before the choice between
        ' mixed number and improper fraction.
        Dim sum As Fractions.Fraction = augend + addend
        If Me.AnswerInLowestTerms Then
            sum.ToLowestTerms()
        End If
        If Me.AnswerAsMixedNumber Then
            sum.ToMixedNumber()
        Else
            sum.ToImproperFraction()
        End If
        Me.Solution.SetValues(sum.Numerator, sum.Denominator, sum.CardinalNumber)
    End Sub

    Public Overrides Function Edit() As Boolean
        Dim value As Boolean
        Dim editor As FractionsAdditionEditor = New FractionsAdditionEditor
        editor.GroupBox1.Text = Me.ExerciseNumber.Text
        editor.Setup(Me.FractionValueGroup)
        Dim result As DialogResult = editor.ShowDialog()
        If result = DialogResult.OK Then
            Me.FractionValueGroup = editor.AcquireEditedValues
            UpdateValues(Me.FractionValueGroup)
            CalculateSolution()
            value = True
        End If
        ' The editor is disposed whether or not the user confirmed, and False is returned for any
        ' result other than OK.
        editor.Dispose()
        Return value
    End Function

    Public Overrides Function Clone() As Object
        Dim ex As FractionsAdditionExercise = CType(MemberwiseClone(), FractionsAdditionExercise)
        ' The shallow copy is passed to the one-argument Clone overload, and that overload's
        ' result is what callers receive.
        ex = CType(Clone(ex), FractionsAdditionExercise)
        Return ex
    End Function
End Class
