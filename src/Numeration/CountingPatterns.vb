' Builds a set of counting-pattern exercises from user settings. GenerateNewData draws a step and
' a start value for each exercise within the configured ranges and avoids repeated pairs. SetHints
' and SetSolutions then copy the set-wide NumberOfCounts, Hints and Direction into every value
' set, and CreateExercises wraps each value set in an exercise whose index is its position.
' CreateStructure and RefreshStructure build and lay out those exercises. ExerciseSetGenerate runs
' the whole chain, ExerciseSetUpdate reruns it without drawing new data, and SetupAfterOpen
' rebuilds from value sets loaded by ReadElement.
Imports ZallaLor.MathResourceStudio5.MyCollections
Imports ZallaLor.MathResourceStudio5.MySystem
Imports ZallaLor.MathResourceStudio5.ExActive
Imports ZallaLor.MathResourceStudio5.Enumerations
Imports ZallaLor.MathResourceStudio5.DocData
Imports ZallaLor.MathResourceStudio5.Items
Imports System.ComponentModel
Imports System.Globalization
Imports System.Xml.XPath
Imports System.Xml
Imports VisualHint.SmartPropertyGrid

Namespace Numeration
  Public Class CountingPatterns
    Inherits ExerciseSet

#Region " Private Members "

    ''' <summary>
    ''' Holds one entry per exercise. CreateExercises builds Items(i) from ValueSets(i), and Shuffle
    ''' relies on that pairing.
    ''' </summary>
    Private _valueSets As New TCollection(Of CountingPatternsValueSet)
    ''' <summary>
    ''' Copied into every value set by SetHints; the grid validator allows 5 to 20.
    ''' </summary>
    Private _numberOfCounts As Integer = 10
    Private _direction As CountingPatternsDirectionEnumeration = CountingPatternsDirectionEnumeration.Ascend
    ''' <summary>
    ''' This and _countByLow bound the random step drawn in GenerateNewData. They are read nowhere
    ''' else, so a change takes effect only at the next full generation.
    ''' </summary>
    Private _countByHigh As Integer = 9
    Private _countByLow As Integer = 1
    ''' <summary>
    ''' This and _startAtHigh bound the random start value, which is likewise drawn only in
    ''' GenerateNewData.
    ''' </summary>
    Private _startAtLow As Integer = 1
    Private _startAtHigh As Integer = 9
    ''' <summary>
    ''' Passed to each value set's SetHints; the grid shows its choices as None through 100%.
    ''' </summary>
    Private _hints As HintsEnumeration = HintsEnumeration.None
    ''' <summary>
    ''' Cell size in hundredths of an inch, read only by RefreshStructure.
    ''' </summary>
    Private _cellSize As Integer = 40
    Private _distribution As DistributionEnumeration = DistributionEnumeration.Balanced

#End Region

#Region " Exposed Properties "

    Public ReadOnly Property ValueSets() As TCollection(Of CountingPatternsValueSet)
      Get
        Return _valueSets
      End Get
    End Property

    <PropertyValidator(GetType(PropertyValidatorMinMax), 5, 20), _
     Browsable(True)> _
    Public Property NumberOfCounts() As Integer
      Get
        Return _numberOfCounts
      End Get
      Set(ByVal Value As Integer)
        _numberOfCounts = Value
      End Set
    End Property

    <Browsable(True), _
     PropertyValueDisplayedAs("Ascending", "Descending")> _
    Public Property Direction() As CountingPatternsDirectionEnumeration
      Get
        Return _direction
      End Get
      Set(ByVal Value As CountingPatternsDirectionEnumeration)
        _direction = Value
      End Set
    End Property

    <PropertyValidator(GetType(PropertyValidatorMinMax), -999, 999), _
    Browsable(True)> _
    Public Property CountByHigh() As Integer
      Get
        Return _countByHigh
      End Get
      Set(ByVal Value As Integer)
        _countByHigh = Value
      End Set
    End Property

    <PropertyValidator(GetType(PropertyValidatorMinMax), -999, 999), _
      Browsable(True)> _
    Public Property CountByLow() As Integer
      Get
        Return _countByLow
      End Get
      Set(ByVal Value As Integer)
        _countByLow = Value
      End Set
    End Property

    <PropertyValidator(GetType(PropertyValidatorMinMax), -9999, 9999), _
    Browsable(True)> _
    Public Property StartAtLow() As Integer
      Get
        Return _startAtLow
      End Get
      Set(ByVal Value As Integer)
        _startAtLow = Value
      End Set
    End Property

    <PropertyValidator(GetType(PropertyValidatorMinMax), -9999, 9999), _
    Browsable(True)> _
    Public Property StartAtHigh() As Integer
      Get
        Return _startAtHigh
      End Get
      Set(ByVal Value As Integer)
        _startAtHigh = Value
      End Set
    End Property

    <Browsable(True), _
     PropertyValueDisplayedAs("None", "10%", "20%", "25%", "33%", "50%", "100%")> _
    Public Property Hints() As HintsEnumeration
      Get
        Return _hints
      End Get
      Set(ByVal Value As HintsEnumeration)
        _hints = Value
      End Set
    End Property

    <PropertyValidator(GetType(PropertyValidatorMinMax), 25, 100), _
    Browsable(True)> _
    Public Property CellSize() As Integer
      Get
        Return _cellSize
      End Get
      Set(ByVal Value As Integer)
        _cellSize = Value
      End Set
    End Property

    <Browsable(True), _
     PropertyValueDisplayedAs("Normal", "Balanced")> _
    Public Property Distribution() As DistributionEnumeration
      Get
        Return _distribution
      End Get
      Set(ByVal Value As DistributionEnumeration)
        _distribution = Value
      End Set
    End Property

#End Region

#Region " Public Methods "

#Region " Properties "

    Public Overrides Sub GetProperties(ByVal propGrid As PropertyGrid)
      If propGrid Is Nothing Then Throw New ArgumentNullException("propGrid")

      Dim pcCategory As PropertyEnumerator = Nothing
      Dim pcSubCategory As PropertyEnumerator = Nothing
      Dim prop As PropertyEnumerator = Nothing

      ' The returned category is the parent of every general property added below.
      pcCategory = GetInitialProperties(propGrid)

      ' GENERAL
      prop = propGrid.AppendProperty(pcCategory, 5, "Number of Counts", Me, "NumberOfCounts", "")
      prop.Property.Feel = propGrid.GetRegisteredFeel("editupdown")
      ' Number of counts, direction and hints are tagged ExerciseSetUpdate. They are read by
      ' SetHints and SetSolutions, which ExerciseSetUpdate reruns on the existing value sets
      ' without drawing new ones.
      prop.Property.Tag = PropertyTagEnumeration.ExerciseSetUpdate
      prop.Property.Comment = "Sets the number of counts for the set. Range 5 to 20."

      prop = propGrid.AppendProperty(pcCategory, 3, "Direction", Me, "Direction", "")
      prop.Property.Feel = propGrid.GetRegisteredFeel("radiobutton")
      prop.Property.Value.Look = New PropertyRadioButtonLook
      ' Gives one row per displayed choice so that every radio button is visible: 2 rows for
      ' Direction and 7 for Hints.
      prop.Property.HeightMultiplier = prop.Property.Value.GetDisplayedValues().Length
      prop.Property.Comment = "Sets whether the count will be ascending or descending."
      prop.Property.Tag = PropertyTagEnumeration.ExerciseSetUpdate

      prop = propGrid.AppendProperty(pcCategory, 3, "Hints", Me, "Hints", "")
      prop.Property.Feel = propGrid.GetRegisteredFeel("radiobutton")
      prop.Property.Value.Look = New PropertyRadioButtonLook
      prop.Property.HeightMultiplier = prop.Property.Value.GetDisplayedValues().Length
      prop.Property.Tag = PropertyTagEnumeration.ExerciseSetUpdate
      prop.Property.Comment = "Sets the pecentage of solution hints."

      prop = propGrid.AppendProperty(pcCategory, 5, "Cell Size", Me, "CellSize", "")
      prop.Property.Feel = propGrid.GetRegisteredFeel("editupdown")
      prop.Property.Comment = "Sets the cell size in 100ths of an inch " & _
        "(25 = 1/4 inch, 40 = 1 cm). Valid values: 25 - 100"
      ' Cell size is only used when RefreshStructure formats the exercises, so it gets a refresh
      ' tag rather than an update or generate tag.
      prop.Property.Tag = PropertyTagEnumeration.DocumentRefresh

      ' VALUE SET
      pcSubCategory = propGrid.AppendSubCategory(pcCategory, 1, "Count By")

      ' The range text uses the current culture with group separators; in an English culture the
      ' start-at range below reads -9,999 to 9,999.
      Dim rangeString As String = (-999).ToString("N0", CultureInfo.CurrentCulture) & _
          " to " & 999.ToString("N0", CultureInfo.CurrentCulture)
      prop = Nothing
      prop = propGrid.AppendProperty(pcSubCategory, 1, "Range High", Me, "CountByHigh", "")
      prop.Property.Comment = "Sets the high end of the count-by value range. " & _
        "Valid values: " & rangeString
      ' The range bounds are tagged ExerciseSetGenerate because only GenerateNewData reads them.
      prop.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate

      prop = propGrid.AppendProperty(pcSubCategory, 1, "Range Low", Me, "CountByLow", "")
      prop.Property.Comment = "Sets the low end of the count-by value range. " & _
        "Valid values: " & rangeString
      prop.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate

      pcSubCategory = propGrid.AppendSubCategory(pcCategory, 1, "Start At")

      rangeString = (-9999).ToString("N0", CultureInfo.CurrentCulture) & _
          " to " & 9999.ToString("N0", CultureInfo.CurrentCulture)
      prop = propGrid.AppendProperty(pcSubCategory, 1, "Range High", Me, "StartAtHigh", "")
      prop.Property.Comment = "Sets the high end of the start-at value range. " & _
        "Valid values: " & rangeString
      prop.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate

      prop = propGrid.AppendProperty(pcSubCategory, 1, "Range Low", Me, "StartAtLow", "")
      prop.Property.Comment = "Sets the low end of the start-at value range. " & _
        "Valid values: " & rangeString
      prop.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate

      GetFinalProperties(propGrid)
    End Sub

#End Region

    ' NEW INSTANCE
    Public Sub New()
      MyBase.New()

      ' ElementName is the element that WriteElement opens for this set.
      ElementName = "Numeration.CountingPatterns"
      Name = "Counting Patterns"
      Instructions.Text = "Complete the counting tables."
      HasAnswerBank = False
    End Sub

#Region " Generate - Update "

    ' GENERATE SET
    Public Overrides Sub ExerciseSetGenerate()

      ' The order matters. New value sets carry only CountBy and CountFrom, so SetHints must give
      ' them NumberOfCounts and SetSolutions their Direction before exercises are built.
      ' CreateExercises must also refill Items before CreateStructure walks it.
      GenerateNewData()
      SetHints()
      SetSolutions()
      SetPatternInstructions()
      CreateExercises()
      CreateStructure()

      MyBase.ExerciseSetGenerate()
    End Sub

    ' SETUP FOR OPENING AN EXISTING DOCUMENT
    Public Overrides Sub SetupAfterOpen(ByVal width As Integer)

      ' SetHints is not run here, so whatever hints ReadElement loaded are kept. Only the
      ' solutions are recalculated, and the exercises are rebuilt and laid out.
      SetSolutions()
      CreateExercises()
      CreateStructure()
      RefreshStructure()

      MyBase.SetupAfterOpen(width)
    End Sub

    ' REFRESH
    Public Overrides Sub Refresh()
      ' The base refresh runs first, then formatting and dimensions are recomputed from the
      ' current settings.
      MyBase.Refresh()

      RefreshStructure()
    End Sub

    ' SET UPDATE
    Public Overrides Sub ExerciseSetUpdate()

      ' This is the same chain as ExerciseSetGenerate without GenerateNewData. Each exercise keeps
      ' its start and step while its hints, solution and instructions are set again.
      SetHints()
      SetSolutions()
      SetPatternInstructions()
      CreateExercises()
      CreateStructure()
      RefreshStructure()

      MyBase.ExerciseSetUpdate()
    End Sub

    ' GENERATE NEW DATA
    Public Overrides Sub GenerateNewData()
      Dim cbLow As Integer
      Dim cbHigh As Integer
      Dim saLow As Integer
      Dim saHigh As Integer
      Dim attempMax As Integer
      Dim valueSet As CountingPatternsValueSet
      Dim i As Integer

      cbLow = CountByLow
      cbHigh = CountByHigh
      saLow = StartAtLow
      saHigh = StartAtHigh

      ' Local copies are used, so any adjustment CheckMinValue makes to a low bound does not
      ' change the user's settings.
      cbLow = MyMath.Utilities.CheckMinValue(cbLow, cbHigh)
      saLow = MyMath.Utilities.CheckMinValue(saLow, saHigh)

      ' DuplicateCount restarts at 0 for each generation.
      ValueSets.Clear()
      DuplicateCount = 0

      ' Each pass appends exactly one value set, so ValueSets ends with NumberOfExercises entries.
      For i = 0 To Me.NumberOfExercises - 1
        attempMax = 0
        Do
          valueSet = New CountingPatternsValueSet

          ' The upper bound is passed as high + 1. Only these two fields are set here; SetHints
          ' and SetSolutions fill in the rest later.
          valueSet.CountBy = MyRandom.Next(cbLow, cbHigh + 1)
          valueSet.CountFrom = MyRandom.Next(saLow, saHigh + 1)

          ' A repeated step/start pair is redrawn. attempMax counts the duplicates seen for this
          ' exercise. A duplicate found when attempMax already equals 1000, the 1001st in a row,
          ' is kept anyway and counted in DuplicateCount.
          If IsDuplicate(valueSet) = False Then
            ValueSets.Add(valueSet)
            Exit Do
          Else
            'This is a duplicate
            'has it tried too many times?
            If attempMax = 1000 Then                 'changed from 100 to 1000
              ValueSets.Add(valueSet)
              'increment duplicate counter
              DuplicateCount += 1
              Exit Do
            End If
            attempMax += 1
          End If
        Loop
      Next

      ' ShowDuplicates is set when at least one repeated pair had to be kept.
      If DuplicateCount > 0 Then
        ShowDuplicates = True
      End If


    End Sub

    ' is data a duplicate?
    Private Function IsDuplicate(ByVal valueSet As CountingPatternsValueSet) As Boolean
      Dim i As Integer

      ' A match needs both CountBy and CountFrom to be equal, so the same step with a different
      ' start is allowed. An empty ValueSets gives False, and every check scans the whole list.
      For i = 0 To ValueSets.Count - 1
        If ValueSets.Item(i).CountBy = valueSet.CountBy And _
            ValueSets.Item(i).CountFrom = valueSet.CountFrom Then
          Return True
        End If
      Next
      Return False
    End Function


    ' SET PATTERN INSTRUCTIONS
    Private Sub SetPatternInstructions()
      Dim valueSet As CountingPatternsValueSet

      For Each valueSet In ValueSets
        valueSet.SetPatternInstructions()
      Next
    End Sub

    ' SET CELL HINTS
    Private Sub SetHints()
      Dim valueSet As CountingPatternsValueSet

      For Each valueSet In ValueSets
        ' The count is stored in each value set before its hints are set. This runs before
        ' SetSolutions in both generate and update, so each value set already holds it when its
        ' solution is calculated.
        valueSet.NumberOfCounts = NumberOfCounts
        valueSet.SetHints(Hints)
      Next
    End Sub

    ' SET SOLUTIONS
    Private Sub SetSolutions()
      Dim valueSet As CountingPatternsValueSet

      For Each valueSet In ValueSets
        ' Direction is copied in just before calculating, so a direction change only needs this
        ' pass.
        valueSet.Direction = Direction
        valueSet.CalculateSolution()
      Next
    End Sub

    ' CREATE EXERCISES
    Public Sub CreateExercises()
      Dim countingExercise As CountingPatternsExercise
      Dim i As Integer

      ' The old exercises are discarded. Each new exercise gets its value set and its position as
      ' ExerciseIndex, which EditItem uses as the answer bank key.
      Items.Clear()

      For i = 0 To ValueSets.Count - 1
        countingExercise = New CountingPatternsExercise(ValueSets(i))
        countingExercise.ExerciseIndex = i
        Items.Add(countingExercise)
      Next
    End Sub

    ' CREATE EXERCISE STRUCTURE
    Public Sub CreateStructure()
      Dim currentExercise As Exercise

      For Each currentExercise In Items
        currentExercise.CreateStructure()
      Next

    End Sub

    ' REFRESH EXERCISE STRUCTURE
    Public Sub RefreshStructure()
      Dim countingExercise As CountingPatternsExercise

      For Each countingExercise In Items
        ' Every exercise is formatted and numbered first. Dimensions are calculated in a second
        ' pass, after each exercise has its final font, colours, cell size and number.
        countingExercise.RefreshStructureFormat( _
            Appearance.MyFont, Appearance.MyColor, Appearance.MyKeyColor, CellSize)
        countingExercise.RefreshExerciseNumber(Numbering.MyFont, Numbering.MyColor)
      Next

      For Each countingExercise In Items
        countingExercise.CalculateDimensions()
      Next
    End Sub

    ' SHUFFLE NUMBERING
    Public Overrides Sub Shuffle()
      Dim scrambled As TCollection(Of Integer)
      Dim clonedValueSets As New TCollection(Of CountingPatternsValueSet)
      Dim clonedExercises As New ItemCollection
      Dim valueSet As CountingPatternsValueSet
      Dim currentExercise As Exercise
      Dim i As Integer

      ' get random sequence, then clear value sets then reload the value sets into local collection based on random sequence
      scrambled = MyMath.Utilities.GetScrambledIntegers(ValueSets.Count)
      For i = 0 To ValueSets.Count - 1
        clonedValueSets.Add(CType(ValueSets(scrambled(i)).Clone(), CountingPatternsValueSet))
        clonedExercises.Add(CType(Items.Item(scrambled(i)).Clone, Exercise))
      Next

      ' Both lists are emptied and refilled with further clones in the new order.
      ValueSets.Clear()
      Items.Clear()

      For Each valueSet In clonedValueSets
        ValueSets.Add(CType(valueSet.Clone, CountingPatternsValueSet))
      Next

      For Each currentExercise In clonedExercises
        Items.Add(CType(currentExercise.Clone(), Exercise))
      Next

      ' Exercises are rebuilt on the shuffled value sets so that each shares its value set.
      ' Each keeps its old index, the key of its own answer bank entry.
      CreateExercises()
      KeepExerciseIndexes(clonedExercises)
      CreateStructure()
      RefreshStructure()

    End Sub

#End Region

#Region " Read/Write XML "

    ' WRITE ELEMENT
    Public Overrides Function WriteElement(ByVal writer As XmlTextWriter) As XmlTextWriter
      Dim valueSet As CountingPatternsValueSet

      If writer Is Nothing Then Throw New ArgumentNullException("writer")

      ' The set element holds the General properties, then the base content, then a ValueSets
      ' element with one child per value set. ReadElement expects this same shape.
      writer.WriteStartElement(ElementName, "http://www.worksheetvendor.example")
      writer = XmlUtilities.WriteProperties(writer, Me, "General")
      writer = MyBase.WriteElement(writer)

      writer.WriteStartElement("ValueSets", "http://www.worksheetvendor.example")
      For Each valueSet In ValueSets
        writer = valueSet.WriteXml(writer)
      Next
      ' The first call closes ValueSets and the second closes the set element opened above.
      writer.WriteEndElement()
      writer.WriteEndElement()

      Return writer
    End Function

    ' WRITE OPTIONS
    Public Overrides Function WriteOptions(ByVal writer As XmlTextWriter) As XmlTextWriter
      If writer Is Nothing Then Throw New ArgumentNullException("writer")

      ' Options carry only the settings; no value sets are written.
      writer = XmlUtilities.WriteProperties(writer, Me, "General")
      writer = MyBase.WriteOptions(writer)

      Return writer
    End Function

    ' READ ELEMENT
    Public Overrides Sub ReadElement(ByVal iterator As XPathNodeIterator)
      Dim valueSet As CountingPatternsValueSet
      Dim it As XPathNodeIterator
      Dim valueSetIterator As XPathNodeIterator

      If iterator Is Nothing Then Exit Sub

      XmlUtilities.ReadProperties(iterator, Me, "General")

      MyBase.ReadElement(iterator)

      ' read the value set data for the sets
      it = iterator.Current.SelectDescendants("ValueSets", "http://www.worksheetvendor.example", True)
      it.MoveNext()
      it = it.Current.SelectChildren(XPathNodeType.Element)
      If it.Count > 0 Then
        While it.MoveNext
          valueSet = New CountingPatternsValueSet
          valueSetIterator = it.Current.SelectChildren(XPathNodeType.Element)
          valueSet.ReadXml(valueSetIterator)
          ' Value sets are appended to whatever ValueSets already holds.
          ValueSets.Add(valueSet)
        End While
      End If

    End Sub

    ' READ OPTIONS
    Public Overrides Sub ReadOptions(ByVal iterator As XPathNodeIterator)
      If iterator Is Nothing Then Exit Sub

      XmlUtilities.ReadProperties(iterator, Me, "General")
      MyBase.ReadOptions(iterator)
    End Sub

#End Region

    ' EDIT ITEM
    Public Overrides Function EditItem(ByVal item As Items.Item) As Boolean
      ' TryCast gives Nothing for any item that is not a CountingPatternsExercise, which makes the
      ' method return False.
      Dim countingExercise As CountingPatternsExercise = TryCast(item, CountingPatternsExercise)

      If item IsNot Nothing Then
        If item.ItemType = ItemTypeEnumeration.Exercise AndAlso countingExercise IsNot Nothing AndAlso countingExercise.Edit() Then
          ' Only a confirmed edit updates the answer bank, at the entry keyed by the exercise's
          ' ExerciseIndex.
          AnswerBank.ChangeAnswerBank(countingExercise.ExerciseIndex, countingExercise.AcquireFormattedSolution())
          Return True
        End If
      End If

      Return False
    End Function

    ' CLONE METHOD
    Public Overrides Function Clone() As Object
      Dim cp As New CountingPatterns

      ' MemberwiseClone copies the _valueSets reference, so it is replaced with ValueSets.Clone
      ' before the base Clone(cp) overload completes the copy.
      cp = CType(MemberwiseClone(), CountingPatterns)
      cp._valueSets = CType(ValueSets.Clone, TCollection(Of CountingPatternsValueSet))

      cp = CType(Clone(cp), CountingPatterns)

      Return cp
    End Function

#End Region

  End Class
End Namespace
