Imports System.Drawing
Imports ZallaLor.MathResourceStudio5.Items

''' <summary>
''' One solved division exercise built from a two-fraction group.
''' </summary>
Public Class FractionsDivisionExercise
    Inherits FractionExercise

#Region "Constructor"
    ''' <summary>
    ''' The field is set before UpdateValues runs on the same group.
    ''' </summary>
    Public Sub New(ByVal fractionValueGroup As Fractions.FractionGroup)
        'Copy values to class-level field
        Me.FractionValueGroup = fractionValueGroup
        'Now set the various properties
        'Cover any field updates
        UpdateValues(fractionValueGroup)
    End Sub
#End Region

#Region "Methods"
    Public Overrides Sub RefreshStructureFormat(ByVal font As System.Drawing.Font, ByVal reducedFont As Drawing.Font, ByVal color As System.Drawing.Color, ByVal keyColor As System.Drawing.Color)
        'Formats the fraction structures
        Me.Fraction1.Update(font, reducedFont, color, keyColor) 'The left-hand fraction.
        Me.Fraction2.Update(font, reducedFont, color, keyColor) 'The right-hand fraction.
        'Formats the answer fraction
        Solution.Update(font, reducedFont, keyColor, keyColor)
        'Format the division symbol.
        Labels("operand").Text = MyMath.Utilities.GetHorizontalDivisionFormat
        Labels("operand").Font = font
        Labels("operand").Color = color
        Labels("operand").Alignment = StringAlignment.Center
        'Center the sign
        If Me.Orientation = Enumerations.OrientationEnumeration.Horizontal Then
            Labels("equals").Text = My.Resources.SymbolEquivalent
            Labels("equals").Font = font
            Labels("equals").Color = color
            Labels("equals").Alignment = StringAlignment.Center
        End If
        Dim line As Components.XLine
        For Each line In Me.Lines
            line.Color = color
        Next
    End Sub

    ''' <summary>
    ''' Solves Fractions(0) ÷ Fractions(1). Example: 3/4 ÷ 1/2 has the value 3/2. In lowest terms as
    ''' a mixed number that is 1 1/2, otherwise it is 3/2.
    ''' </summary>
    Public Overrides Sub CalculateSolution()
        'Break out the two fractions
        'Get the two fractions in the fraction group.
        Dim DividendFraction As Fractions.Fraction = FractionValueGroup.Fractions(0)
        Dim DivisorFraction As Fractions.Fraction = FractionValueGroup.Fractions(1)
        'Now divide the two fractions.
        Dim answerFraction As Fractions.Fraction = DividendFraction / DivisorFraction
        'Make sure the resulting answer defaults to the lowest terms
        If AnswerInLowestTerms Then
            answerFraction.ToLowestTerms()
        End If
        'Convert to whole number and remainder.
        If AnswerAsMixedNumber Then
            answerFraction.ToMixedNumber()
        Else
            answerFraction.ToImproperFraction() 'Default
        End If
        'Add values to collection.
        Me.Solution.SetValues(answerFraction.Numerator, _
                              answerFraction.Denominator, _
                              answerFraction.CardinalNumber)
    End Sub

    ''' <summary>
    ''' Returns False on cancel and leaves the exercise unchanged.
    ''' </summary>
    Public Overrides Function Edit() As Boolean
        Using MyEditor As New FractionsDivisionEditor
        'Copy legend to title of dialog.
        MyEditor.GroupBox1.Text = Me.ExerciseNumber.Text
        MyEditor.Setup(Me.FractionValueGroup)
        Dim r As DialogResult = MyEditor.ShowDialog
        If r = Windows.Forms.DialogResult.OK Then
            'Set the new values both globally and locally.
            Me.FractionValueGroup = MyEditor.AcquireEditedValues()
            UpdateValues(Me.FractionValueGroup)
            CalculateSolution()
            Return True
        End If
        Return False
        End Using
    End Function

    Public Overrides Function Clone() As Object
        'first make an exact copy of the object.
        Dim source As FractionsDivisionExercise
        ' MemberwiseClone copies field references. Any further copying is done by the base
        ' Clone(source).
        source = CType(MemberwiseClone(), FractionsDivisionExercise)
        'Let parent add it's own properties to class.
        source = CType(Clone(source), FractionsDivisionExercise)
        Return source
    End Function
#End Region

End Class
