Option Explicit On
Option Strict On

Imports System.ComponentModel
Imports System.Xml.XPath
Imports ZallaLor.MathResourceStudio5.DocData
Imports ZallaLor.MathResourceStudio5.Enumerations
Imports ZallaLor.MathResourceStudio5.Items
Imports ZallaLor.MathResourceStudio5.MyCollections
Imports ZallaLor.MathResourceStudio5.MyMath
Imports ZallaLor.MathResourceStudio5.Properties.TypeConverters
Imports ZallaLor.MathResourceStudio5.Properties.Editors
Imports System.Globalization

Namespace CircleDrills
Public Class CircleDrillMultiplication
    Inherits ExerciseSet

    Private _valueSets As New TCollection(Of CircleDrillValueSet)
    Private _target As Decimal = 10
    Private _rangeHigh As Integer = 20
    Private _rangeLow As Integer = 1
    Private _distribution As DistributionEnumeration = DistributionEnumeration.Balanced
    ''' <summary>
    ''' Held as a string because the grid edits it with the decimal-places editor.
    ''' </summary>
    Private _decimals As String = CStr(0)
    ''' <summary>
    ''' 300 hundredths of an inch gives a 3 inch drill. The grid allows 100 to 700.
    ''' </summary>
    Private _circleDrillDisplaySize As Integer = 300

    ''' <summary>
    ''' ValueSets is a collection containing all the value sets (2 operands and a
    ''' target) used in the circle drills activity.
    ''' </summary>
    Public ReadOnly Property ValueSets() As TCollection(Of CircleDrillValueSet)
        Get
            Return _valueSets
        End Get
    End Property

    ''' <summary>
    ''' Target is the number all values multiply to (or divide into).
    ''' </summary>
    <Browsable(True)> _
    Public Property Target() As Decimal
        Get
            Return _target
        End Get
        Set(ByVal Value As Decimal)
            _target = Value
        End Set
    End Property

    ''' <summary>
    ''' RangeHigh and RangeLow are the extreme values between which
    ''' all random values are generated.
    ''' </summary>
    <VisualHint.SmartPropertyGrid.PropertyValidator(GetType(VisualHint.SmartPropertyGrid.PropertyValidatorMinMax), _
        -999, 999), _
     Browsable(True)> _
    Public Property RangeHigh() As Integer
        Get
            Return _rangeHigh
        End Get
        Set(ByVal Value As Integer)
            _rangeHigh = Value

        End Set
    End Property

    ''' <summary>
    ''' RangeHigh and RangeLow are the extreme values between which
    ''' all random values are generated.
    ''' </summary>
    <VisualHint.SmartPropertyGrid.PropertyValidator(GetType(VisualHint.SmartPropertyGrid.PropertyValidatorMinMax), _
        -999, 999), _
     Browsable(True)> _
    Public Property RangeLow() As Integer
        Get
            Return _rangeLow
        End Get
        Set(ByVal Value As Integer)
            _rangeLow = Value
        End Set
    End Property

    ''' <summary>
    ''' Distribution is an enumeration that determines whether numbers have
    ''' a random distribution (default) or a balanced distribution.
    ''' </summary>
    <Browsable(True), VisualHint.SmartPropertyGrid.PropertyValueDisplayedAs("Normal", "Balanced")> _
    Public Property Distribution() As DistributionEnumeration
        Get
            Return _distribution
        End Get
        Set(ByVal Value As DistributionEnumeration)
            _distribution = Value
        End Set
    End Property

    ''' <summary>
    ''' Decimals Is the number of decimal places in values used in the activity.
    ''' </summary>
    <System.ComponentModel.TypeConverter(GetType(ConverterGeneric)), _
     System.ComponentModel.Editor(GetType(EditorDecimalPlaces), GetType( _
     System.Drawing.Design.UITypeEditor)), Browsable(True)> _
    Public Property Decimals() As String
        Get
            Return _decimals
        End Get
        Set(ByVal Value As String)
            _decimals = Value
        End Set
    End Property

    ''' <summary>
    ''' The overall size of the circle drill (expressed in 1/100 inch).
    ''' </summary>
    <VisualHint.SmartPropertyGrid.PropertyValidator(GetType(VisualHint.SmartPropertyGrid.PropertyValidatorMinMax), _
        100, 700), _
     Browsable(True)> _
    Public Property CircleDrillDisplaySize() As Integer
        Get
            Return _circleDrillDisplaySize
        End Get
        Set(ByVal Value As Integer)
            _circleDrillDisplaySize = Value
        End Set
    End Property

    Public Overrides Sub GetProperties(ByVal propGrid As VisualHint.SmartPropertyGrid.PropertyGrid)
        If propGrid Is Nothing Then
            Throw New ArgumentNullException("propGrid")
        End If

        Dim defaultPE As VisualHint.SmartPropertyGrid.PropertyEnumerator = Nothing
        Dim pe As VisualHint.SmartPropertyGrid.PropertyEnumerator = Nothing

        'obtain base class's properties
        defaultPE = GetInitialProperties(propGrid)

        'create ranges string for popup information
        Dim rangeString As String = (-9999).ToString("N0", CultureInfo.CurrentCulture) & " to " & _
            (9999).ToString("N0", CultureInfo.CurrentCulture)

        pe = propGrid.AppendProperty(defaultPE, 1, "Target Number", Me, _
                "Target", "")
        ' The Target limits of -9,999 to 9,999 are set on the grid value here instead of by an
        ' attribute. The setter itself accepts any Decimal.
        pe.Property.Value.Validator = New VisualHint.SmartPropertyGrid.PropertyValidatorMinMax( _
            CDec(-9999), CDec(9999))
        pe.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate
        pe.Property.Comment = "Sets the target value in the center of the circle. Decimal values are allowed. " & _
            "Valid range: " & rangeString

        'create ranges string for popup information
        rangeString = (-999).ToString("N0", CultureInfo.CurrentCulture) & _
           " to " & (999).ToString("N0", CultureInfo.CurrentCulture)

        ' The -999 to 999 limits come from the property attributes and apply only through the
        ' grid. The setters store any integer.
        pe = propGrid.AppendProperty(defaultPE, 1, "Range High", Me, "RangeHigh", "")
        pe.Property.Comment = "Sets the high end of the value range. Valid range: " & rangeString
        pe.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate

        pe = propGrid.AppendProperty(defaultPE, 1, "Range Low", Me, "RangeLow", "")
        pe.Property.Comment = "Sets the low end of the value range. Valid range: " & rangeString
        pe.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate

        pe = propGrid.AppendProperty(defaultPE, 3, "Distribution", Me, "Distribution", "")
        pe.Property.Feel = propGrid.GetRegisteredFeel("radiobutton")
        pe.Property.Value.Look = New VisualHint.SmartPropertyGrid.PropertyRadioButtonLook
        ' One row per displayed value (Normal and Balanced), so each radio button gets its own
        ' row.
        pe.Property.HeightMultiplier = pe.Property.Value.GetDisplayedValues().Length
        pe.Property.Comment = "Determines whether numbers have a normal or balanced distribution of values " & _
            "across the selected range."
        pe.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate

        pe = propGrid.AppendProperty(defaultPE, 8001, "Decimals", Me, "Decimals", "")
        pe.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate
        pe.Property.Comment = "Sets the number of decimal places in each number."

        pe = propGrid.AppendProperty(defaultPE, 5, "Drill Diameter", Me, "CircleDrillDisplaySize", "")
        pe.Property.Feel = propGrid.GetRegisteredFeel("editupdown")
        ' A size change only refreshes the document, so the drawn numbers stay the same.
        pe.Property.Tag = PropertyTagEnumeration.DocumentRefresh
        pe.Property.Comment = "Sets the diameter of the circle drill in 100ths of an inch " & _
            "(25 = 1/4 inch, 40 = 1 cm). Valid values: 100 - 700."

        'obtain base class's post-properties
        GetFinalProperties(propGrid)

    End Sub

    Public Sub New()

        ElementName = "CircleDrills.CircleDrillMultiplication"
        Name = "Circle Drills Multiplication"

        NumberOfExercises = 2
        Instructions.Text = "Multiply."
        HasAnswerBank = False

    End Sub

    ''' <summary>
    ''' Implemented to perform specific settings. Sets solutions, creates exercises
    ''' and creates structure.
    ''' </summary>
    Public Overrides Sub ExerciseSetGenerate()

        ' Order matters: solutions need fresh value sets, exercises are built from the value sets,
        ' and the structure is built from the exercises.
        GenerateNewData()
        SetSolutions()
        CreateExercises()
        CreateStructure()

        'implement base class's functionality 
        MyBase.ExerciseSetGenerate()

    End Sub

    ''' <summary>
    ''' Implemented to perform specific settings. Sets solutions, creates exercises
    ''' creates structure, and refreshes the structure. No new data is generated.
    ''' </summary>
    Public Overrides Sub SetupAfterOpen(ByVal width As Integer)

        ' No GenerateNewData here, so the value sets loaded by ReadElement are kept as saved.
        SetSolutions()
        CreateExercises()
        CreateStructure()
        ' Runs after CreateStructure because it formats the items that call creates.
        RefreshStructure()

        'implement base class's functionality
        MyBase.SetupAfterOpen(width)

    End Sub

    ''' <summary>
    ''' Refreshes the structure of items by calling RefreshStructure.
    ''' </summary>
    Public Overrides Sub Refresh()

        'implement base class's functionality
        MyBase.Refresh()

        RefreshStructure()
    End Sub

    ''' <summary>
    ''' ExerciseSetUpdate does not generate new data, but sets solutions.
    ''' </summary>
    ''' <remarks>Calls MyBase.ExerciseSetUpdate.</remarks>
    Public Overrides Sub ExerciseSetUpdate()

        SetSolutions()

        'implement base class's functionality 
        MyBase.ExerciseSetUpdate()

    End Sub

    Public Overrides Sub GenerateNewData()

        Dim newValue As Decimal
        Dim duplicateFound As Boolean
        ' Filled from Decimals with 100 entries. The random index below must stay within that
        ' array.
        Dim decimalMultiplier() As Decimal
        Dim minValue As Integer = RangeLow
        Dim maxValue As Integer = RangeHigh
        Dim DigitRanges As TCollection(Of DigitRange)
        Dim values() As Decimal = Nothing

        minValue = Utilities.CheckMinValue(minValue, maxValue)

        'create ranges list
        DigitRanges = Utilities.SetRanges(minValue, maxValue)

        'determine decimal multiplier for convert (10s, 100s, etc)
        decimalMultiplier = Utilities.AcquireDecimalMultipliers(Decimals, 100)

        ' Clearing first makes regeneration replace the drills rather than add to them.
        ValueSets.Clear()
        DuplicateCount = 0

        'create new value sets
        For n = 0 To NumberOfExercises - 1

            Dim vs As New CircleDrillValueSet
            ' Target is copied into each value set here, so a new Target only appears after
            ' regeneration. This is why its grid tag is ExerciseSetGenerate.
            vs.Target = Target
            values = Nothing

            'create numbers used for each vs
            For nNumber = 0 To 9

                ' Starts as True so that if all 101 tries below produce repeats, the fallback
                ' after the loop still stores a value in this slot.
                duplicateFound = True
                ' Tries 0 to 100 give 101 attempts. A range narrower than ten distinct values,
                ' such as 1 to 5 with no decimals, cannot fill a drill without repeats, so the
                ' fallback below is reached.
                For tries = 0 To 100

                    'create a new random value
                    newValue = CDec(Utilities.GetDistributedRandomInteger(minValue, maxValue, _
                        Distribution, DigitRanges))

                    'apply a random decimal multiplier
                    newValue = newValue * decimalMultiplier(Utilities.GetRandomCounter100)

                    If Not IsDuplicate(newValue, values) Then

                        'copy to values array
                        ReDim Preserve values(nNumber)
                        values(nNumber) = newValue

                        'this is not a duplicate
                        duplicateFound = False

                        Exit For

                    End If
                Next

                'if a new random value was not found, set value to last random 
                If duplicateFound Then

                    ' The last random value is stored even though it repeats an earlier one, so a
                    ' drill always gets exactly ten values.
                    ReDim Preserve values(nNumber)
                    values(nNumber) = newValue

                End If
            Next

            vs.AddValues(values)

            'add value set to the collection
            ValueSets.Add(vs)

        Next

    End Sub

    Private Shared Function IsDuplicate(ByVal newValue As Decimal, ByVal values() As Decimal) As Boolean

        ' With no values yet, the function falls through and returns the default False. Decimal
        ' equality ignores scale, so 2.0 and 2 count as duplicates.
        If values Is Nothing = False Then

            'check each value for duplicates
            For n = 0 To values.Length - 1

                If newValue = values(n) Then
                    Return True

                End If

            Next
        End If

    End Function

    Private Sub SetSolutions()

        For Each vs As CircleDrillValueSet In ValueSets

            vs.Operation = 2
            vs.CalculateSolution()

        Next

    End Sub

    Public Sub CreateExercises()

        ' Rebuilds one exercise per value set, so Items and ValueSets stay the same length and in
        ' the same order.
        Me.Items.Clear()

        'create circle drill exercises
        For n = 0 To ValueSets.Count - 1
            Dim ex As New CircleDrillExercise(ValueSets(n), 2) With _
                {.ExerciseIndex = n}

            Me.Items.Add(ex)

        Next

    End Sub

    Public Sub CreateStructure()

        For Each ex As Exercise In Items
            ex.CreateStructure()
        Next

    End Sub

    Public Sub RefreshStructure()

        ' The For Each cast needs every item to be a CircleDrillExercise, which CreateExercises
        ' guarantees.
        For Each ex As CircleDrillExercise In Items
            ex.RefreshStructureFormat(Appearance.MyFont, Appearance.MyColor, Appearance.MyKeyColor, _
                CircleDrillDisplaySize)

            ex.RefreshExerciseNumber(Numbering.MyFont, Numbering.MyColor)

            ' Runs last so that dimensions use the font, size and number set just above.
            ex.CalculateDimensions()

        Next

    End Sub

    Public Overrides Sub Shuffle()

        Dim list As New TCollection(Of CircleDrillValueSet)
        Dim exerciseItems As New ItemCollection
        ' The same index list reorders both value sets and exercises, so each exercise stays
        ' paired with its value set. This needs Items to hold at least as many entries as
        ' ValueSets.
        Dim indices As TCollection(Of Integer) = Utilities.GetScrambledIntegers(ValueSets.Count)

        'copy value sets in varied order
        For n = 0 To ValueSets.Count - 1

            ' Clones are taken before the originals are cleared below.
            list.Add(CType(ValueSets(indices(n)).Clone, CircleDrillValueSet))
            exerciseItems.Add(CType(Me.Items(indices(n)).Clone, Exercise))

        Next

        'remove subsets
        ValueSets.Clear()
        Me.Items.Clear()

        'copy back in new order
        For Each vs As CircleDrillValueSet In list
            ValueSets.Add(CType(vs.Clone(), CircleDrillValueSet))
        Next

        For Each ex As Exercise In exerciseItems
            Me.Items.Add(CType(ex.Clone, Exercise))
        Next

        ' Rebuild the exercises on the reordered value sets so indexes and references match.
        CreateExercises()
        CreateStructure()
        RefreshStructure()

    End Sub

    Public Overrides Function WriteElement(ByVal writer As System.Xml.XmlTextWriter) As System.Xml.XmlTextWriter

        If writer Is Nothing Then
            Throw New ArgumentNullException("writer")
        End If

        ' ElementName, set in the constructor, is the element that the reading code matches on
        ' load.
        writer.WriteStartElement(ElementName, "http://www.zallalor.com")

        'write general properties
        writer = XmlUtilities.WriteProperties(writer, Me, "General")

        'write base class's elements
        writer = MyBase.WriteElement(writer)

        '--> write value sets
        writer.WriteStartElement("ValueSets", "http://www.zallalor.com")
        For Each Data As CircleDrillValueSet In ValueSets
            writer = Data.WriteXml(writer)
        Next
        writer.WriteEndElement()

        writer.WriteEndElement()

        Return writer

    End Function

    Public Overrides Function WriteOptions(ByVal writer As System.Xml.XmlTextWriter) As System.Xml.XmlTextWriter

        If writer Is Nothing Then
            Throw New ArgumentNullException("writer")
        End If

        'write options-only properties
        writer = XmlUtilities.WriteProperties(writer, Me, "General")

        'write base class's options
        writer = MyBase.WriteOptions(writer)

        Return writer

    End Function

    Public Overrides Sub ReadElement(ByVal iterator As System.Xml.XPath.XPathNodeIterator)

        If iterator Is Nothing = False Then

            'read general properties
            XmlUtilities.ReadProperties(iterator, Me, "General")

            'read base class's elements
            MyBase.ReadElement(iterator)

            'read value sets
            Dim nodeIterator As XPathNodeIterator = iterator.Current.SelectDescendants("ValueSets", "http://www.zallalor.com", True)
            nodeIterator.MoveNext()
            nodeIterator = nodeIterator.Current.SelectChildren(XPathNodeType.Element)

            ' Loaded sets are appended, so ValueSets is expected to be empty before reading.
            If nodeIterator.Count > 0 Then

                While nodeIterator.MoveNext()

                    Dim Data As New CircleDrillValueSet
                    Dim ni As XPathNodeIterator = nodeIterator.Current.SelectChildren(XPathNodeType.Element)

                    Data.ReadXml(ni)

                    ValueSets.Add(Data)
                End While
            End If

        End If

    End Sub

    Public Overrides Sub ReadOptions(ByVal iterator As System.Xml.XPath.XPathNodeIterator)

        If iterator Is Nothing = False Then

            'read options-only-properties
            XmlUtilities.ReadProperties(iterator, Me, "General")

            'read base class's options
            MyBase.ReadOptions(iterator)

        End If

    End Sub

    ''' <summary>
    ''' Returns the default False when the item is not a CircleDrillExercise exercise.
    ''' </summary>
    Public Overrides Function EditItem(ByVal item As Item) As Boolean

        Dim cdExercise = TryCast(item, CircleDrillExercise)
        If item IsNot Nothing AndAlso item.ItemType = Enumerations.ItemTypeEnumeration.Exercise Then
            If cdExercise IsNot Nothing Then
                Return cdExercise.Edit()
            End If
        End If

    End Function
    ''' <summary>
    ''' Clone creates a deep copy of this entire exercise set.
    ''' </summary>
    Public Overrides Function Clone() As Object

        'memberwise clone
        Dim result As CircleDrillMultiplication = CType(MemberwiseClone(), CircleDrillMultiplication)

        'deep copy
        result._valueSets = CType(ValueSets.Clone(), TCollection(Of CircleDrillValueSet))

        'base clone
        result = CType(Clone(result), CircleDrillMultiplication)

        Return result

    End Function

End Class
End Namespace
