' Lays out, draws and edits one worksheet exercise in which a fraction is multiplied by a whole
' number, in either order. The value set holds the numbers, and UpdateValues copies them into
' three fraction labels. CreateStructure makes the operator label, the equals label and the answer
' line, and RefreshStructureFormat styles them. CalculateDimensions measures every part before
' SetLocationLeft and SetLocationTop place the parts left to right; the Adjust methods then shift
' the placed parts, and Draw paints them. Task chooses the operator text and which value-set
' fraction the editor treats as the fraction.
Imports ZallaLor.MathResourceStudio5.Components

Namespace Fractions
Public Class MultiplicationXWholeNumbersExercise : Inherits ZallaLor.MathResourceStudio5.Items.Exercise

#Region "Structure Variables"

    Private _labels As New XLabelCollection
    Private _lines As New XLineCollection
    Private Fraction1Display As New XFractionLabel
    Private Fraction2Display As New XFractionLabel
    Private SolutionDisplay As New XFractionLabel

#End Region

#Region "Other Instance Variables"

    ''' <summary>
    ''' Holds a fresh instance until the constructor replaces it with the value set passed in, which
    ''' Edit, Clone and AcquireFormattedSolution then use.
    ''' </summary>
    Friend Property ValueSet As New MultiplicationXWholeNumbersValueSet

#End Region

#Region "Setup Method"

    Public Sub New(ByVal valueSet As MultiplicationXWholeNumbersValueSet)

        MyBase.New()
        Me.ValueSet = valueSet
        ' UpdateValues reads Fraction1, Fraction2 and Solution, so the value set must already have
        ' all three set.
        UpdateValues(valueSet)

    End Sub

#End Region

#Region "Update Method"

    ''' <summary>
    ''' Copies the numerator, denominator and whole part of each value-set fraction into its label;
    ''' it does not compute anything, so CalculateSolution must run first when the factors change.
    ''' </summary>
    Public Sub UpdateValues(ByVal valueSet As MultiplicationXWholeNumbersValueSet)

        If valueSet Is Nothing Then Throw New ArgumentNullException("valueSet")

        Dim num, den, whl As Integer
        num = valueSet.Fraction1.Numerator
        den = valueSet.Fraction1.Denominator
        whl = valueSet.Fraction1.CardinalNumber
        Fraction1Display.SetValues(num, den, whl)
        num = valueSet.Fraction2.Numerator
        den = valueSet.Fraction2.Denominator
        whl = valueSet.Fraction2.CardinalNumber
        Fraction2Display.SetValues(num, den, whl)
        num = valueSet.Solution.Numerator
        den = valueSet.Solution.Denominator
        whl = valueSet.Solution.CardinalNumber
        SolutionDisplay.SetValues(num, den, whl)

    End Sub

#End Region

#Region "CreateStructure Method"

    ''' <summary>
    ''' The keys "operand", "equals" and "answerLine" are what every later method looks up, so this
    ''' must run before formatting, sizing or placing. Clearing first lets repeated calls rebuild
    ''' the parts without duplicates.
    ''' </summary>
    Public Overrides Sub CreateStructure()

        'Remove all components before adding them.
        _lines.Clear() : _labels.Clear()
        'Multiplication sign.
        Dim label As New XLabel : _labels.Add(label, "operand")
        'Equals sign label.
        label = New XLabel : _labels.Add(label, "equals")
        'Answer line.
        Dim line As New XLine : _lines.Add(line, "answerLine")

    End Sub

#End Region

#Region "ApplyStructureFormat and CalculateDimensions Methods"

    Public Sub RefreshStructureFormat(ByVal font As System.Drawing.Font, ByVal reducedFont As System.Drawing.Font, _
                                      ByVal color As System.Drawing.Color, ByVal keyColor As System.Drawing.Color)

        'Apply structure formatting to fractions.
        Fraction1Display.Update(font, reducedFont, color, keyColor)
        Fraction2Display.Update(font, reducedFont, color, keyColor)
        ' The solution gets the key color for both of its colors, so the answer always stands out
        ' from the question.
        SolutionDisplay.Update(font, reducedFont, keyColor, keyColor)

        ' Task 0 shows "of" wording, taken from the app setting when that setting is not blank and
        ' from the SymbolOf resource otherwise; any other Task shows the multiplication symbol.
        If Me.ValueSet.Task = 0 Then
            If Not FormWorkspace.AppSettings.MultiplicationOfFormat.Trim = String.Empty Then
                _labels("operand").Text = FormWorkspace.AppSettings.MultiplicationOfFormat
            Else
                _labels("operand").Text = My.Resources.SymbolOf
            End If
        Else
            _labels("operand").Text = My.Resources.SymbolMultiplication
        End If
        _labels("operand").Font = font
        _labels("operand").Alignment = StringAlignment.Center
        _labels("operand").Color = color
        _labels("equals").Text = My.Resources.SymbolEquivalent
        _labels("equals").Font = font
        _labels("equals").Alignment = StringAlignment.Center
        _labels("equals").Color = color
        'Answer line.
        For Each line As XLine In _lines
            line.Color = color
        Next

    End Sub

    Public Overrides Sub CalculateDimensions()

        'Calc fraction 1.
        Fraction1Display.CalculateDimensions()
        'Calc fraction 2.
        Fraction2Display.CalculateDimensions()
        'Calc solution.
        SolutionDisplay.CalculateDimensions()
        'Calc symbols.
        For Each label As XLabel In _labels
            label.CalculateDimensions()
        Next

        CalculateInnerWidthHorizontal()
        CalculateInnerHeightHorizontal()

    End Sub

    ''' <summary>
    ''' Uses the same gaps as SetLocationLeft so the placed parts fill exactly InnerWidth. For
    ''' example, with fractions 20 wide, the operator 10 and the equals 10: 2+20+2+10+2+20+10+20 =
    ''' 86, and OuterWidth then adds the numbering area.
    ''' </summary>
    Private Sub CalculateInnerWidthHorizontal()

        Dim totalWidth As Integer
        totalWidth += 2 'Small indent.
        totalWidth += Fraction1Display.Width
        totalWidth += 2 : totalWidth += _labels("operand").Width
        totalWidth += 2 : totalWidth += Fraction2Display.Width
        totalWidth += _labels("equals").Width
        totalWidth += SolutionDisplay.Width
        Me.InnerWidth = totalWidth
        Me.OuterWidth = totalWidth + Me.ExerciseNumberingAreaWidth

    End Sub

    Private Sub CalculateInnerHeightHorizontal()

        ' Only the first fraction's height is used as the row height; the labels are centred
        ' against this same height in SetLocationTop.
        Me.InnerHeight = Fraction1Display.Height

    End Sub

#End Region

#Region "Positional Methods"

    'Position values can only be set after being rendered.

    Public Overrides Sub SetLocationLeft(ByVal left As Integer, ByVal columnWidth As Integer)

        MyBase.SetLocationLeft(left, columnWidth)

        'Set structure.
        Dim totalPosition As Integer = left
        ' A running x starts at the column's left edge, past the numbering area, and each part is
        ' placed and then stepped over. There is no gap before the equals label, matching the
        ' width sum.
        totalPosition += ExerciseNumberingAreaWidth
        totalPosition += 2
        Fraction1Display.SetHorizontalLeft(totalPosition)
        totalPosition += Fraction1Display.Width + 2
        _labels("operand").Left = totalPosition 'Multiplication sign.
        totalPosition += _labels("operand").Width + 2
        Fraction2Display.SetHorizontalLeft(totalPosition)
        totalPosition += Fraction2Display.Width
        _labels("equals").Left = totalPosition 'Equals label.
        totalPosition += _labels("equals").Width
        SolutionDisplay.SetHorizontalLeft(totalPosition)
        _lines("answerLine").X1 = totalPosition
        ' The answer line starts at the solution's left edge and runs to the column's right edge,
        ' so it can be longer than the solution itself.
        _lines("answerLine").X2 = left + columnWidth 'Use column width.

    End Sub

    Public Overrides Sub SetLocationTop(ByVal top As Integer)

        MyBase.SetLocationTop(top)
        Fraction1Display.SetLocationTop(top)
        Fraction2Display.SetLocationTop(top)
        SolutionDisplay.SetLocationTop(top)

        ' Centres the symbols on the first fraction. For example, top 100, fraction height 40 and
        ' equals height 16 give 100+20-8 = 112; the operator label reuses the equals label's top.
        Dim labelPosition As Integer = top + (Fraction1Display.Height \ 2) - (_labels("equals").Height \ 2)
        _labels("equals").Top = labelPosition
        _labels("operand").Top = labelPosition

        ' Both ends use the same y, so the line is horizontal and lies along the bottom of the
        ' solution.
        _lines("answerLine").Y1 = SolutionDisplay.Top + SolutionDisplay.Height
        _lines("answerLine").Y2 = SolutionDisplay.Top + SolutionDisplay.Height

    End Sub

    Public Overrides Sub AdjustLocationLeft(ByVal leftAdjustment As Integer)

        ' Every part moves by the same amount, so the layout from SetLocationLeft stays intact;
        ' both ends of each line are moved.
        MyBase.AdjustLocationLeft(leftAdjustment)
        Fraction1Display.AdjustLocationLeft(leftAdjustment)
        Fraction2Display.AdjustLocationLeft(leftAdjustment)
        SolutionDisplay.AdjustLocationLeft(leftAdjustment)

        For Each label As XLabel In _labels
            label.Left += leftAdjustment
        Next

        For Each line As XLine In _lines
            line.X1 += leftAdjustment
            line.X2 += leftAdjustment
        Next

    End Sub

    Public Overrides Sub AdjustLocationTop(ByVal topAdjustment As Integer)

        ' Mirrors AdjustLocationLeft on the vertical axis, moving every label top and both line
        ' ends by topAdjustment.
        MyBase.AdjustLocationTop(topAdjustment)
        Fraction1Display.AdjustLocationTop(topAdjustment)
        Fraction2Display.AdjustLocationTop(topAdjustment)
        SolutionDisplay.AdjustLocationTop(topAdjustment)

        For Each label As XLabel In _labels
            label.Top += topAdjustment
        Next

        For Each line As XLine In _lines
            line.Y1 += topAdjustment
            line.Y2 += topAdjustment
        Next

    End Sub

#End Region

#Region "ApplyPropertyGridChange Methods"

    Public Overrides Sub ApplyFontColorChange(ByVal newColor As System.Drawing.Color)

        ' The solution is left out here so it keeps the key color; ApplyKeyColorChange recolors
        ' it.
        Fraction1Display.SetColor(newColor)
        Fraction2Display.SetColor(newColor)

        _labels("operand").Color = newColor
        _labels("equals").Color = newColor

        For Each line As XLine In _lines
            line.Color = newColor
        Next

    End Sub

    Public Overrides Sub SetAnswerLineVisibility(ByVal visible As Boolean)

        _lines("answerLine").Visible = visible

    End Sub

    Public Overrides Sub ApplyKeyColorChange(ByVal keyColor As System.Drawing.Color)

        SolutionDisplay.SetColor(keyColor)

    End Sub

#End Region

#Region "Draw Method"

    Public Overrides Sub Draw(ByVal graphics As System.Drawing.Graphics, ByVal offsetLeft As Integer, _
            ByVal offsetTop As Integer, ByVal zoom As Single, ByVal myStringFormat As System.Drawing.StringFormat, _
            ByVal drawKey As Boolean)

        'Draw ExerciseNumber.
        ExerciseNumber.Draw(graphics, offsetLeft, offsetTop, zoom, myStringFormat, drawKey)
        Fraction1Display.Draw(graphics, offsetLeft, offsetTop, zoom, myStringFormat, drawKey)
        Fraction2Display.Draw(graphics, offsetLeft, offsetTop, zoom, myStringFormat, drawKey)
        ' The solution appears only when drawing the key, while both symbols and the answer line
        ' are drawn every time; the line's visibility is governed by SetAnswerLineVisibility.
        If drawKey = True Then SolutionDisplay.Draw(graphics, offsetLeft, offsetTop, zoom, myStringFormat, drawKey)

        _labels("operand").Draw(graphics, offsetLeft, offsetTop, zoom, myStringFormat, drawKey)
        _labels("equals").Draw(graphics, offsetLeft, offsetTop, zoom, myStringFormat, drawKey)
        For Each line As XLine In _lines
            line.Draw(graphics, offsetLeft, offsetTop, zoom)
        Next

    End Sub

#End Region

#Region "AcquireFormattedSolution Method"

    Public Overrides Function AcquireFormattedSolution() As String

        'Don't use the display to prevent rounding.
        Return Me.ValueSet.AcquireFormattedSolution

    End Function

#End Region

#Region "Edit, Clone, and WriteXml Methods"

    Public Overrides Function Edit() As Boolean

        Using editor As New MultiplicationXWholeNumbersEditor
        'Set text of caption on GroupBox.
        editor.GroupBox1.Text = Me.ExerciseNumber.Text
        ' With Task 0, Fraction1 is the fraction and Fraction2's whole part is the multiplier; any
        ' other Task swaps the two roles.
        If Me.ValueSet.Task = 0 Then
            editor.Setup(Me.ValueSet.Fraction1, Me.ValueSet.Fraction2.CardinalNumber)
        Else
            editor.Setup(Me.ValueSet.Fraction2, Me.ValueSet.Fraction1.CardinalNumber)
        End If

        Dim result As DialogResult = editor.ShowDialog

        If result = DialogResult.OK Then
            ' The results are mapped back with the same Task rule, so the two factors keep their
            ' positions in the value set.
            If Me.ValueSet.Task = 0 Then
                Me.ValueSet.Fraction1 = editor.AcquireFraction1()
                Me.ValueSet.Fraction2 = editor.AcquireFraction2()
            Else
                Me.ValueSet.Fraction1 = editor.AcquireFraction2()
                Me.ValueSet.Fraction2 = editor.AcquireFraction1()
            End If
            'Calc solution, set it in VSet, then UpdateValues.
            Me.ValueSet.CalculateSolution()
            Me.UpdateValues(Me.ValueSet)

            ' Only an OK result returns True; on any other result the function ends without a
            ' Return and gives False.
            Return True
        End If
        End Using

    End Function

    Public Overrides Function Clone() As Object

        ' MemberwiseClone copies references, so the value set, displays, part collections and
        ' exercise number are replaced with their own clones; editing or moving the copy then
        ' leaves the original as it is.
        Dim exercise As MultiplicationXWholeNumbersExercise = CType(MyBase.MemberwiseClone, MultiplicationXWholeNumbersExercise)
        exercise.ValueSet = CType(ValueSet.Clone, MultiplicationXWholeNumbersValueSet)
        'Fractions.
        exercise.Fraction1Display = CType(Fraction1Display.Clone, XFractionLabel)
        exercise.Fraction2Display = CType(Fraction2Display.Clone, XFractionLabel)
        exercise.SolutionDisplay = CType(SolutionDisplay.Clone, XFractionLabel)
        'XLabel and XLines.
        exercise._labels = CType(_labels.Clone, XLabelCollection)
        exercise._lines = CType(_lines.Clone, XLineCollection)
        'ExerciseNumber.
        exercise.ExerciseNumber = CType(ExerciseNumber.Clone, XLabel)

        Return exercise

    End Function

    Public Overrides Function WriteXml(ByVal writer As System.Xml.XmlTextWriter) As System.Xml.XmlTextWriter

        Return Nothing

    End Function

#End Region

End Class
End Namespace
