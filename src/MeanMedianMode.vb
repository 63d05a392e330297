' Generates and manages a worksheet set of mean, median, mode and range exercises. The settings
' shown in the property grid drive GenerateNewData, which fills ValueSets with random number sets.
' CreateExercises then wraps each set in a MeanMedianModeExercise in Items, CreateStructure builds
' each exercise's table and RefreshStructure applies fonts, answer lines and sizes. ValueSets and
' Items stay index-aligned, and Shuffle keeps them so by reordering both with one permutation.
' Settings and value sets are saved to and restored from XML, so a reopened document rebuilds its
' exercises from stored numbers rather than new random ones.
Imports System.ComponentModel
Imports System.Xml
Imports System.Xml.XPath
Imports ZallaLor.MathResourceStudio5.MyCollections
Imports ZallaLor.MathResourceStudio5.MyMath
Imports ZallaLor.MathResourceStudio5.Enumerations
Imports ZallaLor.MathResourceStudio5.Properties.Editors
Imports ZallaLor.MathResourceStudio5.Properties.TypeConverters
Imports ZallaLor.MathResourceStudio5.DocData
Imports ZallaLor.MathResourceStudio5.Items
Imports VisualHint.SmartPropertyGrid

Public Class MeanMedianMode
    Inherits ExerciseSet

#Region " Writable Properties "

    ''' <summary>
    ''' Holds one generated number set per exercise. After CreateExercises, entry i belongs to
    ''' Items(i), and WriteElement and ReadElement save and restore the whole list under the
    ''' ValueSets element.
    ''' </summary>
    Private _valueSets As New ZallaLor.MathResourceStudio5.MyCollections.TCollection(Of MeanMedianModeValueSet)
    Public ReadOnly Property ValueSets() As ZallaLor.MathResourceStudio5.MyCollections.TCollection(Of MeanMedianModeValueSet)
        Get
            Return _valueSets
        End Get
    End Property

    ''' <summary>
    ''' Tested as bit flags in GetSelectedOperationArray, so several operations can be combined. The
    ''' grid shows it with checkboxes to allow that.
    ''' </summary>
    Private _operationType As MeanMedianModeEnumerations = MeanMedianModeEnumerations.Mean
    <Browsable(True) _
   , PropertyValueDisplayedAs({"Mean", "Median", "Mode", "Range"}) _
   > _
    Public Property OperationType() As MeanMedianModeEnumerations
        Get
            Return _operationType
        End Get
        Set(ByVal value As MeanMedianModeEnumerations)
            _operationType = value
        End Set
    End Property

    ''' <summary>
    ''' Holds one or more set sizes separated by "|". AcquireNumbers picks one entry at random for
    ''' each exercise, so "5|7" gives a mix of sets with 5 and with 7 values.
    ''' </summary>
    Private _numbers As String = 6
    <Browsable(True) _
    , Editor(GetType(EditorNumbers), GetType(System.Drawing.Design.UITypeEditor)) _
    , TypeConverter(GetType(ConverterGeneric)) _
    > _
    Public Property Numbers() As String
        Get
            Return _numbers
        End Get
        Set(ByVal value As String)
            _numbers = value
        End Set
    End Property

    ''' <summary>
    ''' The grid validator keeps this between 1 and 99, which matches the range shown in its comment
    ''' in GetProperties. GenerateNewData uses it as the upper bound for drawn values.
    ''' </summary>
    Private _rangeHigh As Integer = 99
    <Browsable(True) _
    , PropertyValidator(GetType(PropertyValidatorMinMax), 1, 99) _
    > _
Public Property RangeHigh() As Integer
        Get
            Return _rangeHigh
        End Get
        Set(ByVal value As Integer)
            _rangeHigh = value
        End Set
    End Property

    ''' <summary>
    ''' Same 1 to 99 limits as RangeHigh. GenerateNewData passes it through CheckMinValue against
    ''' RangeHigh before using it as the lower bound.
    ''' </summary>
    Private _rangeLow As Integer = 1
    <Browsable(True) _
    , PropertyValidator(GetType(PropertyValidatorMinMax), 1, 99) _
    > _
Public Property RangeLow() As Integer
        Get
            Return _rangeLow
        End Get
        Set(ByVal value As Integer)
            _rangeLow = value
        End Set
    End Property

    ''' <summary>
    ''' Passed unchanged to GetDistributedRandomInteger, together with the digit ranges built from
    ''' the low and high bounds.
    ''' </summary>
    Private _distribution As ZallaLor.MathResourceStudio5.Enumerations.DistributionEnumeration = DistributionEnumeration.Balanced
    <Browsable(True) _
    , PropertyValueDisplayedAs({"Normal", "Balanced"}) _
    > _
    Public Property Distribution() As ZallaLor.MathResourceStudio5.Enumerations.DistributionEnumeration
        Get
            Return _distribution
        End Get
        Set(ByVal value As ZallaLor.MathResourceStudio5.Enumerations.DistributionEnumeration)
            _distribution = value
        End Set
    End Property

    ''' <summary>
    ''' Text handed to AcquireDecimalMultipliers, which turns it into the table of multipliers that
    ''' give generated values their decimal places.
    ''' </summary>
    Private _decimals As String = 0
    <Browsable(True) _
    , Editor(GetType(EditorDecimalPlaces), GetType(System.Drawing.Design.UITypeEditor)) _
    , TypeConverter(GetType(ConverterGeneric)) _
> _
    Public Property Decimals() As String
        Get
            Return _decimals
        End Get
        Set(ByVal value As String)
            _decimals = value
        End Set
    End Property

#End Region

#Region " Init/Setup "

    ''' <summary>
    ''' ElementName also becomes the XML element name written by WriteElement.
    ''' </summary>
    Sub New()
        ElementName = "MeanMedianMode"
        Name = "Mean Median Mode Range"
        Instructions.Text = "Solve."
    End Sub

    Public Overrides Sub GetProperties(ByVal propGrid As VisualHint.SmartPropertyGrid.PropertyGrid)

        '#####################################################################################################################################

        If propGrid Is Nothing Then
            Throw New ArgumentNullException("propGrid")
        End If

        Dim e As VisualHint.SmartPropertyGrid.PropertyEnumerator = Nothing
        Dim pe As VisualHint.SmartPropertyGrid.PropertyEnumerator = Nothing

        ' The base class adds its shared properties first and returns the category that every
        ' property below is appended under. GetFinalProperties closes the grid at the end.
        e = GetInitialProperties(propGrid)

        pe = propGrid.AppendProperty(e, 2, "Answer Lines", Me, "AnswerLine", "")
        pe.Property.Feel = propGrid.GetRegisteredFeel("checkbox")
        pe.Property.Value.Look = New PropertyCheckboxLook
        ' Answer lines are tagged DocumentRefresh, while every other setting here is tagged
        ' ExerciseSetGenerate. SetAnswerLines only changes width and visibility, so it needs no
        ' new numbers.
        pe.Property.Tag = PropertyTagEnumeration.DocumentRefresh
        pe.Property.Comment = "Determines whether an answer line is provided for each exercise."

        pe = propGrid.AppendProperty(e, 2, "Operation", Me, "OperationType", "")
        pe.Property.Feel = propGrid.GetRegisteredFeel("checkbox")
        pe.Property.Value.Look = New PropertyCheckboxLook
        ' Makes the row as tall as the number of displayed choices, so each checkbox gets its own
        ' line. Distribution does the same with its radio buttons.
        pe.Property.HeightMultiplier = pe.Property.Value.GetDisplayedValues.Length
        pe.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate
        pe.Property.Comment = "Sets the activity types. NOTE: If no activity types are selected, the activity will default to the Mean activity type."

        pe = propGrid.AppendProperty(e, 1, "Numbers", Me, "Numbers", "")
        pe.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate
        pe.Property.Comment = "Sets the number of values in each set of numbers."

        ' Builds the "1 to 99" range text in the current culture. It must match the
        ' PropertyValidator limits on RangeHigh and RangeLow.
        Dim s1 As String = 1.ToString("N0", System.Globalization.CultureInfo.CurrentCulture) & " to " & 99.ToString("N0", System.Globalization.CultureInfo.CurrentCulture)

        pe = propGrid.AppendProperty(e, 1, "Range High", Me, "RangeHigh", "")
        pe.Property.Comment = "Sets the high end of the value range. Valid values: " & s1
        pe.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate

        pe = propGrid.AppendProperty(e, 1, "Range Low", Me, "RangeLow", "")
        pe.Property.Comment = "Sets the low end of the value range. Valid values: " & s1
        pe.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate

        pe = propGrid.AppendProperty(e, 3, "Distribution", Me, "Distribution", "")
        pe.Property.Feel = propGrid.GetRegisteredFeel("radiobutton")
        pe.Property.Value.Look = New PropertyRadioButtonLook
        pe.Property.HeightMultiplier = pe.Property.Value.GetDisplayedValues.Length
        pe.Property.Comment = "Determines whether numbers have a normal or balanced distribution of values across the selected range."
        pe.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate

        pe = propGrid.AppendProperty(e, 8001, "Decimals", Me, "Decimals", "")
        pe.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate
        pe.Property.Comment = "Sets the number of decimal places in the numbers."

        GetFinalProperties(propGrid)

        '#####################################################################################################################################

    End Sub

    ''' <summary>
    ''' Order matters: new value sets must exist before exercises can wrap them, and the exercises
    ''' must exist before their tables are built.
    ''' </summary>
    Public Overrides Sub ExerciseSetGenerate()

        '#####################################################################################################################################

        GenerateNewData()
        CreateExercises()
        CreateStructure()

        MyBase.ExerciseSetGenerate()

        '#####################################################################################################################################

    End Sub

    ''' <summary>
    ''' Does not call GenerateNewData, because ReadElement has already loaded ValueSets from the
    ''' file. Exercises and tables are rebuilt from those stored numbers and then formatted.
    ''' </summary>
    Public Overrides Sub SetupAfterOpen(ByVal width As Integer)

        '#####################################################################################################################################

        CreateExercises()
        CreateStructure()
        RefreshStructure()

        MyBase.SetupAfterOpen(width)

        '#####################################################################################################################################

    End Sub

    ''' <summary>
    ''' Runs the base refresh first, then reapplies fonts, answer lines and sizes to every exercise.
    ''' </summary>
    Public Overrides Sub Refresh()

        '#####################################################################################################################################

        MyBase.Refresh()

        RefreshStructure()

        '#####################################################################################################################################

    End Sub

    Public Overrides Sub ExerciseSetUpdate()

        '#####################################################################################################################################

        MyBase.ExerciseSetUpdate()

        '#####################################################################################################################################

    End Sub

#End Region

#Region " Implementation "

    ''' <summary>
    ''' Builds one value set per exercise. Each set's size comes from AcquireNumbers. Each value is
    ''' a distributed random integer between the bounds, scaled by a multiplier picked at random
    ''' from the decimal-multiplier table. A set that repeats an earlier set is redrawn.
    ''' </summary>
    Public Overrides Sub GenerateNewData()

        '#####################################################################################################################################

        Dim low As Integer = RangeLow
        Dim high As Integer = RangeHigh

        Dim decimalMultipliers() As Decimal = ZallaLor.MathResourceStudio5.MyMath.Utilities.AcquireDecimalMultipliers(Decimals, 100)
        Dim decimalMultiplier As Decimal
        Dim numberOfDecimals As Integer

        Dim selectedOperations As ArrayList = GetSelectedOperationArray() 'mean, median, mode, range
        Dim numberOfValues() As Integer = AcquireNumbers(Numbers)

        low = MyMath.Utilities.CheckMinValue(low, high)
        Dim digitRanges As TCollection(Of DigitRange) = MyMath.Utilities.SetRanges(low, high)
        Dim decValue As Decimal

        Dim decimalValues As New TCollection(Of Decimal)
        Dim temporaryValueSet As MeanMedianModeValueSet
        Dim foundDuplicate As Boolean

        ' Regeneration starts from nothing, so old sets and the old duplicate tally are discarded.
        ValueSets.Clear()
        DuplicateCount = 0

        For setIndex As Integer = 0 To NumberOfExercises - 1

            Dim count As Integer = 0

            ' count runs from 0 to 1000, which allows up to 1001 attempts per set. The loop exits
            ' early with Exit While as soon as a non-duplicate set is stored.
            While count <= 1000

                decimalValues.Clear()

                For value As Integer = 0 To numberOfValues(setIndex) - 1

                    decValue = MyMath.Utilities.GetDistributedRandomInteger(low, high, Distribution, digitRanges)
                    decimalMultiplier = decimalMultipliers(MyMath.Utilities.GetRandomCounter100)
                    numberOfDecimals = MyMath.Utilities.GetNumberOfDecimalPlaces(decimalMultiplier)
                    decValue *= decimalMultiplier
                    decimalValues.Add(decValue)

                Next

                ' Compares the new candidate with every set already stored for earlier exercises.
                ' For the first exercise this loop does not run, so the candidate is accepted.
                For existingExercise As Integer = 0 To setIndex - 1
                    If ValueSets(existingExercise).IsEqual(decimalValues) Then
                        foundDuplicate = True
                        Exit For
                    Else
                        foundDuplicate = False
                    End If
                Next

                If Not foundDuplicate Then
                    temporaryValueSet = New MeanMedianModeValueSet
                    temporaryValueSet.LoadValues(decimalValues, selectedOperations)
                    ValueSets.Add(temporaryValueSet)
                    Exit While

                Else

                    ' On the final attempt a duplicate is kept anyway, so every exercise still
                    ' gets a set, and the repeat is counted in DuplicateCount.
                    If count = 1000 Then

                        temporaryValueSet = New MeanMedianModeValueSet
                        temporaryValueSet.LoadValues(decimalValues, selectedOperations)
                        ValueSets.Add(temporaryValueSet)

                        DuplicateCount += 1

                    End If

                End If

                count += 1

            End While

        Next

        ' Flags the set so that the presence of repeated sets can be reported.
        If DuplicateCount > 0 Then
            ShowDuplicates = True
        End If

        '#####################################################################################################################################

    End Sub

    ''' <summary>
    ''' Splits the "|" list and gives each exercise one entry chosen at random. For example, with
    ''' "4|6" and three exercises the result could be {6, 4, 6}. The returned array has exactly
    ''' NumberOfExercises elements, which GenerateNewData indexes by set.
    ''' </summary>
    Private Function AcquireNumbers(ByVal range As String) As Integer()

        Dim i As Integer
        Dim count As Integer
        Dim randomIndex As Integer
        Dim delimiter As Char = "|"
        Dim values As String() = range.Split(delimiter)

        count = values.Length
        Dim valueCounts(NumberOfExercises - 1) As Integer

        For i = 0 To valueCounts.Length - 1
            randomIndex = MyRandom.Next(0, count)
            valueCounts(i) = values(randomIndex)
        Next

        Return valueCounts

    End Function

    ''' <summary>
    ''' Converts the flag value into operation codes 1 to 4, always in the order mean, median, mode,
    ''' range. For example, Mean combined with Mode gives [1, 3].
    ''' </summary>
    Private Function GetSelectedOperationArray() As ArrayList

        Dim ar As New ArrayList

        If (OperationType And MeanMedianModeEnumerations.Mean) = MeanMedianModeEnumerations.Mean Then
            ar.Add(1)
        End If

        If (OperationType And MeanMedianModeEnumerations.Median) = MeanMedianModeEnumerations.Median Then
            ar.Add(2)
        End If

        If (OperationType And MeanMedianModeEnumerations.Mode) = MeanMedianModeEnumerations.Mode Then
            ar.Add(3)
        End If

        If (OperationType And MeanMedianModeEnumerations.Range) = MeanMedianModeEnumerations.Range Then
            ar.Add(4)
        End If

        ' With no flag set, the list falls back to Mean alone, as the Operation property's comment
        ' states.
        If ar.Count = 0 Then
            ar.Add(1)
        End If

        Return ar

    End Function

    ''' <summary>
    ''' Rebuilds Items from ValueSets, one exercise per set. ExerciseIndex records each exercise's
    ''' position, which EditItem uses to address the answer bank.
    ''' </summary>
    Public Sub CreateExercises()

        '#####################################################################################################################################

        Items.Clear()

        For setIndex As Integer = 0 To ValueSets.Count - 1
            Dim ex As New MeanMedianModeExercise(ValueSets(setIndex))
            ex.ExerciseIndex = setIndex
            Items.Add(ex)
        Next

        '#####################################################################################################################################

    End Sub

    Sub CreateStructure()

        '#####################################################################################################################################

        'creates the base structure for each exercise
        For Each ex As ZallaLor.MathResourceStudio5.Items.Exercise In Items
            ex.CreateStructure()
        Next

        '#####################################################################################################################################

    End Sub

    ''' <summary>
    ''' Formatting runs first and answer lines second. CalculateDimensions runs last, because it
    ''' reads the table size that those steps may change.
    ''' </summary>
    Sub RefreshStructure()

        '#####################################################################################################################################

        'update quantities that may be changed in the property grid
        For Each ex As MeanMedianModeExercise In Items
            ex.RefreshStructureFormat(Appearance.MyFont, Appearance.MyColor, Appearance.MyKeyColor)
            ex.RefreshExerciseNumber(Numbering.MyFont, Numbering.MyColor)
        Next

        'sets the answer line for each exercise
        SetAnswerLines()

        'Call this to determine the height and width of the exercise contents
        For Each ex As MeanMedianModeExercise In Items
            ex.CalculateDimensions()
        Next

        '#####################################################################################################################################

    End Sub

    ''' <summary>
    ''' Gives every exercise the largest answer label width found. For example, widths of 30, 45 and
    ''' 20 all become 45. MeanMedianModeExercise reports 0, so the shared width stays 0 for these
    ''' exercises.
    ''' </summary>
    Public Sub SetAnswerLines()

        '#####################################################################################################################################

        'determine the max width for the answer line of each column
        Dim tempWidth As Integer
        Dim maxWidth As Integer
        Dim tempValueSet As MeanMedianModeExercise

        For Each tempValueSet In Me.Items
            tempWidth = tempValueSet.AcquireAnswerLabelWidth
            If tempWidth > maxWidth Then maxWidth = tempWidth
        Next

        'set the answer line width so that all items in a column share the same width
        Dim ansLine As Boolean = AnswerLine
        For Each ex As MeanMedianModeExercise In Me.Items
            ex.AnswerLineWidth = maxWidth
            ex.SetAnswerLineVisibility(ansLine)
        Next

        '#####################################################################################################################################

    End Sub

    ''' <summary>
    ''' Applies one random permutation to both lists, so each value set stays paired with its
    ''' exercise. Copies are collected in temporary lists first, so that clearing the live lists
    ''' does not lose the entries.
    ''' </summary>
    Public Overrides Sub Shuffle()

        Dim scrambled As MyCollections.TCollection(Of Integer)
        Dim tempValueSets As New MyCollections.TCollection(Of MeanMedianModeValueSet)
        Dim tempItems As New ZallaLor.MathResourceStudio5.Items.ItemCollection

        scrambled = MyMath.Utilities.GetScrambledIntegers(ValueSets.Count)

        ' The same scrambled index selects from both ValueSets and Items. This keeps entry i of
        ' each list describing the same exercise.
        For i As Integer = 0 To ValueSets.Count - 1
            tempValueSets.Add(ValueSets(scrambled(i)).Clone)
            tempItems.Add(Items(scrambled(i)).Clone)
        Next

        ValueSets.Clear()
        Items.Clear()

        For Each vs As MeanMedianModeValueSet In tempValueSets
            ValueSets.Add(vs.Clone)
        Next

        For Each ex As ZallaLor.MathResourceStudio5.Items.Exercise In tempItems
            Items.Add(ex.Clone)
        Next

    End Sub

#End Region

#Region " Read / Write "

    ''' <summary>
    ''' Writes this set's element with its General properties, then the base content, then a nested
    ''' ValueSets element with one child per set. ReadElement expects this same layout.
    ''' </summary>
    Public Overrides Function WriteElement(ByVal writer As XmlTextWriter) As XmlTextWriter

        '#####################################################################################################################################

        If writer Is Nothing Then
            Throw New ArgumentNullException("writer")
        End If

        writer.WriteStartElement(ElementName, "http://www.zallalor.com")
        writer = XmlUtilities.WriteProperties(writer, Me, "General")
        writer = MyBase.WriteElement(writer)

        writer.WriteStartElement("ValueSets", "http://www.zallalor.com")

        For Each valueSet As MeanMedianModeValueSet In ValueSets
            writer = valueSet.WriteXml(writer)
        Next

        writer.WriteEndElement() 'valuesets
        writer.WriteEndElement()

        Return writer

        '#####################################################################################################################################

    End Function

    ''' <summary>
    ''' Writes only the settings and no value sets, so saved options can configure a set without
    ''' carrying its numbers.
    ''' </summary>
    Public Overrides Function WriteOptions(ByVal writer As XmlTextWriter) As XmlTextWriter

        '#####################################################################################################################################

        If writer Is Nothing Then
            Throw New ArgumentNullException("writer")
        End If

        writer = XmlUtilities.WriteProperties(writer, Me, "General")
        writer = MyBase.WriteOptions(writer)
        Return writer

        '#####################################################################################################################################

    End Function

    ''' <summary>
    ''' Restores the settings, then the base content, then one MeanMedianModeValueSet for each child
    ''' element of the first ValueSets descendant. Each set reads its own child elements.
    ''' </summary>
    Public Overrides Sub ReadElement(ByVal iterator As System.Xml.XPath.XPathNodeIterator)

        '#####################################################################################################################################

        If Not iterator Is Nothing Then

            XmlUtilities.ReadProperties(iterator, Me, "General")
            MyBase.ReadElement(iterator)

            Dim localIterator As System.Xml.XPath.XPathNodeIterator

            localIterator = iterator.Current.SelectDescendants("ValueSets", "http://www.zallalor.com", True)
            localIterator.MoveNext()
            localIterator = localIterator.Current.SelectChildren(XPathNodeType.Element)

            If localIterator.Count > 0 Then

                Dim temporaryValueSet As MeanMedianModeValueSet
                Dim childIterator As System.Xml.XPath.XPathNodeIterator

                Do While localIterator.MoveNext
                    temporaryValueSet = New MeanMedianModeValueSet
                    childIterator = localIterator.Current.SelectChildren(XPathNodeType.Element)
                    temporaryValueSet.ReadXml(childIterator)
                    ValueSets.Add(temporaryValueSet)
                Loop

            End If

        End If

        '#####################################################################################################################################

    End Sub

    ''' <summary>
    ''' Restores the settings only. This mirrors WriteOptions.
    ''' </summary>
    Public Overrides Sub ReadOptions(ByVal iterator As System.Xml.XPath.XPathNodeIterator)

        '#####################################################################################################################################

        If Not iterator Is Nothing Then
            XmlUtilities.ReadProperties(iterator, Me, "General")
            MyBase.ReadOptions(iterator)
        End If

        '#####################################################################################################################################

    End Sub

#End Region

    ''' <summary>
    ''' Updates the answer bank only when an exercise of this type reports a successful edit.
    ''' MeanMedianModeExercise.Edit always returns False, so this currently returns False.
    ''' </summary>
    Public Overrides Function EditItem(ByVal item As ZallaLor.MathResourceStudio5.Items.Item) As Boolean

        '#####################################################################################################################################

        If Not item Is Nothing Then

            If item.ItemType = ItemTypeEnumeration.Exercise Then

                Dim ex As MeanMedianModeExercise = TryCast(item, MeanMedianModeExercise)

                If Not ex Is Nothing Then

                    If ex.Edit Then

                        AnswerBank.ChangeAnswerBank(ex.ExerciseIndex, ex.AcquireFormattedSolution)

                        Return True

                    End If

                End If

            End If

        End If

        Return False

        '#####################################################################################################################################

    End Function

#Region " Clone "

    ''' <summary>
    ''' MemberwiseClone would leave the copy sharing this set's ValueSets collection, so the
    ''' collection is cloned before the base Clone overload completes the copy.
    ''' </summary>
    Public Overrides Function Clone() As Object

        '#####################################################################################################################################

        Dim copy As MeanMedianMode = Me.MemberwiseClone

        copy._valueSets = ValueSets.Clone

        copy = Me.Clone(copy)

        Return copy

        '#####################################################################################################################################

    End Function

#End Region

End Class
