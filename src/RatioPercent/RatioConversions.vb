' Builds a worksheet of ratio conversion tables, with one randomly generated set of ratios per
' exercise, and holds the settings that shape them. ExerciseSetGenerate draws new values, computes
' their solutions, hides the cells chosen by DisplayedValues, wraps each value set in an exercise
' and builds its table. After a file is read, SetupAfterOpen rebuilds the exercises from the
' loaded value sets. ValueSets and Items stay index-aligned: exercise k is created from value set
' k, and Shuffle reorders both lists with the same permutation. Settings and value sets are saved
' to and read from XML under the same element name.
Imports System.Drawing
Imports System.ComponentModel
Imports ZallaLor.MathResourceStudio5.MyMath
Imports ZallaLor.MathResourceStudio5.Enumerations
Imports ZallaLor.MathResourceStudio5.MyCollections
Imports ZallaLor.MathResourceStudio5.Factories
Imports ZallaLor.MathResourceStudio5.Fractions
Imports ZallaLor.MathResourceStudio5.Items
Imports VisualHint.SmartPropertyGrid
Imports ZallaLor.MathResourceStudio5.DocData
Imports ZallaLor.MathResourceStudio5.Globalization
Imports System.Xml
Imports System.Xml.XPath
Imports ZallaLor.MathResourceStudio5.Drawing

Namespace RatioPercent
Public Class RatioConversions
    Inherits ExerciseSet

#Region "Properties"
    ''' <summary>
    ''' Number of ratios per exercise; GenerateNewData runs its inner loop this many times for each
    ''' exercise.
    ''' </summary>
    Private _numberOfConversions As Integer = 10
    <PropertyValidator(GetType(PropertyValidatorMinMax), 1, 20)> _
    <Browsable(True)> _
    Public Property NumberOfConversions() As Integer
        Get
            Return _numberOfConversions
        End Get
        Set(ByVal Value As Integer)
            _numberOfConversions = Value
        End Set
    End Property

    ''' <summary>
    ''' Chooses which of the five value kinds stay visible in the tables; SetOptions passes it to
    ''' each value set's HideValues.
    ''' </summary>
    Private _displayedValues As RatioConversionsDisplayedValuesEnumeration = RatioConversionsDisplayedValuesEnumeration.Ratio
    <PropertyValueDisplayedAs("Percent", "Decimal", "Fraction", "Ratio", "Mixed")> _
    <Browsable(True)> _
    Public Property DisplayedValues() As RatioConversionsDisplayedValuesEnumeration
        Get
            Return _displayedValues
        End Get
        Set(ByVal Value As RatioConversionsDisplayedValuesEnumeration)
            _displayedValues = Value
        End Set
    End Property

    ''' <summary>
    ''' One value set per generated exercise. It is read-only so that the list object itself is
    ''' kept, while Clone and Shuffle replace or refill its contents.
    ''' </summary>
    Private _valueSets As New TCollection(Of RatioConversionsValueSet)
    Public ReadOnly Property ValueSets() As TCollection(Of RatioConversionsValueSet)
        Get
            Return _valueSets
        End Get
    End Property

    ''' <summary>
    ''' Passed to CalculateSolution, so changing it alters the solutions of existing value sets on
    ''' the next ExerciseSetUpdate without drawing new ratios.
    ''' </summary>
    Private _ratioAs As RatioConversionsRatioAsEnumeration = RatioConversionsRatioAsEnumeration.PartToWhole
    <PropertyValueDisplayedAs("Part to Whole", "Part to Part")> _
    <Browsable(True)> _
    Public Property RatioAs() As RatioConversionsRatioAsEnumeration
        Get
            Return _ratioAs
        End Get
        Set(ByVal Value As RatioConversionsRatioAsEnumeration)
            _ratioAs = Value
        End Set
    End Property

    ''' <summary>
    ''' Upper bound for the randomly drawn numbers. Before any draw, GenerateNewData passes RangeLow
    ''' through CheckMinValue against this value.
    ''' </summary>
    Private _rangeHigh As Integer = 10
    <Browsable(True)> _
    <PropertyValidator(GetType(PropertyValidatorMinMax), 1, 99)> _
    Public Property RangeHigh() As Integer
        Get
            Return _rangeHigh
        End Get
        Set(ByVal value As Integer)
            _rangeHigh = value
        End Set
    End Property

    ''' <summary>
    ''' Lower bound for both numerator and denominator; the validator limits it to 1 to 99.
    ''' </summary>
    Private _rangeLow As Integer = 1
    <Browsable(True)> _
    <PropertyValidator(GetType(PropertyValidatorMinMax), 1, 99)> _
    Public Property RangeLow() As Integer
        Get
            Return _rangeLow
        End Get
        Set(ByVal value As Integer)
            _rangeLow = value
        End Set
    End Property

    Private _distribution As DistributionEnumeration = DistributionEnumeration.Balanced
    <PropertyValueDisplayedAs("Normal", "Balanced")> _
    <Browsable(True)> _
    Public Property Distribution() As DistributionEnumeration
        Get
            Return _distribution
        End Get
        Set(ByVal value As DistributionEnumeration)
            _distribution = value
        End Set
    End Property

    ''' <summary>
    ''' Width of each conversion table, passed to every exercise's table in RefreshStructure.
    ''' </summary>
    Private _tableWidth As Integer = 300
    <Browsable(True)> _
    <PropertyValidator(GetType(PropertyValidatorMinMax), 200, 1400)> _
    Public Property TableWidth() As Integer
        Get
            Return _tableWidth
        End Get
        Set(ByVal value As Integer)
            _tableWidth = value
        End Set
    End Property
#End Region '------------------------------------------------------------------------------------

#Region "Property Grid"
    ''' <summary>
    ''' Adds this set's own settings to the grid between the shared entries from
    ''' GetInitialProperties and GetFinalProperties. Settings tagged ExerciseSetGenerate change the
    ''' generated data. Table Width is tagged DocumentRefresh because it only affects layout through
    ''' RefreshStructure.
    ''' </summary>
    Public Overrides Sub GetProperties(ByVal propGrid As VisualHint.SmartPropertyGrid.PropertyGrid)
        If propGrid Is Nothing Then
            Throw New ArgumentNullException("propGrid")
        End If

        Dim category As PropertyEnumerator = Nothing
        Dim propEnum As PropertyEnumerator = Nothing

        category = GetInitialProperties(propGrid)

        propEnum = propGrid.AppendProperty(category, 5, "Number of Conversions", Me, "NumberOfConversions", "")
        propEnum.[Property].Feel = propGrid.GetRegisteredFeel("editupdown")
        propEnum.[Property].Tag = PropertyTagEnumeration.ExerciseSetGenerate
        propEnum.[Property].Comment = "Sets the number of conversions in each exercise. Range 1 to 20."

        propEnum = propGrid.AppendProperty(category, 3, "Ratio As", Me, "RatioAs", "")
        propEnum.[Property].Feel = propGrid.GetRegisteredFeel("radiobutton")
        propEnum.[Property].Value.Look = New PropertyRadioButtonLook()
        ' Makes the row as tall as the number of options, so each radio button gets its own line.
        propEnum.[Property].HeightMultiplier = propEnum.[Property].Value.GetDisplayedValues().Length
        propEnum.[Property].Comment = "Determines whether ratio is a part-to-whole comparison (compare the first part to the whole) or a part-to-part comparison (compare the first part to the second part)."
        propEnum.[Property].Tag = PropertyTagEnumeration.ExerciseSetGenerate

        propEnum = propGrid.AppendProperty(category, 3, "Displayed Values", Me, "DisplayedValues", "")
        propEnum.[Property].Feel = propGrid.GetRegisteredFeel("radiobutton")
        propEnum.[Property].Value.Look = New PropertyRadioButtonLook()
        propEnum.[Property].HeightMultiplier = propEnum.[Property].Value.GetDisplayedValues().Length
        propEnum.[Property].Comment = "Sets which values are provided in the table. "
        propEnum.[Property].Tag = PropertyTagEnumeration.ExerciseSetGenerate

        propEnum = propGrid.AppendProperty(category, 1, "Values Range High", Me, "RangeHigh", "")
        propEnum.[Property].Comment = "Sets the high end of the number value range. Valid values: 1 to 99"
        propEnum.[Property].Tag = PropertyTagEnumeration.ExerciseSetGenerate

        propEnum = propGrid.AppendProperty(category, 1, "Values Range Low", Me, "RangeLow", "")
        propEnum.[Property].Comment = "Sets the low end of the number value range. Valid values: 1 to 99"
        propEnum.[Property].Tag = PropertyTagEnumeration.ExerciseSetGenerate

        propEnum = propGrid.AppendProperty(category, 5, "Table Width", Me, "TableWidth", "")
        propEnum.[Property].Feel = propGrid.GetRegisteredFeel("editupdown")
        propEnum.[Property].Comment = "Sets the width of the conversion table in 100ths of an inch (25 = 1/4 inch, 40 = 1 cm). Valid values: 200 - 1400"
        propEnum.[Property].Tag = PropertyTagEnumeration.DocumentRefresh

        GetFinalProperties(propGrid)
    End Sub
#End Region '------------------------------------------------------------------------------------

#Region "Constructors"
    ''' <summary>
    ''' Defaults to two exercises and no answer bank; the remaining settings keep their field
    ''' initial values, such as 10 conversions drawn from 1 to 10.
    ''' </summary>
    Public Sub New()
        ElementName = "RatioPercent.RatioConversions"
        Name = "Ratio Conversions"
        NumberOfExercises = 2
        Instructions.Text = "Provide the conversions for each ratio."
        HasAnswerBank = False
    End Sub
#End Region '------------------------------------------------------------------------------------

#Region "Methods"
    ''' <summary>
    ''' The order matters: solutions need the new value sets, hiding needs the computed solutions,
    ''' and exercises and their tables are built from the finished value sets before the base class
    ''' takes over.
    ''' </summary>
    Public Overrides Sub ExerciseSetGenerate()
        GenerateNewData()
        SetSolutions()
        SetOptions()
        CreateExercises()
        CreateStructure()
        MyBase.ExerciseSetGenerate()
    End Sub

    ''' <summary>
    ''' Value sets come from ReadElement, so only the exercises and tables are rebuilt before
    ''' formatting is applied.
    ''' </summary>
    Public Overrides Sub SetupAfterOpen(ByVal width As Integer)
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
    ''' Keeps the existing ratios and only recomputes solutions and hidden cells, so changes to
    ''' RatioAs or DisplayedValues take effect without new random values.
    ''' </summary>
    Public Overloads Overrides Sub ExerciseSetUpdate()
        SetSolutions()
        SetOptions()
        MyBase.ExerciseSetUpdate()
    End Sub

    ''' <summary>
    ''' Fills ValueSets with NumberOfExercises sets, each holding NumberOfConversions ratios. Each
    ''' ratio gets up to 1001 attempts (k3 from 0 to 1000). On the last attempt, a duplicate or a
    ''' second ratio equal to one is accepted anyway. Every accepted duplicate is counted in
    ''' DuplicateCount.
    ''' </summary>
    Public Overrides Sub GenerateNewData()
        Dim includesUnity As Boolean
        Dim fDenominator As Integer, fNumerator As Integer
        Dim duplicateFound As Boolean
        Dim myRatio As RatioValue

        Dim myValueSet As RatioConversionsValueSet

        Dim rangeStart As Integer = RangeLow
        Dim rangeEnd As Integer = RangeHigh

        'Check for illogic in range values
        rangeStart = MyMath.Utilities.CheckMinValue(rangeStart, rangeEnd)

        ValueSets.Clear()
        DuplicateCount = 0

        ' includesUnity is reset for each exercise, so the one-ratio-equal-to-one limit applies
        ' per value set.
        For k1 As Integer = 0 To NumberOfExercises - 1
            myValueSet = New RatioConversionsValueSet
            includesUnity = False
            For k2 As Integer = 0 To NumberOfConversions - 1
                For k3 As Integer = 0 To 1000
                    myRatio = New RatioValue
                    ' The denominator is drawn first and then caps the numerator, so each ratio is
                    ' at most one. With range 1 to 10, a denominator of 4 allows numerators 1 to
                    ' 4. The +1 on each upper bound lets that bound itself be drawn under
                    ' System.Random's exclusive-upper convention.
                    fDenominator = MyRandom.Next(rangeStart, rangeEnd + 1)
                    fNumerator = MyRandom.Next(rangeStart, fDenominator + 1)
                    myRatio.Fraction = New Fraction(fNumerator, fDenominator, 0)
                    ' Only one ratio equal to one is allowed per value set. A further one is
                    ' rejected and another pair is drawn, except on the last attempt.
                    If myRatio.Fraction.Numerator = myRatio.Fraction.Denominator Then
                        If includesUnity = False Then
                            includesUnity = True
                        ElseIf k3 < 1000 Then
                            'has already has 1 included so do it again
                            Continue For
                        End If
                    End If
                    ' A ratio is only added once it passes both the unity check and the duplicate
                    ' check; Exit For then moves on to the next conversion.
                    duplicateFound = IsDuplicate(myRatio, myValueSet.RatioValues)
                    If duplicateFound = False Then
                        myValueSet.RatioValues.Add(myRatio)
                        Exit For
                    Else
                        ' When the last attempt is still a duplicate, it is kept so the set always
                        ' reaches NumberOfConversions entries, and DuplicateCount records it.
                        If k3 = 1000 Then
                            myValueSet.RatioValues.Add(myRatio)
                            DuplicateCount += 1
                            Exit For
                        End If
                    End If

                Next
            Next
            ValueSets.Add(myValueSet)
        Next

        ' Sets the flag only when duplicates occurred.
        If DuplicateCount > 0 Then
            ShowDuplicates = True
        End If

    End Sub

    ''' <summary>
    ''' Compares the stored numerator and denominator of the new ratio against each ratio already in
    ''' the set. Whether 2/4 and 1/2 count as the same therefore depends on the values Fraction
    ''' keeps. An empty collection returns False.
    ''' </summary>
    Private Shared Function IsDuplicate( _
      ByVal ratioValue As RatioValue, _
      ByVal ratioValues As TCollection(Of RatioValue) _
    ) As Boolean
        For k1 As Integer = 0 To ratioValues.Count - 1
            If ratioValues(k1).Fraction.Numerator = ratioValue.Fraction.Numerator _
            And ratioValues(k1).Fraction.Denominator = ratioValue.Fraction.Denominator Then
                Return True
            End If
        Next
        Return False
    End Function

    Private Sub SetOptions()
        For Each valueSet As RatioConversionsValueSet In ValueSets
            valueSet.HideValues(DisplayedValues)
        Next
    End Sub

    Private Sub SetSolutions()
        For Each valueSet As RatioConversionsValueSet In ValueSets
            valueSet.CalculateSolution(RatioAs)
        Next
    End Sub

    ''' <summary>
    ''' Rebuilds Items from scratch. Each exercise keeps a reference to its value set, and its
    ''' ExerciseIndex is its position in ValueSets.
    ''' </summary>
    Public Sub CreateExercises()
        Me.Items.Clear()
        Dim exercise As RatioConversionsExercise
        For k1 As Integer = 0 To ValueSets.Count - 1
            exercise = New RatioConversionsExercise(ValueSets(k1))
            exercise.ExerciseIndex = k1
            Me.Items.Add(exercise)
        Next
    End Sub

    Public Sub CreateStructure()
        For Each exercise As Exercise In Items
            exercise.CreateStructure()
        Next
    End Sub

    ''' <summary>
    ''' Runs two passes: formatting and numbering are applied to every exercise first, then
    ''' dimensions are read. CalculateDimensions takes its size from the table after Refresh has set
    ''' its font and width.
    ''' </summary>
    Public Sub RefreshStructure()
        For Each exercise As RatioConversionsExercise In Items
            exercise.RefreshStructureFormat(Appearance.MyFont, Appearance.MyColor, Appearance.MyKeyColor, TableWidth)
            exercise.RefreshExerciseNumber(Numbering.MyFont, Numbering.MyColor)
        Next

        For Each exercise As RatioConversionsExercise In Items
            exercise.CalculateDimensions()
        Next
    End Sub

    ''' <summary>
    ''' Uses one scrambled index list for both collections, so exercise k still pairs with value set
    ''' k after the reorder. The clones are cloned again when added back. Afterwards, each exercise
    ''' holds its own copy of its value set rather than the object stored in ValueSets.
    ''' </summary>
    Public Overrides Sub Shuffle()
        Dim indices As TCollection(Of Integer)
        Dim clonedValueSets As New TCollection(Of RatioConversionsValueSet)
        Dim clonedExercises As New ItemCollection

        indices = MyMath.Utilities.GetScrambledIntegers(ValueSets.Count)
        For k1 As Integer = 0 To ValueSets.Count - 1
            clonedValueSets.Add(DirectCast(ValueSets(indices(k1)).Clone, RatioConversionsValueSet))
            clonedExercises.Add(DirectCast(Items(indices(k1)).Clone, Exercise))
        Next

        ValueSets.Clear()
        Items.Clear()

        For Each valueSet As RatioConversionsValueSet In clonedValueSets
            ValueSets.Add(DirectCast(valueSet.Clone, RatioConversionsValueSet))
        Next

        For Each exercise As Exercise In clonedExercises
            Items.Add(DirectCast(exercise.Clone, Exercise))
        Next
    End Sub

    ''' <summary>
    ''' Writes one element for the set containing the General properties and the base-class content.
    ''' Inside it, a ValueSets wrapper holds each value set's XML in list order. The two closing
    ''' calls end the wrapper and then the set element.
    ''' </summary>
    Public Overrides Function WriteElement(ByVal writer As System.Xml.XmlTextWriter) As System.Xml.XmlTextWriter
        If writer Is Nothing Then
            Throw New ArgumentNullException("writer")
        End If

        writer.WriteStartElement(ElementName, "http://www.zallalor.com") 'add element node for object
        writer = XmlUtilities.WriteProperties(writer, Me, "General") 'save properties in element node
        writer = MyBase.WriteElement(writer)

        writer.WriteStartElement("ValueSets", "http://www.zallalor.com")

        For Each valueSet As RatioConversionsValueSet In ValueSets
            writer = valueSet.WriteXml(writer)
        Next

        writer.WriteEndElement()
        writer.WriteEndElement() 'end element node
        Return writer
    End Function

    Public Overrides Function WriteOptions(ByVal writer As System.Xml.XmlTextWriter) As System.Xml.XmlTextWriter
        If writer Is Nothing Then
            Throw New ArgumentNullException("writer")
        End If

        writer = XmlUtilities.WriteProperties(writer, Me, "General")
        writer = MyBase.WriteOptions(writer)
        Return writer
    End Function

    ''' <summary>
    ''' Reads properties and base data, then finds the first ValueSets descendant and creates one
    ''' value set per child element. Each value set reads from that child's own child elements,
    ''' which matches the layout written by WriteElement.
    ''' </summary>
    Public Overrides Sub ReadElement(ByVal iterator As System.Xml.XPath.XPathNodeIterator)
        If iterator Is Nothing Then Exit Sub
        Dim valueSet As RatioConversionsValueSet
        Dim increment As XPathNodeIterator

        XmlUtilities.ReadProperties(iterator, Me, "General")
        MyBase.ReadElement(iterator)
        'NOTE:  put items here, rather than in method called by base class,
        'because if put it there, it would be cleared when items are loaded from that location.

        Dim stats As XPathNodeIterator = iterator.Current.SelectDescendants("ValueSets", "http://www.zallalor.com", True)
        ' Moves onto the ValueSets node found by the search, so that its children can be selected.
        stats.MoveNext()
        stats = stats.Current.SelectChildren(XPathNodeType.Element)
        If stats.Count > 0 Then
            While stats.MoveNext
                valueSet = New RatioConversionsValueSet
                increment = stats.Current.SelectChildren(XPathNodeType.Element)
                valueSet.ReadXml(increment)
                ValueSets.Add(valueSet)
            End While
        End If
    End Sub

    Public Overrides Sub ReadOptions(ByVal iterator As System.Xml.XPath.XPathNodeIterator)
        If iterator Is Nothing Then Exit Sub
        XmlUtilities.ReadProperties(iterator, Me, "General")
        MyBase.ReadOptions(iterator)
    End Sub

    ''' <summary>
    ''' Returns False for a missing item, a non-exercise item, or an exercise of another type. The
    ''' answer bank is only updated, at the exercise's index, when the exercise's Edit reports a
    ''' change.
    ''' </summary>
    Public Overrides Function EditItem(ByVal item As Item) As Boolean
        Dim myExercise As RatioConversionsExercise

        If item Is Nothing _
        OrElse item.ItemType <> ItemTypeEnumeration.Exercise Then Return False

        myExercise = TryCast(item, RatioConversionsExercise)
        If myExercise Is Nothing Then Return False

        If myExercise.Edit = True Then
            AnswerBank.ChangeAnswerBank(myExercise.ExerciseIndex, myExercise.AcquireFormattedSolution)
            Return True
        Else
            Return False
        End If
    End Function

    ''' <summary>
    ''' MemberwiseClone would leave the copy sharing the same ValueSets collection, so a cloned
    ''' collection replaces it before the base class copies its own state.
    ''' </summary>
    Public Overrides Function Clone() As Object
        Dim clonedObject As RatioConversions = DirectCast(MyBase.MemberwiseClone(), RatioConversions)
        clonedObject._valueSets = DirectCast(ValueSets.Clone(), TCollection(Of RatioConversionsValueSet))
        clonedObject = DirectCast(MyBase.Clone(clonedObject), RatioConversions)
        Return clonedObject
    End Function
#End Region
End Class
End Namespace
