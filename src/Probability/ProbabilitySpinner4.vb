' Holds the settings for a spinner probability exercise set, generates its random numbers and
' builds one exercise per value set. GenerateNewData fills ValueSets with one
' ProbabilitySpinner4ValueSet per exercise, each carrying Target and ten random values.
' SetSolutions computes each set's solutions, CreateExercises wraps each set in a
' ProbabilitySpinner4Exercise inside the base Items collection, and CreateStructure and
' RefreshStructure lay them out. ValueSets and Items run in parallel, item i being built from
' value set i. The options are shown in a SmartPropertyGrid, and the value sets are saved as XML
' so that SetupAfterOpen can rebuild a loaded document without new numbers.
Imports System.Globalization

Imports BugzScoutDotNet

Imports VisualHint.SmartPropertyGrid

Imports ZallaLor.MathResourceStudio5.Enumerations
Imports ZallaLor.MathResourceStudio5.Items
Imports ZallaLor.MathResourceStudio5.MyCollections
Imports ZallaLor.MathResourceStudio5.MyMath

Namespace Probability
Public Class ProbabilitySpinner4
    Inherits DocData.ExerciseSet

#Region "Constructor"
    ''' <summary>
    ''' Sets the base class identity and defaults: two exercises and no answer bank. ElementName is
    ''' also the XML element name that WriteElement writes.
    ''' </summary>
    Public Sub New()
        Me.ElementName = "Probability.ProbabilitySpinner4"
        Me.Name = "Probability with Spinner"
        Me.NumberOfExercises = 2
        Me.Instructions.Text = "Calculate the probability for the following:"
        Me.HasAnswerBank = False
    End Sub

#End Region

#Region "Properties"
    ''' <summary>
    ''' Live list of generated value sets, one per exercise. The read-only property returns this
    ''' same collection, so a caller that clears it or adds to it changes the set directly.
    ''' </summary>
    Private _valueSets As New TCollection(Of ProbabilitySpinner4ValueSet)
    Public ReadOnly Property ValueSets() As TCollection(Of ProbabilitySpinner4ValueSet)
        Get
            Return Me._valueSets
        End Get
    End Property

    ''' <summary>
    ''' GenerateNewData copies Target into each new value set, and solutions read the set's copy. A
    ''' later change here reaches the sets only after generating again.
    ''' </summary>
    Private _target As Decimal = 10
    <System.ComponentModel.Browsable(True)> _
    Public Property Target() As Decimal
        Get
            Return Me._target
        End Get
        Set(ByVal value As Decimal)
            Me._target = value
        End Set
    End Property

    ''' <summary>
    ''' Upper bound for the random integers. GenerateNewData first passes it with RangeLow to
    ''' CheckMinValue, so an inverted pair is handled there and not by these properties.
    ''' </summary>
    Private _rangeHigh As Integer = 20
    <System.ComponentModel.Browsable(True), _
PropertyValidator(GetType(VisualHint.SmartPropertyGrid.PropertyValidatorMinMax), New Object() {-999, 999})> _
    Public Property RangeHigh() As Integer
        Get
            Return Me._rangeHigh
        End Get
        Set(ByVal value As Integer)
            Me._rangeHigh = value
        End Set
    End Property

    Private _rangeLow As Integer = 1
    <System.ComponentModel.Browsable(True), _
PropertyValidator(GetType(VisualHint.SmartPropertyGrid.PropertyValidatorMinMax), New Object() {-999, 999})> _
    Public Property RangeLow() As Integer
        Get
            Return Me._rangeLow
        End Get
        Set(ByVal value As Integer)
            Me._rangeLow = value
        End Set
    End Property

    ''' <summary>
    ''' The attribute supplies the two labels shown in the grid, and GetProperties uses their count
    ''' to set the height of this row.
    ''' </summary>
    Private _distribution As DistributionEnumeration = DistributionEnumeration.Balanced
    <PropertyValueDisplayedAs(New String() {"Normal", "Balanced"}), _
     System.ComponentModel.Browsable(True)> _
    Public Property Distribution() As DistributionEnumeration
        Get
            Return Me._distribution
        End Get
        Set(ByVal value As DistributionEnumeration)
            Me._distribution = value
        End Set
    End Property

    ''' <summary>
    ''' Number of decimal places, kept as a string and edited through a custom editor and converter.
    ''' GenerateNewData passes it unchanged to AcquireDecimalMultipliers, and the default is the
    ''' string "0".
    ''' </summary>
    Private _decimals As String = CStr(0)
    <System.ComponentModel.Browsable(True), _
     System.ComponentModel.Editor(GetType(Properties.Editors.EditorDecimalPlaces), _
                GetType(System.Drawing.Design.UITypeEditor)), _
            System.ComponentModel.TypeConverter( _
                GetType(Properties.TypeConverters.ConverterGeneric))> _
    Public Property Decimals() As String
        Get
            Return Me._decimals
        End Get
        Set(ByVal value As String)
            Me._decimals = value
        End Set
    End Property

    ''' <summary>
    ''' Spinner diameter in hundredths of an inch, held to 100 to 700 by the validator. In this
    ''' class it is read only by RefreshStructure for layout, never by GenerateNewData.
    ''' </summary>
    Private _circleDrillDisplaySize As Integer = 300
    <System.ComponentModel.Browsable(True), _
    PropertyValidator(GetType(VisualHint.SmartPropertyGrid.PropertyValidatorMinMax), _
                      New Object() {100, 700})> _
    Public Property CircleDrillDisplaySize() As Integer
        Get
            Return Me._circleDrillDisplaySize
        End Get
        Set(ByVal value As Integer)
            Me._circleDrillDisplaySize = value
        End Set
    End Property

    ''' <summary>
    ''' Adds this set's options between the base class's initial and final rows.
    ''' GetInitialProperties returns the category that every row here is appended to, so it must run
    ''' first.
    ''' </summary>
    Public Overrides Sub GetProperties(ByVal propGrid As PropertyGrid)
        If propGrid Is Nothing Then
            Throw New ArgumentNullException("propGrid")
        End If

        Dim catExerciseSet As PropertyEnumerator = Nothing
        Dim current As PropertyEnumerator = Nothing

        catExerciseSet = MyBase.GetInitialProperties(propGrid)


        ' Label text built with the current culture's digit grouping, for example -9,999 to 9,999
        ' in an English culture. It is reused below with the narrower range for the two range
        ' rows.
        Dim allowableRange As String = (-9999).ToString("N0", _
                                                                    CultureInfo.CurrentCulture) & " to " & (9999).ToString("N0", _
                                                                                              CultureInfo.CurrentCulture)

        'Target
        current = propGrid.AppendProperty( _
                       catExerciseSet, _
                                            1, _
                                            "Target Number", _
                                            Me, _
                                            "Target", _
                                            "")

        ' The Target limit is set here by a grid validator rather than by an attribute, so this
        ' validator and the row's comment text must be changed together.
        current.Property.Value.Validator = New VisualHint.SmartPropertyGrid.PropertyValidatorMinMax(-9999D, 9999D)
        current.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate
        current.Property.Comment = "Sets the target value in the center of the circle. Decimal values " & _
                                "are allowed. " & _
                                "Valid range: " & allowableRange

        ' Reassigned for RangeHigh and RangeLow to match their attribute validators of -999 to
        ' 999.
        allowableRange = (-999).ToString("N0", _
                                                                          CultureInfo.CurrentCulture) & " to " & (999).ToString("N0", _
                                                                                                                    CultureInfo.CurrentCulture)
        'RangeHigh
        current = propGrid.AppendProperty( _
                       catExerciseSet, _
                           1, _
                           "Range High", _
                           Me, _
                           "RangeHigh", _
                           "")
        current.Property.Comment = "Sets the high end of the value range. " & _
               "Valid range: " & allowableRange
        current.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate

        'RangeLow
        current = propGrid.AppendProperty( _
               catExerciseSet, _
                   1, _
                   "Range Low", _
                   Me, _
                   "RangeLow", _
                   "")
        current.Property.Comment = "Sets the low end of the value range. " & _
               "Valid range: " & allowableRange
        current.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate

        'distribution
        current = propGrid.AppendProperty( _
                                    catExerciseSet, _
                                    3, _
                                    "Distribution", _
                                    Me, _
                                    "Distribution", _
                                    "")
        current.Property.Feel = propGrid.GetRegisteredFeel("radiobutton")
        current.Property.Value.Look = New VisualHint.SmartPropertyGrid.PropertyRadioButtonLook
        ' Gives the radio-button row one line per displayed value, two for Normal and Balanced.
        current.Property.HeightMultiplier = current.Property.Value.GetDisplayedValues.Length

        current.Property.Comment = "Determines whether numbers have a normal or " & _
                "balanced distribution of values across the selected range."
        current.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate

        'decimals
        current = propGrid.AppendProperty(catExerciseSet, _
                                           8001, _
                                           "Decimals", _
                                           Me, _
                                           "Decimals", _
                                           "")
        current.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate
        current.Property.Comment = "Sets the number of decimal places in each number."

        ' The diameter row uses an up-down editor and a different tag from the other rows, because
        ' the diameter feeds layout rather than number generation.
        current = propGrid.AppendProperty(catExerciseSet, _
                                    5, _
                                    "Drill Diameter", _
                                    Me, _
                                    "CircleDrillDisplaySize", _
                                    "")
        current.Property.Feel = propGrid.GetRegisteredFeel("editupdown")
        current.Property.Tag = PropertyTagEnumeration.DocumentRefresh
        current.Property.Comment = "Sets the diameter of the circle drill in " & _
                                   "100ths of an inch (25 = 1/4 inch, 40 = " & _
                                   "1 cm). Valid values: 100 - 700."

        MyBase.GetFinalProperties(propGrid)
    End Sub

#End Region

#Region "Methods"

    ''' <summary>
    ''' Full rebuild: new numbers, then their solutions, then exercise objects from the value sets,
    ''' then their structure. Each step uses the previous step's output, so the order must stay as
    ''' it is.
    ''' </summary>
    Public Overrides Sub ExerciseSetGenerate()
        GenerateNewData()
        SetSolutions()
        CreateExercises()
        CreateStructure()
        MyBase.ExerciseSetGenerate()
    End Sub

    ''' <summary>
    ''' Runs after loading: ReadElement has already restored ValueSets, so no numbers are
    ''' regenerated. Solutions and exercises are rebuilt from the stored values and then formatted
    ''' with the current appearance.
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
    ''' Recomputes solutions from the existing values only. Exercises and layout are left unchanged.
    ''' </summary>
    Public Overrides Sub ExerciseSetUpdate()
        SetSolutions()
        MyBase.ExerciseSetUpdate()
    End Sub

    ''' <summary>
    ''' Each value is a distributed random integer in the range times a randomly chosen decimal
    ''' multiplier. It is retried until it does not repeat an earlier value.
    ''' </summary>
    Public Overrides Sub GenerateNewData()
        Dim rangeHigh As Integer = Me.RangeHigh
        Dim rangeLow As Integer = Me.RangeLow
        Dim difficultyRanges As TCollection(Of DigitRange)
        Dim values() As Decimal = Nothing
        Dim newValue As Decimal
        Dim isOk As Boolean
        Dim multipliers() As Decimal

        'Step 1: Check Min Max values 
        'Make sure min value is less than max value.
        rangeLow = MyMath.Utilities.CheckMinValue(rangeLow, rangeHigh)

        'Step 2: Set the difficulty range collection.
        difficultyRanges = MyMath.Utilities.SetRanges(rangeLow, rangeHigh)

        'Step 3: Get multipliers. Each value will be a random multiplier of 100
        ' 0 - 1.00
        multipliers = MyMath.Utilities.AcquireDecimalMultipliers(Decimals, 100)

        ' Generation replaces every existing set. DuplicateCount is reset here, and nothing in
        ' this method raises it again.
        Me.ValueSets.Clear()
        Me.DuplicateCount = 0

        Dim newValueSet As ProbabilitySpinner4ValueSet

        ' values is not reset between sets. The first pick of a later set is therefore compared
        ' with the previous set's ten values before ReDim Preserve trims the array to one element.
        For i As Integer = 0 To Me.NumberOfExercises - 1
            newValueSet = New ProbabilitySpinner4ValueSet
            newValueSet.Target = Me.Target
            For j As Integer = 0 To 9
                isOk = True
                ' k runs from 0 to 100 inclusive, which gives 101 tries to find a value that is
                ' not already in the set.
                For k As Integer = 0 To 100
                    'pick a number between the high and low parameters
                    newValue = CDec(MyMath.Utilities.GetDistributedRandomInteger(rangeLow, _
                                                      rangeHigh, _
                                                      Distribution, _
                                                      difficultyRanges))
                    ' GetRandomCounter100 chooses the multiplier index, so its result must stay
                    ' within the multipliers array. For example, an integer 7 and a multiplier of
                    ' 0.25 give 1.75.
                    newValue = newValue * multipliers(MyMath.Utilities.GetRandomCounter100)

                    If Me.IsDuplicate(newValue, values) = False Then
                        ReDim Preserve values(j)
                        values(j) = newValue
                        isOk = False
                        Exit For
                    End If
                Next
                ' isOk stays True only if all 101 tries were duplicates. The last candidate is
                ' then stored anyway, so each set still gets ten values.
                If isOk = True Then
                    ReDim Preserve values(j)
                    values(j) = newValue
                End If
            Next
            ' The set keeps this array reference. Later writes happen only after ReDim Preserve
            ' has allocated a new array, so the array this set holds is not changed by them.
            newValueSet.AddValues(values)
            Me.ValueSets.Add(newValueSet)
        Next
    End Sub

    ''' <summary>
    ''' A linear scan in which a Nothing array means there is nothing to compare. With no match, the
    ''' function falls through and returns the Boolean default, False.
    ''' </summary>
    Private Shared Function IsDuplicate(ByVal newValue As Decimal, _
                                        ByVal values() As Decimal) As Boolean
        If values Is Nothing = False Then
            For i As Integer = 0 To values.Length - 1
                If newValue = values(i) Then
                    Return True
                End If
            Next
        End If
    End Function

    'need to set solutions with value sets that have a difficulty change
    Private Sub SetSolutions()
        ' Forces addition for every set, so each solution is Target plus value: Target 10 and
        ' value 1.75 give 11.75. Any earlier Operation is overwritten.
        For Each valueSet As ProbabilitySpinner4ValueSet In Me.ValueSets
            valueSet.Operation = 0
            valueSet.CalculateSolution()
        Next

    End Sub

    ''' <summary>
    ''' Rebuilds Items in the same order as ValueSets. Each exercise holds the value set object
    ''' itself, and EditItem uses ExerciseIndex to address the answer bank.
    ''' </summary>
    Public Sub CreateExercises()
        Dim exercise As ProbabilitySpinner4Exercise

        MyBase.Items.Clear()
        For i As Integer = 0 To Me.ValueSets.Count - 1
            exercise = New ProbabilitySpinner4Exercise(Me.ValueSets.Item(i), 0)
            exercise.ExerciseIndex = i
            MyBase.Items.Add(exercise)
        Next
    End Sub

    Public Sub CreateStructure()
        For Each exercise As Exercise In MyBase.Items
            exercise.CreateStructure()
        Next
    End Sub

    Public Sub RefreshStructure()

        ' The loop variable casts every item to ProbabilitySpinner4Exercise, so Items must hold
        ' only these exercises, which CreateExercises and Shuffle ensure.
        For Each exercise As ProbabilitySpinner4Exercise In MyBase.Items
            exercise.RefreshStructureFormat(Me.Appearance.MyFont, _
                                   Me.Appearance.MyColor, _
                                   Me.Appearance.MyKeyColor, _
                                   Me.CircleDrillDisplaySize)
            exercise.RefreshExerciseNumber(Me.Numbering.MyFont, _
                                           Me.Numbering.MyColor)
            exercise.CalculateDimensions()
        Next
    End Sub

    ''' <summary>
    ''' Reorders value sets and exercises with one scrambled index list, so item i and value set i
    ''' stay paired. Both clone types are MemberwiseClone copies, so an exercise still points at the
    ''' value set object it held before the shuffle and keeps its old ExerciseIndex.
    ''' </summary>
    Public Overrides Sub Shuffle()
        Dim newItems As New TCollection(Of ProbabilitySpinner4ValueSet)
        Dim newOperations As New ItemCollection
        Dim scrambledIntegers As TCollection(Of Integer)

        scrambledIntegers = MyMath.Utilities.GetScrambledIntegers(Me.ValueSets.Count)

        For i As Integer = 0 To Me.ValueSets.Count - 1
            newItems.Add(DirectCast(Me.ValueSets.Item(scrambledIntegers.Item(i)).Clone, ProbabilitySpinner4ValueSet))

            newOperations.Add(DirectCast(Me.Items.Item(scrambledIntegers.Item(i)).Clone, Exercise))
        Next

        Me.ValueSets.Clear()
        Me.Items.Clear()

        For Each newitem As ProbabilitySpinner4ValueSet In newItems
            Me.ValueSets.Add(DirectCast(newitem.Clone, ProbabilitySpinner4ValueSet))
        Next
        For Each item As Exercise In newOperations
            Me.Items.Add(DirectCast(item.Clone, Exercise))
        Next

    End Sub

#Region "Read and Write"

    ''' <summary>
    ''' Nests the General options, the base content and a ValueSets element with one child per set
    ''' inside ElementName. The two closing calls end ValueSets and then the outer element, and
    ''' ReadElement expects this nesting.
    ''' </summary>
    Public Overrides Function WriteElement(ByVal writer As System.Xml.XmlTextWriter) As System.Xml.XmlTextWriter
        If writer Is Nothing Then
            Throw New ArgumentNullException("writer")
        End If

        writer.WriteStartElement(Me.ElementName, "http://www.zallalor.com")
        writer = XmlUtilities.WriteProperties(writer, Me, "General")
        writer = MyBase.WriteElement(writer)
        writer.WriteStartElement("ValueSets", "http://www.zallalor.com")

        For Each valueSet As ProbabilitySpinner4ValueSet In Me.ValueSets
            writer = valueSet.WriteXml(writer)
        Next
        writer.WriteEndElement()
        writer.WriteEndElement()

        Return writer
    End Function

    ''' <summary>
    ''' Options-only form: the same General properties and base options, with no value sets.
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
    ''' Finds the first ValueSets descendant and passes each child element's own children to a new
    ''' value set. Sets are appended without clearing ValueSets first, and SetupAfterOpen later
    ''' rebuilds solutions and exercises from them.
    ''' </summary>
    Public Overrides Sub ReadElement(ByVal iterator As System.Xml.XPath.XPathNodeIterator)
        If iterator Is Nothing = False Then
            XmlUtilities.ReadProperties(iterator, Me, "General")
            MyBase.ReadElement(iterator)

            'valueSets
            Dim valueSetIterator As System.Xml.XPath.XPathNodeIterator
            Dim newValueSet As ProbabilitySpinner4ValueSet

            valueSetIterator = iterator.Current.SelectDescendants( _
                        "ValueSets", _
                        "http://www.zallalor.com", _
                        True)
            valueSetIterator.MoveNext()
            valueSetIterator = valueSetIterator.Current.SelectChildren(Xml.XPath.XPathNodeType.Element)
            If valueSetIterator.Count > 0 Then
                Do While valueSetIterator.MoveNext
                    newValueSet = New ProbabilitySpinner4ValueSet
                    newValueSet.ReadXml(valueSetIterator.Current.SelectChildren(Xml.XPath.XPathNodeType.Element))
                    Me.ValueSets.Add(newValueSet)
                Loop
            End If
        End If
    End Sub

    Public Overrides Sub ReadOptions(ByVal iterator As System.Xml.XPath.XPathNodeIterator)
        If iterator Is Nothing = False Then
            XmlUtilities.ReadProperties(iterator, Me, "General")
            MyBase.ReadOptions(iterator)
        End If
    End Sub

    ''' <summary>
    ''' Handles only exercise items. When the exercise's Edit reports a change, the answer bank
    ''' entry at its ExerciseIndex is replaced with the new formatted solution, and in every other
    ''' case the default False is returned.
    ''' </summary>
    Public Overrides Function EditItem(ByVal item As Items.Item) As Boolean
        If item Is Nothing = False Then
            If item.ItemType = ItemTypeEnumeration.Exercise Then
                Dim exercise As ProbabilitySpinner4Exercise = CType(item, ProbabilitySpinner4Exercise)
                If exercise.Edit = True Then
                    Me.AnswerBank.ChangeAnswerBank(exercise.ExerciseIndex, exercise.AcquireFormattedSolution)
                    Return True
                End If
            End If
        End If
    End Function

    ''' <summary>
    ''' MemberwiseClone copies every field, and _valueSets is then replaced with a cloned collection
    ''' so the copy does not share the list object. The base Clone then finishes the inherited state
    ''' on the same new object.
    ''' </summary>
    Public Overrides Function Clone() As Object
        Dim newObject As ProbabilitySpinner4 = CType(Me.MemberwiseClone, ProbabilitySpinner4)

        newObject._valueSets = CType(Me.ValueSets.Clone, TCollection(Of ProbabilitySpinner4ValueSet))

        newObject = CType(MyBase.Clone(newObject), ProbabilitySpinner4)

        Return newObject
    End Function

#End Region

#End Region

End Class
End Namespace
