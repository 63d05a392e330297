' Builds a trapezoid with random proportions for perimeter and area tasks, with a value label on
' each base, on each slanted side and on a dotted height line. SetValues picks the two slant runs
' and the orientation at random. It then works out the side, base and height values in the chosen
' number style and loads them into the five labels. AcquirePerimeter and AcquireArea later read
' those labels back to build an answer label. SetValues must run before placement, and
' SetLocationLeft before SetLocationTop, because the vertical placement of the base labels
' compares line X coordinates set by SetLocationLeft.
Imports ZallaLor.MathResourceStudio5.Components
Imports ZallaLor.MathResourceStudio5.Fractions

Namespace Geometry

    Public Class ShapeTrapezoid
        Inherits Shape

        ''' <summary>
        ''' One label per measured edge plus one for the height. Base 1 is the full-width edge and
        ''' base 2 the inset one in both orientations, since base 1's value comes from Width and
        ''' base 2's from Width minus both slant runs.
        ''' </summary>
        Private m_fractionBase1 As New XFractionLabel
        Private m_fractionBase2 As New XFractionLabel
        Private m_fractionHeight As New XFractionLabel
        Private m_fractionSide1 As New XFractionLabel
        Private m_fractionSide2 As New XFractionLabel

        ''' <summary>
        ''' Edge lines in drawing coordinates. Their X values come from SetLocationLeft and their Y
        ''' values from SetLocationTop.
        ''' </summary>
        Private m_lineBase As New XLine
        Private m_lineTop As New XLine
        Private m_lineHeight As New XLine
        Private m_lineSide1 As New XLine
        Private m_lineSide2 As New XLine

        ''' <summary>
        ''' Horizontal run, in pixels, of the left and right slanted sides. Each is drawn from [10%,
        ''' 45%) of Width, so for Width 400 each lies in 40 to 179, and the inset base is at least
        ''' 400 - 2*179 = 42.
        ''' </summary>
        Private m_hypotenuseBase1 As Integer
        Private m_hypotenuseBase2 As Integer
        ''' <summary>
        ''' 0 puts the full-width base at the bottom and 1 puts it at the top. It is chosen at
        ''' random at the end of SetValues and read by SetLocationLeft.
        ''' </summary>
        Private m_flipPosition As Integer ' 0=left, 1=right

        ''' <summary>
        ''' Shared by every instance, so slant runs and orientation vary from shape to shape and
        ''' from call to call.
        ''' </summary>
        Private Shared m_random As New Random()

        Public Sub New()
            Name = "trapezoid"
        End Sub

        Public Overrides Sub SetValues(valueSet As PerimeterAreaValueSet)
            If valueSet Is Nothing Then Throw New ArgumentNullException("valueSet")
            Width = valueSet.ShapeWidth
            Height = valueSet.ShapeHeight
            ' Reserves 50 pixels of the given height, which SetLocationTop splits as 25 above and
            ' 25 below the figure.
            ShapeHeight = Height - 50
            FractionalValues = valueSet.FractionalValues

            Dim lengthBase1, lengthBase2, lengthSide1, height1, height2 As Double
            Dim decimalBase1, decimalBase2, decimalThickness As Decimal
            Dim xNumerator1, xNumerator2, xNumerator3, xNumerator4 As Integer
            Dim xDenominator1, xDenominator2, xDenominator3, xDenominator4 As Integer
            Dim fNumerator1 As Integer
            Dim fDenominator1 As Integer
            Dim fNumerator2 As Integer
            Dim fDenominator2 As Integer
            Dim xShapeSide1, xShapeSide2 As Decimal
            Dim hypotenuseSide As Double

            ' set values
            Dim valuesAdjustment As Decimal = valueSet.ValuesAdjustment
            ' These are read before the Select. In the None and Decimals branches they pass
            ' unchanged to the base and height labels, while the side labels get fNumerator and
            ' fDenominator at their default of 0.
            xNumerator1 = valueSet.Numerator1
            xNumerator2 = valueSet.Numerator2
            xNumerator3 = valueSet.Numerator3
            xNumerator4 = valueSet.Numerator4
            xDenominator1 = valueSet.Denominator1
            xDenominator2 = valueSet.Denominator2
            xDenominator3 = valueSet.Denominator3
            xDenominator4 = valueSet.Denominator4

            ' Random.Next excludes its upper bound. Both runs are drawn again on every SetValues
            ' call, so repeated calls change the shape.
            m_hypotenuseBase1 = m_random.[Next](CInt(Width * 0.1), CInt(Width * 0.45))
            m_hypotenuseBase2 = m_random.[Next](CInt(Width * 0.1), CInt(Width * 0.45))
            lengthBase1 = Width
            ' Example: Width 400 with runs 100 and 60 gives base 1 = 400 and base 2 = 240, and
            ' Height 250 gives ShapeHeight = lengthSide1 = 200.
            lengthBase2 = Width - m_hypotenuseBase1 - m_hypotenuseBase2
            lengthSide1 = ShapeHeight

            Dim decimalBase1Roundy, decimalBase2Roundy, decimalThicknessRoundy, decimalSide1Roundy, decimalSide2Roundy As Decimal
            Dim rawFraction As Fraction
            Dim fractionBase1, fractionBase2, fractionThickness, fractionHypotenuse1, fractionHypotenuse2 As Double

            ' set the fractions
            Select Case FractionalValues
                Case PerimeterAreaFractionalEnumeration.None

                    ' Each slanted side is the hypotenuse of its run and the height. sqrt(100^2 +
                    ' 200^2) ≈ 223.607, and with ValuesAdjustment 0.1 it becomes 22.3607.
                    height1 = Math.Pow(m_hypotenuseBase1, 2)
                    height2 = Math.Pow(lengthSide1, 2)
                    hypotenuseSide = Math.Sqrt(height1 + height2)
                    xShapeSide1 = CDec(hypotenuseSide * valuesAdjustment)

                    height1 = Math.Pow(m_hypotenuseBase2, 2)
                    height2 = Math.Pow(lengthSide1, 2)
                    hypotenuseSide = Math.Sqrt(height1 + height2)
                    xShapeSide2 = CDec(hypotenuseSide * valuesAdjustment)

                    decimalBase1 = CDec(lengthBase1 * valuesAdjustment)
                    decimalBase2 = CDec(lengthBase2 * valuesAdjustment)
                    decimalThickness = CDec(lengthSide1 * valuesAdjustment)

                    ' In whole-number mode the sides keep two decimals while the bases and height
                    ' are rounded to integers: 22.36, 40, 24 and 20 in the example. Decimal
                    ' Math.Round uses banker's rounding, so 12.5 becomes 12.
                    decimalSide1Roundy = Math.Round(xShapeSide1, 2)
                    decimalSide2Roundy = Math.Round(xShapeSide2, 2)
                    decimalBase1Roundy = Math.Round(decimalBase1, 0)
                    decimalBase2Roundy = Math.Round(decimalBase2, 0)
                    decimalThicknessRoundy = Math.Round(decimalThickness, 0)

                ' Same geometry as None; only the rounding differs, with bases and height kept to
                ' one decimal place.
                Case PerimeterAreaFractionalEnumeration.Decimals

                    height1 = Math.Pow(m_hypotenuseBase1, 2)
                    height2 = Math.Pow(lengthSide1, 2)
                    hypotenuseSide = Math.Sqrt(height1 + height2)
                    xShapeSide1 = CDec(hypotenuseSide * valuesAdjustment)

                    height1 = Math.Pow(m_hypotenuseBase2, 2)
                    height2 = Math.Pow(lengthSide1, 2)
                    hypotenuseSide = Math.Sqrt(height1 + height2)
                    xShapeSide2 = CDec(hypotenuseSide * valuesAdjustment)

                    decimalBase1 = CDec(lengthBase1 * valuesAdjustment)
                    decimalBase2 = CDec(lengthBase2 * valuesAdjustment)
                    decimalThickness = CDec(lengthSide1 * valuesAdjustment)

                    decimalSide1Roundy = Math.Round(xShapeSide1, 2)
                    decimalSide2Roundy = Math.Round(xShapeSide2, 2)
                    decimalBase1Roundy = Math.Round(decimalBase1, 1)
                    decimalBase2Roundy = Math.Round(decimalBase2, 1)
                    decimalThicknessRoundy = Math.Round(decimalThickness, 1)

                Case PerimeterAreaFractionalEnumeration.Common

                    ' Each plain length is extended by the value set's Numerator/Denominator pair,
                    ' for example 200 + 1/4 = 200.25.
                    fractionBase1 = (lengthBase1 * xDenominator1 + xNumerator1) / xDenominator1
                    fractionBase2 = (lengthBase2 * xDenominator2 + xNumerator2) / xDenominator2
                    fractionThickness = (lengthSide1 * xDenominator3 + xNumerator3) / xDenominator3

                    ' Both slant runs take the same fourth fraction. A zero Denominator3 or
                    ' Denominator4 makes hypotenuseSide infinite or NaN, and CDec then throws
                    ' OverflowException.
                    fractionHypotenuse1 = (m_hypotenuseBase1 * xDenominator4 + xNumerator4) / xDenominator4
                    fractionHypotenuse2 = (m_hypotenuseBase2 * xDenominator4 + xNumerator4) / xDenominator4
                    height1 = Math.Pow(fractionHypotenuse1, 2)
                    height2 = Math.Pow(fractionThickness, 2)
                    hypotenuseSide = Math.Sqrt(height1 + height2)
                    xShapeSide1 = CDec(hypotenuseSide * valuesAdjustment)
                    height1 = Math.Pow(fractionHypotenuse2, 2)
                    height2 = Math.Pow(fractionThickness, 2)
                    hypotenuseSide = Math.Sqrt(height1 + height2)
                    xShapeSide2 = CDec(hypotenuseSide * valuesAdjustment)

                    ' Bases and height are scaled from the plain pixel lengths, not from the
                    ' fraction-extended ones above, so only the side values carry the value set's
                    ' fractions.
                    decimalBase1 = CDec(lengthBase1 * valuesAdjustment)
                    decimalBase2 = CDec(lengthBase2 * valuesAdjustment)
                    decimalThickness = CDec(lengthSide1 * valuesAdjustment)

                    ' Each scaled decimal goes through Fraction and Normalize(True) into a whole
                    ' part plus numerator and denominator. These parts overwrite the value set's
                    ' numerators and denominators before the labels are loaded.
                    rawFraction = New Fraction(decimalBase1)
                    rawFraction.Normalize(True)
                    decimalBase1Roundy = rawFraction.CardinalNumber
                    xNumerator1 = rawFraction.Numerator
                    xDenominator1 = rawFraction.Denominator

                    rawFraction = New Fraction(decimalBase2)
                    rawFraction.Normalize(True)
                    decimalBase2Roundy = rawFraction.CardinalNumber
                    xNumerator2 = rawFraction.Numerator
                    xDenominator2 = rawFraction.Denominator

                    rawFraction = New Fraction(decimalThickness)
                    rawFraction.Normalize(True)
                    decimalThicknessRoundy = rawFraction.CardinalNumber
                    xNumerator3 = rawFraction.Numerator
                    xDenominator3 = rawFraction.Denominator

                    rawFraction = New Fraction(xShapeSide1)
                    rawFraction.Normalize(True)
                    decimalSide1Roundy = rawFraction.CardinalNumber
                    fNumerator1 = rawFraction.Numerator
                    fDenominator1 = rawFraction.Denominator

                    rawFraction = New Fraction(xShapeSide2)
                    rawFraction.Normalize(True)
                    decimalSide2Roundy = rawFraction.CardinalNumber
                    fNumerator2 = rawFraction.Numerator
                    fDenominator2 = rawFraction.Denominator

            End Select
            ' All five labels are loaded after the Select, so each branch only has to leave its
            ' cardinal, numerator and denominator variables set. The height label is loaded even
            ' when Draw hides it, because AcquireArea reads it.
            m_fractionBase1.SetValues(xNumerator1, xDenominator1, decimalBase1Roundy)
            m_fractionBase2.SetValues(xNumerator2, xDenominator2, decimalBase2Roundy)
            m_fractionHeight.SetValues(xNumerator3, xDenominator3, decimalThicknessRoundy)
            m_fractionSide1.SetValues(fNumerator1, fDenominator1, decimalSide1Roundy)
            m_fractionSide2.SetValues(fNumerator2, fDenominator2, decimalSide2Roundy)

            ' Orientation is picked after the values and does not affect them. Run 1 stays on the
            ' left and run 2 on the right in both orientations.
            Select Case m_random.[Next](2)
                Case 0 ' left
                    m_flipPosition = 0
                Case 1 ' right
                    m_flipPosition = 1
            End Select
        End Sub

        ''' <summary>
        ''' The same unit text goes on every label, including the height label.
        ''' </summary>
        Public Overrides Sub SetMeasurementUnit(measurementUnit As String)
            m_fractionBase1.Unit.Text = measurementUnit
            m_fractionBase2.Unit.Text = measurementUnit
            m_fractionHeight.Unit.Text = measurementUnit
            m_fractionSide1.Unit.Text = measurementUnit
            m_fractionSide2.Unit.Text = measurementUnit
        End Sub

        ''' <summary>represents Perimeter</summary>
        Public Overrides Function AcquirePerimeter() As XFractionLabel
            ' Perimeter is the two bases plus the two slanted sides; the height label plays no
            ' part.
            Dim xNumerator As Integer
            Dim xDenominator As Integer
            Dim xShapeSum As Decimal
            Dim rawFraction As Fraction
            Dim fractionLabel As XFractionLabel
            Dim fractionBase1, fractionBase2, fractionSide1, fractionSide2 As Fraction

            Select Case FractionalValues
                Case PerimeterAreaFractionalEnumeration.None, PerimeterAreaFractionalEnumeration.Decimals
                    ' In None and Decimals modes the sum is built from the labels' displayed text,
                    ' and numerator and denominator stay 0. With run 2 = 60 the right side is
                    ' sqrt(3600 + 40000) * 0.1 ≈ 20.88, so the total is 40 + 24 + 22.36 + 20.88 =
                    ' 107.24.
                    Dim xValue1 As Decimal = CDec(m_fractionBase1.CardinalNumber.Text)
                    Dim xValue2 As Decimal = CDec(m_fractionBase2.CardinalNumber.Text)
                    Dim xValue3 As Decimal = CDec(m_fractionSide1.CardinalNumber.Text)
                    Dim xValue4 As Decimal = CDec(m_fractionSide2.CardinalNumber.Text)
                    xShapeSum = xValue1 + xValue2 + xValue3 + xValue4
                Case PerimeterAreaFractionalEnumeration.Common
                    ' convert the pieces into fractions
                    fractionBase1 = New Fraction(m_fractionBase1)
                    fractionBase2 = New Fraction(m_fractionBase2)
                    fractionSide1 = New Fraction(m_fractionSide1)
                    fractionSide2 = New Fraction(m_fractionSide2)
                    ' add them up
                    rawFraction = fractionBase1 + fractionBase2 + fractionSide1 + fractionSide2
                    rawFraction.Normalize(True)

                    xNumerator = rawFraction.Numerator
                    xDenominator = rawFraction.Denominator
                    xShapeSum = rawFraction.CardinalNumber
            End Select

            ' A new label is returned on each call, separate from the shape's own labels.
            fractionLabel = New XFractionLabel
            fractionLabel.SetValues(xNumerator, xDenominator, xShapeSum)
            Return fractionLabel
        End Function

        ''' <summary>represents Area</summary>
        Public Overrides Function AcquireArea() As XFractionLabel
            ' Area is the mean of the two bases times the height, taken from the label values.
            Dim xNumerator As Integer
            Dim xDenominator As Integer
            Dim xShapeArea, bSum, bAverage As Decimal
            Dim bAverageFraction, hFraction, aFraction As Fraction
            Dim fractionLabel As XFractionLabel
            ' The Common branch multiplies the summed bases by xFour, where the decimal branches
            ' divide the sum by 2.
            Dim xFour As New Fraction(1, 2, 0)

            Select Case(FractionalValues)
                Case(PerimeterAreaFractionalEnumeration.None)
                    ' With the example labels: (40 + 24) / 2 = 32, then 32 * 20 = 640.
                    bSum = CDec(m_fractionBase1.CardinalNumber.Text) + CDec(m_fractionBase2.CardinalNumber.Text)
                    bAverage = bSum / 2
                    ' CInt rounds to the nearest integer, with halves going to the even neighbour,
                    ' and the result is stored back as a Decimal.
                    xShapeArea = CInt(CDec(m_fractionHeight.CardinalNumber.Text) * bAverage)
                Case(PerimeterAreaFractionalEnumeration.Decimals)
                    bSum = CDec(m_fractionBase1.CardinalNumber.Text) + CDec(m_fractionBase2.CardinalNumber.Text)
                    bAverage = bSum / 2
                    Dim xvalue As Decimal = CDec(m_fractionHeight.CardinalNumber.Text) * bAverage
                    ' Decimals mode keeps two places, again with banker's rounding on Decimal.
                    xShapeArea = Math.Round(xvalue, 2)
                Case(PerimeterAreaFractionalEnumeration.Common)
                    ' This variable holds the sum of the two bases; scaling by xFour happens in
                    ' the product two lines below.
                    bAverageFraction = New Fraction(m_fractionBase1) + New Fraction(m_fractionBase2)
                    hFraction = New Fraction(m_fractionHeight)
                    aFraction = hFraction * (bAverageFraction * xFour)
                    ' Normalize(True) splits the exact product into the whole part and remaining
                    ' fraction that the answer label shows.
                    aFraction.Normalize(True)
                    xNumerator = aFraction.Numerator
                    xDenominator = aFraction.Denominator
                    xShapeArea = aFraction.CardinalNumber
            End Select

            fractionLabel = New XFractionLabel
            fractionLabel.SetValues(xNumerator, xDenominator, xShapeArea)
            Return fractionLabel
        End Function

        Public Overrides Sub RefreshStructureFormat(font As Font, reducedFont As Font, color As Color, keyColor As Color, lineColor As Color)
            ' Only font gets a default when it is Nothing; reducedFont and the colours reach the
            ' labels as given.
            If font Is Nothing Then
                ' set default
                font = FontUtilities.GetSafeWorksheetFont("Arial", 12F, FontStyle.Regular)
            End If
            Me.LineColor = lineColor
            Me.Color = color

            ' new line
            m_lineTop.Color = lineColor
            m_lineBase.Color = lineColor
            m_lineHeight.Color = lineColor
            ' Dotted so the height reads as a measurement, not as one of the four edges.
            m_lineHeight.DashStyle = Drawing2D.DashStyle.Dot
            m_lineSide1.Color = lineColor
            m_lineSide2.Color = lineColor

            m_fractionBase1.Update(font, reducedFont, color, keyColor)
            m_fractionBase2.Update(font, reducedFont, color, keyColor)
            m_fractionHeight.Update(font, reducedFont, color, keyColor)
            m_fractionSide1.Update(font, reducedFont, color, keyColor)
            m_fractionSide2.Update(font, reducedFont, color, keyColor)
        End Sub

        ''' <summary>
        ''' The labels are measured here, and the location methods later subtract their Width and
        ''' Height when placing them.
        ''' </summary>
        Public Overrides Sub CalculateDimensions()
            m_fractionBase1.CalculateDimensions()
            m_fractionBase2.CalculateDimensions()
            m_fractionHeight.CalculateDimensions()
            m_fractionSide1.CalculateDimensions()
            m_fractionSide2.CalculateDimensions()

            ' The outer box is the Width and Height set in SetValues, whatever the label sizes
            ' measured above.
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
        ''' Must run before SetLocationTop, which chooses the label rows from the X ends of the base
        ''' and top lines set here.
        ''' </summary>
        Public Overrides Sub SetLocationLeft(left As Integer)
            MyBase.Left = left

            Select Case m_flipPosition
                Case 0 ' left
                    SetLocationLeftFlip1(left)
                Case 1 ' right
                    SetLocationLeftFlip2(left)
            End Select
        End Sub

        ''' <summary>
        ''' Full-width base at the bottom, with the top line inset by each slant run. With left 0,
        ''' Width 400 and runs 100 and 60, the top runs from 100 to 340.
        ''' </summary>
        Private Sub SetLocationLeftFlip1(left As Integer)
            m_lineTop.X1 = left + m_hypotenuseBase1
            m_lineTop.X2 = left + Width - m_hypotenuseBase2
            m_lineBase.X1 = left
            m_lineBase.X2 = left + Width
            ' The height line drops straight down from the top-left corner, and its label starts
            ' at the line, to its right.
            m_lineHeight.X1 = left + m_hypotenuseBase1
            m_lineHeight.X2 = left + m_hypotenuseBase1
            m_lineSide1.X1 = left
            m_lineSide1.X2 = left + m_hypotenuseBase1
            m_lineSide2.X1 = left + Width - m_hypotenuseBase2
            m_lineSide2.X2 = left + Width

            m_fractionHeight.SetHorizontalLeft(left + m_hypotenuseBase1)
            ' Base 1's label is centred on the full width (200 minus half its width in the
            ' example), and base 2's label on the inset edge (100 + 240\2 = 220 minus half).
            m_fractionBase1.SetHorizontalLeft(left + Width \ 2 - m_fractionBase1.Width \ 2)
            m_fractionBase2.SetHorizontalLeft(left + m_hypotenuseBase1 + (Width - m_hypotenuseBase1 - m_hypotenuseBase2) \ 2 - m_fractionBase2.Width \ 2)
            ' Side labels sit at the horizontal midpoint of each slant: side 1's label ends at
            ' left + run1\2 and side 2's starts at right - run2\2.
            m_fractionSide1.SetHorizontalLeft(left + m_hypotenuseBase1 \ 2 - m_fractionSide1.Width)
            m_fractionSide2.SetHorizontalLeft(left + Width - m_hypotenuseBase2 \ 2)
        End Sub

        ''' <summary>
        ''' Full-width edge at the top and inset edge at the bottom. The slanted sides run from the
        ''' inset bottom corners up to the outer top corners, with each run on the same side as in
        ''' Flip1.
        ''' </summary>
        Private Sub SetLocationLeftFlip2(left As Integer)
            m_lineTop.X1 = left
            m_lineTop.X2 = left + Width
            m_lineBase.X1 = left + m_hypotenuseBase1
            m_lineBase.X2 = left + Width - m_hypotenuseBase2
            ' The height line rises from the right end of the inset bottom edge, and its label
            ' ends at the line, to its left.
            m_lineHeight.X1 = left + Width - m_hypotenuseBase2
            m_lineHeight.X2 = left + Width - m_hypotenuseBase2
            m_lineSide1.X1 = left + m_hypotenuseBase1
            m_lineSide1.X2 = left
            m_lineSide2.X1 = left + Width
            m_lineSide2.X2 = left + Width - m_hypotenuseBase2

            m_fractionHeight.SetHorizontalLeft(left + Width - m_hypotenuseBase2 - m_fractionHeight.Width)
            ' Apart from the height label, label X positions match Flip1; SetLocationTop decides
            ' which base label goes above and which below.
            m_fractionBase1.SetHorizontalLeft(left + Width \ 2 - m_fractionBase1.Width \ 2)
            m_fractionBase2.SetHorizontalLeft(left + m_hypotenuseBase1 + (Width - m_hypotenuseBase1 - m_hypotenuseBase2) \ 2 - m_fractionBase2.Width \ 2)
            m_fractionSide1.SetHorizontalLeft(left + m_hypotenuseBase1 \ 2 - m_fractionSide1.Width)
            m_fractionSide2.SetHorizontalLeft(left + Width - m_hypotenuseBase2 \ 2)
        End Sub

        Public Overrides Sub SetLocationTop(top As Integer)
            MyBase.Top = top
            ' Skips the 25-pixel top margin that SetValues reserved.
            top += 25

            ' lineTop and lineBase keep the same Y rows in both orientations, since orientation
            ' lives only in the X values.
            m_lineTop.Y1 = top
            m_lineTop.Y2 = top
            m_lineBase.Y1 = top + ShapeHeight
            m_lineBase.Y2 = top + ShapeHeight
            m_lineHeight.Y1 = top
            m_lineHeight.Y2 = top + ShapeHeight
            m_lineSide1.Y1 = top + ShapeHeight
            m_lineSide1.Y2 = top
            m_lineSide2.Y1 = top
            m_lineSide2.Y2 = top + ShapeHeight

            m_fractionHeight.SetLocationTop(top + ShapeHeight \ 2 - m_fractionHeight.Height \ 2)
            ' True only in the left orientation (base X2 = left + Width, top X2 = left + Width -
            ' run2). So base 1's label always sits on the full-width edge: below the bottom line
            ' here, above the top line otherwise.
            If m_lineBase.X2 > m_lineTop.X2 Then
                m_fractionBase1.SetLocationTop(top + ShapeHeight)
                m_fractionBase2.SetLocationTop(top - m_fractionBase2.Height)
                ' Side labels end at mid-height in this orientation and start there in the other.
                m_fractionSide1.SetLocationTop(top + ShapeHeight \ 2 - m_fractionSide1.Height)
                m_fractionSide2.SetLocationTop(top + ShapeHeight \ 2 - m_fractionSide2.Height)
            Else
                m_fractionBase1.SetLocationTop(top - m_fractionBase1.Height)
                m_fractionBase2.SetLocationTop(top + ShapeHeight)
                m_fractionSide1.SetLocationTop(top + ShapeHeight \ 2)
                m_fractionSide2.SetLocationTop(top + ShapeHeight \ 2)
            End If
        End Sub

        ''' <summary>
        ''' Shifts the stored position and every line and label by the same delta without redoing
        ''' the layout, so the placement from SetLocationLeft and SetLocationTop keeps its shape.
        ''' </summary>
        Public Overrides Sub AdjustLocationLeft(leftAdjustment As Integer)
            MyBase.Left += leftAdjustment

            m_lineTop.AdjustLocationLeft(leftAdjustment)
            m_lineBase.AdjustLocationLeft(leftAdjustment)
            m_lineHeight.AdjustLocationLeft(leftAdjustment)
            m_lineSide1.AdjustLocationLeft(leftAdjustment)
            m_lineSide2.AdjustLocationLeft(leftAdjustment)

            m_fractionHeight.AdjustLocationLeft(leftAdjustment)
            m_fractionBase1.AdjustLocationLeft(leftAdjustment)
            m_fractionBase2.AdjustLocationLeft(leftAdjustment)
            m_fractionSide1.AdjustLocationLeft(leftAdjustment)
            m_fractionSide2.AdjustLocationLeft(leftAdjustment)
        End Sub

        ''' <summary>
        ''' Vertical counterpart of AdjustLocationLeft, applied to the same five lines and five
        ''' labels.
        ''' </summary>
        Public Overrides Sub AdjustLocationTop(topAdjustment As Integer)
            MyBase.Top += topAdjustment

            m_lineTop.AdjustLocationTop(topAdjustment)
            m_lineBase.AdjustLocationTop(topAdjustment)
            m_lineHeight.AdjustLocationTop(topAdjustment)
            m_lineSide1.AdjustLocationTop(topAdjustment)
            m_lineSide2.AdjustLocationTop(topAdjustment)

            m_fractionHeight.AdjustLocationTop(topAdjustment)
            m_fractionBase1.AdjustLocationTop(topAdjustment)
            m_fractionBase2.AdjustLocationTop(topAdjustment)
            m_fractionSide1.AdjustLocationTop(topAdjustment)
            m_fractionSide2.AdjustLocationTop(topAdjustment)
        End Sub

        ''' <summary>
        ''' Recolours the labels only; the lines keep the colour from RefreshStructureFormat.
        ''' </summary>
        Public Overrides Sub SetColor(color As Color)
            MyBase.Color = color
            m_fractionHeight.SetColor(color)
            m_fractionBase1.SetColor(color)
            m_fractionBase2.SetColor(color)
            m_fractionSide1.SetColor(color)
            m_fractionSide2.SetColor(color)
        End Sub

        ''' <summary>
        ''' The four edges and their labels draw in every mode, while the height line and its label
        ''' appear only under the condition below.
        ''' </summary>
        Public Overrides Sub Draw(graphics As Graphics, offsetLeft As Integer, offsetTop As Integer, zoom As Single, myStringFormat As StringFormat, drawKey As Boolean)
            m_lineTop.Draw(graphics, offsetLeft, offsetTop, zoom)
            m_lineBase.Draw(graphics, offsetLeft, offsetTop, zoom)
            m_lineSide1.Draw(graphics, offsetLeft, offsetTop, zoom)
            m_lineSide2.Draw(graphics, offsetLeft, offsetTop, zoom)
            m_fractionBase1.Draw(graphics, offsetLeft, offsetTop, zoom, myStringFormat, drawKey)
            m_fractionBase2.Draw(graphics, offsetLeft, offsetTop, zoom, myStringFormat, drawKey)
            m_fractionSide1.Draw(graphics, offsetLeft, offsetTop, zoom, myStringFormat, drawKey)
            m_fractionSide2.Draw(graphics, offsetLeft, offsetTop, zoom, myStringFormat, drawKey)
            If IsAreaTask AndAlso ShowHeightForArea Then
                m_lineHeight.Draw(graphics, offsetLeft, offsetTop, zoom)
                m_fractionHeight.Draw(graphics, offsetLeft, offsetTop, zoom, myStringFormat, drawKey)
            End If
        End Sub

        ''' <summary>
        ''' MemberwiseClone carries over the slant runs, flip choice and measurements. Each line and
        ''' label reference is then replaced with the result of its own Clone call, so the copy does
        ''' not hold the original's instances. m_random is Shared, so copies use the same generator.
        ''' </summary>
        Public Overrides Function Clone() As Object
            Dim copy As ShapeTrapezoid = CType(MemberwiseClone(), ShapeTrapezoid)
            copy.m_lineTop = CType(m_lineTop.Clone(), XLine)
            copy.m_lineBase = CType(m_lineBase.Clone(), XLine)
            copy.m_lineHeight = CType(m_lineHeight.Clone(), XLine)
            copy.m_lineSide1 = CType(m_lineSide1.Clone(), XLine)
            copy.m_lineSide2 = CType(m_lineSide2.Clone(), XLine)
            copy.m_fractionHeight = CType(m_fractionHeight.Clone(), XFractionLabel)
            copy.m_fractionBase1 = CType(m_fractionBase1.Clone(), XFractionLabel)
            copy.m_fractionBase2 = CType(m_fractionBase2.Clone(), XFractionLabel)
            copy.m_fractionSide1 = CType(m_fractionSide1.Clone(), XFractionLabel)
            copy.m_fractionSide2 = CType(m_fractionSide2.Clone(), XFractionLabel)
            Return copy
        End Function

    End Class

End Namespace
