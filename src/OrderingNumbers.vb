' Builds and maintains an "order the numbers" worksheet section, where each exercise holds a set
' of random values the student must sort. The settings are exposed in a property grid.
' Regenerating runs GenerateNewData, then SetSolutions, CreateExercises and CreateStructure, in
' that order, because each step consumes the previous one's output. Value sets are the shared
' state: each exercise wraps one, and SetSolutions copies the set-level Grouping and Order into
' them before solving. The sets are written to XML and read back, so a reopened document keeps its
' numbers and only rebuilds solutions and layout.
Imports ZallaLor.MathResourceStudio5.Items
Imports ZallaLor.MathResourceStudio5.MyCollections
Imports ZallaLor.MathResourceStudio5.MyMath
Imports VisualHint.SmartPropertyGrid

Public Class OrderingNumbers
    Inherits DocData.ExerciseSet
#Region " Instance Variables "
    ''' <summary>
    ''' One value set per exercise, in exercise order; index n here pairs with the exercise whose
    ''' ExerciseIndex is n.
    ''' </summary>
    Private _valueSets As New TCollection(Of OrderingNumbersValueSet)
    ''' <summary>
    ''' A "|"-separated list of value counts, for example "3|5", from which AcquireNumbers picks one
    ''' entry per exercise.
    ''' </summary>
    Private _numbers As String = 4 'default
    Private _grouping As OrderingNumbersGroupingEnumeration = OrderingNumbersGroupingEnumeration.Mixed
    Private _order As OrderingNumbersOrderEnumeration = OrderingNumbersOrderEnumeration.LeastToGreatest
    ''' <summary>
    ''' Together with _rangeLow, bounds the integers drawn before any decimal multiplier is applied;
    ''' the defaults give 100 to 999.
    ''' </summary>
    Private _rangeHigh As Integer = 999
    Private _rangeLow As Integer = 100
    Private _distribution As Enumerations.DistributionEnumeration = Enumerations.DistributionEnumeration.Balanced
    ''' <summary>
    ''' Handed to Utilities.AcquireDecimalMultipliers as text, and the multipliers it returns scale
    ''' each drawn integer.
    ''' </summary>
    Private _decimals As String = 0
#End Region
#Region " Instance Properties "
    Public ReadOnly Property ValueSets() As TCollection(Of OrderingNumbersValueSet)
        Get
            Return Me._valueSets
        End Get
    End Property
    <System.ComponentModel.Editor(GetType(Properties.Editors.EditorAddends), GetType(System.Drawing.Design.UITypeEditor))> _
    <System.ComponentModel.Browsable(True)> _
    <System.ComponentModel.TypeConverter(GetType(Properties.TypeConverters.ConverterGeneric))> _
    Public Property Numbers() As String
        Get
            Return Me._numbers
        End Get
        Set(ByVal value As String)
            Me._numbers = value
        End Set
    End Property
    <System.ComponentModel.Browsable(True)> _
    <PropertyValueDisplayedAsAttribute("Mixed", "Matched")> _
    Public Property Grouping() As OrderingNumbersGroupingEnumeration
        Get
            Return Me._grouping
        End Get
        Set(ByVal Value As OrderingNumbersGroupingEnumeration)
            Me._grouping = Value
        End Set
    End Property
    <System.ComponentModel.Browsable(True)> _
    <PropertyValueDisplayedAsAttribute("Least to Greatest", "Greatest to Least")> _
    Public Property Order() As OrderingNumbersOrderEnumeration
        Get
            Return Me._order
        End Get
        Set(ByVal Value As OrderingNumbersOrderEnumeration)
            Me._order = Value
        End Set
    End Property
    <PropertyValidatorAttribute(GetType(PropertyValidatorMinMax), New Object() {-9999999, 9999999})> _
    <System.ComponentModel.Browsable(True)> _
    Public Property RangeHigh() As Integer
        Get
            Return Me._rangeHigh
        End Get
        Set(ByVal Value As Integer)
            Me._rangeHigh = Value
        End Set
    End Property
    <PropertyValidatorAttribute(GetType(PropertyValidatorMinMax), New Object() {-9999999, 9999999})> _
    <System.ComponentModel.Browsable(True)> _
    Public Property RangeLow() As Integer
        Get
            Return Me._rangeLow
        End Get
        Set(ByVal Value As Integer)
            Me._rangeLow = Value
        End Set
    End Property
    <System.ComponentModel.Browsable(True)> _
    <PropertyValueDisplayedAs("Normal", "Balanced")> _
    Public Property Distribution() As Enumerations.DistributionEnumeration
        Get
            Return Me._distribution
        End Get
        Set(ByVal Value As Enumerations.DistributionEnumeration)
            Me._distribution = Value
        End Set
    End Property
    <System.ComponentModel.Browsable(True)> _
    <System.ComponentModel.TypeConverter(GetType(Properties.TypeConverters.ConverterGeneric))> _
    <System.ComponentModel.Editor(GetType(Properties.Editors.EditorDecimals), GetType(System.Drawing.Design.UITypeEditor))> _
    Public Property Decimals() As String
        Get
            Return Me._decimals
        End Get
        Set(ByVal Value As String)
            Me._decimals = Value
        End Set
    End Property
#End Region
#Region " Methods "
    ''' <summary>
    ''' Each AppendProperty call adds a row under the group returned by GetInitialProperties. The
    ''' Tag on each row picks what a change triggers: ExerciseSetGenerate draws new values, while
    ''' ExerciseSetUpdate (used only for Order) keeps the values and re-solves them.
    ''' </summary>
    Public Overrides Sub GetProperties(ByVal propGrid As VisualHint.SmartPropertyGrid.PropertyGrid)
        If propGrid Is Nothing Then Throw New System.ArgumentNullException("propGrid")
        Dim pe As PropertyEnumerator = Nothing
        Dim pen As PropertyEnumerator = Nothing
        pe = MyBase.GetInitialProperties(propGrid)
        ' The row edits the pipe-delimited count list, so a single count and a choice of counts
        ' use the same field.
        pen = propGrid.AppendProperty(pe, 1, "Numbers", Me, "Numbers", "")
        pen.Property.Tag = Enumerations.PropertyTagEnumeration.ExerciseSetGenerate
        pen.Property.Comment = "Sets the number of values in each column of numbers."
        pen = propGrid.AppendProperty(pe, 3, "Grouping", Me, "Grouping", "")
        pen.Property.Feel = propGrid.GetRegisteredFeel("radiobutton")
        pen.Property.Value.Look = New VisualHint.SmartPropertyGrid.PropertyRadioButtonLook
        ' The row height equals the number of displayed values, so each radio button gets its own
        ' line, for example two lines for Mixed and Matched.
        pen.Property.HeightMultiplier = pen.Property.Value.GetDisplayedValues.Length
        pen.Property.Comment = "Sets the grouping format for the columns of numbers. The numbers in a matched column will be in the same place-value grouping. Numbers in a mixed column will be from any place-value grouping within the selected range."
        pen.Property.Tag = Enumerations.PropertyTagEnumeration.ExerciseSetGenerate
        pen = propGrid.AppendProperty(pe, 3, "Order", Me, "Order", "")
        pen.Property.Feel = propGrid.GetRegisteredFeel("radiobutton")
        pen.Property.Value.Look = New VisualHint.SmartPropertyGrid.PropertyRadioButtonLook
        pen.Property.HeightMultiplier = pen.Property.Value.GetDisplayedValues.Length
        pen.Property.Comment = "Sets the direction the numbers will be ordered in."
        ' Changing the direction does not change which numbers are drawn, so this row only
        ' re-solves and refreshes.
        pen.Property.Tag = Enumerations.PropertyTagEnumeration.ExerciseSetUpdate
        ' The bounds text is formatted with the current culture and reused in both range comments,
        ' so it matches the validator limits of -9999999 to 9999999.
        Dim s As String = (-9999999).ToString("N0", System.Globalization.CultureInfo.CurrentCulture) + " to " + (9999999).ToString("N0", System.Globalization.CultureInfo.CurrentCulture)
        pen = propGrid.AppendProperty(pe, 1, "Range High", Me, "RangeHigh", "")
        pen.Property.Comment = "Sets the high end of the value range. Valid values: " + s
        pen.Property.Tag = Enumerations.PropertyTagEnumeration.ExerciseSetGenerate
        pen = propGrid.AppendProperty(pe, 1, "Range Low", Me, "RangeLow", "")
        pen.Property.Comment = "Sets the low end of the value range. Valid values: " + s
        pen.Property.Tag = Enumerations.PropertyTagEnumeration.ExerciseSetGenerate
        pen = propGrid.AppendProperty(pe, 3, "Distribution", Me, "Distribution", "")
        pen.Property.Feel = propGrid.GetRegisteredFeel("radiobutton")
        pen.Property.Value.Look = New VisualHint.SmartPropertyGrid.PropertyRadioButtonLook
        pen.Property.HeightMultiplier = pen.Property.Value.GetDisplayedValues.Length
        pen.Property.Comment = "Determines whether numbers have a normal or balanced distribution of values across the selected range."
        pen.Property.Tag = Enumerations.PropertyTagEnumeration.ExerciseSetGenerate
        pen = propGrid.AppendProperty(pe, 8001, "Decimals", Me, "Decimals", "")
        pen.Property.Tag = Enumerations.PropertyTagEnumeration.ExerciseSetGenerate
        pen.Property.Comment = "Sets the number of decimal places in the numbers."
        ' GetFinalProperties runs last so the base class rows follow this section's rows.
        MyBase.GetFinalProperties(propGrid)
    End Sub
    Public Sub New()
        Me.ElementName = "OrderingNumbers"
        Me.Name = "Ordering Numbers"
        Me.Instructions.Text = "Order the numbers."
        ' These exercises keep no answer bank.
        Me.HasAnswerBank = False
    End Sub
    ''' <summary>
    ''' Solutions need the new value sets, exercises wrap the solved sets, and structure is built on
    ''' those exercises, so the calls cannot be reordered.
    ''' </summary>
    Public Overrides Sub ExerciseSetGenerate()
        Me.GenerateNewData()
        Me.SetSolutions()
        Me.CreateExercises()
        Me.CreateStructure()
        MyBase.ExerciseSetGenerate()
    End Sub
    ''' <summary>
    ''' Value sets were already loaded by ReadElement, so generation is skipped and only solutions,
    ''' exercises and layout are rebuilt before the fonts and colours are applied.
    ''' </summary>
    Public Overrides Sub SetupAfterOpen(ByVal width As Integer)
        Me.SetSolutions()
        Me.CreateExercises()
        Me.CreateStructure()
        Me.RefreshStructure()
        MyBase.SetupAfterOpen(width)
    End Sub
    Public Overrides Sub Refresh()
        MyBase.Refresh()
        Me.RefreshStructure()
    End Sub
    ''' <summary>
    ''' Keeps the current values and re-solves them with the current Grouping and Order, then
    ''' reapplies formatting.
    ''' </summary>
    Public Overrides Sub ExerciseSetUpdate()
        Me.SetSolutions()
        Me.RefreshStructure()
        MyBase.ExerciseSetUpdate()
    End Sub
    ''' <summary>
    ''' Each exercise gets up to 1001 attempts to produce a set that differs from every set before
    ''' it. If attempt 1000 still matches an earlier set, that set is kept anyway and counted in
    ''' DuplicateCount.
    ''' </summary>
    Public Overrides Sub GenerateNewData()
        Dim lowRangeLimit As Integer = Me.RangeLow
        Dim highRangeLimit As Integer = Me.RangeHigh
        ' One multiplier is later picked by Utilities.GetRandomCounter100 as an index into this
        ' array, and it turns the drawn integer into a decimal value.
        Dim multipliers() As Decimal = Utilities.AcquireDecimalMultipliers(Me.Decimals, 100)
        Dim addends() As Integer = Me.AcquireNumbers(Me.Numbers)
        ' The adjusted low bound feeds both the digit ranges and every draw below.
        lowRangeLimit = Utilities.CheckMinValue(lowRangeLimit, highRangeLimit)
        Dim digitRanges As TCollection(Of DigitRange) = Utilities.SetRanges(lowRangeLimit, highRangeLimit)
        Dim newValue As Decimal
        Dim decimalPlaces, highGen, lowGen As Integer
        Dim rangeMin, rangeMax As Integer
        Dim duplicate As Boolean
        Dim j As Integer
        Dim generatedValue As Decimal
        Dim generatedValues As New TCollection(Of Decimal)
        Me.ValueSets.Clear()
        ' The count restarts here, so ShowDuplicates reflects only this run.
        Me.DuplicateCount = 0
        For n As Integer = 0 To Me.NumberOfExercises - 1
            For m As Integer = 0 To 1000
                generatedValues.Clear()
                ' Mixed draws every value from the whole range, with its own multiplier. Matched
                ' first narrows to one digit range and shares a single multiplier across the set.
                If Me.Grouping = OrderingNumbersGroupingEnumeration.Mixed Then
                    For k As Integer = 0 To addends(n) - 1
                        ' Up to 41 draws are tried for each value. If all of them repeat a value
                        ' already in the set, nothing is added, so the set can end up shorter than
                        ' addends(n).
                        For i As Integer = 0 To 40
                            generatedValue = CDec(Utilities.GetDistributedRandomInteger(lowRangeLimit, highRangeLimit, Me.Distribution, digitRanges))
                            newValue = multipliers(Utilities.GetRandomCounter100)
                            decimalPlaces = Utilities.GetNumberOfDecimalPlaces(newValue)
                            generatedValue = Decimal.Multiply(generatedValue, newValue)
                            If Me.IsDuplicate(generatedValue, generatedValues) = False Then
                                generatedValues.Add(generatedValue)
                                Exit For
                            End If
                        Next
                    Next
                Else
                    lowGen = lowRangeLimit
                    highGen = highRangeLimit
                    ' In the matched branch, a bound is narrowed only when the chosen digit
                    ' range's bound lies strictly inside the current limits. For example, with
                    ' limits 50 to 999 and a range of 100 to 999, lowGen becomes 100 while highGen
                    ' stays 999, because 999 is not below 999.
                    j = MyRandom.Next(digitRanges.Count)
                    rangeMin = CInt(digitRanges(j).Min)
                    If rangeMin > lowGen And rangeMin < highGen Then lowGen = rangeMin
                    rangeMax = CInt(digitRanges(j).Max)
                    If rangeMax < highGen And rangeMax > lowGen Then highGen = rangeMax
                    ' Drawn once per set, so every value in a matched set shares the same decimal
                    ' places.
                    newValue = multipliers(Utilities.GetRandomCounter100)
                    decimalPlaces = Utilities.GetNumberOfDecimalPlaces(newValue)
                    For k As Integer = 0 To addends(n) - 1
                        For i As Integer = 0 To 40
                            generatedValue = CDec(MyRandom.Next(lowGen, highGen + 1))
                            generatedValue = Decimal.Multiply(generatedValue, newValue)
                            If Me.IsDuplicate(generatedValue, generatedValues) = False Then
                                generatedValues.Add(generatedValue)
                                Exit For
                            End If
                        Next
                    Next
                End If
                ' For the first exercise the loop has nothing to compare, so duplicate keeps its
                ' initial False and the set is accepted at once.
                For i As Integer = 0 To n - 1
                    If Me.ValueSets(i).IsEqual(generatedValues) Then
                        duplicate = True
                        Exit For
                    Else
                        duplicate = False
                    End If
                Next
                If duplicate = False Then
                    Dim valueSet As New OrderingNumbersValueSet
                    ' The values are copied into a new set because generatedValues is cleared and
                    ' reused on the next attempt.
                    valueSet.Copy(generatedValues)
                    valueSet.DecimalPlaces = decimalPlaces
                    Me.ValueSets.Add(valueSet)
                    Exit For
                ElseIf m = 1000 Then
                    Dim valueSet As New OrderingNumbersValueSet
                    valueSet.Copy(generatedValues)
                    valueSet.DecimalPlaces = decimalPlaces
                    Me.ValueSets.Add(valueSet)
                    Me.DuplicateCount += 1
                End If
            Next
        Next
        ' ShowDuplicates is only ever turned on here, never reset.
        If Me.DuplicateCount > 0 Then Me.ShowDuplicates = True
    End Sub
    ''' <summary>
    ''' This is a linear scan of the set built so far. Decimal comparison is by value, so 1.5 and
    ''' 1.50 count as the same. It returns False for an empty set or when there is no match.
    ''' </summary>
    Private Function IsDuplicate(ByVal generatedValue As Decimal, ByVal generatedValues As TCollection(Of Decimal)) As Boolean
        If generatedValues.Count > 0 Then
            For i As Integer = 0 To generatedValues.Count - 1
                If generatedValue = generatedValues(i) Then
                    Return True
                End If
            Next
        End If
    End Function
    ''' <summary>
    ''' Each exercise picks one entry at random from the split list, so the result has
    ''' NumberOfExercises counts. For example, "4" gives every exercise 4 values, while "3|5" gives
    ''' each exercise 3 or 5. Every entry must convert with CInt.
    ''' </summary>
    Private Function AcquireNumbers(ByVal range As String) As Integer()
        Dim delimiter As Char = "|"c
        Dim ranges() As String = range.Split(delimiter)
        Dim upperLimit As Integer = ranges.Length
        Dim index() As Integer
        ReDim index(Me.NumberOfExercises - 1)
        Dim accessIndex As Integer
        For i As Integer = 0 To index.Length - 1
            accessIndex = MyRandom.Next(0, upperLimit)
            index(i) = CInt(ranges(accessIndex))
        Next
        Return index
    End Function
    ''' <summary>
    ''' Must run again after Grouping or Order changes, because each value set solves itself from
    ''' its own copies of those settings.
    ''' </summary>
    Private Sub SetSolutions()
        For Each valueSet As OrderingNumbersValueSet In Me.ValueSets()
            valueSet.Grouping = Me.Grouping
            valueSet.Order = Me.Order
            valueSet.CalculateSolution()
        Next
    End Sub
    ''' <summary>
    ''' Clears and rebuilds Items from ValueSets, so each exercise's ExerciseIndex equals its value
    ''' set's position.
    ''' </summary>
    Public Sub CreateExercises()
        Me.Items.Clear()
        For n As Integer = 0 To Me.ValueSets.Count - 1
            Dim exercise As New OrderingNumbersExercise(Me.ValueSets(n))
            exercise.ExerciseIndex = n
            Me.Items.Add(exercise)
        Next
    End Sub
    Public Sub CreateStructure()
        Dim exercise As Items.Exercise
        For Each Item As Items.Item In Me.Items
            exercise = CType(Item, Items.Exercise)
            exercise.CreateStructure()
        Next
    End Sub
    ''' <summary>
    ''' Formatting and numbering are applied to every exercise before any dimensions are calculated.
    ''' Each item is cast to OrderingNumbersExercise, so Items must hold only exercises of that
    ''' type.
    ''' </summary>
    Public Sub RefreshStructure()
        Dim exercise As OrderingNumbersExercise
        For Each item As Items.Item In Me.Items()
            exercise = CType(item, OrderingNumbersExercise)
            exercise.RefreshStructureFormat(Me.Appearance.MyFont, Me.Appearance.MyColor, Me.Appearance.MyKeyColor)
            exercise.RefreshExerciseNumber(Me.Numbering.MyFont, Me.Numbering.MyColor)
        Next
        For Each item As Items.Item In Me.Items()
            exercise = CType(item, OrderingNumbersExercise)
            exercise.CalculateDimensions()
        Next
    End Sub
    Public Overrides Sub Shuffle()
        Dim scrambledValues As New TCollection(Of OrderingNumbersValueSet)
        Dim scrambledItems As New Items.ItemCollection
        ' The same permutation index is used for both collections, so each value set stays paired
        ' with its exercise. For example, if index is 2,0,1, the new first pair is the old third
        ' pair.
        Dim index As TCollection(Of Integer) = Utilities.GetScrambledIntegers(Me.ValueSets.Count)
        For i As Integer = 0 To Me.ValueSets.Count - 1
            scrambledValues.Add(CType(Me.ValueSets(index(i)).Clone, OrderingNumbersValueSet))
            scrambledItems.Add(CType(Me.Items(index(i)).Clone, Items.Exercise))
        Next
        Me.ValueSets.Clear()
        Me.Items.Clear()
        For Each valueSet As OrderingNumbersValueSet In scrambledValues
            Me.ValueSets.Add(CType(valueSet.Clone, OrderingNumbersValueSet))
        Next
        For Each exercise As Items.Exercise In scrambledItems
            Me.Items.Add(CType(exercise.Clone, Items.Exercise))
        Next
        ' Exercises are rebuilt on the shuffled value sets so that each shares its value set.
        ' Each keeps its old index, the key of its own answer bank entry.
        Me.CreateExercises()
        Me.KeepExerciseIndexes(scrambledItems)
        Me.CreateStructure()
        Me.RefreshStructure()
    End Sub
    ''' <summary>
    ''' Writes this set's element with its General properties, then the base content, then a
    ''' ValueSets element with one child per set. ReadElement expects exactly this layout.
    ''' </summary>
    Public Overrides Function WriteElement(ByVal writer As System.Xml.XmlTextWriter) As System.Xml.XmlTextWriter
        If writer Is Nothing Then Throw New System.ArgumentNullException("writer")
        writer.WriteStartElement(Me.ElementName, "http://www.zallalor.com")
        writer = XmlUtilities.WriteProperties(writer, Me, "General")
        writer = MyBase.WriteElement(writer)
        writer.WriteStartElement("ValueSets", "http://www.zallalor.com")
        For Each valueSet As OrderingNumbersValueSet In Me.ValueSets
            writer = valueSet.WriteXml(writer)
        Next
        writer.WriteEndElement()
        writer.WriteEndElement()
        Return writer
    End Function
    ''' <summary>
    ''' Writes only the settings, without value sets, so options can be saved apart from the
    ''' generated numbers.
    ''' </summary>
    Public Overrides Function WriteOptions(ByVal writer As System.Xml.XmlTextWriter) As System.Xml.XmlTextWriter
        If writer Is Nothing Then Throw New System.ArgumentNullException("writer")
        writer = XmlUtilities.WriteProperties(writer, Me, "General")
        writer = MyBase.WriteOptions(writer)
        Return writer
    End Function
    ''' <summary>
    ''' The first ValueSets descendant is used, and each of its child elements becomes one value
    ''' set. The sets are appended to ValueSets without clearing it first.
    ''' </summary>
    Public Overrides Sub ReadElement(ByVal iterator As System.Xml.XPath.XPathNodeIterator)
        If iterator IsNot Nothing Then
            XmlUtilities.ReadProperties(iterator, Me, "General")
            MyBase.ReadElement(iterator)
            Dim valueSetsIterator As Xml.XPath.XPathNodeIterator = iterator.Current.SelectDescendants("ValueSets", "http://www.zallalor.com", True)
            Dim valueSetIterator As Xml.XPath.XPathNodeIterator
            Dim valueSet As OrderingNumbersValueSet
            valueSetsIterator.MoveNext()
            valueSetsIterator = valueSetsIterator.Current.SelectChildren(Xml.XPath.XPathNodeType.Element)
            If valueSetsIterator.Count > 0 Then
                Do While valueSetsIterator.MoveNext
                    valueSet = New OrderingNumbersValueSet
                    valueSetIterator = valueSetsIterator.Current.SelectChildren(Xml.XPath.XPathNodeType.Element)
                    valueSet.ReadXml(valueSetIterator)
                    Me.ValueSets.Add(valueSet)
                Loop
            End If
        End If
    End Sub
    Public Overrides Sub ReadOptions(ByVal iterator As System.Xml.XPath.XPathNodeIterator)
        If iterator IsNot Nothing Then
            XmlUtilities.ReadProperties(iterator, Me, "General")
            MyBase.ReadOptions(iterator)
        End If
    End Sub
    ''' <summary>
    ''' Returns True only when an OrderingNumbersExercise was edited and accepted, after storing its
    ''' new formatted solution under its ExerciseIndex. Any other case falls through to False.
    ''' </summary>
    Public Overrides Function EditItem(ByVal item As Items.Item) As Boolean
        If item IsNot Nothing Then
            If item.ItemType = Enumerations.ItemTypeEnumeration.Exercise Then
                Dim exercise As OrderingNumbersExercise = TryCast(item, OrderingNumbersExercise)
                If exercise IsNot Nothing Then
                    If exercise.Edit Then
                        Me.AnswerBank.ChangeAnswerBank(exercise.ExerciseIndex, exercise.AcquireFormattedSolution)
                        Return True
                    End If
                End If
            End If
        End If
    End Function
    ''' <summary>
    ''' MemberwiseClone would leave the copy sharing _valueSets, so the collection is cloned before
    ''' the base class finishes the copy.
    ''' </summary>
    Public Overrides Function Clone() As Object
        Dim exerciseSet As OrderingNumbers = CType(Me.MemberwiseClone, OrderingNumbers)
        exerciseSet._valueSets = CType(Me.ValueSets.Clone, TCollection(Of OrderingNumbersValueSet))
        exerciseSet = CType(MyBase.Clone(exerciseSet), OrderingNumbers)
        Return exerciseSet
    End Function
#End Region
End Class
