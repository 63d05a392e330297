' Builds division circle drills: each exercise set holds ten generated values drawn from
' RangeLow..RangeHigh and scaled by decimal multipliers, around a shared Target divisor. The
' values live in _valueSets, and the exercises in Items are always rebuilt from it by position, so
' the two must stay in step. New data flows GenerateNewData, then SetSolutions, CreateExercises
' and CreateStructure; opening a file instead reads value sets in ReadElement and rebuilds from
' them without generating. GetProperties exposes the settings in the property grid, tagging each
' one ExerciseSetGenerate or DocumentRefresh.
Imports ZallaLor.MathResourceStudio5.Items
Imports ZallaLor.MathResourceStudio5.MyCollections
Imports ZallaLor.MathResourceStudio5.Enumerations
Imports ZallaLor.MathResourceStudio5.MyMath
Imports System.Drawing.Design
Imports System.ComponentModel
Imports System.Globalization
Imports System.Xml
Imports System.Xml.XPath
Imports VisualHint.SmartPropertyGrid

Namespace CircleDrills
Public Class CircleDrillDivision
    Inherits DocData.ExerciseSet

#Region " Constructor "
    Public Sub New()
        With Me
            .ElementName = "CircleDrills.CircleDrillDivision"
            .Name = "Circle Drills Division"
            ' Each exercise is one value set, so this is the number of sets GenerateNewData
            ' creates.
            .NumberOfExercises = 2
            .Instructions.Text = "Divide."
            .HasAnswerBank = False
        End With
    End Sub
#End Region

#Region " Fields "
    ''' <summary>
    ''' One CircleDrillValueSet per exercise; CreateExercises pairs entry z with the exercise at
    ''' index z.
    ''' </summary>
    Private _valueSets As New TCollection(Of CircleDrillValueSet)
    Private _target As Decimal = 10
    Private _rangeHigh As Integer = 20
    Private _rangeLow As Integer = 1
    Private _distribution As DistributionEnumeration = DistributionEnumeration.Balanced
    ''' <summary>
    ''' Kept as a string because it is handed as-is to Utilities.AcquireDecimalMultipliers.
    ''' </summary>
    Private _decimals As String = CStr(0)
    ''' <summary>
    ''' Drill diameter in hundredths of an inch, bounded 100 to 700 by the grid validator.
    ''' </summary>
    Private _circleDrillDisplaySize As Integer = 300
#End Region

#Region " Properties "
    Public ReadOnly Property ValueSets() As TCollection(Of CircleDrillValueSet)
        Get
            Return _valueSets
        End Get
    End Property

    ''' <summary>
    ''' No validator attribute here; GetProperties attaches a -9999 to 9999 validator when the grid
    ''' row is built.
    ''' </summary>
    <Browsable(True)> _
    Public Property Target() As Decimal
        Get
            Return _target
        End Get
        Set(ByVal value As Decimal)
            _target = value
        End Set
    End Property

    ''' <summary>
    ''' The validator bounds each end alone, so RangeLow may exceed RangeHigh; GenerateNewData
    ''' passes both through Utilities.CheckMinValue before use.
    ''' </summary>
    <Browsable(True), _
    PropertyValidator(GetType(PropertyValidatorMinMax), -999, 999)> _
    Public Property RangeHigh() As Integer
        Get
            Return _rangeHigh
        End Get
        Set(ByVal value As Integer)
            _rangeHigh = value
        End Set
    End Property

    <Browsable(True), _
    PropertyValidator(GetType(PropertyValidatorMinMax), -999, 999)> _
    Public Property RangeLow() As Integer
        Get
            Return _rangeLow
        End Get
        Set(ByVal value As Integer)
            _rangeLow = value
        End Set
    End Property

    <Browsable(True), _
       PropertyValueDisplayedAs("Normal", "Balanced")> _
    Public Property Distribution() As DistributionEnumeration
        Get
            Return _distribution
        End Get
        Set(ByVal value As DistributionEnumeration)
            _distribution = value
        End Set
    End Property

    <Browsable(True), _
        TypeConverter(GetType(Properties.TypeConverters.ConverterGeneric)), _
        Editor(GetType(Properties.Editors.EditorDecimalPlaces), GetType(UITypeEditor))> _
    Public Property Decimals() As String
        Get
            Return _decimals
        End Get
        Set(ByVal value As String)
            _decimals = value
        End Set
    End Property

    <Browsable(True), _
    PropertyValidator(GetType(PropertyValidatorMinMax), 100, 700)> _
    Public Property CircleDrillDisplaySize() As Integer
        Get
            Return _circleDrillDisplaySize
        End Get
        Set(ByVal value As Integer)
            _circleDrillDisplaySize = value
        End Set
    End Property
#End Region

#Region " Methods - Property Grid "
    ''' <summary>
    ''' Derived rows are appended between the base class's initial and final properties, so their
    ''' order in the grid follows the order of these calls.
    ''' </summary>
    Public Overrides Sub GetProperties(ByVal propGrid As PropertyGrid)
        Dim myEnumerator As PropertyEnumerator = Nothing
        Dim myKeyEnumerator As PropertyEnumerator = Nothing

        If propGrid Is Nothing Then Throw New ArgumentNullException("propGrid")

        With Me

            ' Grab initial properties from base object
            myEnumerator = .GetInitialProperties(propGrid)

            'CIRCLE DRILL VARIABLES
            Dim minRange As String = (-9999).ToString("N0", CultureInfo.CurrentCulture) & " to "
            ' Current-culture "N0" formatting, so in en-US the comment reads "-9,999 to 9,999".
            Dim maxRange As String = 9999.ToString("N0", CultureInfo.CurrentCulture)

            'Target Number
            myKeyEnumerator = propGrid.AppendProperty(myEnumerator, 1, "Target Number", Me, "Target", "")
            ' Bounds are Decimal boxed as IComparable so they compare against the Decimal Target
            ' value.
            myKeyEnumerator.Property.Value.Validator _
            = New PropertyValidatorMinMax(CType(New Decimal(-9999), IComparable), _
                                          CType(New Decimal(9999), IComparable))
            myKeyEnumerator.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate
            myKeyEnumerator.Property.Comment = "Sets the target value in the center of the circle. Decimal values are allowed. Valid range: " & minRange & maxRange

            'Range High
            ' Grab key property from derived object
            minRange = (-999).ToString("N0", CultureInfo.CurrentCulture) & " to "
            ' Reused for both RangeHigh and RangeLow comments, matching their -999 to 999
            ' attribute validators.
            maxRange = 999.ToString("N0", CultureInfo.CurrentCulture)

            myKeyEnumerator = propGrid.AppendProperty(myEnumerator, 1, "Range High", Me, "RangeHigh", "")
            myKeyEnumerator.Property.Comment = "Sets the high end of the value range. Valid range: " & minRange & maxRange
            myKeyEnumerator.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate

            'Range Low
            ' Grab key property from derived object
            myKeyEnumerator = propGrid.AppendProperty(myEnumerator, 1, "Range Low", Me, "RangeLow", "")
            myKeyEnumerator.Property.Comment = "Sets the low end of the value range. Valid range: " & minRange & maxRange
            myKeyEnumerator.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate

            'Distribution
            ' Grab key property from derived object
            myKeyEnumerator = propGrid.AppendProperty(myEnumerator, 3, "Distribution", Me, "Distribution", "")
            myKeyEnumerator.Property.Feel = propGrid.GetRegisteredFeel("radiobutton")
            myKeyEnumerator.Property.Value.Look = New PropertyRadioButtonLook()
            ' One row per displayed choice; with "Normal" and "Balanced" the row is two lines
            ' tall.
            myKeyEnumerator.Property.HeightMultiplier = myKeyEnumerator.Property.Value.GetDisplayedValues.Length
            myKeyEnumerator.Property.Comment = "Determines whether numbers have a normal or balanced distribution of values across the selected range."
            myKeyEnumerator.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate

            'Decimals
            ' Grab key property from derived object
            myKeyEnumerator = propGrid.AppendProperty(myEnumerator, 8001, "Decimals", Me, "Decimals", "")
            myKeyEnumerator.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate
            myKeyEnumerator.Property.Comment = "Sets the number of decimal places in each number."

            ' Circle Drill Display
            myKeyEnumerator = propGrid.AppendProperty(myEnumerator, 5, "Drill Diameter", Me, "CircleDrillDisplaySize", "")
            myKeyEnumerator.Property.Feel = propGrid.GetRegisteredFeel("editupdown")
            ' Tagged DocumentRefresh rather than ExerciseSetGenerate, as the size only feeds
            ' RefreshStructure and needs no new values.
            myKeyEnumerator.Property.Tag = PropertyTagEnumeration.DocumentRefresh
            myKeyEnumerator.Property.Comment = "Sets the diameter of the circle drill in 100ths of an inch (25 = 1/4 inch, 40 = 1 cm). Valid values: 100 - 700."

            ' Grab final properties from base object
            .GetFinalProperties(propGrid)
        End With
    End Sub
#End Region

#Region " Methods - ExerciseSet "
    ''' <summary>
    ''' Order matters: solutions need value sets, exercises are built from the solved sets, and
    ''' structure is built on those exercises.
    ''' </summary>
    Public Overrides Sub ExerciseSetGenerate()
        GenerateNewData()
        SetSolutions()
        CreateExercises()
        CreateStructure()

        ' Do base class processing at end of this method
        MyBase.ExerciseSetGenerate()
    End Sub

    ''' <summary>
    ''' No GenerateNewData here, so the value sets read by ReadElement are kept; solutions and
    ''' exercises are rebuilt from them.
    ''' </summary>
    Public Overrides Sub SetupAfterOpen(ByVal width As Integer)
        SetSolutions()
        CreateExercises()
        CreateStructure()
        RefreshStructure()

        ' Pass control to base class
        MyBase.SetupAfterOpen(width)
    End Sub

    ''' <summary>
    ''' Base refresh first, then the per-exercise format, numbering and dimensions.
    ''' </summary>
    Overrides Sub Refresh()
        ' Higher level refresh
        MyBase.Refresh()

        'Lower level refresh
        RefreshStructure()
    End Sub

    ''' <summary>
    ''' Only solutions are recomputed; values and exercises are left as they are.
    ''' </summary>
    Public Overrides Sub ExerciseSetUpdate()
        'Recalc Solutions
        SetSolutions()

        ' Call base class
        MyBase.ExerciseSetUpdate()
    End Sub

    Public Overrides Sub GenerateNewData()

        'Get or acquire the biggest digit range
        Dim RangeLow As Integer = Me.RangeLow
        Dim RangeHigh As Integer = Me.RangeHigh
        ' Both ends go to CheckMinValue and its result replaces the low end used for everything
        ' below.
        RangeLow = Utilities.CheckMinValue(RangeLow, RangeHigh)

        'Get the digit ranges
        Dim digitRanges As TCollection(Of MyMath.DigitRange) = Utilities.SetRanges(RangeLow, RangeHigh)

        ' Each generated integer is multiplied by one of these, picked by GetRandomCounter100, so
        ' decimal places follow the Decimals setting per value.
        Dim decimalAdjusters() As Decimal = Utilities.AcquireDecimalMultipliers(Me.Decimals, 100)
        _valueSets.Clear()

        Me.DuplicateCount = 0
        Dim z As Integer
        Dim Duplicates As Boolean
        Dim aCircleDrillValueSet As CircleDrillValueSet
        Dim newValue As Decimal
        ' Declared outside the set loop and reset at the start of each set, so each value is
        ' checked only against the values of its own set.
        Dim currentValues() As Decimal = Nothing

        ' Builds NumberOfExercises fresh sets after _valueSets was cleared, each carrying the
        ' current Target.
        For z = 0 To Me.NumberOfExercises - 1   'number of sets
            aCircleDrillValueSet = New CircleDrillValueSet()
            aCircleDrillValueSet.Target = Me.Target
            currentValues = Nothing

            ' Every set gets exactly ten values, h = 0 to 9.
            For h As Integer = 0 To 9           'number of values

                'Reset Duplicate flag
                Duplicates = True

                ' Up to 101 attempts per value before giving up on uniqueness.
                For j As Integer = 0 To 100     'arbitrary limit used to prevent endless loops
                    newValue = Utilities.GetDistributedRandomInteger(RangeLow, RangeHigh, Me.Distribution, digitRanges)
                    newValue = newValue * decimalAdjusters(Utilities.GetRandomCounter100)

                    'Check for Duplicates, break out when found
                    If IsDuplicate(newValue, currentValues) = False Then
                        ' Grows the array to h + 1 entries, keeping the earlier values of this
                        ' set.
                        ReDim Preserve currentValues(h)
                        currentValues(h) = newValue
                        Duplicates = False
                        Exit For
                    End If
                Next j

                'Can't find a non-duplicate entry, fill in one
                If Duplicates = True Then
                    ReDim Preserve currentValues(h)
                    currentValues(h) = newValue
                End If
            Next h

            ' Hands over the ten-element array built for this set.
            aCircleDrillValueSet.AddValues(currentValues)
            _valueSets.Add(aCircleDrillValueSet)
        Next z
    End Sub

    ''' <summary>
    ''' A Nothing array, as for the first value of each set, matches nothing and falls through to
    ''' False. Decimal equality compares value, so 2.5 and 2.50 count as duplicates.
    ''' </summary>
    Private Shared Function IsDuplicate(ByVal newValue As Decimal, ByVal values() As Decimal) As Boolean
        If values Is Nothing = False Then
            For z As Integer = 0 To values.Length - 1
                If newValue = values(z) Then
                    Return True
                End If
            Next
        End If
    End Function

    Private Sub SetSolutions()
        Dim valueSet As CircleDrillValueSet
        For Each valueSet In _valueSets
            ' Same operation code 3 that CreateExercises passes to each CircleDrillExercise.
            valueSet.Operation = 3
            valueSet.CalculateSolution()
        Next
    End Sub

    ''' <summary>
    ''' Replaces all items, so any earlier exercise objects are dropped and rebuilt from _valueSets.
    ''' </summary>
    Sub CreateExercises()
        'Clear any previous exercises
        Me.Items.Clear()

        Dim z As Integer
        Dim circleDrillExercise As CircleDrillExercise
        For z = 0 To Me._valueSets.Count - 1
            circleDrillExercise = New CircleDrillExercise(_valueSets.Item(z), 3)
            circleDrillExercise.ExerciseIndex = z
            Me.Items.Add(circleDrillExercise)
        Next z
    End Sub

    ''' <summary>
    ''' Delegates to each exercise; needs Items filled first by CreateExercises.
    ''' </summary>
    Public Overloads Sub CreateStructure()
        Dim exercise As Exercise

        For Each exercise In Items
            exercise.CreateStructure()
        Next exercise
    End Sub

    Public Sub RefreshStructure()
        'Refresh each exercise
        Dim aCircleDrillExercise As CircleDrillExercise
        ' The typed loop variable casts each item, so a non-CircleDrillExercise in Items raises
        ' InvalidCastException; CreateExercises fills Items only with this type.
        For Each aCircleDrillExercise In Me.Items
            ' Passes the set's font, colors and drill size to every exercise.
            aCircleDrillExercise.RefreshStructureFormat(Me.Appearance.MyFont, Me.Appearance.MyColor, _
                                                        Me.Appearance.MyKeyColor, Me.CircleDrillDisplaySize)
            aCircleDrillExercise.RefreshExerciseNumber(Me.Numbering.MyFont, Me.Numbering.MyColor)
            ' Runs after format and numbering are set on the exercise.
            aCircleDrillExercise.CalculateDimensions()
        Next aCircleDrillExercise
    End Sub

    ''' <summary>
    ''' Reorders sets by a scrambled index list, e.g. with two sets and i = {1, 0} the second set
    ''' comes first.
    ''' </summary>
    Public Overrides Sub Shuffle()
        Dim i As TCollection(Of Integer) = Utilities.GetScrambledIntegers(ValueSets.Count)

        Dim tempValueSets As New TCollection(Of CircleDrillValueSet)
        Dim tempExerciseCollection As New ItemCollection

        For j As Integer = 0 To ValueSets.Count - 1
            ' Sets and exercises are cloned in the same permuted order so positions stay paired.
            tempValueSets.Add(CType(ValueSets(i(j)).Clone(), CircleDrillValueSet))
            tempExerciseCollection.Add(CType(Items(i(j)).Clone(), Exercise))
        Next

        ValueSets.Clear()
        Items.Clear()

        For Each valueSet As CircleDrillValueSet In tempValueSets
            ValueSets.Add(CType(valueSet.Clone(), CircleDrillValueSet))
        Next

        For Each exercise As Exercise In tempExerciseCollection
            Me.Items.Add(CType(exercise.Clone(), Exercise))
        Next
        ' Rebuild the exercises on the reordered value sets so indexes and references match.
        CreateExercises()
        ' CreateExercises has just replaced the cloned exercises with new ones built on the
        ' reordered sets, so their structure must be rebuilt too.
        CreateStructure()
        RefreshStructure()
    End Sub
#End Region

#Region " Methods - File & Clone "
    ''' <summary>
    ''' Writes one element holding the General properties, then base content, then a ValueSets
    ''' element with one child per set; ReadElement expects this layout.
    ''' </summary>
    Public Overrides Function WriteElement(ByVal writer As XmlTextWriter) As XmlTextWriter
        If writer Is Nothing Then Throw New ArgumentNullException("writer")

        With Me
            writer.WriteStartElement(.ElementName, "http://www.zallalor.com")
            writer = XmlUtilities.WriteProperties(writer, Me, "General")
            writer = MyBase.WriteElement(writer)

            writer.WriteStartElement("ValueSets", "http://www.zallalor.com")
            For Each valueSet As CircleDrillValueSet In ._valueSets
                writer = valueSet.WriteXml(writer)
            Next
            writer.WriteEndElement()

            writer.WriteEndElement()
            Return writer
        End With
    End Function

    ''' <summary>
    ''' Writes settings only; unlike WriteElement, no value sets are saved.
    ''' </summary>
    Public Overrides Function WriteOptions(ByVal writer As XmlTextWriter) As XmlTextWriter
        If writer Is Nothing Then Throw New ArgumentNullException("writer")

        With Me
            writer = XmlUtilities.WriteProperties(writer, Me, "General")
            writer = MyBase.WriteOptions(writer)

            Return writer
        End With
    End Function

    ''' <summary>
    ''' A Nothing iterator is ignored; read value sets are appended to _valueSets, which is not
    ''' cleared here.
    ''' </summary>
    Public Overrides Sub ReadElement(ByVal iterator As System.Xml.XPath.XPathNodeIterator)
        If iterator Is Nothing = False Then
            Dim tempIterator1 As XPathNodeIterator
            Dim tempIterator2 As XPathNodeIterator
            With Me
                XmlUtilities.ReadProperties(iterator, Me, "General")
                MyBase.ReadElement(iterator)

                ' Get the ValueSets Node to see if it exists, this is for previous versions
                tempIterator1 = iterator.Current.SelectDescendants("ValueSets", "http://www.zallalor.com", True)
                ' Files without a ValueSets element skip this block and leave _valueSets
                ' unchanged.
                If tempIterator1.MoveNext() Then
                    tempIterator1 = tempIterator1.Current.SelectChildren(XPathNodeType.Element)
                    If tempIterator1.Count > 0 Then
                        Dim circleDrillValueSet As CircleDrillValueSet
                        While tempIterator1.MoveNext()
                            ' Each ValueSets child's element children are what
                            ' CircleDrillValueSet.ReadXml receives.
                            tempIterator2 = tempIterator1.Current.SelectChildren(XPathNodeType.Element)
                            circleDrillValueSet = New CircleDrillValueSet
                            circleDrillValueSet.ReadXml(tempIterator2)
                            ._valueSets.Add(circleDrillValueSet)
                        End While
                    End If
                End If
            End With
        End If
    End Sub

    ''' <summary>
    ''' Mirrors WriteOptions: settings only, no value sets.
    ''' </summary>
    Public Overrides Sub ReadOptions(ByVal iterator As System.Xml.XPath.XPathNodeIterator)
        If iterator Is Nothing = False Then
            With Me
                XmlUtilities.ReadProperties(iterator, Me, "General")
                MyBase.ReadOptions(iterator)
            End With
        End If
    End Sub

#End Region

#Region "Methods - Editing"
    ''' <summary>
    ''' Returns the exercise's Edit result only for CircleDrillExercise items; any other item, or
    ''' Nothing, falls through to the default False.
    ''' </summary>
    Public Overrides Function EditItem(ByVal item As Item) As Boolean
        If item Is Nothing = False Then
            If item.ItemType = ItemTypeEnumeration.Exercise Then

                Dim exercise As CircleDrillExercise
                exercise = TryCast(item, CircleDrillExercise)
                If exercise Is Nothing = False Then
                    Return exercise.Edit()
                End If
            End If
        End If
    End Function
#End Region

#Region " Methods - Clone "
    Public Overrides Function Clone() As Object
        Dim item As CircleDrillDivision

        ' MemberwiseClone copies the reference to _valueSets, so it is replaced below to keep the
        ' copies from sharing one collection.
        item = CType(MemberwiseClone(), CircleDrillDivision)

        ' Clone collections
        item._valueSets = CType(Me._valueSets.Clone, TCollection(Of CircleDrillValueSet))

        ' Clone base item
        item = CType(Me.Clone(item), CircleDrillDivision)

        ' The base Clone overload has filled in base-level state on the copy before it is
        ' returned.
        Return item
    End Function

#End Region

End Class
End Namespace
