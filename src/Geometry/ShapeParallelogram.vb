' Builds a parallelogram for perimeter and area questions. SetValues picks a random horizontal run
' for the slanted sides, works out the base, height and slanted side lengths, stores them in three
' labels as whole numbers, decimals or common fractions, and randomly picks the direction of lean.
' SetLocationLeft and SetLocationTop then place five lines and three labels from that stored run
' and lean, and the AdjustLocation methods shift everything by a relative amount. AcquirePerimeter
' and AcquireArea read the answers back from the labels. SetValues must run before any
' positioning, because layout depends on m_hypotenuseBase and m_flipPosition.
Option Strict On
Option Explicit On

Imports System.Math
Imports ZallaLor.MathResourceStudio5.Components
Imports ZallaLor.MathResourceStudio5.Fractions


Namespace Geometry
    Public Class ShapeParallelogram
        Inherits Shape

#Region "Fields"

        ''' <summary>
        ''' These labels hold the base, vertical height and slanted side values that are shown, and
        ''' the perimeter and area methods compute from them, not from the pixel sizes.
        ''' </summary>
        Private m_fractionBase As New XFractionLabel
        Private m_fractionHeight As New XFractionLabel
        Private m_fractionSide As New XFractionLabel

        ''' <summary>
        ''' Top and base are horizontal edges, Side1 and Side2 are the slanted edges, and the height
        ''' is a vertical dotted line drawn only for area tasks.
        ''' </summary>
        Private m_lineBase As New XLine
        Private m_lineTop As New XLine
        Private m_lineHeight As New XLine
        Private m_lineSide1 As New XLine
        Private m_lineSide2 As New XLine

        ''' <summary>
        ''' 0 leans the top edge to the right and 1 leans it to the left; SetValues only ever stores
        ''' one of these two.
        ''' </summary>
        Private m_flipPosition As Integer
        ''' <summary>
        ''' Horizontal pixel run of each slanted side. The drawn base is Width minus this run, so
        ''' the two horizontal edges plus one run span the whole Width.
        ''' </summary>
        Private m_hypotenuseBase As Integer

        ''' <summary>
        ''' A single generator shared by every instance, so successive shapes draw from one sequence
        ''' instead of each creating its own.
        ''' </summary>
        Private Shared m_random As New Random

#End Region

#Region "Instantiation"

        Public Sub New()
            MyBase.New()
            Name = "parallelogram"
        End Sub

        ''' <summary>
        ''' Fills the three labels from the value set and the random geometry; the label values, not
        ''' the pixels, become the answers for this shape.
        ''' </summary>
        Public Overrides Sub SetValues(ByVal valueSet As PerimeterAreaValueSet)
            If (valueSet Is Nothing) Then
                Throw New ArgumentNullException("valueSet")
            End If

            Width = valueSet.ShapeWidth
            Height = valueSet.ShapeHeight
            ' The drawn shape is 26 pixels shorter than Height; the base label sits at top plus
            ' ShapeHeight, inside that remaining strip, and OuterHeight still reports the full
            ' Height.
            ShapeHeight = Height - 26
            FractionalValues = valueSet.FractionalValues

            Dim decimalValuesAdjustment As Decimal = valueSet.ValuesAdjustment

            Dim numerator1 As Integer = valueSet.Numerator1
            Dim numerator2 As Integer = valueSet.Numerator2
            Dim numerator3 As Integer = valueSet.Numerator3
            Dim denominator1 As Integer = valueSet.Denominator1
            Dim denominator2 As Integer = valueSet.Denominator2
            Dim denominator3 As Integer = valueSet.Denominator3

            '' GET BASE AND HYPOT
            m_hypotenuseBase = m_random.Next(CInt(Width * 0.1), CInt(Width * 0.5))

            ' The run comes from Next(10% of Width, 50% of Width), upper bound excluded. For Width
            ' 300 it is 30 to 149; a run of 100 gives a base of 200.
            Dim decimalBase As Double = Width - m_hypotenuseBase
            Dim decimalHeight As Double = ShapeHeight

            '' DETERMINE FRACTIONAL VALUES
            Dim decimalLabel1 As Decimal = 0
            Dim decimalLabel2 As Decimal = 0
            Dim decimalLabel3 As Decimal = 0
            ' Only the Common case replaces the incoming numerators and denominators; for None and
            ' Decimals they reach the labels unchanged.
            Select Case FractionalValues
                Case PerimeterAreaFractionalEnumeration.None
                    ' The slanted side is the hypotenuse of the run and the height. For a run of
                    ' 100 and height 174, sqrt(10000 + 30276) ≈ 200.69, and an adjustment of 0.1
                    ' gives 20.07 after rounding.
                    Dim squareHypotenuse1 As Double = Pow(m_hypotenuseBase, 2)
                    Dim squareHypotenuse2 As Double = Pow(decimalHeight, 2)
                    Dim decimalHypotenuse As Double = Sqrt(squareHypotenuse1 + squareHypotenuse2)
                    Dim workingValue1 As Decimal = CDec(decimalBase * CDbl(decimalValuesAdjustment))
                    Dim workingValue2 As Decimal = CDec(decimalHeight * CDbl(decimalValuesAdjustment))
                    Dim workingValue3 As Decimal = CDec(decimalHypotenuse * CDbl(decimalValuesAdjustment))

                    ' Base and height become whole numbers, but the side keeps two decimals
                    ' because a hypotenuse is rarely whole. Decimal rounding here uses the
                    ' Math.Round default, ties to even.
                    decimalLabel1 = Round(workingValue1, 0)
                    decimalLabel2 = Round(workingValue2, 0)
                    decimalLabel3 = Round(workingValue3, 2)
                ' Same lengths as the None case, with all three values kept to two decimal places.
                Case PerimeterAreaFractionalEnumeration.Decimals
                    Dim squareHypotenuse1 As Double = Pow(m_hypotenuseBase, 2)
                    Dim squareHypotenuse2 As Double = Pow(decimalHeight, 2)
                    Dim decimalHypotenuse As Double = Sqrt(squareHypotenuse1 + squareHypotenuse2)
                    Dim workingValue1 As Decimal = CDec(decimalBase * CDbl(decimalValuesAdjustment))
                    Dim workingValue2 As Decimal = CDec(decimalHeight * CDbl(decimalValuesAdjustment))
                    Dim workingValue3 As Decimal = CDec(decimalHypotenuse * CDbl(decimalValuesAdjustment))

                    decimalLabel1 = Round(workingValue1, 2)
                    decimalLabel2 = Round(workingValue2, 2)
                    decimalLabel3 = Round(workingValue3, 2)
                ' Each pixel length gains the incoming fraction as an extra part: a base of 200
                ' with 1/4 becomes (200 × 4 + 1) / 4 = 200.25. Each denominator must be nonzero.
                Case PerimeterAreaFractionalEnumeration.Common
                    '' ADJUST BASE AND HEIGHT
                    Dim adjustedBase As Double = ((decimalBase * denominator1) + numerator1) / denominator1
                    Dim adjustedHeight As Double = ((decimalHeight * denominator2) + numerator2) / denominator2
                    Dim adjustedBaseHypot As Double = ((m_hypotenuseBase * denominator3) + numerator3) / denominator3

                    '' CALCULATE NEW HYPOTENUSE
                    Dim squareHypotenuse1 As Double = Pow(adjustedBaseHypot, 2)
                    ' The side is worked out from the adjusted run and height so that it stays
                    ' consistent with the fractional base and height shown.
                    Dim squareHypotenuse2 As Double = Pow(adjustedHeight, 2)
                    Dim decimalHypotenuse As Double = Sqrt(squareHypotenuse1 + squareHypotenuse2)

                    Dim workingValue1 As Decimal = CDec(adjustedBase * CDbl(decimalValuesAdjustment))
                    Dim workingValue2 As Decimal = CDec(adjustedHeight * CDbl(decimalValuesAdjustment))
                    Dim workingValue3 As Decimal = CDec(decimalHypotenuse * CDbl(decimalValuesAdjustment))

                    ' Each scaled length is turned into a Fraction and normalized. Its
                    ' CardinalNumber, numerator and denominator then replace the locals, so the
                    ' labels show the converted fraction and not the incoming parts.
                    Dim fract1 As New Fraction(workingValue1)
                    fract1.Normalize(True)
                    Dim fract2 As New Fraction(workingValue2)
                    fract2.Normalize(True)
                    Dim fract3 As New Fraction(workingValue3)
                    fract3.Normalize(True)

                    decimalLabel1 = CDec(fract1.CardinalNumber)
                    numerator1 = fract1.Numerator
                    denominator1 = fract1.Denominator

                    decimalLabel2 = CDec(fract2.CardinalNumber)
                    numerator2 = fract2.Numerator
                    denominator2 = fract2.Denominator

                    decimalLabel3 = CDec(fract3.CardinalNumber)
                    numerator3 = fract3.Numerator
                    denominator3 = fract3.Denominator
            End Select

            '' SET VALUES
            m_fractionBase.SetValues(numerator1, denominator1, decimalLabel1)
            m_fractionHeight.SetValues(numerator2, denominator2, decimalLabel2)
            m_fractionSide.SetValues(numerator3, denominator3, decimalLabel3)

            ' Next(2) returns only 0 or 1, so one case always matches, and each lean has an equal
            ' chance.
            Select Case m_random.Next(2)
                Case 0
                    m_flipPosition = 0
                Case 1
                    m_flipPosition = 1
            End Select
        End Sub

#End Region

#Region "Methods"

        ''' <summary>
        ''' All three labels share one unit text, so every length is shown in the same unit.
        ''' </summary>
        Public Overrides Sub SetMeasurementUnit(ByVal measurementUnit As String)
            m_fractionBase.Unit.Text = measurementUnit
            m_fractionHeight.Unit.Text = measurementUnit
            m_fractionSide.Unit.Text = measurementUnit
        End Sub

        ''' <summary>
        ''' Perimeter is twice the base plus twice the slanted side; the vertical height is not an
        ''' edge. For a base of 20 and a side of 20.07 this gives 80.14.
        ''' </summary>
        Public Overrides Function AcquirePerimeter() As XFractionLabel
            Dim perimeterDecimal As Decimal = 0
            Dim numerator As Integer
            Dim denominator As Integer

            Select Case FractionalValues
                ' Label text is parsed back with CDec, which follows the current culture, so the
                ' text must be in the form the labels wrote. Numerator and denominator stay 0 in
                ' these modes.
                Case PerimeterAreaFractionalEnumeration.Decimals, PerimeterAreaFractionalEnumeration.None
                    Dim decimalBase As Decimal = CDec(m_fractionBase.CardinalNumber.Text)
                    Dim decimalSide As Decimal = CDec(m_fractionSide.CardinalNumber.Text)
                    perimeterDecimal = (decimalBase * 2) + (decimalSide * 2)
                Case PerimeterAreaFractionalEnumeration.Common
                    Dim fractionBase As New Fraction(m_fractionBase)
                    Dim fractionSide As New Fraction(m_fractionSide)
                    ' In fraction mode the sum is exact: each label is read as a Fraction and the
                    ' total is normalized before it is split into parts.
                    Dim perimeterFract As Fraction = fractionBase + fractionBase + fractionSide + fractionSide
                    perimeterFract.Normalize(True)
                    numerator = perimeterFract.Numerator
                    denominator = perimeterFract.Denominator
                    perimeterDecimal = perimeterFract.CardinalNumber
            End Select

            Dim fractionLabel As New XFractionLabel
            fractionLabel.SetValues(numerator, denominator, perimeterDecimal)
            Return fractionLabel
        End Function

        ''' <summary>
        ''' Area is base times vertical height, not times the slanted side; a base of 20 and a
        ''' height of 17 gives 340.
        ''' </summary>
        Public Overrides Function AcquireArea() As XFractionLabel
            Dim area As Decimal = 0
            Dim numerator As Integer
            Dim denominator As Integer

            Select Case FractionalValues
                ' None and Decimals compute the same product; they differ only in how the inputs
                ' were rounded in SetValues.
                Case PerimeterAreaFractionalEnumeration.None
                    area = CDec(m_fractionBase.CardinalNumber.Text) * CDec(m_fractionHeight.CardinalNumber.Text)
                Case PerimeterAreaFractionalEnumeration.Decimals
                    area = CDec(m_fractionBase.CardinalNumber.Text) * CDec(m_fractionHeight.CardinalNumber.Text)
                Case PerimeterAreaFractionalEnumeration.Common
                    Dim fractionBase As New Fraction(m_fractionBase)
                    Dim fractionHeight As New Fraction(m_fractionHeight)
                    Dim areaFract As Fraction = fractionBase * fractionHeight
                    areaFract.Normalize(True)
                    numerator = areaFract.Numerator
                    denominator = areaFract.Denominator
                    area = areaFract.CardinalNumber
            End Select

            Dim fractionLabel As New XFractionLabel
            fractionLabel.SetValues(numerator, denominator, area)
            Return fractionLabel
        End Function

        ''' <summary>
        ''' A missing font falls back to Arial 12, while reducedFont is passed through as given. The
        ''' height line is dotted so it reads as a measurement and not as an edge.
        ''' </summary>
        Public Overrides Sub RefreshStructureFormat(ByVal font As Font, ByVal reducedFont As Font, ByVal color As Color, ByVal keyColor As Color, ByVal lineColor As Color)
            If (font Is Nothing) Then
                font = FontUtilities.GetSafeWorksheetFont("Arial", 12, FontStyle.Regular)
            End If

            Me.LineColor = lineColor
            Me.Color = color

            m_lineTop.Color = lineColor
            m_lineBase.Color = lineColor
            m_lineHeight.Color = lineColor
            m_lineHeight.DashStyle = System.Drawing.Drawing2D.DashStyle.Dot
            m_lineSide1.Color = lineColor
            m_lineSide2.Color = lineColor

            m_fractionBase.Update(font, reducedFont, color, keyColor)
            m_fractionHeight.Update(font, reducedFont, color, keyColor)
            m_fractionSide.Update(font, reducedFont, color, keyColor)
        End Sub

        ''' <summary>
        ''' The labels are measured before the outer size is set, but the outer box is exactly Width
        ''' by Height, so the labels never enlarge it.
        ''' </summary>
        Public Overrides Sub CalculateDimensions()
            m_fractionBase.CalculateDimensions()
            m_fractionHeight.CalculateDimensions()
            m_fractionSide.CalculateDimensions()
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
        ''' Line and label positions depend on the lean chosen in SetValues, so that must have run
        ''' first.
        ''' </summary>
        Public Overrides Sub SetLocationLeft(ByVal left As Integer)
            Me.Left = left

            Select Case m_flipPosition
                Case 0
                    SetLocationLeftFlip1(left)
                Case 1
                    SetLocationLeftFlip2(left)
            End Select
        End Sub

        ''' <summary>
        ''' Leans right: the top edge starts one run in from the left, and the height drops from the
        ''' top-left corner. With left 0, Width 300 and run 100, the top spans 100 to 300, the base
        ''' spans 0 to 200, and the height sits at x = 100.
        ''' </summary>
        Private Sub SetLocationLeftFlip1(ByVal left As Integer)
            m_lineTop.X1 = left + m_hypotenuseBase
            m_lineTop.X2 = left + Width
            m_lineBase.X1 = left
            m_lineBase.X2 = left + Width - m_hypotenuseBase
            m_lineHeight.X1 = left + m_hypotenuseBase
            m_lineHeight.X2 = left + m_hypotenuseBase
            m_lineSide1.X1 = left
            m_lineSide1.X2 = left + m_hypotenuseBase
            m_lineSide2.X1 = left + Width
            m_lineSide2.X2 = left + Width - m_hypotenuseBase

            m_fractionHeight.SetHorizontalLeft(left + m_hypotenuseBase)
            ' Centres the base label under the base: (300 − 100) \ 2 = 100, minus half the label
            ' width.
            m_fractionBase.SetHorizontalLeft(left + (Width - m_hypotenuseBase) \ 2 - m_fractionBase.Width \ 2)
            ' The side label goes inside the right slant only when the horizontal edges are more
            ' than 150 pixels apart in the gap; for 300 and 100 the gap is 100, so the label goes
            ' at x = 300 − 50 = 250.
            If (Width - (m_hypotenuseBase * 2)) > 150 Then
                m_fractionSide.SetHorizontalLeft(CInt(left + Width - (m_hypotenuseBase * 0.6) - m_fractionSide.Width - 2))
            Else
                m_fractionSide.SetHorizontalLeft(CInt(left + Width - (m_hypotenuseBase * 0.5)))
            End If
        End Sub

        ''' <summary>
        ''' Mirror of the first lean: the base starts one run in, and the height drops from the
        ''' top-right corner, with its label placed just to the left of it.
        ''' </summary>
        Private Sub SetLocationLeftFlip2(ByVal left As Integer)
            m_lineTop.X1 = left
            m_lineTop.X2 = left + Width - m_hypotenuseBase
            m_lineBase.X1 = left + m_hypotenuseBase
            m_lineBase.X2 = left + Width
            m_lineHeight.X1 = left + Width - m_hypotenuseBase
            m_lineHeight.X2 = left + Width - m_hypotenuseBase
            m_lineSide1.X1 = left + m_hypotenuseBase
            m_lineSide1.X2 = left
            m_lineSide2.X1 = left + Width - m_hypotenuseBase
            m_lineSide2.X2 = left + Width

            m_fractionHeight.SetHorizontalLeft(left + Width - m_hypotenuseBase - m_fractionHeight.Width - 1)
            ' The base here spans run to Width, so its middle is (Width + run) \ 2, which is 200
            ' for 300 and 100.
            m_fractionBase.SetHorizontalLeft(left + (Width + m_hypotenuseBase) \ 2 - m_fractionBase.Width \ 2)
            ' Same 150-pixel test as the other lean, but the side label is placed by the left
            ' slanted edge.
            If (Width - (m_hypotenuseBase * 2)) > 150 Then
                m_fractionSide.SetHorizontalLeft(CInt(left + (m_hypotenuseBase * 0.6)))
            Else
                m_fractionSide.SetHorizontalLeft(left + (m_hypotenuseBase \ 2) - m_fractionSide.Width)
            End If
        End Sub

        ''' <summary>
        ''' Vertical positions do not depend on the lean, because both leans put the top edge at top
        ''' and the base at top plus ShapeHeight. The height label is centred vertically, the base
        ''' label sits just under the base, and the side label starts at mid-height.
        ''' </summary>
        Public Overrides Sub SetLocationTop(ByVal top As Integer)
            Me.Top = top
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
            m_fractionBase.SetLocationTop(top + ShapeHeight)
            m_fractionSide.SetLocationTop(top + ShapeHeight \ 2)
        End Sub

        ''' <summary>
        ''' Shifts every line and label by the same amount, so the shape moves without being laid
        ''' out again and keeps its lean.
        ''' </summary>
        Public Overrides Sub AdjustLocationLeft(ByVal leftAdjustment As Integer)
            Left += leftAdjustment
            m_lineTop.AdjustLocationLeft(leftAdjustment)
            m_lineBase.AdjustLocationLeft(leftAdjustment)
            m_lineHeight.AdjustLocationLeft(leftAdjustment)
            m_lineSide1.AdjustLocationLeft(leftAdjustment)
            m_lineSide2.AdjustLocationLeft(leftAdjustment)
            m_fractionHeight.AdjustLocationLeft(leftAdjustment)
            m_fractionBase.AdjustLocationLeft(leftAdjustment)
            m_fractionSide.AdjustLocationLeft(leftAdjustment)
        End Sub

        Public Overrides Sub AdjustLocationTop(ByVal topAdjustment As Integer)
            Top += topAdjustment
            m_lineTop.AdjustLocationTop(topAdjustment)
            m_lineBase.AdjustLocationTop(topAdjustment)
            m_lineHeight.AdjustLocationTop(topAdjustment)
            m_lineSide1.AdjustLocationTop(topAdjustment)
            m_lineSide2.AdjustLocationTop(topAdjustment)
            m_fractionHeight.AdjustLocationTop(topAdjustment)
            m_fractionBase.AdjustLocationTop(topAdjustment)
            m_fractionSide.AdjustLocationTop(topAdjustment)
        End Sub

        ''' <summary>
        ''' Only the labels and the shape's own Color change; the lines keep the line colour set in
        ''' RefreshStructureFormat.
        ''' </summary>
        Public Overrides Sub SetColor(ByVal color As Color)
            Me.Color = color
            m_fractionHeight.SetColor(color)
            m_fractionBase.SetColor(color)
            m_fractionSide.SetColor(color)
        End Sub

        ''' <summary>
        ''' Edges, base and side are always drawn. The height line and its label appear only for
        ''' area tasks that show the height, since perimeter needs only base and side.
        ''' </summary>
        Public Overrides Sub Draw(ByVal graphics As System.Drawing.Graphics, ByVal offsetLeft As Integer, ByVal offsetTop As Integer, ByVal zoom As Single, ByVal myStringFormat As StringFormat, ByVal drawKey As Boolean)
            m_lineTop.Draw(graphics, offsetLeft, offsetTop, zoom)
            m_lineBase.Draw(graphics, offsetLeft, offsetTop, zoom)
            m_lineSide1.Draw(graphics, offsetLeft, offsetTop, zoom)
            m_lineSide2.Draw(graphics, offsetLeft, offsetTop, zoom)

            m_fractionBase.Draw(graphics, offsetLeft, offsetTop, zoom, myStringFormat, drawKey)
            m_fractionSide.Draw(graphics, offsetLeft, offsetTop, zoom, myStringFormat, drawKey)

            If (IsAreaTask AndAlso ShowHeightForArea) Then
                m_lineHeight.Draw(graphics, offsetLeft, offsetTop, zoom)
                m_fractionHeight.Draw(graphics, offsetLeft, offsetTop, zoom, myStringFormat, drawKey)
            End If
        End Sub

        ''' <summary>
        ''' MemberwiseClone copies the run and the lean but shares the line and label objects. Each
        ''' one is replaced with its own clone so that moving or recolouring the copy leaves the
        ''' original unchanged.
        ''' </summary>
        Public Overrides Function Clone() As Object
            Dim result As ShapeParallelogram
            result = CType(MemberwiseClone(), ShapeParallelogram)

            '' XLINES
            result.m_lineTop = CType(m_lineTop.Clone, XLine)
            result.m_lineBase = CType(m_lineBase.Clone, XLine)
            result.m_lineHeight = CType(m_lineHeight.Clone, XLine)
            result.m_lineSide1 = CType(m_lineSide1.Clone, XLine)
            result.m_lineSide2 = CType(m_lineSide2.Clone, XLine)

            '' XFRACTIONLABELS
            result.m_fractionHeight = CType(m_fractionHeight.Clone, XFractionLabel)
            result.m_fractionBase = CType(m_fractionBase.Clone, XFractionLabel)
            result.m_fractionSide = CType(m_fractionSide.Clone, XFractionLabel)

            Return result
        End Function

#End Region

    End Class
End Namespace
