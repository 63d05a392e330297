' Builds a worksheet set of rounding exercises by drawing distinct random whole numbers between
' RangeLow and RangeHigh, scaling them to decimal or currency form, giving each a place value to
' round to from the active Round To choices, rounding them and wrapping each value set in an
' exercise. ValueSets and Items are parallel lists: Items(i) is built from ValueSets(i), and a
' shuffle reorders both together. The generate, update and secondary-update paths each rerun only
' the stages that a changed property invalidates. Loading from XML keeps the saved numbers and
' round-to points and only re-rounds and rebuilds. The order of RoundToCollection, fixed by
' LoadRoundToCollection, is what links saved selections and dialog rows to their entries.
Option Explicit On

Imports System.ComponentModel
Imports System.Xml
Imports System.Xml.XPath

Imports ZallaLor.MathResourceStudio5.DocData
Imports ZallaLor.MathResourceStudio5.Enumerations
Imports ZallaLor.MathResourceStudio5.Items
Imports ZallaLor.MathResourceStudio5.MyCollections
Imports ZallaLor.MathResourceStudio5.MyMath

Imports VisualHint.SmartPropertyGrid

Public Class RoundingNumbers
    Inherits ExerciseSet

#Region " Properties "

    ''' <summary>
    ''' One value set per exercise; CreateExercises builds Items in this same order, so index i in
    ''' both lists refers to the same problem.
    ''' </summary>
    Private _valueSets As New TCollection(Of RoundingNumbersValueSet)
    Private _selectRounding As String = String.Empty
    ''' <summary>
    ''' Place-value choices in a fixed order; the saved XML and the selector dialog both match
    ''' entries by position only, so inserting or reordering items changes what existing saves and
    ''' dialog rows refer to.
    ''' </summary>
    Private _roundToCollection As New TCollection(Of PatternItem)

    <Browsable(True)> _
    Public Property TextAlignment() As AlignmentEnumeration = AlignmentEnumeration.Left

    Public ReadOnly Property ValueSets() As TCollection(Of RoundingNumbersValueSet)
        Get
            Return _valueSets
        End Get
    End Property

    <System.ComponentModel.TypeConverter(GetType(Properties.TypeConverters.ConverterGeneric))> _
    Public Property SelectRounding() As String
        Get
            Return _selectRounding
        End Get
        Set(ByVal value As String)
            value = String.Empty
            _selectRounding = value
        End Set
    End Property

    Public ReadOnly Property RoundToCollection() As TCollection(Of PatternItem)
        Get
            Return _roundToCollection
        End Get
    End Property

    <Browsable(True)> _
    Public Property RoundingMethod() As RoundingMethodEnumeration = RoundingMethodEnumeration.Common

    ''' <summary>
    ''' These bounds match the "Valid values" text built in GetProperties, which formats the same
    ''' two numbers for the current culture.
    ''' </summary>
    <PropertyValidator(GetType(PropertyValidatorMinMax), New Object() {-9999999999L, 9999999999L}), Browsable(True)> _
    Public Property RangeHigh() As Long = 9999

    <PropertyValidator(GetType(PropertyValidatorMinMax), New Object() {-9999999999L, 9999999999L}), Browsable(True)> _
    Public Property RangeLow() As Long = 1000

    <Browsable(True), PropertyValueDisplayedAs(New String() {"Normal", "Balanced"})> _
    Public Property Distribution() As DistributionEnumeration = DistributionEnumeration.Normal

    <Editor(GetType(Properties.Editors.EditorDecimals), GetType(System.Drawing.Design.UITypeEditor)), _
    System.ComponentModel.TypeConverter(GetType(Properties.TypeConverters.ConverterGeneric)), Browsable(True)> _
    Public Property Decimals() As String = 0

    <Browsable(True), PropertyValueDisplayedAs(New String() {"", ""})> _
    Public Property Currency() As Boolean

#End Region

    Public Overrides Sub GetProperties(ByVal propGrid As PropertyGrid)
        If propGrid Is Nothing Then Throw New ArgumentNullException("propGrid")

        Dim iterator As PropertyEnumerator = Nothing
        Dim prop As PropertyEnumerator = Nothing
        iterator = GetInitialProperties(propGrid)

        '-------------------------------------------

        prop = propGrid.AppendProperty(iterator, 2, "Answer Lines", Me, "AnswerLine", "")
        prop.Property.Feel = propGrid.GetRegisteredFeel("checkbox")
        prop.Property.Value.Look = New PropertyCheckboxLook
        prop.Property.Tag = PropertyTagEnumeration.DocumentRefresh
        prop.Property.Comment = "Determines whether an answer line is provided for each exercise."

        prop = propGrid.AppendProperty(iterator, 3, "Rounding Method", Me, "RoundingMethod", "")
        prop.Property.Feel = propGrid.GetRegisteredFeel("radiobutton")
        prop.Property.Value.Look = New PropertyRadioButtonLook
        ' Sets the row height to the number of displayed values, so each radio option gets its own
        ' row.
        prop.Property.HeightMultiplier = prop.Property.Value.GetDisplayedValues.Length
        ' Tags set how much is rebuilt after an edit: this one matches ExerciseSetUpdateSecondary
        ' (re-round only), Decimals and Currency match ExerciseSetUpdate (keep the numbers), and
        ' range, distribution and Round To match ExerciseSetGenerate (draw new numbers).
        prop.Property.Tag = PropertyTagEnumeration.ExerciseSetUpdateSecondary
        prop.Property.Comment = "Sets the rounding method. " & _
        "Common rounding rounds the midpoint value (5) away from zero. " & _
        "Unbiased rounding, also known as statistician's or banker's rounding, " & _
        "rounds the midpoint value (5) to the nearest even number."

        prop = propGrid.AppendProperty(iterator, 12, "Round To", Me, "RoundToCollection", "")
        prop.Property.Feel = propGrid.GetRegisteredFeel("editbutton")
        prop.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate
        prop.Property.Comment = "Selects the number values to round to."

        ' Uses the same limits that the PropertyValidatorMinMax attributes on RangeHigh and
        ' RangeLow enforce; N0 adds the culture's group separators and no decimals.
        Dim validRange As String = _
        (-9999999999).ToString("N0", System.Globalization.CultureInfo.CurrentCulture) & _
        " to " & 9999999999.ToString("N0", System.Globalization.CultureInfo.CurrentCulture)

        prop = propGrid.AppendProperty(iterator, 1, "Range High", Me, "RangeHigh", "")
        prop.Property.Comment = "Sets the high end of the value range. " & _
        "Valid values: " & validRange
        prop.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate

        prop = propGrid.AppendProperty(iterator, 1, "Range Low", Me, "RangeLow", "")
        prop.Property.Comment = "Sets the low end of the value range. " & _
        "Valid values: " & validRange
        prop.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate

        prop = propGrid.AppendProperty(iterator, 3, "Distribution", Me, "Distribution", "")
        prop.Property.Feel = propGrid.GetRegisteredFeel("radiobutton")
        prop.Property.Value.Look = New PropertyRadioButtonLook
        prop.Property.HeightMultiplier = prop.Property.Value.GetDisplayedValues.Length
        prop.Property.Comment = "Determines whether numbers have a normal or balanced distribution of values across the selected range."
        prop.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate

        prop = propGrid.AppendProperty(iterator, 8001, "Decimals", Me, "Decimals", "")
        prop.Property.Tag = PropertyTagEnumeration.ExerciseSetUpdate
        prop.Property.Comment = "Sets the number of decimal places in each number."

        prop = propGrid.AppendProperty(iterator, 6, "Currency", Me, "Currency", "")
        prop.Property.Feel = propGrid.GetRegisteredFeel("checkbox")
        prop.Property.Value.Look = New PropertyCheckboxLook
        prop.Property.Tag = PropertyTagEnumeration.ExerciseSetUpdate
        prop.Property.Comment = "Determines whether exercises are formatted as currency."

        '-------------------------------------------

        GetFinalProperties(propGrid)
    End Sub

    ''' <summary>
    ''' Every new set starts with the full Round To list, with only Ten, Hundred and Thousand active
    ''' until the user or a loaded file changes them.
    ''' </summary>
    Public Sub New()
        ElementName = "RoundingNumbers"
        Name = "Rounding Numbers"
        Instructions.Text = "Round to the underlined digit."
        HasAnswerBank = True

        '-----------------------------------------

        LoadRoundToCollection()
    End Sub

    ''' <summary>
    ''' Adds 13 place values in ascending order, from thousandth to billion; Clone reuses this
    ''' method to rebuild an independent list, so it must produce the same entries in the same order
    ''' on every call.
    ''' </summary>
    Private Sub LoadRoundToCollection()
        Dim item As New PatternItem
        item.Value = "Thousandth (0.001)"
        RoundToCollection.Add(item)

        item = New PatternItem
        item.Value = "Hundredth (0.01)"
        RoundToCollection.Add(item)

        item = New PatternItem
        item.Value = "Tenth (0.1)"
        RoundToCollection.Add(item)

        item = New PatternItem
        item.Value = "One (1)"
        RoundToCollection.Add(item)

        item = New PatternItem
        item.Value = "Ten (10)"
        item.Active = True
        RoundToCollection.Add(item)

        item = New PatternItem
        item.Value = "Hundred (100)"
        item.Active = True
        RoundToCollection.Add(item)

        item = New PatternItem
        item.Value = "Thousand (1000)"
        item.Active = True
        RoundToCollection.Add(item)

        item = New PatternItem
        item.Value = "Ten Thousand (10000)"
        RoundToCollection.Add(item)

        item = New PatternItem
        item.Value = "Hundred Thousand (100000)"
        RoundToCollection.Add(item)

        item = New PatternItem
        item.Value = "Million (1000000)"
        RoundToCollection.Add(item)

        item = New PatternItem
        item.Value = "Ten Million (10000000)"
        RoundToCollection.Add(item)

        item = New PatternItem
        item.Value = "Hundred Million (100000000)"
        RoundToCollection.Add(item)

        item = New PatternItem
        item.Value = "Billion (1000000000)"
        RoundToCollection.Add(item)
    End Sub

    ''' <summary>
    ''' Full rebuild: new random numbers first, then fresh exercises from them, then each exercise's
    ''' structure, before the base class finishes.
    ''' </summary>
    Public Overrides Sub ExerciseSetGenerate()
        GenerateNewData()
        CreateExercises()
        CreateStructure()
        MyBase.ExerciseSetGenerate()
    End Sub

    ''' <summary>
    ''' Runs after loading, when the numbers, decimal places and round-to points come from the file,
    ''' so it skips GenerateValues and SetDecimalPlaces and reapplies each value set's stored
    ''' RoundTo instead of choosing from the active list, then re-rounds and rebuilds.
    ''' </summary>
    Public Overrides Sub SetupAfterOpen(ByVal width As Integer)
        SetDigits()
        SetRoundToPoint()
        RoundValues()
        CreateExercises()
        CreateStructure()
        RefreshStructure()
        MyBase.SetupAfterOpen(width)
    End Sub

    ''' <summary>
    ''' CreateExercises replaces Items, so on every path this runs after it and structures the new
    ''' exercises.
    ''' </summary>
    Public Sub CreateStructure()
        Dim exercise As Exercise
        For Each exercise In Items
            exercise.CreateStructure()
        Next
    End Sub

    Public Overrides Sub Refresh()
        MyBase.Refresh()
        RefreshStructure()
    End Sub

    ''' <summary>
    ''' Order matters: decimal places need the generated Number, digits are split from the formatted
    ''' value, round-to points are then set per value set, and rounding needs all of these.
    ''' </summary>
    Public Overrides Sub GenerateNewData()
        GenerateValues()
        SetDecimalPlaces()
        SetDigits()
        SetRoundToPoints()
        RoundValues()
    End Sub

    ''' <summary>
    ''' Used when only formatting inputs change: it keeps the existing whole numbers but recomputes
    ''' decimals, digits, round-to points and the rounded answers.
    ''' </summary>
    Public Overrides Sub ExerciseSetUpdate()
        SetDecimalPlaces()
        SetDigits()
        SetRoundToPoints()
        RoundValues()
        CreateExercises()
        CreateStructure()
        MyBase.ExerciseSetUpdate()
    End Sub

    ''' <summary>
    ''' Only the rounding method changed, so the numbers and round-to points stay, and only the
    ''' rounded results and exercises are rebuilt.
    ''' </summary>
    Public Overrides Sub ExerciseSetUpdateSecondary()
        RoundValues()
        CreateExercises()
        CreateStructure()
        MyBase.ExerciseSetUpdate()
    End Sub

#Region " Generation "

    ''' <summary>
    ''' Draws NumberOfExercises values and rejects any that match an earlier one; each check is a
    ''' linear scan of the values already accepted.
    ''' </summary>
    Private Sub GenerateValues()
        Dim minValue As Long = RangeLow
        Dim maxValue As Long = RangeHigh
        minValue = Utilities.CheckMinValue(RangeLow, maxValue)

        Dim ranges As TCollection(Of DigitRange)
        ranges = Utilities.SetRanges(minValue, maxValue)

        Dim duplicate As Boolean
        Dim j As Integer
        Dim value As Long

        ValueSets.Clear()
        ' Reset so that the duplicate count reflects only this generation.
        DuplicateCount = 0

        Dim i As Integer = 0
        Dim valueSet As RoundingNumbersValueSet

        For i = 0 To NumberOfExercises - 1
            'set loop counter, to ensure maximum attempts to generate a unique value aren't blown through
            j = 0
            ' Example: with a range holding only three values and five exercises, the fourth draw
            ' can never be unique; attempts 0 to 999 retry, attempt 1000 adds the duplicate and
            ' raises DuplicateCount, and then j becomes 1001 and the loop ends.
            Do
                value = Utilities.GetRandomLong(minValue, maxValue, Distribution, ranges)
                ' For i = 0 the scan is empty, so duplicate keeps its default False and the first
                ' draw is always accepted.
                For k As Integer = 0 To i - 1
                    If value = ValueSets(k).Number Then
                        duplicate = True
                        Exit For
                    Else
                        duplicate = False
                    End If
                Next
                'test end conditions so loop doesn't repeat undefinitely
                If Not duplicate Then
                    valueSet = New RoundingNumbersValueSet
                    valueSet.Number = value
                    ValueSets.Add(valueSet)
                    Exit Do
                Else
                    If j = 1000 Then
                        'this happens when the Rangehigh and RangeLow values don't have many valid combinations
                        'populate ValueSet with (possibly) duplicate number and exit loop
                        valueSet = New RoundingNumbersValueSet
                        valueSet.Number = value
                        ValueSets.Add(valueSet)
                        DuplicateCount += 1
                    End If
                End If
                j += 1
                If j > 1000 Then Exit Do
            Loop
        Next
        ' Turns on the duplicate notice when at least one forced duplicate was added.
        If DuplicateCount > 0 Then
            ShowDuplicates = True
        End If
    End Sub

    ''' <summary>
    ''' Scales each whole Number down to its decimal form: Number 4567 with 2 places gives factor
    ''' 0.01 and DecimalValue 45.67. Currency always forces 2 places, whatever Decimals holds.
    ''' </summary>
    Private Sub SetDecimalPlaces()
        Dim decimalPlaces() As Integer = Utilities.GetDecimalPlaces(Decimals, 100)
        Dim factor As Decimal
        Dim decimalPlace As Integer

        If Currency Then
            For Each valueSet As RoundingNumbersValueSet In ValueSets
                decimalPlace = 2
                ' 0.1 ^ n is computed as a Double, and CDec turns it into the Decimal factor
                ' before the multiplication.
                factor = CDec(0.1 ^ decimalPlace)
                valueSet.DecimalValue = valueSet.Number * factor
                valueSet.DecimalPlaces = decimalPlace
                valueSet.IsCurrency = True
            Next
        Else
            For Each valueSet As RoundingNumbersValueSet In ValueSets
                ' Each value set takes the entry of the GetDecimalPlaces array at the index that
                ' GetDecimalCounter returns; with 3 places, Number 4567 becomes 4.567.
                decimalPlace = decimalPlaces(Utilities.GetDecimalCounter)
                factor = CDec(0.1 ^ decimalPlace)
                valueSet.DecimalValue = valueSet.Number * factor
                valueSet.DecimalPlaces = decimalPlace
                valueSet.IsCurrency = False
            Next
        End If
    End Sub

    ''' <summary>
    ''' Splits each FormattedValue into digits using that value set's DecimalPlaces, so the decimal
    ''' form must already be set, either by SetDecimalPlaces or by loading.
    ''' </summary>
    Private Sub SetDigits()
        For Each valueSet As RoundingNumbersValueSet In ValueSets
            valueSet.DigitizedNumber.NumberToDigits(valueSet.FormattedValue, valueSet.DecimalPlaces)
        Next
    End Sub

    ''' <summary>
    ''' Passes the labels of the active Round To entries to every value set; when none is active it
    ''' returns early, and each value set keeps its previous round-to point.
    ''' </summary>
    Private Sub SetRoundToPoints()
        Dim values As New ArrayList
        For Each item As PatternItem In RoundToCollection
            If item.Active Then values.Add(item.Value)
        Next
        If values.Count < 1 Then
            'do nothing
            Exit Sub
        End If

        For Each valueSet As RoundingNumbersValueSet In ValueSets
            valueSet.SetRoundToPoint(values)
        Next
    End Sub

    ''' <summary>
    ''' Reapplies each value set's own saved RoundTo instead of the active list, so a loaded file
    ''' keeps its choices.
    ''' </summary>
    Private Sub SetRoundToPoint()
        For Each valueSet As RoundingNumbersValueSet In ValueSets
            valueSet.SetRoundToPoint(valueSet.RoundTo)
        Next
    End Sub

    ''' <summary>
    ''' Converts the enumeration into the string the value sets expect; any value other than Common
    ''' is sent as Unbiased.
    ''' </summary>
    Private Sub RoundValues()
        Dim rm As String = String.Empty
        If RoundingMethod = RoundingMethodEnumeration.Common Then
            rm = "Common"
        Else
            rm = "Unbiased"
        End If

        For Each valueSet As RoundingNumbersValueSet In ValueSets
            valueSet.RoundingMethod = rm
            valueSet.RoundValue()
        Next
    End Sub

#End Region

#Region " Exercises "

    ''' <summary>
    ''' Rebuilds Items from scratch, one exercise per value set, with ExerciseIndex equal to its
    ''' position; EditItem later uses that index to update the answer bank.
    ''' </summary>
    Public Sub CreateExercises()
        Items.Clear()
        Dim exercise As RoundingNumbersExercise

        For i As Integer = 0 To ValueSets.Count - 1
            exercise = New RoundingNumbersExercise(ValueSets(i))
            exercise.ExerciseIndex = i
            Items.Add(exercise)
        Next
    End Sub

    ''' <summary>
    ''' One currency alignment factor is computed for the whole set and given to every exercise;
    ''' dimensions are measured last, after fonts, numbering and answer-line widths are in place.
    ''' </summary>
    Public Sub RefreshStructure()
        Dim caf As Integer = AcquireCurrencyAlignmentFactor()
        Dim exercise As GeneralExercise

        For Each exercise In Items
            exercise.CurrencyAlignmentFactor = caf
            exercise.RefreshStructureFormat(Appearance.MyFont, Appearance.MyColor, Appearance.MyKeyColor)
            exercise.RefreshExerciseNumber(Numbering.MyFont, Numbering.MyColor)
        Next
        '-------------------------------------------------------
        'answer lines
        SetAnswerLines()
        '-------------------------------------------------------
        For Each exercise In Items
            exercise.CalculateDimensions()
        Next
    End Sub

    ''' <summary>
    ''' Makes two passes: the first finds the widest answer label among all exercises, and the
    ''' second gives every exercise that width so the answer lines match; with no items the width
    ''' stays 0.
    ''' </summary>
    Public Sub SetAnswerLines()
        Dim exercise As Exercise
        Dim showAnswerLine As Boolean = Me.AnswerLine
        Dim lineWidth As Integer

        For Each exercise In Me.Items
            Dim alw As Integer = exercise.AcquireAnswerLabelWidth
            If alw > lineWidth Then lineWidth = alw
        Next
        For Each exercise In Me.Items
            exercise.AnswerLineWidth = lineWidth
            exercise.SetAnswerLineVisibility(showAnswerLine)
        Next
    End Sub

#End Region

#Region " Shuffling "

    ''' <summary>
    ''' Both lists are reordered with the same scrambled index list, which keeps Items(i) paired
    ''' with ValueSets(i); this relies on the two lists having equal counts, as CreateExercises
    ''' ensures.
    ''' </summary>
    Public Overrides Sub Shuffle()
        Dim ndx As TCollection(Of Integer)
        Dim list As New TCollection(Of RoundingNumbersValueSet)
        Dim exercises As New ItemCollection

        ndx = Utilities.GetScrambledIntegers(ValueSets.Count)
        For i As Integer = 0 To ValueSets.Count - 1

            list.Add(CType(ValueSets(ndx(i)).Clone, RoundingNumbersValueSet))

            exercises.Add(CType(Items.Item(ndx(i)).Clone, Exercise))
        Next

        ' The scrambled copies are cloned again into the emptied lists, so the objects stored
        ' after a shuffle are not the ones held before it.
        ValueSets.Clear()
        Items.Clear()

        Dim valueSet As RoundingNumbersValueSet
        For Each valueSet In list
            ValueSets.Add(CType(valueSet.Clone, RoundingNumbersValueSet))
        Next

        Dim exercise As Exercise
        For Each exercise In exercises
            Items.Add(CType(exercise.Clone, Exercise))
            ' Point the copy back at its reordered value set, so an edit reaches what is saved.
            CType(Items(Items.Count - 1), RoundingNumbersExercise).ValueSet = ValueSets(Items.Count - 1)
        Next
    End Sub

#End Region

#Region " Xml "

    ''' <summary>
    ''' Writes the set's own element containing, in order, the General properties, the base class
    ''' content, the Round To selections and one child per value set; ReadElement finds these again
    ''' by element name.
    ''' </summary>
    Public Overrides Function WriteElement(ByVal writer As XmlTextWriter) As XmlTextWriter
        If writer Is Nothing Then Throw New ArgumentNullException("writer")

        writer.WriteStartElement(ElementName, "http://www.mathworksheets.example")
        writer = XmlUtilities.WriteProperties(writer, Me, "General")
        writer = MyBase.WriteElement(writer)
        '--------------------------------------------------
        writer = WriteRoundTosCollection(writer)
        '--------------------------------------------------
        writer.WriteStartElement("ValueSets", "http://www.mathworksheets.example")
        For Each valueSet As RoundingNumbersValueSet In ValueSets
            writer = valueSet.WriteXml(writer)
        Next
        writer.WriteEndElement()
        '--------------------------------------------------
        writer.WriteEndElement()
        Return writer
    End Function

    ''' <summary>
    ''' Saves settings only, without the generated value sets, so the options can be applied to
    ''' another set without carrying its numbers.
    ''' </summary>
    Public Overrides Function WriteOptions(ByVal writer As XmlTextWriter) As XmlTextWriter
        If writer Is Nothing Then Throw New ArgumentNullException("writer")

        writer = XmlUtilities.WriteProperties(writer, Me, "General")
        writer = MyBase.WriteOptions(writer)
        '--------------------------------------------------
        writer = WriteRoundTosCollection(writer)
        Return writer
    End Function

    ''' <summary>
    ''' Appends the value sets it reads without clearing ValueSets first; each child of the first
    ''' ValueSets element is one value set, and that child's own elements are passed to ReadXml.
    ''' </summary>
    Public Overrides Sub ReadElement(ByVal iterator As XPathNodeIterator)
        If iterator Is Nothing Then Exit Sub

        XmlUtilities.ReadProperties(iterator, Me, "General")
        MyBase.ReadElement(iterator)
        '--------------------------------------------------
        Dim iteratorRoundToSelections As XPathNodeIterator = iterator.Current.SelectDescendants("RoundToSelections", "http://www.mathworksheets.example", True)
        ReadRoundTosCollection(iteratorRoundToSelections)
        '--------------------------------------------------
        Dim ValueSet As RoundingNumbersValueSet

        '--------------------------------------------------
        Dim iteratorValueSets As XPathNodeIterator
        iteratorValueSets = iterator.Current.SelectDescendants("ValueSets", "http://www.mathworksheets.example", True)
        ' Moves to the first ValueSets element before taking its element children.
        iteratorValueSets.MoveNext()
        iteratorValueSets = iteratorValueSets.Current.SelectChildren(XPathNodeType.Element)

        If iteratorValueSets.Count > 0 Then
            Do While iteratorValueSets.MoveNext()
                ValueSet = New RoundingNumbersValueSet

                Dim subiterator As XPathNodeIterator = iteratorValueSets.Current.SelectChildren(XPathNodeType.Element)

                ValueSet.ReadXml(subiterator)
                ValueSets.Add(ValueSet)
            Loop
        End If
    End Sub

    ''' <summary>
    ''' Round To selections are restored before the General properties and the base options.
    ''' </summary>
    Public Overrides Sub ReadOptions(ByVal iterator As XPathNodeIterator)
        If iterator Is Nothing Then Exit Sub

        Dim iteratorRoundToSelections As XPathNodeIterator = iterator.Current.SelectDescendants("RoundToSelections", "http://www.mathworksheets.example", True)
        ReadRoundTosCollection(iteratorRoundToSelections)
        XmlUtilities.ReadProperties(iterator, Me, "General")
        MyBase.ReadOptions(iterator)
    End Sub

    'round tos
    Private Function WriteRoundTosCollection(ByVal writer As XmlTextWriter) As XmlTextWriter
        ' Only each entry's Active flag is written, as a "selected" attribute in list order;
        ' labels are not stored, so the reader maps the flags back by position.
        writer.WriteStartElement("RoundToSelections", "http://www.mathworksheets.example")
        For Each item As PatternItem In RoundToCollection
            writer.WriteStartElement("Selection")
            writer.WriteAttributeString("selected", item.Active)
            writer.WriteEndElement()
        Next
        writer.WriteEndElement()
        Return writer
    End Function

    ''' <summary>
    ''' Maps the n-th Selection element to the n-th RoundToCollection entry; extra elements are
    ''' ignored, and entries with no matching element keep their current Active value.
    ''' </summary>
    Private Sub ReadRoundTosCollection(ByVal iteratorRoundToSelections As XPathNodeIterator)
        If iteratorRoundToSelections Is Nothing Then Exit Sub

        Dim index As Integer
        iteratorRoundToSelections.MoveNext()
        iteratorRoundToSelections = iteratorRoundToSelections.Current.SelectChildren(XPathNodeType.Element)

        If iteratorRoundToSelections.Count > 0 Then
            'read elements
            Do While iteratorRoundToSelections.MoveNext()

                Dim subiterator As XPathNodeIterator = iteratorRoundToSelections.Current.SelectChildren(XPathNodeType.Element)
                ' Moves to the first attribute, which WriteRoundTosCollection writes as the
                ' "selected" flag; its text, True or False, converts back to Boolean.
                subiterator.Current.MoveToFirstAttribute()
                If index >= RoundToCollection.Count Then Exit Sub

                RoundToCollection(index).Active = CType(subiterator.Current.Value, Boolean)
                index += 1
            Loop
        End If
    End Sub

#End Region

#Region " Edit "

    ''' <summary>
    ''' Returns False when the item is not a rounding exercise or the edit is cancelled; on success,
    ''' the answer bank entry at the exercise's index gets the new formatted solution.
    ''' </summary>
    Public Overrides Function EditItem(ByVal item As Item) As Boolean
        If item Is Nothing OrElse item.ItemType <> ItemTypeEnumeration.Exercise Then Exit Function

        Dim exercise As RoundingNumbersExercise
        exercise = TryCast(item, RoundingNumbersExercise)

        If exercise IsNot Nothing Then
            If exercise.Edit Then
                Me.AnswerBank.ChangeAnswerBank(exercise.ExerciseIndex, exercise.AcquireFormattedSolution)
                Return True
            End If
        End If
    End Function

    Public Overrides Function EditElement1() As Boolean
        ' Checklist row i corresponds to RoundToCollection(i), and indeterminate rows leave their
        ' flag unchanged. On OK the whole set is regenerated with new numbers; on cancel nothing
        ' changes and the result is False.
        Using Form As New RoundToSelector(RoundToCollection)
        Dim result As DialogResult = Form.ShowDialog
        If result = Windows.Forms.DialogResult.OK Then
            For i As Integer = 0 To Form.checkList.Items.Count - 1
                If Form.checkList.GetItemCheckState(i) = CheckState.Checked Then
                    RoundToCollection(i).Active = True
                ElseIf Form.checkList.GetItemCheckState(i) = CheckState.Unchecked Then
                    RoundToCollection(i).Active = False
                End If
            Next

            ExerciseSetGenerate()
            Return True
        End If
        End Using
    End Function

#End Region

#Region " Clone "

    Public Overrides Function Clone() As Object
        ' MemberwiseClone would leave the copy sharing the value-set list and the PatternItem
        ' objects with the original, so both are replaced: the value sets by a clone, and Round To
        ' by a fresh default list with each Active flag copied across by index.
        Dim copy As RoundingNumbers = CType(MyBase.MemberwiseClone, RoundingNumbers)
        copy._valueSets = CType(Me.ValueSets.Clone, TCollection(Of RoundingNumbersValueSet))
        copy._roundToCollection = New TCollection(Of PatternItem)
        copy.LoadRoundToCollection()
        For i As Integer = 0 To Me.RoundToCollection.Count - 1
            copy._roundToCollection(i).Active = Me.RoundToCollection(i).Active
        Next
        copy = CType(MyBase.Clone(copy), RoundingNumbers)
        Return copy
    End Function

#End Region

End Class
