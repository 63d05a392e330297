' Builds a worksheet set of magic-square exercises. For each exercise it draws a random base and
' increment, lays them into one of eight fixed 3x3 or ten fixed 4x4 layouts, and keeps the result
' as a MagicSquaresValueSet in ValueSets. ExerciseSetGenerate runs the full chain: new numbers,
' then solutions and hints, then one exercise per value set, then their structure.
' ExerciseSetUpdate only redoes solutions and hints, and Refresh only reapplies formatting and
' sizes. ValueSets and Items are parallel collections: exercise i wraps value set i, and Shuffle
' reorders both with one permutation so the pairing holds. WriteElement saves settings and squares
' to XML, ReadElement restores them, and SetupAfterOpen then rebuilds the exercises from the
' loaded sets instead of drawing new ones.
Imports System.ComponentModel
Imports System.Xml
Imports System.Xml.XPath
Imports ZallaLor.MathResourceStudio5.Items
Imports ZallaLor.MathResourceStudio5.Enumerations
Imports VisualHint.SmartPropertyGrid
''' <summary>
''' The magic number of every square follows from its layout: 3 * base * increment for 3x3 and 34 +
''' 4 * base * increment for 4x4, as traced in the two value builders below.
''' </summary>
Public Class MagicSquares
    Inherits DocData.ExerciseSet

#Region "Class Members"
    ''' <summary>
    ''' One entry per exercise, in exercise order. Items holds the matching MagicSquaresExercise at
    ''' the same index, so anything that adds, removes or reorders entries here has to do the same
    ''' to Items.
    ''' </summary>
    Private _valueSets As New MyCollections.TCollection(Of MagicSquaresValueSet)
    ''' <summary>
    ''' Chooses which builder GenerateNewData calls. The value is also copied onto each new value
    ''' set, so sets made before a size change keep their old size until new data is generated.
    ''' </summary>
    Private _squareSize As MagicSquaresSizeEnumeration = MagicSquaresSizeEnumeration.ThreeXThree
    ''' <summary>
    ''' With the default bases 4 to 8 and increments 1 to 2, the 3x3 centre cell, base * increment,
    ''' lies between 4 * 1 = 4 and 8 * 2 = 16.
    ''' </summary>
    Private _baseRangeHigh As Integer = 8
    Private _baseRangeLow As Integer = 4
    ''' <summary>
    ''' In 3x3 squares the increment multiplies every offset, so it sets the gap between cells. In
    ''' 4x4 squares it only shifts all sixteen values by base * increment.
    ''' </summary>
    Private _incrementRangeHigh As Integer = 2
    Private _incrementRangeLow As Integer = 1
    ''' <summary>
    ''' Number of clues handed to each value set's SetHints.
    ''' </summary>
    Private _hints As Integer = 3
    ''' <summary>
    ''' Passed to every exercise by RefreshStructure, so changing it needs only a refresh, not new
    ''' numbers.
    ''' </summary>
    Private _cellSize As Integer = 55
    Private _magicNumberLabelText As String = "Magic Number:"
#End Region

#Region "Class Properties"
    ''' <summary>
    ''' Read-only only as a reference: GenerateNewData and ReadElement still clear and add through
    ''' it.
    ''' </summary>
    Public ReadOnly Property ValueSets() As MyCollections.TCollection(Of MagicSquaresValueSet)
        Get
            Return Me._valueSets
        End Get
    End Property

    ''' <summary>
    ''' The grid shows the two enumeration values as these strings. The setter only stores the value
    ''' and regenerates nothing by itself.
    ''' </summary>
    <Browsable(True), PropertyValueDisplayedAs("3 x 3", "4 x 4")> _
    Public Property SquareSize() As MagicSquaresSizeEnumeration
        Get
            Return Me._squareSize
        End Get
        Set(ByVal Value As MagicSquaresSizeEnumeration)
            Me._squareSize = Value
        End Set
    End Property

    ''' <summary>
    ''' The min-max validator governs edits made in the property grid. The setter has no check of
    ''' its own, so code that assigns the property directly can store any Integer.
    ''' </summary>
    <Browsable(True), PropertyValidator(GetType(PropertyValidatorMinMax), -99, 99)> _
    Public Property BaseRangeHigh() As Integer
        Get
            Return Me._baseRangeHigh
        End Get
        Set(ByVal Value As Integer)
            Me._baseRangeHigh = Value
        End Set
    End Property

    ''' <summary>
    ''' Nothing here keeps Low at or below High. GenerateNewData adjusts a local copy through
    ''' CheckMinValue and leaves this stored value as it is.
    ''' </summary>
    <Browsable(True), PropertyValidator(GetType(PropertyValidatorMinMax), -99, 99)> _
    Public Property BaseRangeLow() As Integer
        Get
            Return Me._baseRangeLow
        End Get
        Set(ByVal Value As Integer)
            Me._baseRangeLow = Value
        End Set
    End Property

    <Browsable(True), PropertyValidator(GetType(PropertyValidatorMinMax), -99, 99)> _
    Public Property IncrementRangeHigh() As Integer
        Get
            Return Me._incrementRangeHigh
        End Get
        Set(ByVal Value As Integer)
            Me._incrementRangeHigh = Value
        End Set
    End Property
    ''' <summary>
    ''' The validator allows an increment of 0. That makes every 3x3 cell 0 and turns every 4x4
    ''' square into the plain 1 to 16 layout.
    ''' </summary>
    <Browsable(True), PropertyValidator(GetType(PropertyValidatorMinMax), -99, 99)> _
     Public Property IncrementRangeLow() As Integer
        Get
            Return Me._incrementRangeLow
        End Get
        Set(ByVal Value As Integer)
            Me._incrementRangeLow = Value
        End Set
    End Property

    ''' <summary>
    ''' The upper limit of 8 stays below the nine cells of a 3x3 square.
    ''' </summary>
    <Browsable(True), PropertyValidator(GetType(PropertyValidatorMinMax), 1, 8)> _
    Public Property Hints() As Integer
        Get
            Return Me._hints
        End Get
        Set(ByVal Value As Integer)
            Me._hints = Value
        End Set
    End Property

    <Browsable(True), PropertyValidator(GetType(PropertyValidatorMinMax), 25, 100)> _
     Public Property CellSize() As Integer
        Get
            Return Me._cellSize
        End Get
        Set(ByVal Value As Integer)
            Me._cellSize = Value
        End Set
    End Property

    <Browsable(True)> _
    Public Property MagicNumberLabelText() As String
        Get
            Return Me._magicNumberLabelText
        End Get
        Set(ByVal Value As String)
            Me._magicNumberLabelText = Value
        End Set
    End Property

#End Region

#Region "Class Methods"

#Region "Overriden General Methods"
    ''' <summary>
    ''' Builds this set's section of the property grid between GetInitialProperties and
    ''' GetFinalProperties. Each row binds to a property of this object through its name string, so
    ''' renaming a property also means changing the string in its AppendProperty call.
    ''' </summary>
    Public Overrides Sub GetProperties(ByVal propGrid As PropertyGrid)
        If propGrid Is Nothing Then Throw New ArgumentNullException("propGrid")
        Dim pe As PropertyEnumerator = Nothing
        Dim pn As PropertyEnumerator = Nothing

        ' Every row below is appended under the enumerator returned here.
        pe = Me.GetInitialProperties(propGrid)

        pn = propGrid.AppendProperty(pe, 1, "Square Size", Me, "SquareSize", "")
        ' The four range rows below carry the same tag, which matches the name of the override
        ' that draws new numbers.
        pn.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate
        pn.Property.Comment = "Sets the activity task."

        pn = propGrid.AppendProperty(pe, 1, "Base Range High", Me, "BaseRangeHigh", "")
        pn.Property.Comment = "Sets the high end of the base range which provides the number the magic square is built on. Valid values: -99 to 99"
        pn.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate
        pn = propGrid.AppendProperty(pe, 1, "Base Range Low", Me, "BaseRangeLow", "")
        pn.Property.Comment = "Sets the low end of the base range which provides the number the magic square is built on. Valid values: -99 to 99"
        pn.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate

        pn = propGrid.AppendProperty(pe, 1, "Increment Range High", Me, "IncrementRangeHigh", "")
        pn.Property.Comment = "Sets the high end of the increment range which controls the size and spread of the magic square numbers. Valid values: -99 to 99"
        pn.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate
        pn = propGrid.AppendProperty(pe, 1, "Increment Range Low", Me, "IncrementRangeLow", "")
        pn.Property.Comment = "Sets the low end of the increment range which controls the size and spread of the magic square numbers. Valid values: -99 to 99"
        pn.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate

        ' Tagged ExerciseSetUpdate, the name of the override that only reruns SetSolutions, so a
        ' change of clues keeps the current squares.
        pn = propGrid.AppendProperty(pe, 4, "Clues", Me, "Hints", "")
        pn.Property.Feel = propGrid.GetRegisteredFeel("editupdown")
        pn.Property.Tag = PropertyTagEnumeration.ExerciseSetUpdate
        pn.Property.Comment = "Sets the number of clues. Valid values: 1 to 8"

        ' Cell size and label text are tagged DocumentRefresh: they only feed the formatting in
        ' RefreshStructure and leave the numbers alone.
        pn = propGrid.AppendProperty(pe, 5, "Cell Size", Me, "CellSize", "")
        pn.Property.Feel = propGrid.GetRegisteredFeel("editupdown")
        pn.Property.Comment = "Sets the cell size in 100ths of an inch (25 = 1/4 inch, 40 = 1 cm). Valid values: 25 to 100."
        pn.Property.Tag = PropertyTagEnumeration.DocumentRefresh
        pn = propGrid.AppendProperty(pe, 1, "Magic Number Label Text", Me, "MagicNumberLabelText", "")
        pn.Property.Tag = PropertyTagEnumeration.DocumentRefresh
        pn.Property.Comment = "Sets the text for the magic number label."
        Me.GetFinalProperties(propGrid)
    End Sub
    ''' <summary>
    ''' ElementName becomes the XML element name written by WriteElement. A new set defaults to
    ''' three exercises and no answer bank.
    ''' </summary>
    Public Sub New()
        MyBase.New()
        ElementName = "MagicSquares"
        Name = "Magic Squares"
        NumberOfExercises = 3
        Instructions.Text = "Find the magic number."
        HasAnswerBank = False
    End Sub
#End Region

#Region "Document Settings methods"
    ''' <summary>
    ''' Order matters here. SetSolutions reads the ValueSets that GenerateNewData has just filled,
    ''' CreateExercises wraps each of them, and CreateStructure works on those new Items. The base
    ''' call runs last, once all of them exist.
    ''' </summary>
    Public Overrides Sub ExerciseSetGenerate()
        GenerateNewData()
        SetSolutions()
        CreateExercises()
        CreateStructure()
        MyBase.ExerciseSetGenerate()
    End Sub

    ''' <summary>
    ''' Used when reading set from iFolder or Open and when updating the activity task.
    ''' </summary>
    ''' <remarks></remarks>
    Public Overrides Sub SetupAfterOpen(ByVal width As Integer)  ' Used for iFolder
        ' No GenerateNewData here. The squares and their clues come from ReadElement and are kept,
        ' and only the solutions, exercises and layout are rebuilt from them.
        For Each valueSet As MagicSquaresValueSet In Me.ValueSets
            valueSet.CalculateSolution()
        Next
        CreateExercises()
        CreateStructure()
        ' Formatting and dimensions are applied after the structures exist and before the base
        ' setup runs.
        RefreshStructure()
        MyBase.SetupAfterOpen(width)
    End Sub

    ''' <summary>
    ''' Reapplies fonts, colours, cell size and label to the existing exercises after the base
    ''' refresh. Numbers and clues stay unchanged.
    ''' </summary>
    Public Overrides Sub Refresh()
        MyBase.Refresh()
        RefreshStructure()
    End Sub

    ''' <summary>
    ''' Reruns CalculateSolution and SetHints on the current value sets only, so the squares
    ''' themselves stay the same.
    ''' </summary>
    Public Overrides Sub ExerciseSetUpdate() 'Update property was changed
        SetSolutions()
        MyBase.ExerciseSetUpdate()
    End Sub
#End Region

    ''' <summary>
    ''' The magic square values are created here.
    ''' </summary>
    ''' <remarks></remarks>
    Public Overrides Sub GenerateNewData()
        Dim base As Integer
        Dim rangeLow As Integer = Me.BaseRangeLow
        Dim rangeHigh As Integer = Me.BaseRangeHigh
        Dim duplicate As Boolean
        Dim valueSet As MagicSquaresValueSet
        Dim values As MyCollections.TCollection(Of MagicSquaresNumber)
        Dim iteration As Integer
        Dim increment As Integer
        Dim incrementLow As Integer = Me.IncrementRangeLow
        Dim incrementHigh As Integer = Me.IncrementRangeHigh

        ' Only the local copies pass through CheckMinValue, and every draw below uses them. The
        ' stored properties keep what was entered.
        rangeLow = MyMath.Utilities.CheckMinValue(rangeLow, rangeHigh)
        incrementLow = MyMath.Utilities.CheckMinValue(incrementLow, incrementHigh)

        ' Each outer pass adds exactly one set, so after clearing, ValueSets(j) for every j below
        ' i is a set accepted in an earlier pass, and the comparison loop never indexes past the
        ' end.
        Me.ValueSets.Clear()
        DuplicateCount = 0
        For i As Integer = 0 To Me.NumberOfExercises - 1
            ' Up to 1001 tries per exercise. A candidate is kept as soon as it differs from every
            ' earlier set, and on try 1000 it is kept anyway. With a narrow range such as base 4
            ' to 4 and increment 1 to 1, the 3x3 builder can give at most eight different layouts,
            ' so a ninth exercise has to repeat one.
            For iteration = 0 To 1000
                base = MyRandom.Next(rangeLow, rangeHigh + 1)
                increment = MyRandom.Next(incrementLow, incrementHigh + 1)
                If Me.SquareSize = MagicSquaresSizeEnumeration.ThreeXThree Then
                    values = Me.GetMagicSquareValues3x3(base, increment)
                Else
                    values = Me.GetMagicSquareValues4x4(base, increment)
                End If
                ' duplicate ends True only if some earlier set IsEqual to the candidate. For i = 0
                ' the loop body never runs, and duplicate keeps its initial False.
                For j As Integer = 0 To i - 1
                    If Me.ValueSets(j).IsEqual(values) Then
                        duplicate = True
                        Exit For
                    Else
                        duplicate = False
                    End If
                Next
                If Not duplicate Then
                    valueSet = New MagicSquaresValueSet
                    valueSet.AddNumbers(values)
                    valueSet.SquareSize = SquareSize
                    Me.ValueSets.Add(valueSet)
                    Exit For
                End If
                ' Reached only when try 1000 still produced a duplicate, because a unique
                ' candidate leaves the loop above before this check. DuplicateCount counts these
                ' kept repeats.
                If iteration = 1000 Then    ' Keep the duplicate
                    valueSet = New MagicSquaresValueSet
                    valueSet.AddNumbers(values)
                    valueSet.SquareSize = SquareSize
                    Me.ValueSets.Add(valueSet)
                    DuplicateCount += 1
                End If
            Next
        Next
        ' ShowDuplicates is set only when at least one exercise had to keep a repeat; this method
        ' never sets it back to False.
        If DuplicateCount > 0 Then Me.ShowDuplicates = True
    End Sub

    ''' <summary>
    ''' Fills nine cells, read in index order as three rows of three, with (base + k) * increment
    ''' for k from -4 to 4, with base * increment at the centre, index 4. Each case arranges the
    ''' offsets so that every row, column and diagonal adds to zero, which makes each line sum to 3
    ''' * base * increment. Example: base 4, increment 2, case 0 gives 14 4 6 / 0 8 16 / 10 12 2,
    ''' and every line sums to 24.
    ''' </summary>
    Private Function GetMagicSquareValues3x3(ByVal base As Integer, ByVal increment As Integer) As MyCollections.TCollection(Of MagicSquaresNumber)
        Dim msn As MagicSquaresNumber
        Dim values As New MyCollections.TCollection(Of MagicSquaresNumber)
        Dim variation As Integer

        For i As Integer = 0 To 8
            msn = New MagicSquaresNumber
            values.Add(msn)
        Next
        ' Cases 0 to 7 are the eight rotations and reflections of one layout. For example, case 1
        ' is case 0 turned half way round, with every offset negated. A negative base or increment
        ' simply gives negative cells.
        variation = MyRandom.Next(8)
        Select Case variation
            Case 0
                values(0).Value = (base + 3) * increment
                values(1).Value = (base - 2) * increment
                values(2).Value = (base - 1) * increment
                values(3).Value = (base - 4) * increment
                values(4).Value = (base) * increment
                values(5).Value = (base + 4) * increment
                values(6).Value = (base + 1) * increment
                values(7).Value = (base + 2) * increment
                values(8).Value = (base - 3) * increment
            Case 1
                values(0).Value = (base - 3) * increment
                values(1).Value = (base + 2) * increment
                values(2).Value = (base + 1) * increment
                values(3).Value = (base + 4) * increment
                values(4).Value = (base) * increment
                values(5).Value = (base - 4) * increment
                values(6).Value = (base - 1) * increment
                values(7).Value = (base - 2) * increment
                values(8).Value = (base + 3) * increment
            Case 2
                values(0).Value = (base - 1) * increment
                values(1).Value = (base + 4) * increment
                values(2).Value = (base - 3) * increment
                values(3).Value = (base - 2) * increment
                values(4).Value = (base) * increment
                values(5).Value = (base + 2) * increment
                values(6).Value = (base + 3) * increment
                values(7).Value = (base - 4) * increment
                values(8).Value = (base + 1) * increment
            Case 3
                values(0).Value = (base + 1) * increment
                values(1).Value = (base - 4) * increment
                values(2).Value = (base + 3) * increment
                values(3).Value = (base + 2) * increment
                values(4).Value = (base) * increment
                values(5).Value = (base - 2) * increment
                values(6).Value = (base - 3) * increment
                values(7).Value = (base + 4) * increment
                values(8).Value = (base - 1) * increment
            Case 4
                values(0).Value = (base + 1) * increment
                values(1).Value = (base + 2) * increment
                values(2).Value = (base - 3) * increment
                values(3).Value = (base - 4) * increment
                values(4).Value = (base) * increment
                values(5).Value = (base + 4) * increment
                values(6).Value = (base + 3) * increment
                values(7).Value = (base - 2) * increment
                values(8).Value = (base - 1) * increment
            Case 5
                values(0).Value = (base - 3) * increment
                values(1).Value = (base + 4) * increment
                values(2).Value = (base - 1) * increment
                values(3).Value = (base + 2) * increment
                values(4).Value = (base) * increment
                values(5).Value = (base - 2) * increment
                values(6).Value = (base + 1) * increment
                values(7).Value = (base - 4) * increment
                values(8).Value = (base + 3) * increment
            Case 6
                values(0).Value = (base - 1) * increment
                values(1).Value = (base - 2) * increment
                values(2).Value = (base + 3) * increment
                values(3).Value = (base + 4) * increment
                values(4).Value = (base) * increment
                values(5).Value = (base - 4) * increment
                values(6).Value = (base - 3) * increment
                values(7).Value = (base + 2) * increment
                values(8).Value = (base + 1) * increment
            Case 7
                values(0).Value = (base + 3) * increment
                values(1).Value = (base - 4) * increment
                values(2).Value = (base + 1) * increment
                values(3).Value = (base - 2) * increment
                values(4).Value = (base) * increment
                values(5).Value = (base + 2) * increment
                values(6).Value = (base - 1) * increment
                values(7).Value = (base + 4) * increment
                values(8).Value = (base - 3) * increment
        End Select
        Return values
    End Function


    ''' <summary>
    ''' Fills sixteen cells with k + base * increment. Each case places k = 1 to 16, read in index
    ''' order as four rows of four, so that every row, column and both diagonals of k add to 34; the
    ''' magic number is therefore 34 + 4 * base * increment. Unlike the 3x3 builder, the increment
    ''' does not widen the spread, so the cells are always sixteen consecutive integers. Example:
    ''' base 4, increment 2 shifts each cell by 8, giving cells 9 to 24 and magic number 66.
    ''' </summary>
    Private Function GetMagicSquareValues4x4(ByVal base As Integer, ByVal increment As Integer) As MyCollections.TCollection(Of MagicSquaresNumber)
        Dim msn As MagicSquaresNumber
        Dim values As New MyCollections.TCollection(Of MagicSquaresNumber)
        Dim variation As Integer

        For i As Integer = 0 To 15
            msn = New MagicSquaresNumber
            values.Add(msn)
        Next
        variation = MyRandom.Next(10)
        If variation = 0 Then
            ' In variation 0 the top row is 1 + 8 + 10 + 15 = 34 and the main diagonal is 1 + 13 +
            ' 16 + 4 = 34. The shift adds base * increment to each of the four cells in a line.
            values(0).Value = (1 + base * increment)
            values(1).Value = (8 + base * increment)
            values(2).Value = (10 + base * increment)
            values(3).Value = (15 + base * increment)
            values(4).Value = (12 + base * increment)
            values(5).Value = (13 + base * increment)
            values(6).Value = (3 + base * increment)
            values(7).Value = (6 + base * increment)
            values(8).Value = (7 + base * increment)
            values(9).Value = (2 + base * increment)
            values(10).Value = (16 + base * increment)
            values(11).Value = (9 + base * increment)
            values(12).Value = (14 + base * increment)
            values(13).Value = (11 + base * increment)
            values(14).Value = (5 + base * increment)
            values(15).Value = (4 + base * increment)
        ElseIf variation = 1 Then
            values(0).Value = (3 + base * increment)
            values(1).Value = (6 + base * increment)
            values(2).Value = (9 + base * increment)
            values(3).Value = (16 + base * increment)
            values(4).Value = (13 + base * increment)
            values(5).Value = (12 + base * increment)
            values(6).Value = (7 + base * increment)
            values(7).Value = (2 + base * increment)
            values(8).Value = (8 + base * increment)
            values(9).Value = (1 + base * increment)
            values(10).Value = (14 + base * increment)
            values(11).Value = (11 + base * increment)
            values(12).Value = (10 + base * increment)
            values(13).Value = (15 + base * increment)
            values(14).Value = (4 + base * increment)
            values(15).Value = (5 + base * increment)
        ElseIf variation = 2 Then
            values(0).Value = (4 + base * increment)
            values(1).Value = (14 + base * increment)
            values(2).Value = (7 + base * increment)
            values(3).Value = (9 + base * increment)
            values(4).Value = (15 + base * increment)
            values(5).Value = (1 + base * increment)
            values(6).Value = (12 + base * increment)
            values(7).Value = (6 + base * increment)
            values(8).Value = (10 + base * increment)
            values(9).Value = (8 + base * increment)
            values(10).Value = (13 + base * increment)
            values(11).Value = (3 + base * increment)
            values(12).Value = (5 + base * increment)
            values(13).Value = (11 + base * increment)
            values(14).Value = (2 + base * increment)
            values(15).Value = (16 + base * increment)
        ElseIf variation = 3 Then
            values(0).Value = (6 + base * increment)
            values(1).Value = (3 + base * increment)
            values(2).Value = (16 + base * increment)
            values(3).Value = (9 + base * increment)
            values(4).Value = (15 + base * increment)
            values(5).Value = (10 + base * increment)
            values(6).Value = (5 + base * increment)
            values(7).Value = (4 + base * increment)
            values(8).Value = (1 + base * increment)
            values(9).Value = (8 + base * increment)
            values(10).Value = (11 + base * increment)
            values(11).Value = (14 + base * increment)
            values(12).Value = (12 + base * increment)
            values(13).Value = (13 + base * increment)
            values(14).Value = (2 + base * increment)
            values(15).Value = (7 + base * increment)
        ElseIf variation = 4 Then
            values(0).Value = (16 + base * increment)
            values(1).Value = (7 + base * increment)
            values(2).Value = (9 + base * increment)
            values(3).Value = (2 + base * increment)
            values(4).Value = (10 + base * increment)
            values(5).Value = (1 + base * increment)
            values(6).Value = (15 + base * increment)
            values(7).Value = (8 + base * increment)
            values(8).Value = (5 + base * increment)
            values(9).Value = (14 + base * increment)
            values(10).Value = (4 + base * increment)
            values(11).Value = (11 + base * increment)
            values(12).Value = (3 + base * increment)
            values(13).Value = (12 + base * increment)
            values(14).Value = (6 + base * increment)
            values(15).Value = (13 + base * increment)
        ElseIf variation = 5 Then
            values(0).Value = (7 + base * increment)
            values(1).Value = (13 + base * increment)
            values(2).Value = (12 + base * increment)
            values(3).Value = (2 + base * increment)
            values(4).Value = (4 + base * increment)
            values(5).Value = (10 + base * increment)
            values(6).Value = (15 + base * increment)
            values(7).Value = (5 + base * increment)
            values(8).Value = (14 + base * increment)
            values(9).Value = (8 + base * increment)
            values(10).Value = (1 + base * increment)
            values(11).Value = (11 + base * increment)
            values(12).Value = (9 + base * increment)
            values(13).Value = (3 + base * increment)
            values(14).Value = (6 + base * increment)
            values(15).Value = (16 + base * increment)
        ElseIf variation = 6 Then
            values(0).Value = (9 + base * increment)
            values(1).Value = (2 + base * increment)
            values(2).Value = (16 + base * increment)
            values(3).Value = (7 + base * increment)
            values(4).Value = (15 + base * increment)
            values(5).Value = (8 + base * increment)
            values(6).Value = (10 + base * increment)
            values(7).Value = (1 + base * increment)
            values(8).Value = (4 + base * increment)
            values(9).Value = (11 + base * increment)
            values(10).Value = (5 + base * increment)
            values(11).Value = (14 + base * increment)
            values(12).Value = (6 + base * increment)
            values(13).Value = (13 + base * increment)
            values(14).Value = (3 + base * increment)
            values(15).Value = (12 + base * increment)
        ElseIf variation = 7 Then
            values(0).Value = (14 + base * increment)
            values(1).Value = (2 + base * increment)
            values(2).Value = (11 + base * increment)
            values(3).Value = (7 + base * increment)
            values(4).Value = (15 + base * increment)
            values(5).Value = (3 + base * increment)
            values(6).Value = (10 + base * increment)
            values(7).Value = (6 + base * increment)
            values(8).Value = (1 + base * increment)
            values(9).Value = (13 + base * increment)
            values(10).Value = (8 + base * increment)
            values(11).Value = (12 + base * increment)
            values(12).Value = (4 + base * increment)
            values(13).Value = (16 + base * increment)
            values(14).Value = (5 + base * increment)
            values(15).Value = (9 + base * increment)
        ElseIf variation = 8 Then
            values(0).Value = (8 + base * increment)
            values(1).Value = (11 + base * increment)
            values(2).Value = (13 + base * increment)
            values(3).Value = (2 + base * increment)
            values(4).Value = (1 + base * increment)
            values(5).Value = (14 + base * increment)
            values(6).Value = (12 + base * increment)
            values(7).Value = (7 + base * increment)
            values(8).Value = (10 + base * increment)
            values(9).Value = (5 + base * increment)
            values(10).Value = (3 + base * increment)
            values(11).Value = (16 + base * increment)
            values(12).Value = (15 + base * increment)
            values(13).Value = (4 + base * increment)
            values(14).Value = (6 + base * increment)
            values(15).Value = (9 + base * increment)
        ElseIf variation = 9 Then
            values(0).Value = (10 + base * increment)
            values(1).Value = (11 + base * increment)
            values(2).Value = (5 + base * increment)
            values(3).Value = (8 + base * increment)
            values(4).Value = (15 + base * increment)
            values(5).Value = (2 + base * increment)
            values(6).Value = (16 + base * increment)
            values(7).Value = (1 + base * increment)
            values(8).Value = (6 + base * increment)
            values(9).Value = (7 + base * increment)
            values(10).Value = (9 + base * increment)
            values(11).Value = (12 + base * increment)
            values(12).Value = (3 + base * increment)
            values(13).Value = (14 + base * increment)
            values(14).Value = (4 + base * increment)
            values(15).Value = (13 + base * increment)
        End If
        Return values
    End Function

    ' Sets each answer and the prompting hints.
    Private Sub SetSolutions()
        ' CalculateSolution runs before SetHints on each set. This path is used by
        ' ExerciseSetGenerate and ExerciseSetUpdate; SetupAfterOpen calls only CalculateSolution,
        ' so loaded clues are kept.
        For Each valueSet As MagicSquaresValueSet In Me.ValueSets
            valueSet.CalculateSolution()
            valueSet.SetHints(Me.Hints)
        Next
    End Sub

    ''' <summary>
    ''' This method creates an exercise for each value set.  It does not draw to the screen.
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub CreateExercises()
        Dim exercise As MagicSquaresExercise

        ' Items is rebuilt from scratch, so ExerciseIndex i always equals the position of the
        ' value set the exercise wraps. EditItem uses that index for the answer bank.
        Me.Items.Clear()
        For i As Integer = 0 To Me.ValueSets.Count - 1
            exercise = New MagicSquaresExercise(Me.ValueSets(i))
            exercise.ExerciseIndex = i
            Me.Items.Add(exercise)
        Next
    End Sub

    Public Sub CreateStructure()
        ' Works on whatever Items currently holds, so it belongs after CreateExercises.
        For Each ex As Exercise In Me.Items
            ex.CreateStructure()
        Next
    End Sub

    Public Sub RefreshStructure()
        Dim msx As MagicSquaresExercise

        ' Each item is converted to MagicSquaresExercise, which fails for any other item type.
        ' CreateExercises only ever adds that type.
        For Each msx In Me.Items
            msx.RefreshStructureFormat(Me.Appearance.MyFont, Me.Appearance.MyColor, Me.Appearance.MyKeyColor, Me.CellSize, Me.MagicNumberLabelText)
            msx.RefreshExerciseNumber(Me.Numbering.MyFont, Me.Numbering.MyColor)
        Next
        ' Dimensions are calculated in a second pass, only after every exercise has received its
        ' new format and numbering.
        For Each msx In Me.Items
            msx.CalculateDimensions()
        Next
    End Sub

    ''' <summary>
    ''' This sub scrambles the order of the value sets and their exercises.
    ''' </summary>
    ''' <remarks></remarks>
    Public Overrides Sub Shuffle()
        Dim indexList As MyCollections.TCollection(Of Integer)
        Dim shuffledValueSets As New MyCollections.TCollection(Of MagicSquaresValueSet)
        Dim shuffledItems As New Items.ItemCollection

        ' One scrambled index list drives both collections, so the exercise at position i still
        ' wraps the value set at position i. Items must hold at least as many entries as
        ' ValueSets, as CreateExercises ensures.
        indexList = MyMath.Utilities.GetScrambledIntegers(Me.ValueSets.Count)
        For i As Integer = 0 To Me.ValueSets.Count - 1
            shuffledValueSets.Add(DirectCast(Me.ValueSets(indexList(i)).Clone(), MagicSquaresValueSet))
            shuffledItems.Add(DirectCast(Me.Items(indexList(i)).Clone(), Exercise))
        Next
        ' The clones were collected in temporary collections first because both originals are
        ' cleared before the shuffled copies are added back.
        Me.ValueSets.Clear()
        Me.Items.Clear()
        For Each valueSet As MagicSquaresValueSet In shuffledValueSets
            Me.ValueSets.Add(DirectCast(valueSet.Clone(), MagicSquaresValueSet))
        Next
        For Each ex As Exercise In shuffledItems
            Me.Items.Add(DirectCast(ex.Clone(), Exercise))
        Next
    End Sub  'Shuffle

    ''' <summary>
    ''' This function is an overide main Document method, which is used to create an XML string to save all essential data for this set.
    ''' </summary>
    ''' <param name="writer"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Overrides Function WriteElement(ByVal writer As XmlTextWriter) As XmlTextWriter
        If writer Is Nothing Then Throw New ArgumentNullException("writer")
        ' The namespace must match the one ReadElement uses when it searches for the ValueSets
        ' element.
        writer.WriteStartElement(Me.ElementName, "http://www.zallalor.com")
        ' Written in this order: General properties, then the base set's data, then the ValueSets
        ' block. ReadElement reads them back in the same order.
        writer = XmlUtilities.WriteProperties(writer, Me, "General")
        writer = MyBase.WriteElement(writer)

        ' One child per value set, in collection order, so a reopened set keeps its exercise
        ' order.
        writer.WriteStartElement("ValueSets", "http://www.zallalor.com")
        For Each valuesSet As MagicSquaresValueSet In Me.ValueSets
            writer = valuesSet.WriteXml(writer)
        Next
        writer.WriteEndElement()

        writer.WriteEndElement()
        Return writer
    End Function

    ''' <summary>
    ''' Saves settings only, without ValueSets, so stored options carry no squares.
    ''' </summary>
    Public Overrides Function WriteOptions(ByVal writer As XmlTextWriter) As XmlTextWriter
        If writer Is Nothing Then Throw New ArgumentNullException("writer")
        writer = XmlUtilities.WriteProperties(writer, Me, "General")
        writer = MyBase.WriteOptions(writer)
        Return writer
    End Function

    Public Overrides Sub ReadElement(ByVal iterator As XPathNodeIterator)
        If Not iterator Is Nothing Then
            XmlUtilities.ReadProperties(iterator, Me, "General")
            MyBase.ReadElement(iterator)
            Dim valueSetsIterator As XPathNodeIterator
            Dim valueSetIterator As XPathNodeIterator

            ' Finds the first ValueSets element at or below the current node; the True lets the
            ' current node itself match. The next two lines then move onto it and take its element
            ' children, one per saved set.
            valueSetsIterator = iterator.Current.SelectDescendants("ValueSets", "http://www.zallalor.com", True)
            valueSetsIterator.MoveNext()
            valueSetsIterator = valueSetsIterator.Current.SelectChildren(XPathNodeType.Element)
            If valueSetsIterator.Count > 0 Then
                Dim valueSet As MagicSquaresValueSet
                ' Each set's own element children go to ReadXml. Sets are appended to whatever
                ' ValueSets already holds, which for a new instance is empty; SetupAfterOpen later
                ' computes their solutions and exercises.
                Do While valueSetsIterator.MoveNext
                    valueSet = New MagicSquaresValueSet
                    valueSetIterator = valueSetsIterator.Current.SelectChildren(XPathNodeType.Element)
                    valueSet.ReadXml(valueSetIterator)
                    Me.ValueSets.Add(valueSet)
                Loop
            End If
        End If
    End Sub

    Public Overrides Sub ReadOptions(ByVal iterator As XPathNodeIterator)
        If Not iterator Is Nothing Then
            XmlUtilities.ReadProperties(iterator, Me, "General")
            MyBase.ReadOptions(iterator)
        End If
    End Sub

    Public Overrides Function EditItem(ByVal item As Items.Item) As Boolean
        Dim magicSquareEx As MagicSquaresExercise

        ' Only exercise items that are MagicSquaresExercise get edited. A Nothing item, any other
        ' item, or an Edit that returns False leads to the False at the end.
        If item IsNot Nothing AndAlso item.ItemType = ItemTypeEnumeration.Exercise Then
            magicSquareEx = TryCast(item, MagicSquaresExercise)
            If magicSquareEx IsNot Nothing Then
                If magicSquareEx.Edit Then
                    ' The answer bank entry at the exercise's index is replaced with its formatted
                    ' solution, so it stays in step with the edited square.
                    Me.AnswerBank.ChangeAnswerBank(magicSquareEx.ExerciseIndex, magicSquareEx.AcquireFormattedSolution)
                    Return True
                End If
            End If
        End If
        Return False
    End Function  'EditItem

    ''' <summary>
    ''' Creates a copy of this set together with its value sets.
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Overrides Function Clone() As Object
        Dim set_ As MagicSquares

        ' MemberwiseClone copies references, so without the next line the copy and this set would
        ' share one ValueSets collection.
        set_ = DirectCast(Me.MemberwiseClone, MagicSquares)
        set_._valueSets = DirectCast(Me.ValueSets.Clone(), MyCollections.TCollection(Of MagicSquaresValueSet))
        ' The copy then passes through the one-argument Clone overload, and its result is what
        ' gets returned.
        set_ = DirectCast(Me.Clone(set_), MagicSquares)
        Return set_
    End Function 'Clone
#End Region

End Class
