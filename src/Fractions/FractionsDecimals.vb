' Builds a worksheet of conversions between fractions and decimals, with an answer bank.
' ExerciseSetGenerate runs the steps in a fixed order. GenerateNewData draws random fractions into
' myFractions. CreateValueSets wraps each fraction with a direction and its solution.
' CreateExercises makes one exercise per value set, and CreateStructure and RefreshStructure lay
' the exercises out. ValueSets and Items stay parallel by index, and Shuffle and Clone both keep
' each exercise paired with its own value set. After a document is opened, SetupAfterOpen rebuilds
' the exercises from ValueSets without drawing new numbers.
Option Strict On
Option Explicit On

Imports ZallaLor.MathResourceStudio5.MyMath
Imports ZallaLor.MathResourceStudio5.Enumerations
Imports ZallaLor.MathResourceStudio5.Properties.Editors
Imports ZallaLor.MathResourceStudio5.Properties.TypeConverters
Imports ZallaLor.MathResourceStudio5.MyCollections
Imports ZallaLor.MathResourceStudio5.Items
Imports ZallaLor.MathResourceStudio5.DocData

Imports System.Xml
Imports System.Xml.XPath
Imports System.Drawing.Design
Imports System.ComponentModel

Imports VisualHint.SmartPropertyGrid

Namespace Fractions
Public Class FractionsDecimals
    Inherits ExerciseSet

    ''' <summary>
    ''' Holds the raw fractions from the last GenerateNewData run; only CreateValueSets reads them,
    ''' and saving writes ValueSets instead.
    ''' </summary>
    Private myFractions As New TCollection(Of Fraction)

    ''' <summary>
    ''' Holds one entry per exercise: entry i belongs to Items(i), whose ExerciseIndex is also i
    ''' when CreateExercises builds them.
    ''' </summary>
    Private _valueSets As New TCollection(Of FractionsDecimalsValueSet)
    Public ReadOnly Property ValueSets As TCollection(Of FractionsDecimalsValueSet)
        Get
            Return _valueSets
        End Get
    End Property

    Dim _conversion As ConversionType = ConversionType.FractionToDecimal
    <VisualHint.SmartPropertyGrid.PropertyValueDisplayedAs("Fraction to Decimal", "Decimal to Fraction", "Mixed")> _
    <Browsable(True)> _
    Public Property Conversion() As ConversionType
        Get
            Return _conversion
        End Get
        Set(ByVal value As ConversionType)
            _conversion = value
        End Set
    End Property

    ''' <summary>
    ''' Holds a pipe-separated list of candidate denominators that GenerateNewData passes to
    ''' GetRandomIntegerArray.
    ''' </summary>
    Dim _denominators As String = "3|4|5|6|8"
    <Browsable(True)> _
    <TypeConverter(GetType(ConverterGeneric))> _
    <Editor(GetType(EditorDenominators), GetType(UITypeEditor))> _
    Public Property Denominators() As String
        Get
            Return _denominators
        End Get
        Set(ByVal value As String)
            _denominators = value
        End Set
    End Property

    ''' <summary>
    ''' When true, each generated fraction gets a whole-number part drawn from RangeLow to
    ''' RangeHigh; when false, the whole part is 0.
    ''' </summary>
    Dim _includeCardinal As Boolean
    <Browsable(True)> _
    <VisualHint.SmartPropertyGrid.PropertyValueDisplayedAs("", "")> _
    Public Property IncludeCardinal() As Boolean
        Get
            Return _includeCardinal
        End Get
        Set(ByVal value As Boolean)
            _includeCardinal = value
        End Set
    End Property

    Dim _rangeHigh As Integer = 9
    <VisualHint.SmartPropertyGrid.PropertyValidator(GetType(PropertyValidatorMinMax), 1, 99)> _
    <Browsable(True)> _
    Public Property RangeHigh() As Integer
        Get
            Return _rangeHigh
        End Get
        Set(ByVal value As Integer)
            _rangeHigh = value
        End Set
    End Property

    Dim _rangeLow As Integer = 1
    <VisualHint.SmartPropertyGrid.PropertyValidator(GetType(PropertyValidatorMinMax), 1, 99)> _
    <Browsable(True)> _
    Public Property RangeLow() As Integer
        Get
            Return _rangeLow
        End Get
        Set(ByVal value As Integer)
            _rangeLow = value
        End Set
    End Property


#Region "Construction"
    Public Overrides Sub GetProperties(ByVal propGrid As VisualHint.SmartPropertyGrid.PropertyGrid)
        If (propGrid Is Nothing) Then Throw New ArgumentNullException("propGrid")

        'initialize
        Dim ExerciseSetProperty As VisualHint.SmartPropertyGrid.PropertyEnumerator = Nothing
        Dim exerciseGroupProperty As VisualHint.SmartPropertyGrid.PropertyEnumerator = Nothing
        Dim myProperty As VisualHint.SmartPropertyGrid.PropertyEnumerator = Nothing

        ' The base class adds its common rows first and returns the parent node under which this
        ' set's own settings are appended.
        ExerciseSetProperty = MyBase.GetInitialProperties(propGrid)

        'answer line
        exerciseGroupProperty = propGrid.AppendProperty(ExerciseSetProperty, 2, "Answer Lines", Me, "AnswerLine", "")
        exerciseGroupProperty.Property.Feel = propGrid.GetRegisteredFeel("checkbox")
        exerciseGroupProperty.Property.Value.Look = New VisualHint.SmartPropertyGrid.PropertyCheckboxLook
        ' Answer Lines is the only setting here tagged DocumentRefresh; the settings below are
        ' tagged ExerciseSetGenerate.
        exerciseGroupProperty.Property.Tag = Enumerations.PropertyTagEnumeration.DocumentRefresh
        exerciseGroupProperty.Property.Comment = "Determines whether an answer line is provided for each exercise."

        'conversion
        exerciseGroupProperty = propGrid.AppendProperty(ExerciseSetProperty, 3, "Conversion", Me, "Conversion", "")
        exerciseGroupProperty.Property.Feel = propGrid.GetRegisteredFeel("radiobutton")
        exerciseGroupProperty.Property.Value.Look = New VisualHint.SmartPropertyGrid.PropertyRadioButtonLook
        ' Makes the row tall enough to show one radio button for each displayed value, which is
        ' three here.
        exerciseGroupProperty.Property.HeightMultiplier = exerciseGroupProperty.Property.Value.GetDisplayedValues.Length
        exerciseGroupProperty.Property.Tag = Enumerations.PropertyTagEnumeration.ExerciseSetGenerate
        exerciseGroupProperty.Property.Comment = "Sets the conversion type."

        'denominators
        exerciseGroupProperty = propGrid.AppendProperty(ExerciseSetProperty, 1, "Denominators", Me, "Denominators", "")
        exerciseGroupProperty.Property.Tag = Enumerations.PropertyTagEnumeration.ExerciseSetGenerate
        exerciseGroupProperty.Property.Comment = "Sets the possible denominator values."

        ' Groups the whole-number settings under their own subcategory, so the three properties
        ' below are attached to this node rather than to the set.
        exerciseGroupProperty = propGrid.AppendSubCategory(ExerciseSetProperty, 1, "Cardinal Numbers")

        'include cardinal numbers
        myProperty = propGrid.AppendProperty(exerciseGroupProperty, 2, "Include Cardinal Numbers", Me, "IncludeCardinal", "")
        myProperty.Property.Feel = propGrid.GetRegisteredFeel("checkbox")
        myProperty.Property.Value.Look = New VisualHint.SmartPropertyGrid.PropertyCheckboxLook
        myProperty.Property.Tag = Enumerations.PropertyTagEnumeration.ExerciseSetGenerate
        myProperty.Property.Comment = "Specifies whether cardinal (whole) numbers are included in the questions."

        'maximum value
        myProperty = propGrid.AppendProperty(exerciseGroupProperty, 1, "Range High", Me, "RangeHigh", "")
        myProperty.Property.Comment = "Sets the high end of the value range. Valid values: 1 to 99."
        myProperty.Property.Tag = Enumerations.PropertyTagEnumeration.ExerciseSetGenerate

        'minimum value
        myProperty = propGrid.AppendProperty(exerciseGroupProperty, 1, "Range Low", Me, "RangeLow", "")
        myProperty.Property.Comment = "Sets the low end of the value range. Valid values: 1 to 99."
        myProperty.Property.Tag = Enumerations.PropertyTagEnumeration.ExerciseSetGenerate

        ' Runs after this set's rows are added, so the base class's closing rows come after them.
        MyBase.GetFinalProperties(propGrid)
    End Sub

    Public Sub New()
        ' WriteElement uses ElementName as the name of this set's XML element.
        MyBase.ElementName = "Fractions.FractionsDecimals"

        MyBase.Name = "Fractions and Decimals"
        MyBase.Instructions.Text = "Convert."

        MyBase.HasAnswerBank = True
    End Sub

    ''' <summary>
    ''' Each step reads what the previous step produced: fractions, then value sets, then exercises,
    ''' then their layout. The base call comes last.
    ''' </summary>
    Public Overrides Sub ExerciseSetGenerate()
        GenerateNewData()
        CreateValueSets()
        CreateExercises()
        CreateStructure()

        MyBase.ExerciseSetGenerate()
    End Sub

    ''' <summary>
    ''' Skips GenerateNewData, so the value sets already held, such as those read by ReadElement,
    ''' are kept. Exercises and layout are rebuilt from them, and then fonts and answer lines are
    ''' applied.
    ''' </summary>
    Public Overrides Sub SetupAfterOpen(ByVal width As Integer)
        Call CreateExercises()
        Call CreateStructure()
        Call RefreshStructure()

        MyBase.SetupAfterOpen(width)
    End Sub

    Public Overrides Sub Refresh()
        MyBase.Refresh()
        RefreshStructure()
    End Sub
#End Region

#Region "Generation"
    ''' <summary>
    ''' For each exercise, draws fractions until one differs from every fraction already kept,
    ''' giving up after a bounded number of tries.
    ''' </summary>
    Public Overrides Sub GenerateNewData()
        Dim denom As Integer()
        Dim randomDenominator As Integer
        Dim isDuplicate As Boolean
        Dim newfraction As Fraction
        Dim numer As Integer
        Dim cardinal As Integer

        Dim low As Integer = RangeLow
        Dim high As Integer = RangeHigh
        ' Passes the low bound through CheckMinValue along with the high bound before it is used.
        low = MyMath.Utilities.CheckMinValue(low, high)

        'get array of random denominators
        denom = MyMath.Utilities.GetRandomIntegerArray(Denominators, 200)

        'clear old data
        myFractions.Clear()

        'create the random fractions
        DuplicateCount = 0
        ' Each exercise gets its own retry counter, so a hard-to-fill slot does not use up the
        ' attempts of later slots.
        For i As Integer = 0 To NumberOfExercises - 1
            Dim counter As Integer = 0

            Do
                ' GetRandomIntegerArray was asked for 200 values, and GetRandomCounter200 picks a
                ' position in that array.
                randomDenominator = denom(Utilities.GetRandomCounter200)

                If Conversion = ConversionType.FractionToDecimal Then
                    ' Random.Next excludes its upper bound, so the numerator runs from 1 to
                    ' denominator - 1. For example, a denominator of 4 gives 1, 2 or 3.
                    numer = MyRandom.Next(1, randomDenominator)
                Else
                    numer = MyMath.Utilities.GetNonDivisibleNumerator(randomDenominator)
                End If

                If IncludeCardinal Then
                    ' Adds 1 to high because the upper bound is exclusive: with low 1 and high 9,
                    ' the whole part is 1 to 9.
                    cardinal = MyRandom.Next(low, high + 1)
                Else
                    cardinal = 0
                End If

                newfraction = New Fraction(numer, randomDenominator, cardinal)

                ' For the first exercise this loop is empty and isDuplicate keeps its initial False,
                ' so the fraction is added directly.
                For n As Integer = 0 To i - 1
                    'compare fractions
                    If newfraction = myFractions(n) Then
                        ' Uses Fraction's = operator, so that operator decides what counts as a
                        ' duplicate.
                        isDuplicate = True
                        Exit For
                    Else
                        isDuplicate = False
                    End If
                Next

                If isDuplicate = False Then
                    'found a new fraction, add fraction to collection
                    myFractions.Add(newfraction)
                    Exit Do
                Else
                    ' Attempts run from counter 0 to 1000, which is 1001 tries. On the last try
                    ' the duplicate is kept and counted, and the increment below then ends the
                    ' loop.
                    If counter = 1000 Then
                        'tried a thousand times, must be the last one
                        myFractions.Add(newfraction)
                        DuplicateCount += 1
                    End If
                End If
                counter += 1

            Loop Until counter > 1000

        Next

        ' Only sets the flag and never clears it, so a run with no duplicates leaves
        ' ShowDuplicates as it was.
        If DuplicateCount > 0 Then ShowDuplicates = True
    End Sub

    ''' <summary>
    ''' Rebuilds ValueSets from myFractions in the same order, so it must run after GenerateNewData.
    ''' </summary>
    Private Sub CreateValueSets()
        ValueSets.Clear()

        'create questions
        Dim vs As FractionsDecimalsValueSet
        For Each currentFraction As Fraction In myFractions
            vs = New FractionsDecimalsValueSet
            vs.Fraction = currentFraction

            Select Case Conversion
                Case ConversionType.FractionToDecimal
                    vs.FractionToDecimal = True
                Case ConversionType.DecimalToFraction
                    vs.FractionToDecimal = False
                Case ConversionType.Mixed
                    ' Next(2) returns 0 or 1, so each value set in a mixed set independently gets
                    ' False (decimal to fraction) or True (fraction to decimal).
                    vs.FractionToDecimal = CBool(MyRandom.Next(2))
            End Select

            ' Computes the solution after the direction is set, since the direction decides which
            ' form the answer takes.
            vs.CalculateSolution()
            ValueSets.Add(vs)
        Next
    End Sub

    Public Sub CreateExercises()
        Me.Items.Clear()

        Dim ex As FractionsDecimalsExercise
        For i As Integer = 0 To ValueSets.Count - 1
            ex = New FractionsDecimalsExercise(ValueSets(i))
            ' EditItem uses this index to update the matching answer bank entry.
            ex.ExerciseIndex = i
            Me.Items.Add(ex)
        Next
    End Sub

    Private Sub CreateStructure()
        For Each exerciseItem As Exercise In Me.Items
            exerciseItem.CreateStructure()
        Next
    End Sub

    Private Sub RefreshStructure()
        ' keyFont is 70% of the base font size, so a 12 pt base gives 8.4 pt. It is disposed once
        ' all exercises have been formatted.
        Dim baseFont As Font = MyBase.Appearance.MyFont
        Dim keyFont As Font = New Font(baseFont.FontFamily, CSng(baseFont.Size * 0.7), baseFont.Style)

        For Each exerciseItem As FractionsDecimalsExercise In Me.Items
            exerciseItem.RefreshStructureFormat(baseFont, keyFont, MyBase.Appearance.MyColor, MyBase.Appearance.MyKeyColor)
            exerciseItem.RefreshExerciseNumber(MyBase.Numbering.MyFont, MyBase.Numbering.MyColor)
        Next

        ' Runs after formatting, because label widths depend on the fonts just applied, and before
        ' CalculateDimensions, which needs the final answer line widths.
        Call SetAnswerLines()

        For Each exerciseItem As FractionsDecimalsExercise In Me.Items
            exerciseItem.CalculateDimensions()
        Next

        keyFont.Dispose()
    End Sub

    ''' <summary>
    ''' Uses two passes: the first finds the widest answer label, and the second gives every
    ''' exercise that width, so the lines align. For example, widths 40, 55 and 30 all become 55.
    ''' With no items, nothing is changed.
    ''' </summary>
    Private Sub SetAnswerLines()
        Dim width As Integer
        Dim maxWidth As Integer
        Dim showAnswerLine As Boolean = MyBase.AnswerLine

        For Each exerciseItem As Exercise In Me.Items
            width = exerciseItem.AcquireAnswerLabelWidth
            If (width > maxWidth) Then maxWidth = width
        Next

        For Each exerciseItem As Exercise In Me.Items
            exerciseItem.AnswerLineWidth = maxWidth
            exerciseItem.SetAnswerLineVisibility(showAnswerLine)
        Next
    End Sub
#End Region

#Region "Modify"
    Public Overrides Sub Shuffle()
        Dim v As New TCollection(Of FractionsDecimalsValueSet)
        Dim c As New ItemCollection
        ' newList(i) indexes both ValueSets and Items, so each value set moves together with its
        ' exercise.
        Dim newList As TCollection(Of Integer) = MyMath.Utilities.GetScrambledIntegers(Me.ValueSets.Count)

        'duplicate items in the new order 
        For i As Integer = 0 To Me.ValueSets.Count - 1
            ' Copies are taken before the collections are cleared, because the reordering reads
            ' from the originals.
            v.Add(DirectCast(Me.ValueSets(newList(i)).Clone, FractionsDecimalsValueSet))
            c.Add(DirectCast(Me.Items(newList(i)).Clone, Exercise))
        Next
        Me.ValueSets.Clear()
        Me.Items.Clear()

        'readd them back
        For Each vs As FractionsDecimalsValueSet In v
            Me.ValueSets.Add(DirectCast(vs.Clone, FractionsDecimalsValueSet))
        Next
        For Each ex As Exercise In c
            Me.Items.Add(DirectCast(ex.Clone, Exercise))
            ' Point the copy back at its reordered value set, so edits and updates reach ValueSets.
            DirectCast(Me.Items(Me.Items.Count - 1), FractionsDecimalsExercise).ValueSet = Me.ValueSets(Me.Items.Count - 1)
        Next
    End Sub
#End Region

#Region "XmlIO"
    ''' <summary>
    ''' Writes the settings, then the base class content, then a ValueSets element holding each
    ''' value set. The two end calls close ValueSets first and then this set's element.
    ''' </summary>
    Public Overrides Function WriteElement(ByVal writer As XmlTextWriter) As XmlTextWriter
        If (writer Is Nothing) Then Throw New ArgumentNullException("writer")

        writer.WriteStartElement(ElementName, "http://www.publisher.example")

        'write the properties
        writer = XmlUtilities.WriteProperties(writer, Me, "General")

        writer = MyBase.WriteElement(writer)

        'write the exercises
        writer.WriteStartElement("ValueSets", "http://www.publisher.example")

        For Each vs As FractionsDecimalsValueSet In ValueSets
            writer = vs.WriteXml(writer)
        Next

        writer.WriteEndElement()
        writer.WriteEndElement()

        Return writer
    End Function

    Public Overrides Function WriteOptions(ByVal writer As System.Xml.XmlTextWriter) As System.Xml.XmlTextWriter
        If (writer Is Nothing) Then Throw New ArgumentNullException("writer")

        'write the properties
        writer = XmlUtilities.WriteProperties(writer, Me, "General")

        writer = MyBase.WriteOptions(writer)

        Return writer
    End Function

    Public Overrides Sub ReadElement(ByVal iterator As System.Xml.XPath.XPathNodeIterator)
        ' Returns silently on a missing iterator, unlike the writers, which throw.
        If (iterator Is Nothing) Then Exit Sub

        'read properties
        Call XmlUtilities.ReadProperties(iterator, Me, "General")

        MyBase.ReadElement(iterator)

        'read the exercises
        Dim ni As XPathNodeIterator = iterator.Current.SelectDescendants("ValueSets", "http://www.publisher.example", True)
        ni.MoveNext()

        ni = ni.Current.SelectChildren(XPathNodeType.Element)

        If (ni.Count > 0) Then
            Dim vs As FractionsDecimalsValueSet
            Dim nic As XPathNodeIterator
            Do While ni.MoveNext
                vs = New FractionsDecimalsValueSet
                nic = ni.Current.SelectChildren(XPathNodeType.Element)
                vs.ReadXml(nic)
                ValueSets.Add(vs)
            Loop
        End If
    End Sub

    ''' <summary>
    ''' Reads only the settings, matching WriteOptions, and leaves ValueSets untouched.
    ''' </summary>
    Public Overrides Sub ReadOptions(ByVal iterator As System.Xml.XPath.XPathNodeIterator)
        If (iterator Is Nothing) Then Exit Sub

        'read options
        XmlUtilities.ReadProperties(iterator, Me, "General")
        MyBase.ReadOptions(iterator)
    End Sub

#End Region

    ''' <summary>
    ''' Returns True only when the item is an exercise of this set and its editor reports a change.
    ''' The answer bank entry at the exercise's index then gets the new formatted solution.
    ''' </summary>
    Public Overrides Function EditItem(ByVal item As Items.Item) As Boolean
        If (Not item Is Nothing) Then
            If item.ItemType = Enumerations.ItemTypeEnumeration.Exercise Then
                Dim ex As FractionsDecimalsExercise = TryCast(item, FractionsDecimalsExercise)
                If ex IsNot Nothing Then
                    'item is an exercise
                    If ex.Edit Then
                        Me.AnswerBank.ChangeAnswerBank(ex.ExerciseIndex, ex.AcquireFormattedSolution())
                        Return True
                    End If
                End If
            End If
        End If
        Return False
    End Function

    Public Overrides Function Clone() As Object
        ' MemberwiseClone shares every reference field, so _valueSets is replaced with a cloned
        ' collection. myFractions stays the same collection object in both.
        Dim copy As FractionsDecimals = CType(Me.MemberwiseClone, FractionsDecimals)

        copy._valueSets = CType(Me.ValueSets.Clone, TCollection(Of FractionsDecimalsValueSet))

        ' Passes the copy through the Clone(copy) overload before its exercises are re-pointed at
        ' the copied value sets.
        copy = CType(Clone(copy), FractionsDecimals)
        ' Point each copied exercise at the copy's own value set, so edits to the copy reach ValueSets.
        For i As Integer = 0 To copy.Items.Count - 1
            DirectCast(copy.Items(i), FractionsDecimalsExercise).ValueSet = copy.ValueSets(i)
        Next

        Return copy
    End Function
End Class
End Namespace
