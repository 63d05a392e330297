' Defines the drawable right triangle for the Pythagorean exercise: an abstract shape base that
' holds position, size and colors, and a concrete triangle built from three lines and three value
' labels. SetValues derives the side lengths from the triangle's drawn size scaled by the value
' set's adjustment. It then recomputes the missing side from the other two, keeps a copy of that
' value and blanks its label with placeholders. Callers refresh the format, calculate dimensions
' and set locations in that order, because placement reads the labels' measured sizes. The Adjust
' methods move the lines and labels together.
Imports ZallaLor.MathResourceStudio5.Components

Namespace Geometry.Pythagorean
''' <summary>
''' The exercise works with triangles only through these members, so each orientation supplies its
''' own geometry by overriding them.
''' </summary>
Public MustInherit Class Shape
    Implements ICloneable

#Region "Private Fields"

    Private _name As String

    ''' <summary>
    ''' The triangle copies Width into this field when it calculates dimensions.
    ''' </summary>
    Private _outerWidth As Integer

    Private _outerHeight As Integer

    ''' <summary>
    ''' The drawn size of the triangle comes from the value set and also serves as the starting
    ''' point for the side values before they are scaled.
    ''' </summary>
    Private _width As Integer
    Private _height As Integer
    Private _left As Integer
    Private _top As Integer
    ''' <summary>
    ''' Stays black until RefreshStructureFormat or SetColor sets it.
    ''' </summary>
    Private _color As Color = Color.Black
    Private _lineColor As Color = Color.Black

#End Region


#Region "Values"
    Public MustOverride Sub SetValues(ByVal valueSet As PythagoreanTheoremValueSet)

    ''' <summary>
    ''' The exercise stores the result as its own answer. The triangle hands back a clone so the two
    ''' do not share a label.
    ''' </summary>
    Public MustOverride Function AcquireValueForMissingSide() As XFractionLabel


#End Region

#Region "Set Properties"
    Public MustOverride Sub SetMeasurementUnit(ByVal measurementUnit As String)

#End Region


    Public MustOverride Sub RefreshStructureFormat(ByVal font As Font, ByVal reducedFont As Font, ByVal color As Color, ByVal keyColor As Color, ByVal lineColor As Color)
    Public MustOverride Sub CalculateDimensions()
    Public MustOverride Sub Draw(ByVal graphics As Graphics, ByVal offsetLeft As Integer, ByVal offsetTop As Integer, ByVal zoom As Single, ByVal myStringFormat As StringFormat, ByVal drawKey As Boolean)
    Public MustOverride Function Clone() As Object Implements ICloneable.Clone
    Public MustOverride Sub SetLocationLeft(ByVal left As Integer)
    Public MustOverride Sub SetLocationTop(ByVal top As Integer)
    Public MustOverride Sub AdjustLocationLeft(ByVal leftAdjustment As Integer)
    Public MustOverride Sub AdjustLocationTop(ByVal topAdjustment As Integer)


    Public MustOverride Sub SetColor(ByVal color As System.Drawing.Color)

#Region "Properties"

    Public Property Name() As String
        Get
            Return _name
        End Get
        Set(ByVal value As String)
            _name = value
        End Set
    End Property

    Public Property OuterWidth() As Integer
        Get
            Return _outerWidth
        End Get
        Set(ByVal value As Integer)
            _outerWidth = value
        End Set
    End Property

    Public Property OuterHeight() As Integer
        Get
            Return _outerHeight
        End Get
        Set(ByVal value As Integer)
            _outerHeight = value
        End Set
    End Property

    Public Property Width() As Integer
        Get
            Return _width
        End Get
        Set(ByVal value As Integer)
            _width = value
        End Set
    End Property

    Public Property Height() As Integer
        Get
            Return _height
        End Get
        Set(ByVal value As Integer)
            _height = value
        End Set
    End Property

    Public Property Left() As Integer
        Get
            Return _left
        End Get
        Set(ByVal value As Integer)
            _left = value
        End Set
    End Property

    Public Property Top() As Integer
        Get
            Return _top
        End Get
        Set(ByVal value As Integer)
            _top = value
        End Set
    End Property

    Public Property Color() As Color
        Get
            Return _color
        End Get
        Set(ByVal value As Color)
            _color = value
        End Set
    End Property

    Public Property LineColor() As Color
        Get
            Return _lineColor
        End Get
        Set(ByVal value As Color)
            _lineColor = value
        End Set
    End Property

#End Region


End Class

Public Class ShapeTriangleRight
    Inherits Shape


#Region "Private Fields"

    ''' <summary>
    ''' Labels for the three sides. The label of the missing side ends up showing placeholder
    ''' symbols.
    ''' </summary>
    Private _fractionBase As New XFractionLabel
    Private _fractionSide As New XFractionLabel
    Private _fractionHypotenuse As New XFractionLabel
    ''' <summary>
    ''' Holds the real value of the missing side, copied before that side's label is blanked.
    ''' </summary>
    Private _fractionMissingSide As New XFractionLabel

    ''' <summary>
    ''' The base runs along the bottom, the side up the left edge, and the hypotenuse from top-left
    ''' to bottom-right, as placed by SetLocationLeft and SetLocationTop.
    ''' </summary>
    Private _lineBase As New XLine
    Private _lineSide As New XLine
    Private _lineHypotenuse As New XLine

#End Region

    Public Sub New()
        Name = "triangleRight"
    End Sub

#Region "Values"
    Public Overloads Overrides Sub SetValues(ByVal valueSet As PythagoreanTheoremValueSet)

        If valueSet Is Nothing Then Throw New ArgumentNullException(NameOf(valueSet))

        Width = valueSet.ShapeWidth
        Height = valueSet.ShapeHeight

        Dim sideWhole As Integer
        Dim sideNumerator As Integer
        Dim baseWhole As Integer
        Dim baseNumerator As Integer
        Dim hypWhole As Integer
        Dim hypNumerator As Integer

        ' For example, Width 120, Height 50 and an adjustment of 0.1 give a base of 12 and a side
        ' of 5. Convert.ToInt32 rounds halves to even, so 2.5 becomes 2.
        Dim adj As Decimal = valueSet.ValuesAdjustment

        Dim intBase = Convert.ToInt32(Decimal.Multiply(New Decimal(Width), adj))
        Dim intSide = Convert.ToInt32(Decimal.Multiply(New Decimal(Height), adj))
        ' The hypotenuse is rounded to a whole number, so a base of 4 and a side of 2 give
        ' sqrt(20) ≈ 4.47, stored as 4.
        Dim intHyp = CInt(Math.Sqrt((intBase ^ 2) + (intSide ^ 2)))

        Dim newBase As New Decimal(intBase)
        Dim newSide As New Decimal(intSide)
        Dim newHyp As New Decimal(intHyp)


        ' The missing side is recomputed from the other two using the whole-number hypotenuse.
        ' With base 4 and side 2, a missing base becomes sqrt(16 − 4) ≈ 3.4641, while a missing
        ' hypotenuse is taken unrounded as sqrt(20) ≈ 4.4721.
        Select Case valueSet.MissingSide

            Case PythagoreanTheoremMissingSide.Base

                newBase = New Decimal(Math.Sqrt((intHyp ^ 2) - (intSide ^ 2)))

            Case PythagoreanTheoremMissingSide.Side

                newSide = New Decimal(Math.Sqrt((intHyp ^ 2) - (intBase ^ 2)))

            Case PythagoreanTheoremMissingSide.Hypotenuse

                newHyp = New Decimal(Math.Sqrt((intBase ^ 2) + (intSide ^ 2)))

        End Select

        ' Rounds to three decimals with halves away from zero, so 3.4641 becomes 3.464 and 4.4721
        ' becomes 4.472.
        newBase = Decimal.Round(newBase, 3, MidpointRounding.AwayFromZero)
        newSide = Decimal.Round(newSide, 3, MidpointRounding.AwayFromZero)
        newHyp = Decimal.Round(newHyp, 3, MidpointRounding.AwayFromZero)


        ' The whole and numerator parts go in as zero, and the side length is passed as the third
        ' value.
        _fractionBase.SetValues(New Decimal(baseWhole), New Decimal(baseNumerator), newBase)
        _fractionSide.SetValues(New Decimal(sideWhole), New Decimal(sideNumerator), newSide)
        _fractionHypotenuse.SetValues(New Decimal(hypWhole), New Decimal(hypNumerator), newHyp)

        ' The order matters. Each branch first clones the label that still holds the real value,
        ' then overwrites the displayed label with number symbols and a question mark. The answer
        ' keeps the number while the triangle shows the unknown.
        Select Case valueSet.MissingSide
            Case PythagoreanTheoremMissingSide.Base : _fractionMissingSide = CType(_fractionBase.Clone(), XFractionLabel) : _
            _fractionBase.Numerator.Text = My.Resources.SymbolNumber : _fractionBase.Denominator.Text = My.Resources.SymbolNumber : _fractionBase.CardinalNumber.Text = My.Resources.SymbolQuestionMark

            Case PythagoreanTheoremMissingSide.Side : _fractionMissingSide = CType(_fractionSide.Clone(), XFractionLabel) : _
            _fractionSide.Numerator.Text = My.Resources.SymbolNumber : _fractionSide.Denominator.Text = My.Resources.SymbolNumber : _fractionSide.CardinalNumber.Text = My.Resources.SymbolQuestionMark

            Case PythagoreanTheoremMissingSide.Hypotenuse : _fractionMissingSide = CType(_fractionHypotenuse.Clone(), XFractionLabel) : _
            _fractionHypotenuse.Numerator.Text = My.Resources.SymbolNumber : _fractionHypotenuse.Denominator.Text = My.Resources.SymbolNumber : _fractionHypotenuse.CardinalNumber.Text = My.Resources.SymbolQuestionMark

        End Select

    End Sub

    Public Overrides Function AcquireValueForMissingSide() As XFractionLabel

        ' Returns a fresh copy on each call, so the exercise can format and move its answer
        ' without affecting this shape.
        Return CType(_fractionMissingSide.Clone(), XFractionLabel)
    End Function

#End Region


    ''' <summary>
    ''' Only the three drawn labels get the unit here. The exercise sets the unit on its own answer
    ''' copy.
    ''' </summary>
    Public Overrides Sub SetMeasurementUnit(ByVal measurementUnit As String)
        _fractionBase.Unit.Text = measurementUnit
        _fractionSide.Unit.Text = measurementUnit
        _fractionHypotenuse.Unit.Text = measurementUnit
    End Sub

    Public Overrides Sub RefreshStructureFormat(ByVal font As Font, ByVal reducedFont As Font, ByVal color As Color, ByVal keyColor As Color, ByVal lineColor As Color)
        If font Is Nothing Then font = FontUtilities.GetSafeWorksheetFont("Arial", 12, FontStyle.Regular)
        Me.LineColor = lineColor
        Me.Color = color
        _lineBase.Color = lineColor : _lineSide.Color = lineColor : _lineHypotenuse.Color = lineColor
        _fractionBase.Update(font, reducedFont, color, keyColor)
        _fractionSide.Update(font, reducedFont, color, keyColor)
        _fractionHypotenuse.Update(font, reducedFont, color, keyColor)
    End Sub

    ''' <summary>
    ''' The labels are measured first. The outer size then equals the configured triangle size and
    ''' does not grow with the labels.
    ''' </summary>
    Public Overrides Sub CalculateDimensions()
        _fractionBase.CalculateDimensions()
        _fractionSide.CalculateDimensions()
        _fractionHypotenuse.CalculateDimensions()

        CalculateWidth()
        CalculateHeight()
    End Sub

    Private Sub CalculateWidth()
        OuterWidth = Width
    End Sub

    Private Sub CalculateHeight()
        OuterHeight = Height
    End Sub

#Region "Set Location"

    Public Overrides Sub SetLocationLeft(ByVal left As Integer)
        Me.Left = left

        _lineBase.X1 = left : _lineBase.X2 = left + Width
        _lineSide.X1 = left : _lineSide.X2 = left
        _lineHypotenuse.X1 = left : _lineHypotenuse.X2 = left + Width

        _fractionSide.SetHorizontalLeft(left)
        ' Centers the base label under the triangle: with left 0, Width 120 and a label width of
        ' 30, it starts at 45.
        _fractionBase.SetHorizontalLeft(left + (Width \ 2) - (_fractionBase.Width \ 2))
        ' The hypotenuse label starts at the horizontal midpoint of the slanted line.
        _fractionHypotenuse.SetHorizontalLeft(left + (Width \ 2))
    End Sub

    ''' <summary>
    ''' Reads the label heights, so CalculateDimensions must run first.
    ''' </summary>
    Public Overrides Sub SetLocationTop(ByVal top As Integer)
        Me.Top = top

        _lineBase.Y1 = top + Height : _lineBase.Y2 = top + Height
        _lineSide.Y1 = top : _lineSide.Y2 = top + Height
        _lineHypotenuse.Y1 = top : _lineHypotenuse.Y2 = top + Height


        ' Places the side label's top at half height: with top 0 and Height 50, it sits at 25.
        _fractionSide.SetLocationTop(CInt(top + Height * 0.5))
        ' Rests the base label's bottom edge on the base line.
        _fractionBase.SetLocationTop(top + Height - _fractionBase.Height)
        ' Ends the hypotenuse label just above the vertical midpoint. For example, top 0, Height
        ' 50 and a label height of 10 give 15.
        _fractionHypotenuse.SetLocationTop(top + (Height \ 2) - _fractionHypotenuse.Height)
    End Sub

    ''' <summary>
    ''' Moves every line and label by the same amount, so their relative layout is kept without
    ''' recalculation.
    ''' </summary>
    Public Overrides Sub AdjustLocationLeft(ByVal leftAdjustment As Integer)
        Left += leftAdjustment

        _lineBase.AdjustLocationLeft(leftAdjustment)
        _lineSide.AdjustLocationLeft(leftAdjustment)
        _lineHypotenuse.AdjustLocationLeft(leftAdjustment)
        _fractionSide.AdjustLocationLeft(leftAdjustment)
        _fractionBase.AdjustLocationLeft(leftAdjustment)
        _fractionHypotenuse.AdjustLocationLeft(leftAdjustment)
    End Sub

    Public Overrides Sub AdjustLocationTop(ByVal topAdjustment As Integer)
        Top += topAdjustment

        _lineBase.AdjustLocationTop(topAdjustment)
        _lineSide.AdjustLocationTop(topAdjustment)
        _lineHypotenuse.AdjustLocationTop(topAdjustment)
        _fractionSide.AdjustLocationTop(topAdjustment)
        _fractionBase.AdjustLocationTop(topAdjustment)
        _fractionHypotenuse.AdjustLocationTop(topAdjustment)
    End Sub

#End Region

    ''' <summary>
    ''' Recolors only the labels. The line colors come from the lineColor argument of
    ''' RefreshStructureFormat.
    ''' </summary>
    Public Overrides Sub SetColor(ByVal color As Color)
        Me.Color = color
        _fractionSide.SetColor(color) : _fractionBase.SetColor(color) : _fractionHypotenuse.SetColor(color)
    End Sub

    Public Overrides Sub Draw(ByVal graphics As System.Drawing.Graphics, ByVal offsetLeft As Integer, ByVal offsetTop As Integer, _
                             ByVal zoom As Single, ByVal myStringFormat As StringFormat, ByVal drawKey As Boolean)

        ' The lines are drawn before the labels, so the labels paint over them.
        _lineBase.Draw(graphics, offsetLeft, offsetTop, zoom)
        _lineSide.Draw(graphics, offsetLeft, offsetTop, zoom)
        _lineHypotenuse.Draw(graphics, offsetLeft, offsetTop, zoom)

        _fractionSide.Draw(graphics, offsetLeft, offsetTop, zoom, myStringFormat, drawKey)
        _fractionBase.Draw(graphics, offsetLeft, offsetTop, zoom, myStringFormat, drawKey)
        _fractionHypotenuse.Draw(graphics, offsetLeft, offsetTop, zoom, myStringFormat, drawKey)
    End Sub

    Public Overrides Function Clone() As Object
        ' MemberwiseClone shares the lines and labels, so each is replaced with a clone before the
        ' copy is returned.
        Dim newshape As ShapeTriangleRight = CType(Me.MemberwiseClone(), ShapeTriangleRight)

        newshape._lineBase = CType(_lineBase.Clone(), XLine)
        newshape._lineSide = CType(_lineSide.Clone(), XLine)
        newshape._lineHypotenuse = CType(_lineHypotenuse.Clone(), XLine)

        newshape._fractionSide = CType(_fractionSide.Clone(), XFractionLabel)
        newshape._fractionBase = CType(_fractionBase.Clone(), XFractionLabel)
        newshape._fractionHypotenuse = CType(_fractionHypotenuse.Clone(), XFractionLabel)

        Return newshape
    End Function


End Class
End Namespace
