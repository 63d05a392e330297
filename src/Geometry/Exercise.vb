' Builds one perimeter-and-area worksheet exercise: a PerimeterAreaValueSet chooses and feeds a
' concrete Shape, the shape supplies the perimeter and area answers as fraction labels, and the
' exercise lays out the shape with a key row and an answer line beneath it. The normal call order
' is the valueSet constructor, CreateStructure, RefreshStructureFormat, CalculateDimensions,
' SetLocationLeft and SetLocationTop, and then Draw. Each later step reads state set by an earlier
' one, such as the shape created in UpdateValues or the widths measured in CalculateDimensions.
' The value set is written to and read from XML by attribute position, and Clone deep-copies the
' exercise so that copies can be moved and recoloured independently.
Imports ZallaLor.MathResourceStudio5.MyMath
Imports ZallaLor.MathResourceStudio5.Components
Imports ZallaLor.MathResourceStudio5.Settings
Imports ZallaLor.MathResourceStudio5.Math

Namespace Geometry

''' <summary>
''' Worksheet item that pairs one Shape with its perimeter and area key. Which key parts are drawn
''' is decided by mValueSet.Task, which can be Perimeter, Area or PerimeterArea.
''' </summary>
Public Class PerimeterAreaExercise
    Inherits ZallaLor.MathResourceStudio5.Items.Exercise

#Region "Private Attributes"

    'values
    Private mValueSet As PerimeterAreaValueSet = New PerimeterAreaValueSet

    'shape
    Private mShape As Shape

    'components
    Private mFractionPerimeter As XFractionLabel = New XFractionLabel
    ''' <summary>
    ''' Initial instances are placeholders; UpdateValues replaces both fraction labels with the ones
    ''' returned by the shape.
    ''' </summary>
    Private mFractionArea As XFractionLabel = New XFractionLabel
    Private mLabelPerimeter As XLabel = New XLabel 'the key word
    Private mLabelArea As XLabel = New XLabel 'the key word
    ''' <summary>
    ''' Horizontal rule under the key row where the pupil writes the answer; its visibility is
    ''' toggled by SetAnswerLineVisibility.
    ''' </summary>
    Private mLineAnswer As XLine = New XLine 'answer

#End Region

#Region "Constructors"

    ''' <summary>
    ''' Leaves mShape unassigned, because only UpdateValues creates a shape, and only the other
    ''' constructor calls UpdateValues.
    ''' </summary>
    Public Sub New()

    End Sub

    Public Sub New(ByVal valueSet As PerimeterAreaValueSet)
        mValueSet = valueSet
        ' Must run before any formatting, sizing or layout call, because those calls all go
        ' through mShape.
        UpdateValues()
    End Sub

#End Region

    Private Sub UpdateValues()
        ' Maps the stored shape-type key to a concrete Shape subclass. A key that matches no case
        ' leaves mShape unchanged.
        Select Case mValueSet.ShapeType
            Case "rectangle"
                mShape = New ShapeRectangle
            Case "triangleEquilateral"
                mShape = New ShapeTriangleEquilateral
            Case "triangleRight"
                mShape = New ShapeTriangleRight
            Case "triangleRightFlip"
                mShape = New ShapeTriangleRightFlip
            Case "triangleIsosceles"
                mShape = New ShapeTriangleIsosceles
            Case "triangleScalene"
                mShape = New ShapeTriangleScalene
            Case "shapeLA"
                mShape = New ShapeLA
            Case "shapeLB"
                mShape = New ShapeLB
            Case "parallelogram"
                mShape = New ShapeParallelogram
            Case "trapezoid"
                mShape = New ShapeTrapezoid
        End Select

        'set the shape values
        mShape.SetValues(mValueSet)

        'get the fractions
        mFractionPerimeter = mShape.AcquirePerimeter
        ' The perimeter and area answers come from the shape after SetValues, so they reflect the
        ' dimensions just loaded from the value set.
        mFractionArea = mShape.AcquireArea

    End Sub

    Public Overrides Sub CreateStructure()
        ' Centres the text inside the key-word labels; their positions are set later in
        ' SetLocationLeft and SetLocationTop.
        mLabelPerimeter.Alignment = StringAlignment.Center
        mLabelArea.Alignment = StringAlignment.Center
    End Sub

    ''' <summary>
    ''' Pushes fonts, colours and units down to the shape and the key items; it must run after
    ''' UpdateValues and before CalculateDimensions, since sizes depend on the fonts set here.
    ''' </summary>
    Public Sub RefreshStructureFormat(ByVal font As Font, ByVal reducedFont As Font, ByVal color As Color, ByVal keyColor As Color, ByVal lineColor As Color, ByVal showHeight As Boolean)

        If font Is Nothing Then
            ' Falls back to 12-point regular Arial when no font is supplied; reducedFont gets no
            ' such fallback.
            font = FontUtilities.GetSafeWorksheetFont("Arial", 12.0!, System.Drawing.FontStyle.Regular)
        End If

        'set the flag to display the height for area on the shape
        mShape.ShowHeightForArea = showHeight

        'set is area task var in shape
        If mValueSet.Task = PerimeterAreaTaskEnumeration.Area Or mValueSet.Task = PerimeterAreaTaskEnumeration.PerimeterArea Then
            ' The shape is told whether area is asked (Area or PerimeterArea), so it can adapt
            ' what it shows for an area task.
            mShape.IsAreaTask = True
        Else
            mShape.IsAreaTask = False
        End If

        'set the shape format
        mShape.RefreshStructureFormat(font, reducedFont, color, keyColor, lineColor)

        'set the shape measurement unit
        mShape.SetMeasurementUnit(mValueSet.MeasurementUnit)

        ' Both the foreground and the key arguments receive keyColor, so the whole answer fraction
        ' is drawn in the key colour.
        mFractionPerimeter.Update(font, reducedFont, keyColor, keyColor)
        mFractionArea.Update(font, reducedFont, keyColor, keyColor)

        mFractionPerimeter.Unit.Text = mValueSet.MeasurementUnit
        ' Chr(178) is the superscript-two character in Latin-1 based code pages, so a unit of cm
        ' reads cm² for the area answer.
        mFractionArea.Unit.Text = mValueSet.MeasurementUnit & Chr(178)

        mLabelPerimeter.Text = My.Resources.LabelPerimeter
        mLabelPerimeter.Font = font
        mLabelPerimeter.Color = keyColor
        mLabelArea.Text = My.Resources.LabelArea
        mLabelArea.Font = font
        mLabelArea.Color = keyColor

        ' The answer line takes the ordinary text colour, not the key colour, because it is part
        ' of the question, not the answer.
        mLineAnswer.Color = color

    End Sub

    ''' <summary>
    ''' Children are measured first because CalculateInnerWidth and CalculateInnerHeight read the
    ''' shape and fraction sizes set here.
    ''' </summary>
    Public Overrides Sub CalculateDimensions()
        mShape.CalculateDimensions()
        mFractionPerimeter.CalculateDimensions()
        mFractionArea.CalculateDimensions()
        mLabelPerimeter.CalculateDimensions()
        mLabelArea.CalculateDimensions()
        CalculateInnerWidth()
        CalculateInnerHeight()
    End Sub

    Private Sub CalculateInnerWidth()

        Dim tempWidth As Integer
        tempWidth = mShape.Width
        ' Only the shape's width counts towards the inner width; the key row is not measured, so a
        ' wide key can extend past it.
        Me.InnerWidth = tempWidth
        ' The outer width adds the left strip reserved for the exercise number.
        Me.OuterWidth = tempWidth + ExerciseNumberingAreaWidth

    End Sub

    Private Sub CalculateInnerHeight()
        ' Stacks the shape, the key row and the answer line, and adds the same 2-pixel gap that
        ' SetLocationTop leaves between shape and fractions. The perimeter fraction's height is
        ' used even for an area-only task.
        Me.InnerHeight = mShape.Height + mFractionPerimeter.Height + mLineAnswer.Width + 2
    End Sub

    ''' <summary>
    ''' Lays out everything horizontally within the column that starts at left, after the numbering
    ''' strip.
    ''' </summary>
    Public Overrides Sub SetLocationLeft(ByVal left As Integer, ByVal columnWidth As Integer)

        MyBase.SetLocationLeft(left, columnWidth)

        Dim tempLeft As Integer = left + Me.ExerciseNumberingAreaWidth

        ' Indents the shape by a quarter of the spare column width. For example, with columnWidth
        ' 400 and a shape 200 wide, the shape starts 50 pixels after the numbering strip. A shape
        ' wider than the column gives a negative indent.
        mShape.SetLocationLeft(tempLeft + ((columnWidth - mShape.Width) \ 4))

        ' Each key word is followed directly by its fraction; only the labels for the asked task
        ' are positioned, and Draw also shows only those.
        Select Case mValueSet.Task
            Case PerimeterAreaTaskEnumeration.Perimeter

                mLabelPerimeter.Left = tempLeft
                mFractionPerimeter.SetHorizontalLeft(tempLeft + mLabelPerimeter.Width)

            Case PerimeterAreaTaskEnumeration.Area

                mLabelArea.Left = tempLeft
                mFractionArea.SetHorizontalLeft(tempLeft + mLabelArea.Width)

            Case PerimeterAreaTaskEnumeration.PerimeterArea

                mLabelPerimeter.Left = tempLeft
                tempLeft = tempLeft + mLabelPerimeter.Width
                mFractionPerimeter.SetHorizontalLeft(tempLeft)
                ' Leaves an 8-pixel gap before the area part. With tempLeft 30, a label 20 wide
                ' and a fraction 40 wide, the perimeter fraction starts at 50 and the area label
                ' at 98.
                tempLeft = tempLeft + mFractionPerimeter.Width + 4 + 4
                mLabelArea.Left = tempLeft
                tempLeft = tempLeft + mLabelArea.Width
                mFractionArea.SetHorizontalLeft(tempLeft)
        End Select

        ' The answer line runs from the end of the numbering strip to the column's right edge,
        ' regardless of the shape's width.
        mLineAnswer.X1 = left + Me.ExerciseNumberingAreaWidth
        mLineAnswer.X2 = left + columnWidth

    End Sub

    Public Overrides Sub SetLocationTop(ByVal top As Integer)

        MyBase.SetLocationTop(top)

        ' The shape sits at the top of the exercise, and the key row starts 2 pixels below the
        ' shape's height.
        mShape.SetLocationTop(top)
        mFractionPerimeter.SetLocationTop(top + mShape.Height + 2)
        mFractionArea.SetLocationTop(top + mShape.Height + 2)
        ' Each key word is aligned with the top of its fraction's whole-number part rather than
        ' the fraction's top, so word and number share a baseline region.
        mLabelPerimeter.Top = mFractionPerimeter.CardinalNumber.Top
        mLabelArea.Top = mFractionArea.CardinalNumber.Top
        ' The answer line goes 4 pixels below the perimeter label's bottom edge, even for an
        ' area-only task. Setting Y2 equal to Y1 keeps it horizontal.
        mLineAnswer.Y1 = mLabelPerimeter.Top + mLabelPerimeter.Height + 4
        mLineAnswer.Y2 = mLineAnswer.Y1

    End Sub

    ''' <summary>
    ''' Recolours only the key parts; the shape and the answer line keep the font colour, which
    ''' ApplyFontColorChange controls.
    ''' </summary>
    Public Overrides Sub ApplyKeyColorChange(ByVal keyColor As System.Drawing.Color)
        mFractionPerimeter.SetColor(keyColor)
        mFractionArea.SetColor(keyColor)
        mLabelPerimeter.Color = keyColor
        mLabelArea.Color = keyColor
    End Sub

    Public Overrides Function Edit() As Boolean

        ' Shows only an information message that this item has no editor. The function sets no
        ' return value, so it yields the Boolean default False.
        MessageBox.Show(My.Resources.MessageNoEditor, My.Application.Info.ProductName, MessageBoxButtons.OK, MessageBoxIcon.Information, MessageBoxDefaultButton.Button1, Utilities.GetMessageBoxOptions())

    End Function

    ''' <summary>
    ''' Builds the plain-text answer for the solutions listing, for example "P=12  A=9" with two
    ''' spaces between the parts. A task outside the three cases gives an empty string.
    ''' </summary>
    Public Overrides Function AcquireFormattedSolution() As String

        Dim sol As String = String.Empty

        Select Case mValueSet.Task
            Case PerimeterAreaTaskEnumeration.Perimeter
                sol = "P=" & mFractionPerimeter.ToString
            Case PerimeterAreaTaskEnumeration.Area
                sol = "A=" & mFractionArea.ToString
            Case PerimeterAreaTaskEnumeration.PerimeterArea
                sol = "P=" & mFractionPerimeter.ToString & "  " & "A=" & mFractionArea.ToString
        End Select

        Return sol

    End Function

    Public Overrides Sub SetAnswerLineVisibility(ByVal visible As Boolean)
        mLineAnswer.Visible = visible
    End Sub

    ''' <summary>
    ''' Changes the colour of the shape and the answer line only; key labels and fractions stay in
    ''' the key colour.
    ''' </summary>
    Public Overrides Sub ApplyFontColorChange(ByVal newColor As System.Drawing.Color)
        mShape.SetColor(newColor)
        mLineAnswer.Color = newColor
    End Sub

    ''' <summary>
    ''' Shifts every positioned element by the same offset, so the layout computed in
    ''' SetLocationLeft keeps its internal spacing.
    ''' </summary>
    Public Overrides Sub AdjustLocationLeft(ByVal leftAdjustment As Integer)
        MyBase.AdjustLocationLeft(leftAdjustment)
        mShape.AdjustLocationLeft(leftAdjustment)
        mFractionPerimeter.AdjustLocationLeft(leftAdjustment)
        mFractionArea.AdjustLocationLeft(leftAdjustment)
        mLabelPerimeter.Left += leftAdjustment
        mLabelArea.Left += leftAdjustment
        mLineAnswer.X1 += leftAdjustment
        mLineAnswer.X2 += leftAdjustment
    End Sub

    ''' <summary>
    ''' Vertical counterpart of AdjustLocationLeft; every element, including both answer-line ends,
    ''' moves together.
    ''' </summary>
    Public Overrides Sub AdjustLocationTop(ByVal topAdjustment As Integer)
        MyBase.AdjustLocationTop(topAdjustment)
        mShape.AdjustLocationTop(topAdjustment)
        mFractionPerimeter.AdjustLocationTop(topAdjustment)
        mFractionArea.AdjustLocationTop(topAdjustment)
        mLabelPerimeter.Top += topAdjustment
        mLabelArea.Top += topAdjustment
        mLineAnswer.Y1 += topAdjustment
        mLineAnswer.Y2 += topAdjustment
    End Sub

    Public Overrides Function Clone() As Object

        ' MemberwiseClone copies fields by reference, so each mutable child is replaced below with
        ' its own clone. Otherwise moving or recolouring the copy would also change this exercise.
        Dim temp As PerimeterAreaExercise = Me.MemberwiseClone

        temp.mValueSet = _
            mValueSet.Clone
        temp.mShape = _
            mShape.Clone
        temp.mFractionPerimeter = _
            mFractionPerimeter.Clone
        temp.mFractionArea = _
            mFractionArea.Clone
        temp.mLabelPerimeter = _
            mLabelPerimeter.Clone
        temp.mLabelArea = _
            mLabelArea.Clone
        temp.mLineAnswer = _
            mLineAnswer.Clone
        ' The exercise number is inherited state, but it is cloned too so that renumbering the
        ' copy leaves this one intact.
        temp.ExerciseNumber = _
            ExerciseNumber.Clone

        Return temp

    End Function

    ''' <summary>
    ''' Draws the number and the shape every time. The key words and fractions are drawn only when
    ''' drawKey is set, and then only those belonging to the task.
    ''' </summary>
    Public Overrides Sub Draw(ByVal graphics As System.Drawing.Graphics, ByVal offsetLeft As Integer, ByVal offsetTop As Integer, ByVal zoom As Single, ByVal myStringFormat As System.Drawing.StringFormat, ByVal drawKey As Boolean)

        ExerciseNumber.Draw(graphics, offsetLeft, offsetTop, zoom, myStringFormat, drawKey)

        mShape.Draw(graphics, offsetLeft, offsetTop, zoom, myStringFormat, drawKey)

        If drawKey Then
            ' Perimeter parts show for Perimeter and PerimeterArea tasks, matching the labels that
            ' SetLocationLeft positioned.
            If mValueSet.Task = PerimeterAreaTaskEnumeration.Perimeter Or mValueSet.Task = PerimeterAreaTaskEnumeration.PerimeterArea Then
                mLabelPerimeter.Draw(graphics, offsetLeft, offsetTop, zoom, myStringFormat, drawKey)
                mFractionPerimeter.Draw(graphics, offsetLeft, offsetTop, zoom, myStringFormat, drawKey)
            End If
            If mValueSet.Task = PerimeterAreaTaskEnumeration.Area Or mValueSet.Task = PerimeterAreaTaskEnumeration.PerimeterArea Then
                mLabelArea.Draw(graphics, offsetLeft, offsetTop, zoom, myStringFormat, drawKey)
                mFractionArea.Draw(graphics, offsetLeft, offsetTop, zoom, myStringFormat, drawKey)
            End If
        End If

        ' The answer line is drawn without the string format or key flag, so only visibility and
        ' zoom affect it.
        If mLineAnswer.Visible Then
            mLineAnswer.Draw(graphics, offsetLeft, offsetTop, zoom)
        End If

    End Sub

    Public Overrides Function WriteXml(ByVal writer As System.Xml.XmlTextWriter) As System.Xml.XmlTextWriter
        Return Nothing
    End Function

End Class

''' <summary>
''' Plain settings record that describes one exercise: the shape type, its size limits, value
''' ranges, fraction numerators and denominators, the task and the unit. It has XML round-tripping
''' and a shallow clone.
''' </summary>
Public Class PerimeterAreaValueSet
    Implements ICloneable

    'SHAPE

    Private _shapeType As String
    ''' <summary>
    ''' Holds the string key that UpdateValues matches against its fixed list of shape names, such
    ''' as "rectangle" or "trapezoid".
    ''' </summary>
    Public Property ShapeType() As String
        Get
            Return _shapeType
        End Get
        Set(ByVal value As String)
            _shapeType = value
        End Set
    End Property

    Private _shapeWidth As Integer
    Public Property ShapeWidth() As Integer
        Get
            Return _shapeWidth
        End Get
        Set(ByVal value As Integer)
            _shapeWidth = value
        End Set
    End Property

    Private _maxWidth As Integer
    Public Property MaxWidth() As Integer
        Get
            Return _maxWidth
        End Get
        Set(ByVal value As Integer)
            _maxWidth = value
        End Set
    End Property

    Private _maxHeight As Integer
    Public Property MaxHeight() As Integer
        Get
            Return _maxHeight
        End Get
        Set(ByVal value As Integer)
            _maxHeight = value
        End Set
    End Property

    Private _shapeHeight As Integer
    Public Property ShapeHeight() As Integer
        Get
            Return _shapeHeight
        End Get
        Set(ByVal value As Integer)
            _shapeHeight = value
        End Set
    End Property

    Private _valuesAdjustment As Decimal
    Public Property ValuesAdjustment() As Decimal
        Get
            Return _valuesAdjustment
        End Get
        Set(ByVal value As Decimal)
            _valuesAdjustment = value
        End Set
    End Property

    Private _unitValueLow As Integer
    Public Property UnitValueLow() As Integer
        Get
            Return _unitValueLow
        End Get
        Set(ByVal value As Integer)
            _unitValueLow = value
        End Set
    End Property

    Private _unitValueHigh As Integer
    Public Property UnitValueHigh() As Integer
        Get
            Return _unitValueHigh
        End Get
        Set(ByVal value As Integer)
            _unitValueHigh = value
        End Set
    End Property

    Private _cutVertical As Decimal
    Public Property CutVertical() As Decimal
        Get
            Return _cutVertical
        End Get
        Set(ByVal value As Decimal)
            _cutVertical = value
        End Set
    End Property

    Private _cutHorizontal As Decimal
    Public Property CutHorizontal() As Decimal
        Get
            Return _cutHorizontal
        End Get
        Set(ByVal value As Decimal)
            _cutHorizontal = value
        End Set
    End Property

    Private _fractionalValues As PerimeterAreaFractionalEnumeration
    Public Property FractionalValues() As PerimeterAreaFractionalEnumeration
        Get
            Return _fractionalValues
        End Get
        Set(ByVal value As PerimeterAreaFractionalEnumeration)
            _fractionalValues = value
        End Set
    End Property

    Private _den1 As Integer
    Public Property Denominator1() As Integer
        Get
            Return _den1
        End Get
        Set(ByVal value As Integer)
            _den1 = value
        End Set
    End Property

    Private _num1 As Integer
    Public Property Numerator1() As Integer
        Get
            Return _num1
        End Get
        Set(ByVal value As Integer)
            _num1 = value
        End Set
    End Property

    Private _den2 As Integer
    Public Property Denominator2() As Integer
        Get
            Return _den2
        End Get
        Set(ByVal value As Integer)
            _den2 = value
        End Set
    End Property

    Private _num2 As Integer
    Public Property Numerator2() As Integer
        Get
            Return _num2
        End Get
        Set(ByVal value As Integer)
            _num2 = value
        End Set
    End Property

    Private _den3 As Integer
    Public Property Denominator3() As Integer
        Get
            Return _den3
        End Get
        Set(ByVal value As Integer)
            _den3 = value
        End Set
    End Property

    Private _num3 As Integer
    Public Property Numerator3() As Integer
        Get
            Return _num3
        End Get
        Set(ByVal value As Integer)
            _num3 = value
        End Set
    End Property

    Private _den4 As Integer
    Public Property Denominator4() As Integer
        Get
            Return _den4
        End Get
        Set(ByVal value As Integer)
            _den4 = value
        End Set
    End Property

    Private _num4 As Integer
    Public Property Numerator4() As Integer
        Get
            Return _num4
        End Get
        Set(ByVal value As Integer)
            _num4 = value
        End Set
    End Property

    Private _task As PerimeterAreaTaskEnumeration
    Public Property Task() As PerimeterAreaTaskEnumeration
        Get
            Return _task
        End Get
        Set(ByVal value As PerimeterAreaTaskEnumeration)
            _task = value
        End Set
    End Property

    ''' <summary>
    ''' Starts empty rather than Nothing, so the unit text on the answer fractions is blank when no
    ''' unit is chosen.
    ''' </summary>
    Private _measurementUnit As String = String.Empty
    Public Property MeasurementUnit() As String
        Get
            Return _measurementUnit
        End Get
        Set(ByVal value As String)
            _measurementUnit = value
        End Set
    End Property


    Private _showHeight As Boolean
    Public Property ShowHeight() As Boolean
        Get
            Return _showHeight
        End Get
        Set(ByVal value As Boolean)
            _showHeight = value
        End Set
    End Property

    ''' <summary>
    ''' Writes one valueSet element with seventeen attributes. ReadXml reads them back by position,
    ''' not by name, so adding or reordering an attribute here requires the same change there.
    ''' </summary>
    Public Function WriteXml(ByVal writer As System.Xml.XmlTextWriter) As System.Xml.XmlTextWriter

        If writer IsNot Nothing Then
            writer.WriteStartElement("valueSet")
            writer.WriteAttributeString("shapeType", Me.ShapeType)
            ' Invariant culture keeps numbers free of locale-specific grouping or decimal
            ' separators, so the files read back the same on any machine.
            writer.WriteAttributeString("shapeWidth", Me.ShapeWidth.ToString(System.Globalization.CultureInfo.InvariantCulture))
            writer.WriteAttributeString("shapeHeight", Me.ShapeHeight.ToString(System.Globalization.CultureInfo.InvariantCulture))
            writer.WriteAttributeString("valuesAdjustment", Me.ValuesAdjustment.ToString(System.Globalization.CultureInfo.InvariantCulture))
            ' Enum values are converted to text implicitly here, and ReadXml converts the text
            ' back implicitly to the enum.
            writer.WriteAttributeString("fractionalValues", Me.FractionalValues)
            writer.WriteAttributeString("task", Me.Task)
            writer.WriteAttributeString("measurementUnit", Me.MeasurementUnit)
            writer.WriteAttributeString("num1", Me.Numerator1.ToString(System.Globalization.CultureInfo.InvariantCulture))
            writer.WriteAttributeString("den1", Me.Denominator1.ToString(System.Globalization.CultureInfo.InvariantCulture))
            writer.WriteAttributeString("num2", Me.Numerator2.ToString(System.Globalization.CultureInfo.InvariantCulture))
            writer.WriteAttributeString("den2", Me.Denominator2.ToString(System.Globalization.CultureInfo.InvariantCulture))
            writer.WriteAttributeString("num3", Me.Numerator3.ToString(System.Globalization.CultureInfo.InvariantCulture))
            writer.WriteAttributeString("den3", Me.Denominator3.ToString(System.Globalization.CultureInfo.InvariantCulture))
            writer.WriteAttributeString("num4", Me.Numerator4.ToString(System.Globalization.CultureInfo.InvariantCulture))
            writer.WriteAttributeString("den4", Me.Denominator4.ToString(System.Globalization.CultureInfo.InvariantCulture))
            writer.WriteAttributeString("cutVertical", Me.CutVertical.ToString(System.Globalization.CultureInfo.InvariantCulture))
            writer.WriteAttributeString("cutHorizontal", Me.CutHorizontal.ToString(System.Globalization.CultureInfo.InvariantCulture))
            ' MaxWidth, MaxHeight, UnitValueLow, UnitValueHigh and ShowHeight are not written, so
            ' after ReadXml they keep their default values.
            writer.WriteEndElement()
        End If

        Return writer

    End Function

    ''' <summary>
    ''' Reads attributes strictly in the order WriteXml writes them. The Boolean results of the
    ''' moves are not checked, so the element must carry all seventeen attributes in that sequence.
    ''' </summary>
    Public Sub ReadXml(ByVal iterator As System.Xml.XPath.XPathNodeIterator)

        If iterator IsNot Nothing Then

            ' Each read moves the navigator one attribute further and assigns that value to the
            ' property in the matching slot.
            iterator.Current.MoveToFirstAttribute()
            Me.ShapeType = iterator.Current.Value

            iterator.Current.MoveToNextAttribute()
            ' The numeric helpers parse with the invariant culture, mirroring the invariant
            ' formatting used by WriteXml.
            Me.ShapeWidth = IntegerStringToInvariantInteger(iterator.Current.Value)

            iterator.Current.MoveToNextAttribute()
            Me.ShapeHeight = IntegerStringToInvariantInteger(iterator.Current.Value)

            iterator.Current.MoveToNextAttribute()
            Me.ValuesAdjustment = DecimalStringToInvariantDecimal(iterator.Current.Value)

            iterator.Current.MoveToNextAttribute()
            Me.FractionalValues = iterator.Current.Value

            iterator.Current.MoveToNextAttribute()
            Me.Task = iterator.Current.Value

            iterator.Current.MoveToNextAttribute()
            Me.MeasurementUnit = iterator.Current.Value

            iterator.Current.MoveToNextAttribute()
            Me.Numerator1 = IntegerStringToInvariantInteger(iterator.Current.Value)

            iterator.Current.MoveToNextAttribute()
            Me.Denominator1 = IntegerStringToInvariantInteger(iterator.Current.Value)

            iterator.Current.MoveToNextAttribute()
            Me.Numerator2 = IntegerStringToInvariantInteger(iterator.Current.Value)

            iterator.Current.MoveToNextAttribute()
            Me.Denominator2 = IntegerStringToInvariantInteger(iterator.Current.Value)

            iterator.Current.MoveToNextAttribute()
            Me.Numerator3 = IntegerStringToInvariantInteger(iterator.Current.Value)

            iterator.Current.MoveToNextAttribute()
            Me.Denominator3 = IntegerStringToInvariantInteger(iterator.Current.Value)

            iterator.Current.MoveToNextAttribute()
            Me.Numerator4 = IntegerStringToInvariantInteger(iterator.Current.Value)

            iterator.Current.MoveToNextAttribute()
            Me.Denominator4 = IntegerStringToInvariantInteger(iterator.Current.Value)

            iterator.Current.MoveToNextAttribute()
            Me.CutVertical = DecimalStringToInvariantDecimal(iterator.Current.Value)

            iterator.Current.MoveToNextAttribute()
            Me.CutHorizontal = DecimalStringToInvariantDecimal(iterator.Current.Value)

        End If

    End Sub

    Public Function Clone() As Object Implements System.ICloneable.Clone

        ' A shallow copy is a full copy here because every field is a value type, an enum or a
        ' string.
        Return Me.MemberwiseClone

    End Function

End Class

''' <summary>
''' Base contract for every drawable shape. The exercise drives each shape through SetValues,
''' formatting, CalculateDimensions, positioning and Draw, and reads back its Width, Height and
''' answer fractions. The exercise sets ShowHeightForArea and IsAreaTask before calling
''' RefreshStructureFormat.
''' </summary>
MustInherit Public Class Shape
    Implements ICloneable

#Region "Public Properties"

    'SHAPE

    Public MustOverride Sub SetValues(ByVal valueSet As PerimeterAreaValueSet)

    ''' <summary>
    ''' Receives the unit text so the shape can label its side lengths in the same unit as the
    ''' answers.
    ''' </summary>
    Public MustOverride Sub SetMeasurementUnit(ByVal measurementUnit As String)

    Public MustOverride Sub RefreshStructureFormat(ByVal font As Font, ByVal reducedFont As Font, ByVal color As Color, ByVal keyColor As Color, ByVal lineColor As Color)

    Public MustOverride Sub CalculateDimensions()

    ''' <summary>
    ''' Returns the perimeter answer as a fraction label; the exercise keeps it as its own perimeter
    ''' key, so the value must be ready after SetValues.
    ''' </summary>
    Public MustOverride Function AcquirePerimeter() As XFractionLabel

    Public MustOverride Function AcquireArea() As XFractionLabel

    Public MustOverride Sub Draw(ByVal graphics As System.Drawing.Graphics, ByVal offsetLeft As Integer, ByVal offsetTop As Integer, ByVal zoom As Single, ByVal myStringFormat As System.Drawing.StringFormat, ByVal drawKey As Boolean)

    ''' <summary>
    ''' Each subclass must deep-copy its own parts, because PerimeterAreaExercise.Clone relies on
    ''' this call to separate the copy's shape from the original.
    ''' </summary>
    Public MustOverride Function Clone() As Object Implements System.ICloneable.Clone

    ''' <summary>
    ''' Receives an absolute left coordinate already adjusted for the numbering strip and the
    ''' quarter-width indent.
    ''' </summary>
    Public MustOverride Sub SetLocationLeft(ByVal left As Integer)

    Public MustOverride Sub SetLocationTop(ByVal top As Integer)

    Public MustOverride Sub AdjustLocationLeft(ByVal leftAdjustment As Integer)

    Public MustOverride Sub AdjustLocationTop(ByVal topAdjustment As Integer)

    Public MustOverride Sub SetColor(ByVal color As System.Drawing.Color)

    Private _name As String
    Public Property Name() As String
        Get
            Return _name
        End Get
        Set(ByVal value As String)
            _name = value
        End Set
    End Property

    Private _outerWidth As Integer
    Public Property OuterWidth() As Integer
        Get
            Return _outerWidth
        End Get
        Set(ByVal value As Integer)
            _outerWidth = value
        End Set
    End Property

    Private _outerHeight As Integer
    Public Property OuterHeight() As Integer
        Get
            Return _outerHeight
        End Get
        Set(ByVal value As Integer)
            _outerHeight = value
        End Set
    End Property

    ''' <summary>
    ''' Read by the exercise right after CalculateDimensions to size and position itself, so a
    ''' subclass must set it there.
    ''' </summary>
    Private _width As Integer
    Public Property Width() As Integer
        Get
            Return _width
        End Get
        Set(ByVal value As Integer)
            _width = value
        End Set
    End Property

    ''' <summary>
    ''' Used as the vertical offset of the key row below the shape, and in the exercise's inner
    ''' height.
    ''' </summary>
    Private _height As Integer
    Public Property Height() As Integer
        Get
            Return _height
        End Get
        Set(ByVal value As Integer)
            _height = value
        End Set
    End Property

    Private _shapeHeight As Integer
    Public Property ShapeHeight() As Integer
        Get
            Return _shapeHeight
        End Get
        Set(ByVal value As Integer)
            _shapeHeight = value
        End Set
    End Property

    Private _left As Integer
    Public Property Left() As Integer
        Get
            Return _left
        End Get
        Set(ByVal value As Integer)
            _left = value
        End Set
    End Property

    Private _top As Integer
    Public Property Top() As Integer
        Get
            Return _top
        End Get
        Set(ByVal value As Integer)
            _top = value
        End Set
    End Property

    ''' <summary>
    ''' Defaults to black until RefreshStructureFormat or SetColor supplies the font colour.
    ''' </summary>
    Private _color As Color = Color.Black
    Public Property Color() As Color
        Get
            Return _color
        End Get
        Set(ByVal value As Color)
            _color = value
        End Set
    End Property

    Private _lineColor As Color = Color.Black
    Public Property LineColor() As Color
        Get
            Return _lineColor
        End Get
        Set(ByVal value As Color)
            _lineColor = value
        End Set
    End Property

    Private _fractionalValues As PerimeterAreaFractionalEnumeration
    Public Property FractionalValues() As PerimeterAreaFractionalEnumeration
        Get
            Return _fractionalValues
        End Get
        Set(ByVal value As PerimeterAreaFractionalEnumeration)
            _fractionalValues = value
        End Set
    End Property

    Private _showHeightForArea As Boolean
    ''' <summary>
    ''' Set from the exercise's showHeight argument before formatting, to decide whether the shape
    ''' displays its height for the area calculation.
    ''' </summary>
    Public Property ShowHeightForArea() As Boolean
        Get
            Return _showHeightForArea
        End Get
        Set(ByVal value As Boolean)
            _showHeightForArea = value
        End Set
    End Property

    Private _isAreaTask As Boolean
    ''' <summary>
    ''' True for Area and PerimeterArea tasks; assigned by the exercise before the shape's
    ''' RefreshStructureFormat runs.
    ''' </summary>
    Public Property IsAreaTask() As Boolean
        Get
            Return _isAreaTask
        End Get
        Set(ByVal value As Boolean)
            _isAreaTask = value
        End Set
    End Property


#End Region

End Class

End Namespace
