' Builds a worksheet of percent/decimal conversion exercises and keeps two parallel lists,
' ValueSets and Items, where item i is built from value set i. GenerateNewData draws random
' percents (a whole number plus an optional proper fraction) into myFractions. CreateValueSets
' wraps each percent in a value set, UpdateValueSets applies the rounding and conversion
' direction, and CreateExercises and CreateStructure build and lay out one exercise per value set.
' Shuffle and Clone rebuild both lists with matching indexes. The settings and the value sets
' round-trip through XML, and a loaded document is rebuilt by SetupAfterOpen rather than
' regenerated.
Imports ZallaLor.MathResourceStudio5.DocData
Imports ZallaLor.MathResourceStudio5.Enumerations
Imports ZallaLor.MathResourceStudio5.Fractions
Imports ZallaLor.MathResourceStudio5.Items
Imports ZallaLor.MathResourceStudio5.MyCollections
Imports ZallaLor.MathResourceStudio5.MyMath
Imports VisualHint.SmartPropertyGrid
Imports System.ComponentModel
Imports System.Xml
Imports System.Xml.XPath

Public Class PercentDecimals
    Inherits ExerciseSet

#Region "Helper Regions"

    ''' <summary>
    ''' Scratch list that is filled only by GenerateNewData and read only by CreateValueSets; it is
    ''' not written to XML, so after a load only ValueSets holds the numbers.
    ''' </summary>
    Private myFractions As New TCollection(Of Fraction)
    ''' <summary>
    ''' One value set per exercise, in exercise order; CreateExercises, EditItem and Clone rely on
    ''' index i of this list matching Items(i).
    ''' </summary>
    Private _valueSets As New TCollection(Of PercentDecimalsValueSet)

#End Region 'Helper Regions

#Region "Properties"


    Public ReadOnly Property ValueSets() As TCollection(Of PercentDecimalsValueSet)
        Get
            Return _valueSets
        End Get
    End Property


    <Browsable(True), _
     PropertyValueDisplayedAs(New String() {"Percent to Decimal", _
        "Decimal to Percent", "Mixed"})> _
    Public Property Conversion() As PercentDecimalConversionType = PercentDecimalConversionType.FractionToDecimal


    <Browsable(True), _
     Editor(GetType(Properties.Editors.EditorDenominatorsWith0), GetType(System.Drawing.Design.UITypeEditor)), _
     TypeConverter(GetType(Properties.TypeConverters.ConverterGeneric))> _
    Public Property Denominators() As String = "0|2|4|5|10"


    <Browsable(True), _
     PropertyValidator(GetType(PropertyValidatorMinMax), 0, 1000) > _
    Public Property RangeHigh() As Int32 = 100


    <Browsable(True), _
     PropertyValidator(GetType(PropertyValidatorMinMax), 0, 1000)> _
    Public Property RangeLow() As Int32 = 1


    <Browsable(True), _
     PropertyValueDisplayedAs(New String() {"2 Decimals", "3 Decimals", "4 Decimals", "5 Decimals", "6 Decimals"})> _
    Public Property RoundDecimalsTo() As DecimalRoundingPercentEnumeration = DecimalRoundingPercentEnumeration.RoundTo3


#End Region 'Properties

#Region "Property Management"

    ''' <summary>
    ''' Adds this set's entries between GetInitialProperties and GetFinalProperties. Conversion is
    ''' tagged ExerciseSetUpdate because UpdateValueSets alone can reapply the direction and keep
    ''' the numbers. Range, denominators and rounding are tagged ExerciseSetGenerate because they
    ''' change which numbers can be drawn.
    ''' </summary>
    Public Overrides Sub GetProperties(ByVal propGrid As PropertyGrid)

        If propGrid Is Nothing Then Throw New ArgumentNullException("propGrid")

        Dim pInitial As PropertyEnumerator = Nothing
        Dim pCategory As PropertyEnumerator = Nothing
        Dim pSubCategory As PropertyEnumerator = Nothing

        pInitial = GetInitialProperties(propGrid)

        pCategory = propGrid.AppendProperty(pInitial, 2, "Answer Lines", Me, "AnswerLine", "")
        With pCategory.Property
            .Feel = propGrid.GetRegisteredFeel("checkbox")
            .Value.Look = New PropertyCheckboxLook
            .Tag = PropertyTagEnumeration.DocumentRefresh
            .Comment = "Determines whether an answer line is provided for each exercise."
        End With
        pCategory = propGrid.AppendProperty(pInitial, 3, "Conversion", Me, "Conversion", "")
        With pCategory.Property
            .Feel = propGrid.GetRegisteredFeel("radiobutton")
            .Value.Look = New PropertyRadioButtonLook
            ' Sizes the row to the number of displayed labels, three here, so every radio button
            ' shows.
            .HeightMultiplier = .Value.GetDisplayedValues.Length
            .Tag = PropertyTagEnumeration.ExerciseSetUpdate
            .Comment = "Sets the conversion type."
        End With
        pSubCategory = propGrid.AppendSubCategory(pInitial, 1, "Percent")
        pCategory = propGrid.AppendProperty(pSubCategory, 1, "Range High", Me, "RangeHigh", "")
        With pCategory.Property
            .Comment = "Sets the high end of the percent cardinal numbers range. Valid values: 1 to 1000."
            .Tag = PropertyTagEnumeration.ExerciseSetGenerate
        End With

        pCategory = propGrid.AppendProperty(pSubCategory, 1, "Range Low", Me, "RangeLow", "")
        With pCategory.Property
            .Comment = "Sets the low end of the percent cardinal numbers range. Valid values: 1 to 1000."
            .Tag = PropertyTagEnumeration.ExerciseSetGenerate
        End With


        pCategory = propGrid.AppendProperty(pSubCategory, 1, "Denominators", Me, "Denominators", "")
        With pCategory.Property
            .Tag = PropertyTagEnumeration.ExerciseSetGenerate
            .Comment = "Sets the possible denominator values. A value of 0 results in no fractional values."
        End With

        pCategory = propGrid.AppendProperty(pInitial, 1, "Round Decimal Values", Me, "RoundDecimalsTo", "")
        With pCategory.Property
            .Feel = propGrid.GetRegisteredFeel("list")
            .Tag = PropertyTagEnumeration.ExerciseSetGenerate
            .Comment = "Determines the maximum number of places decimal values should be rounded to."
        End With

        GetFinalProperties(propGrid)

    End Sub

#End Region 'Property Management

#Region "Constructors and Destructors"

    Public Sub New()
        ElementName = "PercentDecimals"
        Name = "Percent and Decimals"
        Instructions.Text = "Convert."
        ' EditItem writes edited solutions into this answer bank by exercise index.
        HasAnswerBank = True
    End Sub

#End Region 'Constructors and Destructors

#Region "Exercise Type Specific Code"

#Region "Generate"

    ''' <summary>
    ''' The order matters: numbers come first, then value sets, then rounding and direction and
    ''' solutions, then the exercises built from the value sets, then their layout. The base call
    ''' comes last.
    ''' </summary>
    Public Overrides Sub ExerciseSetGenerate()

        GenerateNewData()
        CreateValueSets()
        UpdateValueSets()
        CreateExercises()
        CreateStructure()

        MyBase.ExerciseSetGenerate()

    End Sub

    ''' <summary>
    ''' Keeps the existing numbers and value sets and only recomputes rounding, solutions and
    ''' direction.
    ''' </summary>
    Public Overrides Sub ExerciseSetUpdate()
        UpdateValueSets()
        MyBase.ExerciseSetUpdate()
    End Sub

    ''' <summary>
    ''' Used after ReadElement has filled ValueSets from the file, so it rebuilds exercises and
    ''' layout from the loaded sets without generating or updating them.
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
    ''' Fills myFractions with NumberOfExercises percents. Each one gets up to 1001 draws to avoid
    ''' matching an earlier one; after that the last duplicate is kept and counted, so the list
    ''' length always equals NumberOfExercises. For example, a range of 1 to 3 with only denominator
    ''' 0 allows three distinct values, so a fifth exercise ends up a counted duplicate.
    ''' </summary>
    Public Overrides Sub GenerateNewData()

        Dim intArray() As Integer = GetRandomIntegerArray(Denominators, 200)

        Dim intCardinalNumber As Int32
        Dim intDenominator As Int32
        Dim isDup As Boolean
        Dim thisFraction As Fraction

        Dim intNewNumerator As Int32
        Dim intMin As Int32 = RangeLow
        Dim intMax As Int32 = RangeHigh

        intMin = CheckMinValue(intMin, intMax)

        myFractions.Clear()
        DuplicateCount = 0

        For i As Int32 = 0 To NumberOfExercises - 1

            Dim attempts As Int32 = 0
            Do
                ' The upper bound of Next is exclusive, so the + 1 makes RangeHigh reachable; with
                ' 1 to 100 the result is 1 through 100.
                intCardinalNumber = MyRandom.Next(intMin, intMax + 1)
                intDenominator = intArray(GetRandomCounter200)
                If intDenominator = 0 Then
                    thisFraction = New Fraction(0, 0, intCardinalNumber)
                Else
                    If RoundDecimalsTo = DecimalRoundingPercentEnumeration.RoundTo2 Then
                        thisFraction = New Fraction(0, 0, intCardinalNumber)
                    Else
                        ' This also yields 1 through d - 1, so the fraction stays proper; with d =
                        ' 4 the result is 1, 2 or 3, for example 37 3/4 %.
                        intNewNumerator = MyRandom.Next(1, intDenominator)
                        thisFraction = New Fraction(intNewNumerator, intDenominator, intCardinalNumber)
                    End If
                End If
                ' For the first exercise this loop does not run and isDup keeps its initial False;
                ' for later ones every pass sets it.
                For k As Int32 = 0 To i - 1
                    If thisFraction = myFractions(k) Then
                        isDup = True
                        Exit For
                    Else
                        isDup = False
                    End If
                Next
                If Not isDup Then
                    myFractions.Add(thisFraction)
                    Exit Do
                Else
                    ' attempts runs from 0 to 1000, so this branch fires on the 1001st duplicate
                    ' and the loop ends right after.
                    If attempts = 1000 Then
                        myFractions.Add(thisFraction)
                        DuplicateCount += 1
                    End If
                End If
                attempts += 1
            Loop Until attempts > 1000
        Next
        ' Only ever set to True here; a clean regeneration does not clear it.
        If DuplicateCount > 0 Then ShowDuplicates = True

    End Sub

    ''' <summary>
    ''' Discards all value sets and builds one per generated percent, in the same order.
    ''' </summary>
    Private Sub CreateValueSets()

        ValueSets.Clear()

        Dim valueSet As PercentDecimalsValueSet

        For Each f As Fraction In myFractions
            valueSet = New PercentDecimalsValueSet
            valueSet.Percent = f
            ValueSets.Add(valueSet)
        Next

    End Sub

    Private Sub UpdateValueSets()

        For Each valueSet As PercentDecimalsValueSet In ValueSets
            ' Assigned before CalculateSolution so the solution sees the current rounding setting.
            valueSet.MaxDecimalPlaces = CInt(RoundDecimalsTo) + 2
            valueSet.CalculateSolution()
            Select Case Conversion
                Case PercentDecimalConversionType.FractionToDecimal : valueSet.PercentToDecimal = True
                Case PercentDecimalConversionType.DecimalToFraction : valueSet.PercentToDecimal = False
                ' Next(2) returns 0 or 1, so CBool gives False (decimal to percent) or True
                ' (percent to decimal) with even odds.
                Case PercentDecimalConversionType.Mixed : valueSet.PercentToDecimal = CBool(MyRandom.Next(2))
            End Select
        Next


    End Sub

    ''' <summary>
    ''' ExerciseIndex records the position that EditItem uses as the answer bank slot.
    ''' </summary>
    Public Sub CreateExercises()

        Items.Clear()

        Dim exercise As PercentDecimalsExercise

        For i As Int32 = 0 To ValueSets.Count - 1
            exercise = New PercentDecimalsExercise(ValueSets(i))
            exercise.ExerciseIndex = i
            Items.Add(exercise)
        Next

    End Sub

    Private Sub CreateStructure()
        Dim exercise As Exercise
        For Each item As Item In Items
            exercise = DirectCast(item, Exercise)
            exercise.CreateStructure()
        Next
    End Sub

    ''' <summary>
    ''' Formats first, then sets the answer lines, which measure the formatted answer labels, then
    ''' computes dimensions with the final line widths. The number font is 70% of the main font, so
    ''' a 12 pt font gives 8.4 pt.
    ''' </summary>
    Private Sub RefreshStructure()

        Dim iFont As Font = Appearance.MyFont
        Dim exerciseNumberFont As New System.Drawing.Font(iFont.FontFamily, CSng(iFont.Size * 0.7), iFont.Style)
        Dim e As PercentDecimalsExercise

        For Each item As Item In Items
            e = CType(item, PercentDecimalsExercise)
            e.RefreshStructureFormat(iFont, exerciseNumberFont, Appearance.MyColor, Appearance.MyKeyColor)
            e.RefreshExerciseNumber(Numbering.MyFont, Numbering.MyColor)
        Next

        SetAnswerLines()
        For Each item As Item In Items
            e = CType(item, PercentDecimalsExercise)
            e.CalculateDimensions()
        Next

        exerciseNumberFont.Dispose()

    End Sub

    ''' <summary>
    ''' Uses two passes so that all answer lines share the widest label's width; for widths 40, 55
    ''' and 32, every line gets 55. With no items, the width stays 0.
    ''' </summary>
    Private Sub SetAnswerLines()

        Dim exercise As Exercise
        Dim w As Int32
        Dim wMax As Int32
        Dim isVisible As Boolean = AnswerLine

        For Each item As Item In Items
            exercise = CType(item, Exercise)
            w = exercise.AcquireAnswerLabelWidth()
            If w > wMax Then wMax = w
        Next

        For Each item As Item In Items
            exercise = CType(item, Exercise)
            exercise.AnswerLineWidth = wMax
            exercise.SetAnswerLineVisibility(isVisible)
        Next

    End Sub

#End Region 'Generate

#Region "Shuffle"

    ''' <summary>
    ''' Applies the same scrambled index to both lists so each exercise keeps its own value set.
    ''' Clones are taken before the originals are cleared.
    ''' </summary>
    Public Overrides Sub Shuffle()

        Dim newValueSets As New TCollection(Of PercentDecimalsValueSet)
        Dim newItems As New ItemCollection
        Dim index As TCollection(Of Int32) = GetScrambledIntegers(ValueSets.Count)

        For i As Int32 = 0 To ValueSets.Count - 1
            newValueSets.Add(CType(ValueSets(index(i)).Clone, PercentDecimalsValueSet))
            newItems.Add(CType(Items(index(i)).Clone, Exercise))
        Next

        ValueSets.Clear()
        Items.Clear()

        For Each vs As PercentDecimalsValueSet In newValueSets
            ValueSets.Add(CType(vs.Clone, PercentDecimalsValueSet))
        Next

        For Each item As Exercise In newItems
            Items.Add(CType(item.Clone, Exercise))
            ' Point the copy back at its reordered value set, so edits and updates reach ValueSets.
            CType(Items(Items.Count - 1), PercentDecimalsExercise).ValueSet = ValueSets(Items.Count - 1)
        Next

    End Sub

#End Region 'Shuffle

#Region "Output"

    ''' <summary>
    ''' Writes the settings, then the base content, then a ValueSets container; ReadElement looks
    ''' for that container by name and namespace, so both sides must agree.
    ''' </summary>
    Public Overrides Function WriteElement(ByVal writer As System.Xml.XmlTextWriter) As System.Xml.XmlTextWriter

        If writer Is Nothing Then Throw New ArgumentNullException("writer")

        writer.WriteStartElement(ElementName, "http://www.zallalor.com")

        writer = XmlUtilities.WriteProperties(writer, Me, "General")

        writer = MyBase.WriteElement(writer)

        writer.WriteStartElement("ValueSets", "http://www.zallalor.com")
        For Each vs As PercentDecimalsValueSet In ValueSets
            writer = vs.WriteXml(writer)
        Next
        writer.WriteEndElement()

        writer.WriteEndElement()

        Return writer

    End Function

    ''' <summary>
    ''' Saves settings only, without value sets, so options can be reused without the numbers.
    ''' </summary>
    Public Overrides Function WriteOptions(ByVal writer As XmlTextWriter) As XmlTextWriter

        If writer Is Nothing Then Throw New ArgumentNullException("writer")

        writer = XmlUtilities.WriteProperties(writer, Me, "General")
        writer = MyBase.WriteOptions(writer)

        Return writer

    End Function

#End Region 'Output

#Region "Input"

    ''' <summary>
    ''' Appends to ValueSets without clearing it. Each child element's own child elements are handed
    ''' to ReadXml. Exercises are rebuilt later by SetupAfterOpen.
    ''' </summary>
    Public Overrides Sub ReadElement(ByVal iterator As System.Xml.XPath.XPathNodeIterator)

        If iterator Is Nothing Then Exit Sub

        XmlUtilities.ReadProperties(iterator, Me, "General")
        MyBase.ReadElement(iterator)

        Dim vsIterator As XPathNodeIterator
        Dim nodeIterator As XPathNodeIterator

        vsIterator = iterator.Current.SelectDescendants("ValueSets", "http://www.zallalor.com", True)
        vsIterator.MoveNext()

        nodeIterator = vsIterator.Current.SelectChildren(XPathNodeType.Element)
        If nodeIterator.Count > 0 Then
            Dim valueSet As PercentDecimalsValueSet
            Do While nodeIterator.MoveNext
                valueSet = New PercentDecimalsValueSet
                vsIterator = nodeIterator.Current.SelectChildren(XPathNodeType.Element)
                valueSet.ReadXml(vsIterator)
                ValueSets.Add(valueSet)
            Loop
        End If


    End Sub

    Public Overrides Sub ReadOptions(ByVal iterator As System.Xml.XPath.XPathNodeIterator)

        If iterator Is Nothing Then Exit Sub

        XmlUtilities.ReadProperties(iterator, Me, "General")
        MyBase.ReadOptions(iterator)

    End Sub

#End Region 'Input

#Region "Edit"

    ''' <summary>
    ''' Returns True only when the item is a PercentDecimalsExercise whose Edit reports a change;
    ''' the answer bank entry at that exercise's index is then replaced with its new formatted
    ''' solution.
    ''' </summary>
    Public Overrides Function EditItem(ByVal item As Items.Item) As Boolean
        If item IsNot Nothing AndAlso item.ItemType = ItemTypeEnumeration.Exercise Then
            Dim exercise As PercentDecimalsExercise = TryCast(item, PercentDecimalsExercise)
            If exercise IsNot Nothing Then
                If exercise.Edit = True Then
                    AnswerBank.ChangeAnswerBank(exercise.ExerciseIndex, exercise.AcquireFormattedSolution)
                    Return True
                End If
            End If
        End If
        Return False
    End Function

#End Region 'Edit

#End Region 'Exercise Type Specific Code

#Region "Clone"

    Public Overrides Function Clone() As Object

        ' MemberwiseClone shares the _valueSets reference, so the copy gets its own cloned
        ' collection before the base Clone(ps) copies the rest.
        Dim ps As PercentDecimals = CType(MemberwiseClone(), PercentDecimals)
        ps._valueSets = CType(ValueSets.Clone, TCollection(Of PercentDecimalsValueSet))
        ps = CType(Clone(ps), PercentDecimals)
        ' Point each copied exercise at the copy's own value set, so edits to the copy reach ValueSets.
        For i As Integer = 0 To ps.Items.Count - 1
            CType(ps.Items(i), PercentDecimalsExercise).ValueSet = ps.ValueSets(i)
        Next

        Return ps

    End Function

#End Region 'Clone

End Class
