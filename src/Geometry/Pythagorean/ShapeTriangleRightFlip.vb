Imports ZallaLor.MathResourceStudio5.Components

Namespace Geometry.Pythagorean

  ''' <summary>
  ''' A right triangle whose right angle is at the bottom-right corner of its Width × Height box.
  ''' The hypotenuse runs from bottom-left to top-right. Each side has a length label, and the
  ''' hidden side's label shows ? instead of its value.
  ''' </summary>
  Public Class ShapeTriangleRightFlip
    Inherits Shape

    ' Fraction components to structure shape
    Private _fractionBase As New XFractionLabel
    Private _fractionSide As New XFractionLabel
    Private _fractionHypotenuse As New XFractionLabel
    Private _fractionMissingSide As New XFractionLabel

    Private _lineBase As New XLine
    Private _lineSide As New XLine
    Private _lineHypotenuse As New XLine

    '*************************************************************************************************
    '*    ShapeTriangleRightFlip
    '*    
    '*    Provides interface for creating, calculating and drawing right triangle flip shape
    '*
    '*    Preconditions:
    '*       Function call
    '*    Postconditions:
    '*       Interface created and manipulated
    '*    Notes
    '*       Should work thru Shape control since this class declares MustInherit as shared behavior
    '*************************************************************************************************
    Public Sub New()
      Name = "triangleRightFlip"
    End Sub

    '*********************************************************************************************
    '*    SetValues
    '*    
    '*    Sets the values to the components 
    '*    Automatically calculates missing values if necessary
    '*    Sets the missing value component to calculation
    '*    
    '*    Preconditions:
    '*       (OK) valueSet available
    '*    Postconditions:
    '*       (OK) Values are set to the components
    '*    Notes:
    '*********************************************************************************************
    Public Overrides Sub SetValues(ByVal valueSet As PythagoreanTheoremValueSet)
      If valueSet Is Nothing Then Throw New ArgumentNullException("valueSet")

      Width = valueSet.ShapeWidth
      Height = valueSet.ShapeHeight
      Dim numericBaseNumerator, numericSideNumerator, numericHypNumerator, baseReal, sideReal, hypReal As Integer
      Dim numericBaseWhole, numericSideWhole, numericHypWhole As Integer

      Dim adjustment As Decimal = valueSet.ValuesAdjustment

      ' Scale the shape
      baseReal = CType(Width * adjustment, Integer)
      sideReal = CType(Height * adjustment, Integer)
      ' The hypotenuse is also rounded to a whole number, so √(10² + 5²) ≈ 11.18 becomes 11.
      hypReal = CType(Math.Sqrt(Math.Pow(baseReal, 2) + Math.Pow(sideReal, 2)), Integer)

      ' Pythagorean sides
      ' Populate variables
      Dim sideA As Decimal = baseReal
      Dim sideB As Decimal = sideReal
      Dim sideC As Decimal = hypReal

      ' A hidden leg is recomputed from the rounded hypotenuse, so it matches what a student gets
      ' from the shown labels: √(11² − 5²) = √96 ≈ 9.798, not 10. A hidden hypotenuse uses the
      ' legs instead and keeps its fraction, 11.180. Any other value leaves all three as set
      ' above.
      Select Case valueSet.MissingSide
        Case 0  ' base
          sideA = Math.Sqrt(Math.Pow(hypReal, 2) - Math.Pow(sideReal, 2))
        Case 1  ' side
          sideB = Math.Sqrt(Math.Pow(hypReal, 2) - Math.Pow(baseReal, 2))
        Case 2  ' hypotenuse
          sideC = Math.Sqrt(Math.Pow(baseReal, 2) + Math.Pow(sideReal, 2))
      End Select
      ' Round the answers
      sideA = Math.Round(sideA, 3, MidpointRounding.AwayFromZero)
      sideB = Math.Round(sideB, 3, MidpointRounding.AwayFromZero)
      sideC = Math.Round(sideC, 3, MidpointRounding.AwayFromZero)

      _fractionBase.SetValues(numericBaseWhole, numericBaseNumerator, sideA)
      _fractionSide.SetValues(numericSideWhole, numericSideNumerator, sideB)
      _fractionHypotenuse.SetValues(numericHypWhole, numericHypNumerator, sideC)

      ' Set the missing value fraction
      Select Case valueSet.MissingSide
        ' The answer is cloned before the label is masked, so it keeps the real length. Masking
        ' first would store the ? symbol as the answer.
        Case 0  ' base
          _fractionMissingSide = DirectCast(_fractionBase.Clone, XFractionLabel)
          ' Mask the values of the base with the ? and numbers
          _fractionBase.Numerator.Text = My.Resources.SymbolNumber
          _fractionBase.Denominator.Text = My.Resources.SymbolNumber
          _fractionBase.CardinalNumber.Text = My.Resources.SymbolQuestionMark
        Case 1  ' side
          _fractionMissingSide = DirectCast(_fractionSide.Clone, XFractionLabel)
          ' Mask the values of the side with the ? and numbers
          _fractionSide.Numerator.Text = My.Resources.SymbolNumber
          _fractionSide.Denominator.Text = My.Resources.SymbolNumber
          _fractionSide.CardinalNumber.Text = My.Resources.SymbolQuestionMark
        Case 2  ' hypotenuse
          _fractionMissingSide = DirectCast(_fractionHypotenuse.Clone, XFractionLabel)
          ' Mask the values of the hypotenuse with the ? and numbers
          _fractionHypotenuse.Numerator.Text = My.Resources.SymbolNumber
          _fractionHypotenuse.Denominator.Text = My.Resources.SymbolNumber
          _fractionHypotenuse.CardinalNumber.Text = My.Resources.SymbolQuestionMark
      End Select

    End Sub

    '**************************************************************************
    '*    AcquireValueForMissingSide
    '*    
    '*    Used by other members to get the component that is acting as the measure for 
    '*    the shape
    '*    
    '*    Preconditions:
    '*       valueSet is available
    '*    Postconditions:
    '*       Value is returned to the caller
    '**************************************************************************
    Public Overrides Function AcquireValueForMissingSide() As XFractionLabel
      ' Returns the label captured in SetValues before masking, so it carries the hidden side's
      ' length rather than ?. Until SetValues matches a case, it is the label created with the
      ' field.
      Return DirectCast(_fractionMissingSide.Clone(), XFractionLabel)
    End Function

    '**************************************************************************
    '*    SetMeasurementUnit
    '*    
    '*    Sets the measurement unit to the components composing the shape
    '*    
    '*    Preconditions:
    '*       Function is called
    '*    Postconditions:
    '*       Measurement unit is set to the components
    '*    Notes:
    '*       Code assumes that invalid units has been eliminated
    '*             -no validation executed
    '**************************************************************************
    Public Overrides Sub SetMeasurementUnit(ByVal measurementUnit As String)
      ' Only the three drawn labels get the unit. _fractionMissingSide is not changed here.
      _fractionBase.Unit.Text = measurementUnit
      _fractionSide.Unit.Text = measurementUnit
      _fractionHypotenuse.Unit.Text = measurementUnit
    End Sub


    '****************************************************************************
    '*    RefreshStructureFormat
    '*    
    '*    Refreshes the structure format (font, font-size, color, keyColor, lineColor)
    '*    
    '*    Preconditions:
    '*       (OK) Property is set
    '*    Postconditions:
    '*       (OK) Structure format is set
    '*    Notes:
    '****************************************************************************
    Public Overrides Sub RefreshStructureFormat(ByVal font As System.Drawing.Font, _
                                                ByVal reducedFont As System.Drawing.Font, _
                                                ByVal color As System.Drawing.Color, _
                                                ByVal keyColor As System.Drawing.Color, _
                                                ByVal lineColor As System.Drawing.Color)

      If font Is Nothing Then
        ' A missing font falls back to Arial 12 regular. Only the three drawn labels are restyled.
        font = FontUtilities.GetSafeWorksheetFont("Arial", 12, System.Drawing.FontStyle.Regular)
      End If
      Me.LineColor = lineColor
      Me.Color = color
      _lineBase.Color = lineColor
      _lineSide.Color = lineColor
      _lineHypotenuse.Color = lineColor
      _fractionBase.Update(font, reducedFont, color, keyColor)
      _fractionSide.Update(font, reducedFont, color, keyColor)
      _fractionHypotenuse.Update(font, reducedFont, color, keyColor)
    End Sub

    '**********************************************************************
    '*    CalculateDimensions()
    '*    
    '*    Calculates the dimensions of the shape components, the width, the height and
    '*    the distances to the lines and components
    '*    
    '*    Preconditions:
    '*       Width, Height, Top, Left, Color and unit are available
    '*    Postconditions:
    '*       Shape dimensions are calculated
    '*    Notes
    '*       This should ALWAYS be called before any other methods since other methods rely
    '*       on already calculated outside measurements.
    '**********************************************************************
    Public Overrides Sub CalculateDimensions()

      'Pass down to the child component
      _fractionBase.CalculateDimensions()
      ' The labels must be measured here, before SetLocationLeft and SetLocationTop, because those
      ' place the labels using their Width and Height.
      _fractionSide.CalculateDimensions()
      _fractionHypotenuse.CalculateDimensions()

      ' The outer size is the triangle's box alone. The label sizes computed above are not added
      ' to it.
      CalculateWidth()
      CalculateHeight()

    End Sub

    '*************************************************************************************************
    '*    CalculateWidth
    '*    
    '*    Calculates the outer width of the polygonal design
    '*    
    '*    Preconditions:
    '*       (OK) Properties set
    '*    Postconditions:
    '*       (OK) Outer width is obtained
    '*************************************************************************************************
    Private Sub CalculateWidth()
      OuterWidth = Width
    End Sub

    '*************************************************************************************************
    '*    CalculateHeight
    '*    
    '*    Calculates the outer height of the polygonal design
    '*    
    '*    Preconditions:
    '*       (OK) Properties set
    '*    Postconditions:
    '*       (OK) Outer height is obtained
    '*************************************************************************************************
    Private Sub CalculateHeight()
      OuterHeight = Height
    End Sub

    '*********************************************************************************************
    '*    SetLocationLeft
    '*    
    '*    Sets the left location of the default/starting Shape/components
    '*    This method is executed on the Shape class Left property assignment
    '*    Computes for each specified locations and sets the locations/measurements
    '*    of the shape and its components.
    '*    
    '*    Preconditions:
    '*       (OK) all dimensions are calculated
    '*    Postconditions:
    '*       (OK) all measured object and components' Left positions are set/calculated
    '*********************************************************************************************
    Public Overrides Sub SetLocationLeft(ByVal left As Integer)
      Me.Left = left

      ' Determine base, side and hypotenuse, set them
      ' Lines next
      ' Adjust for half width and height of measurement box

      _lineBase.X1 = left
      ' The base lies along the bottom edge and the side along the right edge. The hypotenuse's
      ' X1/X2 pair with SetLocationTop's Y1 at the bottom and Y2 at the top. Both location methods
      ' must run before Draw.
      _lineBase.X2 = left + Width
      _lineSide.X1 = left + Width
      _lineSide.X2 = left + Width
      _lineHypotenuse.X1 = left
      _lineHypotenuse.X2 = left + Width

      ' The side label's right edge touches the side line. The base label is centred: Width 200
      ' and a 40-wide label give left + 80. The hypotenuse label ends at the horizontal midpoint
      ' (left + 60 to left + 100), so with the top placement its bottom-right corner meets the
      ' hypotenuse's midpoint and the label sits outside the triangle.
      _fractionSide.SetHorizontalLeft(left + Width - _fractionSide.Width)
      _fractionBase.SetHorizontalLeft(left + (Width \ 2) - (_fractionBase.Width \ 2))
      _fractionHypotenuse.SetHorizontalLeft(left + (Width \ 2) - _fractionHypotenuse.Width)
    End Sub

    '*********************************************************************************************
    '*    SetLocationTop
    '*    
    '*    Sets the top location of the default/starting Shape/components
    '*    This method is executed on the Shape class Top property assignment
    '*    Computes for each specified locations and sets the locations/measurements
    '*    of the shape and its components.
    '*    Note:
    '*       (OK) Accounts for the Height of the components as pertains to their positioning
    '*            and location with regards to the lines
    '*    
    '*    Preconditions:
    '*       (OK) all dimensions are calculated
    '*    Postconditions:
    '*       (OK) all measured object and components' Top positions are set/calculated
    '*********************************************************************************************
    Public Overrides Sub SetLocationTop(ByVal top As Integer)
      Me.Top = top

      _lineBase.Y1 = top + Height
      _lineBase.Y2 = top + Height
      _lineSide.Y1 = top
      _lineSide.Y2 = top + Height
      _lineHypotenuse.Y1 = top + Height
      _lineHypotenuse.Y2 = top

      ' The side label starts at half height, just inside the right edge. CInt rounds halves to
      ' even, while \ below truncates. For an odd height the two midpoints can differ by one: with
      ' top 0 and Height 151, this gives 76 and the line below gives 75.
      _fractionSide.SetLocationTop(CInt(top + (Height * 0.5)))
      ' The base label's bottom sits on the base line, inside the triangle.
      _fractionBase.SetLocationTop(top + (Height - _fractionBase.Height))
      ' The hypotenuse label's bottom edge is at half height, the level of the hypotenuse's
      ' midpoint.
      _fractionHypotenuse.SetLocationTop(top + ((Height \ 2) - _fractionHypotenuse.Height))

    End Sub

    ''' <summary>
    ''' Shifts every line and drawn label by the offset without recomputing positions, so it must
    ''' cover the same parts SetLocationLeft places. _fractionMissingSide is not moved.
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

    ''' <summary>
    ''' Shifts the same parts as SetLocationTop places, by the offset, without recomputing.
    ''' </summary>
    Public Overrides Sub AdjustLocationTop(ByVal topAdjustment As Integer)
      Top += topAdjustment
      _lineBase.AdjustLocationTop(topAdjustment)
      _lineSide.AdjustLocationTop(topAdjustment)
      _lineHypotenuse.AdjustLocationTop(topAdjustment)
      _fractionSide.AdjustLocationTop(topAdjustment)
      _fractionBase.AdjustLocationTop(topAdjustment)
      _fractionHypotenuse.AdjustLocationTop(topAdjustment)
    End Sub

    '*************************************************************************************************
    '*    SetColor
    '*    
    '*    Applies/sets the Color to be used by all components
    '*    
    '*    Preconditions:
    '*       (OK) Color property is OK
    '*    Postconditions:
    '*       (OK) Color is applied
    '*************************************************************************************************
    Public Overrides Sub SetColor(ByVal color As System.Drawing.Color)
      Me.Color = color
      _fractionSide.SetColor(color)
      _fractionBase.SetColor(color)
      _fractionHypotenuse.SetColor(color)
    End Sub

    '*********************************************************************************************
    '*    Draw
    '*    
    '*    Draws and renders the shape to the specified graphics object
    '*    
    '*    Preconditions:
    '*       (OK) dimensions and measurements are OK
    '*       (OK) Graphics object is OK
    '*    Postconditions:
    '*       (OK) shape is drawn to graphics object
    '*********************************************************************************************
    Public Overrides Sub Draw(ByVal graphics As System.Drawing.Graphics, _
                              ByVal offsetLeft As Integer, ByVal offsetTop As Integer, _
                              ByVal zoom As Single, ByVal myStringFormat As StringFormat, _
                              ByVal drawKey As Boolean)
      'Draw the lines
      _lineBase.Draw(graphics, offsetLeft, offsetTop, zoom)
      _lineSide.Draw(graphics, offsetLeft, offsetTop, zoom)
      _lineHypotenuse.Draw(graphics, offsetLeft, offsetTop, zoom)

      ' Pass the data to shape structure items' draw method for rendering
      _fractionSide.Draw(graphics, offsetLeft, offsetTop, zoom, myStringFormat, drawKey)
      ' The labels are drawn after the lines so they paint over them. The hidden side's label
      ' shows ? here, and the answer label is never drawn.
      _fractionBase.Draw(graphics, offsetLeft, offsetTop, zoom, myStringFormat, drawKey)
      _fractionHypotenuse.Draw(graphics, offsetLeft, offsetTop, zoom, myStringFormat, drawKey)

    End Sub

    '******************************************************************************
    '*    Clone
    '*    
    '*    Implements ICloneable interface
    '*    
    '*    Preconditions:
    '*       (OK) Clone is called
    '*    Postconditions:
    '*       (OK) Clone is executed
    '******************************************************************************
    Public Overrides Function Clone() As Object
      Dim clonedObject As ShapeTriangleRightFlip
      ' MemberwiseClone leaves every child field pointing at this object's instances. Each drawn
      ' part is replaced with the result of its own Clone. _fractionMissingSide stays shared, but
      ' SetValues replaces it rather than editing it, and AcquireValueForMissingSide returns a
      ' clone of it.
      clonedObject = DirectCast(MemberwiseClone(), ShapeTriangleRightFlip)
      ' Deep clone the components
      clonedObject._lineBase = DirectCast(_lineBase.Clone(), XLine)
      clonedObject._lineSide = DirectCast(_lineSide.Clone(), XLine)
      clonedObject._lineHypotenuse = DirectCast(_lineHypotenuse.Clone(), XLine)
      clonedObject._fractionSide = DirectCast(_fractionSide.Clone(), XFractionLabel)
      clonedObject._fractionBase = DirectCast(_fractionBase.Clone(), XFractionLabel)
      clonedObject._fractionHypotenuse = DirectCast(_fractionHypotenuse.Clone(), XFractionLabel)
      Return clonedObject
    End Function

  End Class

End Namespace
