' Builds subtraction circle drills: one circle per exercise, holding ten random values around a
' central target. The settings shown in the property grid feed GenerateNewData, which fills
' ValueSets with one CircleDrillValueSet per exercise. SetSolutions then computes the answers,
' CreateExercises wraps each set in a CircleDrillExercise, and CreateStructure and
' RefreshStructure lay the exercises out and format them. ValueSets and Items are parallel by
' index, so any code that reorders or reloads value sets has to rebuild the exercises in that
' order. The XML methods persist both the settings and the value sets, so a reopened document is
' rebuilt from the same numbers instead of being regenerated.
Imports ZallaLor.MathResourceStudio5.MyMath 
Imports System.Globalization
Imports ZallaLor.MathResourceStudio5.MyCollections
Imports ZallaLor.MathResourceStudio5.Items
Imports ZallaLor.MathResourceStudio5.DocData
Imports ZallaLor.MathResourceStudio5.Permutations
Imports System.Xml.XPath

Namespace CircleDrills
Public Class CircleDrillSubtraction
    Inherits ExerciseSet

#Region "Constants and Members"
    ''' <summary>
    ''' Holds one entry per exercise. After CreateExercises, ValueSets(n) backs Items(n).
    ''' </summary>
    Private _valueSets As New TCollection(Of CircleDrillValueSet)

    ''' <summary>
    ''' The target may be a decimal. The grid limits it to -9999 through 9999 with a validator added
    ''' in GetProperties.
    ''' </summary>
    Private _target As Decimal = 10
    Public Enum SubtractionDirectionEnumeration
        SubtractFromTarget
        SubtractTarget
    End Enum
    Private _subtractionDirection As SubtractionDirectionEnumeration = SubtractionDirectionEnumeration.SubtractFromTarget
    Private _rangeHigh As Integer = 20
    Private _rangeLow As Integer = 1
    Private _distribution As Enumerations.DistributionEnumeration = Enumerations.DistributionEnumeration.Balanced

    ''' <summary>
    ''' Declared as a String, so the literal 0 is stored as "0". The text is passed to
    ''' AcquireDecimalMultipliers when values are generated.
    ''' </summary>
    Private _decimals As String = 0

    ''' <summary>
    ''' Measured in hundredths of an inch, so the default of 300 is three inches. It is only used by
    ''' RefreshStructure.
    ''' </summary>
    Private _circleDrillDisplaySize As Integer = 300


#End Region

#Region "Properties"
    Public ReadOnly Property ValueSets As TCollection(Of CircleDrillValueSet)
        Get
            Return _valueSets
        End Get
    End Property
    <System.ComponentModel.Browsable(True)> _
    Public Property Target() As Decimal
        Get
            Return _target
        End Get
        Set(ByVal Value As Decimal)
            _target = Value
        End Set
    End Property
    <VisualHint.SmartPropertyGrid.PropertyValueDisplayedAsAttribute( _
               New String() {"Subtract From Target", "Subtract Target"}), _
           System.ComponentModel.Browsable(True)> _
    Public Property SubtractionDirection() As SubtractionDirectionEnumeration
        Get
            Return _subtractionDirection
        End Get
        Set(ByVal Value As SubtractionDirectionEnumeration)
            _subtractionDirection = Value
        End Set
    End Property
    <System.ComponentModel.Browsable(True), _
        VisualHint.SmartPropertyGrid.PropertyValidator(GetType(VisualHint.SmartPropertyGrid.PropertyValidatorMinMax), -999, 999)> _
    Public Property RangeHigh() As Integer
        Get
            Return _rangeHigh
        End Get
        Set(ByVal Value As Integer)
            _rangeHigh = Value
        End Set
    End Property
    <System.ComponentModel.Browsable(True), _
        VisualHint.SmartPropertyGrid.PropertyValidator(GetType(VisualHint.SmartPropertyGrid.PropertyValidatorMinMax), -999, 999)> _
    Public Property RangeLow() As Integer
        Get
            Return _rangeLow
        End Get
        Set(ByVal Value As Integer)
            _rangeLow = Value
        End Set
    End Property

    <System.ComponentModel.Browsable(True), _
       VisualHint.SmartPropertyGrid.PropertyValueDisplayedAsAttribute( _
              New String() {"Normal", "Balanced"})> _
    Public Property Distribution() As Enumerations.DistributionEnumeration
        Get
            Return _distribution
        End Get
        Set(ByVal Value As Enumerations.DistributionEnumeration)
            _distribution = Value
        End Set
    End Property
    <System.ComponentModel.Browsable(True), _
        System.ComponentModel.TypeConverter(GetType(Properties.TypeConverters.ConverterGeneric)), _
        System.ComponentModel.Editor(GetType(Properties.Editors.EditorDecimalPlaces), GetType(Drawing.Design.UITypeEditor))> _
    Public Property Decimals() As String
        Get
            Return _decimals
        End Get
        Set(ByVal Value As String)
            _decimals = Value
        End Set
    End Property

    ' CircleDrillDisplaySize
    <System.ComponentModel.Browsable(True), _
    VisualHint.SmartPropertyGrid.PropertyValidator(GetType(VisualHint.SmartPropertyGrid.PropertyValidatorMinMax), 100, 700)> _
Public Property CircleDrillDisplaySize() As Integer
        Get
            Return _circleDrillDisplaySize
        End Get
        Set(ByVal Value As Integer)
            _circleDrillDisplaySize = Value
        End Set
    End Property

    ''' <summary>
    ''' Adds each setting to the grid under the group returned by GetInitialProperties. Settings
    ''' that change the numbers are tagged ExerciseSetGenerate. The diameter is tagged
    ''' DocumentRefresh because it only affects formatting.
    ''' </summary>
    Public Overrides Sub GetProperties(ByVal propGrid As VisualHint.SmartPropertyGrid.PropertyGrid)
        If propGrid Is Nothing Then
            Throw New ArgumentNullException("propGrid")
        End If
        Dim item As VisualHint.SmartPropertyGrid.PropertyEnumerator = Nothing
        Dim child As VisualHint.SmartPropertyGrid.PropertyEnumerator = Nothing
        item = GetInitialProperties(propGrid)
        ' Formatted for the current culture with group separators; under en-US this reads "-9,999
        ' to 9,999".
        Dim MinTargetValue As String = (-9999).ToString("N0", CultureInfo.CurrentCulture) & _
           " to " & 9999.ToString("N0", CultureInfo.CurrentCulture)
        child = propGrid.AppendProperty(item, 3, "Subtraction Direction", Me, "SubtractionDirection", "")
        child.Property.Feel = propGrid.GetRegisteredFeel("radiobutton")
        child.Property.Value.Look = New VisualHint.SmartPropertyGrid.PropertyRadioButtonLook
        ' Gives the row one line per displayed option, so the two direction choices take two
        ' lines.
        child.Property.HeightMultiplier = child.Property.Value.GetDisplayedValues.Length
        child.Property.Comment = "Determines whether numbers are subtracted from the target number or the target number is susbtracted from the numbers."
        child.Property.Tag = Enumerations.PropertyTagEnumeration.ExerciseSetGenerate
        child = propGrid.AppendProperty(item, 1, "Target Number", Me, "Target", "")
        ' The Target property has no validator attribute, so its range is enforced here with
        ' Decimal bounds.
        child.Property.Value.Validator = New VisualHint.SmartPropertyGrid.PropertyValidatorMinMax(CDec(-9999), CDec(9999))
        child.Property.Tag = Enumerations.PropertyTagEnumeration.ExerciseSetGenerate
        child.Property.Comment = "Sets the target value in the center of the circle. Decimal values are allowed. Valid range: " & MinTargetValue


        Dim Validator As String = (-999).ToString("N0", CultureInfo.CurrentCulture) & _
           " to " & (999).ToString("N0", CultureInfo.CurrentCulture)
        child = propGrid.AppendProperty(item, 1, "Range High", Me, "RangeHigh", "")
        child.Property.Comment = "Sets the high end of the value range. Valid range: " & Validator
        child.Property.Tag = Enumerations.PropertyTagEnumeration.ExerciseSetGenerate
        child = propGrid.AppendProperty(item, 1, "Range Low", Me, "RangeLow", "")
        child.Property.Comment = "Sets the low end of the value range. Valid range: " & Validator
        child.Property.Tag = Enumerations.PropertyTagEnumeration.ExerciseSetGenerate
        child = propGrid.AppendProperty(item, 3, "Distribution", Me, "Distribution", "")
        child.Property.Feel = propGrid.GetRegisteredFeel("radiobutton")
        child.Property.Value.Look = New VisualHint.SmartPropertyGrid.PropertyRadioButtonLook
        child.Property.HeightMultiplier = child.Property.Value.GetDisplayedValues.Length
        child.Property.Comment = "Determines whether numbers have a normal or balanced distribution of values across the selected range."
        child.Property.Tag = Enumerations.PropertyTagEnumeration.ExerciseSetGenerate
        ' Decimals
        child = propGrid.AppendProperty(item, 8001, "Decimals", Me, "Decimals", "")
        child.Property.Tag = Enumerations.PropertyTagEnumeration.ExerciseSetGenerate
        child.Property.Comment = "Sets the number of decimal places in each number."

        child = propGrid.AppendProperty(item, 5, "Drill Diameter", Me, "CircleDrillDisplaySize", "")
        child.Property.Feel = propGrid.GetRegisteredFeel("editupdown")
        child.Property.Tag = Enumerations.PropertyTagEnumeration.DocumentRefresh
        child.Property.Comment = "Sets the diameter of the circle drill in 100ths of an inch (25 = 1/4 inch, 40 = 1 cm). Valid values: 100 - 700."

        GetFinalProperties(propGrid)

    End Sub
#End Region

#Region "Constructors"
    ''' <summary>
    ''' ElementName becomes the XML element name in WriteElement. The defaults are two exercises and
    ''' no answer bank.
    ''' </summary>
    Public Sub New()
        ElementName() = "CircleDrills.CircleDrillSubtraction"
        MyBase.Name = "Circle Drills Subtraction"
        NumberOfExercises = 2
        Instructions.Text = "Subtract."

        HasAnswerBank = False
    End Sub
#End Region

#Region "Methods"

    ''' <summary>
    ''' The order matters: values must exist before solutions are computed, exercises wrap the value
    ''' sets, and structure is built from the exercises.
    ''' </summary>
    Public Overrides Sub ExerciseSetGenerate()
        GenerateNewData()
        SetSolutions()
        CreateExercises()
        CreateStructure()
        MyBase.ExerciseSetGenerate()
    End Sub
    ''' <summary>
    ''' After a load, ValueSets already comes from XML, so everything is rebuilt from it without
    ''' generating new data.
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
        RefreshStructure()
    End Sub
    ''' <summary>
    ''' Only the answers are recomputed. The existing values and exercises are kept.
    ''' </summary>
    Public Overrides Sub ExerciseSetUpdate()
        SetSolutions()
        MyBase.ExerciseSetUpdate()
    End Sub
    ''' <summary>
    ''' Draws ten values per exercise from the range, using the chosen distribution, and scales each
    ''' by a randomly picked decimal multiplier. It tries to keep the ten values in one circle
    ''' distinct.
    ''' </summary>
    Public Overrides Sub GenerateNewData()
        Dim low As Integer = RangeLow
        Dim high As Integer = RangeHigh
        low = MyMath.Utilities.CheckMinValue(low, high)

        Dim floatingRanges As TCollection(Of DigitRange) = MyMath.Utilities.SetRanges(low, high)
        Dim mults() As Decimal = MyMath.Utilities.AcquireDecimalMultipliers(Decimals, 100)

        Dim isOpen As Boolean = True
        Dim newValue As Decimal
        Dim iterations, n, f As Integer

        Dim values() As Decimal = Nothing
        ' The previous sets are discarded, so generating always replaces every exercise.
        ValueSets.Clear()
        DuplicateCount = 0
        For n = 0 To NumberOfExercises - 1
            Dim valSet As New CircleDrillValueSet

            valSet.Target = Target
            valSet.SubractionDirection = SubtractionDirection
            values = Nothing
            For f = 0 To 9
                isOpen = True
                ' Makes up to 101 attempts to find a value not already in this circle. The first
                ' distinct value ends the search.
                For iterations = 0 To 100
                    newValue = MyMath.Utilities.GetDistributedRandomInteger(low, high, Distribution, floatingRanges)
                    newValue *= mults(MyMath.Utilities.GetRandomCounter100)
                    If Not IsDuplicate(newValue, values) Then
                        ' ReDim Preserve grows the array to f + 1 slots and keeps the earlier
                        ' values.
                        ReDim Preserve values(f)
                        values(f) = newValue
                        isOpen = False
                        Exit For
                    End If
                Next iterations
                ' If all 101 attempts hit duplicates, the last candidate is kept anyway. A range
                ' with fewer than ten distinct values, such as 1 to 5 with whole numbers, still
                ' fills ten slots, just with repeats.
                If isOpen Then
                    ReDim Preserve values(f)
                    values(f) = newValue
                End If
            Next f
            valSet.AddValues(values)

            ValueSets.Add(valSet)
        Next n

    End Sub

    ''' <summary>
    ''' Does a linear scan of the values already drawn. A Nothing array means the first value is
    ''' being drawn and cannot be a duplicate. When no match is found, the function ends with the
    ''' default False.
    ''' </summary>
    Private Shared Function IsDuplicate(ByVal newValue As Decimal, ByVal values() As Decimal) As Boolean
        If values IsNot Nothing Then
            Dim f As Integer
            For f = 0 To values.Length - 1
                If newValue = values(f) Then Return True
            Next f
        End If

    End Function
    ''' <summary>
    ''' Sets the operation before calculating, so each solution combines the target and values by
    ''' subtraction in the direction stored on that set.
    ''' </summary>
    Private Sub SetSolutions()
        Dim valuSet As CircleDrillValueSet
        For Each valuSet In ValueSets
            valuSet.Operation = Enumerations.MathOperationEnumeration.Subtraction
            valuSet.CalculateSolution()
        Next valuSet
    End Sub
    ''' <summary>
    ''' Clears Items and rebuilds it. ExerciseIndex = n ties each exercise to its value set's
    ''' position.
    ''' </summary>
    Public Sub CreateExercises()
        Me.Items.Clear()
        ' we need a way to address the answers.

        Dim n As Integer
        Dim exercise As CircleDrillExercise
        For n = 0 To ValueSets.Count - 1
            exercise = New CircleDrillExercise(ValueSets(n), Enumerations.MathOperationEnumeration.Subtraction)
            exercise.ExerciseIndex = n
            Me.Items.Add(exercise)
        Next n
    End Sub
    Public Sub CreateStructure()
        Dim exercise As Exercise
        For Each exercise In Me.Items
            exercise.CreateStructure()

        Next exercise
    End Sub
    ''' <summary>
    ''' Every item is cast to CircleDrillExercise. The current fonts, colors and diameter are
    ''' applied before CalculateDimensions, so the measurements reflect the new formatting.
    ''' </summary>
    Public Sub RefreshStructure()
        Dim exercise As CircleDrillExercise
        For Each exercise In Me.Items
            exercise.RefreshStructureFormat(Appearance.MyFont, Appearance.MyColor, Appearance.MyKeyColor, Me.CircleDrillDisplaySize)
            exercise.RefreshExerciseNumber(Numbering.MyFont, Numbering.MyColor)
            exercise.CalculateDimensions()
        Next exercise
    End Sub

    ''' <summary>
    ''' scrambled(n) gives the source index for position n. With two exercises and scrambled = {1,
    ''' 0}, the two drills swap. Value sets and exercises are copied in permuted order, the live
    ''' collections are cleared, and then they are refilled with further clones.
    ''' </summary>
    Public Overrides Sub Shuffle()
        Dim scrambled As TCollection(Of Integer) = MyMath.Utilities.GetScrambledIntegers(ValueSets.Count)

        ' copy the structures
        Dim newValueSets As New TCollection(Of CircleDrillValueSet)
        Dim newStructure As New ItemCollection
        Dim n As Integer
        For n = 0 To ValueSets.Count - 1
            ' Both collections are copied with the same scrambled index, so each value set stays
            ' paired with its exercise.
            newValueSets.Add(CType(ValueSets(scrambled(n)).Clone, CircleDrillValueSet))
            newStructure.Add(CType(Items(scrambled(n)).Clone, Exercise))
        Next n

        ' Now clear the structures
        ValueSets.Clear()
        Items.Clear()

        ' add the items back in
        For Each valuSet As CircleDrillValueSet In newValueSets
            ValueSets.Add(CType(valuSet.Clone, CircleDrillValueSet))
        Next valuSet


        For Each exercise As Exercise In newStructure
            Items.Add(CType(exercise.Clone, Exercise))
        Next exercise

        ' Rebuild the exercises on the reordered value sets so indexes and references match.
        CreateExercises()
        CreateStructure()
        RefreshStructure()

    End Sub


#Region "Read Write XML"
    ''' <summary>
    ''' Writes one element named by ElementName. It contains the General settings, the base class
    ''' content, and a ValueSets child with each set in collection order; ReadElement expects this
    ''' layout.
    ''' </summary>
    Public Overrides Function WriteElement(ByVal writer As System.Xml.XmlTextWriter) As System.Xml.XmlTextWriter
        If writer Is Nothing Then
            Throw New ArgumentNullException("writer")
        End If
        writer.WriteStartElement(ElementName, "http://www.zallalor.com")
        ' Write General Element
        writer = XmlUtilities.WriteProperties(writer, Me, "General")
        ' Write Base Element
        writer = MyBase.WriteElement(writer)
        ' Write circleDrill specific properties
        ' Write Value Sets
        writer.WriteStartElement("ValueSets", "http://www.zallalor.com")
        Dim circleDrillValueSet As CircleDrillValueSet
        For Each circleDrillValueSet In Me.ValueSets
            writer = circleDrillValueSet.WriteXml(writer)
        Next circleDrillValueSet
        writer.WriteEndElement()
        ' The first WriteEndElement closed ValueSets; this one closes the outer element.
        writer.WriteEndElement() ' end of exercise
        Return writer

    End Function
    ''' <summary>
    ''' Options carry only the settings, not the generated value sets.
    ''' </summary>
    Public Overrides Function WriteOptions(ByVal writer As System.Xml.XmlTextWriter) As System.Xml.XmlTextWriter
        If writer Is Nothing Then
            Throw New ArgumentNullException("writer")
        End If
        writer = XmlUtilities.WriteProperties(writer, Me, "General")
        writer = MyBase.WriteOptions(writer)
        Return writer
    End Function
    ''' <summary>
    ''' Reads the settings and base content, then finds the first ValueSets descendant. Each child
    ''' element of it becomes a new value set, read from its own child elements. The sets are
    ''' appended to ValueSets, which is not cleared here. A Nothing iterator is ignored.
    ''' </summary>
    Public Overrides Sub ReadElement(ByVal iterator As XPathNodeIterator)
        If Not iterator Is Nothing Then
            XmlUtilities.ReadProperties(iterator, Me, "General")
            MyBase.ReadElement(iterator)
            Dim node As XPathNodeIterator = iterator.Current.SelectDescendants("ValueSets", "http://www.zallalor.com", True)
            ' Moves onto the first match so Current refers to the ValueSets element.
            node.MoveNext()
            node = node.Current.SelectChildren(XPathNodeType.Element)
            If node.Count > 0 Then
                Dim circleDrillValueSet As CircleDrillValueSet
                Dim iter As XPathNodeIterator
                While node.MoveNext
                    circleDrillValueSet = New CircleDrillValueSet
                    iter = node.Current.SelectChildren(XPathNodeType.Element)
                    circleDrillValueSet.ReadXml(iter)
                    ValueSets.Add(circleDrillValueSet)
                End While
            End If
        End If

    End Sub
    ''' <summary>
    ''' Mirrors WriteOptions by reading only the General settings and the base options.
    ''' </summary>
    Public Overrides Sub ReadOptions(ByVal iterator As XPathNodeIterator)
        If Not iterator Is Nothing Then
            XmlUtilities.ReadProperties(iterator, Me, "General")
            MyBase.ReadOptions(iterator)
        End If
    End Sub
#End Region

    ''' <summary>
    ''' Returns False for Nothing, for a non-exercise item, or for an exercise that is not a circle
    ''' drill. Otherwise it returns the result of that exercise's Edit.
    ''' </summary>
    Public Overrides Function EditItem(ByVal item As Items.Item) As Boolean

        If item Is Nothing Then Return False
        If item.ItemType <> Enumerations.ItemTypeEnumeration.Exercise Then Return False
        Dim exercise As CircleDrillExercise = TryCast(item, CircleDrillExercise)
        If exercise Is Nothing Then Return False

        Return exercise.Edit()

    End Function

    ''' <summary>
    ''' MemberwiseClone would leave both objects sharing one collection, so ValueSets is cloned
    ''' separately. The copy is then passed through the Clone(exercise) overload.
    ''' </summary>
    Public Overrides Function Clone() As Object
        Dim exercise As CircleDrillSubtraction = CType(Me.MemberwiseClone, CircleDrillSubtraction)
        exercise._valueSets = CType(Me.ValueSets.Clone, TCollection(Of CircleDrillValueSet))
        exercise = CType(Clone(exercise), CircleDrillSubtraction)
        Return exercise
    End Function
#End Region


End Class
End Namespace
