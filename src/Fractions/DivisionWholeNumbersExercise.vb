' Lays out and draws a one-row division exercise made of the first operand, a division sign, the
' second operand, an equals sign and the answer, with each fraction held in an XFractionLabel.
' UpdateValues copies the operand values from a DivisionWholeNumbersValueSet into those labels.
' The layout steps must run in order: CreateStructure, then RefreshStructureFormat, then
' CalculateDimensions, then SetLocationLeft and SetLocationTop, because each step reads labels or
' sizes that the step before it creates. The AdjustLocation methods shift every part after
' placement. Edit changes the operands through a dialog and recomputes the answer.
Imports ZallaLor.MathResourceStudio5.Components
Imports ZallaLor.MathResourceStudio5.Items

Namespace Fractions

    Public Class DivisionWholeNumbersExercise
        Inherits Exercise

        ''' <summary>
        ''' Labels are looked up by the keys "operand" and "equals", which CreateStructure adds. Any
        ''' method that indexes them before CreateStructure has run will fail.
        ''' </summary>
        Private _labels As New XLabelCollection()
        Private _lines As New XLineCollection()

        Private _fraction1Display As New XFractionLabel()
        Private _fraction2Display As New XFractionLabel()
        Private _solutionDisplay As New XFractionLabel()
        ''' <summary>
        ''' This starts as an empty set, but the constructor replaces it at once with the set it is
        ''' given. Edit and Clone then work on that set.
        ''' </summary>
        Friend _valueSet As New DivisionWholeNumbersValueSet()

        Public Sub New(ByVal valueSet As DivisionWholeNumbersValueSet)
            _valueSet = valueSet
            UpdateValues(valueSet)
        End Sub

        ''' <summary>
        ''' Copies the numerator, denominator and whole number of each fraction into its display
        ''' label. Throws ArgumentNullException when valueSet is Nothing. The set is not stored
        ''' here; the exercise keeps the set given to the constructor, or to a copy by its set's Clone.
        ''' </summary>
        Public Sub UpdateValues(ByVal valueSet As DivisionWholeNumbersValueSet)
            If valueSet Is Nothing Then
                Throw New ArgumentNullException("valueSet")
            End If
            Dim numerator As Integer = valueSet.Fraction1.Numerator
            Dim denominator As Integer = valueSet.Fraction1.Denominator
            Dim whole As Integer = valueSet.Fraction1.CardinalNumber
            _fraction1Display.SetValues(numerator, denominator, whole)

            numerator = valueSet.Fraction2.Numerator
            denominator = valueSet.Fraction2.Denominator
            whole = valueSet.Fraction2.CardinalNumber
            _fraction2Display.SetValues(numerator, denominator, whole)

            numerator = valueSet.Solution.Numerator
            denominator = valueSet.Solution.Denominator
            whole = valueSet.Solution.CardinalNumber
            _solutionDisplay.SetValues(numerator, denominator, whole)
        End Sub

        ''' <summary>
        ''' Clearing both collections first means that a repeated call rebuilds exactly one label
        ''' per key and one answer line, so Add never sees a key that already exists.
        ''' </summary>
        Public Overrides Sub CreateStructure()
            _lines.Clear()
            _labels.Clear()

            Dim textLabel As New XLabel()
            _labels.Add(textLabel, "operand")

            textLabel = New XLabel()
            _labels.Add(textLabel, "equals")

            Dim line As New XLine()
            _lines.Add(line, "answerLine")
        End Sub

        ''' <summary>
        ''' The answer is given keyColor for both of its colors, so it follows the key color and not
        ''' the exercise text color. ApplyKeyColorChange keeps that split later on.
        ''' </summary>
        Public Sub RefreshStructureFormat(ByVal font As Font, ByVal reducedFont As Font, ByVal color As Color, ByVal keyColor As Color)
            _fraction1Display.Update(font, reducedFont, color, keyColor)
            _fraction2Display.Update(font, reducedFont, color, keyColor)
            _solutionDisplay.Update(font, reducedFont, keyColor, keyColor)

            _labels("operand").Text = MyMath.Utilities.GetHorizontalDivisionFormat()
            _labels("operand").Font = font
            _labels("operand").Alignment = StringAlignment.Center
            _labels("operand").Color = color

            _labels("equals").Text = My.Resources.SymbolEquivalent
            _labels("equals").Font = font
            _labels("equals").Alignment = StringAlignment.Center
            _labels("equals").Color = color

            For Each line As XLine In _lines
                line.Color = color
            Next
        End Sub

        ''' <summary>
        ''' Each part measures itself first, because the width and height totals below read the
        ''' sizes these calls produce.
        ''' </summary>
        Public Overrides Sub CalculateDimensions()
            _fraction1Display.CalculateDimensions()
            _fraction2Display.CalculateDimensions()
            _solutionDisplay.CalculateDimensions()

            For Each label As XLabel In _labels
                label.CalculateDimensions()
            Next
            CalculateInnerWidthHorizontal()
            CalculateInnerHeightHorizontal()
        End Sub

        ''' <summary>
        ''' Sums the parts left to right, with 2-pixel gaps before the first fraction, after it and
        ''' after the division sign. For example, widths of 30, 10, 30, 12 and 40 give
        ''' 2+30+2+10+2+30+12+40 = 128. SetLocationLeft must use the same gaps, or the parts will
        ''' overrun the measured width.
        ''' </summary>
        Private Sub CalculateInnerWidthHorizontal()
            Dim innerEdgeWidth As New Integer

            innerEdgeWidth += 2
            innerEdgeWidth += _fraction1Display.Width
            innerEdgeWidth += 2
            innerEdgeWidth += _labels("operand").Width
            innerEdgeWidth += 2
            innerEdgeWidth += _fraction2Display.Width
            innerEdgeWidth += _labels("equals").Width
            innerEdgeWidth += _solutionDisplay.Width

            InnerWidth = innerEdgeWidth
            OuterWidth = innerEdgeWidth + ExerciseNumberingAreaWidth
        End Sub

        Private Sub CalculateInnerHeightHorizontal()
            ' The row height is taken from the first fraction alone. The other parts are assumed
            ' to fit within it.
            InnerHeight = _fraction1Display.Height
        End Sub

        ''' <summary>
        ''' Places the parts left to right using the same gaps as CalculateInnerWidthHorizontal.
        ''' With left 100, a numbering width of 20 and the widths above, the first fraction goes at
        ''' 122, the division sign at 154, the second fraction at 166, the equals sign at 196 and
        ''' the answer at 208.
        ''' </summary>
        Public Overrides Sub SetLocationLeft(ByVal left As Integer, ByVal columnWidth As Integer)
            MyBase.SetLocationLeft(left, columnWidth)
            Dim innerleft As Integer = left

            innerleft += ExerciseNumberingAreaWidth
            innerleft += 2
            _fraction1Display.SetHorizontalLeft(innerleft)
            innerleft += _fraction1Display.Width + 2
            _labels("operand").Left = innerleft
            innerleft += _labels("operand").Width + 2
            _fraction2Display.SetHorizontalLeft(innerleft)
            innerleft += _fraction2Display.Width
            _labels("equals").Left = innerleft
            innerleft += _labels("equals").Width
            _solutionDisplay.SetHorizontalLeft(innerleft)

            ' The answer line starts where the answer begins and runs to the right edge of the
            ' column, not just to the end of the measured width.
            _lines("answerLine").X1 = innerleft
            _lines("answerLine").X2 = left + columnWidth
        End Sub

        Public Overrides Sub SetLocationTop(ByVal top As Integer)
            MyBase.SetLocationTop(top)
            _fraction1Display.SetLocationTop(top)
            _fraction2Display.SetLocationTop(top)
            _solutionDisplay.SetLocationTop(top)

            ' Centers both signs on the first fraction's middle, using the equals label's height
            ' for both. With top 50, fraction height 40 and label height 16, this gives 50 + 20 -
            ' 8 = 62. The divisions are integer divisions.
            Dim adjust As Integer = top + (_fraction1Display.Height \ 2) - (_labels("equals").Height \ 2)
            _labels("equals").Top = adjust
            _labels("operand").Top = adjust

            ' The answer line sits at the bottom edge of the answer fraction.
            _lines("answerLine").Y1 = _solutionDisplay.Top + _solutionDisplay.Height
            _lines("answerLine").Y2 = _solutionDisplay.Top + _solutionDisplay.Height
        End Sub

        Public Overrides Sub AdjustLocationLeft(ByVal leftAdjustment As Integer)
            MyBase.AdjustLocationLeft(leftAdjustment)
            _fraction1Display.AdjustLocationLeft(leftAdjustment)
            _fraction2Display.AdjustLocationLeft(leftAdjustment)
            _solutionDisplay.AdjustLocationLeft(leftAdjustment)

            For Each label As XLabel In _labels
                label.Left = label.Left + leftAdjustment
            Next

            For Each line As XLine In _lines
                line.X1 = line.X1 + leftAdjustment
                line.X2 = line.X2 + leftAdjustment
            Next
        End Sub

        Public Overrides Sub AdjustLocationTop(ByVal topAdjustment As Integer)
            MyBase.AdjustLocationTop(topAdjustment)
            _fraction1Display.AdjustLocationTop(topAdjustment)
            _fraction2Display.AdjustLocationTop(topAdjustment)
            _solutionDisplay.AdjustLocationTop(topAdjustment)

            For Each label As XLabel In _labels
                label.Top = label.Top + topAdjustment
            Next

            For Each line As XLine In _lines
                line.Y1 = line.Y1 + topAdjustment
                line.Y2 = line.Y2 + topAdjustment
            Next
        End Sub

        ''' <summary>
        ''' The answer label is left unchanged here, because its color comes from
        ''' ApplyKeyColorChange.
        ''' </summary>
        Public Overrides Sub ApplyFontColorChange(ByVal newColor As Color)
            _fraction1Display.SetColor(newColor)
            _fraction2Display.SetColor(newColor)
            _labels("operand").Color = newColor
            _labels("equals").Color = newColor

            For Each line As XLine In _lines
                line.Color = newColor
            Next
        End Sub

        Public Overrides Sub SetAnswerLineVisibility(ByVal visible As Boolean)
            _lines("answerLine").Visible = visible
        End Sub

        Public Overrides Sub ApplyKeyColorChange(ByVal keyColor As Color)
            _solutionDisplay.SetColor(keyColor)
        End Sub

        Public Overrides Sub Draw(ByVal graphics As Graphics, ByVal offsetLeft As Integer, ByVal offsetTop As Integer, ByVal zoom As Single, ByVal myStringFormat As StringFormat, ByVal drawKey As Boolean)
            ExerciseNumber.Draw(graphics, offsetLeft, offsetTop, zoom, myStringFormat, drawKey)
            _fraction1Display.Draw(graphics, offsetLeft, offsetTop, zoom, myStringFormat, drawKey)
            _fraction2Display.Draw(graphics, offsetLeft, offsetTop, zoom, myStringFormat, drawKey)
            ' The answer is drawn only when the key is requested. The operands, signs and answer
            ' line are passed to Draw every time.
            If drawKey Then
                _solutionDisplay.Draw(graphics, offsetLeft, offsetTop, zoom, myStringFormat, drawKey)
            End If
            _labels("operand").Draw(graphics, offsetLeft, offsetTop, zoom, myStringFormat, drawKey)
            _labels("equals").Draw(graphics, offsetLeft, offsetTop, zoom, myStringFormat, drawKey)

            For Each line As XLine In _lines
                line.Draw(graphics, offsetLeft, offsetTop, zoom)
            Next
        End Sub

        Public Overrides Function AcquireFormattedSolution() As String
            Return _valueSet.AcquireFormattedSolution()
        End Function

        ''' <summary>
        ''' Returns True only when the dialog closes with OK. In that case the value set is updated,
        ''' the answer is recomputed and the display labels are refreshed. Sizes and positions are
        ''' not recalculated here.
        ''' </summary>
        Public Overrides Function Edit() As Boolean
            Using editor As New DivisionWholeNumbersEditor()

            editor.GroupBox1.Text = ExerciseNumber.Text
            ' When Task is 0, the editor's first and second fractions are the value set's
            ' Fraction2 and Fraction1, so the values are swapped going into the dialog and swapped
            ' back when they are read out.
            If _valueSet.Task = 0 Then
                editor.Setup(_valueSet.Fraction2, _valueSet.Fraction1.CardinalNumber)
            Else
                editor.Setup(_valueSet.Fraction1, _valueSet.Fraction2.CardinalNumber)
            End If
            Dim result As DialogResult = editor.ShowDialog()
            If result = DialogResult.OK Then
                If _valueSet.Task = 0 Then
                    _valueSet.Fraction1 = editor.AcquireFraction2()
                    _valueSet.Fraction2 = editor.AcquireFraction1()
                Else
                    _valueSet.Fraction1 = editor.AcquireFraction1()
                    _valueSet.Fraction2 = editor.AcquireFraction2()
                End If
                _valueSet.CalculateSolution()
                UpdateValues(_valueSet)
                Return True
            End If
            End Using
            Return False
        End Function

        Public Overrides Function Clone() As Object
            ' MemberwiseClone copies references, so the value set, displays, collections and number
            ' label are cloned for the copy to be edited and laid out on its own.
            Dim dwne As DivisionWholeNumbersExercise = CType(Me.MemberwiseClone(), DivisionWholeNumbersExercise)
            dwne._valueSet = CType(_valueSet.Clone(), DivisionWholeNumbersValueSet)

            dwne._fraction1Display = CType(_fraction1Display.Clone(), XFractionLabel)
            dwne._fraction2Display = CType(_fraction2Display.Clone(), XFractionLabel)
            dwne._solutionDisplay = CType(_solutionDisplay.Clone(), XFractionLabel)
            dwne._labels = CType(_labels.Clone(), XLabelCollection)
            dwne._lines = CType(_lines.Clone(), XLineCollection)
            dwne.ExerciseNumber = CType(ExerciseNumber.Clone(), XLabel)
            Return dwne
        End Function

        Public Overrides Function WriteXml(ByVal writer As System.Xml.XmlTextWriter) As System.Xml.XmlTextWriter
            Return Nothing
        End Function
    End Class

End Namespace
