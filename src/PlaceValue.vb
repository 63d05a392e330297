' Builds a place-value exercise set. Random numbers become PlaceValueValueSet objects; each is
' split into digits, given a selected digit and a place value, then wrapped in a
' PlaceValueExercise item. ExerciseSetGenerate runs this chain from new data, and
' ExerciseSetUpdate reruns it on existing values. SetupAfterOpen rebuilds items from loaded values
' without choosing digits again. ValueSets and Items stay parallel by position through
' CreateExercises and Shuffle. Settings go to a property grid; WriteElement/ReadElement save and
' load settings, round-to flags and value sets, while WriteOptions/ReadOptions handle settings
' alone.
Imports System.Xml
Imports System.ComponentModel
Imports System.Drawing.Design
Imports System.Globalization
Imports System.Xml.XPath
Imports ZallaLor.MathResourceStudio5.DocData
Imports ZallaLor.MathResourceStudio5.DocData.ExerciseSet
Imports ZallaLor.MathResourceStudio5.Items
Imports ZallaLor.MathResourceStudio5.MyCollections
Imports ZallaLor.MathResourceStudio5.MyMath
Imports ZallaLor.MathResourceStudio5.Enumerations
Imports ZallaLor.MathResourceStudio5.Properties.Editors
Imports ZallaLor.MathResourceStudio5.Properties.TypeConverters

Public Class PlaceValue : Inherits ExerciseSet

#Region "Structural Declarations"

    Private _textAlignment As AlignmentEnumeration = AlignmentEnumeration.Left
    ''' <summary>
    ''' Holds one value set per exercise; CreateExercises wraps entry i as Items(i), and Shuffle
    ''' keeps the two lists paired by position.
    ''' </summary>
    Private _valueSets As New TCollection(Of PlaceValueValueSet)
    ''' <summary>
    ''' ReadRoundTosCollection only updates the Active flags of entries already in this collection
    ''' and never adds any.
    ''' </summary>
    Private _roundToCollection As New TCollection(Of PatternItem)

#End Region 'Structural Declarations

#Region "End User Accessible Properties"

#Region "General Properties"

    <Browsable(True)> _
    Public Property TextAlignment() As AlignmentEnumeration
        Get
            Return _textAlignment
        End Get
        Set(ByVal value As AlignmentEnumeration)
            _textAlignment = value
        End Set
    End Property

#End Region 'General Properties

    Public ReadOnly Property ValueSets() As TCollection(Of PlaceValueValueSet)
        Get
            Return _valueSets
        End Get
    End Property

    Public ReadOnly Property RoundToCollection() As TCollection(Of PatternItem)
        Get
            Return _roundToCollection
        End Get
    End Property

#Region "ExerciseSet Properties"

    Private _rangeHigh As Long = 9999
    ''' <summary>
    ''' GetProperties repeats these bounds, and those on RangeLow, as display text, so a change here
    ''' needs a matching change there.
    ''' </summary>
    <VisualHint.SmartPropertyGrid.PropertyValidator(GetType(VisualHint.SmartPropertyGrid.PropertyValidatorMinMax), 0L, 9999999999999L), Browsable(True)> _
    Public Property RangeHigh() As Long
        Get
            Return _rangeHigh
        End Get
        Set(ByVal value As Long)
            _rangeHigh = value
        End Set
    End Property

    Private _rangeLow As Long = 1
    <VisualHint.SmartPropertyGrid.PropertyValidator(GetType(VisualHint.SmartPropertyGrid.PropertyValidatorMinMax), 0L, 9999999999999L), Browsable(True)> _
    Public Property RangeLow() As Long
        Get
            Return _rangeLow
        End Get
        Set(ByVal value As Long)
            _rangeLow = value
        End Set
    End Property

    Private _distribution As DistributionEnumeration = DistributionEnumeration.Balanced
    <VisualHint.SmartPropertyGrid.PropertyValueDisplayedAs(New String() {"Normal", "Balanced"}), Browsable(True)> _
    Public Property Distribution() As DistributionEnumeration
        Get
            Return _distribution
        End Get
        Set(ByVal value As DistributionEnumeration)
            _distribution = value
        End Set
    End Property

    ''' <summary>
    ''' Kept as text and turned into decimal multipliers by GenerateNewData; the integer initializer
    ''' 0 is converted to the string "0".
    ''' </summary>
    Private _decimals As String = 0
    <Editor(GetType(EditorDecimals), GetType(UITypeEditor)), TypeConverter(GetType(ConverterGeneric)), Browsable(True)> _
    Public Property Decimals() As String
        Get
            Return _decimals
        End Get
        Set(ByVal value As String)
            _decimals = value
        End Set
    End Property

#End Region 'ExerciseSet Properties

#End Region 'End User Accessible Properties

#Region "Property Grid Implementation"

    ''' <summary>
    ''' Builds the grid in a fixed order: the base class's initial section, then the answer-line,
    ''' range, distribution and decimals rows, then the base class's final sections. The rows tagged
    ''' ExerciseSetGenerate are exactly the settings GenerateNewData reads. AnswerLine, tagged
    ''' DocumentRefresh, is read by SetAnswerLines.
    ''' </summary>
    Public Overrides Sub GetProperties(ByVal propGrid As VisualHint.SmartPropertyGrid.PropertyGrid)
        If propGrid Is Nothing Then
            Throw New ArgumentNullException("propGrid")
        End If

        Dim publicProperty As VisualHint.SmartPropertyGrid.PropertyEnumerator = Nothing
        Dim createdPublicProperty As VisualHint.SmartPropertyGrid.PropertyEnumerator = Nothing
        ' General Section
        publicProperty = GetInitialProperties(propGrid)
        ' Answer Lines
        createdPublicProperty = propGrid.AppendProperty(publicProperty, 2, "Answer Lines", Me, "AnswerLine", "")
        createdPublicProperty.Property.Feel = propGrid.GetRegisteredFeel("checkbox")
        createdPublicProperty.Property.Value.Look = New VisualHint.SmartPropertyGrid.PropertyCheckboxLook()
        createdPublicProperty.Property.Tag = PropertyTagEnumeration.DocumentRefresh
        createdPublicProperty.Property.Comment = "Determines whether an answer line is provided for each exercise."

        ' Formatted with the user's culture, for example 0 to 9,999,999,999,999 in en-US, to match
        ' the validator limits on RangeHigh and RangeLow.
        Dim rangeString As String = "Valid values: " & (0).ToString("N0", CultureInfo.CurrentCulture) & " to " & (9999999999999L).ToString("N0", CultureInfo.CurrentCulture)
        createdPublicProperty = propGrid.AppendProperty(publicProperty, 1, "Range High", Me, "RangeHigh", "")
        createdPublicProperty.Property.Comment = "Sets the high end of the value range. " & rangeString
        createdPublicProperty.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate
        createdPublicProperty = propGrid.AppendProperty(publicProperty, 1, "Range Low", Me, "RangeLow", "")
        createdPublicProperty.Property.Comment = "Sets the low end of the value range. " & rangeString
        createdPublicProperty.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate
        ' Distribution
        createdPublicProperty = propGrid.AppendProperty(publicProperty, 3, "Distribution", Me, "Distribution", "")
        createdPublicProperty.Property.Feel = propGrid.GetRegisteredFeel("radiobutton")
        createdPublicProperty.Property.Value.Look = New VisualHint.SmartPropertyGrid.PropertyRadioButtonLook()
        ' The row height follows the number of displayed choices, two for the Normal and Balanced
        ' labels, so each radio button gets its own line.
        createdPublicProperty.Property.HeightMultiplier = createdPublicProperty.Property.Value.GetDisplayedValues().Length
        createdPublicProperty.Property.Comment = "Determines whether numbers have a normal or balanced distribution of values across the selected range."
        createdPublicProperty.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate
        ' Decimals
        createdPublicProperty = propGrid.AppendProperty(publicProperty, 8001, "Decimals", Me, "Decimals", "")
        createdPublicProperty.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate
        createdPublicProperty.Property.Comment = "Sets the number of decimal places in each number."
        ' Final Categories
        GetFinalProperties(propGrid)
    End Sub

#End Region 'Property Grid Implementation

#Region "Constructors"

    Public Sub New()
        MyBase.New()
        ' WriteElement uses ElementName as the outer XML element.
        ElementName = "PlaceValue"
        Name = "Place Value"
        Instructions.Text = "Determine the place value of the underlined digit."
        ' Enables the answer bank that EditItem updates after an exercise is edited.
        HasAnswerBank = True
    End Sub

#End Region 'Constructors

#Region "ExerciseSet Inherited Methods and Functions"

    ''' <summary>
    ''' Each step reads what the previous one set: fresh values, then digits, selected digit, place
    ''' value, exercise items and their structure.
    ''' </summary>
    Public Overrides Sub ExerciseSetGenerate()
        GenerateNewData()
        ValueToDigits()
        GetSelectedDigitIndex()
        SetPlaceValue()
        CreateExercises()
        CreateStructure()
        MyBase.ExerciseSetGenerate()
    End Sub

    ''' <summary>
    ''' Runs the same chain as ExerciseSetGenerate on the current ValueSets, so the numbers stay
    ''' while the selected digit and everything after it are redone.
    ''' </summary>
    Public Overrides Sub ExerciseSetUpdate()
        ValueToDigits()
        GetSelectedDigitIndex()
        SetPlaceValue()
        CreateExercises()
        CreateStructure()
        MyBase.ExerciseSetUpdate()
    End Sub

    ''' <summary>
    ''' Builds items for value sets just read from XML without calling GetSelectedDigitIndex, so the
    ''' loaded selections are kept. RefreshStructure applies formatting and answer lines before the
    ''' base class receives the width.
    ''' </summary>
    Public Overrides Sub SetupAfterOpen(ByVal width As Integer)
        ValueToDigits()
        SetPlaceValue()
        CreateExercises()
        CreateStructure()
        RefreshStructure()
        MyBase.SetupAfterOpen(width)
    End Sub

    Public Sub CreateStructure()
        For Each example As Exercise In Items
            example.CreateStructure()
        Next 'example
    End Sub

    Public Overrides Sub Refresh()
        MyBase.Refresh()
        RefreshStructure()
    End Sub

#End Region 'ExerciseSet Inherited Methods and Functions

#Region "Generate Data"

    ''' <summary>
    ''' Draws one value per exercise and retries when it equals an earlier value. If all 1001 draws
    ''' (c from 0 to 1000) collide, the last draw is kept and counted in DuplicateCount, so
    ''' ValueSets always ends with NumberOfExercises entries. Example: if only three distinct values
    ''' can come out and five exercises are requested, exercises four and five each take a
    ''' duplicate, and DuplicateCount ends at 2.
    ''' </summary>
    Public Overrides Sub GenerateNewData()
        Dim rangeLowX As Long = RangeLow
        Dim rangeHighX As Long = RangeHigh
        rangeLowX = Utilities.CheckMinValue(rangeLowX, rangeHighX)
        Dim ranges As TCollection(Of DigitRange) = Utilities.SetRanges(rangeLowX, rangeHighX)
        Dim decimalMultiplier As Decimal() = Utilities.AcquireDecimalMultipliers(Me.Decimals, 100)
        ValueSets.Clear()
        DuplicateCount = 0
        Dim duplicates As Boolean
        Dim c As Integer
        Dim valueNew As Decimal
        For i As Integer = 0 To NumberOfExercises - 1 Step 1
            c = 0
            While c <= 1000
                valueNew = Utilities.GetRandomLong(rangeLowX, rangeHighX, Distribution, ranges)
                ' Scales the whole-number draw by one of the multipliers built from Decimals,
                ' chosen through Utilities.GetRandomCounter100.
                valueNew = valueNew * decimalMultiplier(Utilities.GetRandomCounter100)
                ' The duplicates flag is not reset per draw. For the first exercise this loop is
                ' empty and the initial False stands; after that it leaves True exactly when an
                ' earlier value matched.
                For j As Integer = 0 To i - 1 Step 1
                    If valueNew = ValueSets(j).DecimalValue Then
                        duplicates = True
                        Exit For
                    Else
                        duplicates = False
                    End If
                Next 'j
                If duplicates = False Then
                    Dim vs As New PlaceValueValueSet
                    vs.DecimalValue = valueNew
                    ValueSets.Add(vs)
                    Exit While
                Else
                    If c = 1000 Then
                        Dim vs As New PlaceValueValueSet
                        vs.DecimalValue = valueNew
                        ValueSets.Add(vs)
                        DuplicateCount += 1
                    End If
                End If
                c += 1
            End While
        Next 'i
        ' Set ShowDuplicates to True if there are duplicate exercise problems
        If DuplicateCount > 0 Then
            ' Only ever switched on here; a run without duplicates leaves the previous setting
            ' unchanged.
            ShowDuplicates = True
        End If
    End Sub

    Private Sub ValueToDigits()
        For Each placeValue As PlaceValueValueSet In ValueSets
            placeValue.ValueToDigits()
        Next 'placevalue
    End Sub

    Private Sub GetSelectedDigitIndex()
        For Each placeValue As PlaceValueValueSet In ValueSets
            placeValue.DetermineSelectedDigitIndex()
        Next 'placevalue
    End Sub

    Private Sub SetPlaceValue()
        For Each placeValue As PlaceValueValueSet In ValueSets
            placeValue.SetPlaceValue()
        Next 'placevalue
    End Sub

    ''' <summary>
    ''' Replaces all items with one PlaceValueExercise per value set; ExerciseIndex records the
    ''' position EditItem uses to reach the answer-bank entry.
    ''' </summary>
    Public Sub CreateExercises()
        Items.Clear()
        Dim exercise As PlaceValueExercise
        For i As Integer = 0 To ValueSets.Count - 1 Step 1
            exercise = New PlaceValueExercise(ValueSets(i))
            exercise.ExerciseIndex = i
            Items.Add(exercise)
        Next 'i
    End Sub

    ''' <summary>
    ''' Formatting and numbering come first, then answer lines, so CalculateDimensions measures each
    ''' exercise with its final fonts and answer-line width.
    ''' </summary>
    Public Sub RefreshStructure()
        For Each itm As GeneralExercise In Items
            itm.RefreshStructureFormat(Appearance.MyFont, Appearance.MyColor, Appearance.MyKeyColor)
            itm.RefreshExerciseNumber(Numbering.MyFont, Numbering.MyColor)
        Next 'itm
        SetAnswerLines()
        For Each ex As GeneralExercise In Items
            ex.CalculateDimensions()
        Next 'ex
    End Sub

#End Region 'Generate Data 

    ''' <summary>
    ''' The first pass finds the widest answer label; the second gives every exercise that width and
    ''' the AnswerLine visibility, so the answer lines line up. Widths 40, 55 and 30 all become 55;
    ''' with no items nothing is set.
    ''' </summary>
    Public Sub SetAnswerLines()
        ' Collect information about width and visibility. Apply information to each item.
        Dim w As Integer
        Dim v As Boolean = Me.AnswerLine
        Dim ex As Exercise
        Dim width As Integer
        For Each itm As Item In Items
            ex = DirectCast(itm, Exercise)
            w = ex.AcquireAnswerLabelWidth
            If w > width Then width = w
        Next 'itm
        For Each itm As Item In Items
            ex = DirectCast(itm, Exercise)
            ex.AnswerLineWidth = width
            ex.SetAnswerLineVisibility(v)
        Next 'itm
    End Sub

    ''' <summary>
    ''' Reorders ValueSets and Items with one scrambled index list, so each value set stays paired
    ''' with its exercise; entries are cloned on the way out and again on the way back in.
    ''' </summary>
    Public Overrides Sub Shuffle()
        ' scrambledIndexes gives the new order of the ValueSets
        Dim refCollection As New TCollection(Of PlaceValueValueSet)
        Dim itemCollection As New Items.ItemCollection
        ' Position i of the new order takes the entry at scrambledIndexes(i) from both lists, so
        ' Items and ValueSets must have the same length.
        Dim scrambledIndexes As TCollection(Of Integer) = Utilities.GetScrambledIntegers(ValueSets.Count)
        For i As Integer = 0 To ValueSets.Count - 1 Step 1
            refCollection.Add(DirectCast(ValueSets(scrambledIndexes(i)).Clone(), PlaceValueValueSet))
            itemCollection.Add(DirectCast(Me.Items(scrambledIndexes(i)).Clone(), Exercise))
        Next 'i
        ' Clear the current ValueSets
        ValueSets.Clear()
        Items.Clear()
        ' Reassign items to ValueSets
        For Each vs As PlaceValueValueSet In refCollection
            ValueSets.Add(DirectCast(vs.Clone(), PlaceValueValueSet))
        Next 'vs
        For Each itm As Exercise In itemCollection
            Items.Add(DirectCast(itm.Clone(), Exercise))
            ' Point the copy back at its reordered value set, so edits and updates reach ValueSets.
            DirectCast(Items(Items.Count - 1), PlaceValueExercise).ValueSet = ValueSets(Items.Count - 1)
        Next 'itm
    End Sub

#Region "Write/Read XML"

#Region "Write XML"

    ''' <summary>
    ''' Writes the outer element, General properties, base content, round-to selections and a
    ''' ValueSets element with one child per value set. The two closing calls end ValueSets and then
    ''' the outer element; ReadElement expects this layout.
    ''' </summary>
    Public Overloads Overrides Function WriteElement(ByVal writer As XmlTextWriter) As XmlTextWriter
        If writer Is Nothing Then
            Throw New ArgumentNullException("writer")
        End If
        writer.WriteStartElement(ElementName, "http://www.zallalor.com")
        writer = XmlUtilities.WriteProperties(writer, Me, "General")
        writer = MyBase.WriteElement(writer)
        writer = WriteRoundTosCollection(writer)
        writer.WriteStartElement("ValueSets", "http://www.zallalor.com")
        For Each vs As PlaceValueValueSet In ValueSets
            writer = vs.WriteXml(writer)
        Next 'vs
        writer.WriteEndElement()
        writer.WriteEndElement()

        Return writer
    End Function


    ''' <summary>
    ''' Writes the same settings as WriteElement but without the outer element or the value sets.
    ''' </summary>
    Public Overloads Overrides Function WriteOptions(ByVal writer As XmlTextWriter) As XmlTextWriter
        If writer Is Nothing Then
            Throw New ArgumentNullException("writer")
        End If
        writer = XmlUtilities.WriteProperties(writer, Me, "General")
        writer = MyBase.WriteOptions(writer)
        writer = WriteRoundTosCollection(writer)
        Return writer
    End Function

#End Region 'Write XML

#Region "Read XML"

    ''' <summary>
    ''' Mirrors WriteElement: properties, base content and round-to flags, then each child of
    ''' ValueSets becomes a new value set. The new sets are appended to ValueSets, which is not
    ''' cleared first.
    ''' </summary>
    Public Overrides Sub ReadElement(ByVal iterator As XPathNodeIterator)

        If Not iterator Is Nothing Then
            XmlUtilities.ReadProperties(iterator, Me, "General")
            MyBase.ReadElement(iterator)
            Dim iteratorRoundTo As XPathNodeIterator = iterator.Current.SelectDescendants( _
               "RoundToSelections", "http://www.zallalor.com", True)
            ReadRoundTosCollection(iteratorRoundTo)

            ' Read valueSets
            Dim iteratorSets As XPathNodeIterator
            Dim iteratorValueSets As XPathNodeIterator = iterator.Current.SelectDescendants( _
                                   "ValueSets", "http://www.zallalor.com", True)
            iteratorValueSets.MoveNext()
            ' Switches to the children of the first ValueSets element found; each child is one
            ' value set's element.
            iteratorValueSets = iteratorValueSets.Current.SelectChildren(XPathNodeType.Element)
            If iteratorValueSets.Count > 0 Then
                Dim [set] As PlaceValueValueSet
                While iteratorValueSets.MoveNext()
                    [set] = New PlaceValueValueSet
                    iteratorSets = iteratorValueSets.Current.SelectChildren(XPathNodeType.Element)
                    [set].ReadXml(iteratorSets)
                    ValueSets.Add([set])
                End While
            End If
        End If
    End Sub

    Public Overrides Sub ReadOptions(ByVal iterator As XPathNodeIterator)
        If Not iterator Is Nothing Then
            ' Acquire RoundToCollection values
            Dim iteratorRoundTo As XPathNodeIterator = iterator.Current.SelectDescendants( _
               "RoundToSelections", "http://www.zallalor.com", True)
            ReadRoundTosCollection(iteratorRoundTo)
            ' General
            XmlUtilities.ReadProperties(iterator, Me, "General")
            MyBase.ReadOptions(iterator)
        End If
    End Sub

    ''' <summary>
    ''' Saves only each item's Active flag, as Boolean text in collection order; Value is not
    ''' written.
    ''' </summary>
    Private Function WriteRoundTosCollection(ByVal writer As XmlTextWriter) As XmlTextWriter
        writer.WriteStartElement("RoundToSelections", "http://www.zallalor.com")
        For Each round As PatternItem In RoundToCollection
            writer.WriteStartElement("Selection")
            writer.WriteAttributeString("selected", round.Active)
            writer.WriteEndElement()
        Next 'round
        writer.WriteEndElement()
        Return writer
    End Function

    ''' <summary>
    ''' Restores flags by position: the c-th Selection element sets RoundToCollection(c). The
    ''' collection must already hold at least as many items as there are Selection elements.
    ''' </summary>
    Private Sub ReadRoundTosCollection(ByVal iteratorRoundToSelections As XPathNodeIterator)
        If iteratorRoundToSelections Is Nothing Then
            Exit Sub
        End If
        iteratorRoundToSelections.MoveNext()
        iteratorRoundToSelections = iteratorRoundToSelections.Current.SelectChildren(XPathNodeType.Element)
        If iteratorRoundToSelections.Count > 0 Then
            Dim iteratorSelections As XPathNodeIterator
            Dim c As Integer
            While iteratorRoundToSelections.MoveNext()
                iteratorSelections = iteratorRoundToSelections.Current.SelectChildren(XPathNodeType.Element)
                iteratorSelections.Current.MoveToFirstAttribute()
                ' CBool parses the True/False text that WriteRoundTosCollection wrote.
                RoundToCollection(c).Active = CBool(iteratorSelections.Current.Value)
                c += 1
            End While
        End If
    End Sub

#End Region 'Read XML

#End Region 'Write/Read XML

    ''' <summary>
    ''' Returns True only for a PlaceValueExercise whose Edit reports a change. In that case the
    ''' answer-bank entry at its ExerciseIndex is replaced with the new formatted solution; anything
    ''' else returns False.
    ''' </summary>
    Public Overrides Function EditItem(ByVal item As Items.Item) As Boolean
        If Not item Is Nothing Then
            If item.ItemType = ItemTypeEnumeration.Exercise Then
                Dim ex As PlaceValueExercise
                ex = TryCast(item, PlaceValueExercise)
                If ex IsNot Nothing Then
                    If ex.Edit Then
                        AnswerBank.ChangeAnswerBank(ex.ExerciseIndex, ex.AcquireFormattedSolution())
                        Return True
                    End If
                End If
            End If
        End If
        Return False
    End Function

#Region "ICloneable Members"

    Public Overrides Function Clone() As Object
        ' Starts from a memberwise copy, then gives the copy its own cloned ValueSets collection
        ' before the base class completes the clone.
        Dim up As PlaceValue = DirectCast(MyBase.MemberwiseClone(), PlaceValue)
        up._valueSets = DirectCast(Me.ValueSets.Clone(), TCollection(Of PlaceValueValueSet))
        up = DirectCast(MyBase.Clone(up), PlaceValue)
        Return up
    End Function

#End Region

End Class
