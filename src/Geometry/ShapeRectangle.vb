Option Strict On
Option Explicit On

Imports ZallaLor.MathResourceStudio5.Components
Imports ZallaLor.MathResourceStudio5.Fractions


Namespace Geometry
    ''' <summary>
    ''' Axis-aligned rectangle with a width label along the bottom and a height label along the
    ''' right, both inside the outline.
    ''' </summary>
    Public Class ShapeRectangle
        Inherits Shape

#Region "Fields"

        ''' <summary>
        ''' Width label, placed centred along the bottom edge. SetValues writes the side's whole
        ''' part, numerator and denominator into it, and AcquirePerimeter and AcquireArea read that
        ''' value back from its text rather than from Width.
        ''' </summary>
        Private _fractionWidth As New XFractionLabel
        ''' <summary>
        ''' Height label, placed against the right edge and centred vertically; it plays the same
        ''' role as the width label for the height side.
        ''' </summary>
        Private _fractionHeight As New XFractionLabel

#End Region

#Region "Instantiation"

        Public Sub New()
            MyBase.New()
            Name = "rectangle"
        End Sub

        ''' <summary>
        ''' Call this before AcquirePerimeter or AcquireArea, because they parse the label texts
        ''' written here. The FractionalValues stored here also decides which branch they take.
        ''' </summary>
        Public Overrides Sub SetValues(ByVal valueSet As PerimeterAreaValueSet)
            If (valueSet Is Nothing) Then
                Throw New ArgumentNullException("valueSet")
            End If

            ' Width and Height are pixel sizes. They are used as they are for the outline and
            ' layout, and scaled by the adjustment to get the label values.
            Width = valueSet.ShapeWidth
            Height = valueSet.ShapeHeight
            FractionalValues = valueSet.FractionalValues

            Dim decimalValuesAdjustment As Decimal = valueSet.ValuesAdjustment

            ' The first pair goes to the width label and the second pair to the height label. They
            ' are passed through in every mode, not only Common.
            Dim numerator1 As Integer = valueSet.Numerator1
            Dim numerator2 As Integer = valueSet.Numerator2
            Dim denominator1 As Integer = valueSet.Denominator1
            Dim denominator2 As Integer = valueSet.Denominator2

            ' Pixel size times the value adjustment. Example: 120 x 80 at 0.05 gives 6 x 4.
            Dim cardinalWidth As Decimal = Width * decimalValuesAdjustment
            Dim cardinalHeight As Decimal = Height * decimalValuesAdjustment

            ' Both stay zero if FractionalValues matches none of the three cases, and both labels
            ' then receive a whole part of zero.
            Dim decimalLabel1 As Decimal = 0
            Dim decimalLabel2 As Decimal = 0
            ' With Width 130 at 0.05 the product is 6.5. None and Common show 6, and Decimals
            ' shows 6.5. In Common, a numerator1 of 1 and denominator1 of 2 then reach the width
            ' label as 1, 2 and 6.
            Select Case FractionalValues
                Case PerimeterAreaFractionalEnumeration.None
                    ' Convert.ToInt32 on Decimal rounds halves to even, so 2.5 becomes 2 and 3.5
                    ' becomes 4.
                    decimalLabel1 = Convert.ToInt32(cardinalWidth)
                    decimalLabel2 = Convert.ToInt32(cardinalHeight)
                Case PerimeterAreaFractionalEnumeration.Decimals
                    ' Decimals keep the full product without rounding.
                    decimalLabel1 = cardinalWidth
                    decimalLabel2 = cardinalHeight
                Case PerimeterAreaFractionalEnumeration.Common
                    ' Common shows the rounded whole part plus the value set's numerator and
                    ' denominator unchanged.
                    decimalLabel1 = Convert.ToInt32(cardinalWidth)
                    decimalLabel2 = Convert.ToInt32(cardinalHeight)
            End Select

            '' SET VALUES
            _fractionWidth.SetValues(numerator1, denominator1, decimalLabel1)
            ' The order is numerator, denominator, then whole part, which matches the arguments
            ' that AcquirePerimeter and AcquireArea pass when they build their result labels.
            _fractionHeight.SetValues(numerator2, denominator2, decimalLabel2)
        End Sub

#End Region

#Region "Methods"

        ''' <summary>
        ''' Both side labels share the unit text. The labels returned by AcquirePerimeter and
        ''' AcquireArea are new instances and get no unit from this method.
        ''' </summary>
        Public Overrides Sub SetMeasurementUnit(ByVal measurementUnit As String)
            _fractionWidth.Unit.Text = measurementUnit
            _fractionHeight.Unit.Text = measurementUnit
        End Sub

        ''' <summary>
        ''' The perimeter is width + height + width + height, read from the label texts. For
        ''' example, labels of 6 and 4 give 20. In Common mode, 6 1/2 and 4 1/4 add up to 21 1/2 in
        ''' value.
        ''' </summary>
        Public Overrides Function AcquirePerimeter() As XFractionLabel
            Dim cardinalNumber As Decimal = 0
            Dim numerator As Integer
            Dim denominator As Integer

            ' None and Decimals compute the same sum; the mode only changed how SetValues rounded
            ' the labels. In those branches numerator and denominator keep their default of 0,
            ' which the result label receives as its fraction parts.
            Select Case FractionalValues
                Case PerimeterAreaFractionalEnumeration.None
                    ' CDec parses the text with the current culture, so the label text must be a
                    ' number in that culture's format.
                    cardinalNumber = CDec(_fractionWidth.CardinalNumber.Text) + CDec(_fractionHeight.CardinalNumber.Text) + CDec(_fractionWidth.CardinalNumber.Text) + CDec(_fractionHeight.CardinalNumber.Text)
                Case PerimeterAreaFractionalEnumeration.Decimals
                    cardinalNumber = CDec(_fractionWidth.CardinalNumber.Text) + CDec(_fractionHeight.CardinalNumber.Text) + CDec(_fractionWidth.CardinalNumber.Text) + CDec(_fractionHeight.CardinalNumber.Text)
                Case PerimeterAreaFractionalEnumeration.Common
                    Dim cardinalNumberAsInteger As Integer
                    Dim fractionNumeratorAsInteger As Integer
                    Dim fractionDenominatornAsInteger As Integer

                    ' Rebuilds each side as whole part plus fraction from the label text, so the
                    ' numerator and denominator texts must parse as integers.
                    cardinalNumberAsInteger = CInt(_fractionWidth.CardinalNumber.Text)
                    fractionNumeratorAsInteger = CInt(_fractionWidth.Numerator.Text)
                    fractionDenominatornAsInteger = CInt(_fractionWidth.Denominator.Text)
                    Dim fractionWidth As Fraction = New Fraction(fractionNumeratorAsInteger, fractionDenominatornAsInteger, cardinalNumberAsInteger)

                    cardinalNumberAsInteger = CInt(_fractionHeight.CardinalNumber.Text)
                    fractionNumeratorAsInteger = CInt(_fractionHeight.Numerator.Text)
                    fractionDenominatornAsInteger = CInt(_fractionHeight.Denominator.Text)
                    Dim fractionHeight As Fraction = New Fraction(fractionNumeratorAsInteger, fractionDenominatornAsInteger, cardinalNumberAsInteger)

                    ' The Fraction operators combine whole part and fraction together, so the
                    ' width and height each count twice, as the sides of a rectangle require.
                    Dim perimeterFraction As Fraction = fractionWidth + fractionHeight + fractionWidth + fractionHeight
                    perimeterFraction.Normalize(True)

                    ' The two variables take each other's values here and are passed crossed again
                    ' to SetValues, so the label receives the fraction's numerator then its
                    ' denominator.
                    denominator = perimeterFraction.Numerator
                    numerator = perimeterFraction.Denominator
                    cardinalNumber = perimeterFraction.CardinalNumber
            End Select

            ' The returned label is a new object that this method does not position, format or
            ' give a unit.
            Dim fractionLabel As New XFractionLabel
            fractionLabel.SetValues(denominator, numerator, cardinalNumber)

            Return fractionLabel
        End Function

        ''' <summary>
        ''' The area is width times height, read from the label texts. Labels of 6 and 4 give 24. In
        ''' Common mode, 6 1/2 times 4 1/4 is 27 5/8 in value.
        ''' </summary>
        Public Overrides Function AcquireArea() As XFractionLabel
            Dim numerator As Integer
            Dim denominator As Integer
            Dim result As Decimal = 0

            Select Case FractionalValues
                Case PerimeterAreaFractionalEnumeration.None
                    result = CDec(_fractionWidth.CardinalNumber.Text) * CDec(_fractionHeight.CardinalNumber.Text)
                Case PerimeterAreaFractionalEnumeration.Decimals
                    ' In Decimals mode the product keeps its full precision. For example, 6.5
                    ' times 4.25 stays 27.625.
                    result = CDec(_fractionWidth.CardinalNumber.Text) * CDec(_fractionHeight.CardinalNumber.Text)
                Case PerimeterAreaFractionalEnumeration.Common
                    Dim cardinalNumberAsInteger As Integer
                    Dim fractionNumeratorAsInteger As Integer
                    Dim fractionDenominatornAsInteger As Integer

                    cardinalNumberAsInteger = CInt(_fractionWidth.CardinalNumber.Text)
                    fractionNumeratorAsInteger = CInt(_fractionWidth.Numerator.Text)
                    fractionDenominatornAsInteger = CInt(_fractionWidth.Denominator.Text)
                    Dim fractionWidth As Fraction = New Fraction(fractionNumeratorAsInteger, fractionDenominatornAsInteger, cardinalNumberAsInteger)

                    cardinalNumberAsInteger = CInt(_fractionHeight.CardinalNumber.Text)
                    fractionNumeratorAsInteger = CInt(_fractionHeight.Numerator.Text)
                    fractionDenominatornAsInteger = CInt(_fractionHeight.Denominator.Text)
                    Dim fractionHeight As Fraction = New Fraction(fractionNumeratorAsInteger, fractionDenominatornAsInteger, cardinalNumberAsInteger)

                    Dim areaFraction As Fraction = fractionWidth * fractionHeight
                    areaFraction.Normalize(True)

                    ' Same crossed assignment as the perimeter, passed back in numerator,
                    ' denominator order.
                    denominator = areaFraction.Numerator
                    numerator = areaFraction.Denominator
                    result = areaFraction.CardinalNumber
            End Select

            Dim fractionLabel As New XFractionLabel
            ' The crossed pair is swapped back here, so the label receives the fraction's
            ' numerator first and then its denominator, just as in AcquirePerimeter.
            fractionLabel.SetValues(denominator, numerator, result)

            Return fractionLabel
        End Function

        ''' <summary>
        ''' Only font gets a fallback; reducedFont and the colours are passed on as received.
        ''' LineColor only affects the outline stroke in Draw, while Color and keyColor go to the
        ''' labels.
        ''' </summary>
        Public Overrides Sub RefreshStructureFormat(ByVal font As Font, ByVal reducedFont As Font, ByVal color As Color, ByVal keyColor As Color, ByVal lineColor As Color)
            If (font Is Nothing) Then
                font = FontUtilities.GetSafeWorksheetFont("Arial", 12, FontStyle.Regular)
            End If

            Me.LineColor = lineColor
            Me.Color = color

            _fractionWidth.Update(font, reducedFont, color, keyColor)
            _fractionHeight.Update(font, reducedFont, color, keyColor)
        End Sub

        ''' <summary>
        ''' The label sizes are measured first, because SetLocationLeft and SetLocationTop read each
        ''' label's Width and Height to align it. Run this before positioning the shape.
        ''' </summary>
        Public Overrides Sub CalculateDimensions()
            _fractionWidth.CalculateDimensions()
            _fractionHeight.CalculateDimensions()

            CalculateWidth()
            CalculateHeight()
        End Sub

        ''' <summary>
        ''' The outer size equals the outline, because both labels sit inside it and add no margin.
        ''' </summary>
        Private Sub CalculateWidth()
            OuterWidth = Width
        End Sub

        Private Sub CalculateHeight()
            OuterHeight = Height
        End Sub

        ''' <summary>
        ''' The height label is right-aligned to the right edge and the width label is centred, both
        ''' inside the outline.
        ''' </summary>
        Public Overrides Sub SetLocationLeft(ByVal left As Integer)
            Me.Left = left
            ' With left 10 and Width 120, a height label 30 wide starts at 100. A width label 40
            ' wide starts at 10 + 60 - 20 = 50. The \ operator truncates odd halves.
            _fractionHeight.SetHorizontalLeft(left + Width - _fractionHeight.Width)
            _fractionWidth.SetHorizontalLeft(left + Width \ 2 - _fractionWidth.Width \ 2)
        End Sub

        Public Overrides Sub SetLocationTop(ByVal top As Integer)
            Me.Top = top
            ' With top 20 and Height 80, a label 16 high is placed at 20 + 40 - 8 = 52 for the
            ' height label and 20 + 80 - 16 = 84 for the width label.
            _fractionHeight.SetLocationTop(top + Height \ 2 - _fractionHeight.Height \ 2)
            ' Bottom-aligns the width label inside the outline. Unlike the parallelogram, no strip
            ' is reserved below.
            _fractionWidth.SetLocationTop(top + Height - _fractionWidth.Height)
        End Sub

        ''' <summary>
        ''' The shape and both labels shift by the same amount, so the layout set by SetLocationLeft
        ''' is kept without being recomputed.
        ''' </summary>
        Public Overrides Sub AdjustLocationLeft(ByVal leftAdjustment As Integer)
            Left += leftAdjustment
            _fractionHeight.AdjustLocationLeft(leftAdjustment)
            _fractionWidth.AdjustLocationLeft(leftAdjustment)
        End Sub

        Public Overrides Sub AdjustLocationTop(ByVal topAdjustment As Integer)
            Top += topAdjustment
            _fractionHeight.AdjustLocationTop(topAdjustment)
            _fractionWidth.AdjustLocationTop(topAdjustment)
        End Sub

        ''' <summary>
        ''' The outline is stroked with LineColor, so this changes only the stored Color and the
        ''' label colours, not the drawn border.
        ''' </summary>
        Public Overrides Sub SetColor(ByVal color As Color)
            Me.Color = color
            _fractionHeight.SetColor(color)
            _fractionWidth.SetColor(color)
        End Sub

        ''' <summary>
        ''' drawKey is only forwarded to the labels; the outline is drawn whatever its value.
        ''' </summary>
        Public Overrides Sub Draw(ByVal graphics As Graphics, ByVal offsetLeft As Integer, ByVal offsetTop As Integer, ByVal zoom As Single, ByVal myStringFormat As StringFormat, ByVal drawKey As Boolean)
            If (graphics Is Nothing) Then
                Throw New ArgumentNullException("graphics")
            End If
            If (myStringFormat Is Nothing) Then
                Throw New ArgumentNullException("stringFormat")
            End If

            ' Pen width scales with zoom so the outline keeps its printed thickness.
            Dim myPen As New Pen(LineColor, 1 * zoom)

            ' Offsets are subtracted after scaling, so they are in zoomed units.
            Dim x As Single = Left * zoom - offsetLeft
            ' With Left 10, zoom 2 and offsetLeft 5, the outline starts at x = 15. The labels
            ' receive the same offsets and zoom, so they stay aligned with it.
            Dim y As Single = Top * zoom - offsetTop
            Dim w As Single = Width * zoom
            Dim h As Single = Height * zoom

            ' The labels are drawn after the outline, so they paint over the border where they
            ' touch it.
            graphics.DrawRectangle(myPen, x, y, w, h)
            _fractionHeight.Draw(graphics, offsetLeft, offsetTop, zoom, myStringFormat, drawKey)
            _fractionWidth.Draw(graphics, offsetLeft, offsetTop, zoom, myStringFormat, drawKey)
            myPen.Dispose()
        End Sub

        ''' <summary>
        ''' Both labels are cloned so the copy can be moved or recoloured apart from the original.
        ''' </summary>
        Public Overrides Function Clone() As Object
            Dim result As ShapeRectangle
            ' MemberwiseClone copies the value fields, such as the size, position and mode. The
            ' label fields would still point to the original's labels until they are replaced
            ' below.
            result = CType(MemberwiseClone(), ShapeRectangle)

            '' XFRACTIONLABELS
            result._fractionHeight = CType(_fractionHeight.Clone, XFractionLabel)
            result._fractionWidth = CType(_fractionWidth.Clone, XFractionLabel)

            Return result
        End Function

#End Region

    End Class
End Namespace
