' Keeps the settings and generated data for a worksheet of perimeter and area exercises on
' polygons, and turns them into exercise items. Each value set holds the random dimensions for one
' exercise, and CreateExercises builds Items(i) from ValueSets(i), so the two collections stay
' parallel by index. Generation, update, reopen and shuffle each run their own fixed order of
' steps over those two collections. Settings are shown through the SmartPropertyGrid, and the
' whole state is written to XML and read back from it.
Imports System.Xml
Imports System.Xml.XPath
Imports System.ComponentModel
Imports System.Drawing.Drawing2D
Imports VisualHint.SmartPropertyGrid
Imports ZallaLor.MathResourceStudio5.Geometry
Imports ZallaLor.MathResourceStudio5.Enumerations
Imports ZallaLor.MathResourceStudio5.MyMath
Imports ZallaLor.MathResourceStudio5.Properties.Editors
Imports ZallaLor.MathResourceStudio5.Properties.TypeConverters

Namespace Geometry
Public Class PerimeterArea : Inherits DocData.ExerciseSet

#Region "Private Variables"

    ''' <summary>
    ''' One value set per exercise, in exercise order; every rebuild of Items is driven from this
    ''' collection.
    ''' </summary>
    Private _valueSets As MyCollections.TCollection(Of PerimeterAreaValueSet) = New MyCollections.TCollection(Of PerimeterAreaValueSet)

#End Region

#Region "Public Properties"

    ''' <summary>
    ''' Backing fields for the grid properties below; Task and MeasurementUnits are copied into the
    ''' value sets, while the width and height bounds are read only during generation.
    ''' </summary>
    Private _task As PerimeterAreaTaskEnumeration = PerimeterAreaTaskEnumeration.PerimeterArea
    Private _polygons As PerimeterAreaPolygonEnumerations = PerimeterAreaPolygonEnumerations.Rectangles
    Private _showHeight As Boolean
    Private _unitSize As PerimeterAreaUnitSizeEnumeration = PerimeterAreaUnitSizeEnumeration.Small
    Private _fractionalValues As PerimeterAreaFractionalEnumeration = PerimeterAreaFractionalEnumeration.None
    Private _perimeter As Boolean
    Private _area As Boolean
    ''' <summary>
    ''' Size bounds in hundredths of an inch, per the grid comments; the defaults give shapes 150 to
    ''' 200 wide and 50 to 100 high.
    ''' </summary>
    Private _maxWidth As Integer = 200
    Private _minWidth As Integer = 150
    Private _maxHeight As Integer = 100
    Private _minHeight As Integer = 50
    ''' <summary>
    ''' A "|"-delimited list of unit names, split by SetMeasurementUnits.
    ''' </summary>
    Private _measurementUnits As String = String.Empty
    Private _lineColor As Color = Color.Black

    Public ReadOnly Property ValueSets() As MyCollections.TCollection(Of PerimeterAreaValueSet)
        Get
            Return _valueSets
        End Get
    End Property

    <System.ComponentModel.Browsable(True)> _
    <VisualHint.SmartPropertyGrid.PropertyValueDisplayedAsAttribute(New String() {"Perimeter", "Area", "Perimeter and Area"})> _
    Public Property Task() As PerimeterAreaTaskEnumeration
        Get
            Return _task
        End Get
        Set(ByVal value As PerimeterAreaTaskEnumeration)
            _task = value
        End Set
    End Property

    ''' <summary>
    ''' Polygons is tested bit by bit in GetSelectedPolygons, so several shapes can be selected at
    ''' once.
    ''' </summary>
    <System.ComponentModel.Browsable(True)> _
    <VisualHint.SmartPropertyGrid.PropertyValueDisplayedAsAttribute(New String() {"Rectangles", "Right Triangles", "Equilateral Triangles", "Isosceles Triangles", "Scalene Triangles", "L Shapes", "Parallelograms", "Trapezoids"})> _
    Public Property Polygons() As PerimeterAreaPolygonEnumerations
            Get
                Return _polygons
            End Get
            Set(ByVal value As PerimeterAreaPolygonEnumerations)
                _polygons = value
            End Set
        End Property

    <System.ComponentModel.Browsable(True)> _
    <VisualHint.SmartPropertyGrid.PropertyValueDisplayedAsAttribute(New String() {"", ""})> _
    Public Property ShowHeight() As Boolean
            Get
                Return _showHeight
            End Get
            Set(ByVal Value As Boolean)
                _showHeight = Value
            End Set
        End Property

    <System.ComponentModel.Browsable(True)> _
    <VisualHint.SmartPropertyGrid.PropertyValueDisplayedAsAttribute(New String() {"Small", "Medium", "Large"})> _
    Public Property UnitSize() As PerimeterAreaUnitSizeEnumeration
            Get
                Return _unitSize
            End Get
            Set(ByVal Value As PerimeterAreaUnitSizeEnumeration)
                _unitSize = Value
            End Set
        End Property

    <System.ComponentModel.Browsable(True)> _
    <VisualHint.SmartPropertyGrid.PropertyValueDisplayedAsAttribute(New String() {"None", "Decimal", "Common"})> _
    Public Property FractionalValues() As PerimeterAreaFractionalEnumeration
            Get
                Return _fractionalValues
            End Get
            Set(ByVal Value As PerimeterAreaFractionalEnumeration)
                _fractionalValues = Value
            End Set
        End Property

    <System.ComponentModel.Browsable(True)> _
    <VisualHint.SmartPropertyGrid.PropertyValueDisplayedAsAttribute(New String() {"", ""})> _
    Public Property Perimeter() As Boolean
            Get
                Return _perimeter
            End Get
            Set(ByVal Value As Boolean)
                _perimeter = Value
            End Set
        End Property

    <System.ComponentModel.Browsable(True)> _
    <VisualHint.SmartPropertyGrid.PropertyValueDisplayedAsAttribute(New String() {"", ""})> _
    Public Property Area() As Boolean
            Get
                Return _area
            End Get
            Set(ByVal Value As Boolean)
                _area = Value
            End Set
        End Property

    ''' <summary>
    ''' The grid validator limits all four size bounds to 50 through 1300.
    ''' </summary>
    <System.ComponentModel.Browsable(True)> _
    <VisualHint.SmartPropertyGrid.PropertyValidatorAttribute(GetType(PropertyValidatorMinMax), 50, 1300)> _
    Public Property MaxWidth() As Integer
            Get
                Return _maxWidth
            End Get
            Set(ByVal Value As Integer)
                _maxWidth = Value
            End Set
        End Property

    <System.ComponentModel.Browsable(True)> _
    <VisualHint.SmartPropertyGrid.PropertyValidatorAttribute(GetType(PropertyValidatorMinMax), 50, 1300)> _
    Public Property MinWidth() As Integer
            Get
                Return _minWidth
            End Get
            Set(ByVal Value As Integer)
                _minWidth = Value
            End Set
        End Property

    <System.ComponentModel.Browsable(True)> _
    <VisualHint.SmartPropertyGrid.PropertyValidatorAttribute(GetType(PropertyValidatorMinMax), 50, 1300)> _
    Public Property MaxHeight() As Integer
            Get
                Return _maxHeight
            End Get
            Set(ByVal Value As Integer)
                _maxHeight = Value
            End Set
        End Property

    <System.ComponentModel.Browsable(True)> _
    <VisualHint.SmartPropertyGrid.PropertyValidatorAttribute(GetType(PropertyValidatorMinMax), 50, 1300)> _
    Public Property MinHeight() As Integer
            Get
                Return _minHeight
            End Get
            Set(ByVal Value As Integer)
                _minHeight = Value
            End Set
        End Property

    <System.ComponentModel.Browsable(True)> _
    <Editor(GetType(EditorMeasurementUnits), GetType(Drawing.Design.UITypeEditor))> _
    <TypeConverter(GetType(ConverterGeneric))> _
    Public Property MeasurementUnits() As String
        Get
            Return _measurementUnits
        End Get
        Set(ByVal Value As String)
            _measurementUnits = Value
        End Set
    End Property

    <System.ComponentModel.Browsable(True)> _
    <Editor(GetType(EditorColor), GetType(Drawing.Design.UITypeEditor))> _
    <VisualHint.SmartPropertyGrid.ForceEditorAttribute()> _
    Public Property LineColor() As Color
            Get
                Return _lineColor
            End Get
            Set(ByVal Value As Color)
                _lineColor = Value
            End Set
        End Property

#End Region

#Region "Construction - Destruction"

    ''' <summary>
    ''' ElementName doubles as the XML element name that WriteElement opens.
    ''' </summary>
    Public Sub New()

        ElementName = "Geometry.PerimeterArea"
        Name = "Perimeter and Area"
        Instructions.Text = "Find the perimeter and area."
        HasAnswerBank = True

    End Sub

#End Region

    ''' <summary>
    ''' Appends this set's own properties after the shared ones from GetInitialProperties and before
    ''' those from GetFinalProperties. Each Tag pairs a property with a level of rework named like
    ''' the overrides below: shape, size and fraction settings regenerate data, while task and units
    ''' only update it.
    ''' </summary>
    Public Overrides Sub GetProperties(ByVal propGrid As VisualHint.SmartPropertyGrid.PropertyGrid)

        If propGrid Is Nothing Then Throw New ArgumentNullException("propGrid")

        Dim enumerator As PropertyEnumerator = Nothing
        Dim CurrentItem As PropertyEnumerator = Nothing

        enumerator = GetInitialProperties(propGrid)

        CurrentItem = propGrid.AppendProperty(enumerator, 2, "Answer Lines", Me, "AnswerLine", "")
        CurrentItem.Property.Feel = propGrid.GetRegisteredFeel("checkbox")
        CurrentItem.Property.Value.Look = New VisualHint.SmartPropertyGrid.PropertyCheckboxLook
        CurrentItem.Property.Tag = PropertyTagEnumeration.DocumentRefresh
        CurrentItem.Property.Comment = "Determines whether an answer line is provided for each exercise."

        CurrentItem = propGrid.AppendProperty(enumerator, 3, "Task", Me, "Task", "")
        CurrentItem.Property.Feel = propGrid.GetRegisteredFeel("radiobutton")
        CurrentItem.Property.Value.Look = New VisualHint.SmartPropertyGrid.PropertyRadioButtonLook
        ' HeightMultiplier is set to the number of displayed choices, so each radio button or
        ' checkbox gets its own row.
        CurrentItem.Property.HeightMultiplier = CurrentItem.Property.Value.GetDisplayedValues.Length
        CurrentItem.Property.Tag = PropertyTagEnumeration.ExerciseSetUpdate
        CurrentItem.Property.Comment = "Sets the specific task for this activity."

        CurrentItem = propGrid.AppendProperty(enumerator, 2, "Polygons", Me, "Polygons", "")
        CurrentItem.Property.Feel = propGrid.GetRegisteredFeel("checkbox")
        CurrentItem.Property.Value.Look = New VisualHint.SmartPropertyGrid.PropertyCheckboxLook
        CurrentItem.Property.HeightMultiplier = CurrentItem.Property.Value.GetDisplayedValues.Length
        CurrentItem.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate
        CurrentItem.Property.Comment = "Sets the polygons for the activity. NOTE: If no polygons are selected, the activity will default to the rectangle."

        CurrentItem = propGrid.AppendProperty(enumerator, 2, "Show Height for Area", Me, "ShowHeight", "")
        CurrentItem.Property.Feel = propGrid.GetRegisteredFeel("checkbox")
        CurrentItem.Property.Value.Look = New VisualHint.SmartPropertyGrid.PropertyCheckboxLook
        CurrentItem.Property.Tag = PropertyTagEnumeration.DocumentRefresh
        CurrentItem.Property.Comment = "Determines whether additional height (altitude) value is provided to assist in area calculations."

        CurrentItem = propGrid.AppendProperty(enumerator, 3, "Unit Size", Me, "UnitSize", "")
        CurrentItem.Property.Feel = propGrid.GetRegisteredFeel("radiobutton")
        CurrentItem.Property.Value.Look = New VisualHint.SmartPropertyGrid.PropertyRadioButtonLook
        CurrentItem.Property.HeightMultiplier = CurrentItem.Property.Value.GetDisplayedValues.Length
        CurrentItem.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate
        CurrentItem.Property.Comment = "Adjusts the relative size of the values representing the polygon dimensions."

        CurrentItem = propGrid.AppendProperty(enumerator, 3, "Fractional Values", Me, "FractionalValues", "")
        CurrentItem.Property.Feel = propGrid.GetRegisteredFeel("radiobutton")
        CurrentItem.Property.Value.Look = New VisualHint.SmartPropertyGrid.PropertyRadioButtonLook
        CurrentItem.Property.HeightMultiplier = CurrentItem.Property.Value.GetDisplayedValues.Length
        CurrentItem.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate
        CurrentItem.Property.Comment = "Sets whether the values representing the polygon dimensions include decimal or common fractions. " & _
      "Note that triangles, parallelograms, and trapezoids will necessarily almost always have fractional values for the hypotenuse sides."

        CurrentItem = propGrid.AppendProperty(enumerator, 1, "Measurement Units", Me, "MeasurementUnits", "")
        CurrentItem.Property.Tag = PropertyTagEnumeration.ExerciseSetUpdate
        CurrentItem.Property.Comment = "Sets the unit of measurement."

        CurrentItem = propGrid.AppendProperty(enumerator, 1, "Line Color", Me, "LineColor", "")
        CurrentItem.Property.Tag = PropertyTagEnumeration.DocumentRefresh
        CurrentItem.Property.Comment = "The color used to display the lines in the shape. Press the ellipsis button to display the color selection dialog."

        Dim SubEnumerator As PropertyEnumerator = Nothing

        ' Width and Height are sub-categories, each holding a Minimum and Maximum up-down editor
        ' bound to the matching property.
        CurrentItem = propGrid.AppendSubCategory(enumerator, 1, "Width")
        SubEnumerator = propGrid.AppendProperty(CurrentItem, 5, "Minimum", Me, "MinWidth", "")
        SubEnumerator.Property.Feel = propGrid.GetRegisteredFeel("editupdown")
        SubEnumerator.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate
        SubEnumerator.Property.Comment = "Sets the minimum width of the rectangles as drawn on the page in 100ths of an inch (25 = 1/4 inch, 40 = 1 cm). Valid values: 50 to 1300"

        SubEnumerator = propGrid.AppendProperty(CurrentItem, 5, "Maximum", Me, "MaxWidth", "")
        SubEnumerator.Property.Feel = propGrid.GetRegisteredFeel("editupdown")
        SubEnumerator.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate
        SubEnumerator.Property.Comment = "Sets the maximum width of the rectangles as drawn on the page in 100ths of an inch (25 = 1/4 inch, 40 = 1 cm). Valid values: 50 to 1300"

        CurrentItem = propGrid.AppendSubCategory(enumerator, 1, "Height")
        SubEnumerator = propGrid.AppendProperty(CurrentItem, 5, "Minimum", Me, "MinHeight", "")
        SubEnumerator.Property.Feel = propGrid.GetRegisteredFeel("editupdown")
        SubEnumerator.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate
        SubEnumerator.Property.Comment = "Sets the minimum height of the rectangles as drawn on the page in 100ths of an inch (25 = 1/4 inch, 40 = 1 cm). Valid values: 50 to 1300"

        SubEnumerator = propGrid.AppendProperty(CurrentItem, 5, "Maximum", Me, "MaxHeight", "")
        SubEnumerator.Property.Feel = propGrid.GetRegisteredFeel("editupdown")
        SubEnumerator.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate
        SubEnumerator.Property.Comment = "Sets the maximum height of the rectangles as drawn on the page in 100ths of an inch (25 = 1/4 inch, 40 = 1 cm). Valid values: 50 to 1300"

        GetFinalProperties(propGrid)

    End Sub

    ''' <summary>
    ''' The order matters here. New value sets must exist before SetTask and SetMeasurementUnits
    ''' copy task and units into them. CreateExercises then builds the items from the filled value
    ''' sets, and structure comes before formatting.
    ''' </summary>
    Public Overrides Sub ExerciseSetGenerate()

        GenerateNewData()
        SetTask()
        SetMeasurementUnits()
        CreateExercises()
        CreateStructure()
        ' The answers carry the unit text only once the structure is refreshed; the answer bank
        ' copies them.
        RefreshStructure()

        MyBase.ExerciseSetGenerate()

    End Sub

    ''' <summary>
    ''' After loading, the saved value sets are reused as they are. Neither GenerateNewData nor
    ''' SetMeasurementUnits runs, so the dimensions and units read from the file stay intact; only
    ''' the task is reapplied before the items are rebuilt.
    ''' </summary>
    Public Overrides Sub SetupAfterOpen(ByVal width As Integer)

        SetTask()
        CreateExercises()
        CreateStructure()

        RefreshStructure()

        MyBase.SetupAfterOpen(width)

    End Sub

    ''' <summary>
    ''' Redraws the existing items with the current fonts, colours and height setting without
    ''' touching the value sets.
    ''' </summary>
    Public Overrides Sub Refresh()

        MyBase.Refresh()

        RefreshStructure()

    End Sub

    ''' <summary>
    ''' Keeps the existing dimensions but copies the task again and redraws. SetMeasurementUnits
    ''' picks a fresh random unit for each value set, so units can change on every update.
    ''' </summary>
    Public Overrides Sub ExerciseSetUpdate()

        SetTask()
        SetMeasurementUnits()
        RefreshStructure()

        MyBase.ExerciseSetUpdate()

    End Sub

    ''' <summary>
    ''' Produces NumberOfExercises value sets: a random shape from the selection, a random width and
    ''' height within the bounds, random cut positions, an adjustment scale and, for common
    ''' fractions, four fractions. Each value set is retried to avoid repeats.
    ''' </summary>
    Public Overrides Sub GenerateNewData()

        ' The H pair takes the width bounds and feeds ShapeWidth and MaxWidth; the W pair takes
        ' the height bounds and feeds ShapeHeight and MaxHeight.
        Dim MinH As Integer = MinWidth
        Dim MaxH As Integer = MaxWidth
        Dim MinW As Integer = MinHeight
        Dim MaxW As Integer = MaxHeight
        Dim TryCount As Integer
        Dim SelectedPolygons As ArrayList
        Dim SelectedIndex As Integer
        Dim SelectedShape As String
        Dim UnitLow As Integer = GetUnitValueLow()
        Dim UnitHigh As Integer = GetUnitValueHigh()

        SelectedPolygons = New ArrayList
        SelectedPolygons = GetSelectedPolygons()

        If SelectedPolygons.Count = 0 Then Exit Sub

        SelectedShape = String.Empty

        MinH = MyMath.Utilities.CheckMinValue(MinH, MaxH)
        MinW = MyMath.Utilities.CheckMinValue(MinW, MaxW)

        ' The earlier data and duplicate count are discarded, so IsDuplicate compares only against
        ' value sets from this run.
        ValueSets.Clear()
        DuplicateCount = 0

        ' Each pass adds exactly one value set. A unique one ends the Do loop at once. On the
        ' attempt where TryCount is 1000 a duplicate is kept anyway and counted, then TryCount
        ' becomes 1001 and the loop ends, so there are at most 1001 attempts.
        For TimeCount As Integer = 0 To NumberOfExercises - 1

            TryCount = 0

            Do

                Dim ValueSet As New PerimeterAreaValueSet

                ' The shape is picked uniformly from the list entries, so right triangles and L
                ' shapes, which add two variants each, come up twice as often as the other shapes.
                SelectedIndex = Utilities.GetRandomInteger(0, SelectedPolygons.Count)
                SelectedShape = SelectedPolygons(SelectedIndex).ToString

                ValueSet.ShapeType = SelectedShape
                ValueSet.MaxWidth = MaxH
                ValueSet.MaxHeight = MaxW
                ValueSet.ShapeWidth = MyRandom.Next(MinH, MaxH + 1)
                ValueSet.ShapeHeight = MyRandom.Next(MinW, MaxW + 1)
                ' Cut positions are whole tenths of the shape, drawn from Next(3, 7) and scaled by
                ' 0.1.
                ValueSet.CutVertical = CDec(MyRandom.Next(3, 7) * 0.1)
                ValueSet.CutHorizontal = CDec(MyRandom.Next(3, 7) * 0.1)
                ValueSet.UnitValueLow = UnitLow
                ValueSet.UnitValueHigh = UnitHigh
                ' The scale is a whole number from the unit range times 0.01; for Small, a draw of
                ' 7 from Next(4, 10) gives 0.07.
                ValueSet.ValuesAdjustment = CDec(MyRandom.Next(UnitLow, UnitHigh) * 0.01)
                ValueSet.FractionalValues = FractionalValues
                ' Numerators are drawn from 1 up to the denominator, so each fraction is proper
                ' and non-zero, such as 3/4 from denominator 4.
                If FractionalValues = PerimeterAreaFractionalEnumeration.Common Then
                    ValueSet.Denominator1 = GetDenominator()
                    ValueSet.Numerator1 = MyRandom.Next(1, ValueSet.Denominator1)
                    ValueSet.Denominator2 = GetDenominator()
                    ValueSet.Numerator2 = MyRandom.Next(1, ValueSet.Denominator2)
                    ValueSet.Denominator3 = GetDenominator()
                    ValueSet.Numerator3 = MyRandom.Next(1, ValueSet.Denominator3)
                    ValueSet.Denominator4 = GetDenominator()
                    ValueSet.Numerator4 = MyRandom.Next(1, ValueSet.Denominator4)
                End If

                If Not IsDuplicate(ValueSet) Then
                    ValueSets.Add(ValueSet)
                    Exit Do
                Else
                    If TryCount = 1000 Then
                        ValueSets.Add(ValueSet)
                        DuplicateCount += 1
                    End If
                End If

                TryCount += 1

            Loop Until TryCount > 1000

        Next

        ' Any forced duplicate raises ShowDuplicates for the base class to report.
        If DuplicateCount > 0 Then ShowDuplicates = True

    End Sub

    ''' <summary>
    ''' Two value sets count as equal when shape, width, height and adjustment all match. Cut
    ''' positions and fractions are not compared, so sets that differ only in those still count as
    ''' duplicates.
    ''' </summary>
    Private Function IsDuplicate(ByVal valueSet As PerimeterAreaValueSet) As Boolean

        For TimeCount As Integer = 0 To ValueSets.Count - 1
            If ValueSets(TimeCount).ShapeType = valueSet.ShapeType _
              And ValueSets(TimeCount).ShapeWidth = valueSet.ShapeWidth _
              And ValueSets(TimeCount).ShapeHeight = valueSet.ShapeHeight _
              And ValueSets(TimeCount).ValuesAdjustment = valueSet.ValuesAdjustment _
              Then
                Return True
            End If
        Next

        Return False

    End Function

    ''' <summary>
    ''' Lower end of the adjustment range for each unit size: Small 4, Medium 10, Large 20. Any
    ''' other enum value falls out of the Select and yields the Integer default 0.
    ''' </summary>
    Private Function GetUnitValueLow() As Integer

        Select Case Me.UnitSize
            Case PerimeterAreaUnitSizeEnumeration.Small
                Return 4
            Case PerimeterAreaUnitSizeEnumeration.Medium
                Return 10
            Case PerimeterAreaUnitSizeEnumeration.Large
                Return 20
        End Select

    End Function

    ''' <summary>
    ''' Upper end of the same range: Small 10, Medium 20, Large 48, with 0 for an unmatched value.
    ''' </summary>
    Private Function GetUnitValueHigh() As Integer

        Select Case Me.UnitSize
            Case PerimeterAreaUnitSizeEnumeration.Small
                Return 10
            Case PerimeterAreaUnitSizeEnumeration.Medium
                Return 20
            Case PerimeterAreaUnitSizeEnumeration.Large
                Return 48
        End Select

    End Function

    ''' <summary>
    ''' Chooses one of 2, 3, 4, 6 or 8 from a random index of 0 to 4. The Case Else branch returns 2
    ''' for any other value.
    ''' </summary>
    Private Shared Function GetDenominator() As Integer

        Select Case Utilities.GetRandomInteger(0, 5)
            Case 0 : Return 2
            Case 1 : Return 3
            Case 2 : Return 4
            Case 3 : Return 6
            Case 4 : Return 8
            Case Else : Return 2
        End Select

    End Function

    ''' <summary>
    ''' Converts the Polygons flags into the shape-type strings stored in ValueSet.ShapeType. Right
    ''' triangles and L shapes each contribute two variants.
    ''' </summary>
    Private Function GetSelectedPolygons() As ArrayList

        Dim _ReturnValue As ArrayList = New ArrayList
        Dim EnumeratedValue As Integer

        EnumeratedValue = CType(Me.Polygons, Integer)

        If (Me.Polygons And PerimeterAreaPolygonEnumerations.Rectangles) = PerimeterAreaPolygonEnumerations.Rectangles Then _ReturnValue.Add("rectangle")
        If (Me.Polygons And PerimeterAreaPolygonEnumerations.RightTriangles) = PerimeterAreaPolygonEnumerations.RightTriangles Then
            _ReturnValue.Add("triangleRight")
            _ReturnValue.Add("triangleRightFlip")
        End If
        If (Me.Polygons And PerimeterAreaPolygonEnumerations.EquilateralTriangles) = PerimeterAreaPolygonEnumerations.EquilateralTriangles Then _ReturnValue.Add("triangleEquilateral")
        If (Me.Polygons And PerimeterAreaPolygonEnumerations.IsoscelesTriangles) = PerimeterAreaPolygonEnumerations.IsoscelesTriangles Then _ReturnValue.Add("triangleIsosceles")
        If (Me.Polygons And PerimeterAreaPolygonEnumerations.ScaleneTriangles) = PerimeterAreaPolygonEnumerations.ScaleneTriangles Then _ReturnValue.Add("triangleScalene")
        If (Me.Polygons And PerimeterAreaPolygonEnumerations.LShapes) = PerimeterAreaPolygonEnumerations.LShapes Then
            _ReturnValue.Add("shapeLA")
            _ReturnValue.Add("shapeLB")
        End If
        If (Me.Polygons And PerimeterAreaPolygonEnumerations.Parallelograms) = PerimeterAreaPolygonEnumerations.Parallelograms Then _ReturnValue.Add("parallelogram")
        If (Me.Polygons And PerimeterAreaPolygonEnumerations.Trapezoids) = PerimeterAreaPolygonEnumerations.Trapezoids Then _ReturnValue.Add("trapezoid")

        ' With no flag set, the list falls back to a single rectangle, as the grid comment
        ' promises, so the result always has at least one entry.
        If _ReturnValue.Count = 0 Then _ReturnValue.Add("rectangle")

        Return _ReturnValue

    End Function

    ''' <summary>
    ''' Copies the set-wide Task into every value set, because exercises read the task from their
    ''' value set.
    ''' </summary>
    Private Sub SetTask()

        For Each ValueSet As PerimeterAreaValueSet In ValueSets
            ValueSet.Task = Me.Task
        Next

    End Sub

    ''' <summary>
    ''' Splits the unit list on "|" and gives each value set its own random pick. For "cm|m", each
    ''' exercise independently gets cm or m.
    ''' </summary>
    Private Sub SetMeasurementUnits()

        Dim DelimitedMeasurementUnits As String = Me.MeasurementUnits
        Dim DelimiterCharacter As Char = "|"c
        Dim Units() As String
        Dim UnitsCount As Integer
        Dim SelectedUnit As Integer

        Units = DelimitedMeasurementUnits.Split(DelimiterCharacter)
        UnitsCount = Units.Length

        For Each ValueSet As PerimeterAreaValueSet In ValueSets
            ' The index comes from Next(UnitsCount) over the pieces of Split, so it stays within
            ' Units.
            SelectedUnit = MyRandom.Next(UnitsCount)
            ValueSet.MeasurementUnit = Units(SelectedUnit)
        Next

    End Sub

    ''' <summary>
    ''' Replaces all items with new exercises built from the value sets. ExerciseIndex records each
    ''' exercise's position, which EditItem uses as the answer bank key.
    ''' </summary>
    Public Sub CreateExercises()

        Me.Items.Clear()

        For ItemIndex As Integer = 0 To ValueSets.Count - 1
            Dim Exercise As New PerimeterAreaExercise(ValueSets.Item(ItemIndex))
            Exercise.ExerciseIndex = ItemIndex
            Me.Items.Add(Exercise)
        Next

    End Sub

    ''' <summary>
    ''' Builds each exercise's structure; the exercises must already exist, so this runs after
    ''' CreateExercises.
    ''' </summary>
    Public Sub CreateStructure()

        For Each Exercise As Items.Exercise In Items
            Exercise.CreateStructure()
        Next

    End Sub

    ''' <summary>
    ''' Formats every exercise with the print font, a smaller font, colours, line colour and the
    ''' height flag. It then sets numbering, recomputes dimensions and finally applies answer-line
    ''' visibility.
    ''' </summary>
    Public Sub RefreshStructure()

        Dim FontPrint As Font = Me.Appearance.MyFont
        Dim FontSmall As Font
        Dim FontSize As Single
        Dim ExerciseItem As PerimeterAreaExercise

        ' The small font is 70% of the print font, so 12 pt becomes 8.4 pt.
        FontSize = CSng(FontPrint.Size * 0.7)
        FontSmall = New Font(FontPrint.FontFamily, FontSize, FontPrint.Style)

        For Each ExerciseItem In Items
            ExerciseItem.RefreshStructureFormat(FontPrint, FontSmall, Appearance.MyColor, Appearance.MyKeyColor, LineColor, ShowHeight)
            ExerciseItem.RefreshExerciseNumber(Me.Numbering.MyFont, Me.Numbering.MyColor)
            ExerciseItem.CalculateDimensions()
        Next

        ' FontSmall is created here and disposed once every exercise has been formatted with it.
        FontSmall.Dispose()

        SetAnswerLines()

    End Sub

    ''' <summary>
    ''' Shows or hides each exercise's answer line from the set-wide AnswerLine flag.
    ''' </summary>
    Public Sub SetAnswerLines()

        For Each ExerciseItem As Items.Exercise In Items
            ExerciseItem.SetAnswerLineVisibility(Me.AnswerLine)
        Next

    End Sub

    ''' <summary>
    ''' Reorders value sets and items together with one scrambled index sequence, so ValueSets(i)
    ''' and Items(i) still belong to the same exercise afterwards.
    ''' </summary>
    Public Overrides Sub Shuffle()

        Dim NewSequence As MyCollections.TCollection(Of Integer)
        Dim TempValueSets As MyCollections.TCollection(Of PerimeterAreaValueSet) = New MyCollections.TCollection(Of PerimeterAreaValueSet)
        Dim TempItems As Items.ItemCollection = New Items.ItemCollection

        NewSequence = Utilities.GetScrambledIntegers(ValueSets.Count)

        ' Both collections are copied into temporaries before being cleared, because the source
        ' positions are still needed while the new order is built.
        For ItemCount As Integer = 0 To ValueSets.Count - 1
            TempValueSets.Add(CType(ValueSets(NewSequence(ItemCount)).Clone, PerimeterAreaValueSet))
            TempItems.Add(CType(Items(NewSequence(ItemCount)).Clone, Items.Exercise))
        Next

        ValueSets.Clear()
        Items.Clear()

        For Each ValueSet As PerimeterAreaValueSet In TempValueSets
            ValueSets.Add(CType(ValueSet.Clone, PerimeterAreaValueSet))
        Next

        For Each Item As Items.Exercise In TempItems
            Items.Add(CType(Item.Clone, Items.Exercise))
        Next

        ' Exercises are rebuilt on the shuffled value sets so that each shares its value set.
        ' Each keeps its old index, the key of its own answer bank entry.
        CreateExercises()
        ' TempItems still holds the items in the shuffled order, matching the rebuilt Items
        ' position by position.
        KeepExerciseIndexes(TempItems)
        CreateStructure()
        RefreshStructure()

    End Sub

#Region "Loading / Saving"

    ''' <summary>
    ''' Writes a start element named by ElementName, then the General properties and the base
    ''' content, and finally a ValueSets element holding each value set. ReadElement reads them back
    ''' in the same order.
    ''' </summary>
    Public Overrides Function WriteElement(ByVal writer As System.Xml.XmlTextWriter) As System.Xml.XmlTextWriter

        If writer Is Nothing Then Throw New ArgumentNullException("writer")

        writer.WriteStartElement(ElementName, "http://www.zallalor.com")

        writer = XmlUtilities.WriteProperties(writer, Me, "General")

        '<DocData.ExerciseSet>
        writer = MyBase.WriteElement(writer)

        '<ValueSets>
        writer.WriteStartElement("ValueSets", "http://www.zallalor.com")
        ' Value sets are written in collection order, which is the exercise order that
        ' CreateExercises depends on after reopening.
        For Each ValueSet As Geometry.PerimeterAreaValueSet In ValueSets
            writer = ValueSet.WriteXml(writer)
        Next
        writer.WriteEndElement() '</ValueSets>
        writer.WriteEndElement() '</ElementName>


        Return writer

    End Function

    ''' <summary>
    ''' Saves only the settings and base options, with no value sets, so options can be stored apart
    ''' from any generated data.
    ''' </summary>
    Public Overrides Function WriteOptions(ByVal writer As System.Xml.XmlTextWriter) As System.Xml.XmlTextWriter

        If writer Is Nothing Then Throw New ArgumentNullException("writer")

        writer = XmlUtilities.WriteProperties(writer, Me, "General")
        writer = MyBase.WriteOptions(writer)

        Return writer

    End Function

    ''' <summary>
    ''' Restores properties and base data first, then finds the ValueSets element among the
    ''' descendants and reads one value set from each child element. Items are not rebuilt here;
    ''' SetupAfterOpen does that afterwards.
    ''' </summary>
    Public Overrides Sub ReadElement(ByVal iterator As System.Xml.XPath.XPathNodeIterator)

        If iterator Is Nothing = False Then

            '<GeneralProperties>
            XmlUtilities.ReadProperties(iterator, Me, "General")

            'DocData.ExerciseSet
            MyBase.ReadElement(iterator)

            'Get InternalData
            Dim ValueSetIterator As XPathNodeIterator = iterator.Current.SelectDescendants( _
              "ValueSets", "http://www.zallalor.com", True)

            'Move to the current node
            ValueSetIterator.MoveNext()

            'Get the children
            ValueSetIterator = ValueSetIterator.Current.SelectChildren(XPathNodeType.Element)

            If ValueSetIterator.Count > 0 Then
                Dim ValueSetItem As XPathNodeIterator
                Dim ItemValues As PerimeterAreaValueSet
                ' Each child's own element children are handed to ReadXml, and the result is
                ' appended to whatever ValueSets already holds.
                Do While ValueSetIterator.MoveNext()
                    ItemValues = New PerimeterAreaValueSet
                    ValueSetItem = ValueSetIterator.Current.SelectChildren(XPathNodeType.Element)
                    ItemValues.ReadXml(ValueSetItem)
                    ValueSets.Add(ItemValues)
                Loop
            End If

        End If

    End Sub

    ''' <summary>
    ''' Mirrors WriteOptions by reading only the General properties and the base options.
    ''' </summary>
    Public Overrides Sub ReadOptions(ByVal iterator As System.Xml.XPath.XPathNodeIterator)

        If iterator Is Nothing = False Then
            XmlUtilities.ReadProperties(iterator, Me, "General")
            MyBase.ReadOptions(iterator)
        End If

    End Sub

#End Region

    ''' <summary>
    ''' Returns True only when the item is a PerimeterAreaExercise and its Edit reports a change. In
    ''' that case the answer bank entry at the exercise's index is replaced with its new formatted
    ''' solution.
    ''' </summary>
    Public Overrides Function EditItem(ByVal item As Items.Item) As Boolean

        If item Is Nothing = False AndAlso _
          item.ItemType = ItemTypeEnumeration.Exercise Then

            Dim Exercise As PerimeterAreaExercise = TryCast(item, PerimeterAreaExercise)

            If Not Exercise Is Nothing Then
                If Exercise.Edit Then
                    AnswerBank.ChangeAnswerBank(Exercise.ExerciseIndex, Exercise.AcquireFormattedSolution)
                    Return True
                End If
            End If
        End If

        Return False

    End Function

    ''' <summary>
    ''' MemberwiseClone copies the fields shallowly, so the value set collection is replaced with
    ''' its own clone before the base class finishes the copy. The two objects therefore do not
    ''' share one collection.
    ''' </summary>
    Public Overrides Function Clone() As Object

        Dim PerimeterArea As PerimeterArea = CType(MemberwiseClone(), PerimeterArea)

        PerimeterArea._valueSets = CType(ValueSets.Clone, MyCollections.TCollection(Of PerimeterAreaValueSet))

        PerimeterArea = CType(MyBase.Clone(PerimeterArea), PerimeterArea)

        Return PerimeterArea

    End Function

End Class
End Namespace
