' Builds and draws an equilateral triangle with its perimeter and area: three side lines, a dotted
' height line, three side-length labels and a height label. SetValues turns a
' PerimeterAreaValueSet into the displayed side and height values for the active fractional mode.
' It also stores the drawn height as √3/2 of the width. AcquirePerimeter and AcquireArea read
' those label values back, so SetValues must run first. Layout runs RefreshStructureFormat, then
' CalculateDimensions, then SetLocationLeft and SetLocationTop; the AdjustLocation methods later
' shift every part by one delta, and Draw renders it.
Imports ZallaLor.MathResourceStudio5.Components

Namespace Geometry

''' <summary>
''' Class for equilateral triangle classified as Shape.
''' </summary>
Public Class ShapeTriangleEquilateral
    Inherits Shape

#Region " -- Private variables ------------------------------------------------------------------------------------------- "

    ''' <summary>
    ''' The three side labels always receive identical values from SetValues; only their positions
    ''' differ. The height label shows √3/2 of the displayed side length.
    ''' </summary>
    Private _fractionSide1 As New XFractionLabel
    Private _fractionSide2 As New XFractionLabel
    Private _fractionSide3 As New XFractionLabel
    Private _fractionHeight As New XFractionLabel
    ''' <summary>
    ''' Line geometry is filled in by SetLocationLeft and SetLocationTop; until both run, the
    ''' coordinates are unset.
    ''' </summary>
    Private _lineSide1 As New XLine
    Private _lineSide2 As New XLine
    Private _lineSide3 As New XLine
    Private _lineHeight As New XLine
    ''' <summary>
    ''' Drawing-space height, √3/2 × Width, kept unrounded so that vertical positions are rounded
    ''' only once each; for Width 100 it is about 86.6025.
    ''' </summary>
    Private m_triangleHeight As Decimal 'To be computed from triangle's base
#End Region

#Region " -- Constructor -------------------------------------------------------------------------------------------------- "

    ''' <summary>
    ''' Constructor.
    ''' </summary>
    Public Sub New()
        Me.Name = "triangleEquilateral"
    End Sub

#End Region

#Region " -- Methods ------------------------------------------------------------------------------------------------------ "

    ''' <summary>
    ''' Set Shape object's values and structure values.
    ''' </summary>
    ''' <param name="valueSet">PerimeterAreaValueSet object to use to set values.</param>
    Public Overrides Sub SetValues(valueSet As PerimeterAreaValueSet)
        ' Guarding here means nothing on the shape is changed before the exception.
        If valueSet Is Nothing Then
            Throw New ArgumentNullException("valueSet")
        End If

        Me.Width = valueSet.ShapeWidth
        Me.Height = valueSet.ShapeHeight
        Me.FractionalValues = valueSet.FractionalValues

        Dim valuesAdjustment As Decimal = valueSet.ValuesAdjustment
        Dim numerator1 As Integer = valueSet.Numerator1
        Dim numerator2 As Integer = valueSet.Numerator2
        Dim denominator1 As Integer = valueSet.Denominator1
        Dim denominator2 As Integer = valueSet.Denominator2

        Dim valueDecimal As Decimal
        Dim decimalFraction As Fractions.Fraction
        Dim tempValue As Decimal
        Dim commonFraction As Fractions.Fraction
        Dim decimalCardinal As Decimal
        Dim commonCardinal As Decimal

        Dim adjustedFloat As Decimal
        Dim heightFraction As Decimal

        Dim widthFraction As Decimal = New Decimal(Width)
        heightFraction = New Decimal(Height)
        ' This drawn height depends only on Width; the labelled values below come from Width
        ' scaled by ValuesAdjustment, so the picture keeps equilateral proportions whatever the
        ' displayed numbers are.
        m_triangleHeight = New Decimal(Math.Sqrt(3.0) / 2.0 * Convert.ToDouble(widthFraction))

        Select Case Me.FractionalValues
            Case PerimeterAreaFractionalEnumeration.None
                ' Whole-number mode: side rounds to an integer and height to three decimals. For
                ' example, Width 100 and adjustment 0.1 give side 10 and height 8.660.
                adjustedFloat = widthFraction * valuesAdjustment
                adjustedFloat = Math.Round(adjustedFloat, 0)
                valueDecimal = New Decimal(Math.Sqrt(3.0) / 2.0 * Convert.ToDouble(adjustedFloat))
                valueDecimal = Math.Round(valueDecimal, 3)
                decimalCardinal = adjustedFloat
                commonCardinal = valueDecimal
            Case PerimeterAreaFractionalEnumeration.Decimals
                ' Same as the whole-number case but the side keeps one decimal. For example, Width
                ' 100 and adjustment 0.123 give side 12.3 and height 10.652.
                adjustedFloat = widthFraction * valuesAdjustment
                adjustedFloat = Math.Round(adjustedFloat, 1)
                valueDecimal = New Decimal(Math.Sqrt(3.0) / 2.0 * Convert.ToDouble(adjustedFloat))
                valueDecimal = Math.Round(valueDecimal, 3)
                decimalCardinal = adjustedFloat
                commonCardinal = valueDecimal
            Case PerimeterAreaFractionalEnumeration.Common
                ' Treats Width as the whole part of a mixed number with numerator1/denominator1 as
                ' its fraction. For example, Width 5 with 1/2 gives 5.5 before adjustment. Decimal
                ' division throws if denominator1 is zero.
                tempValue = (widthFraction * denominator1 + numerator1) / denominator1
                adjustedFloat = tempValue * valuesAdjustment
                commonFraction = New Fractions.Fraction(adjustedFloat)
                commonFraction.Normalize(True)
                ' A zero numerator or denominator means the value is whole. Using only the
                ' cardinal part avoids dividing by a zero denominator.
                If commonFraction.Denominator = 0 OrElse commonFraction.Numerator = 0 Then
                    tempValue = New Decimal(commonFraction.CardinalNumber)
                Else
                    ' Rebuilds the decimal value from the normalized mixed number, so the height
                    ' is computed from the same side value that the label will show.
                    tempValue = New Decimal(((commonFraction.CardinalNumber * commonFraction.Denominator) + commonFraction.Numerator) / commonFraction.Denominator)
                End If
                valueDecimal = New Decimal(Math.Sqrt(3.0) / 2.0 * Convert.ToDouble(tempValue))
                valueDecimal = Math.Round(valueDecimal, 3)
                ' The rounded height is turned back into a fraction so both labels use
                ' mixed-number form in this mode.
                decimalFraction = New Fractions.Fraction(valueDecimal)
                decimalFraction.Normalize(True)
                ' From here the valueSet numerators and denominators are replaced by the
                ' normalized ones. In the other modes the valueSet values pass through to the
                ' labels unchanged.
                decimalCardinal = New Decimal(commonFraction.CardinalNumber)
                numerator1 = commonFraction.Numerator
                denominator1 = commonFraction.Denominator
                commonCardinal = New Decimal(decimalFraction.CardinalNumber)
                numerator2 = decimalFraction.Numerator
                denominator2 = decimalFraction.Denominator
        End Select
        ' Overrides the ShapeHeight taken from the valueSet so outer size and the height line
        ' match the equilateral shape. Convert.ToInt32 rounds half to even, so 86.6025 becomes 87.
        Me.Height = Convert.ToInt32(m_triangleHeight)
        _fractionSide1.SetValues(numerator1, denominator1, decimalCardinal)
        _fractionSide2.SetValues(numerator1, denominator1, decimalCardinal)
        _fractionSide3.SetValues(numerator1, denominator1, decimalCardinal)
        ' The height label gets its own numerator, denominator and cardinal, separate from the
        ' side labels.
        _fractionHeight.SetValues(numerator2, denominator2, commonCardinal)
    End Sub

    ''' <summary>
    ''' Sets shape's unit of measurement display.
    ''' </summary>
    ''' <param name="measurementUnit">Unit of measurement to be used.</param>
    Public Overrides Sub SetMeasurementUnit(measurementUnit As String)
        _fractionSide1.Unit.Text = measurementUnit
        _fractionSide2.Unit.Text = measurementUnit
        _fractionSide3.Unit.Text = measurementUnit
        _fractionHeight.Unit.Text = measurementUnit
    End Sub

    ''' <summary>
    ''' Returns the perimeter of the triangle.
    ''' </summary>
    ''' <returns>XFractionLabel</returns>
    Public Overrides Function AcquirePerimeter() As XFractionLabel
        Dim denominator As Integer
        Dim numerator As Integer
        Dim perimeterFraction As XFractionLabel
        Dim side1 As Decimal
        Dim perimeter As Decimal
        Select Case Me.FractionalValues
            Case PerimeterAreaFractionalEnumeration.None, PerimeterAreaFractionalEnumeration.Decimals
                ' Parses the side label's displayed text, so the perimeter matches what the user
                ' sees; 12.3 gives 36.9. Numerator and denominator stay zero in these modes.
                side1 = CType(_fractionSide1.CardinalNumber.Text, Decimal)
                perimeter = side1 + side1 + side1
            Case PerimeterAreaFractionalEnumeration.Common
                ' In common mode the sum is done in fraction arithmetic so the result stays exact
                ' rather than going through a rounded decimal.
                Dim side1Fraction As New Fractions.Fraction(_fractionSide1)
                Dim perimeterSum As Fractions.Fraction = side1Fraction + side1Fraction + side1Fraction
                perimeterSum.Normalize(True)
                numerator = perimeterSum.Numerator
                denominator = perimeterSum.Denominator
                perimeter = New Decimal(perimeterSum.CardinalNumber)
        End Select
        ' A mode outside the three handled ones falls through with zero numerator, denominator and
        ' perimeter.
        perimeterFraction = New XFractionLabel
        perimeterFraction.SetValues(numerator, denominator, perimeter)
        Return perimeterFraction
    End Function

    ''' <summary>
    ''' Returns the area of the triangle.
    ''' </summary>
    ''' <returns>XFractionLabel</returns>
    Public Overrides Function AcquireArea() As XFractionLabel
        Dim denominator As Integer
        Dim numerator As Integer
        Dim commonCardinal As Decimal
        Dim areaFraction As XFractionLabel
        Select Case Me.FractionalValues
            Case PerimeterAreaFractionalEnumeration.None, PerimeterAreaFractionalEnumeration.Decimals
                ' Half of base times height, using the rounded displayed height rather than the
                ' exact one. For example, 10 × 8.660 × 0.5 = 43.3. The product passes through
                ' Double before being rounded to two places.
                commonCardinal = New Decimal(Convert.ToDouble(CType(_fractionSide1.CardinalNumber.Text, Decimal) * CType(_fractionHeight.CardinalNumber.Text, Decimal)) * 0.5)
                commonCardinal = Math.Round(commonCardinal, 2)
            Case PerimeterAreaFractionalEnumeration.Common
                Dim fractionSide1 As New Fractions.Fraction(_fractionSide1)
                Dim fractionHeight As New Fractions.Fraction(_fractionHeight)
                ' Half as a fraction, so the product of side, height and one half stays exact in
                ' common mode.
                Dim fraction0_5 As New Fractions.Fraction(1, 2, 0)
                Dim resultFraction As Fractions.Fraction = fractionSide1 * fractionHeight * fraction0_5
                resultFraction.Normalize(True)
                numerator = resultFraction.Numerator
                denominator = resultFraction.Denominator
                commonCardinal = New Decimal(resultFraction.CardinalNumber)
        End Select
        areaFraction = New XFractionLabel
        areaFraction.SetValues(numerator, denominator, commonCardinal)
        Return areaFraction
    End Function


    ''' <summary>
    ''' Re-calculate shape object's structure formating.
    ''' </summary>
    ''' <param name="font">The font of the text.</param>
    ''' <param name="reducedFont">The font of the reduced text.</param>
    ''' <param name="color">The color of the text.</param>
    ''' <param name="keyColor">The color of the key-related text.</param>
    ''' <param name="lineColor">The color of the line.</param>
    Public Overrides Sub RefreshStructureFormat(font As Font, reducedFont As Font, color As Color, keyColor As Color, lineColor As Color)
        ' Only the main font gets a fallback; reducedFont is passed to the labels as given.
        If (font Is Nothing) Then
            font = FontUtilities.GetSafeWorksheetFont("Arial", 12, FontStyle.Regular)
        End If

        Me.LineColor = lineColor
        Me.Color = color

        _lineSide1.Color = lineColor
        _lineSide2.Color = lineColor
        _lineSide3.Color = lineColor
        _lineHeight.Color = lineColor
        ' Dotted style keeps the height line visually distinct from the solid sides.
        _lineHeight.DashStyle = System.Drawing.Drawing2D.DashStyle.Dot
        _fractionSide1.Update(font, reducedFont, color, keyColor)
        _fractionSide2.Update(font, reducedFont, color, keyColor)
        _fractionSide3.Update(font, reducedFont, color, keyColor)
        _fractionHeight.Update(font, reducedFont, color, keyColor)
    End Sub

    ''' <summary>
    ''' Calculate shape object's internal dimensions.
    ''' </summary>
    Public Overrides Sub CalculateDimensions()
        ' Label sizes are measured here, and SetLocationLeft and SetLocationTop subtract the
        ' labels' Width and Height. So this should run before positioning.
        _fractionSide1.CalculateDimensions()
        _fractionSide2.CalculateDimensions()
        _fractionSide3.CalculateDimensions()
        _fractionHeight.CalculateDimensions()

        CalculateWidth()
        CalculateHeight()
    End Sub

    ''' <summary>
    ''' Calculate shape object's outer width.
    ''' </summary>
    Private Sub CalculateWidth()
        ' Outer bounds equal the triangle's own size; labels placed outside it do not enlarge
        ' them.
        Me.OuterWidth = Me.Width
    End Sub

    ''' <summary>
    ''' Calculate shape object's outer height.
    ''' </summary>
    Private Sub CalculateHeight()
        Me.OuterHeight = Me.Height
    End Sub

    ''' <summary>
    ''' Set shape object's location (left-most point).
    ''' </summary>
    ''' <param name="left">The location of the left-most point.</param>
    Public Overrides Sub SetLocationLeft(left As Integer)
        Me.Left = left
        _lineHeight.X1 = left + Me.Width \ 2
        _lineHeight.X2 = left + Me.Width \ 2
        _lineSide1.X1 = left
        _lineSide1.X2 = left + Me.Width
        _lineSide2.X1 = left
        _lineSide2.X2 = left + Me.Width \ 2
        _lineSide3.X1 = left + Me.Width \ 2
        _lineSide3.X2 = left + Me.Width
        Me._fractionHeight.SetHorizontalLeft(left + Me.Width \ 2)
        ' Places one label so its right edge ends at a quarter of the width, beside the left edge.
        ' Another label is centred near 30% of the width, and the third starts at three quarters,
        ' beside the right edge.
        Me._fractionSide1.SetHorizontalLeft(CInt(left + Me.Width * 0.25 - _fractionSide1.Width))
        Me._fractionSide2.SetHorizontalLeft(CInt(left + Me.Width * 0.3 - _fractionSide2.Width \ 2))
        Me._fractionSide3.SetHorizontalLeft(CInt(left + Me.Width * 0.75))
    End Sub

    ''' <summary>
    ''' Set shape object's location (top-most point).
    ''' </summary>
    ''' <param name="top">The location of the top-most point.</param>
    Public Overrides Sub SetLocationTop(top As Integer)
        Me.Top = top
        ' Base endpoints and the lower ends of both slanted edges lie at top plus the stored
        ' height. The apex is at top.
        _lineSide1.Y1 = CInt(top + m_triangleHeight)
        _lineSide1.Y2 = CInt(top + m_triangleHeight)
        _lineSide2.Y1 = CInt(top + m_triangleHeight)
        _lineSide2.Y2 = top
        _lineHeight.Y1 = top
        ' The height line uses the rounded integer Height, so its foot can differ by a fraction of
        ' a unit from the base drawn with the unrounded height.
        _lineHeight.Y2 = top + Me.Height
        _lineSide3.Y1 = top
        _lineSide3.Y2 = CInt(top + m_triangleHeight)
        ' The height label is centred vertically at 70% of Height. Two side labels are centred at
        ' 40% of the triangle height, and one sits with its bottom on the base.
        Me._fractionHeight.SetLocationTop(CInt(top + Me.Height * 0.7 - _fractionHeight.Height \ 2))
        Me._fractionSide1.SetLocationTop(CInt(top + m_triangleHeight * 0.4 - _fractionSide1.Height \ 2))
        Me._fractionSide2.SetLocationTop(CInt(top + m_triangleHeight - _fractionSide2.Height))
        Me._fractionSide3.SetLocationTop(CInt(top + m_triangleHeight * 0.4 - _fractionSide3.Height \ 2))
    End Sub

    ''' <summary>
    ''' Adjust shape object's left location point.
    ''' </summary>
    ''' <param name="leftAdjustment">The adjustment value.</param>
    Public Overrides Sub AdjustLocationLeft(leftAdjustment As Integer)
        ' Shifts every part by the same delta, so the layout from SetLocationLeft is kept without
        ' recomputing it. Any part left out here would drift from the others.
        Me.Left += leftAdjustment
        _lineSide1.AdjustLocationLeft(leftAdjustment)
        _lineSide2.AdjustLocationLeft(leftAdjustment)
        _lineSide3.AdjustLocationLeft(leftAdjustment)
        _lineHeight.AdjustLocationLeft(leftAdjustment)
        _fractionHeight.AdjustLocationLeft(leftAdjustment)
        _fractionSide1.AdjustLocationLeft(leftAdjustment)
        _fractionSide2.AdjustLocationLeft(leftAdjustment)
        _fractionSide3.AdjustLocationLeft(leftAdjustment)
    End Sub

    ''' <summary>
    ''' Adjust shape object's top location point.
    ''' </summary>
    ''' <param name="topAdjustment">The adjustment value.</param>
    Public Overrides Sub AdjustLocationTop(topAdjustment As Integer)
        Me.Top += topAdjustment
        _lineSide1.AdjustLocationTop(topAdjustment)
        _lineSide2.AdjustLocationTop(topAdjustment)
        _lineSide3.AdjustLocationTop(topAdjustment)
        _lineHeight.AdjustLocationTop(topAdjustment)
        _fractionHeight.AdjustLocationTop(topAdjustment)
        _fractionSide1.AdjustLocationTop(topAdjustment)
        _fractionSide2.AdjustLocationTop(topAdjustment)
        _fractionSide3.AdjustLocationTop(topAdjustment)
    End Sub

    ''' <summary>
    ''' Set shape object's text color.
    ''' </summary>
    ''' <param name="color">The color.</param>
    Public Overrides Sub SetColor(color As Color)
        ' Lines keep their line colour; only the text colour of the labels changes.
        Me.Color = color
        _fractionHeight.SetColor(color)
        _fractionSide1.SetColor(color)
        _fractionSide2.SetColor(color)
        _fractionSide3.SetColor(color)
    End Sub

    ''' <summary>
    ''' Draws the shape object.
    ''' </summary>
    ''' <param name="graphics">The System.Drawing.Graphics object.</param>
    ''' <param name="offsetLeft">The left offset location.</param>
    ''' <param name="offsetTop">The top offset location.</param>
    ''' <param name="zoom">The zoom value.</param>
    ''' <param name="myStringFormat">A System.Drawing.StringFormat object.</param>
    ''' <param name="drawKey">Specifies whether to draw or not the key-reated text.</param>
    Public Overrides Sub Draw(graphics As Graphics, offsetLeft As Integer, offsetTop As Integer, zoom As Single, myStringFormat As StringFormat, drawKey As Boolean)
        ' Lines are drawn before labels so label text paints over them.
        _lineSide1.Draw(graphics, offsetLeft, offsetTop, zoom)
        _lineSide2.Draw(graphics, offsetLeft, offsetTop, zoom)
        _lineSide3.Draw(graphics, offsetLeft, offsetTop, zoom)
        _fractionSide1.Draw(graphics, offsetLeft, offsetTop, zoom, myStringFormat, drawKey)
        _fractionSide2.Draw(graphics, offsetLeft, offsetTop, zoom, myStringFormat, drawKey)
        _fractionSide3.Draw(graphics, offsetLeft, offsetTop, zoom, myStringFormat, drawKey)
        ' Height line and label appear only when both flags are set. Perimeter tasks show sides
        ' alone.
        If (Me.IsAreaTask AndAlso Me.ShowHeightForArea) Then
            _lineHeight.Draw(graphics, offsetLeft, offsetTop, zoom)
            _fractionHeight.Draw(graphics, offsetLeft, offsetTop, zoom, myStringFormat, drawKey)
        End If
    End Sub

    ''' <summary>
    ''' Creates a deep copy of the Shape object.
    ''' </summary>
    ''' <returns></returns>
    Public Overrides Function Clone() As Object
        ' MemberwiseClone copies m_triangleHeight and the other values but shares the line and
        ' label objects. Each is replaced below with its own clone so that moving or restyling the
        ' copy leaves the original untouched.
        Dim clonedShape As ShapeTriangleEquilateral = DirectCast(Me.MemberwiseClone(), ShapeTriangleEquilateral)

        clonedShape._lineSide1 = DirectCast(_lineSide1.Clone(), XLine)
        clonedShape._lineSide2 = DirectCast(_lineSide2.Clone(), XLine)
        clonedShape._lineSide3 = DirectCast(_lineSide3.Clone(), XLine)
        clonedShape._lineHeight = DirectCast(_lineHeight.Clone(), XLine)

        clonedShape._fractionHeight = DirectCast(_fractionHeight.Clone(), XFractionLabel)
        clonedShape._fractionSide1 = DirectCast(_fractionSide1.Clone(), XFractionLabel)
        clonedShape._fractionSide2 = DirectCast(_fractionSide2.Clone(), XFractionLabel)
        clonedShape._fractionSide3 = DirectCast(_fractionSide3.Clone(), XFractionLabel)

        Return clonedShape
    End Function

#End Region

End Class

End Namespace
