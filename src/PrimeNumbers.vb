' Builds a worksheet of prime-factor exercises. GenerateNewData draws NumberOfExercises integers
' between RangeLow and RangeHigh into ValueSets, SetSolutions has each value set calculate its
' solution, CreateExercises wraps each value set in a PrimeNumbersExercise indexed by position,
' and CreateStructure and RefreshStructure format and lay the exercises out. ValueSets and Items
' are kept in step by position, which Shuffle and the answer bank depend on. SetupAfterOpen
' rebuilds the exercises from the value sets that ReadElement loaded instead of drawing new
' numbers. GetProperties exposes the range, distribution and answer line settings in the property
' grid.
Imports VisualHint.SmartPropertyGrid
Imports ZallaLor.MathResourceStudio5.Enumerations
Imports ZallaLor.MathResourceStudio5.DocData
Imports System.Globalization
Imports System.Xml
Imports System.Xml.XPath
Imports System.Drawing.Drawing2D
Imports System.Drawing.Printing
Imports ZallaLor.MathResourceStudio5.MyCollections
Imports ZallaLor.MathResourceStudio5.MyMath
Imports ZallaLor.MathResourceStudio5.Items

Public Class PrimeNumbers
    Inherits ExerciseSet

#Region " Declarations "
    Private _valueSets As New TCollection(Of PrimeNumbersValueSet)
    ''' <summary>
    ''' The defaults give a range of 1 to 99; neither setter checks the other bound, and
    ''' GenerateNewData reconciles the two before drawing.
    ''' </summary>
    Private _rangeHigh As Integer = 99
    Private _rangeLow As Integer = 1
    Private _distribution As DistributionEnumeration = DistributionEnumeration.Balanced
#End Region
#Region " Properties "
    Public ReadOnly Property ValueSets() As TCollection(Of PrimeNumbersValueSet)
        Get
            Return _valueSets
        End Get
    End Property
    ''' <summary>
    ''' The grid validator limits entries to 0 through 99,999,999, the same bounds quoted in the
    ''' comment text built in GetProperties.
    ''' </summary>
    <PropertyValidatorAttribute(GetType(VisualHint.SmartPropertyGrid.PropertyValidatorMinMax), _
     New Object() {0, 99999999})> _
     <System.ComponentModel.Browsable(True)> _
    Public Property RangeHigh() As Integer
        Get
            Return _rangeHigh
        End Get
        Set(ByVal value As Integer)
            _rangeHigh = value
        End Set
    End Property
    <System.ComponentModel.Browsable(True)> _
     <PropertyValidatorAttribute(GetType(VisualHint.SmartPropertyGrid.PropertyValidatorMinMax), _
     New Object() {0, 99999999})> _
    Public Property RangeLow() As Integer
        Get
            Return _rangeLow
        End Get
        Set(ByVal value As Integer)
            _rangeLow = value
        End Set
    End Property
    <PropertyValueDisplayedAsAttribute(New String() {"Normal", "Balanced"}), _
    System.ComponentModel.Browsable(True)> _
    Public Property Distribution() As DistributionEnumeration
        Get
            Return _distribution
        End Get
        Set(ByVal value As DistributionEnumeration)
            _distribution = value
        End Set
    End Property
#End Region
#Region " Styling "
    Public Overrides Sub GetProperties(ByVal propGrid As VisualHint.SmartPropertyGrid.PropertyGrid)
        If propGrid Is Nothing Then
            Throw New ArgumentNullException("propGrid")
        End If
        Dim curPropEnum As PropertyEnumerator = Nothing
        Dim newPropEnum As PropertyEnumerator = Nothing
        ' Every property below is appended under this enumerator, and GetFinalProperties is called
        ' only after them.
        curPropEnum = GetInitialProperties(propGrid)
        'Show or hide answer lines
        newPropEnum = propGrid.AppendProperty(curPropEnum, 2, "Answer Lines", Me, "AnswerLine", "")
        newPropEnum.Property.Feel = propGrid.GetRegisteredFeel("checkbox")
        newPropEnum.Property.Value.Look = New PropertyCheckboxLook
        ' This tag differs from the ExerciseSetGenerate tag on the range and distribution rows
        ' because showing or hiding answer lines does not change which numbers are drawn.
        newPropEnum.Property.Tag = PropertyTagEnumeration.DocumentRefresh
        newPropEnum.Property.Comment = "Determines whether an answer line is provided for each exercise."

        ' Formatted with the current culture's group separator, so in en-US this reads "0 to
        ' 99,999,999".
        Dim msg As String = (0).ToString("N0", CultureInfo.CurrentCulture) & " to " & _
            (99999999).ToString("N0", CultureInfo.CurrentCulture)
        'PrimeNumbers High Range
        newPropEnum = propGrid.AppendProperty(curPropEnum, 1, "Range High", Me, "RangeHigh", "")
        newPropEnum.Property.Comment = "Sets the high end of the value range. Valid values: " & msg
        newPropEnum.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate
        'PrimeNumbers Low Range
        newPropEnum = propGrid.AppendProperty(curPropEnum, 1, "Range Low", Me, "RangeLow", "")
        newPropEnum.Property.Comment = "Sets the low end of the value range. Valid values: " & msg
        newPropEnum.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate

        ' Distribution of the numbers along Range (low to high).
        newPropEnum = propGrid.AppendProperty(curPropEnum, 3, "Distribution", Me, "Distribution", "")
        newPropEnum.Property.Feel = propGrid.GetRegisteredFeel("radiobutton")
        newPropEnum.Property.Value.Look = New PropertyRadioButtonLook
        ' Distribution displays two values, "Normal" and "Balanced", so the row is made twice as
        ' tall to give each radio button its own line.
        newPropEnum.Property.HeightMultiplier = newPropEnum.Property.Value.GetDisplayedValues.Length
        newPropEnum.Property.Comment = "Determines whether numbers have a normal or balanced distribution of values across the selected range."
        newPropEnum.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate

        GetFinalProperties(propGrid)
    End Sub
#End Region
#Region " Generation "
    Public Sub New()
        ElementName = "PrimeNumbers"
        Name = "Prime Numbers"
        Instructions.Text = "List the prime factors for each number. Is the number prime?"
        ' EditItem writes to the answer bank by exercise index.
        HasAnswerBank = True
    End Sub

    Public Overrides Sub ExerciseSetGenerate()
        ' Order matters: solutions are set on the fresh value sets before exercises wrap them, and
        ' the structure is built only once Items holds the new exercises.
        GenerateNewData()
        SetSolutions()
        CreateExercises()
        CreateStructure()
        MyBase.ExerciseSetGenerate()
    End Sub
    Public Overloads Overrides Sub SetupAfterOpen(ByVal width As Integer)
        ' No new numbers are drawn here, because the value sets loaded by ReadElement are reused
        ' and the reopened document shows the saved values.
        SetSolutions()
        CreateExercises()
        CreateStructure()
        ' Formats, numbering and answer line widths are applied before the base class receives the
        ' width.
        RefreshStructure()
        MyBase.SetupAfterOpen(width)
    End Sub
    Public Overloads Overrides Sub Refresh()
        MyBase.Refresh()
        RefreshStructure()
    End Sub
    Public Overrides Sub ExerciseSetUpdate()
        MyBase.ExerciseSetUpdate()
    End Sub
    Public Overrides Sub GenerateNewData()
        Dim lowValue As Integer = RangeLow
        Dim aRange As TCollection(Of DigitRange)
        Dim duplicateFound As Boolean
        Dim count As Integer
        Dim newInt As Integer
        Dim highValue As Integer = RangeHigh
        Dim valueSet As PrimeNumbersValueSet
        'If low range is greater than High range, use the high range as the low value.
        lowValue = MyMath.CheckMinValue(lowValue, highValue)
        aRange = MyMath.SetRanges(lowValue, highValue)
        ' Clearing first matters because the duplicate scan below reads ValueSets(J) for J below
        ' I, so entries 0 to I-1 must come from this run.
        ValueSets.Clear()
        DuplicateCount = 0
        'Generate up some randoms
        For I As Integer = 0 To NumberOfExercises - 1
            count = 0 'This is used when checking for duplicates ( > 1000, settle for duplicate)
            ' Each exercise gets at most 1001 draws: count runs 0 to 1000, and a draw that is
            ' still a duplicate at count 1000 is kept and counted, after which count becomes 1001
            ' and the loop ends.
            Do
                newInt = MyMath.GetDistributedRandomInteger(lowValue, highValue, Distribution, aRange)
                'Check to see if it is a duplicate; If so, toss and re-pick.
                For J As Integer = 0 To I - 1
                    ' A match ends the scan with duplicateFound True; with no match, the last pass
                    ' leaves it False.
                    If newInt = ValueSets(J).NumericValue Then
                        duplicateFound = True
                        Exit For
                    End If
                    duplicateFound = False
                Next
                If Not duplicateFound Then
                    valueSet = New PrimeNumbersValueSet
                    valueSet.NumericValue = newInt
                    ValueSets.Add(valueSet)
                    Exit Do
                End If
                'If searching for non-duplicate exceeds 1000, exit and settle for the duplicate.
                If count = 1000 Then
                    valueSet = New PrimeNumbersValueSet
                    valueSet.NumericValue = newInt
                    ValueSets.Add(valueSet)
                    DuplicateCount += 1
                End If
                count += 1
            Loop Until count > 1000
        Next
        ' This method only sets ShowDuplicates; it never clears it.
        If DuplicateCount > 0 Then
            ShowDuplicates = True
        End If
        Return
    End Sub
#End Region
#Region " Create Exercise and Item Collections and Structure "
    Private Sub SetSolutions()
        For Each valueSet As PrimeNumbersValueSet In ValueSets
            valueSet.CalculateSolution()
        Next
    End Sub
    Public Sub CreateExercises()
        '1. Set up List of Exercises.
        Items.Clear()
        For I As Integer = 0 To ValueSets.Count - 1
            Dim exercise As New PrimeNumbersExercise(ValueSets(I))
            exercise.ExerciseIndex = I
            Items.Add(exercise)
        Next
    End Sub
    Public Sub CreateStructure()
        'Set up exercise structure (format data in each exercise).
        For Each exercise As Exercise In Items
            exercise.CreateStructure()
        Next
    End Sub
    Public Sub RefreshStructure()
        ' The factor is computed once and given to every exercise so they all align the same way.
        Dim currencyAlignmentFactor As Integer = AcquireCurrencyAlignmentFactor()
        'Set formats then layout answer sub part labels of each exercise.
        For Each exercise As PrimeNumbersExercise In Items
            exercise.CurrencyAlignmentFactor = currencyAlignmentFactor
            exercise.RefreshStructureFormat(Appearance.MyFont, Appearance.MyColor, Appearance.MyKeyColor)
            exercise.RefreshExerciseNumber(Numbering.MyFont, Numbering.MyColor)
        Next
        'Set answer lines based on the width of the answers.
        SetAnswerLines()
        'Set exercise height layout.
        For Each exercise As PrimeNumbersExercise In Items
            exercise.CalculateDimensions()
        Next
    End Sub 'RefreshStructure 

    Public Sub SetAnswerLines()
        Dim answerLabelWidth As Integer
        Dim exercise As Exercise
        Dim sharedWidth As Integer
        'Determine longest width of each answer line.
        Dim localAnswerLine As Boolean = AnswerLine
        ' sharedWidth starts at 0, so an empty Items changes nothing; with label widths 40, 55 and
        ' 30, every exercise gets 55 and the answer lines line up.
        For Each exercise In Items
            answerLabelWidth = exercise.AcquireAnswerLabelWidth
            If answerLabelWidth > sharedWidth Then
                sharedWidth = answerLabelWidth
            End If
        Next 'For each exercise in Items
        'Apply the shared width to each exercises answer line.
        For Each exercise In Items
            exercise.AnswerLineWidth = sharedWidth
            exercise.SetAnswerLineVisibility(localAnswerLine)
        Next 'For Each exercise In Items
    End Sub 'SetAnswerLines 

    Public Overrides Sub Shuffle()
        Dim shuffledIndexes As TCollection(Of Integer)
        Dim shuffledValueSets As New TCollection(Of PrimeNumbersValueSet)
        Dim shuffledExercises As New ItemCollection
        shuffledIndexes = MyMath.GetScrambledIntegers(ValueSets.Count)
        For I As Integer = 0 To ValueSets.Count - 1
            shuffledValueSets.Add(DirectCast(ValueSets(shuffledIndexes(I)).Clone, PrimeNumbersValueSet))
            shuffledExercises.Add(DirectCast(Items(shuffledIndexes(I)).Clone, Exercise))
        Next
        ' The collections are cleared only after both copies are taken, because the loop above
        ' reads the old collections.
        ValueSets.Clear()
        Items.Clear()
        For Each valueSet As PrimeNumbersValueSet In shuffledValueSets
            ValueSets.Add(DirectCast(valueSet.Clone, PrimeNumbersValueSet))
        Next
        For Each exercise As Exercise In shuffledExercises
            Items.Add(DirectCast(exercise.Clone, Exercise))
        Next
        ' Exercises are rebuilt on the shuffled value sets so that each shares its value set.
        ' Each keeps its old index, the key of its own answer bank entry.
        CreateExercises()
        KeepExerciseIndexes(shuffledExercises)
        CreateStructure()
        ' The refresh is needed because CreateExercises made new exercise objects that have no
        ' formats or dimensions yet.
        RefreshStructure()
    End Sub
#End Region
#Region " Read/Write Section "
    Public Overrides Function WriteElement(ByVal writer As XmlTextWriter) As XmlTextWriter
        If writer Is Nothing Then
            Throw New ArgumentNullException("writer")
        End If
        ' The element is written as PrimeNumbers, then the general properties, then the base set's
        ' content, then ValueSets with one child per value set; ReadElement reads the same shape
        ' back.
        writer.WriteStartElement(ElementName, "http://www.zallalor.com")
        writer = WriteProperties(writer, Me, "General")

        ' Writes the Exercise Set element properties.
        writer = MyBase.WriteElement(writer)
        'Write value sets.
        writer.WriteStartElement("ValueSets", "http://www.zallalor.com")
        For Each valueSet As PrimeNumbersValueSet In ValueSets
            writer = valueSet.WriteXml(writer)
        Next
        writer.WriteEndElement() 'ValueSets.
        writer.WriteEndElement() 'PrimeNumbers.
        Return writer
    End Function
    Public Overrides Function WriteOptions(ByVal writer As XmlTextWriter) As XmlTextWriter
        If writer Is Nothing Then
            Throw New ArgumentNullException("writer")
        End If
        'Write General settings.
        writer = WriteProperties(writer, Me, "General")
        writer = MyBase.WriteOptions(writer)
        Return writer
    End Function
    Public Overrides Sub ReadElement(ByVal iterator As XPathNodeIterator)
        If iterator Is Nothing Then Exit Sub
        'Read general settings.
        ReadProperties(iterator, Me, "General")

        'Read Exercise Set properties.
        MyBase.ReadElement(iterator)

        ''Read ValueSets.
        Dim iteratorValueSets As XPathNodeIterator
        Dim iteratorValueSet As XPathNodeIterator
        ' matchSelf True lets the current node itself match, and only the first ValueSets element
        ' found is used.
        iteratorValueSets = iterator.Current.SelectDescendants _
           ("ValueSets", "http://www.zallalor.com", True)
        iteratorValueSets.MoveNext()
        ' Each child element of ValueSets is one value set, and that child's own elements are
        ' passed to ReadXml.
        iteratorValueSets = iteratorValueSets.Current.SelectChildren(XPathNodeType.Element)
        ' An empty ValueSets element leaves the collection as it was.
        If iteratorValueSets.Count <= 0 Then Exit Sub
        Do While iteratorValueSets.MoveNext
            Dim valueSet As New PrimeNumbersValueSet
            iteratorValueSet = iteratorValueSets.Current.SelectChildren(XPathNodeType.Element)
            valueSet.ReadXml(iteratorValueSet)
            ValueSets.Add(valueSet)
        Loop
    End Sub
    Public Overrides Sub ReadOptions(ByVal iterator As XPathNodeIterator)
        If iterator Is Nothing Then Exit Sub
        'Read general settings.
        ReadProperties(iterator, Me, "General")
        MyBase.ReadOptions(iterator)
    End Sub
#End Region
#Region " Edit "
    Public Overrides Function EditItem(ByVal item As Items.Item) As Boolean
        ' Only exercise items of this set's own exercise type are edited; anything else falls
        ' through, and the function returns False, the Boolean default.
        If Not item Is Nothing AndAlso item.ItemType = ItemTypeEnumeration.Exercise Then
            Dim exercise As PrimeNumbersExercise = TryCast(item, PrimeNumbersExercise)
            If exercise IsNot Nothing Then
                If exercise.Edit Then
                    ' The answer bank entry keyed by ExerciseIndex is replaced with the edited
                    ' solution, which is why Shuffle keeps the old indexes.
                    AnswerBank.ChangeAnswerBank(exercise.ExerciseIndex, exercise.AcquireFormattedSolution)
                    Return True
                End If
            End If
        End If
    End Function
#End Region
#Region " Copy "
    Public Overrides Function Clone() As Object
        ' MemberwiseClone copies field references, so _valueSets is replaced with a cloned
        ' collection to keep the copy from sharing the original collection object before the base
        ' class Clone processes the copy.
        Dim myDoc As PrimeNumbers = DirectCast(MemberwiseClone(), PrimeNumbers)
        myDoc._valueSets = DirectCast(ValueSets.Clone, TCollection(Of PrimeNumbersValueSet))
        myDoc = DirectCast(MyBase.Clone(myDoc), PrimeNumbers)
        Return myDoc
    End Function
#End Region
End Class
