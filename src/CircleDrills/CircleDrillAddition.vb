' Builds and maintains a set of circle-drill addition exercises, each a circle of ten generated
' values around a shared target number. GenerateNewData fills ValueSets, SetSolutions computes
' each set's answers, and CreateExercises wraps each value set in an exercise at the same index.
' CreateStructure and RefreshStructure then lay out and format those exercises. Generating runs
' that whole chain, while opening a saved document skips generation and rebuilds from the value
' sets loaded by ReadElement. ValueSets and the base Items collection stay parallel by index, so
' any change to ValueSets is followed by CreateExercises. Settings are exposed through a property
' grid and saved to XML.
Imports VisualHint.SmartPropertyGrid
Imports ZallaLor.MathResourceStudio5.Enumerations
Imports ZallaLor.MathResourceStudio5.Items
Imports ZallaLor.MathResourceStudio5.MyMath
Imports ZallaLor.MathResourceStudio5.MyCollections
Imports ZallaLor.MathResourceStudio5.DocData
Imports ZallaLor.MathResourceStudio5.Properties.TypeConverters
Imports ZallaLor.MathResourceStudio5.Properties.Editors
Imports System.ComponentModel
Imports System.Drawing.Design
Imports System.Globalization
Imports System.Xml.XPath
Imports System.Xml

Namespace CircleDrills

Public Class CircleDrillAddition
    Inherits ExerciseSet

#Region "Initialization"
    ''' <summary>
    ''' Defaults give two circles with no answer bank; the field initializers below set target 10
    ''' and values from 1 to 20 with no decimal places.
    ''' </summary>
    Public Sub New()
        ElementName = "CircleDrills.CircleDrillAddition"
        Name = "Circle Drills Addition"
        NumberOfExercises = 2
        Instructions.Text = "Add."
        HasAnswerBank = False
        OkToPrintForLimited = True
    End Sub
#End Region

#Region "Public Procedures"
#Region "IDisposable Members, Clone"
    ''' <summary>
    ''' MemberwiseClone copies only the _valueSets reference, so the copy gets its own collection
    ''' from TCollection.Clone before the base class finishes cloning into the same instance;
    ''' without that step both objects would add to and clear one shared list.
    ''' </summary>
    Public Overrides Function Clone() As Object
        Dim ex As CircleDrillAddition
        ex = CType(Me.MemberwiseClone, CircleDrillAddition)
        ex._valueSets = CType(Me._valueSets.Clone(), TCollection(Of CircleDrillValueSet))
        ex = CType(MyBase.Clone(ex), CircleDrillAddition)
        Return ex
    End Function

#End Region
#Region "ExerciseSet Overrides"

    ''' <summary>
    ''' Order matters: solutions need fresh value sets, exercises are built from those sets, and
    ''' structure is built from the exercises before the base class runs.
    ''' </summary>
    Public Overrides Sub ExerciseSetGenerate()
        GenerateNewData()
        SetSolutions()
        CreateExercises()
        CreateStructure()
        MyBase.ExerciseSetGenerate()
    End Sub

    ''' <summary>
    ''' Opening a saved document keeps the value sets read by ReadElement instead of drawing new
    ''' ones, recomputing only solutions and rebuilding exercises, layout and formatting for them.
    ''' </summary>
    Public Overrides Sub SetupAfterOpen(ByVal width As Integer)
        SetSolutions()
        CreateExercises()
        CreateStructure()
        RefreshStructure()
        MyBase.SetupAfterOpen(width)
    End Sub

    ''' <summary>
    ''' The base refresh runs first, then every exercise is reformatted with the current fonts,
    ''' colors and drill size.
    ''' </summary>
    Public Overrides Sub Refresh()
        MyBase.Refresh()
        RefreshStructure()
    End Sub

    ''' <summary>
    ''' Only answers are recalculated here; values, exercises and layout stay as they are.
    ''' </summary>
    Public Overrides Sub ExerciseSetUpdate()
        SetSolutions()
        MyBase.ExerciseSetUpdate()
    End Sub

#Region "Data/Structure"
    ''' <summary>
    ''' Each exercise gets its own list of ten values drawn between RangeLow and RangeHigh and
    ''' scaled by a multiplier for the chosen decimal places, with repeats avoided inside one circle
    ''' but not across circles.
    ''' </summary>
    Public Overrides Sub GenerateNewData()
        Dim range As TCollection(Of DigitRange)
        Dim duplicateFound As Boolean
        Dim factors As Decimal()
        Dim number As Decimal
        Dim rangeMin As Integer
        Dim rangeMax As Integer
        Dim values As Decimal() = Nothing

        rangeMin = RangeLow
        rangeMax = RangeHigh
        rangeMin = Utilities.CheckMinValue(rangeMin, rangeMax)
        range = Utilities.SetRanges(rangeMin, rangeMax)

        ' factors is indexed by Utilities.GetRandomCounter100, so each drawn integer is multiplied
        ' by one entry picked at random from this table.
        factors = Utilities.AcquireDecimalMultipliers(Decimals, 100)
        ValueSets.Clear()
        DuplicateCount = 0
        For exerciseIndex As Integer = 0 To NumberOfExercises - 1
            Dim valueSet As CircleDrillValueSet
            valueSet = New CircleDrillValueSet
            valueSet.Target = Target
            ' Reset for each circle so that IsDuplicate compares only against values already
            ' placed in the current circle.
            values = Nothing
            For j As Integer = 0 To 9
                ' Stays True only when every attempt below drew a duplicate.
                duplicateFound = True
                ' Up to 101 draws per position; the first value not already in the circle is kept
                ' and the loop exits.
                For i As Integer = 0 To 100
                    number = CDec(Utilities.GetDistributedRandomInteger(rangeMin, rangeMax, Distribution, range))
                    number = number * factors(Utilities.GetRandomCounter100())
                    If Not IsDuplicate(number, values) Then
                        ' ReDim Preserve grows the array to j + 1 entries and keeps earlier
                        ' values, so position j is appended at the end.
                        ReDim Preserve values(j)
                        values(j) = number
                        duplicateFound = False
                        Exit For
                    End If
                Next
                ' When all 101 draws repeat an earlier value, the last draw is kept anyway, so
                ' each circle still ends with exactly ten values; a range and multipliers that
                ' cannot yield ten distinct values bring repeats in this way.
                If duplicateFound Then
                    ReDim Preserve values(j)
                    values(j) = number
                End If
            Next
            ' The set receives its values and the shared Target before being added, so ValueSets
            ' order becomes exercise order.
            valueSet.AddValues(values)
            ValueSets.Add(valueSet)
        Next

    End Sub


    ''' <summary>
    ''' Compares by Decimal value, so 2.0 and 2 count as equal; a Nothing array, as for the first
    ''' value of a circle, never holds a duplicate.
    ''' </summary>
    Private Shared Function IsDuplicate(ByVal newValue As Decimal, ByVal values As Decimal()) As Boolean

        Dim found As Boolean

        If Not values Is Nothing Then
            For i As Integer = 0 To values.Length - 1
                If newValue = values(i) Then
                    found = True
                    Exit For
                End If
            Next
        End If
        Return found
    End Function

    Private Sub SetSolutions()
        Dim operation As Integer

        ' operation keeps its Integer default of 0, so each value set gets Operation 0 before
        ' CalculateSolution computes its answers.
        For Each valueSet As CircleDrillValueSet In Me.ValueSets
            valueSet.Operation = operation
            valueSet.CalculateSolution()
        Next
    End Sub

#End Region
#Region "Structure/Formatting"
    ''' <summary>
    ''' Items is cleared and refilled so that item i wraps value set i and carries ExerciseIndex i;
    ''' callers rely on this after any change to ValueSets.
    ''' </summary>
    Public Sub CreateExercises()
        Dim newExercise As CircleDrillExercise

        MyBase.Items.Clear()
        For i As Integer = 0 To _valueSets.Count - 1
            newExercise = New CircleDrillExercise(_valueSets.Item(i), 0)
            newExercise.ExerciseIndex = i
            MyBase.Items.Add(newExercise)
        Next
    End Sub

    Public Sub CreateStructure()
        ' Builds each exercise's layout and must follow CreateExercises, since it works on
        ' whatever Items currently holds.
        For Each exerciseItem As Exercise In MyBase.Items
            exerciseItem.CreateStructure()
        Next

    End Sub

    Public Sub RefreshStructure()

        ' The loop casts every item to CircleDrillExercise, which holds because CreateExercises
        ' adds only that type; dimensions are computed last so they reflect the new font, number
        ' format and drill size.
        For Each drillExercise As CircleDrillExercise In Me.Items
            drillExercise.RefreshStructureFormat(Me.Appearance.MyFont, Me.Appearance.MyColor, Appearance.MyKeyColor, Me.CircleDrillDisplaySize)
            drillExercise.RefreshExerciseNumber(Me.Numbering.MyFont, Numbering.MyColor)
            drillExercise.CalculateDimensions()
        Next
    End Sub
#End Region
#Region "Scramble items"
    ''' <summary>
    ''' Reorders value sets and items together through one scrambled index list, so the value set
    ''' and item at each new position come from the same old position.
    ''' </summary>
    Public Overrides Sub Shuffle()
        Dim shuffledValueSets As New TCollection(Of CircleDrillValueSet)
        Dim shuffledItems As New ItemCollection
        Dim cardinals As TCollection(Of Integer)

        ' Entries of cardinals index both ValueSets and Items, so for cardinals 2, 0, 1 the third
        ' set and its item move to the front.
        cardinals = Utilities.GetScrambledIntegers(Me.ValueSets.Count)

        For i As Integer = 0 To Me.ValueSets.Count - 1
            shuffledValueSets.Add(CType(Me.ValueSets(cardinals(i)).Clone, CircleDrillValueSet))
            shuffledItems.Add(CType(Me.Items(cardinals(i)).Clone(), Exercise))
        Next
        ' Both collections are cleared before refilling from the shuffled copies, which were
        ' cloned so that clearing leaves them intact.
        Me.ValueSets.Clear()
        Me.Items.Clear()

        For Each valueSet As CircleDrillValueSet In shuffledValueSets
            Me.ValueSets.Add(CType(valueSet.Clone, CircleDrillValueSet))
        Next

        For Each exerciseItem As Exercise In shuffledItems
            Me.Items.Add(CType(exerciseItem.Clone(), Exercise))
        Next
        ' Rebuild the exercises on the reordered value sets so indexes and references match.
        CreateExercises()
        CreateStructure()
        RefreshStructure()

    End Sub
#End Region
#Region "Xml Writing"
    ''' <summary>
    ''' Writes the set's element with its general properties, then the base content, then a
    ''' ValueSets element holding each value set in order; ReadElement finds that wrapper by name
    ''' and namespace, so both must stay the same.
    ''' </summary>
    Public Overrides Function WriteElement(ByVal writer As System.Xml.XmlTextWriter) As System.Xml.XmlTextWriter
        If writer Is Nothing Then
            Throw New ArgumentNullException("writer")
        Else
            writer.WriteStartElement(Me.ElementName, "http://www.zallalor.com")

            writer = XmlUtilities.WriteProperties(writer, Me, "General")
            writer = MyBase.WriteElement(writer)
            writer.WriteStartElement("ValueSets", "http://www.zallalor.com")
            For Each valueSet As CircleDrillValueSet In Me.ValueSets
                writer = valueSet.WriteXml(writer)
            Next
            writer.WriteEndElement()

            writer.WriteEndElement()
            Return writer
        End If
    End Function


    ''' <summary>
    ''' Saves only settings, meaning general properties and base options, without any value sets.
    ''' </summary>
    Public Overrides Function WriteOptions(ByVal writer As System.Xml.XmlTextWriter) As System.Xml.XmlTextWriter
        If writer Is Nothing Then
            Throw New ArgumentNullException("writer")
        Else
            writer = XmlUtilities.WriteProperties(writer, Me, "General")
            writer = MyBase.WriteOptions(writer)
            Return writer
        End If
    End Function
#End Region
#Region "Xml Reading"
    ''' <summary>
    ''' A Nothing iterator is ignored. After properties and base content are read, the first
    ''' ValueSets descendant is located, and each of its child elements becomes a new value set,
    ''' read from that element's own children and appended to ValueSets in document order.
    ''' </summary>
    Public Overrides Sub ReadElement(ByVal iterator As System.Xml.XPath.XPathNodeIterator)

        If iterator Is Nothing Then
        Else
            XmlUtilities.ReadProperties(iterator, Me, "General")
            MyBase.ReadElement(iterator)
            Dim valueSetIterator As XPathNodeIterator
            Dim valueIterator As XPathNodeIterator
            Dim valueSet As CircleDrillValueSet


            valueSetIterator = iterator.Current.SelectDescendants("ValueSets", "http://www.zallalor.com", True)
            valueSetIterator.MoveNext()
            valueSetIterator = valueSetIterator.Current.SelectChildren(XPathNodeType.Element)
            If valueSetIterator.Count > 0 Then
                While valueSetIterator.MoveNext
                    valueSet = New CircleDrillValueSet
                    valueIterator = valueSetIterator.Current.SelectChildren(XPathNodeType.Element)
                    valueSet.ReadXml(valueIterator)
                    Me.ValueSets.Add(valueSet)
                End While
            End If

        End If
    End Sub


    Public Overrides Sub ReadOptions(ByVal iterator As System.Xml.XPath.XPathNodeIterator)

        If iterator Is Nothing Then
        Else
            XmlUtilities.ReadProperties(iterator, Me, "General")
            MyBase.ReadOptions(iterator)
        End If
    End Sub

#End Region
#Region "Main App Functions"
    ''' <summary>
    ''' Returns the exercise's own Edit result; for Nothing, a non-exercise item or an exercise of
    ''' another class the function ends without Return and yields the Boolean default False.
    ''' </summary>
    Public Overrides Function EditItem(ByVal item As Item) As Boolean
        If item IsNot Nothing Then
            If item.ItemType = ItemTypeEnumeration.Exercise Then
                Dim ex As CircleDrillExercise
                ex = TryCast(item, CircleDrillExercise)
                If ex IsNot Nothing Then
                    Return ex.Edit
                End If
            End If
        End If
    End Function

#End Region
#End Region
#End Region

#Region "Variables"
    ''' <summary>
    ''' Descriptions shown as grid comments; GetProperties appends the formatted valid range to
    ''' those ending in "Valid range: ".
    ''' </summary>
    Private Const _propertyTarget As String = "Sets the target value in the center of the circle. Decimal values are allowed. Valid range: "
    Private Const _propertyRangeHigh As String = "Sets the high end of the value range. Valid range: "
    Private Const _propertyRangeLow As String = "Sets the low end of the value range. Valid range: "
    Private Const _propertyDistribution As String = "Determines whether numbers have a normal or balanced distribution of values across the selected range."
    Private Const _propertyDecimals As String = "Sets the number of decimal places in each number."
    Private Const _propertyDrillDiameter As String = "Sets the diameter of the circle drill in 100ths of an inch (25 = 1/4 inch, 40 = 1 cm). Valid values: 100 - 700."

    Private _valueSets As New TCollection(Of CircleDrillValueSet)

    Private _target As Decimal = 10
    Private _rangeHigh As Integer = 20
    Private _rangeLow As Integer = 1
    Private _distribution As DistributionEnumeration = DistributionEnumeration.Balanced
    ''' <summary>
    ''' Decimal places are held as a string, edited through EditorDecimalPlaces and passed to
    ''' Utilities.AcquireDecimalMultipliers during generation.
    ''' </summary>
    Private _decimals As String = CStr(0)
    ''' <summary>
    ''' Drill diameter in hundredths of an inch; 300 is three inches, inside the 100 to 700
    ''' validator range.
    ''' </summary>
    Private _circleDrillDisplaySize As Integer = 300
#End Region

#Region "Properties"
    Public ReadOnly Property ValueSets() As TCollection(Of CircleDrillValueSet)
        Get
            Return _valueSets
        End Get
    End Property

    <Browsable(True)> _
    Public Property Target() As Decimal
        Get
            Return _target
        End Get
        Set(ByVal value As Decimal)
            _target = value
        End Set
    End Property

    <Browsable(True)> _
    <PropertyValidator(GetType(PropertyValidatorMinMax), -999, 999)> _
    Public Property RangeHigh() As Integer
        Get
            Return _rangeHigh
        End Get
        Set(ByVal value As Integer)
            _rangeHigh = value
        End Set
    End Property

    <Browsable(True)> _
    <PropertyValidator(GetType(PropertyValidatorMinMax), -999, 999)> _
    Public Property RangeLow() As Integer
        Get
            Return _rangeLow
        End Get
        Set(ByVal value As Integer)
            _rangeLow = value
        End Set
    End Property

    <Browsable(True)> _
    <PropertyValueDisplayedAs(New String() {"Normal", "Balanced"})> _
    Public Property Distribution() As DistributionEnumeration
        Get
            Return _distribution
        End Get
        Set(ByVal value As DistributionEnumeration)
            _distribution = value
        End Set
    End Property

    <Browsable(True)> _
    <TypeConverter(GetType(ConverterGeneric))> _
    <Editor(GetType(EditorDecimalPlaces), GetType(UITypeEditor))> _
    Public Property Decimals() As String
        Get
            Return _decimals
        End Get
        Set(ByVal value As String)
            _decimals = value
        End Set
    End Property
    <Browsable(True)> _
    <PropertyValidator(GetType(PropertyValidatorMinMax), 100, 700)> _
    Public Property CircleDrillDisplaySize() As Integer
        Get
            Return _circleDrillDisplaySize
        End Get
        Set(ByVal value As Integer)
            _circleDrillDisplaySize = value
        End Set
    End Property
#End Region

#Region "GetProperties"
    ''' <summary>
    ''' Builds the General category between the base initial and final properties; each row binds to
    ''' a property of this object by its name string, so renaming a property breaks its row.
    ''' </summary>
    Public Overrides Sub GetProperties(ByVal propGrid As VisualHint.SmartPropertyGrid.PropertyGrid)
        If propGrid Is Nothing Then Throw New ArgumentNullException("propGrid")
        Dim category As VisualHint.SmartPropertyGrid.PropertyEnumerator = Nothing
        Dim prop As VisualHint.SmartPropertyGrid.PropertyEnumerator = Nothing
        Dim rmin As String
        Dim rmax As String

        category = MyBase.GetInitialProperties(propGrid)

        ' The range text is formatted with N0 in the current culture, so in English it reads
        ' "-9,999 to 9,999".
        rmin = CInt(-9999).ToString("N0", CultureInfo.CurrentCulture) & " to "
        rmax = CInt(9999).ToString("N0", CultureInfo.CurrentCulture)
        prop = propGrid.AppendProperty(category, 1, "Target Number", Me, "Target", CStr(""))
        prop.Property.Value.Validator = (New VisualHint.SmartPropertyGrid.PropertyValidatorMinMax(CDec(-9999), CDec(9999)))
        ' Target, range, distribution and decimals are tagged ExerciseSetGenerate because
        ' GenerateNewData reads them; the diameter below is tagged DocumentRefresh, and only
        ' RefreshStructure reads it.
        prop.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate
        prop.Property.Comment = _propertyTarget & rmin & rmax

        rmin = CInt(-999).ToString("N0", CultureInfo.CurrentCulture) & " to "
        rmax = CInt(999).ToString("N0", CultureInfo.CurrentCulture)
        prop = propGrid.AppendProperty(category, 1, "Range High", Me, "RangeHigh", CStr(""))
        prop.Property.Comment = _propertyRangeHigh & rmin & rmax
        prop.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate
        prop = propGrid.AppendProperty(category, 1, "Range Low", Me, "RangeLow", CStr(""))
        prop.Property.Comment = _propertyRangeLow & rmin & rmax
        prop.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate
        prop = propGrid.AppendProperty(category, 3, "Distribution", Me, "Distribution", CStr(""))
        prop.Property.Feel = propGrid.GetRegisteredFeel("radiobutton")
        prop.Property.Value.Look = (New VisualHint.SmartPropertyGrid.PropertyRadioButtonLook())
        ' Row height grows with the number of radio choices; Distribution displays two values,
        ' Normal and Balanced, so its row is two lines tall.
        prop.Property.HeightMultiplier = prop.Property.Value.GetDisplayedValues().Length
        prop.Property.Comment = _propertyDistribution
        prop.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate
        prop = propGrid.AppendProperty(category, 8001, "Decimals", Me, "Decimals", CStr(""))
        prop.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate
        prop.Property.Comment = _propertyDecimals

        prop = propGrid.AppendProperty(category, 5, "Drill Diameter", Me, "CircleDrillDisplaySize", CStr(""))
        prop.Property.Feel = propGrid.GetRegisteredFeel("editupdown")
        prop.Property.Tag = PropertyTagEnumeration.DocumentRefresh
        prop.Property.Comment = _propertyDrillDiameter
        MyBase.GetFinalProperties(propGrid)
    End Sub
#End Region


End Class
End Namespace
