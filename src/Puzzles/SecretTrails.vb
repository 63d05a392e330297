' Generates, lays out, edits and saves a set of secret trail puzzles. GenerateNewData fills
' ValueSets with random values, a trail path and a computed solution. CreateExercises then wraps
' each value set in an exercise in Items, and CreateStructure and RefreshStructure build and size
' those exercises. After a document is opened, ReadElement refills ValueSets and SetupAfterOpen
' rebuilds the exercises from them without drawing new data. ValueSets and Items are parallel
' lists: exercise i wraps value set i, and Shuffle reorders both with one permutation so the
' pairing holds.
Option Strict On
Option Explicit On
Option Infer Off

Imports System.Globalization
Imports System.Math
Imports ZallaLor.MathResourceStudio5.Enumerations
Imports ZallaLor.MathResourceStudio5.Items
Imports ZallaLor.MathResourceStudio5.MyCollections
Imports ZallaLor.MathResourceStudio5.MyMath
Imports ZallaLor.MathResourceStudio5.Properties.Editors
Imports ZallaLor.MathResourceStudio5.Properties.TypeConverters

Imports SmartPropPrimitives = ZallaLor.MathResourceStudio5.Properties

Imports System.ComponentModel

Imports VisualHint.SmartPropertyGrid

Imports System.Xml
Imports System.Xml.XPath

Namespace Puzzles
    ''' <summary>
    ''' Callers must keep ValueSets and Items the same length and order, because CreateExercises
    ''' builds Items by index from ValueSets and ExerciseIndex is that index.
    ''' </summary>
    Public Class SecretTrails
        Inherits DocData.ExerciseSet

        ''' <summary>
        ''' Holds the value sets that are generated, or read back from XML. Clone gives each copy
        ''' its own collection, so a clone does not hold this same reference.
        ''' </summary>
        Private _valueSets As New TCollection(Of SecretTrailsValueSet)
        Public ReadOnly Property ValueSets() As TCollection(Of SecretTrailsValueSet)
            Get
                Return _valueSets
            End Get
        End Property

        ''' <summary>
        ''' Copied into every value set that GenerateNewData creates, so value sets made earlier
        ''' keep the operation they were created with.
        ''' </summary>
        Private _operation As SecretTrailsOperationEnumeration = SecretTrailsOperationEnumeration.Addition
        <Browsable(True), _
        PropertyValueDisplayedAsAttribute("Addition", "Subtraction")> _
        Public Property Operation() As SecretTrailsOperationEnumeration
            Get
                Return _operation
            End Get
            Set(ByVal value As SecretTrailsOperationEnumeration)
                _operation = value
            End Set
        End Property

        ''' <summary>
        ''' Sets two things in GenerateNewData: how many values each set gets (10 or 17) and which
        ''' trail table supplies the path.
        ''' </summary>
        Private _trailSize As SecretTrailsTrailSizeEnumeration = SecretTrailsTrailSizeEnumeration.ThreeXThree
        <Browsable(True), _
        PropertyValueDisplayedAsAttribute("3 x 3", "4 x 4")> _
        Public Property TrailSize() As SecretTrailsTrailSizeEnumeration
            Get
                Return _trailSize
            End Get
            Set(ByVal value As SecretTrailsTrailSizeEnumeration)
                _trailSize = value
            End Set
        End Property

        ''' <summary>
        ''' Only this property's validator enforces the -999 to 999 range. GenerateNewData passes
        ''' RangeHigh + 1 as the upper bound of each draw.
        ''' </summary>
        Private _rangeHigh As Integer = 10
        <Browsable(True), _
        PropertyValidator(GetType(PropertyValidatorMinMax), -999, 999)> _
        Public Property RangeHigh() As Integer
            Get
                Return _rangeHigh
            End Get
            Set(ByVal value As Integer)
                _rangeHigh = value
            End Set
        End Property

        ''' <summary>
        ''' Validated separately from RangeHigh, so it can end up above it. GenerateNewData
        ''' therefore passes it through Utilities.CheckMinValue together with RangeHigh before
        ''' drawing.
        ''' </summary>
        Private _rangeLow As Integer = 1
        <Browsable(True), _
        PropertyValidator(GetType(PropertyValidatorMinMax), -999, 999)> _
        Public Property RangeLow() As Integer
            Get
                Return _rangeLow
            End Get
            Set(ByVal value As Integer)
                _rangeLow = value
            End Set
        End Property

        ''' <summary>
        ''' Kept as a string because it is edited through EditorDecimalPlaces. GenerateNewData hands
        ''' it unchanged to Utilities.AcquireDecimalMultipliers.
        ''' </summary>
        Private _decimalPlaces As String = CStr(0)
        <Browsable(True), _
        Editor(GetType(EditorDecimalPlaces), GetType(System.Drawing.Design.UITypeEditor)), _
        TypeConverter(GetType(ConverterGeneric))> _
        Public Property DecimalPlaces() As String
            Get
                Return _decimalPlaces
            End Get
            Set(ByVal value As String)
                _decimalPlaces = value
            End Set
        End Property

        ''' <summary>
        ''' Measured in hundredths of an inch and limited to 25 through 100. RefreshStructure passes
        ''' it to every exercise, so changing it only restyles the exercises and leaves the values
        ''' unchanged.
        ''' </summary>
        Private _cellSize As Integer = 40
        <Browsable(True), _
        PropertyValidator(GetType(PropertyValidatorMinMax), 25, 100)> _
        Public Property CellSize() As Integer
            Get
                Return _cellSize
            End Get
            Set(ByVal value As Integer)
                _cellSize = value
            End Set
        End Property


        ''' <summary>
        ''' Fills the grid in a fixed order: the base class's initial properties, then this class's
        ''' settings under the returned exercise-set node in append order, then the base class's
        ''' final properties.
        ''' </summary>
        Public Overrides Sub GetProperties(ByVal propGrid As PropertyGrid)
            If propGrid Is Nothing Then Throw New ArgumentNullException("propGrid")

            Dim objExerciseSet As PropertyEnumerator = Nothing
            Dim objProperty As PropertyEnumerator = Nothing

            objExerciseSet = MyBase.GetInitialProperties(propGrid)

            '***************************************************
            '******************  Exercise Set  *****************
            '***************************************************

            objProperty = propGrid.AppendProperty(objExerciseSet, 3, "Operation", _
                                      Me, "Operation", "")
            ' The radio-button feel and look show Operation as two selectable labels instead of a
            ' drop-down list.
            objProperty.Property.Feel = propGrid.GetRegisteredFeel("radiobutton")
            objProperty.Property.Value.Look = New PropertyRadioButtonLook
            ' Sets the row height to the number of displayed labels, two here, so every radio
            ' choice is visible.
            objProperty.Property.HeightMultiplier = objProperty.Property.Value.GetDisplayedValues.Length
            objProperty.Property.Comment = _
                "Sets the operation for the secret trails."
            ' This tag sets the generation settings apart from Cell Size, which carries
            ' DocumentRefresh instead.
            objProperty.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate

            objProperty = propGrid.AppendProperty(objExerciseSet, 3, "Trail Size", _
                                      Me, "TrailSize", "")
            ' Trail Size uses the same radio-button setup as Operation, with its height taken from
            ' its own two labels.
            objProperty.Property.Feel = propGrid.GetRegisteredFeel("radiobutton")
            objProperty.Property.Value.Look = New PropertyRadioButtonLook
            objProperty.Property.HeightMultiplier = objProperty.Property.Value.GetDisplayedValues.Length
            objProperty.Property.Comment = _
                "Sets the size of the secret trails."
            objProperty.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate

            ' Builds the range text from the same -999 and 999 limits the RangeHigh and RangeLow
            ' validators use, formatted for the current culture, so both comments read "-999 to
            ' 999".
            Dim strErrorMessage As String = _
                (-999).ToString("N0", CultureInfo.CurrentCulture) & " to " & _
                (999).ToString("N0", CultureInfo.CurrentCulture)

            objProperty = propGrid.AppendProperty(objExerciseSet, 1, "Range High", _
                                      Me, "RangeHigh", "")
            objProperty.Property.Comment = _
                "Sets the high end of the value range. Valid values: " & strErrorMessage
            objProperty.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate

            objProperty = propGrid.AppendProperty(objExerciseSet, 1, "Range Low", _
                                      Me, "RangeLow", "")
            objProperty.Property.Comment = _
                "Sets the low end of the value range. Valid values: " & strErrorMessage
            objProperty.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate

            ' Decimals is the one property here whose tag is set before its comment; the order has
            ' no effect because the two assignments are independent.
            objProperty = propGrid.AppendProperty(objExerciseSet, 8001, "Decimals", _
                                      Me, "DecimalPlaces", "")
            objProperty.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate
            objProperty.Property.Comment = _
                "Sets the number of decimal places."

            objProperty = propGrid.AppendProperty(objExerciseSet, 5, "Cell Size", _
                                      Me, "CellSize", "")
            ' Uses an up-down editor for Cell Size, stepping within the validator's 25 to 100
            ' limits.
            objProperty.Property.Feel = propGrid.GetRegisteredFeel("editupdown")
            objProperty.Property.Comment = _
                "Sets the cell size in 100ths of an inch (25 = 1/4 inch, 40 = 1 cm). Valid values: " & "25 - 100"
            ' Tagged DocumentRefresh rather than ExerciseSetGenerate, matching that CellSize only
            ' affects layout.
            objProperty.Property.Tag = PropertyTagEnumeration.DocumentRefresh

            ' The base class's final properties are appended last, after this class's settings.
            MyBase.GetFinalProperties(propGrid)
        End Sub


        ''' <summary>
        ''' Sets defaults for a new set: three exercises, no answer bank and printing allowed in the
        ''' limited mode.
        ''' </summary>
        Public Sub New()
            MyBase.New()

            ' WriteElement uses this as the name of the set's XML element, so changing it changes
            ' the saved format.
            Me.ElementName = "Puzzles.SecretTrails"
            Me.Name = "Secret Trails"
            Me.NumberOfExercises = 3

            Me.Instructions.Text = "Find the secret trail."
            Me.HasAnswerBank = False

            Me.OkToPrintForLimited = True
        End Sub

        ''' <summary>
        ''' The order is required. New data must exist before CreateExercises wraps it, and
        ''' exercises must exist before CreateStructure builds them.
        ''' </summary>
        Public Overrides Sub ExerciseSetGenerate()
            'Generates a new section full of exercises.
            '******************************************
            GenerateNewData()
            CreateExercises()
            CreateStructure()

            MyBase.ExerciseSetGenerate()
        End Sub

        ''' <summary>
        ''' ReadElement has already filled ValueSets, so the exercises are rebuilt from the saved
        ''' data instead of drawing new data, then styled before the base class finishes setup.
        ''' </summary>
        Public Overrides Sub SetupAfterOpen(ByVal width As Integer)
            CreateExercises()
            CreateStructure()
            RefreshStructure()

            MyBase.SetupAfterOpen(width)
        End Sub

        ''' <summary>
        ''' The base class refreshes first, then every exercise is restyled and re-measured.
        ''' </summary>
        Public Overrides Sub Refresh()
            MyBase.Refresh()
            RefreshStructure()
        End Sub

        ''' <summary>
        ''' Re-lays out the existing exercises only; values and solutions are left as they are.
        ''' </summary>
        Public Overrides Sub ExerciseSetUpdate()
            RefreshStructure()

            MyBase.ExerciseSetUpdate()
        End Sub

        ''' <summary>
        ''' For each exercise, draws trail-length values, scales each one, attaches a trail path and
        ''' computes the solution. A set is retried when its solution repeats one already kept,
        ''' until the retry limit is reached.
        ''' </summary>
        Public Overrides Sub GenerateNewData()
            Dim arrMultipliers() As Decimal
            Dim intTemp As Integer
            Dim decTemp As Decimal
            Dim intTrailLength As Integer
            Dim intRangeHigh, intRangeLow As Integer
            Dim objValueSet As SecretTrailsValueSet
            Dim i, j As Integer

            intRangeLow = Me.RangeLow
            intRangeHigh = Me.RangeHigh
            ' Passed through Utilities.CheckMinValue because the two limits are validated
            ' separately and may arrive in either order.
            intRangeLow = Utilities.CheckMinValue(intRangeLow, intRangeHigh)

            ' The 100 requested here pairs with Utilities.GetRandomCounter100, which picks the
            ' multiplier for each value below.
            arrMultipliers = Utilities.AcquireDecimalMultipliers(Me.DecimalPlaces, 100)

            ' A 3 x 3 trail gets 10 values and a 4 x 4 trail gets 17. Any other enumeration value
            ' leaves intTrailLength at 0, so the inner loop adds no values.
            Select Case Me.TrailSize
                Case SecretTrailsTrailSizeEnumeration.ThreeXThree
                    intTrailLength = 10
                Case SecretTrailsTrailSizeEnumeration.FourXFour
                    intTrailLength = 17
            End Select

            ' Clearing first and resetting DuplicateCount makes both reflect only this run, not
            ' earlier generations.
            Me.ValueSets.Clear()
            Me.DuplicateCount = 0

            For i = 0 To Me.NumberOfExercises - 1
                ' intTemp counts rejected attempts for the current exercise only, so every
                ' exercise gets a fresh retry budget.
                intTemp = 0

                Do
                    objValueSet = New SecretTrailsValueSet
                    For j = 0 To intTrailLength - 1
                        ' The value is a whole number from the range, then scaled by a randomly
                        ' chosen multiplier. For example, a draw of 7 with a multiplier of 0.1
                        ' would become 0.7.
                        decTemp = MyRandom.Next(intRangeLow, intRangeHigh + 1)
                        decTemp *= arrMultipliers(Utilities.GetRandomCounter100)

                        objValueSet.Values.Add(decTemp)
                    Next

                    ' The operation and size are copied into the set, so the set carries
                    ' everything CalculateSolution and WriteXml use, apart from this class's later
                    ' settings.
                    objValueSet.Operation = Me.Operation
                    objValueSet.TrailSize = Me.TrailSize
                    ' The trail is attached before CalculateSolution is called, so the solution is
                    ' computed on a set that already has its values, operation and trail.
                    If Me.TrailSize = SecretTrailsTrailSizeEnumeration.ThreeXThree Then
                        objValueSet.AddTrail(GetTrailArray3x3())
                    Else
                        objValueSet.AddTrail(GetTrailArray4x4())
                    End If
                    objValueSet.CalculateSolution()

                    ' A new solution is kept at once. Each repeat raises intTemp, and the attempt
                    ' that finds intTemp at 1000, the 1001st, is kept anyway and counted, so the
                    ' loop always ends.
                    If (Not Me.IsDuplicate(objValueSet)) Then
                        Me.ValueSets.Add(objValueSet)
                        Exit Do
                    ElseIf intTemp = 1000 Then
                        Me.ValueSets.Add(objValueSet)
                        Me.DuplicateCount += 1
                        Exit Do
                    Else
                        intTemp += 1
                    End If
                Loop
            Next i

            ' ShowDuplicates is only ever turned on here, never turned off, so a later clean run
            ' leaves an earlier true value in place.
            If Me.DuplicateCount > 0 Then
                Me.ShowDuplicates = True
            End If
        End Sub

        ''' <summary>
        ''' Two sets count as duplicates when their Solution values are equal, even if their numbers
        ''' differ. A set is compared only with sets already kept, so the first set of a run is
        ''' never a duplicate.
        ''' </summary>
        Private Function IsDuplicate(ByVal valueSet As SecretTrailsValueSet) As Boolean
            Dim i As Integer

            For i = 0 To Me.ValueSets.Count - 1
                If Me.ValueSets(i).Solution = valueSet.Solution Then
                    Return True
                End If
            Next i

            Return False
        End Function

        ''' <summary>
        ''' Returns one of 32 fixed paths of cell indices, each starting at 0, 3 or 6 and always
        ''' ending at 11. Cases 24 through 31 repeat the paths of cases 16 through 23, and cases 21,
        ''' 23, 29 and 31 share one path, so those paths are chosen more often than the rest.
        ''' </summary>
        Private Shared Function GetTrailArray3x3() As Integer()
            Dim arrTrail() As Integer

            Select Case Utilities.GetRandomInteger(0, 32)
                Case 0
                    arrTrail = New Integer(5) {0, 3, 6, 7, 8, 11}
                    Return arrTrail
                Case 1
                    arrTrail = New Integer(5) {0, 1, 2, 5, 8, 11}
                    Return arrTrail
                Case 2
                    arrTrail = New Integer(5) {0, 1, 4, 5, 8, 11}
                    Return arrTrail
                Case 3
                    arrTrail = New Integer(5) {0, 3, 4, 7, 8, 11}
                    Return arrTrail
                Case 4
                    arrTrail = New Integer(7) {0, 1, 2, 5, 4, 7, 8, 11}
                    Return arrTrail
                Case 5
                    arrTrail = New Integer(7) {0, 3, 4, 1, 2, 5, 8, 11}
                    Return arrTrail
                Case 6
                    arrTrail = New Integer(5) {0, 3, 4, 5, 8, 11}
                    Return arrTrail
                Case 7
                    arrTrail = New Integer(5) {0, 1, 4, 7, 8, 11}
                    Return arrTrail
                Case 8
                    arrTrail = New Integer(5) {6, 3, 4, 5, 8, 11}
                    Return arrTrail
                Case 9
                    arrTrail = New Integer(5) {6, 7, 4, 5, 8, 11}
                    Return arrTrail
                Case 10
                    arrTrail = New Integer(5) {6, 3, 4, 7, 8, 11}
                    Return arrTrail
                Case 11
                    arrTrail = New Integer(3) {6, 7, 8, 11}
                    Return arrTrail
                Case 12
                    arrTrail = New Integer(7) {6, 3, 0, 1, 2, 5, 8, 11}
                    Return arrTrail
                Case 13
                    arrTrail = New Integer(7) {6, 3, 0, 1, 4, 7, 8, 11}
                    Return arrTrail
                Case 14
                    arrTrail = New Integer(7) {6, 3, 4, 1, 2, 5, 8, 11}
                    Return arrTrail
                Case 15
                    arrTrail = New Integer(7) {6, 3, 0, 1, 4, 5, 8, 11}
                    Return arrTrail
                Case 16
                    arrTrail = New Integer(6) {3, 0, 1, 2, 5, 8, 11}
                    Return arrTrail
                Case 17
                    arrTrail = New Integer(4) {3, 4, 7, 8, 11}
                    Return arrTrail
                Case 18
                    arrTrail = New Integer(4) {3, 6, 7, 8, 11}
                    Return arrTrail
                Case 19
                    arrTrail = New Integer(4) {3, 4, 5, 8, 11}
                    Return arrTrail
                Case 20
                    arrTrail = New Integer(6) {3, 4, 1, 2, 5, 8, 11}
                    Return arrTrail
                Case 21
                    arrTrail = New Integer(6) {3, 6, 7, 4, 5, 8, 11}
                    Return arrTrail
                Case 22
                    arrTrail = New Integer(6) {3, 0, 1, 4, 7, 8, 11}
                    Return arrTrail
                Case 23
                    arrTrail = New Integer(6) {3, 6, 7, 4, 5, 8, 11}
                    Return arrTrail
                Case 24
                    arrTrail = New Integer(6) {3, 0, 1, 2, 5, 8, 11}
                    Return arrTrail
                Case 25
                    arrTrail = New Integer(4) {3, 4, 7, 8, 11}
                    Return arrTrail
                Case 26
                    arrTrail = New Integer(4) {3, 6, 7, 8, 11}
                    Return arrTrail
                Case 27
                    arrTrail = New Integer(4) {3, 4, 5, 8, 11}
                    Return arrTrail
                Case 28
                    arrTrail = New Integer(6) {3, 4, 1, 2, 5, 8, 11}
                    Return arrTrail
                Case 29
                    arrTrail = New Integer(6) {3, 6, 7, 4, 5, 8, 11}
                    Return arrTrail
                Case 30
                    arrTrail = New Integer(6) {3, 0, 1, 4, 7, 8, 11}
                    Return arrTrail
                Case 31
                    arrTrail = New Integer(6) {3, 6, 7, 4, 5, 8, 11}
                    Return arrTrail
            End Select

            ' Reached only when the random draw is not one of the case values 0 through 31.
            Return Nothing
        End Function

        ''' <summary>
        ''' Returns one of 32 fixed paths of cell indices, each starting at 0, 4, 8 or 12 and always
        ''' ending with 15 then 19, from 7 to 11 entries long. Cases 5 and 6 are the same path, as
        ''' are cases 9 and 15.
        ''' </summary>
        Private Shared Function GetTrailArray4x4() As Integer()
            Dim arrTrail() As Integer

            Select Case Utilities.GetRandomInteger(0, 32)
                Case 0
                    arrTrail = New Integer(9) {8, 4, 5, 6, 2, 3, 7, 11, 15, 19}
                    Return arrTrail
                Case 1
                    arrTrail = New Integer(9) {8, 12, 13, 9, 5, 6, 10, 14, 15, 19}
                    Return arrTrail
                Case 2
                    arrTrail = New Integer(7) {8, 9, 13, 14, 10, 11, 15, 19}
                    Return arrTrail
                Case 3
                    arrTrail = New Integer(9) {8, 4, 5, 9, 13, 14, 10, 11, 15, 19}
                    Return arrTrail
                Case 4
                    arrTrail = New Integer(9) {8, 4, 0, 1, 2, 3, 7, 11, 15, 19}
                    Return arrTrail
                Case 5
                    arrTrail = New Integer(9) {8, 12, 13, 14, 10, 6, 7, 11, 15, 19}
                    Return arrTrail
                Case 6
                    arrTrail = New Integer(9) {8, 12, 13, 14, 10, 6, 7, 11, 15, 19}
                    Return arrTrail
                Case 7
                    arrTrail = New Integer(9) {8, 4, 5, 6, 10, 9, 13, 14, 15, 19}
                    Return arrTrail
                Case 8
                    arrTrail = New Integer(7) {0, 4, 5, 9, 10, 14, 15, 19}
                    Return arrTrail
                Case 9
                    arrTrail = New Integer(7) {0, 1, 2, 6, 10, 14, 15, 19}
                    Return arrTrail
                Case 10
                    arrTrail = New Integer(9) {0, 4, 8, 12, 13, 9, 10, 11, 15, 19}
                    Return arrTrail
                Case 11
                    arrTrail = New Integer(7) {0, 4, 8, 12, 13, 14, 15, 19}
                    Return arrTrail
                Case 12
                    arrTrail = New Integer(9) {0, 1, 2, 3, 7, 6, 10, 14, 15, 19}
                    Return arrTrail
                Case 13
                    arrTrail = New Integer(9) {0, 4, 8, 9, 5, 6, 10, 14, 15, 19}
                    Return arrTrail
                Case 14
                    arrTrail = New Integer(7) {0, 1, 5, 9, 10, 11, 15, 19}
                    Return arrTrail
                Case 15
                    arrTrail = New Integer(7) {0, 1, 2, 6, 10, 14, 15, 19}
                    Return arrTrail
                Case 16
                    arrTrail = New Integer(8) {4, 5, 6, 10, 9, 13, 14, 15, 19}
                    Return arrTrail
                Case 17
                    arrTrail = New Integer(8) {4, 0, 1, 5, 9, 10, 11, 15, 19}
                    Return arrTrail
                Case 18
                    arrTrail = New Integer(6) {4, 8, 9, 10, 14, 15, 19}
                    Return arrTrail
                Case 19
                    arrTrail = New Integer(6) {4, 5, 6, 10, 14, 15, 19}
                    Return arrTrail
                Case 20
                    arrTrail = New Integer(8) {4, 8, 12, 13, 14, 10, 11, 15, 19}
                    Return arrTrail
                Case 21
                    arrTrail = New Integer(8) {4, 5, 6, 2, 3, 7, 11, 15, 19}
                    Return arrTrail
                Case 22
                    arrTrail = New Integer(8) {4, 8, 9, 5, 6, 10, 11, 15, 19}
                    Return arrTrail
                Case 23
                    arrTrail = New Integer(10) {4, 0, 1, 5, 9, 13, 14, 10, 11, 15, 19}
                    Return arrTrail
                Case 24
                    arrTrail = New Integer(8) {12, 13, 9, 5, 6, 7, 11, 15, 19}
                    Return arrTrail
                Case 25
                    arrTrail = New Integer(10) {12, 8, 4, 5, 1, 2, 6, 7, 11, 15, 19}
                    Return arrTrail
                Case 26
                    arrTrail = New Integer(6) {12, 8, 9, 10, 11, 15, 19}
                    Return arrTrail
                Case 27
                    arrTrail = New Integer(6) {12, 13, 9, 10, 14, 15, 19}
                    Return arrTrail
                Case 28
                    arrTrail = New Integer(8) {12, 8, 9, 10, 6, 7, 11, 15, 19}
                    Return arrTrail
                Case 29
                    arrTrail = New Integer(8) {12, 8, 4, 5, 9, 10, 14, 15, 19}
                    Return arrTrail
                Case 30
                    arrTrail = New Integer(10) {12, 13, 14, 10, 6, 2, 3, 7, 11, 15, 19}
                    Return arrTrail
                Case 31
                    arrTrail = New Integer(8) {12, 8, 4, 5, 6, 7, 11, 15, 19}
                    Return arrTrail
            End Select

            ' Reached only when the random draw is not one of the case values 0 through 31.
            Return Nothing
        End Function

        ''' <summary>
        ''' Rebuilds Items from scratch, one exercise per value set in the same order. EditItem uses
        ''' the ExerciseIndex set here to find the exercise's answer bank entry.
        ''' </summary>
        Public Sub CreateExercises()
            Dim i As Integer
            Dim objExercise As SecretTrailsExercise

            Me.Items.Clear()

            For i = 0 To Me.ValueSets.Count - 1
                objExercise = New SecretTrailsExercise(Me.ValueSets.Item(i))
                objExercise.ExerciseIndex = i
                Me.Items.Add(objExercise)
            Next i
        End Sub

        ''' <summary>
        ''' Builds each exercise's structure through the base Exercise type. It must run after
        ''' CreateExercises and before RefreshStructure.
        ''' </summary>
        Public Sub CreateStructure()
            Dim objExercise As Exercise

            For Each objExercise In Me.Items
                objExercise.CreateStructure()
            Next
        End Sub

        ''' <summary>
        ''' Runs two passes so that every exercise has its font, colors, cell size and number
        ''' applied before any exercise calculates its dimensions. The loop variable's type requires
        ''' every item in Items to be a SecretTrailsExercise.
        ''' </summary>
        Public Sub RefreshStructure()
            Dim objExercise As SecretTrailsExercise

            For Each objExercise In Me.Items
                objExercise.RefreshStructureFormat(Me.Appearance.MyFont, Me.Appearance.MyColor, Me.Appearance.MyKeyColor, _
                                                   Me.CellSize)

                objExercise.RefreshExerciseNumber(Me.Numbering.MyFont, Me.Numbering.MyColor)
            Next

            For Each objExercise In Me.Items
                objExercise.CalculateDimensions()
            Next
        End Sub

        ''' <summary>
        ''' Applies one scrambled order to both lists so each exercise stays beside its value set.
        ''' For example, with the order 2, 0, 1, new position 0 gets old value set 2 and old
        ''' exercise 2. Items are cloned into temporary lists first, because the originals are
        ''' cleared before being refilled.
        ''' </summary>
        Public Overrides Sub Shuffle()
            Dim tempValueSets As TCollection(Of SecretTrailsValueSet)
            Dim tempExercises As ItemCollection
            Dim arrOrder As TCollection(Of Integer)

            Dim objValueSet As SecretTrailsValueSet
            Dim objExercise As Exercise
            Dim i As Integer

            tempValueSets = New TCollection(Of SecretTrailsValueSet)
            tempExercises = New ItemCollection
            arrOrder = Utilities.GetScrambledIntegers(Me.ValueSets.Count)

            For i = 0 To Me.ValueSets.Count - 1
                tempValueSets.Add(CType(Me.ValueSets(arrOrder.Item(i)).Clone, SecretTrailsValueSet))
                tempExercises.Add(CType(Me.Items.Item(arrOrder.Item(i)).Clone, Exercise))
            Next

            Me.ValueSets.Clear()
            Me.Items.Clear()
            For Each objValueSet In tempValueSets
                Me.ValueSets.Add(CType(objValueSet.Clone, SecretTrailsValueSet))
            Next
            For Each objExercise In tempExercises
                Me.Items.Add(CType(objExercise.Clone, Exercise))
            Next
        End Sub

        ''' <summary>
        ''' Writes this set's element in a fixed order: general properties, the base class's
        ''' content, then a ValueSets element holding each set's own XML. ReadElement reads these
        ''' parts back in the same order.
        ''' </summary>
        Public Overrides Function WriteElement(ByVal writer As XmlTextWriter) As XmlTextWriter
            If writer Is Nothing Then Throw New ArgumentNullException("writer")

            Dim objValueSet As SecretTrailsValueSet

            writer.WriteStartElement(Me.ElementName, "http://www.zallalor.example")
            writer = XmlUtilities.WriteProperties(writer, Me, "General")

            writer = MyBase.WriteElement(writer)

            writer.WriteStartElement("ValueSets", "http://www.zallalor.example")
            For Each objValueSet In Me.ValueSets
                writer = objValueSet.WriteXml(writer)
            Next
            writer.WriteEndElement()

            writer.WriteEndElement()
            Return writer
        End Function

        ''' <summary>
        ''' Writes only the settings and the base class's options, without value sets, so options
        ''' can be saved apart from generated data.
        ''' </summary>
        Public Overrides Function WriteOptions(ByVal writer As XmlTextWriter) As XmlTextWriter
            If writer Is Nothing Then Throw New ArgumentNullException("writer")

            writer = XmlUtilities.WriteProperties(writer, Me, "General")
            writer = MyBase.WriteOptions(writer)

            Return writer
        End Function

        ''' <summary>
        ''' Reads the settings and the base class's content, then appends one value set for each
        ''' child element of the first ValueSets element found. ValueSets is not cleared first, so
        ''' this expects an empty collection, as on a newly constructed set.
        ''' </summary>
        Public Overrides Sub ReadElement(ByVal iterator As XPathNodeIterator)
            Dim objTempNavigator As XPathNodeIterator
            Dim objLoopNavigator As XPathNodeIterator
            Dim objValueSet As SecretTrailsValueSet

            If iterator IsNot Nothing Then
                'Read the properties.
                XmlUtilities.ReadProperties(iterator, Me, "General")

                'Read its inherited classes.
                MyBase.ReadElement(iterator)

                'Read the ValueSets.
                objTempNavigator = iterator.Current.SelectDescendants("ValueSets", "http://www.zallalor.example", True)
                ' Moves to the first ValueSets element found among the descendants; any later
                ' ValueSets elements are ignored.
                objTempNavigator.MoveNext()
                objTempNavigator = objTempNavigator.Current.SelectChildren(XPathNodeType.Element)
                ' Each child of ValueSets is one set, and the set's own child elements are what
                ' SecretTrailsValueSet.ReadXml receives.
                If objTempNavigator.Count > 0 Then
                    Do While objTempNavigator.MoveNext
                        objLoopNavigator = objTempNavigator.Current.SelectChildren(XPathNodeType.Element)
                        objValueSet = New SecretTrailsValueSet
                        objValueSet.ReadXml(objLoopNavigator)
                        Me.ValueSets.Add(objValueSet)
                    Loop
                End If
            End If
        End Sub

        ''' <summary>
        ''' Mirrors WriteOptions, reading the settings and then the base class's options. A Nothing
        ''' iterator is ignored.
        ''' </summary>
        Public Overrides Sub ReadOptions(ByVal iterator As XPathNodeIterator)
            If iterator IsNot Nothing Then
                XmlUtilities.ReadProperties(iterator, Me, "General")
                MyBase.ReadOptions(iterator)
            End If
        End Sub

        ''' <summary>
        ''' Returns True only when the item is an exercise of this puzzle type and its edit is
        ''' accepted. In that case the answer bank entry at ExerciseIndex is replaced with the newly
        ''' formatted solution. A Nothing item, another item type or a cancelled edit returns False.
        ''' </summary>
        Public Overrides Function EditItem(ByVal item As Items.Item) As Boolean
            If item IsNot Nothing Then
                If item.ItemType = ItemTypeEnumeration.Exercise Then
                    Dim objExercise As SecretTrailsExercise = TryCast(item, SecretTrailsExercise)

                    If objExercise IsNot Nothing Then
                        If objExercise.Edit() Then
                            Me.AnswerBank.ChangeAnswerBank(objExercise.ExerciseIndex, objExercise.AcquireFormattedSolution)
                            Return True
                        End If
                    End If
                End If
            End If

            Return False
        End Function

        ''' <summary>
        ''' MemberwiseClone leaves the copy sharing this set's ValueSets collection, so the copy is
        ''' given the collection returned by ValueSets.Clone. The base class then copies its own
        ''' state onto the same object.
        ''' </summary>
        Public Overrides Function Clone() As Object
            Dim objTemp As SecretTrails

            objTemp = CType(Me.MemberwiseClone, SecretTrails)
            objTemp._valueSets = CType(Me.ValueSets.Clone, TCollection(Of SecretTrailsValueSet))
            objTemp = CType(MyBase.Clone(objTemp), SecretTrails)

            Return objTemp
        End Function
    End Class
End Namespace
