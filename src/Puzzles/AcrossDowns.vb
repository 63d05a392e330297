' Generates worksheet sets of across-downs puzzles. Each puzzle is a 7 by 7 grid stored row by row
' as 49 items (index = row * 7 + column), where three rows and three columns of three numbers each
' lead through an equals sign to a result, and a grand total sits in the bottom-right cell.
' GenerateNewData fills ValueSets with one value set per exercise according to Operation;
' CreateExercises wraps each set in an AcrossDownsExercise at the same index; CreateStructure
' builds each grid; RefreshStructure applies font, colors and cell size and then measures. After a
' file is read, SetupAfterOpen rebuilds the exercises from the stored value sets rather than
' drawing new numbers, and Shuffle reorders ValueSets and Items with one permutation so the two
' lists stay index-aligned.
Imports ZallaLor.MathResourceStudio5.DocData
Imports ZallaLor.MathResourceStudio5.Items
Imports ZallaLor.MathResourceStudio5.MyMath
Imports ZallaLor.MathResourceStudio5.MyCollections
Imports ZallaLor.MathResourceStudio5.Enumerations
Imports System.Globalization
Imports System.ComponentModel
Imports VisualHint.SmartPropertyGrid


Namespace Puzzles
Public Class AcrossDowns
    Inherits ExerciseSet

    ''' <summary>
    ''' Holds one value set per generated exercise; after CreateExercises, position i matches the
    ''' exercise at Items(i).
    ''' </summary>
    Private _valueSets As New TCollection(Of AcrossDownsValueSet)
    Private _operation As AcrossDownsOperationEnumeration = _
        AcrossDownsOperationEnumeration.Addition
    ''' <summary>
    ''' The default value range is 1 to 10.
    ''' </summary>
    Private _rangeHigh As Int32 = 10
    Private _rangeLow As Int32 = 1
    ''' <summary>
    ''' The cell size is in hundredths of an inch, as the help text in GetProperties states; the
    ''' default is 40.
    ''' </summary>
    Private _cellSize As Int32 = 40

    Public ReadOnly Property ValueSets() As TCollection(Of AcrossDownsValueSet)
        Get
            Return _valueSets
        End Get
    End Property

    <PropertyValueDisplayedAs(New String() {"Addition", "Subtraction", _
    "Addition and Subtraction"}), Browsable(True)> _
    Public Property Operation() As AcrossDownsOperationEnumeration
        Get
            Return _operation
        End Get
        Set(ByVal SetValue As AcrossDownsOperationEnumeration)
            _operation = SetValue
        End Set
    End Property

    <Browsable(True), PropertyValidator(GetType(PropertyValidatorMinMax), _
    -999, 999)> _
    Public Property RangeHigh() As Int32
        Get
            Return _rangeHigh
        End Get
        Set(ByVal newRangeHigh As Int32)
            _rangeHigh = newRangeHigh
        End Set
    End Property


    <Browsable(True), PropertyValidator(GetType(PropertyValidatorMinMax), _
    -999, 999)> _
      Public Property RangeLow() As Int32
        Get
            Return _rangeLow
        End Get
        Set(ByVal newRangeLow As Int32)
            _rangeLow = newRangeLow
        End Set
    End Property

    <Browsable(True), PropertyValidator(GetType(PropertyValidatorMinMax), _
    25, 100)> _
    Public Property CellSize() As Int32
        Get
            Return _cellSize
        End Get
        Set(ByVal newCellSize As Int32)
            _cellSize = newCellSize
        End Set
    End Property

    ''' <summary>
    ''' Appends this set's own options after the common ones from GetInitialProperties and before
    ''' GetFinalProperties. Operation and both range ends carry the ExerciseSetGenerate tag, while
    ''' Cell Size carries DocumentRefresh.
    ''' </summary>
    Public Overrides Sub GetProperties(ByVal propGrid As PropertyGrid)
        If propGrid Is Nothing Then Throw New ArgumentNullException("propGrid")

        Dim propEnum As PropertyEnumerator = Nothing
        Dim myProp As PropertyEnumerator = Nothing
        propEnum = GetInitialProperties(propGrid)

        myProp = propGrid.AppendProperty(propEnum, 3, "Operation", Me, "Operation", "")
        myProp.Property.Feel = propGrid.GetRegisteredFeel("radiobutton")
        myProp.Property.Value.Look =  _
            New PropertyRadioButtonLook()
        ' Makes the row tall enough for one radio button per displayed value, which gives three
        ' for the names listed in the attribute on Operation.
        myProp.Property.HeightMultiplier = _
            myProp.Property.Value.GetDisplayedValues.Length
        myProp.Property.Comment = "Sets the operation for the across-downs."
        myProp.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate

        ' The limits are formatted with the N0 pattern in the current culture, so the help text
        ' shows them in the user's number format.
        Dim rangeMinimum As String = CInt((-999)).ToString("N0", CultureInfo.CurrentCulture)
        Dim rangeBetween As String = " to "
        Dim rangeMaximum As String = CInt((999)).ToString("N0", CultureInfo.CurrentCulture)

        myProp = propGrid.AppendProperty(propEnum, 1, "Range High", Me, "RangeHigh", "")
        myProp.Property.Comment = "Sets the high end of the value range. Valid values: " & _
                    rangeMinimum & rangeBetween & rangeMaximum
        myProp.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate

        myProp = propGrid.AppendProperty(propEnum, 1, "Range Low", Me, "RangeLow", "")
        myProp.Property.Comment = "Sets the low end of the value range. Valid values: " & _
                    rangeMinimum & rangeBetween & rangeMaximum
        myProp.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate

        myProp = propGrid.AppendProperty(propEnum, 5, "Cell Size", Me, "CellSize", "")
        myProp.Property.Feel = propGrid.GetRegisteredFeel("editupdown")
        myProp.Property.Comment = "Sets the cell size in 100ths of an inch (25 = 1/4 inch, 40 = 1 cm). Valid values: 25 - 100"
        myProp.Property.Tag = PropertyTagEnumeration.DocumentRefresh

        GetFinalProperties(propGrid)

    End Sub


    ''' <summary>
    ''' New sets start with two exercises and no answer bank; the numbers themselves are created
    ''' only by ExerciseSetGenerate.
    ''' </summary>
    Public Sub New()
        ElementName = "Puzzles.AcrossDowns"
        Name = "Across-Downs"
        NumberOfExercises = 2
        Instructions.Text = "Solve."
        HasAnswerBank = False
    End Sub


    ''' <summary>
    ''' CreateExercises reads ValueSets and CreateStructure reads Items, so the three calls must run
    ''' in this order before the base step.
    ''' </summary>
    Public Overrides Sub ExerciseSetGenerate()
        GenerateNewData()
        CreateExercises()
        CreateStructure()
        MyBase.ExerciseSetGenerate()
    End Sub


    ''' <summary>
    ''' Runs after a file has been read. ReadElement has already filled ValueSets, so the exercises
    ''' are rebuilt from those stored numbers instead of new ones, then formatted and measured.
    ''' </summary>
    Public Overrides Sub SetupAfterOpen(ByVal width As Int32)
        CreateExercises()
        CreateStructure()
        RefreshStructure()
        MyBase.SetupAfterOpen(width)
    End Sub


    Public Overrides Sub Refresh()
        MyBase.Refresh()
        RefreshStructure()
    End Sub


    ''' <summary>
    ''' Only restyles and remeasures the existing grids; the numbers are left as they are.
    ''' </summary>
    Public Overrides Sub ExerciseSetUpdate()
        RefreshStructure()
        MyBase.ExerciseSetUpdate()
    End Sub


    ''' <summary>
    ''' Each exercise gets up to 1,001 attempts (counter 0 to 1000). A set that is not a duplicate
    ''' is kept at once. If the attempt with counter 1000 is still a duplicate, it is kept anyway
    ''' and counted in DuplicateCount; counter then becomes 1001 and the loop ends. ShowDuplicates
    ''' is only ever set here, never cleared.
    ''' </summary>
    Public Overrides Sub GenerateNewData()
        Dim counter As Int32

        Dim lowValue As Int32 = RangeLow
        Dim highValue As Int32 = RangeHigh
        lowValue = MyMath.Utilities.CheckMinValue(lowValue, highValue)

        ' Regeneration replaces all previous sets and resets the duplicate tally.
        ValueSets.Clear()
        DuplicateCount = 0

        Dim index As Int32
        For index = 0 To NumberOfExercises - 1
            counter = 0
            Do
                Dim valueSet As New AcrossDownsValueSet

                Select Case Operation
                    Case AcrossDownsOperationEnumeration.Addition
                        valueSet.AddItems(GetAdditionValues(lowValue, highValue))
                    Case AcrossDownsOperationEnumeration.Subtraction
                        valueSet.AddItems(GetSubtractionValues(lowValue, highValue))
                    Case AcrossDownsOperationEnumeration.AdditionSubtraction
                        valueSet.AddItems(GetAdditionSubtractionValues(lowValue, highValue))
                End Select

                If Not IsDuplicate(valueSet) Then
                    ValueSets.Add(valueSet)
                    Exit Do
                Else
                    If counter = 1000 Then
                        ValueSets.Add(valueSet)
                        DuplicateCount = DuplicateCount + 1
                    End If
                End If
                counter = counter + 1
            Loop While counter <= 1000
        Next

        If DuplicateCount > 0 Then ShowDuplicates = True
    End Sub


    ''' <summary>
    ''' Two sets count as the same when both the top-left cell (index 0) and the bottom-right cell
    ''' (index 48) match; no other cell is compared. For addition, these are the first number and
    ''' the grand total.
    ''' </summary>
    Private Function IsDuplicate(ByVal valueSet As AcrossDownsValueSet) As Boolean
        Dim index As Int32
        For index = 0 To ValueSets.Count - 1
            If ValueSets.Item(index).Items(0).NumericValue = valueSet.Items(0).NumericValue _
            And ValueSets.Item(index).Items(48).NumericValue = valueSet.Items(48).NumericValue Then
                Return True
            End If
        Next
        Return False
    End Function


    ''' <summary>
    ''' Layout by index: numbers at 0, 2, 4 / 14, 16, 18 / 28, 30, 32; row results at 6, 20, 34;
    ''' column results at 42, 44, 46; and the grand total at 48, which is the sum of the column
    ''' results. Cells 8, 10, 12, 22, 24, 26, 36, 38 and 40 stay blank. For example, numbers 1 to 9
    ''' in reading order give rows 6, 15, 24, columns 12, 15, 18 and a total of 45.
    ''' </summary>
    Private Function GetAdditionValues(ByVal rangeLow As Int32, _
    ByVal rangeHigh As Int32) As TCollection(Of AcrossDownItem)
        Dim values As New TCollection(Of AcrossDownItem)
        Dim currentItem As AcrossDownItem
        Dim index As Int32
        ' Items are added in index order, so each Case that reads values(n) reads only cells with
        ' smaller indexes, which already exist.
        For index = 0 To 48
            currentItem = New AcrossDownItem
            Select Case index
                Case 0, 2, 4, 14, 16, 18, 28, 30, 32
                    currentItem.NumericValue = MyRandom.Next(rangeLow, rangeHigh + 1)
                Case 1, 3, 7, 9, 11, 13, 15, 17, 21, 23, 25, 27, 29, 31, 43, 45
                    currentItem.StringValue = My.Resources.SymbolAddition
                Case 5, 19, 33, 35, 37, 39, 41, 47
                    currentItem.StringValue = My.Resources.SymbolEquivalent
                Case 6
                    currentItem.NumericValue = values(0).NumericValue + values(2).NumericValue + values(4).NumericValue
                    ' Answer marks the cells that hold computed results: 6, 20, 34, 42, 44, 46 and
                    ' 48.
                    currentItem.Answer = True
                Case 20
                    currentItem.NumericValue = values(14).NumericValue + values(16).NumericValue + values(18).NumericValue
                    currentItem.Answer = True
                Case 34
                    currentItem.NumericValue = values(28).NumericValue + values(30).NumericValue + values(32).NumericValue
                    currentItem.Answer = True
                Case 42
                    currentItem.NumericValue = values(0).NumericValue + values(14).NumericValue + values(28).NumericValue
                    currentItem.Answer = True
                Case 44
                    currentItem.NumericValue = values(2).NumericValue + values(16).NumericValue + values(30).NumericValue
                    currentItem.Answer = True
                Case 46
                    currentItem.NumericValue = values(4).NumericValue + values(18).NumericValue + values(32).NumericValue
                    currentItem.Answer = True
                Case 48
                    currentItem.NumericValue = values(42).NumericValue + values(44).NumericValue + values(46).NumericValue
                    currentItem.Answer = True
                Case Else
                    currentItem.StringValue = String.Empty
            End Select
            values.Add(currentItem)
        Next
        Return values
    End Function


    ''' <summary>
    ''' Builds a finished addition grid, then swaps six pairs of cells so that every row and column
    ''' reads as a first number minus two others giving the result. Assigning through NumericValue
    ''' keeps each cell's text in step. Cells 6, 18, 30 and 42 keep their addition values.
    ''' </summary>
    Private Function GetSubtractionValues(ByVal rangeLow As Int32, _
    ByVal rangeHigh As Int32) As TCollection(Of AcrossDownItem)
        Dim values As New TCollection(Of AcrossDownItem)
        Dim currentItem As AcrossDownItem

        Dim index As Int32
        For index = 0 To 48
            currentItem = New AcrossDownItem
            Select Case index
                Case 0, 2, 4, 14, 16, 18, 28, 30, 32
                    currentItem.NumericValue = MyRandom.Next(rangeLow, rangeHigh + 1)
                Case 1, 3, 7, 9, 11, 13, 15, 17, 21, 23, 25, 27, 29, 31, 43, 45
                    currentItem.StringValue = My.Resources.SymbolSubtraction
                Case 5, 19, 33, 35, 37, 39, 41, 47
                    currentItem.StringValue = My.Resources.SymbolEquivalent
                Case 6
                    currentItem.NumericValue = values(0).NumericValue + values(2).NumericValue + values(4).NumericValue
                    currentItem.Answer = True
                Case 20
                    currentItem.NumericValue = values(14).NumericValue + values(16).NumericValue + values(18).NumericValue
                    currentItem.Answer = True
                Case 34
                    currentItem.NumericValue = values(28).NumericValue + values(30).NumericValue + values(32).NumericValue
                    currentItem.Answer = True
                Case 42
                    currentItem.NumericValue = values(0).NumericValue + values(14).NumericValue + values(28).NumericValue
                    currentItem.Answer = True
                Case 44
                    currentItem.NumericValue = values(2).NumericValue + values(16).NumericValue + values(30).NumericValue
                    currentItem.Answer = True
                Case 46
                    currentItem.NumericValue = values(4).NumericValue + values(18).NumericValue + values(32).NumericValue
                    currentItem.Answer = True
                Case 48
                    currentItem.NumericValue = values(42).NumericValue + values(44).NumericValue + values(46).NumericValue
                    currentItem.Answer = True
                Case Else
                    currentItem.StringValue = String.Empty
            End Select
            values.Add(currentItem)
        Next

        Dim temp As Int32

        ' The grand total moves to the top-left and the first number moves to the bottom-right.
        ' With numbers 1 to 9 in reading order, the rows become 45 - 24 - 15 = 6, 18 - 9 - 6 = 3
        ' and 15 - 8 - 5 = 2, and the bottom row becomes 12 - 7 - 4 = 1. The Answer flags are not
        ' moved, and the cells they mark still hold each row's or column's result.
        temp = values(48).NumericValue
        values(48).NumericValue = values(0).NumericValue
        values(0).NumericValue = temp

        temp = values(20).NumericValue
        values(20).NumericValue = values(4).NumericValue
        values(4).NumericValue = temp

        temp = values(34).NumericValue
        values(34).NumericValue = values(2).NumericValue
        values(2).NumericValue = temp

        temp = values(44).NumericValue
        values(44).NumericValue = values(28).NumericValue
        values(28).NumericValue = temp

        temp = values(46).NumericValue
        values(46).NumericValue = values(14).NumericValue
        values(14).NumericValue = temp

        temp = values(32).NumericValue
        values(32).NumericValue = values(16).NumericValue
        values(16).NumericValue = temp

        Return values
    End Function


    ''' <summary>
    ''' Mixes the two operations. Rows read 0 - 2 + 4, 14 + 16 - 18 and 28 - 30 + 32; columns read 0
    ''' - 14 + 28, 2 + 16 - 30 and 4 - 18 + 32; and 48 adds the three column results. The cells that
    ''' are subtracted are drawn with an upper bound taken from the cells they are subtracted from.
    ''' </summary>
    Private Function GetAdditionSubtractionValues(ByVal rangeLow As Int32, ByVal rangeHigh As Int32) As TCollection(Of AcrossDownItem)
        Dim values As New TCollection(Of AcrossDownItem)
        Dim currentItem As AcrossDownItem

        Dim localMax As Int32
        Dim index As Int32
        For index = 0 To 48
            currentItem = New AcrossDownItem
            Select Case index
                Case 0, 4, 16, 28, 32
                    currentItem.NumericValue = MyRandom.Next(rangeLow, rangeHigh + 1)
                Case 2
                    'local max
                    localMax = values(0).NumericValue
                    ' The upper bound is cell 0, the value that cell 2 is subtracted from in row
                    ' 0.
                    currentItem.NumericValue = MyRandom.Next(rangeLow, localMax + 1)
                Case 14
                    ' Copying cell 2 makes column 0's first step, 0 - 14, the same as row 0's, 0 -
                    ' 2. This also makes the three row results and the three column results add up
                    ' to the same total.
                    currentItem.NumericValue = values(2).NumericValue
                Case 18
                    'local max
                    If values(4).NumericValue < values(16).NumericValue Then
                        localMax = values(4).NumericValue
                    Else
                        localMax = values(16).NumericValue
                    End If
                    currentItem.NumericValue = MyRandom.Next(rangeLow, localMax + 1)
                Case 30
                    'local max
                    If values(28).NumericValue < values(16).NumericValue Then
                        localMax = values(28).NumericValue
                    Else
                        localMax = values(16).NumericValue
                    End If
                    currentItem.NumericValue = MyRandom.Next(rangeLow, localMax + 1)
                Case 1, 7, 11, 17, 23, 29
                    currentItem.StringValue = My.Resources.SymbolSubtraction
                Case 3, 9, 13, 15, 21, 25, 27, 31, 43, 45
                    currentItem.StringValue = My.Resources.SymbolAddition
                Case 5, 19, 33, 35, 37, 39, 41, 47
                    currentItem.StringValue = My.Resources.SymbolEquivalent
                Case 6
                    currentItem.NumericValue = values(0).NumericValue - values(2).NumericValue + _
                        values(4).NumericValue
                    currentItem.Answer = True
                Case 20
                    currentItem.NumericValue = values(14).NumericValue + values(16).NumericValue - _
                        values(18).NumericValue
                    currentItem.Answer = True
                Case 34
                    currentItem.NumericValue = values(28).NumericValue - values(30).NumericValue + _
                        values(32).NumericValue
                    currentItem.Answer = True
                Case 42
                    currentItem.NumericValue = values(0).NumericValue - values(14).NumericValue + _
                        values(28).NumericValue
                    currentItem.Answer = True
                Case 44
                    currentItem.NumericValue = values(2).NumericValue + values(16).NumericValue - _
                        values(30).NumericValue
                    currentItem.Answer = True
                Case 46
                    currentItem.NumericValue = values(4).NumericValue - values(18).NumericValue + _
                        values(32).NumericValue
                    currentItem.Answer = True
                ' For example, 9, 4, 6 / 4, 7, 5 / 8, 3, 2 give rows 11, 6, 7 and columns 13, 8,
                ' 3. Both sets of results sum to 24, which is the value at 48.
                Case 48
                    currentItem.NumericValue = values(42).NumericValue + values(44).NumericValue + _
                        values(46).NumericValue
                    currentItem.Answer = True
                Case Else
                    currentItem.StringValue = String.Empty
            End Select
            values.Add(currentItem)
        Next
        Return values
    End Function


    ''' <summary>
    ''' Replaces all exercises; each one receives the value set at the same index and records that
    ''' index.
    ''' </summary>
    Public Sub CreateExercises()
        Dim index As Int32
        Dim currentExercise As AcrossDownsExercise
        Items.Clear()
        For index = 0 To ValueSets.Count - 1
            currentExercise = New AcrossDownsExercise(ValueSets(index))
            currentExercise.ExerciseIndex = index
            Items.Add(currentExercise)
        Next
    End Sub

    Public Sub CreateStructure()
        Dim currentExercise As Exercise
        For Each currentExercise In Items
            currentExercise.CreateStructure()
        Next
    End Sub


    ''' <summary>
    ''' Every exercise is reformatted first and measured only in a second pass, because
    ''' CalculateDimensions reads the table's width and height.
    ''' </summary>
    Public Sub RefreshStructure()
        Dim currentExercise As AcrossDownsExercise
        ' The typed loop variable converts each item, so Items is expected to hold only
        ' AcrossDownsExercise objects here.
        For Each currentExercise In Items
            currentExercise.RefreshStructureFormat(Appearance.MyFont, _
                Appearance.MyColor, Appearance.MyKeyColor, CellSize)
            currentExercise.RefreshExerciseNumber(Numbering.MyFont, _
                Numbering.MyColor)
        Next
        For Each currentExercise In Items
            currentExercise.CalculateDimensions()
        Next
    End Sub


    ''' <summary>
    ''' The same scrambled index is used for both lists, so value set i and exercise i still belong
    ''' together afterward. Entries are cloned into temporary lists and cloned again when put back,
    ''' and each cloned exercise carries its own copy of its value set.
    ''' </summary>
    Public Overrides Sub Shuffle()
        Dim tempValueSets As New TCollection(Of AcrossDownsValueSet)
        Dim tempExercises As New ItemCollection
        Dim currentItem As AcrossDownsValueSet
        Dim currentExercise As Exercise
        Dim scrambledIntegers As TCollection(Of Int32) = _
            MyMath.Utilities.GetScrambledIntegers(ValueSets.Count)

        Dim index As Int32
        For index = 0 To ValueSets.Count - 1
            tempValueSets.Add(CType(ValueSets.Item(scrambledIntegers(index)).Clone, AcrossDownsValueSet))
            tempExercises.Add(CType(Items(scrambledIntegers(index)).Clone, Exercise))
        Next

        ValueSets.Clear()
        Items.Clear()
        For Each currentItem In tempValueSets
            ValueSets.Add(CType(currentItem.Clone, AcrossDownsValueSet))
        Next
        For Each currentExercise In tempExercises
            Items.Add(CType(currentExercise.Clone, Exercise))
        Next

    End Sub

    ''' <summary>
    ''' Writes this set as one element: the General properties, then the base content, then a
    ''' ValueSets element with one child per value set. ReadElement reads these parts back in the
    ''' same order.
    ''' </summary>
    Public Overrides Function WriteElement(ByVal writer As Xml.XmlTextWriter) As Xml.XmlTextWriter
        If writer Is Nothing Then Throw New ArgumentNullException("writer")

        writer.WriteStartElement(ElementName, "http://www.zallalor.com")
        writer = XmlUtilities.WriteProperties(writer, Me, "General")
        writer = MyBase.WriteElement(writer)
        writer.WriteStartElement("ValueSets", "http://www.zallalor.com")
        Dim currentValueSet As AcrossDownsValueSet
        For Each currentValueSet In ValueSets
            writer = currentValueSet.WriteXml(writer)
        Next
        writer.WriteEndElement()
        writer.WriteEndElement()

        Return writer
    End Function


    ''' <summary>
    ''' Writes only the General properties and the base options, with no value sets, so settings can
    ''' be stored without puzzle content.
    ''' </summary>
    Public Overrides Function WriteOptions(ByVal writer As Xml.XmlTextWriter) As Xml.XmlTextWriter
        If writer Is Nothing Then Throw New ArgumentNullException("writer")

        writer = XmlUtilities.WriteProperties(writer, Me, "General")
        writer = MyBase.WriteOptions(writer)
        Return writer
    End Function


    ''' <summary>
    ''' Reads back what WriteElement wrote. The first ValueSets descendant is located, and each of
    ''' its child elements becomes a new value set appended to ValueSets in file order. Exercises
    ''' are built later, in SetupAfterOpen.
    ''' </summary>
    Public Overrides Sub ReadElement(ByVal iterator As Xml.XPath.XPathNodeIterator)
        If Not iterator Is Nothing Then
            XmlUtilities.ReadProperties(iterator, Me, "General")
            MyBase.ReadElement(iterator)

            Dim valueSetNodes As Xml.XPath.XPathNodeIterator
            valueSetNodes = iterator.Current.SelectDescendants("ValueSets", "http://www.zallalor.com", True)
            valueSetNodes.MoveNext()
            valueSetNodes = valueSetNodes.Current.SelectChildren(Xml.XPath.XPathNodeType.Element)

            If valueSetNodes.Count > 0 Then
                Dim currentItem As AcrossDownsValueSet
                Dim children As Xml.XPath.XPathNodeIterator
                Do While valueSetNodes.MoveNext
                    currentItem = New AcrossDownsValueSet
                    children = valueSetNodes.Current.SelectChildren(Xml.XPath.XPathNodeType.Element)
                    currentItem.ReadXml(children)
                    ValueSets.Add(currentItem)
                Loop
            End If
        End If
    End Sub


    Public Overrides Sub ReadOptions(ByVal iterator As Xml.XPath.XPathNodeIterator)
        If Not iterator Is Nothing Then
            XmlUtilities.ReadProperties(iterator, Me, "General")
            MyBase.ReadOptions(iterator)
        End If
    End Sub


    ''' <summary>
    ''' Acts only on exercise items that are AcrossDownsExercise objects. When the exercise's Edit
    ''' reports a change, the answer bank entry at the exercise's index is replaced with its
    ''' formatted solution and True is returned.
    ''' </summary>
    Public Overrides Function EditItem(ByVal item As Item) As Boolean
        If Not item Is Nothing AndAlso item.ItemType = ItemTypeEnumeration.Exercise Then
            Dim acrossDownsExercise As AcrossDownsExercise = TryCast(item, AcrossDownsExercise)
            If Not acrossDownsExercise Is Nothing Then
                If acrossDownsExercise.Edit Then
                    AnswerBank.ChangeAnswerBank(acrossDownsExercise.ExerciseIndex, acrossDownsExercise.AcquireFormattedSolution)
                    Return True
                End If
            End If

        End If
        Return False
    End Function


    ''' <summary>
    ''' MemberwiseClone copies fields, so the value-set collection is replaced with its own clone
    ''' before the result goes through the base Clone overload.
    ''' </summary>
    Public Overrides Function Clone() As Object
        Dim clonedAcrossDowns As AcrossDowns
        clonedAcrossDowns = CType(MyBase.MemberwiseClone, AcrossDowns)
        clonedAcrossDowns._valueSets = CType(ValueSets.Clone, TCollection(Of AcrossDownsValueSet))
        clonedAcrossDowns = CType(Clone(clonedAcrossDowns), AcrossDowns)

        Return clonedAcrossDowns
    End Function
End Class
End Namespace
