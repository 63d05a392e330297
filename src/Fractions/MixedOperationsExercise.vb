' Lays out and draws one worksheet exercise that combines two mixed-number fractions with an
' operator and shows the result as an answer key. A MixedOperationsValueSet holds the operands,
' operation and solution, and UpdateValues copies them into three fraction labels. CreateStructure
' builds the keyed operator label, equals label and answer line. It must run before any method
' that looks these up by key, and CalculateDimensions must run before the location methods, which
' read the measured widths and heights. Edit round-trips the operands through
' MixedOperationsEditor and recomputes the solution.
Option Explicit On
Option Strict On

Imports ZallaLor.MathResourceStudio5.Components
Imports ZallaLor.MathResourceStudio5.Items

Namespace Fractions
Public Class MixedOperationsExercise
    Inherits Exercise

    ''' <summary>
    ''' Keyed collections filled by CreateStructure; later methods reach items through the keys
    ''' "operand", "equals" and "answerLine".
    ''' </summary>
    Private _labels As New XLabelCollection
    Private _lines As New XLineCollection

    Private Fraction1Display As New XFractionLabel
    Private Fraction2Display As New XFractionLabel
    Private SolutionDisplay As New XFractionLabel

    ''' <summary>
    ''' Holds the operands, operation and solution; the three display labels only mirror it after
    ''' UpdateValues runs.
    ''' </summary>
    Private _valueSet As New MixedOperationsValueSet
    Friend Property ValueSet() As MixedOperationsValueSet
        Get
            Return _valueSet
        End Get
        Set(ByVal value As MixedOperationsValueSet)
            _valueSet = value
        End Set
    End Property

    Public Sub New(ByVal valueSet As MixedOperationsValueSet)
        Me.ValueSet = valueSet
        UpdateValues(valueSet)
    End Sub
    ''' <summary>
    ''' Copies the numerator, denominator and whole part of each operand and of the solution into
    ''' the matching display label, so it must be called again whenever the value set changes, as
    ''' Edit does.
    ''' </summary>
    Public Sub UpdateValues(ByVal valueSet As MixedOperationsValueSet)
        If valueSet Is Nothing Then Throw New ArgumentNullException("valueSet")

        Dim numerator, denominator As Integer
        Dim cardinalNumber As Integer

        With valueSet
            numerator = .Fraction1.Numerator
            denominator = .Fraction1.Denominator
            cardinalNumber = .Fraction1.CardinalNumber
            Fraction1Display.SetValues(numerator, denominator, cardinalNumber)

            numerator = .Fraction2.Numerator
            denominator = .Fraction2.Denominator
            cardinalNumber = .Fraction2.CardinalNumber
            Fraction2Display.SetValues(numerator, denominator, cardinalNumber)

            numerator = .Solution.Numerator
            denominator = .Solution.Denominator
            cardinalNumber = .Solution.CardinalNumber
            SolutionDisplay.SetValues(numerator, denominator, cardinalNumber)
        End With
    End Sub

    Public Overrides Sub CreateStructure()
        ' Clearing first means repeated calls rebuild the same two labels and one line rather than
        ' accumulating items.
        _lines.Clear()
        _labels.Clear()

        Dim label As XLabel
        Dim line As XLine
        label = New XLabel
        _labels.Add(label, "operand")
        label = New XLabel
        _labels.Add(label, "equals")

        line = New XLine
        _lines.Add(line, "answerLine")
    End Sub
    Public Sub RefreshStructureFormat(ByVal font As Font, ByVal reducedFont As Font, ByVal color As Color, ByVal keyColor As Color)

        Fraction1Display.Update(font, reducedFont, color, keyColor)
        Fraction2Display.Update(font, reducedFont, color, keyColor)
        ' The solution receives keyColor for both colour arguments, so the whole answer is drawn
        ' in the key colour.
        SolutionDisplay.Update(font, reducedFont, keyColor, keyColor)

        ' An operation string other than the four listed leaves the operator label's text
        ' unchanged.
        Select Case ValueSet.Operation
            Case "addition"
                _labels("operand").Text = My.Resources.SymbolAddition
            Case "subtraction"
                _labels("operand").Text = My.Resources.SymbolSubtraction
            Case "multiplication"
                _labels("operand").Text = My.Resources.SymbolMultiplication
            Case "division"
                _labels("operand").Text = MyMath.Utilities.GetHorizontalDivisionFormat()
        End Select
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
    Public Overrides Sub CalculateDimensions()
        '1. Measure and store the dimensions of the protoype
        Fraction1Display.CalculateDimensions()
        Fraction2Display.CalculateDimensions()
        SolutionDisplay.CalculateDimensions()
        For Each label As XLabel In _labels
            label.CalculateDimensions()
        Next

        '2. Calculate and store the dimensions of the complete display
        '       of elements for the prototype
        CalculateInnerWidthHorizontal()
        CalculateInnerHeightHorizontal()
    End Sub
    Private Sub CalculateInnerWidthHorizontal()
        ' Widths are summed in the same order SetLocationLeft places items: with fractions 30
        ' wide, an operator 10 and an equals sign 12, the inner width is 2+30+2+10+2+30+12+30 =
        ' 118, with no gaps around the equals sign.
        Dim width As Integer = 0

        width += 2
        width += Fraction1Display.Width
        width += 2
        width += _labels("operand").Width
        width += 2
        width += Fraction2Display.Width
        width += _labels("equals").Width
        width += SolutionDisplay.Width

        InnerWidth = width
        OuterWidth = width + ExerciseNumberingAreaWidth

    End Sub
    Private Sub CalculateInnerHeightHorizontal()
        ' Only the first fraction's height is used, so the row is as tall as that label regardless
        ' of the other two.
        InnerHeight = Fraction1Display.Height
    End Sub

    Public Overrides Sub SetLocationLeft(ByVal left As Integer, ByVal columnWidth As Integer)
        MyBase.SetLocationLeft(left, columnWidth)

        ' Positions start after the numbering area, so with left 100 and numbering width 20 the
        ' first fraction sits at 122, and each later item starts where the previous width (plus
        ' any gap) ends.
        Dim x As Integer = left

        x += ExerciseNumberingAreaWidth
        x += 2
        Fraction1Display.SetHorizontalLeft(x)
        x += Fraction1Display.Width + 2
        _labels("operand").Left = x
        x += _labels("operand").Width + 2
        Fraction2Display.SetHorizontalLeft(x)
        x += Fraction2Display.Width
        _labels("equals").Left = x
        x += _labels("equals").Width
        SolutionDisplay.SetHorizontalLeft(x)

        ' The answer line runs from the solution's left edge to the right edge of the column, not
        ' just across the solution label.
        _lines("answerLine").X1 = x
        _lines("answerLine").X2 = left + columnWidth
    End Sub
    Public Overrides Sub SetLocationTop(ByVal top As Integer)
        MyBase.SetLocationTop(top)

        Fraction1Display.SetLocationTop(top)
        Fraction2Display.SetLocationTop(top)
        SolutionDisplay.SetLocationTop(top)

        ' Centres both symbols on the first fraction: with top 50, fraction height 40 and equals
        ' height 16, lineTop is 50+20-8 = 62; the operator label reuses the equals label's height.
        Dim lineTop As Integer = top + Fraction1Display.Height \ 2 - _labels("equals").Height \ 2
        _labels("equals").Top = lineTop
        _labels("operand").Top = lineTop
        ' Both ends share one Y, so the answer line lies flat along the bottom edge of the
        ' solution label.
        _lines("answerLine").Y1 = SolutionDisplay.Top + SolutionDisplay.Height
        _lines("answerLine").Y2 = SolutionDisplay.Top + SolutionDisplay.Height
    End Sub
    ''' <summary>
    ''' Shifts every part, including labels and both line endpoints, by the same amount so the
    ''' spacing set by SetLocationLeft is kept.
    ''' </summary>
    Public Overrides Sub AdjustLocationLeft(ByVal leftAdjustment As Integer)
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
        MyBase.AdjustLocationTop(topAdjustment)

        Fraction1Display.AdjustLocationTop(topAdjustment)
        Fraction2Display.AdjustLocationTop(topAdjustment)
        SolutionDisplay.AdjustLocationTop(topAdjustment)

        For Each label As XLabel In _labels
            label.Top += topAdjustment
        Next

        For Each line As XLine In _lines
            ' Moving Y1 and Y2 together keeps the answer line horizontal.
            line.Y1 += topAdjustment
            line.Y2 += topAdjustment
        Next
    End Sub
    Public Overrides Sub ApplyFontColorChange(ByVal newColor As Color)
        ' The solution display is not touched here; its colour changes only through
        ' ApplyKeyColorChange.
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

    Public Overrides Sub ApplyKeyColorChange(ByVal keyColor As Color)
        SolutionDisplay.SetColor(keyColor)

    End Sub

    Public Overrides Sub Draw(ByVal graphics As Graphics, ByVal offsetLeft As Integer, ByVal offsetTop As Integer, ByVal zoom As Single, ByVal myStringFormat As StringFormat, ByVal drawKey As Boolean)
        'Draw the exercise number
        ExerciseNumber.Draw(graphics, offsetLeft, offsetTop, zoom, myStringFormat, drawKey)
        'Draw each fraction
        Fraction1Display.Draw(graphics, offsetLeft, offsetTop, zoom, myStringFormat, drawKey)
        Fraction2Display.Draw(graphics, offsetLeft, offsetTop, zoom, myStringFormat, drawKey)
        ' The solution appears only when the key is drawn, while the operator, equals sign and
        ' answer line are drawn in both cases.
        If drawKey Then
            SolutionDisplay.Draw(graphics, offsetLeft, offsetTop, zoom, myStringFormat, drawKey)
        End If

        _labels("operand").Draw(graphics, offsetLeft, offsetTop, zoom, myStringFormat, drawKey)
        _labels("equals").Draw(graphics, offsetLeft, offsetTop, zoom, myStringFormat, drawKey)

        'Draw each line
        For Each line As XLine In _lines
            line.Draw(graphics, offsetLeft, offsetTop, zoom)
        Next
    End Sub
    Public Overrides Function AcquireFormattedSolution() As String
        Return ValueSet.AcquireFormattedSolution()
    End Function

    Public Overrides Function Edit() As Boolean
        ' The Using block disposes the dialog only after its edited values have been read back.
        Using editor As New MixedOperationsEditor
        Dim result As DialogResult


        editor.GroupBox1.Text = ExerciseNumber.Text

        ' The editor receives the current operands; the solution is never shown to it and is
        ' recomputed after editing.
        editor.Setup(ValueSet.Fraction1, ValueSet.Fraction2)

        result = editor.ShowDialog()

        ' On OK the operands are replaced by newly built fractions, the solution is recalculated
        ' and the displays refreshed; any other result leaves the value set untouched and returns
        ' False.
        If result = DialogResult.OK Then
            ValueSet.Fraction1 = editor.AcquireFraction1
            ValueSet.Fraction2 = editor.AcquireFraction2
            ValueSet.CalculateSolution()
            UpdateValues(ValueSet)

            Return True
        Else
            Return False
        End If
        End Using
    End Function
    Public Overrides Function Clone() As Object
        Dim copy As MixedOperationsExercise
        copy = DirectCast(MyBase.MemberwiseClone, MixedOperationsExercise)


        ' MemberwiseClone shares references, so the value set, displays, labels, lines and number
        ' are cloned so that editing or laying out the copy does not change the original's items.
        copy.ValueSet = DirectCast(ValueSet.Clone, MixedOperationsValueSet)
        copy.Fraction1Display = DirectCast(Fraction1Display.Clone, XFractionLabel)
        copy.Fraction2Display = DirectCast(Fraction2Display.Clone, XFractionLabel)
        copy.SolutionDisplay = DirectCast(SolutionDisplay.Clone, XFractionLabel)

        copy._labels = DirectCast(_labels.Clone, XLabelCollection)
        copy._lines = DirectCast(_lines.Clone, XLineCollection)
        copy.ExerciseNumber = DirectCast(ExerciseNumber.Clone, XLabel)
        Return copy
    End Function
    Public Overrides Function WriteXml(ByVal writer As System.Xml.XmlTextWriter) As System.Xml.XmlTextWriter
        Return Nothing
    End Function

End Class
End Namespace
