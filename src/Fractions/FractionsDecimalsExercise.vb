' Lays out, colors and draws one exercise that pairs a fraction with its decimal value.
' ValueSet.FractionToDecimal sets the direction: either the fraction is given and the decimal is
' the answer, or the decimal is given and the fraction is the answer. The same flag decides in
' every method which side is the given part and which is the answer. CreateStructure must run
' first so the keyed labels and the answer line exist. RefreshStructureFormat, CalculateDimensions
' and the SetLocation methods then follow in that order, because each later step reads fonts,
' widths and heights set by the earlier ones.
Namespace Fractions
Public Class FractionsDecimalsExercise
    Inherits Items.Exercise

#Region " Fields "

    ''' <summary>
    ''' Keyed by "decimal" and "equals"; every lookup by those names in this class depends on
    ''' CreateStructure having added them.
    ''' </summary>
    Private _labels As New Components.XLabelCollection
    Private _lines As New Components.XLineCollection
    Private FractionDisplay As New Components.XFractionLabel
    ''' <summary>
    ''' Holds the fraction, its decimal value and the direction flag, read by layout, coloring,
    ''' drawing and Edit alike.
    ''' </summary>
    Friend Property ValueSet As New FractionsDecimalsValueSet

#End Region

#Region " Constructors "

    Public Sub New(valueSet As FractionsDecimalsValueSet)
        MyBase.New()
        Me.ValueSet = valueSet
        ' Only the fraction display gets numbers here; the decimal label's text is filled later
        ' from ValueSet.DecimalValue in RefreshStructureFormat.
        UpdateValues(valueSet.Fraction)
    End Sub

#End Region

#Region " Overridden Methods "

    Public Overrides Sub CreateStructure()
        ' Clearing first lets the structure be rebuilt without adding a second item under the same
        ' key.
        _lines.Clear()
        _labels.Clear()

        Dim tempLabel As New Components.XLabel
        _labels.Add(tempLabel, "decimal")
        tempLabel = New Components.XLabel
        _labels.Add(tempLabel, "equals")

        Dim tempLine As New Components.XLine
        _lines.Add(tempLine, "answerLine")
    End Sub

    ''' <summary>
    ''' Updates the formatting of the base text for a <see cref="FractionsDecimalsExercise">FractionsDecimalsExercise</see>.
    ''' </summary>
    ''' <param name="font">The Font object used to draw the exercise.</param>
    ''' <param name="reducedFont">The reduced Font object used to draw the fraction.</param>
    ''' <param name="color">The base color to which the Font should be set.</param>
    ''' <param name="keyColor">The key color to which the key elements of the exercise should be set.</param>
    Public Sub RefreshStructureFormat(font As Font, reducedFont As Font, color As System.Drawing.Color, keyColor As Drawing.Color)
        ' When the fraction is given it keeps the base color; when it is the answer, both colors
        ' passed are the key color.
        If ValueSet.FractionToDecimal = True Then
            FractionDisplay.Update(font, reducedFont, color, keyColor)
        Else
            FractionDisplay.Update(font, reducedFont, keyColor, keyColor)
        End If

        ' Rounded to three places with banker's rounding, so 1/16 (0.0625) shows as 0.062, then
        ' formatted for the current culture.
        _labels("decimal").Text = MyMath.Utilities.NumberToCurrentCultureFormat(Decimal.Round(ValueSet.DecimalValue, 3))
        _labels("decimal").Font = font
        _labels("decimal").Alignment = StringAlignment.Near
        ' When converting fraction to decimal, the decimal is the answer, so it takes the key
        ' color.
        If ValueSet.FractionToDecimal = True Then
            _labels("decimal").Color = keyColor
        Else
            _labels("decimal").Color = color
        End If

        _labels("equals").Text = My.Resources.SymbolEquivalent
        _labels("equals").Font = font
        _labels("equals").Alignment = StringAlignment.Center
        _labels("equals").Color = color

        For Each line As Components.XLine In _lines
            line.Color = color
        Next
    End Sub

    Public Sub UpdateValues(fraction As Fraction)
        If fraction Is Nothing Then Throw New ArgumentNullException("fraction")

        Dim cardinalNumber, numerator, denominator As Integer

        numerator = fraction.Numerator
        denominator = fraction.Denominator
        cardinalNumber = fraction.CardinalNumber
        FractionDisplay.SetValues(numerator, denominator, cardinalNumber)
    End Sub

    Public Overrides Sub CalculateDimensions()
        FractionDisplay.CalculateDimensions()

        For Each label As Components.XLabel In _labels
            label.CalculateDimensions()
        Next

        ' Must follow the loops above, since the widths summed here come from each part's
        ' CalculateDimensions.
        CalculateInnerWidthHorizontal()
        CalculateInnerHeightHorizontal()
    End Sub

    Private Sub CalculateInnerWidthHorizontal()
        Dim width As Integer

        ' Three gaps of 2 separate the parts; for example, a fraction 30 wide, equals 10 and
        ' decimal 40 gives 2+30+2+10+2+40 = 86 for InnerWidth, and OuterWidth adds the numbering
        ' area.
        width += 2
        width += FractionDisplay.Width
        width += 2
        width += _labels("equals").Width
        width += 2
        width += _labels("decimal").Width

        InnerWidth = width
        OuterWidth = width + ExerciseNumberingAreaWidth
    End Sub

    Private Sub CalculateInnerHeightHorizontal()
        ' Height follows the fraction alone; the equals and decimal labels are centered within it
        ' in SetLocationTop.
        InnerHeight = FractionDisplay.Height
    End Sub

    Public Overrides Sub SetLocationLeft(left As Integer, columnWidth As Integer)
        MyBase.SetLocationLeft(left, columnWidth)
        Dim incrementedLeft As Integer
        incrementedLeft = left

        ' Skips past the exercise number, then the same lead gap of 2 counted in
        ' CalculateInnerWidthHorizontal.
        incrementedLeft += ExerciseNumberingAreaWidth
        incrementedLeft += 2

        ' Parts are placed left to right with the given side first and the answer side last.
        If ValueSet.FractionToDecimal = True Then
            SetLocationLeftFractionToDecimal(incrementedLeft, columnWidth)
        Else
            SetLocationLeftDecimalToFraction(incrementedLeft, columnWidth)
        End If
    End Sub

    Private Sub SetLocationLeftFractionToDecimal(incrementedLeft As Integer, columnWidth As Integer)
        FractionDisplay.SetHorizontalLeft(incrementedLeft)

        incrementedLeft += FractionDisplay.Width
        incrementedLeft += 2

        _labels("equals").Left = incrementedLeft

        incrementedLeft += _labels("equals").Width
        incrementedLeft += 2

        _labels("decimal").Left = incrementedLeft

        ' The answer line starts at the decimal label, which is the answer in this direction, and
        ' runs to Left plus the column width.
        _lines("answerLine").X1 = incrementedLeft
        _lines("answerLine").X2 = Left + columnWidth
    End Sub

    Private Sub SetLocationLeftDecimalToFraction(incrementedLeft As Integer, columnWidth As Integer)
        _labels("decimal").Left = incrementedLeft
        incrementedLeft += _labels("decimal").Width
        incrementedLeft += 2

        _labels("equals").Left = incrementedLeft
        incrementedLeft += _labels("equals").Width
        incrementedLeft += 2

        FractionDisplay.SetHorizontalLeft(incrementedLeft)

        ' Here the fraction is the answer, so the line starts at the fraction's left edge.
        _lines("answerLine").X1 = incrementedLeft
        _lines("answerLine").X2 = Left + columnWidth
    End Sub

    Public Overrides Sub SetLocationTop(top As Integer)
        MyBase.SetLocationTop(top)

        FractionDisplay.SetLocationTop(top)

        ' Centers the labels on the fraction; for example, top 100, fraction height 40 and label
        ' height 14 give 100 + 20 - 7 = 113. The decimal label reuses that top.
        Dim equalTop As Integer = top + FractionDisplay.Height \ 2 - _labels("equals").Height \ 2
        _labels("equals").Top = equalTop
        _labels("decimal").Top = equalTop

        ' In both directions the answer line sits along the fraction's bottom edge.
        _lines("answerLine").Y1 = FractionDisplay.Top + FractionDisplay.Height
        _lines("answerLine").Y2 = FractionDisplay.Top + FractionDisplay.Height
    End Sub

    Public Overrides Sub AdjustLocationLeft(leftAdjustment As Integer)
        ' Every part moves by the same amount, so the spacing set by SetLocationLeft is kept
        ' without recomputing it.
        MyBase.AdjustLocationLeft(leftAdjustment)

        FractionDisplay.AdjustLocationLeft(leftAdjustment)

        For Each label As Components.XLabel In _labels
            label.Left += leftAdjustment
        Next

        For Each line As Components.XLine In _lines
            line.X1 += leftAdjustment
            line.X2 += leftAdjustment
        Next
    End Sub

    Public Overrides Sub AdjustLocationTop(topAdjustment As Integer)
        MyBase.AdjustLocationTop(topAdjustment)

        FractionDisplay.AdjustLocationTop(topAdjustment)

        For Each label As Components.XLabel In _labels
            label.Top += topAdjustment
        Next

        For Each line As Components.XLine In _lines
            line.Y1 += topAdjustment
            line.Y2 += topAdjustment
        Next
    End Sub

    Public Overrides Sub ApplyFontColorChange(ByVal newColor As Drawing.Color)
        ' Only the given side takes the new base color; the answer side keeps the color set by
        ' ApplyKeyColorChange.
        If ValueSet.FractionToDecimal = True Then
            FractionDisplay.SetColor(newColor)
        Else
            _labels("decimal").Color = newColor
        End If

        _labels("equals").Color = newColor

        For Each line As Components.XLine In _lines
            line.Color = newColor
        Next
    End Sub

    Public Overrides Sub SetAnswerLineVisibility(visible As Boolean)
        _lines("answerLine").Visible = visible
    End Sub

    Public Overrides Sub ApplyKeyColorChange(keyColor As Drawing.Color)
        ' Mirrors ApplyFontColorChange by coloring only whichever side is the answer.
        If ValueSet.FractionToDecimal = True Then
            _labels("decimal").Color = keyColor
        Else
            FractionDisplay.SetColor(keyColor)
        End If
    End Sub

    Public Overrides Sub Draw(graphics As Graphics, offsetLeft As Integer, offsetTop As Integer, zoom As Single, myStringFormat As System.Drawing.StringFormat, drawKey As Boolean)
        ExerciseNumber.Draw(graphics, offsetLeft, offsetTop, zoom, myStringFormat, drawKey)

        ' The given side is always drawn and the answer side only when drawKey is True, so without
        ' the key just the given side, the equals sign and the answer line appear.
        If ValueSet.FractionToDecimal = True Then
            FractionDisplay.Draw(graphics, offsetLeft, offsetTop, zoom, myStringFormat, drawKey)

            If drawKey = True Then
                _labels("decimal").Draw(graphics, offsetLeft, offsetTop, zoom, myStringFormat, drawKey)
            End If
        Else
            _labels("decimal").Draw(graphics, offsetLeft, offsetTop, zoom, myStringFormat, drawKey)

            If drawKey = True Then
                FractionDisplay.Draw(graphics, offsetLeft, offsetTop, zoom, myStringFormat, drawKey)
            End If
        End If

        _labels("equals").Draw(graphics, offsetLeft, offsetTop, zoom, myStringFormat, drawKey)

        For Each line As Components.XLine In _lines
            line.Draw(graphics, offsetLeft, offsetTop, zoom)
        Next
    End Sub

    Public Overrides Function AcquireFormattedSolution() As String
        Return ValueSet.AcquireFormattedSolution
    End Function

    Public Overrides Function Edit() As Boolean
        Dim tempEdited As Boolean
        Dim editor As New FractionsDecimalsEditor
        Dim result As DialogResult

        editor.GroupBox1.Text = ExerciseNumber.Text
        ' The editor starts from the current fraction, and the exercise number text titles its
        ' group box.
        editor.Setup(ValueSet.Fraction)

        result = editor.ShowDialog
        If result = DialogResult.OK Then
            ValueSet.Fraction = editor.AcquireEditedValues
            ' Recomputes DecimalValue from the edited fraction, which the decimal label picks up
            ' on the next RefreshStructureFormat; UpdateValues then pushes the new numbers to the
            ' fraction display.
            ValueSet.CalculateSolution()
            UpdateValues(ValueSet.Fraction)
            tempEdited = True
        End If
        ' Runs whether or not the dialog was accepted, so the editor is released in both cases.
        editor.Dispose()

        Return tempEdited
    End Function

#If NETCF <> True Then

    ''' <summary>
    ''' MemberwiseClone shares references. The value set and display parts are copied separately so
    ''' the clone can be edited, laid out and colored without changing this exercise.
    ''' </summary>
    Public Overrides Function Clone() As Object
        Dim newObject As FractionsDecimalsExercise
        newObject = DirectCast(MemberwiseClone(), FractionsDecimalsExercise)
        newObject.ValueSet = DirectCast(ValueSet.Clone(), FractionsDecimalsValueSet)
        newObject.FractionDisplay = DirectCast(FractionDisplay.Clone(), Components.XFractionLabel)
        newObject._labels = DirectCast(_labels.Clone(), Components.XLabelCollection)
        newObject._lines = DirectCast(_lines.Clone(), Components.XLineCollection)
        newObject.ExerciseNumber = DirectCast(ExerciseNumber.Clone(), Components.XLabel)
        Return newObject
    End Function
#End If

#If NETCF <> True Then

    Public Overrides Function WriteXml(writer As System.Xml.XmlTextWriter) As System.Xml.XmlTextWriter
        Return Nothing
    End Function

#End If

#End Region

End Class
End Namespace
