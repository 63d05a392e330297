' Models an L-shaped outline: a rectangle with a rectangular notch cut from its top-right corner.
' It draws the shape with six lines and four fraction labels, and computes the perimeter and area
' in whole, decimal or common-fraction form. SetValues must run first, because it stores the
' whole-unit width and height and derives the notch lengths that the positioning methods read.
' CalculateDimensions must run before SetLocationLeft and SetLocationTop, because those center
' labels using the labels' own measured Width and Height. AcquirePerimeter and AcquireArea then
' read the label texts back, so they reflect whatever SetValues last wrote.
Imports ZallaLor.MathResourceStudio5.Components

Namespace Geometry

    ''' <summary>
    ''' ShapeLA class.
    ''' 
    ''' -----------------------
    ''' |          |          |
    ''' | a        |          |
    ''' |          |          |
    ''' |          |          |h
    ''' |     ------- cutheight
    ''' |     |    |
    ''' |     ------- cutwidth
    ''' |          |          |
    ''' |__________|__________|
    ''' 
    ''' H = FractionHeight
    ''' W = FractionWidth
    ''' CH = FractionCutHeight
    ''' CW = FractionCutWidth
    ''' 
    ''' </summary>
    Public Class ShapeLA


        Inherits Shape

#Region " Class Member Declarations "

        ' Output components
        Private _fractionWidth As New XFractionLabel
        ''' <summary>
        ''' The four labels hold the displayed outer width, outer height, notch width and notch
        ''' height; perimeter and area are later parsed back out of their text.
        ''' </summary>
        Private _fractionHeight As New XFractionLabel
        Private _fractionCutHeight As New XFractionLabel
        Private _fractionCutWidth As New XFractionLabel

        ''' <summary>
        ''' The six edges of the outline: left, bottom and right run full length, top stops at the
        ''' notch, and the two cut lines trace the notch's inner corner.
        ''' </summary>
        Private _lineLeft As New XLine
        Private _lineRight As New XLine
        Private _lineTop As New XLine
        Private _lineBottom As New XLine
        Private _lineCutVert As New XLine
        Private _lineCutHoriz As New XLine

        ''' <summary>
        ''' Length of the top edge left of the notch, which is also the x offset of the notch's
        ''' vertical cut from the shape's left edge.
        ''' </summary>
        Private _lengthTop As Integer
        ''' <summary>
        ''' Depth of the notch measured down from the top, in the same whole units as Height.
        ''' </summary>
        Private _lengthCutVertical As Integer
        ''' <summary>
        ''' Width of the notch measured in from the right, in the same whole units as Width.
        ''' </summary>
        Private _lengthCutHorizontal As Integer

#End Region

        ''' <summary>
        ''' Only sets the name; sizes, values and positions stay unset until SetValues and the
        ''' location methods run.
        ''' </summary>
        Public Sub New()
            Name = "shapeLA"
        End Sub

        ''' <summary>
        ''' Converts a value set into drawing lengths and label values: drawing geometry uses the
        ''' raw width and height, while the labels show those lengths scaled by ValuesAdjustment and
        ''' then rounded or kept according to FractionalValues.
        ''' </summary>
        Public Overrides Sub SetValues(ByVal valueSet As PerimeterAreaValueSet)

            Dim cutDenominator4 As Integer

            ' A missing value set is rejected before any field is changed, so a failed call leaves
            ' the shape as it was.
            If valueSet Is Nothing Then
                Throw New System.ArgumentNullException("valueSet")
            End If

            ' Retrieve and store whole units.
            Width = valueSet.ShapeWidth
            Height = valueSet.ShapeHeight

            ' Store fractional values.
            Me.FractionalValues = valueSet.FractionalValues

            ' Store real lengths.
            _lengthCutVertical = Height * valueSet.CutVertical
            ' The notch lengths are the outer sizes scaled by the cut ratios; with Width 200 and a
            ' CutHorizontal of 0.25 the notch is 50 wide and _lengthTop becomes 150.
            _lengthCutHorizontal = Width * valueSet.CutHorizontal

            ' Calculate real lengths.
            _lengthTop = Width - _lengthCutHorizontal

            ' Retrieve and store real values.
            Dim numerator1, numerator2, numerator3, numerator4 As Integer
            Dim denominator1, denominator2, denominator3 As Integer
            Dim valueAdjustment As Decimal
            ' The adjustment maps drawing units to displayed values; with Width 200 and an
            ' adjustment of 0.05, the width label shows 10.
            valueAdjustment = valueSet.ValuesAdjustment
            numerator1 = valueSet.Numerator1
            numerator2 = valueSet.Numerator2
            numerator3 = valueSet.Numerator3
            numerator4 = valueSet.Numerator4
            denominator1 = valueSet.Denominator1
            denominator2 = valueSet.Denominator2
            denominator3 = valueSet.Denominator3
            cutDenominator4 = valueSet.Denominator4

            ' Both variable groups start at zero, so a FractionalValues value not matched below
            ' leaves every label value at zero.
            Dim valueLengthOutput As Decimal, valueHeightOutput As Decimal, valueCutHorizontalOutput As Decimal, valueCutVerticalOutput As Decimal
            Dim valueLengthAdjusted As Decimal, valueHeightAdjusted As Decimal, valueCutHorizontalAdjusted As Decimal, valueCutVerticalAdjusted As Decimal
            valueLengthAdjusted = Me.Width * valueAdjustment
            valueHeightAdjusted = Me.Height * valueAdjustment
            valueCutHorizontalAdjusted = Me._lengthCutHorizontal * valueAdjustment
            valueCutVerticalAdjusted = Me._lengthCutVertical * valueAdjustment

            ' None and Common round each value with Convert.ToInt32, which rounds to the nearest
            ' integer and sends exact halves to the even neighbour (10.5 becomes 10, 11.5 becomes
            ' 12); Decimals keeps the scaled value unchanged.
            Select Case Me.FractionalValues
                Case PerimeterAreaFractionalEnumeration.None
                    valueLengthOutput = System.Convert.ToInt32(valueLengthAdjusted)
                    valueHeightOutput = System.Convert.ToInt32(valueHeightAdjusted)
                    valueCutHorizontalOutput = System.Convert.ToInt32(valueCutHorizontalAdjusted)
                    valueCutVerticalOutput = System.Convert.ToInt32(valueCutVerticalAdjusted)

                Case PerimeterAreaFractionalEnumeration.Decimals
                    valueLengthOutput = valueLengthAdjusted
                    valueHeightOutput = valueHeightAdjusted
                    valueCutHorizontalOutput = valueCutHorizontalAdjusted
                    valueCutVerticalOutput = valueCutVerticalAdjusted

                ' In Common mode the whole part is rounded here, and the fractional part shown
                ' comes from the numerator and denominator passed to the labels below.
                Case PerimeterAreaFractionalEnumeration.Common
                    valueLengthOutput = System.Convert.ToInt32(valueLengthAdjusted)
                    valueHeightOutput = System.Convert.ToInt32(valueHeightAdjusted)
                    valueCutHorizontalOutput = System.Convert.ToInt32(valueCutHorizontalAdjusted)
                    valueCutVerticalOutput = System.Convert.ToInt32(valueCutVerticalAdjusted)
            End Select

            ' Update the fractions.
            '--------------------------------------------------------------------
            _fractionWidth.SetValues(numerator1, denominator1, valueLengthOutput)
            _fractionHeight.SetValues(numerator2, denominator2, valueHeightOutput)
            _fractionCutWidth.SetValues(numerator3, denominator3, valueCutHorizontalOutput)
            _fractionCutHeight.SetValues(numerator4, cutDenominator4, valueCutVerticalOutput)

        End Sub


        ''' <summary>
        ''' Only the four labels owned by the shape get the unit text; the labels returned by
        ''' AcquirePerimeter and AcquireArea are new objects and are not touched here.
        ''' </summary>
        Public Overrides Sub SetMeasurementUnit(ByVal measurementUnit As String)
            _fractionWidth.Unit.Text = measurementUnit
            _fractionHeight.Unit.Text = measurementUnit
            _fractionCutWidth.Unit.Text = measurementUnit
            _fractionCutHeight.Unit.Text = measurementUnit
        End Sub


        ''' <summary>
        ''' Acquires the value of the shape's perimeter, including units, by totaling all four sides.
        ''' </summary>
        ''' <returns>Fraction label consisting of the perimeter, including units.</returns>
        Public Overrides Function AcquirePerimeter() As XFractionLabel
            ' The numerator and denominator stay zero in the None and Decimals branches, so those
            ' results carry only the whole value.
            Dim realNumerator As Integer, realDenominator As Integer
            Dim realPerimeter As XFractionLabel
            Dim value As Decimal, valueWidth As Decimal, valueHeight As Decimal

            ' Capture values for the width and height.
            Select Case Me.FractionalValues
                ' The label text is converted implicitly to Decimal, so the result depends on the
                ' text SetValues last wrote into the labels.
                Case PerimeterAreaFractionalEnumeration.None, PerimeterAreaFractionalEnumeration.Decimals
                    valueWidth = _fractionWidth.CardinalNumber.Text
                    valueHeight = _fractionHeight.CardinalNumber.Text
                    ' Two heights plus two widths is also the full perimeter of the notched
                    ' outline, because the notch's two cut edges add back exactly what is removed
                    ' from the top and right edges; with width 10 and height 6 the perimeter is
                    ' 32.
                    value = _
                     valueHeight + _
                     valueWidth + _
                     valueHeight + valueWidth

                ' Each measurement is rebuilt as a Fraction from its label's numerator,
                ' denominator and whole part, in that argument order.
                Case PerimeterAreaFractionalEnumeration.Common
                    ' Capture the value for the width.
                    Dim valueWidthCardinal As Integer
                    Dim valueWidthNumerator As Integer
                    Dim valueWidthDenominator As Integer
                    Dim valueWidthFraction As Fractions.Fraction
                    valueWidthCardinal = _fractionWidth.CardinalNumber.Text
                    valueWidthNumerator = _fractionWidth.Numerator.Text
                    valueWidthDenominator = _fractionWidth.Denominator.Text
                    valueWidthFraction = New Fractions.Fraction(valueWidthNumerator, valueWidthDenominator, valueWidthCardinal)

                    ' Capture the value for the height.
                    Dim valueHeightCardinal As Integer
                    Dim valueHeightNumerator As Integer
                    Dim valueHeightDenominator As Integer
                    Dim valueHeightFraction As Fractions.Fraction
                    valueHeightCardinal = _fractionHeight.CardinalNumber.Text
                    valueHeightNumerator = _fractionHeight.Numerator.Text
                    valueHeightDenominator = _fractionHeight.Denominator.Text
                    valueHeightFraction = New Fractions.Fraction(valueHeightNumerator, valueHeightDenominator, valueHeightCardinal)

                    ' Perform the calculation:
                    ' p = h + w + h + w
                    Dim outputFraction As Fractions.Fraction
                    outputFraction = valueHeightFraction + valueWidthFraction + valueHeightFraction + valueWidthFraction
                    ' The sum is normalized before its numerator, denominator and whole part are
                    ' read, so the label receives the normalized form of the total.
                    outputFraction.Normalize(True)
                    realNumerator = outputFraction.Numerator
                    realDenominator = outputFraction.Denominator
                    value = outputFraction.CardinalNumber

            End Select

            ' Set the final output value.
            realPerimeter = New XFractionLabel
            realPerimeter.SetValues(realNumerator, realDenominator, value)

            Return realPerimeter
        End Function


        ''' <summary>
        ''' Acquires the value of the shape's area, including units.
        ''' </summary>
        ''' <returns>Fraction label consisting of the area, including units.</returns>
        Public Overrides Function AcquireArea() As XFractionLabel
            ' As in AcquirePerimeter, numerator and denominator stay zero outside the Common
            ' branch.
            Dim realNumerator As Integer, realDenominator As Integer
            Dim realArea As XFractionLabel
            Dim value As Decimal, valueWidth As Decimal, valueHeight As Decimal, _
             valueCutWidth As Decimal, valueCutHeight As Decimal
            Dim cardinal As Integer

            ' Capture values for the width and height.
            Select Case Me.FractionalValues
                Case PerimeterAreaFractionalEnumeration.None, PerimeterAreaFractionalEnumeration.Decimals
                    valueWidth = _fractionWidth.CardinalNumber.Text
                    valueHeight = _fractionHeight.CardinalNumber.Text
                    valueCutWidth = _fractionCutWidth.CardinalNumber.Text
                    valueCutHeight = _fractionCutHeight.CardinalNumber.Text
                    ' The area is the outer rectangle minus the notch; with a 10 by 6 outline and
                    ' a 4 by 2 notch this gives 60 - 8 = 52.
                    value = _
                     (valueWidth * valueHeight) - _
                     (valueCutWidth * valueCutHeight)

                Case PerimeterAreaFractionalEnumeration.Common
                    ' Capture the value for the width.
                    Dim numerator As Integer
                    Dim denominator As Integer
                    Dim valueWidthFraction As Fractions.Fraction
                    ' One set of locals is reused for all four measurements, so each Fraction must
                    ' be built before the next label is read.
                    cardinal = _fractionWidth.CardinalNumber.Text
                    numerator = _fractionWidth.Numerator.Text
                    denominator = _fractionWidth.Denominator.Text
                    valueWidthFraction = New Fractions.Fraction(numerator, denominator, cardinal)

                    ' Capture the value for the height.
                    Dim valueHeightFraction As Fractions.Fraction
                    cardinal = _fractionHeight.CardinalNumber.Text
                    numerator = _fractionHeight.Numerator.Text
                    denominator = _fractionHeight.Denominator.Text
                    valueHeightFraction = New Fractions.Fraction(numerator, denominator, cardinal)

                    ' Capture the value for the cut width.
                    Dim valueCutWidthFraction As Fractions.Fraction
                    cardinal = _fractionCutWidth.CardinalNumber.Text
                    numerator = _fractionCutWidth.Numerator.Text
                    denominator = _fractionCutWidth.Denominator.Text
                    valueCutWidthFraction = New Fractions.Fraction(numerator, denominator, cardinal)

                    ' Capture the value for the cut height.
                    Dim valueCutHeightFraction As Fractions.Fraction
                    cardinal = _fractionCutHeight.CardinalNumber.Text
                    numerator = _fractionCutHeight.Numerator.Text
                    denominator = _fractionCutHeight.Denominator.Text
                    valueCutHeightFraction = New Fractions.Fraction(numerator, denominator, cardinal)

                    ' Perform the calculation:
                    ' a = (wh) - (cwch)
                    Dim outputFractionCutProduct, outputFractionOuterProduct, outputFraction As Fractions.Fraction
                    ' Each product is normalized before the subtraction, and the difference is
                    ' normalized again before its parts are read.
                    outputFractionCutProduct = valueCutWidthFraction * valueCutHeightFraction
                    outputFractionCutProduct.Normalize(True)
                    outputFractionOuterProduct = valueWidthFraction * valueHeightFraction
                    outputFractionOuterProduct.Normalize(True)
                    outputFraction = outputFractionOuterProduct - outputFractionCutProduct
                    outputFraction.Normalize(True)
                    realNumerator = outputFraction.Numerator
                    realDenominator = outputFraction.Denominator
                    value = outputFraction.CardinalNumber

            End Select

            ' Set the final output value.
            realArea = New XFractionLabel
            realArea.SetValues(realNumerator, realDenominator, value)

            Return realArea
        End Function


        Public Overrides Sub RefreshStructureFormat( _
         ByVal font As Font, _
         ByVal reducedFont As Font, _
         ByVal color As Color, _
         ByVal keyColor As Color, _
         ByVal lineColor As Color)

            ' A missing font falls back to a regular 12-point worksheet font; reducedFont is
            ' passed on unchecked.
            If font Is Nothing Then
                font = FontUtilities.GetSafeWorksheetFont("Arial", 12, FontStyle.Regular)
            End If

            ' Assign class variables.
            Me.LineColor = lineColor
            Me.Color = color

            ' Set line colors.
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
        ''' The labels are measured first because the location methods center them using their
        ''' computed Width and Height.
        ''' </summary>
        Public Overrides Sub CalculateDimensions()

            ' Refresh the component.
            _fractionWidth.CalculateDimensions()
            _fractionHeight.CalculateDimensions()
            _fractionCutWidth.CalculateDimensions()
            _fractionCutHeight.CalculateDimensions()

            ' Perform calculations.
            Me.CalculateWidth()
            Me.CalculateHeight()

        End Sub

        ''' <summary>
        ''' The outer size equals the outline's width, so label positions do not add to the reported
        ''' bounds.
        ''' </summary>
        Private Sub CalculateWidth()
            OuterWidth = Width
        End Sub

        Private Sub CalculateHeight()
            OuterHeight = Height
        End Sub

        ''' <summary>
        ''' All x coordinates come from left, Width and _lengthTop; with left 20, Width 200 and
        ''' _lengthTop 150, the top edge spans 20 to 170, the vertical cut sits at 170, the
        ''' horizontal cut spans 170 to 220, and the right edge sits at 220.
        ''' </summary>
        Public Overrides Sub SetLocationLeft(ByVal left As Integer)
            Me.Left = left

            ' Set lines.
            _lineLeft.X1 = left
            _lineLeft.X2 = left
            _lineRight.X1 = left + Me.Width
            _lineRight.X2 = left + Me.Width
            _lineTop.X1 = left
            _lineTop.X2 = left + _lengthTop
            _lineBottom.X1 = left
            _lineBottom.X2 = left + Me.Width
            _lineCutVert.X1 = left + _lengthTop
            _lineCutVert.X2 = left + _lengthTop
            _lineCutHoriz.X1 = left + _lengthTop
            _lineCutHoriz.X2 = left + Me.Width

            ' Set fractions.
            _fractionHeight.SetHorizontalLeft(left)
            _fractionWidth.SetHorizontalLeft(left + (Me.Width \ 2) - (_fractionWidth.Width \ 2))
            _fractionCutHeight.SetHorizontalLeft(left + _lengthTop)
            _fractionCutWidth.SetHorizontalLeft(left + _lengthTop + (_lengthCutHorizontal \ 2) - (_fractionCutWidth.Width \ 2))

        End Sub


        ''' <summary>
        ''' The right edge starts at the notch depth rather than at top, because the notch removes
        ''' the upper part of that edge.
        ''' </summary>
        Public Overrides Sub SetLocationTop(ByVal top As Integer)
            Me.Top = top

            ' Set lines.
            _lineLeft.Y1 = top
            _lineLeft.Y2 = top + Me.Height
            _lineRight.Y1 = top + _lengthCutVertical
            _lineRight.Y2 = top + Me.Height
            _lineTop.Y1 = top
            _lineTop.Y2 = top
            _lineBottom.Y1 = top + Me.Height
            _lineBottom.Y2 = top + Me.Height
            _lineCutVert.Y1 = top
            _lineCutVert.Y2 = top + _lengthCutVertical
            _lineCutHoriz.Y1 = top + _lengthCutVertical
            _lineCutHoriz.Y2 = top + _lengthCutVertical

            ' Set fractions.
            _fractionHeight.SetLocationTop(top + (Me.Height \ 2) - (_fractionHeight.Height \ 2))
            _fractionWidth.SetLocationTop(top + Me.Height - _fractionWidth.Height)
            _fractionCutHeight.SetLocationTop(top + (_lengthCutVertical \ 2) - (_fractionCutHeight.Height \ 2))
            _fractionCutWidth.SetLocationTop(top + _lengthCutVertical)

        End Sub

        ''' <summary>
        ''' Shifts every part by the same offset instead of recomputing positions, so the layout set
        ''' by SetLocationLeft is kept as it is.
        ''' </summary>
        Public Overrides Sub AdjustLocationLeft(ByVal leftAdjustment As Integer)
            Me.Left += leftAdjustment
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

        ''' <summary>
        ''' Vertical counterpart of AdjustLocationLeft; every line and label moves by the same
        ''' offset.
        ''' </summary>
        Public Overrides Sub AdjustLocationTop(ByVal topAdjustment As Integer)
            Me.Top += topAdjustment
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
        ''' Only the text color changes; the lines keep the color set by RefreshStructureFormat.
        ''' </summary>
        Public Overrides Sub SetColor(ByVal color As Color)
            Me.Color = color
            _fractionHeight.SetColor(color)
            _fractionWidth.SetColor(color)
            _fractionCutHeight.SetColor(color)
            _fractionCutWidth.SetColor(color)
        End Sub


        ''' <summary>
        ''' This is the centralized drawing availability.
        ''' </summary>
        ''' <param name="graphics">Target graphics surface.</param>
        ''' <param name="offsetLeft">The X value which indicates the offset of the drawing area.</param>
        ''' <param name="offsetTop">The Y value which indicates the offset of the drawing area.</param>
        ''' <param name="zoom">The zoom ratio.</param>
        ''' <param name="myStringFormat">The string format to be used.</param>
        Public Overrides Sub Draw( _
         ByVal graphics As Graphics, _
         ByVal offsetLeft As Integer, _
         ByVal offsetTop As Integer, _
         ByVal zoom As Single, _
         ByVal myStringFormat As StringFormat, _
         ByVal drawKey As Boolean)

            ' Draw the lines.
            _lineLeft.Draw(graphics, offsetLeft, offsetTop, zoom)
            _lineRight.Draw(graphics, offsetLeft, offsetTop, zoom)
            _lineTop.Draw(graphics, offsetLeft, offsetTop, zoom)
            _lineBottom.Draw(graphics, offsetLeft, offsetTop, zoom)
            _lineCutVert.Draw(graphics, offsetLeft, offsetTop, zoom)
            _lineCutHoriz.Draw(graphics, offsetLeft, offsetTop, zoom)

            ' Draw the fraction labels.
            _fractionHeight.Draw(graphics, offsetLeft, offsetTop, zoom, myStringFormat, drawKey)
            _fractionWidth.Draw(graphics, offsetLeft, offsetTop, zoom, myStringFormat, drawKey)
            _fractionCutHeight.Draw(graphics, offsetLeft, offsetTop, zoom, myStringFormat, drawKey)
            _fractionCutWidth.Draw(graphics, offsetLeft, offsetTop, zoom, myStringFormat, drawKey)

        End Sub


        ''' <summary>
        ''' MemberwiseClone copies the integer lengths and shares the object fields, so each line
        ''' and label reference is then replaced with its own Clone. Without this, moving or
        ''' recoloring the copy would also change the original.
        ''' </summary>
        Public Overrides Function Clone() As Object

            ' Clone this class.
            Dim clonedShape As ShapeLA

            ' Clone the class using a member-by-member copy.
            clonedShape = Me.MemberwiseClone

            ' Clone the object variables.
            clonedShape._lineLeft = Me._lineLeft.Clone
            clonedShape._lineRight = Me._lineRight.Clone
            clonedShape._lineTop = Me._lineTop.Clone
            clonedShape._lineBottom = Me._lineBottom.Clone
            clonedShape._lineCutVert = Me._lineCutVert.Clone
            clonedShape._lineCutHoriz = Me._lineCutHoriz.Clone
            clonedShape._fractionHeight = Me._fractionHeight.Clone()
            clonedShape._fractionWidth = Me._fractionWidth.Clone()
            clonedShape._fractionCutHeight = Me._fractionCutHeight.Clone()
            clonedShape._fractionCutWidth = Me._fractionCutWidth.Clone()

            Return clonedShape

        End Function


    End Class

End Namespace
