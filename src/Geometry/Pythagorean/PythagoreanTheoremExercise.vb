' Builds a right-triangle exercise from a value set. The value-set constructor picks a plain or
' mirrored triangle shape, passes it the values, and keeps a copy of the hidden side's value as
' the answer. Layout then runs in order: RefreshStructureFormat applies fonts and colors,
' CalculateDimensions measures the parts, and SetLocationLeft and SetLocationTop place the shape
' with the answer label, value and line beneath it. Draw paints the answer label and value only
' when the key is drawn. The Adjust methods shift every part by the same amount, so the layout
' holds without being measured again.
Imports ZallaLor.MathResourceStudio5.Components

Namespace Geometry.Pythagorean
Public Class PythagoreanTheoremExercise
    Inherits Items.Exercise

    ''' <summary>
    ''' Supplies the shape's size, orientation, missing side and unit. The parameterless constructor
    ''' keeps this default set and creates no shape.
    ''' </summary>
    Private _valueSet As New PythagoreanTheoremValueSet

    ''' <summary>
    ''' Assigned only in UpdateValues, so layout, drawing and cloning all need the value-set
    ''' constructor to have run first.
    ''' </summary>
    Private _shape As Shape
    ''' <summary>
    ''' UpdateValues replaces this with a copy of the shape's missing-side value, so it holds the
    ''' real number while the shape's own label for that side shows placeholders.
    ''' </summary>
    Private _fractionAnswer As New XFractionLabel
    Private _labelAnswer As New XLabel
    Private _lineAnswer As New XLine

#Region "Constructor"

    Public Sub New()
        MyBase.New()
    End Sub

    Public Sub New(ByVal valueSet As PythagoreanTheoremValueSet)
        MyBase.New()

        _valueSet = valueSet
        UpdateValues()
    End Sub

#End Region

#Region "Set Values"

    Private Sub UpdateValues()
        ' The value set holds the orientation: 0 gives the plain triangle and 1 the mirrored one.
        Dim int As Integer = If(_valueSet.Flipped, 1, 0)

        Select Case int
            Case 0 : _shape = New ShapeTriangleRight
            Case 1 : _shape = New ShapeTriangleRightFlip
        End Select

        ' SetValues must run before the answer is read, because that call fills in the
        ' missing-side value.
        _shape.SetValues(_valueSet)

        _fractionAnswer = _shape.AcquireValueForMissingSide()
    End Sub

#End Region

#Region "Create"

    Public Overrides Sub CreateStructure()
        _labelAnswer.Alignment = StringAlignment.Center
    End Sub

    Public Sub RefreshStructureFormat(ByVal font As Font, ByVal reducedFont As Font, ByVal color As Color, ByVal keyColor As Color, ByVal lineColor As Color)
        ' Falls back to a 12-point regular Arial worksheet font, and that font is also what the
        ' shape receives.
        If font Is Nothing Then font = FontUtilities.GetSafeWorksheetFont("Arial", 12, FontStyle.Regular)

        _shape.RefreshStructureFormat(font, reducedFont, color, keyColor, lineColor)
        _shape.SetMeasurementUnit(_valueSet.MeasurementUnit)


        ' Both color arguments are the key color, so the whole answer value is drawn in key color.
        _fractionAnswer.Update(font, reducedFont, keyColor, keyColor)
        _fractionAnswer.Unit.Text = _valueSet.MeasurementUnit

        _labelAnswer.Text = My.Resources.LabelSide
        _labelAnswer.Font = font
        _labelAnswer.Color = keyColor

        ' Uses the plain text color because Draw paints the line whenever it is visible, with or
        ' without the key.
        _lineAnswer.Color = color
    End Sub

#End Region

#Region "Calculate"

    ''' <summary>
    ''' The parts must be measured before their sizes are added up below. SetLocationLeft also reads
    ''' the label's measured width.
    ''' </summary>
    Public Overrides Sub CalculateDimensions()
        _shape.CalculateDimensions()
        _fractionAnswer.CalculateDimensions()
        _labelAnswer.CalculateDimensions()

        'calculate sizes
        CalculateInnerWidth()
        CalculateInnerHeight()
    End Sub

    Private Sub CalculateInnerWidth()
        Dim width = _shape.Width
        InnerWidth = width
        ' Adds the numbering column to the shape width, so a 120-wide shape with a 30-wide
        ' numbering area gives 150.
        OuterWidth = width + ExerciseNumberingAreaWidth
    End Sub

    Private Sub CalculateInnerHeight()
        ' Stacks the shape, the answer row and the answer line's Width, plus 2 units of spacing.
        InnerHeight = _shape.Height + _fractionAnswer.Height + _lineAnswer.Width + 2
    End Sub

#End Region

#Region "Set Location"

    Public Overrides Sub SetLocationLeft(ByVal left As Integer, ByVal columnWidth As Integer)
        MyBase.SetLocationLeft(left, columnWidth)

        ' The question starts right of the numbering area. The answer label lines up with the
        ' shape's left edge, and the value follows after a 2-unit gap.
        Dim xQuestion As Integer = left + ExerciseNumberingAreaWidth
        _shape.SetLocationLeft(xQuestion)

        _labelAnswer.Left = xQuestion
        _fractionAnswer.SetHorizontalLeft(xQuestion + _labelAnswer.ExactWidth + 2)

        ' The answer line runs from the question's left edge to the right edge of the column.
        _lineAnswer.X1 = left + ExerciseNumberingAreaWidth : _lineAnswer.X2 = left + columnWidth
    End Sub

    Public Overrides Sub SetLocationTop(ByVal top As Integer)
        MyBase.SetLocationTop(top)

        _shape.SetLocationTop(top)
        ' Puts the answer row 4 units below the shape. This must come before CardinalNumber.Top is
        ' read on the next line.
        _fractionAnswer.SetLocationTop(top + _shape.Height + 4)

        _labelAnswer.Top = _fractionAnswer.CardinalNumber.Top
        _lineAnswer.Y1 = _labelAnswer.Top + _labelAnswer.Height + 4 : _lineAnswer.Y2 = _lineAnswer.Y1
    End Sub

#End Region

#Region "Editing"

    Public Overrides Sub ApplyKeyColorChange(ByVal keyColor As Color)
        ' A key color change recolors only the answer parts, while a font color change recolors
        ' the shape and the answer line.
        _fractionAnswer.SetColor(keyColor)
        _labelAnswer.Color = keyColor
    End Sub

    Public Overrides Function Edit() As Boolean
        ' Shows an informational notice and returns False, so the caller treats the exercise as
        ' unchanged.
        MessageBox.Show(My.Resources.MessageNoEditor, My.Application.Info.ProductName, MessageBoxButtons.OK, MessageBoxIcon.Asterisk, MessageBoxDefaultButton.Button1, Utilities.GetMessageBoxOptions)

        Return False
    End Function

    Public Overrides Function AcquireFormattedSolution() As String
        ' The solution text is "S=" followed by the answer value's string form.
        Return "S=" & _fractionAnswer.ToString()
    End Function

    Public Overrides Sub SetAnswerLineVisibility(ByVal visible As Boolean)
        _lineAnswer.Visible = visible
    End Sub

#End Region

#Region "Properties"

    Public Overrides Sub ApplyFontColorChange(ByVal newColor As System.Drawing.Color)
        _shape.SetColor(newColor)
        _lineAnswer.Color = newColor
    End Sub

#End Region

#Region "Move"

    Public Overrides Sub AdjustLocationLeft(ByVal leftAdjustment As Integer)
        MyBase.AdjustLocationLeft(leftAdjustment)

        _shape.AdjustLocationLeft(leftAdjustment)
        _fractionAnswer.AdjustLocationLeft(leftAdjustment)
        _labelAnswer.Left += leftAdjustment
        _lineAnswer.X1 += leftAdjustment : _lineAnswer.X2 += leftAdjustment
    End Sub

    Public Overrides Sub AdjustLocationTop(ByVal topAdjustment As Integer)
        MyBase.AdjustLocationTop(topAdjustment)

        _shape.AdjustLocationTop(topAdjustment)
        _fractionAnswer.AdjustLocationTop(topAdjustment)
        _labelAnswer.Top += topAdjustment
        _lineAnswer.Y1 += topAdjustment : _lineAnswer.Y2 += topAdjustment
    End Sub

#End Region

#Region "Clone"

    Public Overrides Function Clone() As Object
        ' MemberwiseClone shares the reference fields, so each mutable part is replaced with its
        ' own clone and the copy can be moved or recolored without touching the original.
        Dim newPTEx As PythagoreanTheoremExercise = CType(Me.MemberwiseClone(), PythagoreanTheoremExercise)
        newPTEx._valueSet = CType(_valueSet.Clone(), PythagoreanTheoremValueSet)
        newPTEx._shape = CType(_shape.Clone(), Shape)
        newPTEx._fractionAnswer = CType(_fractionAnswer.Clone(), XFractionLabel)
        newPTEx._labelAnswer = CType(_labelAnswer.Clone(), XLabel)
        newPTEx._lineAnswer = CType(_lineAnswer.Clone(), XLine)


        newPTEx.ExerciseNumber = CType(ExerciseNumber.Clone(), XLabel)

        Return newPTEx
    End Function

#End Region

#Region "Draw"

    Public Overrides Sub Draw(ByVal graphics As Graphics, ByVal offsetLeft As Integer, ByVal offsetTop As Integer, _
                              ByVal zoom As Single, ByVal myStringFormat As StringFormat, ByVal drawKey As Boolean)

        ExerciseNumber.Draw(graphics, offsetLeft, offsetTop, zoom, myStringFormat, drawKey)

        _shape.Draw(graphics, offsetLeft, offsetTop, zoom, myStringFormat, drawKey)

        ' The answer label and value appear only when the key is drawn.
        If drawKey Then
            _labelAnswer.Draw(graphics, offsetLeft, offsetTop, zoom, myStringFormat, drawKey)
            _fractionAnswer.Draw(graphics, offsetLeft, offsetTop, zoom, myStringFormat, drawKey)
        End If

        If _lineAnswer.Visible Then _lineAnswer.Draw(graphics, offsetLeft, offsetTop, zoom)
    End Sub

#End Region

#Region "Write"

    Public Overrides Function WriteXml(ByVal writer As System.Xml.XmlTextWriter) As System.Xml.XmlTextWriter

        Return Nothing
    End Function

#End Region

End Class
End Namespace
