' Models an isosceles triangle for perimeter and area tasks. SetValues turns a value set into a
' pixel drawing size and into displayed side lengths in whole, decimal or common-fraction form,
' and stores them in four fraction labels. AcquirePerimeter and AcquireArea read those labels
' back, so they depend on SetValues having run first. SetLocationLeft and SetLocationTop place the
' lines and labels from m_triangleWidth and m_triangleHeight, which only SetValues sets, and they
' read label sizes that CalculateDimensions computes. Draw paints the result, and Clone gives the
' copy its own lines and labels.
Imports ZallaLor.MathResourceStudio5.Components
Imports ZallaLor.MathResourceStudio5.Fractions

Namespace Geometry

    Public Class ShapeTriangleIsosceles
        Inherits Shape

#Region "Private Member Variables"

        ''' <summary>
        ''' Labels for the base, the apex height and the two equal sides; both side labels always
        ''' receive the same values.
        ''' </summary>
        Private _fractionBase As New XFractionLabel
        Private _fractionHeight As New XFractionLabel
        Private _fractionSide1 As New XFractionLabel
        Private _fractionSide2 As New XFractionLabel
        ''' <summary>
        ''' The three outline lines plus a dotted height line from the apex down to the middle of
        ''' the base.
        ''' </summary>
        Private _lineBase As New XLine
        Private _lineHeight As New XLine
        Private _lineSide1 As New XLine
        Private _lineSide2 As New XLine

        ''' <summary>
        ''' Pixel apex height and base width from SetValues. Assigning a Decimal converts it to
        ''' Integer, so fractional pixels are lost here.
        ''' </summary>
        Private m_triangleHeight As Integer
        Private m_triangleWidth As Integer

#End Region

        Public Sub New()
            MyBase.New()

            Name = "triangleIsosceles"
        End Sub

#Region "Public Methods"

        Public Overrides Sub SetValues(ByVal valueSet As PerimeterAreaValueSet)
            If valueSet Is Nothing Then
                Throw New ArgumentNullException("valueSet")
            End If

            ' valuesAdjustment scales pixel sizes into the numbers shown to the user.
            Dim valuesAdjustment As Decimal = valueSet.ValuesAdjustment

            Width = valueSet.ShapeWidth
            Height = valueSet.ShapeHeight
            FractionalValues = valueSet.FractionalValues

            Dim numerator1 As Integer = valueSet.Numerator1
            Dim numerator2 As Integer = valueSet.Numerator2
            Dim numerator3 As Integer = valueSet.Numerator3
            Dim denominator1 As Integer = valueSet.Denominator1
            Dim denominator2 As Integer = valueSet.Denominator2
            Dim denominator3 As Integer = valueSet.Denominator3

            Dim Hyp As Decimal
            Dim HypCalculatedDisp As Decimal
            Dim Base As Decimal
            Dim HypTemp As Decimal
            Dim BaseTemp As Decimal
            Dim BasePlusHypTemp As Decimal
            Dim Temp As Decimal

            ' DblHyp holds the length of each equal side, taken from Height, and not the apex
            ' height.
            Dim DblHyp As Decimal = Height

            ' The base is the shape width, but it is clipped to 0.8 × Height when wider than
            ' Height. Example: Width 200, Height 150 gives a base of 120. Half the base then stays
            ' below the side length, so the apex height is real.
            Hyp = Width
            If (Hyp > Height) Then
                Hyp = Height * 0.8
            End If

            ' Pythagoras on half the triangle. Example: side 150, half base 60 gives sqrt(22500 −
            ' 3600) = sqrt(18900) ≈ 137.48, stored as 137.
            BaseTemp = CDec((Math.Pow(Hyp / 2, 2)))
            HypTemp = CDec((Math.Pow(DblHyp, 2)))

            ' For positive sizes the clipping above keeps this difference non-negative; Abs only
            ' changes other inputs.
            BasePlusHypTemp = Math.Abs(HypTemp - BaseTemp)
            Temp = CDec(Math.Sqrt(BasePlusHypTemp))

            m_triangleHeight = Temp
            m_triangleWidth = Hyp

            Dim base1 As Decimal
            Dim height1 As Decimal
            Dim base3 As Decimal

            ' Each branch fills base1, height1 and base3 (the side). Only the Common branch also
            ' replaces the numerators and denominators.
            Select Case FractionalValues

                ' Base and side are rounded to whole numbers before the height is recomputed from
                ' them, so the displayed height matches the displayed sides. Example: adjustment
                ' 0.1 gives base 12 and side 15. The height is sqrt(225 − 36) ≈ 13.7477, shown as
                ' 13.75.
                Case PerimeterAreaFractionalEnumeration.None

                    Base = (Hyp * valuesAdjustment)
                    Base = Math.Round(Base, 0)

                    DblHyp = (DblHyp * valuesAdjustment)
                    DblHyp = Math.Round(DblHyp, 0)

                    BaseTemp = CDec((Math.Pow((Base / 2), 2)))
                    HypTemp = CDec((Math.Pow(DblHyp, 2)))

                    BasePlusHypTemp = Math.Abs(HypTemp - BaseTemp)
                    Temp = CDec(Math.Sqrt(BasePlusHypTemp))
                    HypCalculatedDisp = Temp
                    HypCalculatedDisp = Math.Round(HypCalculatedDisp, 2)

                    base1 = Base
                    height1 = HypCalculatedDisp
                    base3 = DblHyp

                ' Base and side get one decimal place and the height gets three. Example:
                ' adjustment 0.05 gives base 6.0 and side 7.5. The height is sqrt(56.25 − 9) =
                ' sqrt(47.25) ≈ 6.874.
                Case PerimeterAreaFractionalEnumeration.Decimals

                    Base = (Hyp * valuesAdjustment)
                    Base = Math.Round(Base, 1)

                    DblHyp = (DblHyp * valuesAdjustment)
                    DblHyp = Math.Round(DblHyp, 1)

                    BaseTemp = CDec((Math.Pow((Base / 2), 2)))
                    HypTemp = CDec((Math.Pow(DblHyp, 2)))

                    BasePlusHypTemp = Math.Abs(HypTemp - BaseTemp)
                    Temp = CDec(Math.Sqrt(BasePlusHypTemp))
                    HypCalculatedDisp = Temp

                    HypCalculatedDisp = Math.Round(HypCalculatedDisp, 3)

                    base1 = Base
                    height1 = HypCalculatedDisp
                    base3 = DblHyp

                Case PerimeterAreaFractionalEnumeration.Common

                    ' The value set's first fraction is added to the pixel base before scaling.
                    ' Example: 120 with 1/2 gives (240 + 1) / 2 = 120.5. Decimal division by zero
                    ' throws, so denominator1 must be nonzero here.
                    BaseTemp = (((Hyp * denominator1) + numerator1) / denominator1)
                    Base = BaseTemp * valuesAdjustment
                    Dim BaseCalculated As Fraction = New Fraction(Base)
                    BaseCalculated.Normalize(True)

                    ' When the normalized fraction has a zero numerator or denominator, only the
                    ' whole part is used. Otherwise the decimal is rebuilt as whole + numerator /
                    ' denominator.
                    If BaseCalculated.Denominator = 0 OrElse BaseCalculated.Numerator = 0 Then
                        BaseTemp = CDec(BaseCalculated.CardinalNumber)
                    Else
                        BaseTemp = CDec(((BaseCalculated.CardinalNumber * BaseCalculated.Denominator) + BaseCalculated.Numerator) / BaseCalculated.Denominator)
                    End If

                    ' The side gets the same first-fraction offset as the base. numerator3 and
                    ' denominator3 are not used as input in this mode.
                    HypTemp = ((DblHyp * denominator1) + numerator1) / denominator1
                    DblHyp = HypTemp * valuesAdjustment
                    Dim HypCalculated As Fraction = New Fraction(DblHyp)
                    HypCalculated.Normalize(True)

                    If HypCalculated.Denominator = 0 OrElse HypCalculated.Numerator = 0 Then
                        HypTemp = CDec(HypCalculated.CardinalNumber)
                    Else
                        HypTemp = CDec(((HypCalculated.CardinalNumber * HypCalculated.Denominator) + HypCalculated.Numerator) / HypCalculated.Denominator)
                    End If

                    ' The height comes from the fraction-derived base and side. It is rounded to
                    ' three places and then turned into a Fraction for display.
                    BaseTemp = CDec(Math.Pow(BaseTemp / 2, 2))
                    HypTemp = CDec(Math.Pow(HypTemp, 2))

                    BasePlusHypTemp = Math.Abs(HypTemp - BaseTemp)
                    Temp = CDec(Math.Sqrt(BasePlusHypTemp))
                    HypCalculatedDisp = Temp

                    HypCalculatedDisp = Math.Round(HypCalculatedDisp, 3)
                    Dim HCalculated As Fraction = New Fraction(HypCalculatedDisp)
                    HCalculated.Normalize(True)

                    ' The incoming numerators and denominators are overwritten with the normalized
                    ' parts, so the labels show exactly the computed fractions.
                    base1 = CDec(BaseCalculated.CardinalNumber)
                    numerator1 = BaseCalculated.Numerator
                    denominator1 = BaseCalculated.Denominator

                    height1 = CDec(HCalculated.CardinalNumber)
                    numerator2 = HCalculated.Numerator
                    denominator2 = HCalculated.Denominator

                    base3 = CDec(HypCalculated.CardinalNumber)
                    numerator3 = HypCalculated.Numerator
                    denominator3 = HypCalculated.Denominator
            End Select

            ' In None and Decimals modes the value set's numerators and denominators pass through
            ' unchanged alongside the rounded values.
            _fractionBase.SetValues(numerator1, denominator1, base1)
            _fractionHeight.SetValues(numerator2, denominator2, height1)
            _fractionSide1.SetValues(numerator3, denominator3, base3)
            _fractionSide2.SetValues(numerator3, denominator3, base3)
        End Sub

        ''' <summary>
        ''' Every label shows the same unit text.
        ''' </summary>
        Public Overrides Sub SetMeasurementUnit(ByVal measurementUnit As String)
            _fractionBase.Unit.Text = measurementUnit
            _fractionHeight.Unit.Text = measurementUnit
            _fractionSide1.Unit.Text = measurementUnit
            _fractionSide2.Unit.Text = measurementUnit
        End Sub

        ''' <summary>
        ''' Perimeter is base + 2 × side, read back from the labels set by SetValues.
        ''' </summary>
        Public Overrides Function AcquirePerimeter() As XFractionLabel
            Dim fraction As XFractionLabel

            Dim numerator As Integer
            Dim denominator As Integer
            Dim answer As Decimal
            Dim base As Decimal
            Dim side1 As Decimal

            Select Case FractionalValues
                Case PerimeterAreaFractionalEnumeration.None, PerimeterAreaFractionalEnumeration.Decimals
                    ' Label text is parsed with CDec under the current culture. In these modes
                    ' numerator and denominator stay 0 in the result.
                    base = CDec(_fractionBase.CardinalNumber.Text)
                    side1 = CDec(_fractionSide1.CardinalNumber.Text)
                    answer = base + side1 + side1
                Case PerimeterAreaFractionalEnumeration.Common
                    ' Fraction arithmetic keeps the answer exact before it is normalized into
                    ' whole, numerator and denominator parts.
                    Dim fractionBase As New Fraction(_fractionBase)
                    Dim fractionSide1 As New Fraction(_fractionSide1)
                    Dim fractionAnswer As Fraction = fractionBase + fractionSide1 + fractionSide1
                    fractionAnswer.Normalize(True)

                    numerator = fractionAnswer.Numerator
                    denominator = fractionAnswer.Denominator
                    answer = CDec(fractionAnswer.CardinalNumber)
            End Select

            fraction = New XFractionLabel
            fraction.SetValues(numerator, denominator, answer)
            Return fraction
        End Function

        ''' <summary>
        ''' Area is base × height × ½, using the height label. Example from the whole-number case:
        ''' 12 × 13.75 × 0.5 = 82.5.
        ''' </summary>
        Public Overrides Function AcquireArea() As XFractionLabel
            Dim fraction As XFractionLabel

            Dim numerator As Integer
            Dim denominator As Integer
            Dim answer As Decimal

            Select Case FractionalValues
                Case PerimeterAreaFractionalEnumeration.None
                    answer = CDec(_fractionBase.CardinalNumber.Text) * CDec(_fractionHeight.CardinalNumber.Text) * 0.5
                    ' Both non-fraction modes round the area to two places, whatever precision the
                    ' inputs had.
                    answer = Decimal.Round(answer, 2)
                Case PerimeterAreaFractionalEnumeration.Decimals
                    answer = CDec(_fractionBase.CardinalNumber.Text) * CDec(_fractionHeight.CardinalNumber.Text) * 0.5
                    answer = Decimal.Round(answer, 2)
                Case PerimeterAreaFractionalEnumeration.Common
                    ' The fraction path multiplies the label fractions by fracHalf and normalizes,
                    ' with no rounding.
                    Dim fractionBase As New Fraction(_fractionBase)
                    Dim fractionHeight As New Fraction(_fractionHeight)
                    Dim fracHalf As New Fraction(1, 2, 0)

                    Dim fractionAnswer As Fraction = fractionBase * fractionHeight * fracHalf
                    fractionAnswer.Normalize(True)

                    numerator = fractionAnswer.Numerator
                    denominator = fractionAnswer.Denominator
                    answer = CDec(fractionAnswer.CardinalNumber)
            End Select

            fraction = New XFractionLabel
            fraction.SetValues(numerator, denominator, answer)
            Return fraction
        End Function

        ''' <summary>
        ''' A missing font falls back to a 12-point Arial; reducedFont is passed through without a
        ''' check.
        ''' </summary>
        Public Overrides Sub RefreshStructureFormat(ByVal font As Font, ByVal reducedFont As Font, ByVal color As Color, ByVal keyColor As Color, ByVal lineColor As Color)

            If font Is Nothing Then
                font = FontUtilities.GetSafeWorksheetFont("Arial", 12, FontStyle.Regular)
            End If

            ' Lines take lineColor and labels take color. The height line is always drawn dotted.
            Me.LineColor = lineColor

            Me.Color = color

            _lineBase.Color = lineColor
            _lineHeight.Color = lineColor
            _lineHeight.DashStyle = Drawing.Drawing2D.DashStyle.Dot
            _lineSide1.Color = lineColor
            _lineSide2.Color = lineColor

            _fractionBase.Update(font, reducedFont, color, keyColor)
            _fractionHeight.Update(font, reducedFont, color, keyColor)
            _fractionSide1.Update(font, reducedFont, color, keyColor)
            _fractionSide2.Update(font, reducedFont, color, keyColor)
        End Sub

        ''' <summary>
        ''' Labels are sized first because SetLocationLeft and SetLocationTop read their Width and
        ''' Height.
        ''' </summary>
        Public Overrides Sub CalculateDimensions()
            _fractionBase.CalculateDimensions()
            _fractionHeight.CalculateDimensions()
            _fractionSide1.CalculateDimensions()
            _fractionSide2.CalculateDimensions()

            CalculateWidth()
            CalculateHeight()
        End Sub

        ''' <summary>
        ''' The outer size is the value set's Width and Height, not the clipped triangle size.
        ''' </summary>
        Private Sub CalculateWidth()
            OuterWidth = Width
        End Sub

        Private Sub CalculateHeight()
            OuterHeight = Height
        End Sub

        ''' <summary>
        ''' The base runs from left to left + width, and the apex sits at left + width \ 2 using
        ''' integer division. Example: left 10, width 120 puts the apex at x = 70.
        ''' </summary>
        Public Overrides Sub SetLocationLeft(ByVal left As Integer)
            Me.Left = left

            _lineBase.X1 = left
            _lineBase.X2 = left + m_triangleWidth

            _lineHeight.X1 = left + m_triangleWidth \ 2
            _lineHeight.X2 = left + m_triangleWidth \ 2

            _lineSide1.X1 = left
            _lineSide1.X2 = left + m_triangleWidth \ 2

            _lineSide2.X1 = left + m_triangleWidth \ 2
            _lineSide2.X2 = left + m_triangleWidth

            ' The height label starts at the apex x, and the base label is centred at 30% of the
            ' width. Side1's label starts at 75% of the width, beside the right side. Side2's
            ' label ends at 25%, beside the left side.
            _fractionHeight.SetHorizontalLeft(CInt(left + (m_triangleWidth \ 2)))
            _fractionBase.SetHorizontalLeft(CInt(left + (m_triangleWidth * 0.3) - (_fractionBase.Width \ 2)))
            _fractionSide1.SetHorizontalLeft(CInt(left + (m_triangleWidth * 0.75)))
            _fractionSide2.SetHorizontalLeft(CInt(left + (m_triangleWidth * 0.25) - _fractionSide2.Width))
        End Sub

        ''' <summary>
        ''' The apex is at top and the base line at top + m_triangleHeight, so the sides slope from
        ''' the base corners up to the apex.
        ''' </summary>
        Public Overrides Sub SetLocationTop(ByVal top As Integer)
            Me.Top = top

            _lineBase.Y1 = top + m_triangleHeight
            _lineBase.Y2 = top + m_triangleHeight

            _lineHeight.Y1 = top
            _lineHeight.Y2 = top + m_triangleHeight

            _lineSide1.Y1 = top + m_triangleHeight
            _lineSide1.Y2 = top

            _lineSide2.Y1 = top
            _lineSide2.Y2 = top + m_triangleHeight

            ' The height label is centred vertically at 70% of the height. The base label's bottom
            ' sits 2 pixels below the base line. Both side labels use _fractionSide1.Height, so
            ' their bottoms align at mid-height.
            _fractionHeight.SetLocationTop(CInt((top + (m_triangleHeight * 0.7)) - (_fractionHeight.Height \ 2)))
            _fractionBase.SetLocationTop(CInt(top + m_triangleHeight - _fractionBase.Height + 2))
            _fractionSide1.SetLocationTop(CInt((top + (m_triangleHeight * 0.5)) - _fractionSide1.Height))
            _fractionSide2.SetLocationTop(CInt((top + (m_triangleHeight * 0.5)) - _fractionSide1.Height))
        End Sub

        ''' <summary>
        ''' Shifts every part by the same amount without recomputing positions, keeping their
        ''' relative layout.
        ''' </summary>
        Public Overrides Sub AdjustLocationLeft(ByVal leftAdjustment As Integer)
            Me.Left += leftAdjustment
            _lineBase.AdjustLocationLeft(leftAdjustment)
            _lineHeight.AdjustLocationLeft(leftAdjustment)
            _lineSide1.AdjustLocationLeft(leftAdjustment)
            _lineSide2.AdjustLocationLeft(leftAdjustment)
            _fractionHeight.AdjustLocationLeft(leftAdjustment)
            _fractionBase.AdjustLocationLeft(leftAdjustment)
            _fractionSide1.AdjustLocationLeft(leftAdjustment)
            _fractionSide2.AdjustLocationLeft(leftAdjustment)
        End Sub

        ''' <summary>
        ''' Vertical counterpart of AdjustLocationLeft; every line and label moves together with the
        ''' shape.
        ''' </summary>
        Public Overrides Sub AdjustLocationTop(ByVal topAdjustment As Integer)
            Me.Top += topAdjustment
            _lineBase.AdjustLocationTop(topAdjustment)
            _lineHeight.AdjustLocationTop(topAdjustment)
            _lineSide1.AdjustLocationTop(topAdjustment)
            _lineSide2.AdjustLocationTop(topAdjustment)
            _fractionHeight.AdjustLocationTop(topAdjustment)
            _fractionBase.AdjustLocationTop(topAdjustment)
            _fractionSide1.AdjustLocationTop(topAdjustment)
            _fractionSide2.AdjustLocationTop(topAdjustment)
        End Sub

        ''' <summary>
        ''' Only the labels are recoloured; the lines keep the colour from RefreshStructureFormat.
        ''' </summary>
        Public Overrides Sub SetColor(ByVal color As Color)
            Me.Color = color
            _fractionHeight.SetColor(color)
            _fractionBase.SetColor(color)
            _fractionSide1.SetColor(color)
            _fractionSide2.SetColor(color)
        End Sub

        ''' <summary>
        ''' Lines are drawn before labels so that the text lies on top.
        ''' </summary>
        Public Overrides Sub Draw(ByVal graphics As Graphics, ByVal offsetLeft As Integer, ByVal offsetTop As Integer, ByVal zoom As Single, ByVal myStringFormat As StringFormat, ByVal drawKey As Boolean)
            _lineBase.Draw(graphics, offsetLeft, offsetTop, zoom)
            _lineSide1.Draw(graphics, offsetLeft, offsetTop, zoom)
            _lineSide2.Draw(graphics, offsetLeft, offsetTop, zoom)
            _fractionBase.Draw(graphics, offsetLeft, offsetTop, zoom, myStringFormat, drawKey)
            _fractionSide1.Draw(graphics, offsetLeft, offsetTop, zoom, myStringFormat, drawKey)
            _fractionSide2.Draw(graphics, offsetLeft, offsetTop, zoom, myStringFormat, drawKey)

            ' The height line and its label appear only for area tasks that ask to show the
            ' height.
            If IsAreaTask AndAlso ShowHeightForArea Then
                _lineHeight.Draw(graphics, offsetLeft, offsetTop, zoom)
                _fractionHeight.Draw(graphics, offsetLeft, offsetTop, zoom, myStringFormat, drawKey)
            End If
        End Sub

        ''' <summary>
        ''' MemberwiseClone would share the line and label objects with the original. Each one is
        ''' replaced with its own clone, so moving or recolouring the copy leaves the original
        ''' alone.
        ''' </summary>
        Public Overrides Function Clone() As Object
            Dim copy As ShapeTriangleIsosceles
            copy = CType(MyBase.MemberwiseClone, ShapeTriangleIsosceles)

            copy._lineBase = CType((_lineBase.Clone), XLine)
            copy._lineHeight = CType((_lineHeight.Clone), XLine)
            copy._lineSide1 = CType((_lineSide1.Clone), XLine)
            copy._lineSide2 = CType((_lineSide2.Clone), XLine)
            copy._fractionHeight = CType((_fractionHeight.Clone), XFractionLabel)
            copy._fractionBase = CType((_fractionBase.Clone), XFractionLabel)
            copy._fractionSide1 = CType((_fractionSide1.Clone), XFractionLabel)
            copy._fractionSide2 = CType((_fractionSide2.Clone), XFractionLabel)

            Return copy
        End Function

#End Region

    End Class

End Namespace
