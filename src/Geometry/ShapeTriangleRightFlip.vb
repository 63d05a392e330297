' Models a right triangle mirrored so its right angle is at the bottom-right corner, with a length
' label beside each side. SetValues stores the size and the FractionalValues mode and turns the
' value set into displayed lengths, computing the hypotenuse by Pythagoras and formatting by mode.
' AcquirePerimeter and AcquireArea read those labels back into new answer labels. Drawing follows
' the order RefreshStructureFormat, CalculateDimensions, then SetLocationLeft and SetLocationTop.
' These last two compute the mirrored end points and label offsets, and the Adjust methods only
' shift what they placed.
Imports ZallaLor.MathResourceStudio5.Components
Imports ZallaLor.MathResourceStudio5.Fractions

Namespace Geometry
Public Class ShapeTriangleRightFlip
    Inherits Shape

    ''' <summary>
    ''' Side-length labels. SetValues fills them, and the perimeter and area methods read their
    ''' values back, so the answers are built from the displayed values.
    ''' </summary>
    Private _fractionBase As New XFractionLabel
    Private _fractionHeight As New XFractionLabel
    Private _fractionHypotenuse As New XFractionLabel

    ''' <summary>
    ''' The three outline lines. Their end points are absolute coordinates set by SetLocationLeft
    ''' and SetLocationTop.
    ''' </summary>
    Private _lineBase As New XLine
    Private _lineSide As New XLine
    Private _lineHypotenuse As New XLine

    Sub New()
        Me.Name = "triangleRightFlip"
    End Sub

    ''' <summary>
    ''' Stores the drawing size and mode, then derives the three displayed lengths, scaling each by
    ''' ValuesAdjustment. A null value set throws ArgumentNullException before any field changes. If
    ''' FractionalValues matches no case, the three values stay zero and the labels get the value
    ''' set's numerators and denominators unchanged.
    ''' </summary>
    Public Overrides Sub SetValues(valueSet As PerimeterAreaValueSet)
        If valueSet Is Nothing Then
            Throw New ArgumentNullException("valueSet")
        End If

        Me.Width = valueSet.ShapeWidth
        Me.Height = valueSet.ShapeHeight
        Me.FractionalValues = valueSet.FractionalValues

        Dim width As Double = Me.Width
        Dim height As Double = Me.Height

        ' One factor scales every side, so the proportions, and the Pythagorean relation, hold
        ' before rounding.
        Dim valuesAdjustmentFactor As Decimal = valueSet.ValuesAdjustment

        ' None and Decimals hand these to the labels untouched, while Common replaces all six with
        ' the parts of the normalized fractions.
        Dim n1 = valueSet.Numerator1
        Dim n2 = valueSet.Numerator2
        Dim n3 = valueSet.Numerator3
        Dim d1 = valueSet.Denominator1
        Dim d2 = valueSet.Denominator2
        Dim d3 = valueSet.Denominator3

        Dim valueBase As Decimal
        Dim valueHeight As Decimal
        Dim valueHypontenuse As Decimal

        Select Case FractionalValues

            ' Whole-number mode: base and height round to integers and the hypotenuse to two
            ' decimals. Example: width 6, height 8 and factor 1 give sqrt(36 + 64) = 10.
            Case PerimeterAreaFractionalEnumeration.None
                Dim rawBase As Double = width
                Dim rawHeight As Double = height

                ' Math.Pow(rawX, 2) raises X to the second power
                Dim xSquared = Math.Pow(rawBase, 2)
                Dim ySquared = Math.Pow(rawHeight, 2)

                Dim hypotenuseSquared = xSquared + ySquared

                Dim rawHypontenuse = Math.Sqrt(hypotenuseSquared)

                valueBase = CDec(rawBase * valuesAdjustmentFactor)
                valueHeight = CDec(rawHeight * valuesAdjustmentFactor)
                valueHypontenuse = CDec(rawHypontenuse * valuesAdjustmentFactor)

                ' Math.Round on a Decimal rounds halves to even, so 2.5 becomes 2 and 3.5 becomes
                ' 4. The hypotenuse is rounded from the exact legs, so it may not match the root
                ' of the displayed legs.
                valueBase = Math.Round(valueBase, 0)
                valueHeight = Math.Round(valueHeight, 0)
                valueHypontenuse = Math.Round(valueHypontenuse, 2)

            ' Decimal mode keeps one decimal place on the legs and two on the hypotenuse. Example:
            ' width 3, height 5 and factor 1 give sqrt(34) ≈ 5.8309, shown as 5.83.
            Case PerimeterAreaFractionalEnumeration.Decimals

                Dim rawBase As Double = width
                Dim rawHeight As Double = height

                ' Math.Pow(rawX, 2) raises X to the second power
                Dim xSquared = Math.Pow(rawBase, 2)
                Dim ySquared = Math.Pow(rawHeight, 2)

                Dim hypotenuseSquared = xSquared + ySquared

                Dim rawHypontenuse = Math.Sqrt(hypotenuseSquared)

                valueBase = CDec(rawBase * valuesAdjustmentFactor)
                valueHeight = CDec(rawHeight * valuesAdjustmentFactor)
                valueHypontenuse = CDec(rawHypontenuse * valuesAdjustmentFactor)

                valueBase = Math.Round(valueBase, 1)
                valueHeight = Math.Round(valueHeight, 1)
                valueHypontenuse = Math.Round(valueHypontenuse, 2)

            ' Each leg becomes a mixed number. Example: width 2 with n2 = 3 and d2 = 4 as height
            ' inputs gives (2 × 4 + 3) / 4 = 2.75. A zero denominator yields an infinite or NaN
            ' Double, which the CDec conversion below rejects with OverflowException.
            Case PerimeterAreaFractionalEnumeration.Common

                ' each side measures its whole units plus numerator / denominator
                Dim rawBase As Double = ((width * d1) + n1) / d1
                Dim rawHeight As Double = ((height * d2) + n2) / d2

                ' Math.Pow(rawX, 2) raises X to the second power
                Dim xSquared = Math.Pow(rawBase, 2)
                Dim ySquared = Math.Pow(rawHeight, 2)

                Dim hypotenuseSquared = xSquared + ySquared

                Dim rawHypontenuse = Math.Sqrt(hypotenuseSquared)

                valueBase = CDec(rawBase * valuesAdjustmentFactor)
                valueHeight = CDec(rawHeight * valuesAdjustmentFactor)
                valueHypontenuse = CDec(rawHypontenuse * valuesAdjustmentFactor)

                ' No rounding here. The scaled values, including a hypotenuse that is not a whole
                ' number, go straight into Fraction, and the normalized parts overwrite the
                ' inputs, so the incoming n3 and d3 are ignored in this mode.
                Dim fractionBase As New Fraction(valueBase)
                fractionBase.Normalize(True)

                Dim fractionHeight As New Fraction(valueHeight)
                fractionHeight.Normalize(True)

                Dim fractionHypotenuse As New Fraction(valueHypontenuse)
                fractionHypotenuse.Normalize(True)

                valueBase = CDec(fractionBase.CardinalNumber)
                n1 = fractionBase.Numerator
                d1 = fractionBase.Denominator

                valueHeight = CDec(fractionHeight.CardinalNumber)
                n2 = fractionHeight.Numerator
                d2 = fractionHeight.Denominator

                valueHypontenuse = CDec(fractionHypotenuse.CardinalNumber)
                n3 = fractionHypotenuse.Numerator
                d3 = fractionHypotenuse.Denominator

        End Select

        ' The cardinal value stored here is what AcquirePerimeter and AcquireArea later parse or
        ' rebuild, so display and answers stay consistent.
        Me._fractionBase.SetValues(n1, d1, valueBase)
        Me._fractionHeight.SetValues(n2, d2, valueHeight)
        Me._fractionHypotenuse.SetValues(n3, d3, valueHypontenuse)
    End Sub

    ''' <summary>
    ''' One unit text serves all three side labels. The answer labels created by AcquirePerimeter
    ''' and AcquireArea do not get it.
    ''' </summary>
    Public Overrides Sub SetMeasurementUnit(measurementUnit As String)
        Me._fractionBase.Unit.Text = measurementUnit
        Me._fractionHeight.Unit.Text = measurementUnit
        Me._fractionHypotenuse.Unit.Text = measurementUnit
    End Sub

    ''' <summary>
    ''' Returns a new label holding base + height + hypotenuse, read from the side labels, so
    ''' SetValues must come first. In None and Decimals the label text is parsed by CDec using the
    ''' current culture, and numerator and denominator remain 0; for example 6 + 8 + 10 = 24. An
    ''' unmatched mode yields zeros.
    ''' </summary>
    Public Overrides Function AcquirePerimeter() As XFractionLabel

        Dim valueBase As Decimal
        Dim valueHeight, valueHypotenuse As Decimal
        Dim numeratorTotal As Integer, denominatorTotal As Integer
        Dim valueDecimal As Decimal

        Select Case FractionalValues
            Case PerimeterAreaFractionalEnumeration.None, PerimeterAreaFractionalEnumeration.Decimals

                valueBase = CDec(Me._fractionBase.CardinalNumber.Text)
                valueHeight = CDec(Me._fractionHeight.CardinalNumber.Text)
                valueHypotenuse = CDec(Me._fractionHypotenuse.CardinalNumber.Text)

                valueDecimal = valueBase + valueHeight + valueHypotenuse

            Case PerimeterAreaFractionalEnumeration.Common

                ' Common mode adds exact fractions rebuilt from the labels and normalizes the sum.
                ' The answer's numerator and denominator therefore come from the total.
                Dim fractionBase As New Fraction(Me._fractionBase)
                Dim fractionHeight As New Fraction(Me._fractionHeight)
                Dim fractionHypotenuse As New Fraction(Me._fractionHypotenuse)

                Dim total As Fraction = fractionBase + fractionHeight + fractionHypotenuse
                total.Normalize(True)

                numeratorTotal = total.Numerator
                denominatorTotal = total.Denominator
                valueDecimal = total.CardinalNumber
        End Select

        Dim fraction As New XFractionLabel()
        fraction.SetValues(numeratorTotal, denominatorTotal, valueDecimal)
        Return fraction
    End Function

    ''' <summary>
    ''' Area is half of base × height, and the hypotenuse is not involved. Example: legs 6 and 8
    ''' give 6 × 8 × 0.5 = 24. In None and Decimals, the product times 0.5 passes through Double
    ''' before CDec converts it back, and numerator and denominator stay 0.
    ''' </summary>
    Public Overrides Function AcquireArea() As XFractionLabel
        Dim numeratorTotal As Integer, denominatorTotal As Integer
        Dim valueDecimal As Decimal

        Select Case FractionalValues
            Case PerimeterAreaFractionalEnumeration.None, PerimeterAreaFractionalEnumeration.Decimals

                valueDecimal = CDec(Me._fractionBase.CardinalNumber.Text) * CDec(Me._fractionHeight.CardinalNumber.Text)
                valueDecimal = CDec(valueDecimal * 0.5)

            Case PerimeterAreaFractionalEnumeration.Common

                Dim fractionBase As New Fraction(Me._fractionBase)
                Dim fractionHeight As New Fraction(Me._fractionHeight)
                ' Multiplying by this half factor keeps the area an exact fraction rather than
                ' passing through a Double.
                Dim factionHalf As New Fraction(1, 2, 0)

                Dim total As Fraction = fractionBase * fractionHeight * factionHalf
                total.Normalize(True)

                numeratorTotal = total.Numerator
                denominatorTotal = total.Denominator
                valueDecimal = total.CardinalNumber
        End Select

        Dim fraction As New XFractionLabel()
        fraction.SetValues(numeratorTotal, denominatorTotal, valueDecimal)
        Return fraction
    End Function

    ''' <summary>
    ''' A missing font falls back to 12-point regular Arial from FontUtilities, and reducedFont is
    ''' forwarded unchecked. Lines receive lineColor while labels receive color and keyColor, so
    ''' outline and text differ.
    ''' </summary>
    Public Overrides Sub RefreshStructureFormat(font As Font, reducedFont As Font, color As Color, keyColor As Color, lineColor As Color)

        If font Is Nothing Then
            font = FontUtilities.GetSafeWorksheetFont("Arial", 12.0F, FontStyle.Regular)
        End If

        Me.LineColor = lineColor

        Me.Color = color
        Me._lineBase.Color = lineColor
        Me._lineSide.Color = lineColor
        Me._lineHypotenuse.Color = lineColor

        Me._fractionBase.Update(font, reducedFont, color, keyColor)
        Me._fractionHeight.Update(font, reducedFont, color, keyColor)
        Me._fractionHypotenuse.Update(font, reducedFont, color, keyColor)
    End Sub

    ''' <summary>
    ''' Measures the labels first, then sets the outer size to Width and Height only, so the labels
    ''' do not grow the outer box. The positioning methods read the labels' Width and Height, so
    ''' measuring before placing keeps those offsets consistent.
    ''' </summary>
    Public Overrides Sub CalculateDimensions()

        Me._fractionBase.CalculateDimensions()
        Me._fractionHeight.CalculateDimensions()
        Me._fractionHypotenuse.CalculateDimensions()

        Me.CalculateWidth()
        Me.CalculateHeight()
    End Sub

    Private Sub CalculateWidth()
        Me.OuterWidth = Me.Width
    End Sub

    Private Sub CalculateHeight()
        Me.OuterHeight = Me.Height

    End Sub

    ''' <summary>
    ''' Places the right angle at the bottom-right: the side line is vertical at left + Width. The
    ''' height label's right edge is aligned with that side. The base label is centred with integer
    ''' division, so Width 101 and label width 30 give left + 50 − 15. The hypotenuse label's right
    ''' edge sits at the horizontal midpoint.
    ''' </summary>
    Public Overrides Sub SetLocationLeft(left As Integer)
        Me.Left = left

        Me._lineBase.X1 = left
        Me._lineBase.X2 = left + Me.Width

        Me._lineSide.X1 = left + Me.Width
        Me._lineSide.X2 = left + Me.Width

        Me._lineHypotenuse.X1 = left
        Me._lineHypotenuse.X2 = left + Me.Width

        Me._fractionHeight.SetHorizontalLeft(left + Me.Width - Me._fractionHeight.Width)
        Me._fractionBase.SetHorizontalLeft(left + (Me.Width \ 2) - (Me._fractionBase.Width \ 2))
        Me._fractionHypotenuse.SetHorizontalLeft(left + (Me.Width \ 2) - Me._fractionHypotenuse.Width)
    End Sub

    ''' <summary>
    ''' The hypotenuse rises from the bottom-left corner to the top-right. Its label's bottom edge
    ''' is at mid-height, so, with the right edge at mid-width, it sits above and left of the
    ''' slope's midpoint, outside the triangle. The height label starts halfway down, and CInt
    ''' rounds halves to even: top 10 and Height 25 give 22.5, which becomes 22.
    ''' </summary>
    Public Overrides Sub SetLocationTop(top As Integer)
        Me.Top = top

        Me._lineBase.Y1 = top + Me.Height
        Me._lineBase.Y2 = top + Me.Height

        Me._lineSide.Y1 = top
        Me._lineSide.Y2 = top + Me.Height

        Me._lineHypotenuse.Y1 = top + Me.Height
        Me._lineHypotenuse.Y2 = top

        Me._fractionHeight.SetLocationTop(CInt(top + (Me.Height * 0.5)))
        Me._fractionBase.SetLocationTop(top + Me.Height - Me._fractionBase.Height)
        Me._fractionHypotenuse.SetLocationTop(top + (Me.Height \ 2) - Me._fractionHypotenuse.Height)
    End Sub

    ''' <summary>
    ''' Adds one delta to Left and to every part, preserving the layout computed by SetLocationLeft
    ''' without recomputing it.
    ''' </summary>
    Public Overrides Sub AdjustLocationLeft(leftAdjustment As Integer)
        Me.Left = Me.Left + leftAdjustment

        Me._lineBase.AdjustLocationLeft(leftAdjustment)
        Me._lineSide.AdjustLocationLeft(leftAdjustment)
        Me._lineHypotenuse.AdjustLocationLeft(leftAdjustment)

        Me._fractionHeight.AdjustLocationLeft(leftAdjustment)
        Me._fractionBase.AdjustLocationLeft(leftAdjustment)
        Me._fractionHypotenuse.AdjustLocationLeft(leftAdjustment)
    End Sub

    ''' <summary>
    ''' Vertical counterpart of AdjustLocationLeft: Top and all six parts move by the same amount.
    ''' </summary>
    Public Overrides Sub AdjustLocationTop(topAdjustment As Integer)
        Me.Top = Me.Top + topAdjustment

        Me._lineBase.AdjustLocationTop(topAdjustment)
        Me._lineSide.AdjustLocationTop(topAdjustment)
        Me._lineHypotenuse.AdjustLocationTop(topAdjustment)

        Me._fractionHeight.AdjustLocationTop(topAdjustment)
        Me._fractionBase.AdjustLocationTop(topAdjustment)
        Me._fractionHypotenuse.AdjustLocationTop(topAdjustment)
    End Sub

    ''' <summary>
    ''' Changes the shape and label colors only. The lines keep the lineColor set by
    ''' RefreshStructureFormat.
    ''' </summary>
    Public Overrides Sub SetColor(color As Color)
        Me.Color = color
        Me._fractionHeight.SetColor(color)
        Me._fractionBase.SetColor(color)
        Me._fractionHypotenuse.SetColor(color)
    End Sub

    ''' <summary>
    ''' Lines are drawn first so labels paint over them, and all parts share the same offsets and
    ''' zoom.
    ''' </summary>
    Public Overrides Sub Draw(graphics As Graphics, offsetLeft As Integer, offsetTop As Integer, zoom As Single, myStringFormat As StringFormat, drawKey As Boolean)

        Me._lineBase.Draw(graphics, offsetLeft, offsetTop, zoom)
        Me._lineSide.Draw(graphics, offsetLeft, offsetTop, zoom)
        Me._lineHypotenuse.Draw(graphics, offsetLeft, offsetTop, zoom)

        Me._fractionHeight.Draw(graphics, offsetLeft, offsetTop, zoom, myStringFormat, drawKey)
        Me._fractionBase.Draw(graphics, offsetLeft, offsetTop, zoom, myStringFormat, drawKey)
        Me._fractionHypotenuse.Draw(graphics, offsetLeft, offsetTop, zoom, myStringFormat, drawKey)
    End Sub

    ''' <summary>
    ''' MemberwiseClone shares references, so each line and label is cloned separately. Otherwise,
    ''' repositioning or recoloring the copy would also alter the original.
    ''' </summary>
    Public Overrides Function Clone() As Object
        Dim clonedTriangle As ShapeTriangleRightFlip = DirectCast(Me.MemberwiseClone(), ShapeTriangleRightFlip)
        clonedTriangle._lineBase = DirectCast(_lineBase.Clone(), XLine)
        clonedTriangle._lineSide = DirectCast(_lineSide.Clone(), XLine)
        clonedTriangle._lineHypotenuse = DirectCast(_lineHypotenuse.Clone(), XLine)

        clonedTriangle._fractionHeight = DirectCast(_fractionHeight.Clone(), XFractionLabel)
        clonedTriangle._fractionBase = DirectCast(_fractionBase.Clone(), XFractionLabel)
        clonedTriangle._fractionHypotenuse = DirectCast(_fractionHypotenuse.Clone(), XFractionLabel)
        Return clonedTriangle
    End Function
End Class
End Namespace
