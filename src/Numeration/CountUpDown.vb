' Builds a worksheet of counting exercises in which each exercise is one CountUpDownValueSet: a
' start value, a step (CountBy) and a direction, with hints chosen from the Hints setting. The
' settings are shown on a property grid. ExerciseSetGenerate draws new start values, then runs
' SetHints, SetSolutions, CreateExercises and CreateStructure in that order, and RefreshStructure
' applies fonts, colors and cell size. ValueSets and Items run parallel by position, because
' CreateExercises builds one exercise per value set at the same index; Shuffle, EditItem and the
' answer bank depend on that. Settings and value sets are written to XML and read back, and
' SetupAfterOpen then rebuilds the exercises from the stored sets without drawing new values.
Imports ZallaLor.MathResourceStudio5.Enumerations
Imports VisualHint.SmartPropertyGrid
Imports ZallaLor.MathResourceStudio5.DocData
Imports ZallaLor.MathResourceStudio5.Items
Imports ZallaLor.MathResourceStudio5.MyMath
Imports ZallaLor.MathResourceStudio5.MyCollections
Imports System.ComponentModel
Imports System.Xml
Imports System.Xml.XPath

Namespace Numeration

    Public Class CountUpDown
        Inherits ExerciseSet

#Region "Properties"

        ''' <summary>
        ''' Holds one value set per exercise, in generation order; CreateExercises uses each set's
        ''' position here as the ExerciseIndex of the exercise built on it.
        ''' </summary>
        Private _valueSets As New TCollection(Of CountUpDownValueSet)
        ReadOnly Property ValueSets() As TCollection(Of CountUpDownValueSet)
            Get
                Return _valueSets
            End Get
        End Property

        ''' <summary>
        ''' Read only in SetHints, which copies it onto every value set before hints are chosen.
        ''' </summary>
        Private _numberOfCounts As Integer = 10
        <PropertyValidator(GetType(PropertyValidatorMinMax), 5, 20)> _
        <Browsable(True)> _
        Property NumberOfCounts() As Integer
            Get
                Return _numberOfCounts
            End Get
            Set(ByVal value As Integer)
                _numberOfCounts = value
            End Set
        End Property

        ''' <summary>
        ''' Every start value is tested with Mod CountBy in GenerateNewData, except when CountBy is
        ''' zero, in which case the start value is not rounded.
        ''' </summary>
        Private _countBy As Integer = 5
        <PropertyValidator(GetType(PropertyValidatorMinMax), -999, 999)> _
        <Browsable(True)> _
        Property CountBy() As Integer
            Get
                Return _countBy
            End Get
            Set(ByVal value As Integer)
                _countBy = value
            End Set
        End Property

        ''' <summary>
        ''' Works with Descending to pick each exercise's direction: with both on, the direction is
        ''' random per exercise; with only Descending on, it counts down; any other combination,
        ''' including both off, counts up.
        ''' </summary>
        Private _ascending As Boolean = True
        <PropertyValueDisplayedAs(New String() {"", ""}), Browsable(True)> _
        Public Property Ascending() As Boolean
            Get
                Return _ascending
            End Get
            Set(ByVal value As Boolean)
                _ascending = value
            End Set
        End Property

        ''' <summary>
        ''' The drawn start is rounded up to a multiple of CountBy, so it can land above
        ''' AscendingStartAtHigh: with high 50 and CountBy 7, a draw of 50 becomes 56.
        ''' </summary>
        Private _ascendingStartAtLow As Integer = 1
        <PropertyValidator(GetType(PropertyValidatorMinMax), -9999, 9999)> _
        <Browsable(True)> _
        Public Property AscendingStartAtLow() As Integer
            Get
                Return _ascendingStartAtLow
            End Get
            Set(ByVal value As Integer)
                _ascendingStartAtLow = value
            End Set
        End Property

        Private _ascendingStartAtHigh As Integer = 50
        <PropertyValidator(GetType(PropertyValidatorMinMax), -9999, 9999)> _
        <Browsable(True)> _
        Public Property AscendingStartAtHigh() As Integer
            Get
                Return _ascendingStartAtHigh
            End Get
            Set(ByVal value As Integer)
                _ascendingStartAtHigh = value
            End Set
        End Property

        Private _descending As Boolean = True
        <PropertyValueDisplayedAs(New String() {"", ""}), Browsable(True)> _
        Public Property Descending() As Boolean
            Get
                Return _descending
            End Get
            Set(ByVal value As Boolean)
                _descending = value
            End Set
        End Property

        ''' <summary>
        ''' The drawn start is rounded down to a multiple of CountBy, so a draw near the low end can
        ''' start below DescendingStartAtLow.
        ''' </summary>
        Private _descendingStartAtLow As Integer = 50
        <Browsable(True)> _
        <PropertyValidator(GetType(PropertyValidatorMinMax), -9999, 9999)> _
        Property DescendingStartAtLow() As Integer
            Get
                Return _descendingStartAtLow
            End Get
            Set(ByVal value As Integer)
                _descendingStartAtLow = value
            End Set
        End Property

        Private _descendingStartAtHigh As Integer = 100
        <PropertyValidator(GetType(PropertyValidatorMinMax), -9999, 9999)> _
        <Browsable(True)> _
        Property DescendingStartAtHigh() As Integer
            Get
                Return _descendingStartAtHigh
            End Get
            Set(ByVal value As Integer)
                _descendingStartAtHigh = value
            End Set
        End Property

        ''' <summary>
        ''' Passed unchanged to each value set's SetHints, so a change here needs only the existing
        ''' value sets redone, not new start values.
        ''' </summary>
        Private _hints As CountingHintsEnumeration = CountingHintsEnumeration.Consecutive3
        <PropertyValueDisplayedAs(New String() {"Consecutive 2", "Consecutive 3", _
                      "Consecutive 4", "Random 2", _
                      "Random 3", "Random 4"})> _
        <Browsable(True)> _
        Property Hints() As CountingHintsEnumeration
            Get
                Return _hints
            End Get
            Set(ByVal value As CountingHintsEnumeration)
                _hints = value
            End Set
        End Property

        ''' <summary>
        ''' Read only in RefreshStructure, which hands it to every exercise together with the
        ''' appearance font and colors.
        ''' </summary>
        Private _cellSize As Integer = 40
        <PropertyValidator(GetType(PropertyValidatorMinMax), 25, 200)> _
        <Browsable(True)> _
        Property CellSize() As Integer
            Get
                Return _cellSize
            End Get
            Set(ByVal value As Integer)
                _cellSize = value
            End Set
        End Property

#End Region

#Region "Methods"
        ''' <summary>
        ''' Adds this set's settings between GetInitialProperties and GetFinalProperties, and each
        ''' row binds to a property of Me by its name string, so a renamed property must be renamed
        ''' here too. The tags follow the code's use: NumberOfCounts and Hints feed only SetHints
        ''' (ExerciseSetUpdate), CountBy and the ranges feed GenerateNewData (ExerciseSetGenerate),
        ''' and CellSize affects only layout (DocumentRefresh).
        ''' </summary>
        Public Overrides Sub GetProperties(ByVal propGrid As PropertyGrid)
            If propGrid Is Nothing Then Throw New ArgumentNullException("propGrid")
            Dim propEnum As PropertyEnumerator = Nothing
            Dim dimEnum As PropertyEnumerator = Nothing
            Dim countEnum As PropertyEnumerator = Nothing

            propEnum = GetInitialProperties(propGrid)
            dimEnum = propGrid.AppendProperty(propEnum, 4, "Number of Counts", Me, "NumberOfCounts", "")
            dimEnum.Property.Feel = propGrid.GetRegisteredFeel("editupdown")
            dimEnum.Property.Tag = PropertyTagEnumeration.ExerciseSetUpdate
            dimEnum.Property.Comment = "Sets the number of counts for the set. Range 5 to 20."

            ' Range text uses N0 in the current culture, so with a comma group separator the start
            ' range further down reads "-9,999 to 9,999".
            Dim minCountByString As String = (-999).ToString("N0", System.Globalization.CultureInfo.CurrentCulture)
            Dim maxCountByString As String = (999).ToString("N0", System.Globalization.CultureInfo.CurrentCulture)
            Dim validCountByRange As String = minCountByString & " to " & maxCountByString

            dimEnum = propGrid.AppendProperty(propEnum, 1, "Count By", Me, "CountBy", "")
            dimEnum.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate
            dimEnum.Property.Comment = "Sets the count-by value. Valid values: " & validCountByRange

            dimEnum = propGrid.AppendProperty(propEnum, 3, "Hints", Me, "Hints", "")
            dimEnum.Property.Feel = propGrid.GetRegisteredFeel("radiobutton")
            dimEnum.Property.Value.Look = New PropertyRadioButtonLook
            ' Makes the radio-button row tall enough for every option; the six labels on Hints
            ' give a multiplier of 6.
            dimEnum.Property.HeightMultiplier = dimEnum.Property.Value.GetDisplayedValues.Length
            dimEnum.Property.Tag = PropertyTagEnumeration.ExerciseSetUpdate
            dimEnum.Property.Comment = "Sets the pecentage of solution hints."

            dimEnum = propGrid.AppendProperty(propEnum, 5, "Cell Size", Me, "CellSize", "")
            dimEnum.Property.Feel = propGrid.GetRegisteredFeel("editupdown")
            dimEnum.Property.Comment = "Sets the cell size in 100ths of an inch (25 = 1/4 inch, 40 = 1 cm). " & _
                "Valid values: 25 - 200"
            dimEnum.Property.Tag = PropertyTagEnumeration.DocumentRefresh

            Dim minStartNumeralString As String = (-9999).ToString("N0", System.Globalization.CultureInfo.CurrentCulture)
            Dim maxStartNumeralString As String = (9999).ToString("N0", System.Globalization.CultureInfo.CurrentCulture)
            Dim validStartNumeralRange As String = minStartNumeralString & " to " & maxStartNumeralString

            ' Count Up and Count Down each get their own subcategory holding an on/off checkbox
            ' and the two ends of that direction's start range.
            dimEnum = propGrid.AppendSubCategory(propEnum, 1, "Count Up")
            countEnum = propGrid.AppendProperty(dimEnum, 2, "Count Up Is Active", Me, "Ascending", "")
            countEnum.Property.Feel = propGrid.GetRegisteredFeel("checkbox")
            countEnum.Property.Value.Look = New PropertyCheckboxLook
            countEnum.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate
            countEnum.Property.Comment = "Sets whether count up is active."
            countEnum = propGrid.AppendProperty(dimEnum, 1, "Count From Range High", Me, "AscendingStartAtHigh", "")
            countEnum.Property.Comment = "Sets the high end of the start-at value range. " & _
                "Valid values: " & validStartNumeralRange
            countEnum.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate
            countEnum = propGrid.AppendProperty(dimEnum, 1, "Count From Range Low", Me, "AscendingStartAtLow", "")
            countEnum.Property.Comment = "Sets the low end of the start-at value range. " & _
                "Valid values: " & validStartNumeralRange
            countEnum.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate

            dimEnum = propGrid.AppendSubCategory(propEnum, 1, "Count Down")
            countEnum = propGrid.AppendProperty(dimEnum, 2, "Count Down Is Active", Me, "Descending", "")
            countEnum.Property.Feel = propGrid.GetRegisteredFeel("checkbox")
            countEnum.Property.Value.Look = New PropertyCheckboxLook
            countEnum.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate
            countEnum.Property.Comment = "Sets whether count down is active."
            countEnum = propGrid.AppendProperty(dimEnum, 1, "Count From Range High", Me, "DescendingStartAtHigh", "")
            countEnum.Property.Comment = "Sets the high end of the start-at value range. " & _
                "Valid values: " & validStartNumeralRange
            countEnum.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate
            countEnum = propGrid.AppendProperty(dimEnum, 1, "Count From Range Low", Me, "DescendingStartAtLow", "")
            countEnum.Property.Comment = "Sets the low end of the start-at value range. " & _
                "Valid values: " & validStartNumeralRange
            countEnum.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate

            GetFinalProperties(propGrid)

        End Sub

        Public Sub New()
            ' WriteElement uses this as the name of the XML element it opens for the set.
            ElementName = "Numeration.CountUpDown"
            Name = "Counting Up and Down"
            Instructions.Text = "Fill in the missing numbers."
            HasAnswerBank = False
        End Sub

        ''' <summary>
        ''' Full rebuild: new start values come first, then hints and solutions on those values,
        ''' then the exercises and their layout, and each step reads what the step before left in
        ''' ValueSets or Items.
        ''' </summary>
        Public Overrides Sub ExerciseSetGenerate()
            GenerateNewData()
            SetHints()
            SetSolutions()
            CreateExercises()
            CreateStructure()
            MyBase.ExerciseSetGenerate()
        End Sub

        ''' <summary>
        ''' Used after loading. ValueSets already holds what ReadElement read, so no new values are
        ''' drawn and SetHints is not rerun; only solutions, exercises and layout are rebuilt from
        ''' the stored sets.
        ''' </summary>
        Public Overrides Sub SetupAfterOpen(ByVal width As Integer)
            SetSolutions()
            CreateExercises()
            CreateStructure()
            RefreshStructure()
            MyBase.SetupAfterOpen(width)
        End Sub

        Public Overrides Sub Refresh()
            MyBase.Refresh()
            ' In this class only formatting and sizes are reapplied; ValueSets and Items keep
            ' their contents.
            RefreshStructure()
        End Sub

        ''' <summary>
        ''' Keeps the current start values but reapplies NumberOfCounts and Hints, then rebuilds
        ''' solutions, exercises and the formatted layout.
        ''' </summary>
        Public Overrides Sub ExerciseSetUpdate()
            SetHints()
            SetSolutions()
            CreateExercises()
            CreateStructure()
            RefreshStructure()
            MyBase.ExerciseSetUpdate()
        End Sub

        ''' <summary>
        ''' Draws exactly one value set per exercise. For each exercise it makes up to 1001 attempts
        ''' to find a CountBy and CountFrom pair not already in ValueSets; if attempt 1001 still
        ''' repeats, that set is added anyway and counted in DuplicateCount.
        ''' </summary>
        Public Overrides Sub GenerateNewData()
            Dim countStartRangeLow As Integer = AscendingStartAtLow
            Dim countStartRangeHigh As Integer = AscendingStartAtHigh
            Dim descendingStartRangeLow As Integer = DescendingStartAtLow
            Dim descendingStartRangeHigh As Integer = DescendingStartAtHigh
            ' Each range's low end is passed through CheckMinValue together with its high end
            ' before any value is drawn.
            countStartRangeLow = Utilities.CheckMinValue(countStartRangeLow, countStartRangeHigh)
            descendingStartRangeLow = Utilities.CheckMinValue(descendingStartRangeLow, descendingStartRangeHigh)

            ' Starts from an empty list, so ValueSets ends with NumberOfExercises entries and none
            ' left from an earlier run.
            ValueSets.Clear()
            DuplicateCount = 0

            Dim dir As Integer
            Dim count As Integer
            Dim valueSet As CountUpDownValueSet
            Dim duplicateCheckCount As Integer

            For i As Integer = 0 To NumberOfExercises - 1
                duplicateCheckCount = 0
                Do
                    valueSet = New CountUpDownValueSet
                    valueSet.CountBy = CountBy
                    If Ascending And Descending Then
                        dir = MyRandom.Next(2)
                    ElseIf Descending Then
                        dir = 1
                    Else
                        dir = 0
                    End If
                    If dir = 0 Then
                        count = MyRandom.Next(countStartRangeLow, countStartRangeHigh + 1)
                        ' Steps up to the next multiple of CountBy: with CountBy 5, a draw of 12
                        ' becomes 15. For negatives, -12 becomes -10, because Mod keeps the sign
                        ' of the dividend.
                        While CountBy <> 0 AndAlso count Mod CountBy <> 0
                            count += 1
                        End While
                        valueSet.Direction = 0
                    End If
                    If dir = 1 Then
                        count = MyRandom.Next(descendingStartRangeLow, descendingStartRangeHigh + 1)
                        ' Counting down rounds the other way: with CountBy 5, a draw of 98 starts
                        ' at 95.
                        While CountBy <> 0 AndAlso count Mod CountBy <> 0
                            count -= 1
                        End While
                        valueSet.Direction = 1
                    End If
                    valueSet.CountFrom = count
                    If Not IsDuplicate(valueSet) Then
                        ValueSets.Add(valueSet)
                        Exit Do
                    Else
                        ' On the last attempt, when the counter is 1000, a repeat is accepted so
                        ' the exercise still gets a set; the counter then passes 1000 and the Do
                        ' loop ends.
                        If duplicateCheckCount = 1000 Then
                            ValueSets.Add(valueSet)
                            DuplicateCount += 1
                        End If
                    End If
                    duplicateCheckCount += 1
                Loop Until duplicateCheckCount > 1000
            Next
            ' ShowDuplicates is set only here and only to True.
            If DuplicateCount > 0 Then ShowDuplicates = True
        End Sub

        ''' <summary>
        ''' Compares only CountBy and CountFrom, so an up count and a down count from the same start
        ''' count as repeats, because Direction is not compared.
        ''' </summary>
        Private Function IsDuplicate(ByVal valueSet As CountUpDownValueSet) As Boolean
            For i As Integer = 0 To ValueSets.Count - 1
                If ValueSets(i).CountBy = valueSet.CountBy And _
                    ValueSets(i).CountFrom = valueSet.CountFrom _
                    Then
                    Return True
                End If
            Next
            Return False
        End Function

        ''' <summary>
        ''' Copies NumberOfCounts onto each set and then has that same set choose its hints from the
        ''' current Hints setting.
        ''' </summary>
        Private Sub SetHints()
            Dim valueSet As CountUpDownValueSet
            For Each valueSet In ValueSets
                valueSet.NumberOfCounts = NumberOfCounts
                valueSet.SetHints(Hints)
            Next
        End Sub

        ''' <summary>
        ''' Runs after SetHints in both ExerciseSetGenerate and ExerciseSetUpdate, and runs without
        ''' it after loading.
        ''' </summary>
        Private Sub SetSolutions()
            Dim valueSet As CountUpDownValueSet
            For Each valueSet In ValueSets
                valueSet.CalculateSolution()
            Next
        End Sub

        ''' <summary>
        ''' Replaces Items with one new exercise per value set, each wrapping its set; EditItem uses
        ''' ExerciseIndex, the set's position, as the answer bank key.
        ''' </summary>
        Sub CreateExercises()
            Items.Clear()
            Dim exercise As CountUpDownExercise
            For i As Integer = 0 To ValueSets.Count - 1
                exercise = New CountUpDownExercise(ValueSets(i))
                exercise.ExerciseIndex = i
                Items.Add(exercise)
            Next
        End Sub

        Sub CreateStructure()
            Dim itm As Exercise
            For Each itm In Items
                itm.CreateStructure()
            Next
        End Sub

        ''' <summary>
        ''' Formats and numbers every exercise first, then computes all dimensions in a second pass.
        ''' The typed For Each casts every item to CountUpDownExercise, so Items must hold only
        ''' those.
        ''' </summary>
        Sub RefreshStructure()
            Dim exercise As CountUpDownExercise
            For Each exercise In Items
                exercise.RefreshStructureFormat(Appearance.MyFont, Appearance.MyColor, Appearance.MyKeyColor, CellSize)
                exercise.RefreshExerciseNumber(Numbering.MyFont, Numbering.MyColor)
            Next
            For Each exercise In Items
                exercise.CalculateDimensions()
            Next
        End Sub

        ''' <summary>
        ''' Reorders value sets and exercises with one scrambled index list so the two move
        ''' together; for example, indices 2, 0, 1 put the third set and its exercise first.
        ''' </summary>
        Public Overrides Sub Shuffle()
            Dim valueSetCopies As New TCollection(Of CountUpDownValueSet)
            Dim itemCopies As New ItemCollection
            Dim scrambledIndices As TCollection(Of Integer) = Utilities.GetScrambledIntegers(ValueSets.Count)
            For i As Integer = 0 To ValueSets.Count - 1
                valueSetCopies.Add(DirectCast(ValueSets(scrambledIndices(i)).Clone, CountUpDownValueSet))
                itemCopies.Add(DirectCast(Items.Item(scrambledIndices(i)).Clone, Exercise))
            Next

            ' The originals are cleared only after both copy lists are filled, because the copies
            ' are read from them by index.
            ValueSets.Clear()
            Items.Clear()

            For Each VS As CountUpDownValueSet In valueSetCopies
                ValueSets.Add(DirectCast(VS.Clone, CountUpDownValueSet))
            Next
            For Each itm As Exercise In itemCopies
                Items.Add(DirectCast(itm.Clone, Exercise))
            Next

            ' Exercises are rebuilt on the shuffled value sets so that each shares its value set.
            ' Each keeps its old index, the key of its own answer bank entry.
            CreateExercises()
            ' itemCopies is passed because CreateExercises has just renumbered the new exercises
            ' by position.
            KeepExerciseIndexes(itemCopies)
            CreateStructure()
            RefreshStructure()
        End Sub

#End Region

#Region "Xml"
        ''' <summary>
        ''' Writes one element named by ElementName that holds the General properties, then the base
        ''' class content, then a ValueSets element with one child per value set, in the same order
        ''' ReadElement reads them back.
        ''' </summary>
        Public Overrides Function WriteElement(ByVal writer As XmlTextWriter) As XmlTextWriter
            If writer Is Nothing Then Throw New ArgumentNullException("writer")
            writer.WriteStartElement(ElementName, "http://www.zallalor.com")
            writer = XmlUtilities.WriteProperties(writer, Me, "General")
            writer = MyBase.WriteElement(writer)
            writer.WriteStartElement("ValueSets", "http://www.zallalor.com")
            For Each valueSet As CountUpDownValueSet In ValueSets
                writer = valueSet.WriteXml(writer)
            Next
            writer.WriteEndElement()
            writer.WriteEndElement()
            Return writer
        End Function

        Public Overrides Function WriteOptions(ByVal writer As XmlTextWriter) As XmlTextWriter
            If writer Is Nothing Then Throw New ArgumentNullException("writer")
            ' Saves settings only, with no value sets.
            writer = XmlUtilities.WriteProperties(writer, Me, "General")
            writer = MyBase.WriteOptions(writer)
            Return writer
        End Function

        ''' <summary>
        ''' Reads the General properties and the base content, then takes the first ValueSets
        ''' descendant and turns each of its child elements into a value set, appended to ValueSets
        ''' in document order. A Nothing iterator reads nothing.
        ''' </summary>
        Public Overrides Sub ReadElement(ByVal iterator As System.Xml.XPath.XPathNodeIterator)
            If iterator Is Nothing Then Exit Sub
            Dim valueSet As CountUpDownValueSet
            Dim valueSetIterator As XPathNodeIterator
            XmlUtilities.ReadProperties(iterator, Me, "General")
            MyBase.ReadElement(iterator)
            valueSetIterator = iterator.Current.SelectDescendants("ValueSets", "http://www.zallalor.com", True)
            valueSetIterator.MoveNext()
            valueSetIterator = valueSetIterator.Current.SelectChildren(XPathNodeType.Element)
            If valueSetIterator.Count > 0 Then
                Do While valueSetIterator.MoveNext()
                    valueSet = New CountUpDownValueSet
                    ' ReadXml receives the child elements of the value set element, not the
                    ' element itself.
                    valueSet.ReadXml(valueSetIterator.Current.SelectChildren(XPathNodeType.Element))
                    ValueSets.Add(valueSet)
                Loop
            End If
        End Sub

        Public Overrides Sub ReadOptions(ByVal iterator As XPathNodeIterator)
            If iterator Is Nothing Then Exit Sub
            XmlUtilities.ReadProperties(iterator, Me, "General")
            MyBase.ReadOptions(iterator)
        End Sub

#End Region

#Region "Item Methods"

        ''' <summary>
        ''' Returns True only when an exercise of this type is edited and confirmed, and its new
        ''' formatted solution then replaces the answer bank entry keyed by its ExerciseIndex. A
        ''' Nothing item or any other item type returns False.
        ''' </summary>
        Public Overrides Function EditItem(ByVal item As Items.Item) As Boolean
            If item Is Nothing Then Exit Function
            If item.ItemType = ItemTypeEnumeration.Exercise Then
                Dim exercise As CountUpDownExercise = TryCast(item, CountUpDownExercise)
                If exercise IsNot Nothing Then
                    If exercise.Edit() Then
                        AnswerBank.ChangeAnswerBank(exercise.ExerciseIndex, exercise.AcquireFormattedSolution)
                        Return True
                    End If
                End If
            End If
            Return False
        End Function

        ''' <summary>
        ''' MemberwiseClone copies references, so the value set collection is cloned separately to
        ''' keep the copy from sharing it. The copy is then passed to the Clone overload that takes
        ''' an object.
        ''' </summary>
        Public Overrides Function Clone() As Object
            Dim countUpDown As New CountUpDown
            countUpDown = DirectCast(MemberwiseClone(), CountUpDown)
            countUpDown._valueSets = DirectCast(ValueSets.Clone, TCollection(Of CountUpDownValueSet))
            countUpDown = DirectCast(Clone(countUpDown), CountUpDown)
            Return countUpDown
        End Function

#End Region

    End Class

End Namespace
