' Builds a worksheet exercise set in which each exercise shows one random whole number and asks
' for its first several multiples. GenerateNewData draws the numbers into ValueSets. SetSolutions
' copies NumberOfMultiples into each value set and computes its answer. CreateExercises wraps each
' value set in a MultiplesExercise at the same position, and CreateStructure and RefreshStructure
' then build and lay out those items. Grid properties are tagged so that a change either redraws
' the numbers or only recomputes solutions. ValueSets is what gets saved to and read from XML, and
' the exercises are rebuilt from it after opening.
Imports ZallaLor.MathResourceStudio5.Enumerations
Imports ZallaLor.MathResourceStudio5.MyCollections
Imports ZallaLor.MathResourceStudio5.MyMath
Imports MyItems = ZallaLor.MathResourceStudio5.Items

Public Class Multiples
    Inherits DocData.ExerciseSet

#Region "    Private data"

    ''' <summary>
    ''' Holds the numbers behind the exercises. After CreateExercises, its order and count match
    ''' Items, and each exercise's ExerciseIndex is its position here.
    ''' </summary>
    Private _valueSets As New TCollection(Of MultiplesValueSet)
#End Region

#Region "    Properties"
    Public ReadOnly Property ValueSets As TCollection(Of MultiplesValueSet)
        Get
            Return _valueSets
        End Get
    End Property

    ''' <summary>
    ''' Both bounds are limited by the grid validator to 0 through 9999. GenerateNewData passes
    ''' RangeLow through CheckMinValue against RangeHigh before drawing any number.
    ''' </summary>
    <VisualHint.SmartPropertyGrid.PropertyValidatorAttribute(GetType(VisualHint.SmartPropertyGrid.PropertyValidatorMinMax), 0, 9999), ComponentModel.Browsable(True)> Public Property RangeHigh As Integer = 99
    <VisualHint.SmartPropertyGrid.PropertyValidatorAttribute(GetType(VisualHint.SmartPropertyGrid.PropertyValidatorMinMax), 0, 9999), ComponentModel.Browsable(True)> Public Property RangeLow As Integer = 1
    <VisualHint.SmartPropertyGrid.PropertyValueDisplayedAs("Normal", "Balanced"), ComponentModel.Browsable(True)> Public Property Distribution As Enumerations.DistributionEnumeration = Enumerations.DistributionEnumeration.Balanced
    ''' <summary>
    ''' Limited by the grid to 1 through 10. SetSolutions copies it into every value set, so
    ''' changing it needs no new numbers.
    ''' </summary>
    <ComponentModel.Browsable(True), VisualHint.SmartPropertyGrid.PropertyValidatorAttribute(GetType(VisualHint.SmartPropertyGrid.PropertyValidatorMinMax), 1, 10)> Public Property NumberOfMultiples As Integer = 5
#End Region

#Region "    Public Methods"

    Public Overrides Sub GetProperties(propGrid As VisualHint.SmartPropertyGrid.PropertyGrid)
        If propGrid Is Nothing Then Throw New ArgumentNullException("propGrid")

        Dim props As VisualHint.SmartPropertyGrid.PropertyEnumerator = Nothing
        Dim prop As VisualHint.SmartPropertyGrid.PropertyEnumerator = Nothing

        'get initial common properties
        props = GetInitialProperties(propGrid)

        prop = propGrid.AppendProperty(props, 2, "Answer Lines", Me, "AnswerLine", "")
        prop.Property.Feel = propGrid.GetRegisteredFeel("checkbox")
        prop.Property.Value.Look = New VisualHint.SmartPropertyGrid.PropertyCheckboxLook
        prop.Property.Tag = Enumerations.PropertyTagEnumeration.DocumentRefresh
        prop.Property.Comment = "Determines whether an answer line is provided for each exercise."

        ' Built from the same 0 and 9999 bounds as the validator attributes and formatted with
        ' group separators for the current culture, giving "0 to 9,999" in English cultures.
        Dim strRange As String = 0.ToString("N0", System.Globalization.CultureInfo.CurrentCulture) _
            & " to " & 9999.ToString("N0", System.Globalization.CultureInfo.CurrentCulture)

        prop = propGrid.AppendProperty(props, 1, "Range High", Me, "RangeHigh", "")
        prop.Property.Comment = "Sets the high end of the value range. Valid values: " & strRange
        ' The range bounds are tagged ExerciseSetGenerate because new numbers must be drawn. The
        ' multiples count below is tagged ExerciseSetUpdate, which only recomputes solutions for
        ' the existing numbers.
        prop.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate

        prop = propGrid.AppendProperty(props, 1, "Range Low", Me, "RangeLow", "")
        prop.Property.Comment = "Sets the low end of the value range. Valid values: " & strRange
        prop.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate

        prop = propGrid.AppendProperty(props, 3, "Distribution", Me, "Distribution", "")
        prop.Property.Feel = propGrid.GetRegisteredFeel("radiobutton")
        prop.Property.Value.Look = New VisualHint.SmartPropertyGrid.PropertyRadioButtonLook
        ' The radio button row is as tall as the number of displayed choices, which is two here:
        ' Normal and Balanced.
        prop.Property.HeightMultiplier = prop.Property.Value.GetDisplayedValues.Length
        prop.Property.Comment = "Determines whether numbers have a normal or balanced distribution of values across the selected range."
        prop.Property.Tag = Enumerations.PropertyTagEnumeration.ExerciseSetGenerate

        prop = propGrid.AppendProperty(props, 4, "Number of Multiples", Me, "NumberOfMultiples", "")
        prop.Property.Feel = propGrid.GetRegisteredFeel("editupdown")
        prop.Property.Tag = Enumerations.PropertyTagEnumeration.ExerciseSetUpdate
        prop.Property.Comment = "Determines the number of multiples to list for each number."

        'get final common properties
        GetFinalProperties(propGrid)
    End Sub

    Public Sub New()
        ElementName = "Multiples"
        Me.Name = "Multiples"
        Me.Instructions.Text = "List the multiples for each number."
        HasAnswerBank = True

        Me.OkToPrintForLimited = True
    End Sub

    ''' <summary>
    ''' The order matters. Solutions need value sets, exercises are built from the value sets, and
    ''' structure is built on the exercises. The base call runs last.
    ''' </summary>
    Public Overrides Sub ExerciseSetGenerate()
        GenerateNewData()
        SetSolutions()
        CreateExercises()
        CreateStructure()

        MyBase.ExerciseSetGenerate()
    End Sub

    ''' <summary>
    ''' Loading restores only the value sets, so solutions, exercises and their structure and
    ''' formatting are rebuilt from them before the base setup receives the width.
    ''' </summary>
    Public Overrides Sub SetupAfterOpen(width As Integer)
        SetSolutions()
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
    ''' Keeps the current numbers and recomputes only their solutions.
    ''' </summary>
    Public Overrides Sub ExerciseSetUpdate()
        SetSolutions()

        MyBase.ExerciseSetUpdate()
    End Sub

    Public Overrides Sub GenerateNewData()
        Dim lowValue As Integer = RangeLow
        Dim highValue As Integer = RangeHigh
        lowValue = MyMath.Utilities.CheckMinValue(lowValue, highValue)
        Dim rangeMain As TCollection(Of DigitRange) = MyMath.Utilities.SetRanges(lowValue, highValue)
        Dim myIntegerAlreadyExists As Boolean
        Dim myCounter As Integer
        Dim myInteger As Integer

        ' Starting from an empty list with DuplicateCount at zero means each generation replaces
        ' the previous numbers entirely.
        ValueSets.Clear()
        DuplicateCount = 0

        'get initial random value for each exercise
        For i As Integer = 0 To NumberOfExercises - 1
            ' Each exercise gets at most 1001 draws, and a draw equal to any earlier exercise's
            ' number is rejected. For example, with range 1 to 3 and five exercises, the first
            ' three exercises take 1, 2 and 3. For the fourth, the draw made when myCounter is
            ' 1000 is kept even though it is a duplicate, and DuplicateCount becomes 1. The
            ' counter then reaches 1001 and the loop ends. The fifth exercise brings
            ' DuplicateCount to 2.
            myCounter = 0
            Do
                myInteger = MyMath.Utilities.GetDistributedRandomInteger(lowValue, highValue, Distribution, rangeMain)
                'check for uniqueness
                For j As Integer = 0 To i - 1
                    If myInteger = ValueSets(j).NumericValue Then
                        myIntegerAlreadyExists = True
                        Exit For
                    Else
                        myIntegerAlreadyExists = False
                    End If
                Next

                If Not myIntegerAlreadyExists Then
                    Dim newValueSet As New MultiplesValueSet()
                    newValueSet.NumericValue = myInteger
                    ValueSets.Add(newValueSet)
                    Exit Do
                Else
                    'just use it if too many tries to find unique
                    If myCounter = 1000 Then
                        Dim newValueSet As New MultiplesValueSet()
                        newValueSet.NumericValue = myInteger
                        ValueSets.Add(newValueSet)
                        DuplicateCount += 1
                    End If
                End If
                myCounter += 1
            Loop Until myCounter > 1000
        Next

        ' This only sets the flag. A generation with no duplicates leaves ShowDuplicates as it
        ' was.
        If DuplicateCount > 0 Then ShowDuplicates = True
    End Sub

    ''' <summary>
    ''' Runs before CreateExercises on the generate and open paths, and alone on update.
    ''' </summary>
    Private Sub SetSolutions()
        For Each s As MultiplesValueSet In ValueSets
            s.NumberOfMultiples = NumberOfMultiples
            s.CalculateSolution()
        Next
    End Sub

    ''' <summary>
    ''' Clears the old exercises and adds one per value set, with ExerciseIndex set to that value
    ''' set's position.
    ''' </summary>
    Public Sub CreateExercises()
        Items.Clear()

        For i As Integer = 0 To ValueSets.Count - 1
            Dim xsMultiples As New MultiplesExercise(ValueSets(i))
            xsMultiples.ExerciseIndex = i
            Items.Add(xsMultiples)
        Next
    End Sub

    Public Sub CreateStructure()
        For Each e As MyItems.Exercise In Items
            e.CreateStructure()
        Next
    End Sub

    Public Sub RefreshStructure()
        ' One alignment factor is computed for the whole set and given to every exercise, so they
        ' all share it.
        Dim cur As Integer = AcquireCurrencyAlignmentFactor()

        For Each xs As MultiplesExercise In Items
            xs.CurrencyAlignmentFactor = cur
            xs.RefreshStructureFormat(Appearance.MyFont, Appearance.MyColor, Appearance.MyKeyColor)
            xs.RefreshExerciseNumber(Numbering.MyFont, Numbering.MyColor)
        Next

        ' Runs between formatting and CalculateDimensions, so dimensions are computed with
        ' answer-line widths and visibility already set.
        SetAnswerLines()

        For Each xs As MultiplesExercise In Items
            xs.CalculateDimensions()
        Next
    End Sub

    ''' <summary>
    ''' Uses two passes. The first finds the widest answer label among all exercises, and the second
    ''' gives every exercise that width, so all answer lines are the same length. With no items, the
    ''' width stays 0.
    ''' </summary>
    Public Sub SetAnswerLines()
        Dim e As MyItems.Exercise
        Dim largestWidth As Integer
        Dim currWidth As Integer
        Dim ansLine As Boolean = AnswerLine

        For Each item As MyItems.Exercise In Items
            e = item
            currWidth = e.AcquireAnswerLabelWidth
            If currWidth > largestWidth Then largestWidth = currWidth
        Next

        For Each item As MyItems.Exercise In Items
            e = item
            e.AnswerLineWidth = largestWidth
            e.SetAnswerLineVisibility(ansLine)
        Next
    End Sub

    Public Overrides Sub Shuffle()

        Dim v As New TCollection(Of MultiplesValueSet)
        Dim itemList As New MyItems.ItemCollection
        ' A scrambled list of indexes, one per value set. For example, with order 2, 0, 1 the new
        ' first entry is the old third.
        Dim order As TCollection(Of Integer) = MyMath.Utilities.GetScrambledIntegers(ValueSets.Count)

        For i As Integer = 0 To ValueSets.Count - 1
            ' Both the value set and the exercise are taken through the same order(i), so each
            ' value set stays paired with its exercise at the new position.
            v.Add(DirectCast(ValueSets(order(i)).Clone, MultiplesValueSet))
            itemList.Add(DirectCast(Me.Items(order(i)).Clone, MyItems.Exercise))
        Next

        ValueSets.Clear()
        Me.Items.Clear()

        For Each value As MultiplesValueSet In v
            ValueSets.Add(DirectCast(value.Clone, MultiplesValueSet))
        Next

        Dim item As MyItems.Exercise
        For Each i As MyItems.Exercise In itemList
            item = i
            Me.Items.Add(DirectCast(item.Clone, MyItems.Exercise))
        Next

        ' Exercises are rebuilt on the shuffled value sets so that each shares its value set.
        ' Each keeps its old index, the key of its own answer bank entry.
        CreateExercises()
        Me.KeepExerciseIndexes(itemList)
        CreateStructure()
        RefreshStructure()

    End Sub

    Public Overrides Function WriteElement(writer As Xml.XmlTextWriter) As Xml.XmlTextWriter
        If writer Is Nothing Then Throw New ArgumentNullException("writer")
        ' Writes the general properties, then the base content, then a ValueSets element with one
        ' child per value set. ReadElement expects this same layout.
        writer.WriteStartElement(ElementName, "http://www.worksheetmaker.example")
        writer = XmlUtilities.WriteProperties(writer, Me, "General")
        writer = MyBase.WriteElement(writer)

        writer.WriteStartElement("ValueSets", "http://www.worksheetmaker.example")
        For Each values As MultiplesValueSet In Me.ValueSets
            writer = values.WriteXml(writer)
        Next
        writer.WriteEndElement()

        writer.WriteEndElement()

        Return writer
    End Function

    Public Overrides Function WriteOptions(writer As Xml.XmlTextWriter) As Xml.XmlTextWriter
        If writer Is Nothing Then Throw New ArgumentNullException("writer")
        writer = XmlUtilities.WriteProperties(writer, Me, "General")
        writer = MyBase.WriteOptions(writer)

        Return writer
    End Function

    Public Overrides Sub ReadElement(iterator As Xml.XPath.XPathNodeIterator)
        If iterator Is Nothing Then Exit Sub
        XmlUtilities.ReadProperties(iterator, Me, "General")
        MyBase.ReadElement(iterator)

        Dim currIterator As Xml.XPath.XPathNodeIterator
        Dim childIterator As Xml.XPath.XPathNodeIterator
        ' Reads only the first ValueSets descendant. Each element child becomes a new value set
        ' appended to ValueSets, which is not cleared first. Solutions are not computed here,
        ' because SetupAfterOpen does that.
        currIterator = iterator.Current.SelectDescendants("ValueSets", "http://www.worksheetmaker.example", True)
        currIterator.MoveNext()
        childIterator = currIterator.Current.SelectChildren(Xml.XPath.XPathNodeType.Element)

        'if there are value sets, get them
        If childIterator.Count > 0 Then
            Dim values As MultiplesValueSet

            Do While childIterator.MoveNext()
                values = New MultiplesValueSet
                currIterator = childIterator.Current.SelectChildren(Xml.XPath.XPathNodeType.Element)
                values.ReadXml(currIterator)
                ValueSets.Add(values)
            Loop
        End If
    End Sub

    Public Overrides Sub ReadOptions(iterator As Xml.XPath.XPathNodeIterator)
        If iterator Is Nothing Then Exit Sub
        XmlUtilities.ReadProperties(iterator, Me, "General")
        MyBase.ReadOptions(iterator)
    End Sub

    Public Overrides Function EditItem(item As MyItems.Item) As Boolean
        ' Returns False, the default, for a null item, a non-exercise item, or an item that is not
        ' a MultiplesExercise.
        If (item Is Nothing) OrElse item.ItemType <> ItemTypeEnumeration.Exercise Then Exit Function
        Dim multExercise As MultiplesExercise = TryCast(item, MultiplesExercise)
        If multExercise Is Nothing Then Exit Function
        If multExercise.Edit Then
            ' After a confirmed edit, the answer bank entry keyed by the exercise's ExerciseIndex
            ' receives the new formatted solution. This is why Shuffle keeps each exercise's old
            ' index.
            Me.AnswerBank.ChangeAnswerBank(multExercise.ExerciseIndex, multExercise.AcquireFormattedSolution)
            Return True
        Else
            Return False
        End If

    End Function

    Public Overrides Function Clone() As Object
        ' MemberwiseClone would leave both objects sharing one value-set collection, so the copy
        ' gets its own cloned collection before being passed to the Clone overload that takes an
        ' object.
        Dim newObj As Multiples = DirectCast(MyBase.MemberwiseClone(), Multiples)
        newObj._valueSets = DirectCast(ValueSets.Clone, TCollection(Of MultiplesValueSet))
        newObj = DirectCast(Clone(newObj), Multiples)
        Return newObj
    End Function

#End Region

End Class
