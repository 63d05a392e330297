' Builds and lays out a scalene triangle exercise shape: SetValues reads a PerimeterAreaValueSet,
' may halve one dimension, picks a random apex offset and computes base, slanted sides and height,
' storing each in one of four fraction labels. Four XLine fields draw the base, the two slanted
' sides and a dotted height at the apex. SetValues must run before SetLocationLeft and
' SetLocationTop, since positioning reads the apex offset, the possibly changed Width and Height,
' and each label's current size. AcquirePerimeter and AcquireArea work from the values held in the
' labels, not from the raw geometry.
Imports System.Drawing.Drawing2D

Imports ZallaLor.MathResourceStudio5.Components
Imports ZallaLor.MathResourceStudio5.Fractions

Namespace Geometry
Public Class ShapeTriangleScalene
   Inherits Shape

   ''' <summary>
   ''' The four displayed measurements; AcquirePerimeter and AcquireArea also read their operands
   ''' back from these labels.
   ''' </summary>
   Private _fractionBase As New XFractionLabel
   Private _fractionHeight As New XFractionLabel
   Private _fractionSide1 As New XFractionLabel
   Private _fractionSide2 As New XFractionLabel

   Private _lineBase As New XLine
   Private _lineHeight As New XLine
   Private _lineSide1 As New XLine
   Private _lineSide2 As New XLine

   ''' <summary>
   ''' Horizontal offset of the apex from the base's left end, in the same units as Width; set
   ''' randomly in SetValues and used by SetLocationLeft.
   ''' </summary>
   Private m_triangleVertex As Decimal

   Private m_maxWidth As Integer
   Private m_maxHeight As Integer

   Public Sub New()

      ' Set current shape
      Name = "triangleScalene"
   End Sub

   Public Overrides Sub SetValues(ByVal valueSet As PerimeterAreaValueSet)
      If (valueSet Is Nothing) Then Throw New ArgumentNullException("valueSet")

      Width = valueSet.ShapeWidth
      Height = valueSet.ShapeHeight
      m_maxWidth = valueSet.MaxWidth
      m_maxHeight = valueSet.MaxHeight

      FractionalValues = valueSet.FractionalValues

      Dim decValuesAdjustment As Decimal = valueSet.ValuesAdjustment

      Dim iNumerator1 As Integer = valueSet.Numerator1
      Dim iNumerator2 As Integer = valueSet.Numerator2
      Dim iNumerator3 As Integer = valueSet.Numerator3
      Dim iNumerator4 As Integer = valueSet.Numerator3

      Dim iDenominator1 As Integer = valueSet.Denominator1
      Dim iDenominator2 As Integer = valueSet.Denominator2
      Dim iDenominator3 As Integer = valueSet.Denominator3
      Dim iDenominator4 As Integer = valueSet.Denominator3

      Dim decWidth As Decimal = CDec(Width)
      Dim decOriginalWidth As Decimal = CDec(Width)
      Dim decOriginalHeight As Decimal = CDec(Height)
      ' Integer / Integer yields a Double; a zero ShapeHeight gives an infinite or NaN ratio that
      ' CDec cannot convert, so it throws.
      Dim decWidthToHeightRatio As Decimal = CDec(Width / Height)

      ' Near-square shapes are flattened: a ratio in [1, 1.5) halves Height, so 120 x 100 becomes
      ' 120 x 50 and a square 100 x 100 becomes 100 x 50. CInt rounds halves to even, so Height
      ' 101 becomes 50.
      If (decWidthToHeightRatio >= 1 AndAlso CDbl(decWidthToHeightRatio) < 1.5) Then
         Height = CInt(Height * 0.5)
      End If

      ' Recomputed after any halving, so a shape flattened above now has ratio at least 2 and is
      ' skipped; only ratios in (0.5, 1) reach this halving, e.g. 80 x 100 becomes 40 x 100.
      decWidthToHeightRatio = CDec(Width / Height)
      If (decWidthToHeightRatio <= 1 AndAlso CDbl(decWidthToHeightRatio) > 0.5) Then
         Width = CInt(Width * 0.5)
      End If

      decOriginalHeight = CDec(Height)
      decOriginalWidth = CDec(Width)

      ' The bounds keep the apex at 20-40% or 70-90% of the width, away from the middle, so the
      ' two slanted sides differ in length; width 200 gives 40-80 or 140-180.
      If (Utilities.GetNewRandom(2) = 0) Then
         m_triangleVertex = CInt(Utilities.GetNewRandom(CInt(CDbl(decOriginalWidth) * 0.2), CInt(CDbl(decOriginalWidth) * 0.4)))
      Else
         m_triangleVertex = CInt(Utilities.GetNewRandom(CInt(CDbl(decOriginalWidth) * 0.7), CInt(CDbl(decOriginalWidth) * 0.9)))
      End If

      Dim decLeftSide As Decimal
      Dim decRightSide As Decimal
      Dim decHypotenuseLeftSide As Decimal
      Dim decHypotenuseRightSide As Decimal

      Dim decBase As Decimal
      Dim decSide1 As Decimal
      Dim decSide2 As Decimal
      Dim decHeight As Decimal

      Dim fraction1 As Fraction
      Dim fraction2 As Fraction
      Dim fraction3 As Fraction
      Dim fraction4 As Fraction

      ' The slanted sides are hypotenuses of the right triangles either side of the height line.
      ' With width 200, height 100 and apex 50: left side sqrt(50^2 + 100^2) = 111.80, right side
      ' sqrt(150^2 + 100^2) = 180.28.
      Select Case (valueSet.FractionalValues)
         Case PerimeterAreaFractionalEnumeration.None
            decLeftSide = m_triangleVertex
            decRightSide = decOriginalWidth - decLeftSide

            decHypotenuseLeftSide = CDec(Math.Sqrt(CDbl(decLeftSide ^ 2 + decOriginalHeight ^ 2)))
            decHypotenuseRightSide = CDec(Math.Sqrt(CDbl(decRightSide ^ 2 + decOriginalHeight ^ 2)))

            ' With ValuesAdjustment 0.1 the example gives base 20, sides 11.18 and 18.03 and
            ' height 10; this case rounds base and sides to whole numbers (11 and 18) but keeps
            ' two decimals on the height.
            decBase = decOriginalWidth * decValuesAdjustment
            decHeight = decOriginalHeight * decValuesAdjustment
            decSide1 = decHypotenuseLeftSide * decValuesAdjustment
            decSide2 = decHypotenuseRightSide * decValuesAdjustment

            decBase = Math.Round(decBase, 0)
            decSide1 = Math.Round(decSide1, 0)
            decSide2 = Math.Round(decSide2, 0)
            decHeight = Math.Round(decHeight, 2)

         Case PerimeterAreaFractionalEnumeration.Decimals
            decLeftSide = m_triangleVertex
            decRightSide = decOriginalWidth - decLeftSide

            decHypotenuseLeftSide = CDec(Math.Sqrt(CDbl(decLeftSide ^ 2 + decOriginalHeight ^ 2)))
            decHypotenuseRightSide = CDec(Math.Sqrt(CDbl(decRightSide ^ 2 + decOriginalHeight ^ 2)))

            decBase = decOriginalWidth * decValuesAdjustment
            decHeight = decOriginalHeight * decValuesAdjustment
            decSide1 = decHypotenuseLeftSide * decValuesAdjustment
            decSide2 = decHypotenuseRightSide * decValuesAdjustment

            ' One decimal place on base and sides (11.2 and 18.0 in the example) and three on the
            ' height.
            decBase = Math.Round(decBase, 1)
            decSide1 = Math.Round(decSide1, 1)
            decSide2 = Math.Round(decSide2, 1)
            decHeight = Math.Round(decHeight, 3)

         Case PerimeterAreaFractionalEnumeration.Common
            ' Base adjusted to a fraction value, then normalized
            decBase = ((decOriginalWidth * iDenominator1) + iNumerator1) / iDenominator1

            ' Only the base gains the fractional part Numerator1/Denominator1 (width 200 with 1/4
            ' gives 200.25, and a zero Denominator1 throws on Decimal division); the sides and
            ' height still come from the unmodified width and apex.
            decLeftSide = m_triangleVertex
            decRightSide = decOriginalWidth - decLeftSide

            decHypotenuseLeftSide = CDec(Math.Sqrt(CDbl(decLeftSide ^ 2 + decOriginalHeight ^ 2)))
            decHypotenuseRightSide = CDec(Math.Sqrt(CDbl(decRightSide ^ 2 + decOriginalHeight ^ 2)))

            ' Each length is scaled, rounded to two decimals and made into a normalized Fraction;
            ' 200.25 x 0.1 = 20.025, which Math.Round takes to 20.02 by rounding the midpoint to
            ' even.
            decBase = decBase * decValuesAdjustment
            decBase = Math.Round(decBase, 2)
            fraction1 = New Fraction(decBase)
            fraction1.Normalize(True)

            decHypotenuseLeftSide = decHypotenuseLeftSide * decValuesAdjustment
            decHypotenuseLeftSide = Math.Round(decHypotenuseLeftSide, 2)
            fraction2 = New Fraction(decHypotenuseLeftSide)
            fraction2.Normalize(True)

            decHypotenuseRightSide = decHypotenuseRightSide * decValuesAdjustment
            decHypotenuseRightSide = Math.Round(decHypotenuseRightSide, 2)
            fraction3 = New Fraction(decHypotenuseRightSide)
            fraction3.Normalize(True)

            decHeight = decOriginalHeight * decValuesAdjustment
            decHeight = Math.Round(decHeight, 2)
            fraction4 = New Fraction(decHeight)
            fraction4.Normalize(True)

            ' The Fraction parts overwrite the numerator and denominator locals, so in this case
            ' all four labels get parts derived from the computed lengths.
            decBase = CDec(fraction1.CardinalNumber)
            iNumerator1 = fraction1.Numerator
            iDenominator1 = fraction1.Denominator

            decSide1 = CDec(fraction2.CardinalNumber)
            iNumerator2 = fraction2.Numerator
            iDenominator2 = fraction2.Denominator

            decSide2 = CDec(fraction3.CardinalNumber)
            iNumerator3 = fraction3.Numerator
            iDenominator3 = fraction3.Denominator

            decHeight = CDec(fraction4.CardinalNumber)
            iNumerator4 = fraction4.Numerator
            iDenominator4 = fraction4.Denominator
      End Select

      ' In the None and Decimals cases the numerators and denominators passed here are those read
      ' from valueSet, alongside the rounded decimal lengths.
      _fractionBase.SetValues(CDec(iNumerator1), CDec(iDenominator1), decBase)
      _fractionSide1.SetValues(CDec(iNumerator2), CDec(iDenominator2), decSide1)
      _fractionSide2.SetValues(CDec(iNumerator3), CDec(iDenominator3), decSide2)
      _fractionHeight.SetValues(CDec(iNumerator4), CDec(iDenominator4), decHeight)
   End Sub

   Public Overrides Sub SetMeasurementUnit(ByVal measurementUnit As String)
      _fractionBase.Unit.Text = measurementUnit
      _fractionHeight.Unit.Text = measurementUnit
      _fractionSide1.Unit.Text = measurementUnit
      _fractionSide2.Unit.Text = measurementUnit
   End Sub

   Public Overrides Function AcquirePerimeter() As XFractionLabel
      ' Returns perimeter XFractionLabel
      ' Sides of shape added together to calculate perimeter

      Dim decBase As Decimal
      Dim iNumerator As Integer
      Dim iDenominator As Integer
      Dim perimeterXFractionLabel As XFractionLabel
      Dim decPerimeter As Decimal

      Select Case (FractionalValues)
         Case PerimeterAreaFractionalEnumeration.None, PerimeterAreaFractionalEnumeration.Decimals
            ' CDec parses the label text with the current culture, so the perimeter is the sum of
            ' the rounded values shown, e.g. 20 + 11 + 18 = 49.
            decBase = CDec(_fractionBase.CardinalNumber.Text)

            Dim decSide1 As Decimal = CDec(_fractionSide1.CardinalNumber.Text)
            Dim decSide2 As Decimal = CDec(_fractionSide2.CardinalNumber.Text)

            decPerimeter = decBase + decSide1 + decSide2

         ' Sums exact Fractions built from the labels, so no decimal rounding enters the result.
         Case PerimeterAreaFractionalEnumeration.Common
            ' Convert to Fractions
            Dim fBase As New Fraction(_fractionBase)
            Dim fSide1 As New Fraction(_fractionSide1)
            Dim fSide2 As New Fraction(_fractionSide2)

            ' Add the sides
            Dim fResult As Fraction = fBase + fSide1 + fSide2

            ' Normalize and prepare to set
            fResult.Normalize(True)
            iNumerator = fResult.Numerator
            iDenominator = fResult.Denominator
            decPerimeter = CDec(fResult.CardinalNumber)
      End Select

      perimeterXFractionLabel = New XFractionLabel
      ' Outside the Common case iNumerator and iDenominator are still 0, so the returned label
      ' carries 0 and 0 with the decimal perimeter.
      perimeterXFractionLabel.SetValues(CDec(iNumerator), CDec(iDenominator), decPerimeter)
      Return perimeterXFractionLabel
   End Function

   Public Overrides Function AcquireArea() As XFractionLabel
      ' Area = 0.5(b.h)

      Dim areaXFractionLabel As XFractionLabel
      Dim iNumerator As Integer
      Dim iDenominator As Integer
      Dim decArea As Decimal

      Select Case (FractionalValues)
         Case PerimeterAreaFractionalEnumeration.None
            ' Half of base times height read from the label text: base 20 and height 10 give 100.
            ' Multiplying by the Double 0.5 yields a Double, hence the CDec before rounding.
            decArea = CDec(CDec(_fractionBase.CardinalNumber.Text) * CDec(_fractionHeight.CardinalNumber.Text))
            decArea = CDec(decArea * 0.5)
            decArea = Math.Round(decArea, 2)

         Case PerimeterAreaFractionalEnumeration.Decimals
            decArea = CDec(CDec(_fractionBase.CardinalNumber.Text) * CDec(_fractionHeight.CardinalNumber.Text))
            decArea = CDec(decArea * 0.5)
            decArea = Math.Round(decArea, 2)

         Case PerimeterAreaFractionalEnumeration.Common
            ' Convert to Fractions
            Dim fBase As New Fraction(_fractionBase)
            Dim fHeight As New Fraction(_fractionHeight)
            Dim fHalf As New Fraction(1, 2, 0)

            ' An exact fraction product, so the Common answer avoids the two-decimal rounding used
            ' in the other cases.
            Dim fResult As Fraction = fBase * fHeight * fHalf
            fResult.Normalize(True)
            iNumerator = fResult.Numerator
            iDenominator = fResult.Denominator
            decArea = CDec(fResult.CardinalNumber)
      End Select

      areaXFractionLabel = New XFractionLabel
      areaXFractionLabel.SetValues(CDec(iNumerator), CDec(iDenominator), decArea)
      Return areaXFractionLabel
   End Function

   Public Overloads Overrides Sub RefreshStructureFormat(ByVal font As Font, ByVal reducedFont As Font, ByVal color As Color, ByVal keyColor As Color, ByVal lineColor As Color)
      ' A missing font falls back to 12 pt regular Arial; reducedFont is passed on to the labels
      ' unchecked.
      If (font Is Nothing) Then font = FontUtilities.GetSafeWorksheetFont("Arial", 12F, FontStyle.Regular)

      Me.LineColor = lineColor
      Me.Color = color

      _lineBase.Color = lineColor
      _lineHeight.Color = lineColor
      _lineHeight.DashStyle = DashStyle.Dot
      _lineSide1.Color = lineColor
      _lineSide2.Color = lineColor

      _fractionBase.Update(font, reducedFont, color, keyColor)
      _fractionHeight.Update(font, reducedFont, color, keyColor)
      _fractionSide1.Update(font, reducedFont, color, keyColor)
      _fractionSide2.Update(font, reducedFont, color, keyColor)
   End Sub

   ''' <summary>
   ''' The outer size is just Width and Height, so labels placed outside the triangle are not
   ''' counted in it.
   ''' </summary>
   Public Overrides Sub CalculateDimensions()

      ' Fraction
      _fractionBase.CalculateDimensions()
      _fractionHeight.CalculateDimensions()
      _fractionSide1.CalculateDimensions()
      _fractionSide2.CalculateDimensions()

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
   ''' The base runs along the bottom from left to left + Width, the apex sits at left +
   ''' m_triangleVertex, each slanted side joins a base end to the apex, and the height line is
   ''' vertical at the apex.
   ''' </summary>
   Public Overrides Sub SetLocationLeft(ByVal left As Integer)
      MyBase.Left = left

      ' Lines base
      _lineBase.X1 = left
      _lineBase.X2 = left + Width

      ' Line height
      _lineHeight.X1 = left + CInt(m_triangleVertex)
      _lineHeight.X2 = left + CInt(m_triangleVertex)

      ' Lines sides
      _lineSide1.X1 = left
      _lineSide1.X2 = left + CInt(m_triangleVertex)

      _lineSide2.X1 = left + CInt(m_triangleVertex)
      _lineSide2.X2 = left + Width

      ' Fractions base
      If (CDbl(m_triangleVertex) > (Width / 2)) Then
         _fractionHeight.SetHorizontalLeft(left + CInt(m_triangleVertex) - _fractionHeight.Width)
         _fractionBase.SetHorizontalLeft(CInt(left + (m_triangleVertex / 2)))
      Else
         _fractionHeight.SetHorizontalLeft(left + CInt(m_triangleVertex))
         _fractionBase.SetHorizontalLeft(CInt((left + m_triangleVertex + ((Width - m_triangleVertex) / 2)) - _fractionBase.Width))
      End If

      ' Fractions sides
      _fractionSide1.SetHorizontalLeft(CInt((left + (m_triangleVertex / 2)) - _fractionSide1.Width))
      _fractionSide2.SetHorizontalLeft(CInt((left + m_triangleVertex + ((Width - m_triangleVertex) / 2))))
   End Sub

   ''' <summary>
   ''' The base is at top + Height and the apex at top. The height label is centred 60% down, the
   ''' base label's bottom lies 2 units below the base line, and each side label's bottom is at half
   ''' the height, beside its side's midpoint.
   ''' </summary>
   Public Overrides Sub SetLocationTop(ByVal top As Integer)
      MyBase.Top = top

      ' Lines base
      _lineBase.Y1 = top + Height
      _lineBase.Y2 = top + Height

      ' Line height
      _lineHeight.Y1 = top
      _lineHeight.Y2 = top + Height

      ' Lines sides
      _lineSide1.Y1 = top + Height
      _lineSide1.Y2 = top

      _lineSide2.Y1 = top
      _lineSide2.Y2 = top + Height

      ' Fractions base
      _fractionHeight.SetLocationTop(CInt(top + (Height * 0.6) - (_fractionHeight.Height \ 2)))
      _fractionBase.SetLocationTop(top + Height - _fractionBase.Height + 2)
      _fractionSide1.SetLocationTop(CInt(top + (Height * 0.5) - _fractionSide1.Height))
      _fractionSide2.SetLocationTop(CInt(top + (Height * 0.5) - _fractionSide2.Height))
   End Sub

   ''' <summary>
   ''' Shifts every line and label by the same delta without recomputing positions, so the layout
   ''' relative to the shape is unchanged.
   ''' </summary>
   Public Overrides Sub AdjustLocationLeft(ByVal leftAdjustment As Integer)
      MyBase.Left += leftAdjustment

      _lineBase.AdjustLocationLeft(leftAdjustment)
      _lineHeight.AdjustLocationLeft(leftAdjustment)
      _lineSide1.AdjustLocationLeft(leftAdjustment)
      _lineSide2.AdjustLocationLeft(leftAdjustment)

      _fractionHeight.AdjustLocationLeft(leftAdjustment)
      _fractionBase.AdjustLocationLeft(leftAdjustment)
      _fractionSide1.AdjustLocationLeft(leftAdjustment)
      _fractionSide2.AdjustLocationLeft(leftAdjustment)
   End Sub

   Public Overrides Sub AdjustLocationTop(ByVal topAdjustment As Integer)
      MyBase.Top += topAdjustment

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
   ''' Only the shape and its labels are recoloured; the lines keep the LineColor set in
   ''' RefreshStructureFormat.
   ''' </summary>
   Public Overrides Sub SetColor(ByVal color As Color)
      Me.Color = color
      _fractionHeight.SetColor(color)
      _fractionBase.SetColor(color)
      _fractionSide1.SetColor(color)
      _fractionSide2.SetColor(color)
   End Sub

   Public Overrides Sub Draw(ByVal graphics As Graphics, ByVal offsetLeft As Integer, ByVal offsetTop As Integer, ByVal zoom As Single, ByVal myStringFormat As StringFormat, ByVal drawKey As Boolean)
      ' Lines
      _lineBase.Draw(graphics, offsetLeft, offsetTop, zoom)
      _lineSide1.Draw(graphics, offsetLeft, offsetTop, zoom)
      _lineSide2.Draw(graphics, offsetLeft, offsetTop, zoom)

      ' Fractions
      _fractionBase.Draw(graphics, offsetLeft, offsetTop, zoom, myStringFormat, drawKey)
      _fractionSide1.Draw(graphics, offsetLeft, offsetTop, zoom, myStringFormat, drawKey)
      _fractionSide2.Draw(graphics, offsetLeft, offsetTop, zoom, myStringFormat, drawKey)

      ' The height line and label appear only for area tasks showing the height, though
      ' AcquireArea reads the height label in every case.
      If (Me.IsAreaTask AndAlso Me.ShowHeightForArea) Then
         _lineHeight.Draw(graphics, offsetLeft, offsetTop, zoom)
         _fractionHeight.Draw(graphics, offsetLeft, offsetTop, zoom, myStringFormat, drawKey)
      End If
   End Sub

   Public Overrides Function Clone() As Object
      ' MemberwiseClone copies the apex offset and sizes but shares the line and label objects, so
      ' each is cloned to let the copy move and recolour on its own.
      Dim clonedShape As ShapeTriangleScalene = CType(Me.MemberwiseClone(), ShapeTriangleScalene)

      ' Lines
      clonedShape._lineBase = CType(_lineBase.Clone(), XLine)
      clonedShape._lineHeight = CType(_lineHeight.Clone(), XLine)
      clonedShape._lineSide1 = CType(_lineSide1.Clone(), XLine)
      clonedShape._lineSide2 = CType(_lineSide2.Clone(), XLine)

      ' Fractions
      clonedShape._fractionHeight = CType(_fractionHeight.Clone(), XFractionLabel)
      clonedShape._fractionBase = CType(_fractionBase.Clone(), XFractionLabel)
      clonedShape._fractionSide1 = CType(_fractionSide1.Clone(), XFractionLabel)
      clonedShape._fractionSide2 = CType(_fractionSide2.Clone(), XFractionLabel)

      Return clonedShape
   End Function

End Class
End Namespace
