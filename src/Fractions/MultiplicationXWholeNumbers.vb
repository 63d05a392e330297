#Region "Imports statements"
Option Strict On
Option Explicit On
Imports ZallaLor.MathResourceStudio5.Enumerations
Imports ZallaLor.MathResourceStudio5.MyMath
Imports ZallaLor.MathResourceStudio5.MyCollections
Imports ZallaLor.MathResourceStudio5.Fractions
Imports ZallaLor.MathResourceStudio5.DocData
Imports ZallaLor.MathResourceStudio5.Items
Imports ZallaLor.MathResourceStudio5.Properties.Editors
Imports ZallaLor.MathResourceStudio5.Properties.TypeConverters
Imports VisualHint.SmartPropertyGrid
Imports System.ComponentModel
Imports System.Globalization
Imports System.Xml
Imports System.Xml.XPath
#End Region

Namespace Fractions
Public Class MultiplicationXWholeNumbers
    Inherits ExerciseSet

#Region "Private and Public Variables declarations"

    Private _valueSets As New TCollection(Of MultiplicationXWholeNumbersValueSet)
    Private _task As MultiplicationTaskEnumeration = MultiplicationTaskEnumeration.FractionsOfWholeNumbers
    ''' <summary>
    ''' The denominators are stored as a pipe-separated list.
    ''' </summary>
    Private _denominators As String = "3|4|5|6|8"
    Private _rangeHigh As Integer = 9
    Private _rangeLow As Integer = 1
    ''' <summary>
    ''' Defaults to 0, which gives an empty rounding list.
    ''' </summary>
    Private _rounding As RoundingEnumerations
    Private _noRemainders As Boolean

#End Region

#Region "Properties declarations"

    Public ReadOnly Property ValueSets() As TCollection(Of MultiplicationXWholeNumbersValueSet)

        Get
            Return _valueSets
        End Get
    End Property

    <Browsable(True)> _
    <PropertyValueDisplayedAs("Fractions of Whole Numbers", "Whole Numbers by Fractions", "Mixed")> _
    Public Property Task() As MultiplicationTaskEnumeration

        Get
            Return _task
        End Get

        Set(ByVal value As MultiplicationTaskEnumeration)
            _task = value
        End Set
    End Property

    <Browsable(True), _
    Editor(GetType(EditorDenominators), GetType(System.Drawing.Design.UITypeEditor)), _
    TypeConverter(GetType(ConverterGeneric))> _
    Public Property Denominators() As String

        Get
            Return _denominators
        End Get

        Set(ByVal value As String)
            _denominators = value
        End Set
    End Property

    <PropertyValidator(GetType(PropertyValidatorMinMax), 1, 99999), _
    Browsable(True)> _
    Public Property RangeHigh() As Integer

        Get
            Return _rangeHigh
        End Get

        Set(ByVal value As Integer)
            _rangeHigh = value
        End Set
    End Property

    <PropertyValidator(GetType(PropertyValidatorMinMax), 1, 99999), _
    Browsable(True)> _
    Public Property RangeLow() As Integer
        Get
            Return _rangeLow
        End Get

        Set(ByVal value As Integer)
            _rangeLow = value
        End Set
    End Property

    <Browsable(True), _
    PropertyValueDisplayedAs("Tens (10)", "Hundreds (100)", "Thousands (1000)", "Ten Thousands (10000)")> _
    Public Property Rounding() As RoundingEnumerations

        Get
            Return _rounding
        End Get

        Set(ByVal value As RoundingEnumerations)
            _rounding = value
        End Set
    End Property

    <Browsable(True), _
    PropertyValueDisplayedAs("", "")> _
    Public Property NoRemainders() As Boolean

        Get
            Return _noRemainders
        End Get

        Set(ByVal value As Boolean)
            _noRemainders = value
        End Set
    End Property

#End Region

#Region "Methods declarations"

#Region "Overridden Methods"

    Public Overrides Sub GetProperties(ByVal propGrid As VisualHint.SmartPropertyGrid.PropertyGrid)
        Dim initPropEnum, prop, subProp As PropertyEnumerator

        If propGrid Is Nothing Then Throw New ArgumentNullException("propGrid")

        '------------------------------------------------------------------------------
        ' Return the properties that were declared in the base ExerciseSet class.
        initPropEnum = GetInitialProperties(propGrid)

        '------------------------------------------------------------------------------
        prop = propGrid.AppendProperty(initPropEnum, 2, "Answer Lines", Me, "AnswerLine", "")
        prop.Property.Feel = propGrid.GetRegisteredFeel("checkbox")
        prop.Property.Value.Look = New PropertyCheckboxLook
        ' Answer Lines is tagged DocumentRefresh, unlike the settings below, which are tagged
        ' ExerciseSetGenerate.
        prop.Property.Tag = PropertyTagEnumeration.DocumentRefresh
        prop.Property.Comment = "Determines whether an answer line is provided for each exercise."

        '------------------------------------------------------------------------------
        ' Specify additional properties needed by this class
        prop = propGrid.AppendProperty(initPropEnum, 3, "Task", Me, "Task", "")
        prop.Property.Feel = propGrid.GetRegisteredFeel("radiobutton")
        prop.Property.Value.Look = New PropertyRadioButtonLook
        ' HeightMultiplier gives one row per displayed option.
        prop.Property.HeightMultiplier = prop.Property.Value.GetDisplayedValues.Length
        prop.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate
        prop.Property.Comment = "Sets the task for this activity."

        prop = propGrid.AppendProperty(initPropEnum, 1, "Denominators", Me, "Denominators", "")
        prop.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate
        prop.Property.Comment = "Sets the possible denominator values."

        '------------------------------------------------------------------------------
        ' Values for the range
        Dim lowVal As String = 1.ToString("N0", CultureInfo.CurrentCulture)
        Dim spacer As String = " to "
        Dim highVal As String = 99999.ToString("N0", CultureInfo.CurrentCulture)
        Dim commentRange As String = lowVal & spacer & highVal

        '------------------------------------------------------------------------------
        ' Add a subcategory
        subProp = propGrid.AppendSubCategory(initPropEnum, 1, "Cardinal Numbers")

        prop = propGrid.AppendProperty(subProp, 1, "Range High", Me, "RangeHigh", "")
        ' The range text matches the 1 to 99999 bounds of the PropertyValidator on RangeHigh and
        ' RangeLow; change both together.
        prop.Property.Comment = "Sets the high end of the value range. " & _
            "Valid values: " & commentRange
        prop.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate

        prop = propGrid.AppendProperty(subProp, 1, "Range Low", Me, "RangeLow", "")
        prop.Property.Comment = "Sets the low end of the value range. " & _
            "Valid values: " & commentRange
        prop.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate

        prop = propGrid.AppendProperty(subProp, 2, "Round To", Me, "Rounding", "")
        ' The checkbox look lets several rounding places be ticked at once. The result is the bit
        ' mask read by GetSelectedRoundingArray.
        prop.Property.Feel = propGrid.GetRegisteredFeel("checkbox")
        prop.Property.Value.Look = New PropertyCheckboxLook
        prop.Property.HeightMultiplier = prop.Property.Value.GetDisplayedValues.Length
        prop.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate
        prop.Property.Comment = "Selects the place value to round the whole numbers to. " & _
            "NOTE: If No Remainders is selected rounding will be overridden by the no remainders parameter where conflicts exist."

        prop = propGrid.AppendProperty(initPropEnum, 2, "No Remainders", Me, "NoRemainders", "")
        prop.Property.Feel = propGrid.GetRegisteredFeel("checkbox")
        prop.Property.Value.Look = New PropertyCheckboxLook
        prop.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate
        prop.Property.Comment = "Ensures no fractional remainders in answers. " & _
            "NOTE: If selected, the no remainders parameter will override any rounding selections where conflicts exist."

        '------------------------------------------------------------------------------
        ' If there are final properties, call this method to pick them up.
        GetFinalProperties(propGrid)

    End Sub

    Public Sub New()
        MyBase.New()

        ' ElementName is written as the XML element name in WriteElement, so saved documents carry
        ' it.
        ElementName = "Fractions.MultiplicationXWholeNumbers"
        Name = "Multiplication with Whole Numbers"
        Instructions.Text = "Multiply."
        HasAnswerBank = True

    End Sub

    ''' <summary>
    ''' Order matters: value sets are generated, their solutions are calculated, exercises are built
    ''' from them, and then structure is created for those exercises.
    ''' </summary>
    Public Overrides Sub ExerciseSetGenerate()
        ' This function is called when the user hits the New Exercise Set button.

        GenerateNewData()
        UpdateValueSets()
        CreateExercises()
        CreateStructure()

        MyBase.ExerciseSetGenerate()

    End Sub

    ''' <summary>
    ''' Only the solutions are recalculated; the numbers and exercises stay as they are.
    ''' </summary>
    Public Overrides Sub ExerciseSetUpdate()
        ' This function is called when the user changes something in the property grid.

        UpdateValueSets()

        MyBase.ExerciseSetUpdate()

    End Sub

    ''' <summary>
    ''' ValueSets has already been filled by ReadElement, and the exercises and their structure are
    ''' rebuilt from it.
    ''' </summary>
    Public Overrides Sub SetupAfterOpen(ByVal width As Integer)
        ' This function is called after opening a file from xml options. 

        CreateExercises()
        CreateStructure()
        RefreshStructure()

        ' At the end.
        MyBase.SetupAfterOpen(width)

    End Sub

    Public Overrides Sub Refresh()
        ' This function is called after changes are made to the document. Since width, styles, etc 
        ' are maintained by the tableexercisesets, no need to do anything heavy handed here.

        MyBase.Refresh()
        RefreshStructure()

    End Sub

    Public Overrides Sub GenerateNewData()

        Dim randomArray() As Integer
        Dim duplicate As Boolean
        Dim value1, denominator1, wholes1, numerator2, denominator2 As Integer
        Dim int2 As Integer
        Dim newSet As MultiplicationXWholeNumbersValueSet
        Dim taskCheck As Integer
        Dim fraction1, fraction2 As Fraction
        Dim arrayRounding As ArrayList = GetSelectedRoundingArray()

        ' The 200 here pairs with GetRandomCounter200, whose result indexes this array below.
        randomArray = GetRandomIntegerArray(Denominators, 200)

        Dim lowValue As Integer = RangeLow
        Dim highValue As Integer = RangeHigh

        ' Check min value.
        lowValue = CheckMinValue(lowValue, highValue)

        ' Empties the value sets in preparation for populating with new values
        ValueSets.Clear()

        ' Reset the duplicate counter
        DuplicateCount = 0

        For count As Integer = 0 To NumberOfExercises - 1

            ' Each pass of the outer loop adds exactly one value set: either the first
            ' non-duplicate, or the last candidate on attempt 1000. This keeps ValueSets.Count
            ' equal to count, which the duplicate check below relies on.
            For x As Integer = 0 To 1000

                Select Case Task

                    Case MultiplicationTaskEnumeration.FractionsOfWholeNumbers

                        taskCheck = 0

                    Case MultiplicationTaskEnumeration.WholeNumbersXFractions

                        taskCheck = 1

                    Case MultiplicationTaskEnumeration.Mixed

                        taskCheck = MyRandom.Next(2)

                End Select

                ' This section calculates the denominator of fraction1 and is the only such calculation. 

                ' Calculate the denominators
                denominator1 = randomArray(GetRandomCounter200())

                ' Get the wholes
                wholes1 = MyRandom.Next(1, denominator1)

                int2 = 0

                fraction1 = New Fraction(wholes1, denominator1, int2)

                ' Default these zero values
                numerator2 = 0
                denominator2 = 0

                If NoRemainders = True Then

                    ' Adding 1 to highValue makes RangeHigh reachable. The validator caps
                    ' RangeHigh at 99999, so the addition cannot overflow.
                    value1 = MyRandom.Next(lowValue, highValue + 1)

                    ' Raising value1 to at least denominator1 keeps the integer division below
                    ' from giving zero when the random value is smaller than the denominator.
                    If value1 < denominator1 Then value1 = denominator1

                    ' Rounding runs before value1 is cut down to a multiple of denominator1, so
                    ' the multiple wins where the two conflict. For example, 47 with denominator 6
                    ' gives (47 \ 6) * 6 = 42.
                    If arrayRounding.Count > 0 Then

                        ' Values of 9 or less are never rounded.
                        If value1 > 9 Then
                            value1 = GetRoundedValue(value1, arrayRounding)
                        End If

                    End If

                    ' This is the last line with no remainders.
                    value1 = (value1 \ denominator1) * denominator1

                Else

                    ' Reset the value to a random number
                    value1 = MyRandom.Next(lowValue, highValue + 1)
                    If arrayRounding.Count > 0 Then
                        If value1 > 9 Then
                            value1 = GetRoundedValue(value1, arrayRounding)
                        End If
                    End If

                End If

                ' The whole number is carried in the third argument with the first two set to
                ' zero. This is the same slot that int2, which is always 0, fills for fraction1.
                fraction2 = New Fraction(numerator2, denominator2, value1)

                ' This routine returns the value of duplicate.
                duplicate = False

                ' Only the sets already added in earlier passes are checked, at indexes 0 to count
                ' - 1.
                For sets As Integer = 0 To count - 1

                    ' Candidates are compared in their fraction-first order, before the task swap
                    ' below is applied, against stored sets read back in fraction-first order.
                    If (ValueSets(sets).Task = 0 AndAlso _
                        fraction1 = ValueSets(sets).Fraction1 And _
                        fraction2 = ValueSets(sets).Fraction2) OrElse _
                        (ValueSets(sets).Task <> 0 AndAlso _
                        fraction1 = ValueSets(sets).Fraction2 And _
                        fraction2 = ValueSets(sets).Fraction1) Then _
                        duplicate = True

                Next

                If Not duplicate Then

                    ' If no duplicate sets are found, the valueset is populated with new data

                    newSet = New MultiplicationXWholeNumbersValueSet

                    ' taskCheck 0 puts the fraction first; any other value puts the whole number
                    ' first. Storing it in newSet.Task lets each set in a Mixed task keep its own
                    ' order.
                    If taskCheck = 0 Then
                        newSet.Fraction1 = fraction1
                        newSet.Fraction2 = fraction2
                    Else
                        newSet.Fraction1 = fraction2
                        newSet.Fraction2 = fraction1
                    End If

                    newSet.Task = taskCheck
                    ValueSets.Add(newSet)
                    Exit For

                Else

                    ' If a duplicate value set is found, and after 1000 attempts there is still no
                    ' new value set found, then a new value set is inserted into the value sets
                    ' collection regardless.

                    If x = 1000 Then

                        newSet = New MultiplicationXWholeNumbersValueSet

                        If taskCheck = 0 Then
                            newSet.Fraction1 = fraction1
                            newSet.Fraction2 = fraction2
                        Else
                            newSet.Fraction1 = fraction2
                            newSet.Fraction2 = fraction1
                        End If

                        newSet.Task = taskCheck
                        ValueSets.Add(newSet)

                        ' Increment the duplicate count every time a duplicate is added.

                        DuplicateCount += 1

                    End If
                End If
            Next

        Next ' Main for loop

        ' Return the number of duplicates
        If DuplicateCount > 0 Then
            ' ShowDuplicates is only ever set to True here and is never cleared in this method.
            ShowDuplicates = True
        End If

    End Sub

    Private Function GetSelectedRoundingArray() As ArrayList

        Dim arrayRounding As New ArrayList

        ' Rounding is read as a bit mask: bit 1 adds option 1, bit 2 adds option 2, bit 4 adds
        ' option 3 and bit 8 adds option 4. For example, Rounding = 5 gives {1, 3} and 15 gives
        ' all four. A value of 0, or any value above 15, gives an empty list and no rounding.
        Select Case CInt(Rounding)
            Case 1, 3, 5, 7, 9, 11, 13, 15
                arrayRounding.Add(1)
        End Select

        Select Case CInt(Rounding)
            Case 2, 3, 6, 7, 10, 11, 14, 15
                arrayRounding.Add(2)
        End Select

        Select Case CInt(Rounding)
            Case 4, 5, 6, 7, 12, 13, 14, 15
                arrayRounding.Add(3)
        End Select

        Select Case CInt(Rounding)
            Case 8, 9, 10, 11, 12, 13, 14, 15
                arrayRounding.Add(4)
        End Select

        Return arrayRounding

    End Function

    ''' <summary>
    ''' One of the selected options is picked at random for each value, so a set mixes rounding
    ''' places when several are ticked. The counter is used as an index and must stay within 0 to
    ''' arrayRounding.Count - 1.
    ''' </summary>
    Private Function GetRoundedValue(ByVal value As Integer, ByVal arrayRounding As ArrayList) As Integer

        Dim counter, value1 As Integer

        ' Generate a new random number
        counter = GetRandomInteger(0, arrayRounding.Count)

        ' Round to the new value
        Select Case CInt(arrayRounding.Item(counter))
            ' Options 1 to 4 map in order to second arguments -2 to -5. These are the only values
            ' GetSelectedRoundingArray can put in the list; any other value would leave value1 at
            ' 0.
            Case 1
                value1 = CInt(RoundMidPointAwayFromZero(value, -2))
            Case 2
                value1 = CInt(RoundMidPointAwayFromZero(value, -3))
            Case 3
                value1 = CInt(RoundMidPointAwayFromZero(value, -4))
            Case 4
                value1 = CInt(RoundMidPointAwayFromZero(value, -5))
        End Select

        Return value1

    End Function

    Private Sub UpdateValueSets()

        For Each set1 As MultiplicationXWholeNumbersValueSet In ValueSets
            set1.CalculateSolution()
        Next

    End Sub

    Public Sub CreateExercises()

        ' Create the exercises
        Items.Clear()
        Dim newEx As MultiplicationXWholeNumbersExercise

        For count As Integer = 0 To ValueSets.Count - 1
            newEx = New MultiplicationXWholeNumbersExercise(ValueSets(count))
            newEx.ExerciseIndex = count
            Items.Add(newEx)
        Next

    End Sub

    Private Sub CreateStructure()

        For Each ex1 As Exercise In Items
            ex1.CreateStructure()
        Next

    End Sub

    Private Sub RefreshStructure()

        Dim fontAppearance As Font = Appearance.MyFont
        Dim fontAnswer As Font
        Dim answerSize As Single

        ' The answer font is 70% of the appearance font; for example, 12 pt gives 8.4 pt. It is
        ' created on every call and disposed at the end.
        answerSize = CSng(fontAppearance.Size * 0.7)
        fontAnswer = New Font(fontAppearance.FontFamily, answerSize, fontAppearance.Style)

        ' The cast holds because CreateExercises only adds MultiplicationXWholeNumbersExercise
        ' items.
        For Each ex1 As MultiplicationXWholeNumbersExercise In Items

            ex1.RefreshStructureFormat(fontAppearance, fontAnswer, _
                Appearance.MyColor, Appearance.MyKeyColor)

            ex1.RefreshExerciseNumber(Numbering.MyFont, Numbering.MyColor)

        Next

        ' Set the visibility of the answer lines & determine the width
        SetAnswerLines()

        For Each ex1 As MultiplicationXWholeNumbersExercise In Items
            ' End with calculating dimensions for this exercise.
            ex1.CalculateDimensions()
        Next

        fontAnswer.Dispose()

    End Sub

    Private Sub SetAnswerLines()

        Dim ex1 As Exercise
        Dim w, width As Integer
        Dim visible As Boolean

        visible = AnswerLine

        For Each ex1 In Items

            ' Every answer line takes the width of the widest answer label so the lines match.
            ' With no items the width stays 0.
            w = ex1.AcquireAnswerLabelWidth()
            If w > width Then width = w

        Next

        ' Set the width of the answer line and visibility for all exercises. 
        For Each ex1 In Items
            ' The answer line width has to be set here first.
            ex1.AnswerLineWidth = width
            ex1.SetAnswerLineVisibility(visible)
        Next

    End Sub

    Public Overrides Sub Shuffle()

        Dim newValueSets As New TCollection(Of MultiplicationXWholeNumbersValueSet)
        Dim newItems As New ItemCollection
        ' One scrambled index list drives both collections, so each exercise stays paired with its
        ' value set. This requires Items and ValueSets to have the same count, which
        ' CreateExercises ensures.
        Dim scrambledNumbers As TCollection(Of Integer) = GetScrambledIntegers(ValueSets.Count)

        ' Assign new array values for each object
        For i As Integer = 0 To ValueSets.Count - 1
            newValueSets.Add(CType(ValueSets.Item(scrambledNumbers.Item(i)).Clone(), MultiplicationXWholeNumbersValueSet))
            newItems.Add(CType(Items.Item(scrambledNumbers.Item(i)).Clone, Exercise))
        Next

        ' Clear old arrays; add new arrays to old arrays
        ValueSets.Clear()
        Items.Clear()

        For Each set1 As MultiplicationXWholeNumbersValueSet In newValueSets
            ValueSets.Add(CType(set1.Clone(), MultiplicationXWholeNumbersValueSet))
        Next

        For Each item1 As Exercise In newItems
            Items.Add(CType(item1.Clone(), Exercise))
            ' Point the copy back at its reordered value set, so edits and updates reach ValueSets.
            CType(Items(Items.Count - 1), MultiplicationXWholeNumbersExercise).ValueSet = ValueSets(Items.Count - 1)
        Next

    End Sub

    Public Overrides Function WriteElement(ByVal writer As XmlTextWriter) As XmlTextWriter

        If writer Is Nothing Then Throw New ArgumentNullException("writer")

        ' This line tells the app that this is my custom element.
        writer.WriteStartElement(ElementName, "http://www.zallalor.com")

        ' Write out the properties.
        writer = XmlUtilities.WriteProperties(writer, Me, "General")

        ' Make sure to call the base object as well.
        writer = MyBase.WriteElement(writer)

        '------------------------------------------------------------------------------
        ' Write out the specifics for the mixture set class.
        writer.WriteStartElement("ValueSets", "http://www.zallalor.com")

        ' Write out the value sets
        For Each valueSet As MultiplicationXWholeNumbersValueSet In ValueSets
            writer = valueSet.WriteXml(writer)
        Next

        '  Write an end element to match this one.
        writer.WriteEndElement()

        ' For each property for this object.
        writer.WriteEndElement()

        Return writer

    End Function

    Public Overrides Function WriteOptions(ByVal writer As XmlTextWriter) As XmlTextWriter

        If writer Is Nothing Then Throw New ArgumentNullException("writer")

        ' Write out the properties.
        writer = XmlUtilities.WriteProperties(writer, Me, "General")

        writer = MyBase.WriteOptions(writer)

        Return writer

    End Function

    Public Overrides Sub ReadElement(ByVal iterator As System.Xml.XPath.XPathNodeIterator)
        ' Opens the saved file and reads the content as XML 

        If Not (iterator Is Nothing) Then

            ' Read in properties. 
            XmlUtilities.ReadProperties(iterator, Me, "General")

            ' Always remember to read properties from the base class
            MyBase.ReadElement(iterator)

            ' Specify trace variables.
            Dim nav As XPathNodeIterator
            ' Reads the first ValueSets element below the current node. Each of its child elements
            ' is one value set, written by WriteElement in the same namespace.
            Dim clonedIterator As XPathNodeIterator = iterator.Current.SelectDescendants("ValueSets", "http://www.zallalor.com", True)
            clonedIterator.MoveNext()
            clonedIterator = clonedIterator.Current.SelectChildren(XPathNodeType.Element)

            If clonedIterator.Count > 0 Then

                ' Add the valuesets to the valuesets collection
                Dim valueSet As MultiplicationXWholeNumbersValueSet
                ' New sets are appended to ValueSets; the collection is not cleared first.
                Do While clonedIterator.MoveNext

                    valueSet = New MultiplicationXWholeNumbersValueSet
                    nav = clonedIterator.Current.SelectChildren(XPathNodeType.Element)

                    ' Read in the value set
                    valueSet.ReadXml(nav)

                    ' Add the value to the value set's collection.
                    ValueSets.Add(valueSet)
                Loop
            End If
        End If
    End Sub

    Public Overrides Sub ReadOptions(ByVal iterator As System.Xml.XPath.XPathNodeIterator)

        If Not (iterator Is Nothing) Then
            ' Read in properties. 
            XmlUtilities.ReadProperties(iterator, Me, "General")

            ' Always remember to read properties from the base class
            MyBase.ReadOptions(iterator)
        End If

    End Sub

    ''' <summary>
    ''' Returns False by default when item is not an exercise of this type or the edit is not
    ''' accepted. The answer bank entry at ExerciseIndex is updated only after a successful edit.
    ''' </summary>
    Public Overrides Function EditItem(ByVal item As ZallaLor.MathResourceStudio5.Items.Item) As Boolean

        Dim editExercise As MultiplicationXWholeNumbersExercise

        ' Exits function if item is nothing.
        If item Is Nothing Then Return False


        ' Edit the exercise based on the item type
        Select Case item.ItemType
            Case ItemTypeEnumeration.Exercise

                editExercise = TryCast(item, MultiplicationXWholeNumbersExercise)

                ' Check to make sure there was no cast error, then edit the item
                If Not editExercise Is Nothing Then
                    If editExercise.Edit Then

                        ' Update the answerline content in the non-rtfbox elements
                        AnswerBank.ChangeAnswerBank(editExercise.ExerciseIndex, _
                            editExercise.AcquireFormattedSolution())
                        Return True

                    End If
                End If
        End Select

    End Function

    ''' <summary>
    ''' MemberwiseClone copies the _valueSets reference. It is then replaced with ValueSets.Clone()
    ''' so the copy and the original do not share one collection object.
    ''' </summary>
    Public Overrides Function Clone() As Object

        ' Clone generates a shallow copy of the exercise.

        Dim newSet As MultiplicationXWholeNumbers = CType(MemberwiseClone(), MultiplicationXWholeNumbers)
        ' Reinstantiate the value set collection the exercise subset collection
        newSet._valueSets = CType(ValueSets.Clone(), TCollection(Of MultiplicationXWholeNumbersValueSet))

        ' Clone the base object
        newSet = CType(Clone(newSet), MultiplicationXWholeNumbers)
        ' Point each copied exercise at the copy's own value set, so edits to the copy reach ValueSets.
        For i As Integer = 0 To newSet.Items.Count - 1
            CType(newSet.Items(i), MultiplicationXWholeNumbersExercise).ValueSet = newSet.ValueSets(i)
        Next

        Return newSet

    End Function

#End Region

#End Region

End Class
End Namespace
