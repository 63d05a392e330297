' Builds a worksheet of Roman numeral conversion exercises. GenerateNewData draws distinct random
' integers into ValueSets, then fills each set's question, answer and direction from the
' Conversion setting. CreateExercises wraps each value set in a RomanNumeralsExercise that holds
' the same object, so edits made through an exercise change the entry in ValueSets, and EditItem
' then refreshes the answer bank. WriteElement and ReadElement persist the settings, the base
' class state and every value set as XML, while GetProperties exposes the four settings in a
' property grid. ValueSets is the state all of these share.
Imports ZallaLor.MathResourceStudio5.MyCollections
Imports ZallaLor.MathResourceStudio5.Components
Imports ZallaLor.MathResourceStudio5.Items
Imports ZallaLor.MathResourceStudio5.Enumerations
Imports VisualHint.SmartPropertyGrid
Imports System.ComponentModel
Imports ZallaLor.MathResourceStudio5.MyMath
Imports System.Drawing
Imports System.Xml
Imports System.Xml.XPath
Imports System.Globalization

Public Class RomanNumerals
    Inherits GeneralOperations

#Region " Constructor "

    ''' <summary>
    ''' Sets the element name that WriteElement uses as the XML tag, and turns on the answer bank
    ''' that EditItem updates.
    ''' </summary>
    Public Sub New()
        ElementName = "RomanNumerals"
        Name = "Roman Numerals"
        Instructions.Text = "Convert the values."
        HasAnswerBank = True
    End Sub

#End Region

#Region " Implemented "

    Public Overrides Sub GenerateNewData()
        ' Values must be drawn before SetQuestionsAnswers runs, because it reads every entry of
        ' ValueSets to build its text.
        GenerateValues()
        SetQuestionsAnswers()
    End Sub
    Public Overrides Sub ExerciseSetUpdate()
        CalculateSolutions()
        MyBase.ExerciseSetUpdate()
    End Sub
    Public Overrides Sub CreateExercises()
        ' Rebuilds the item list from scratch, one exercise per value set, with ExerciseIndex
        ' equal to the set's position; EditItem relies on that index to find the matching
        ' answer-bank entry.
        Items.Clear()
        Dim i As Integer
        Dim exercise As RomanNumeralsExercise
        For i = 0 To ValueSets.Count - 1
            exercise = New RomanNumeralsExercise(ValueSets(i))
            exercise.ExerciseIndex = i
            Items.Add(exercise)
        Next
    End Sub
    ''' <summary>
    ''' Writes one element holding the General-category properties, the base class output and an
    ''' Exercises element with one child per exercise, in that order; ReadElement expects this
    ''' layout.
    ''' </summary>
    Public Overrides Function WriteElement(ByVal writer As XmlTextWriter) As XmlTextWriter

        If writer Is Nothing Then Throw New ArgumentNullException("writer")

        writer.WriteStartElement(ElementName, "http://www.zallalor.example")

        'Properties
        writer = XmlUtilities.WriteProperties(writer, Me, "General")

        'Class GeneralOperations
        writer = MyBase.WriteElement(writer)

        'Write exercises
        writer.WriteStartElement("Exercises", "http://www.zallalor.example")
        ' The For Each casts every item to RomanNumeralsExercise, so any other item type in Items
        ' would raise an InvalidCastException here.
        For Each exercise As RomanNumeralsExercise In Items
            writer = exercise.WriteXml(writer)
        Next
        writer.WriteEndElement()

        writer.WriteEndElement()

        Return writer

    End Function
    ''' <summary>
    ''' Does the same as WriteElement but without the wrapping element or the exercises, so only the
    ''' settings are saved.
    ''' </summary>
    Public Overrides Function WriteOptions(ByVal writer As Xml.XmlTextWriter) As Xml.XmlTextWriter

        If writer Is Nothing Then Throw New ArgumentNullException("writer")

        'Properties
        writer = XmlUtilities.WriteProperties(writer, Me, "General")

        'Class GeneralOperations
        writer = MyBase.WriteOptions(writer)

        Return writer

    End Function
    ''' <summary>
    ''' Reads back what WriteElement wrote: the settings, the base state, then one value set per
    ''' exercise element, each appended to ValueSets. A null iterator leaves the object unchanged.
    ''' </summary>
    Public Overrides Sub ReadElement(ByVal iterator As XPathNodeIterator)

        If iterator Is Nothing Then Exit Sub

        'Properties
        XmlUtilities.ReadProperties(iterator, Me, "General")

        'Class GeneralOperations
        MyBase.ReadElement(iterator)

        'Exercises
        Dim iter As XPathNodeIterator
        Dim iter1 As XPathNodeIterator
        ' Takes the first Exercises descendant and walks its child elements, each an exercise
        ' element as written by RomanNumeralsExercise.WriteXml.
        iter1 = iterator.Current.SelectDescendants("Exercises", "http://www.zallalor.example", True)
        iter1.MoveNext()
        iter1 = iter1.Current.SelectChildren(XPathNodeType.Element)

        Dim newValueSet As RomanNumeralsValueSet
        Dim iter2 As XPathNodeIterator
        If iter1.Count > 0 Then
            Do While iter1.MoveNext
                iter = iter1.Current.SelectChildren(XPathNodeType.Element)
                ' Moves to the exercise's first child element, the valueSet element that carries
                ' the data as attributes.
                iter.MoveNext()
                newValueSet = New RomanNumeralsValueSet
                iter2 = iter.Current.SelectChildren(XPathNodeType.Element)
                ' Attributes are read by position, not by name, so they must appear in the order
                ' WriteXml writes them: numericValue, question, answer, arabicToRoman. The number
                ' is parsed with the invariant culture to match how it was written.
                iter2.Current.MoveToFirstAttribute()
                newValueSet.NumericValue = Integer.Parse(iter2.Current.Value, CultureInfo.InvariantCulture)
                iter2.Current.MoveToNextAttribute()
                newValueSet.Question = iter2.Current.Value
                iter2.Current.MoveToNextAttribute()
                newValueSet.Answer = iter2.Current.Value
                iter2.Current.MoveToNextAttribute()
                ' CBool turns the "True" or "False" text produced by CStr on writing back into a
                ' Boolean.
                newValueSet.ArabicToRoman = CBool(iter2.Current.Value)
                ValueSets.Add(newValueSet)
            Loop
        End If

    End Sub
    Public Overrides Sub ReadOptions(ByVal iterator As XPathNodeIterator)

        If iterator Is Nothing Then Exit Sub

        'Properties
        XmlUtilities.ReadProperties(iterator, Me, "General")

        'Class GeneralOperations
        MyBase.ReadOptions(iterator)

    End Sub

    ''' <summary>
    ''' Only exercises of this type are edited. When the editor dialog is accepted, the answer-bank
    ''' entry at the exercise's index is replaced with its new answer and True is returned; a null
    ''' item, another item type or a cancelled dialog returns False.
    ''' </summary>
    Public Overrides Function EditItem(ByVal item As Items.Item) As Boolean

        Dim exercise As RomanNumeralsExercise
        Dim rtnValue As Boolean

        If Not item Is Nothing AndAlso item.ItemType = ItemTypeEnumeration.Exercise Then
            exercise = TryCast(item, RomanNumeralsExercise)
            If Not exercise Is Nothing AndAlso exercise.Edit Then
                AnswerBank.ChangeAnswerBank(exercise.ExerciseIndex, exercise.AcquireFormattedSolution())
                rtnValue = True
            End If
        End If

        Return rtnValue

    End Function
    Public Overrides Function Clone() As Object
        ' MemberwiseClone leaves the copy sharing the same value-set collection, so that field is
        ' replaced with a clone of the collection before the base class finishes the copy.
        Dim op As RomanNumerals = CType(MemberwiseClone(), RomanNumerals)
        op._valueSets = CType(ValueSets.Clone, TCollection(Of RomanNumeralsValueSet))
        op = MyBase.Clone(op)
        Return op
    End Function

#End Region

#Region " Properties "

    'Sets - Roman Numerals

    Private _valueSets As TCollection(Of RomanNumeralsValueSet) = New TCollection(Of RomanNumeralsValueSet)
    ''' <summary>
    ''' Holds one entry per exercise in generation order; it is filled by GenerateValues or
    ''' ReadElement and read by SetQuestionsAnswers, CreateExercises and the duplicate check.
    ''' </summary>
    Public ReadOnly Property ValueSets() As TCollection(Of RomanNumeralsValueSet)
        Get
            Return _valueSets
        End Get
    End Property

    ''' <summary>
    ''' Chooses the conversion direction for every exercise, or Mixed to let SetQuestionsAnswers
    ''' pick a direction for each one.
    ''' </summary>
    Private _conversion As RomanNumeralsConversionType = RomanNumeralsConversionType.ArabicToRoman
    <Browsable(True)> _
    <PropertyValueDisplayedAs("Arabic to Roman", "Roman to Arabic", "Mixed")> _
    Public Property Conversion() As RomanNumeralsConversionType
        Get
            Return _conversion
        End Get
        Set(ByVal value As RomanNumeralsConversionType)
            _conversion = value
        End Set
    End Property

    ''' <summary>
    ''' The grid validator accepts 1 through 4999 for each end on its own; the two ends are only
    ''' combined in GenerateValues, which passes the low end through Utilities.CheckMinValue
    ''' together with the high end.
    ''' </summary>
    Private _rangeHigh As Integer = 99
    <Browsable(True)> _
    <PropertyValidator(GetType(PropertyValidatorMinMax), 1, 4999)> _
    Public Property RangeHigh() As Integer
        Get
            Return _rangeHigh
        End Get
        Set(ByVal value As Integer)
            _rangeHigh = value
        End Set
    End Property

    Private _rangeLow As Integer = 1
    <Browsable(True)> _
    <PropertyValidator(GetType(PropertyValidatorMinMax), 1, 4999)> _
    Public Property RangeLow() As Integer
        Get
            Return _rangeLow
        End Get
        Set(ByVal value As Integer)
            _rangeLow = value
        End Set
    End Property

    ''' <summary>
    ''' Passed to Utilities.GetDistributedRandomInteger along with the digit ranges to shape how the
    ''' drawn values spread over the range.
    ''' </summary>
    Private _distribution As DistributionEnumeration = DistributionEnumeration.Balanced
    <Browsable(True)> _
    <PropertyValueDisplayedAs("Normal", "Balanced")> _
    Public Property Distribution() As DistributionEnumeration
        Get
            Return _distribution
        End Get
        Set(ByVal value As DistributionEnumeration)
            _distribution = value
        End Set
    End Property

#End Region

#Region " Overrides "

    ''' <summary>
    ''' Adds the four settings to the grid between the base class's secondary and final properties,
    ''' each tagged ExerciseSetGenerate.
    ''' </summary>
    Public Overrides Sub GetProperties(ByVal propGrid As VisualHint.SmartPropertyGrid.PropertyGrid)

        If propGrid Is Nothing Then Throw New ArgumentNullException("propGrid")

        Dim catGeneral As VisualHint.SmartPropertyGrid.PropertyEnumerator = Nothing
        Dim property1 As VisualHint.SmartPropertyGrid.PropertyEnumerator = Nothing

        'Get Secondary Properties - General Category
        catGeneral = GetSecondaryProperties(propGrid)

        'Conversion
        property1 = propGrid.AppendProperty(catGeneral, GetType(RomanNumeralsConversionType), "Conversion", Me, "Conversion", "")
        property1.Property.Feel = propGrid.GetRegisteredFeel("radiobutton")
        property1.Property.Value.Look = New PropertyRadioButtonLook
        ' The row height is scaled by the number of display strings so that each radio option gets
        ' its own row: three for Conversion, two for Distribution.
        property1.Property.HeightMultiplier = property1.Property.Value.GetDisplayedValues.Length
        property1.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate
        property1.Property.Comment = "Sets the conversion type."

        'Range Values
        Dim highLowValues As String = _
            1.ToString("N0", CultureInfo.CurrentCulture) & " to " & _
            4999.ToString("N0", CultureInfo.CurrentCulture)

        'Range High
        property1 = propGrid.AppendProperty(catGeneral, GetType(Integer), "Range High", Me, "RangeHigh", "")
        property1.Property.Comment = "Sets the high end of the value range. Valid values: " & highLowValues
        property1.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate

        'Range Low
        property1 = propGrid.AppendProperty(catGeneral, GetType(Integer), "Range Low", Me, "RangeLow", "")
        property1.Property.Comment = "Sets the low end of the value range. Valid values: " & highLowValues
        property1.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate

        'Distribution
        property1 = propGrid.AppendProperty(catGeneral, GetType(DistributionEnumeration), "Distribution", Me, "Distribution", "")
        property1.Property.Feel = propGrid.GetRegisteredFeel("radiobutton")
        property1.Property.Value.Look = New PropertyRadioButtonLook
        property1.Property.HeightMultiplier = property1.Property.Value.GetDisplayedValues.Length
        property1.Property.Comment = "Determines whether numbers have a normal or balanced distribution of values across the selected range."
        property1.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate

        GetFinalProperties(propGrid)

    End Sub

#End Region

#Region " Methods - Private "

    'Generate
    Private Sub GenerateValues()

        'Set Ranges
        Dim low As Integer = RangeLow
        Dim high As Integer = RangeHigh
        ' The low end is adjusted against the high end before the digit ranges are built from the
        ' pair.
        low = Utilities.CheckMinValue(low, high)
        Dim ranges As TCollection(Of DigitRange) = Utilities.SetRanges(low, high)

        ' Clears the earlier values and the duplicate count, since each call regenerates the whole
        ' set.
        ValueSets.Clear()
        DuplicateCount = 0

        'Current is used to track how many times an exercise has been tried
        Dim x As Integer
        ' Each exercise gets up to 1001 draws. A value that matches any earlier entry is rejected,
        ' but if the draw made with current equal to 1000 is still a duplicate it is accepted
        ' anyway and counted, so a range narrower than NumberOfExercises still yields a full set.
        ' With range 1 to 3 and five exercises, the fourth and fifth values must repeat, so
        ' DuplicateCount ends at 2 or more.
        For x = 0 To NumberOfExercises - 1
            Dim current As Integer = 0
            Dim Duplicate As Boolean
            Dim value As Integer

            Do
                'Get a value
                value = Utilities.GetDistributedRandomInteger(low, high, Distribution, ranges)
                'See if the value is a duplicate
                For y As Integer = 0 To x - 1
                    ' Compares only with entries before position x, which are exactly the values
                    ' already kept during this run.
                    If value = Me.ValueSets(y).NumericValue Then
                        Duplicate = True
                        Exit For
                    Else
                        Duplicate = False
                    End If
                Next

                If Not Duplicate Then
                    'If no duplicate, add new value to the collection
                    Dim valueSet As RomanNumeralsValueSet = New RomanNumeralsValueSet
                    valueSet.NumericValue = value
                    ValueSets.Add(valueSet)
                    Exit Do
                Else
                    'If duplicate and max tries have been exceeded, then add the value
                    If current = 1000 Then
                        Dim valueSet As RomanNumeralsValueSet = New RomanNumeralsValueSet
                        valueSet.NumericValue = value
                        ValueSets.Add(valueSet)
                        DuplicateCount += 1
                    End If
                End If

                current += 1
            Loop Until current > 1000

        Next

        ' Raises the duplicate flag only when some value had to be repeated; the flag is not
        ' cleared here when there are none.
        If DuplicateCount > 0 Then ShowDuplicates = True

    End Sub
    ''' <summary>
    ''' Fills the question, answer and direction of every value set from Conversion, with Arabic
    ''' text from CStr and Roman text from Utilities.ConvertToRoman. For value 14 under
    ''' ArabicToRoman the question is "14" and the answer is ConvertToRoman(14); RomanToArabic swaps
    ''' the two.
    ''' </summary>
    Private Sub SetQuestionsAnswers()

        If Conversion = RomanNumeralsConversionType.ArabicToRoman Then
            For Each valueSet As RomanNumeralsValueSet In ValueSets
                valueSet.Question = CStr(valueSet.NumericValue)
                valueSet.Answer = Utilities.ConvertToRoman(valueSet.NumericValue)
                valueSet.ArabicToRoman = True
            Next
        End If

        If Conversion = RomanNumeralsConversionType.RomanToArabic Then
            For Each valueSet As RomanNumeralsValueSet In ValueSets
                valueSet.Question = Utilities.ConvertToRoman(valueSet.NumericValue)
                valueSet.Answer = CStr(valueSet.NumericValue)
                valueSet.ArabicToRoman = False
            Next
        End If

        If Conversion = RomanNumeralsConversionType.Mixed Then
            Dim x As Integer
            For Each valueSet As RomanNumeralsValueSet In ValueSets
                ' In Mixed mode each set is decided separately: a draw of 0 gives a
                ' Roman-to-Arabic exercise, and any other value gives an Arabic-to-Roman one.
                x = Utilities.GetRandomInteger(0, 2)
                If x = 0 Then
                    valueSet.Question = Utilities.ConvertToRoman(valueSet.NumericValue)
                    valueSet.Answer = CStr(valueSet.NumericValue)
                    valueSet.ArabicToRoman = False
                Else
                    valueSet.Question = CStr(valueSet.NumericValue)
                    valueSet.Answer = Utilities.ConvertToRoman(valueSet.NumericValue)
                    valueSet.ArabicToRoman = True
                End If
            Next
        End If
    End Sub

#End Region

End Class
