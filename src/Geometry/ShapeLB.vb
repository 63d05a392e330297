' Draws an L-shaped figure, a Width by Height rectangle with a rectangular notch cut from its
' lower-left corner, and works out its perimeter and area for display as fraction labels.
' SetValues turns a PerimeterAreaValueSet into pixel lengths and label values. CalculateDimensions
' sizes the labels. SetLocationLeft and SetLocationTop then place the six edge lines and four
' labels from those lengths and label sizes, so they must run in that order. AcquirePerimeter and
' AcquireArea read the numbers back from the label text rather than from the value set.
Imports ZallaLor.MathResourceStudio5.Components
Imports ZallaLor.MathResourceStudio5.Fractions

Namespace Geometry
Public Class ShapeLB
	Inherits Shape
#Region "Private Variables"
	''' <summary>
	''' Labels for the full width, full height and the notch's two sides; their text is the only
	''' store of the measurement values that AcquirePerimeter and AcquireArea use.
	''' </summary>
	Private _fractionWidth As New XFractionLabel
	Private _fractionHeight As New XFractionLabel
	Private _fractionCutHeight As New XFractionLabel
	Private _fractionCutWidth As New XFractionLabel
    ''' <summary>
    ''' Six edges of the L: the left edge stops at the notch, the bottom edge starts after it, and
    ''' _lineCutVert and _lineCutHoriz trace the notch's two inner sides.
    ''' </summary>
    Private _lineLeft As New XLine
    Private _lineRight As New XLine
    Private _lineTop As New XLine
    Private _lineBottom As New XLine
	Private _lineCutVert As New XLine
    Private _lineCutHoriz As New XLine

	''' <summary>
	''' Pixel length of the left edge above the notch, Height minus _lengthCutVertical.
	''' </summary>
	Private _lengthLeft As Integer
	''' <summary>
	''' Pixel size of the notch: its vertical extent up from the bottom and its horizontal extent in
	''' from the left.
	''' </summary>
	Private _lengthCutVertical, _lengthCutHorizontal As Integer

#End Region

	Public Sub New()
        Name = "shapeLB"
	End Sub

	Public Overrides Sub SetValues(valueSet As PerimeterAreaValueSet)
		If valueSet Is Nothing Then Throw New ArgumentNullException("valueSet")

		Width = valueSet.ShapeWidth
        Height = valueSet.ShapeHeight
		Me.FractionalValues = valueSet.FractionalValues

		' The cut factors scale the full size, and CInt rounds to the nearest integer with ties to
		' even. For example, Height 200 with CutVertical 0.4 gives 80, so _lengthLeft becomes 120.
		_lengthCutVertical = CInt(Height * valueSet.CutVertical)
        _lengthCutHorizontal = CInt(Width * valueSet.CutHorizontal)

        _lengthLeft = Height - _lengthCutVertical

		' The adjustment converts pixel lengths into the numbers shown on the labels. For example,
		' Width 150 with adjustment 0.1 shows 15.
		Dim valueAdjusted As Decimal = valueSet.ValuesAdjustment
		Dim fractionWidthNumerator, fractionHeightNumerator, fractionCutWidthNumerator, fractionCutHeightNumerator As Integer
		Dim fractionWidthDenominator, fractionHeightDenominator, fractionCutWidthDenominator, fractionCutHeightDenominator As Integer

		fractionWidthNumerator = valueSet.Numerator1
		fractionHeightNumerator = valueSet.Numerator2
		fractionCutWidthNumerator = valueSet.Numerator3
		fractionCutHeightNumerator = valueSet.Numerator4

		fractionWidthDenominator = valueSet.Denominator1
		fractionHeightDenominator = valueSet.Denominator2
		fractionCutWidthDenominator = valueSet.Denominator3
		fractionCutHeightDenominator = valueSet.Denominator4

		Dim fractionWidthCardinal, fractionHeightCardinal, fractionCutWidthCardinal, fractionCutHeightCardinal As Decimal
        Dim fractionAdjustedWidthValue As Decimal = Width * valueAdjusted
        Dim fractionAdjustedHeightValue As Decimal = Height * valueAdjusted

        Dim fractionAdjustedCutWidthValue As Decimal = _lengthCutHorizontal * valueAdjusted
		Dim fractionAdjustedCutHeightValue As Decimal = _lengthCutVertical * valueAdjusted

		' In None and Common modes, each shown value is rounded to a whole number, with ties going
		' to even, so 12.5 becomes 12. Decimals mode keeps the fraction part.
		Select Case FractionalValues
			Case PerimeterAreaFractionalEnumeration.None
				fractionWidthCardinal = CType(fractionAdjustedWidthValue, Integer)
				fractionHeightCardinal = CType(fractionAdjustedHeightValue, Integer)
				fractionCutWidthCardinal = CType(fractionAdjustedCutWidthValue, Integer)
				fractionCutHeightCardinal = CType(fractionAdjustedCutHeightValue, Integer)
			Case PerimeterAreaFractionalEnumeration.Decimals
                fractionWidthCardinal = fractionAdjustedWidthValue
                fractionHeightCardinal = fractionAdjustedHeightValue
                fractionCutWidthCardinal = fractionAdjustedCutWidthValue
                fractionCutHeightCardinal = fractionAdjustedCutHeightValue
			Case PerimeterAreaFractionalEnumeration.Common
				fractionWidthCardinal = CType(fractionAdjustedWidthValue, Integer)
                fractionHeightCardinal = CType(fractionAdjustedHeightValue, Integer)
				fractionCutWidthCardinal = CType(fractionAdjustedCutWidthValue, Integer)
				fractionCutHeightCardinal = CType(fractionAdjustedCutHeightValue, Integer)
		End Select

		_fractionWidth.SetValues(fractionWidthNumerator, fractionWidthDenominator, fractionWidthCardinal)
		_fractionHeight.SetValues(fractionHeightNumerator, fractionHeightDenominator, fractionHeightCardinal)
		_fractionCutWidth.SetValues(fractionCutWidthNumerator, fractionCutWidthDenominator, fractionCutWidthCardinal)
		_fractionCutHeight.SetValues(fractionCutHeightNumerator, fractionCutHeightDenominator, fractionCutHeightCardinal)
	End Sub

	Public Overrides Sub SetMeasurementUnit(measurementUnit As String)
		_fractionWidth.Unit.Text = measurementUnit
		_fractionHeight.Unit.Text = measurementUnit
		_fractionCutWidth.Unit.Text = measurementUnit
		_fractionCutHeight.Unit.Text = measurementUnit
	End Sub

	''' <summary>
	''' The notch moves two edges inward without shortening them overall, so the L's perimeter
	''' equals the full rectangle's, 2·(w + h). The cut labels are not used here.
	''' </summary>
	Public Overrides Function AcquirePerimeter() As XFractionLabel
		Dim vc, vn, cardinalNumber As Integer
		Dim valueDecimal As Decimal

		Dim fractionWidth, fractionHeight, fractionTotal As Fraction
		Select Case FractionalValues
			' Values are parsed back from the label text under the current culture. In these modes
			' vn and vc stay zero, so only the decimal reaches the result label.
			Case PerimeterAreaFractionalEnumeration.None, PerimeterAreaFractionalEnumeration.Decimals
				Dim w, h As Decimal
				w = CType(_fractionWidth.CardinalNumber.Text, Decimal)
				h = CType(_fractionHeight.CardinalNumber.Text, Decimal)
				valueDecimal = h + w + h + w

			' Width and height are rebuilt as mixed fractions from each label's cardinal,
			' numerator and denominator text. Their sum is normalized, and its parts go into the
			' result label.
			Case PerimeterAreaFractionalEnumeration.Common
				cardinalNumber = CType(_fractionWidth.CardinalNumber.Text, Integer)
				vn = CType(_fractionWidth.Numerator.Text, Integer)
				vc = CType(_fractionWidth.Denominator.Text, Integer)
				fractionWidth = New Fraction(vn, vc, cardinalNumber)

				cardinalNumber = CType(_fractionHeight.CardinalNumber.Text, Integer)
				vn = CType(_fractionHeight.Numerator.Text, Integer)
				vc = CType(_fractionHeight.Denominator.Text, Integer)
				fractionHeight = New Fraction(vn, vc, cardinalNumber)
				fractionTotal = fractionHeight + fractionWidth + fractionHeight + fractionWidth
				fractionTotal.Normalize(True)
				vn = fractionTotal.Numerator
				vc = fractionTotal.Denominator
				valueDecimal = CType(fractionTotal.CardinalNumber, Decimal)
		End Select

		Dim valueLabel As New XFractionLabel
		valueLabel.SetValues(vn, vc, valueDecimal)
		Return valueLabel
	End Function

	''' <summary>
	''' Area is the full rectangle minus the notch rectangle, W·H − cw·ch. For example, 15×20 − 6×8
	''' = 252.
	''' </summary>
	Public Overrides Function AcquireArea() As XFractionLabel
		Dim vc, vn, cardinalNumber As Integer
		Dim fractionWidth, fractionHeight, fractionCutWidth, fractionCutHeight, firstValue, secondValue, result As Fraction
        Dim valueDecimal, widthNumberDecimal, heightNumberDecimal, widthCutNumberDecimal, heightCutNumberDecimal As Decimal

        Select Case FractionalValues
            Case PerimeterAreaFractionalEnumeration.None, PerimeterAreaFractionalEnumeration.Decimals
                widthNumberDecimal = CType(_fractionWidth.CardinalNumber.Text, Decimal)
                heightNumberDecimal = CType(_fractionHeight.CardinalNumber.Text, Decimal)
				widthCutNumberDecimal = CType(_fractionCutWidth.CardinalNumber.Text, Decimal)
				heightCutNumberDecimal = CType(_fractionCutHeight.CardinalNumber.Text, Decimal)
                valueDecimal = (widthNumberDecimal * heightNumberDecimal) - (widthCutNumberDecimal * heightCutNumberDecimal)
            Case PerimeterAreaFractionalEnumeration.Common
				cardinalNumber = CType(_fractionWidth.CardinalNumber.Text, Integer)
				vn = CType(_fractionWidth.Numerator.Text, Integer)
				vc = CType(_fractionWidth.Denominator.Text, Integer)
                fractionWidth = New Fraction(vn, vc, cardinalNumber)
                cardinalNumber = CType(_fractionHeight.CardinalNumber.Text, Integer)
				vn = CType(_fractionHeight.Numerator.Text, Integer)
				vc = CType(_fractionHeight.Denominator.Text, Integer)
                fractionHeight = New Fraction(vn, vc, cardinalNumber)
				cardinalNumber = CType(_fractionCutWidth.CardinalNumber.Text, Integer)
				vn = CType(_fractionCutWidth.Numerator.Text, Integer)
				vc = CType(_fractionCutWidth.Denominator.Text, Integer)
                fractionCutWidth = New Fraction(vn, vc, cardinalNumber)
                cardinalNumber = CType(_fractionCutHeight.CardinalNumber.Text, Integer)
				vn = CType(_fractionCutHeight.Numerator.Text, Integer)
				vc = CType(_fractionCutHeight.Denominator.Text, Integer)
                fractionCutHeight = New Fraction(vn, vc, cardinalNumber)

                ' Each product is normalized on its own before the subtraction, and the difference
                ' is normalized again. The cardinal, numerator and denominator of the result are
                ' taken only after that final step.
                firstValue = fractionCutWidth * fractionCutHeight
                firstValue.Normalize(True)

				secondValue = fractionWidth * fractionHeight
				secondValue.Normalize(True)

				result = secondValue - firstValue
				result.Normalize(True)

				vn = result.Numerator
				vc = result.Denominator
				valueDecimal = CType(result.CardinalNumber, Decimal)
		End Select

		Dim valueLabel As New XFractionLabel
		valueLabel.SetValues(vn, vc, valueDecimal)
		Return valueLabel
	End Function

    ''' <summary>
    ''' A missing main font falls back to 12-point Arial. A missing reducedFont is passed on to the
    ''' labels unchanged. All six lines take lineColor, while the labels get the text and key
    ''' colours.
    ''' </summary>
    Public Overrides Sub RefreshStructureFormat(font As Font, reducedFont As Font, color As Color, keyColor As Color, lineColor As Color)
		If font Is Nothing Then font = FontUtilities.GetSafeWorksheetFont("Arial", 12.0F, FontStyle.Regular)

		Me.LineColor = lineColor
		Me.Color = color
		_lineLeft.Color = lineColor
		_lineRight.Color = lineColor
		_lineTop.Color = lineColor
		_lineBottom.Color = lineColor
		_lineCutVert.Color = lineColor
		_lineCutHoriz.Color = lineColor

		_fractionWidth.Update(font, reducedFont, color, keyColor)
		_fractionHeight.Update(font, reducedFont, color, keyColor)
		_fractionCutWidth.Update(font, reducedFont, color, keyColor)
		_fractionCutHeight.Update(font, reducedFont, color, keyColor)
	End Sub

    ''' <summary>
    ''' The label sizes must be computed here before SetLocationLeft and SetLocationTop run, since
    ''' both use each label's Width and Height for alignment. The outer box is just the full
    ''' rectangle.
    ''' </summary>
    Public Overrides Sub CalculateDimensions()
        _fractionWidth.CalculateDimensions()
        _fractionHeight.CalculateDimensions()
        _fractionCutWidth.CalculateDimensions()
        _fractionCutHeight.CalculateDimensions()

        CalculateWidth()
        CalculateHeight()
    End Sub

	Private Sub CalculateWidth()
		OuterWidth = Width
    End Sub

	Private Sub CalculateHeight()
		OuterHeight = Height
	End Sub

	''' <summary>
	''' X positions come from _lengthCutHorizontal, which SetValues sets. The height label is
	''' right-aligned against the right edge and the width label is centred. For example, left 10,
	''' Width 150 and label width 40 put it at 10 + 75 − 20 = 65. The cut labels align the same way
	''' against the notch's vertical side and across its width.
	''' </summary>
	Public Overrides Sub SetLocationLeft(left As Integer)
		Me.Left = left

		_lineLeft.X1 = left
		_lineLeft.X2 = left
		_lineRight.X1 = left + Width
		_lineRight.X2 = left + Width
		_lineTop.X1 = left
		_lineTop.X2 = left + Width
		_lineBottom.X1 = left + _lengthCutHorizontal
		_lineBottom.X2 = left + Width
		_lineCutVert.X1 = left + _lengthCutHorizontal
		_lineCutVert.X2 = left + _lengthCutHorizontal
		_lineCutHoriz.X1 = left
		_lineCutHoriz.X2 = left + _lengthCutHorizontal

		_fractionHeight.SetHorizontalLeft(left + Width - _fractionHeight.Width)
		_fractionWidth.SetHorizontalLeft(left + Width \ 2 - _fractionWidth.Width \ 2)
		_fractionCutHeight.SetHorizontalLeft(left + _lengthCutHorizontal - _fractionCutHeight.Width)
		_fractionCutWidth.SetHorizontalLeft(left + _lengthCutHorizontal \ 2 - _fractionCutWidth.Width \ 2)
	End Sub

	''' <summary>
	''' The notch's top lies at top + _lengthLeft. The left edge ends there, and both cut lines
	''' start or run along it.
	''' </summary>
	Public Overrides Sub SetLocationTop(ByVal top As Integer)
		Me.Top = top

		_lineLeft.Y1 = top
		_lineLeft.Y2 = top + _lengthLeft
		_lineRight.Y1 = top
		_lineRight.Y2 = top + Height
		_lineTop.Y1 = top
		_lineTop.Y2 = top
		_lineBottom.Y1 = top + Height
		_lineBottom.Y2 = top + Height
		_lineCutVert.Y1 = top + _lengthLeft
		_lineCutVert.Y2 = top + Height
		_lineCutHoriz.Y1 = top + _lengthLeft
		_lineCutHoriz.Y2 = top + _lengthLeft

		' The height label is centred on the full height, and the width label sits on the top
		' edge. The cut height label is centred on the notch's vertical span. The cut width label
		' sits just above the notch's horizontal side, its bottom touching that line.
		_fractionHeight.SetLocationTop(top + Height \ 2 - _fractionHeight.Height \ 2)
		_fractionWidth.SetLocationTop(top)
        _fractionCutHeight.SetLocationTop(top + _lengthLeft + _lengthCutVertical \ 2 - _fractionCutHeight.Height \ 2)
		_fractionCutWidth.SetLocationTop(top + _lengthLeft - _fractionCutWidth.Height)
	End Sub

	''' <summary>
	''' Shifts every part by the same amount instead of recomputing layout, so the lines and labels
	''' keep their relative positions; any new part added to the shape must also be shifted here and
	''' in AdjustLocationTop.
	''' </summary>
	Public Overrides Sub AdjustLocationLeft(leftAdjustment As Integer)
		Left = Left + leftAdjustment

        _lineLeft.AdjustLocationLeft(leftAdjustment)
		_lineRight.AdjustLocationLeft(leftAdjustment)
		_lineTop.AdjustLocationLeft(leftAdjustment)
        _lineBottom.AdjustLocationLeft(leftAdjustment)
		_lineCutVert.AdjustLocationLeft(leftAdjustment)
        _lineCutHoriz.AdjustLocationLeft(leftAdjustment)
        _fractionHeight.AdjustLocationLeft(leftAdjustment)
        _fractionWidth.AdjustLocationLeft(leftAdjustment)
        _fractionCutHeight.AdjustLocationLeft(leftAdjustment)
		_fractionCutWidth.AdjustLocationLeft(leftAdjustment)
	End Sub

	Public Overrides Sub AdjustLocationTop(topAdjustment As Integer)
		Top = Top + topAdjustment

        _lineLeft.AdjustLocationTop(topAdjustment)
		_lineRight.AdjustLocationTop(topAdjustment)
        _lineTop.AdjustLocationTop(topAdjustment)
		_lineBottom.AdjustLocationTop(topAdjustment)
		_lineCutVert.AdjustLocationTop(topAdjustment)
        _lineCutHoriz.AdjustLocationTop(topAdjustment)
		_fractionHeight.AdjustLocationTop(topAdjustment)
		_fractionWidth.AdjustLocationTop(topAdjustment)
		_fractionCutHeight.AdjustLocationTop(topAdjustment)
		_fractionCutWidth.AdjustLocationTop(topAdjustment)
	End Sub

	''' <summary>
	''' Only the shape colour and the labels change here; the lines keep the colour last set by
	''' RefreshStructureFormat.
	''' </summary>
	Public Overrides Sub SetColor(color As Color)
		Me.Color = color
		_fractionHeight.SetColor(color)
		_fractionWidth.SetColor(color)
		_fractionCutHeight.SetColor(color)
		_fractionCutWidth.SetColor(color)
	End Sub

    ''' <summary>
    ''' Lines are drawn before labels so label text paints over any edge it overlaps.
    ''' </summary>
    Public Overrides Sub Draw(graphics As Graphics, offsetLeft As Integer, offsetTop As Integer, zoom As Single, myStringFormat As StringFormat, drawKey As Boolean)
		_lineLeft.Draw(graphics, offsetLeft, offsetTop, zoom)
		_lineRight.Draw(graphics, offsetLeft, offsetTop, zoom)
        _lineTop.Draw(graphics, offsetLeft, offsetTop, zoom)
        _lineBottom.Draw(graphics, offsetLeft, offsetTop, zoom)
		_lineCutVert.Draw(graphics, offsetLeft, offsetTop, zoom)
        _lineCutHoriz.Draw(graphics, offsetLeft, offsetTop, zoom)

        _fractionHeight.Draw(graphics, offsetLeft, offsetTop, zoom, myStringFormat, drawKey)
        _fractionWidth.Draw(graphics, offsetLeft, offsetTop, zoom, myStringFormat, drawKey)
        _fractionCutHeight.Draw(graphics, offsetLeft, offsetTop, zoom, myStringFormat, drawKey)
		_fractionCutWidth.Draw(graphics, offsetLeft, offsetTop, zoom, myStringFormat, drawKey)
	End Sub

    ''' <summary>
    ''' MemberwiseClone copies the integer lengths but shares the line and label objects. Each one
    ''' is therefore replaced with its own clone, so moving or recolouring the copy leaves the
    ''' original untouched.
    ''' </summary>
    Public Overrides Function Clone() As Object
        Dim clonedShape As ShapeLB = CType(MemberwiseClone(), ShapeLB)
        clonedShape._lineLeft = CType(_lineLeft.Clone(), XLine)
		clonedShape._lineRight = CType(_lineRight.Clone(), XLine)
		clonedShape._lineTop = CType(_lineTop.Clone(), XLine)
        clonedShape._lineBottom = CType(_lineBottom.Clone(), XLine)
        clonedShape._lineCutVert = CType(_lineCutVert.Clone(), XLine)
        clonedShape._lineCutHoriz = CType(_lineCutHoriz.Clone(), XLine)
        clonedShape._fractionHeight = CType(_fractionHeight.Clone(), XFractionLabel)
        clonedShape._fractionWidth = CType(_fractionWidth.Clone(), XFractionLabel)
        clonedShape._fractionCutHeight = CType(_fractionCutHeight.Clone(), XFractionLabel)
        clonedShape._fractionCutWidth = CType(_fractionCutWidth.Clone(), XFractionLabel)

        Return clonedShape
	End Function
End Class
End Namespace
