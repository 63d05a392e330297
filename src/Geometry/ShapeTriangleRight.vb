' Models a right triangle with its right angle at the bottom-left corner and a length label beside
' each side. SetValues turns a value set into displayed side lengths: it computes the hypotenuse
' by Pythagoras and formats all three as whole numbers, decimals or common fractions, following
' the FractionalValues mode it stores. AcquirePerimeter and AcquireArea later read those labels
' back to build new answer labels. RefreshStructureFormat and CalculateDimensions prepare fonts,
' colors and label sizes. SetLocationLeft and SetLocationTop then place lines and labels from
' Left, Top, Width and Height, and the Adjust methods shift every part by a delta.
Imports ZallaLor.MathResourceStudio5.Components
Imports ZallaLor.MathResourceStudio5.Fractions

Namespace Geometry
Public Class ShapeTriangleRight
    Inherits Shape

    ''' <summary>
    ''' Side-length labels. SetValues fills them, and the perimeter and area methods read their
    ''' values back, so the answers are built from what is displayed.
    ''' </summary>
    Private _fractionBase As New XFractionLabel
    Private _fractionHeight As New XFractionLabel
    Private _fractionHypotenuse As New XFractionLabel

    ''' <summary>
    ''' The three lines forming the outline. SetLocationLeft and SetLocationTop give them absolute
    ''' end points inside the box set by Left, Top, Width and Height.
    ''' </summary>
    Private _lineBase As New XLine
    Private _lineSide As New XLine
    Private _lineHypotenuse As New XLine

    Sub New()
        Me.Name = "triangleRight"
    End Sub

    ''' <summary>
    ''' Stores the drawing size and mode, then derives the three displayed lengths, scaling each by
    ''' ValuesAdjustment before formatting. A null value set throws ArgumentNullException before any
    ''' state changes. If FractionalValues matches none of the three cases, the three values stay
    ''' zero and the labels receive the value set's numerators and denominators unchanged.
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

        ' One factor scales all three sides, so the triangle's proportions, and the Pythagorean
        ' relation, hold before any rounding.
        Dim valuesAdjustmentFactor As Decimal = valueSet.ValuesAdjustment

        ' In None and Decimals these pass to the labels untouched, while Common overwrites all six
        ' with the parts of the normalized fractions.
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
            ' decimals. Example: width 3, height 4 and factor 1 give sqrt(9 + 16) = 5, so the
            ' labels show 3, 4 and 5.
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

                ' Math.Round on a Decimal rounds halves to even, so a scaled 2.5 becomes 2 and 3.5
                ' becomes 4. The hypotenuse is rounded from the unrounded legs, so it can differ
                ' from the root of the displayed legs.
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

            ' Common mode treats each leg as a mixed number. Example: width 2 with n1 = 1 and d1 =
            ' 2 gives (2 × 2 + 1) / 2 = 2.5. A zero denominator makes the Double quotient infinite
            ' or NaN, and the CDec conversion below then fails with OverflowException.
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

                ' This mode does no rounding. The scaled Decimal values, including a hypotenuse
                ' that is not a whole number, go straight into Fraction, and the normalized parts
                ' replace the inputs, so the incoming n3 and d3 are never used here.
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

        ' Every mode ends here. The label's cardinal value is later parsed or rebuilt by
        ' AcquirePerimeter and AcquireArea, so the value set here is exactly what they total.
        Me._fractionBase.SetValues(n1, d1, valueBase)
        Me._fractionHeight.SetValues(n2, d2, valueHeight)
        Me._fractionHypotenuse.SetValues(n3, d3, valueHypontenuse)
    End Sub

    ''' <summary>
    ''' One unit text is shared by the three side labels. The labels returned by AcquirePerimeter
    ''' and AcquireArea are new objects and do not receive it.
    ''' </summary>
    Public Overrides Sub SetMeasurementUnit(measurementUnit As String)
        Me._fractionBase.Unit.Text = measurementUnit
        Me._fractionHeight.Unit.Text = measurementUnit
        Me._fractionHypotenuse.Unit.Text = measurementUnit
    End Sub

    ''' <summary>
    ''' Builds a new label holding base + height + hypotenuse from the side labels, so SetValues
    ''' must have run first. In None and Decimals the displayed text is parsed with CDec, which
    ''' follows the current culture, and the result keeps numerator and denominator 0; for example 3
    ''' + 4 + 5 = 12. An unmatched mode returns all zeros.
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

                ' Common mode adds exact fractions rebuilt from the labels and normalizes the sum,
                ' so the answer's numerator and denominator come from that total and not from the
                ' side inputs.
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
    ''' Area is half of base × height, and the hypotenuse label plays no part. Example: legs 3 and 4
    ''' give 3 × 4 × 0.5 = 6. In None and Decimals, the multiplication by 0.5 passes through Double
    ''' before CDec returns it to Decimal, and numerator and denominator stay 0.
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
                ' Multiplying by this half factor keeps the area an exact fraction instead of
                ' routing it through a Double.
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
    ''' A missing font falls back to 12-point regular Arial from FontUtilities, while reducedFont is
    ''' passed on as given. Lines take lineColor and labels take color and keyColor, so the outline
    ''' and the text are styled separately.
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
    ''' Measures the three labels, then sets the outer size to the triangle's own Width and Height,
    ''' so the labels never enlarge the outer box. SetLocationLeft and SetLocationTop read the
    ''' labels' Width and Height, so measuring before placing keeps those offsets in step with the
    ''' label sizes.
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
    ''' Places the right angle at the bottom-left: the side line is vertical at left, and the base
    ''' and hypotenuse span left to left + Width. The base label is centred using integer division;
    ''' for example, Width 101 and label width 30 give left + 50 − 15. The hypotenuse label starts
    ''' at the horizontal midpoint.
    ''' </summary>
    Public Overrides Sub SetLocationLeft(left As Integer)
        Me.Left = left

        Me._lineBase.X1 = left
        Me._lineBase.X2 = left + Me.Width

        Me._lineSide.X1 = left
        Me._lineSide.X2 = left

        Me._lineHypotenuse.X1 = left
        Me._lineHypotenuse.X2 = left + Me.Width

        Me._fractionHeight.SetHorizontalLeft(left)
        Me._fractionBase.SetHorizontalLeft(left + (Me.Width \ 2) - (Me._fractionBase.Width \ 2))
        Me._fractionHypotenuse.SetHorizontalLeft(left + (Me.Width \ 2))
    End Sub

    ''' <summary>
    ''' The hypotenuse runs from the top-left corner down to the bottom-right. The base label's
    ''' bottom edge meets the base line, and the hypotenuse label's bottom edge sits at mid-height,
    ''' above and right of the slope's midpoint. The height label starts halfway down, and CInt
    ''' rounds halves to even: top 10 and Height 25 give 22.5, which becomes 22.
    ''' </summary>
    Public Overrides Sub SetLocationTop(top As Integer)
        Me.Top = top

        Me._lineBase.Y1 = top + Me.Height
        Me._lineBase.Y2 = top + Me.Height

        Me._lineSide.Y1 = top
        Me._lineSide.Y2 = top + Me.Height

        Me._lineHypotenuse.Y1 = top
        Me._lineHypotenuse.Y2 = top + Me.Height

        Me._fractionHeight.SetLocationTop(CInt(top + (Me.Height * 0.5)))
        Me._fractionBase.SetLocationTop(top + Me.Height - Me._fractionBase.Height)
        Me._fractionHypotenuse.SetLocationTop(top + (Me.Height \ 2) - Me._fractionHypotenuse.Height)
    End Sub

    ''' <summary>
    ''' Adds the same delta to Left and to every line and label, keeping their layout. It does not
    ''' recompute anything from Width, so it assumes SetLocationLeft has already placed the parts.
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
    ''' Vertical counterpart of AdjustLocationLeft: the delta is added to Top and to each of the six
    ''' parts.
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
    ''' Recolors the shape and its labels only. Line colors set by RefreshStructureFormat stay as
    ''' they were.
    ''' </summary>
    Public Overrides Sub SetColor(color As Color)
        Me.Color = color
        Me._fractionHeight.SetColor(color)
        Me._fractionBase.SetColor(color)
        Me._fractionHypotenuse.SetColor(color)
    End Sub

    ''' <summary>
    ''' Lines are drawn before labels, so label text paints over any line it overlaps. Every part
    ''' receives the same offsets and zoom.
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
    ''' MemberwiseClone copies references, so each line and label is replaced with its own clone.
    ''' Without this, moving or recoloring the copy would also change the original.
    ''' </summary>
    Public Overrides Function Clone() As Object
        Dim clonedTriangle As ShapeTriangleRight = DirectCast(Me.MemberwiseClone(), ShapeTriangleRight)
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
