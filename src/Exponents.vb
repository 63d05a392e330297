' Builds a set of exponent exercises: from a range, a distribution and an exponent setting, it
' draws base and exponent pairs, keeps them in ValueSets, and wraps each pair in an
' ExponentsExercise held in Items. Generation runs in a fixed order: data, then solutions, then
' exercises, then structure. Reopening a saved document skips new data and rebuilds from the value
' sets that ReadElement read back. Items and ValueSets are kept at the same count and order, which
' Shuffle and CreateExercises rely on. The property grid, XML writing and reading, editing and
' cloning all work on the same settings and value sets.
#Region " Imports "

Imports Microsoft.VisualBasic
Imports System
Imports System.Windows.Forms
Imports System.Xml
Imports System.Xml.XPath
Imports System.ComponentModel
Imports System.ComponentModel.Design
Imports System.Drawing.Design
Imports VisualHint.SmartPropertyGrid
Imports ZallaLor.MathResourceStudio5.DocData
Imports ZallaLor.MathResourceStudio5.Enumerations
Imports ZallaLor.MathResourceStudio5.Items
Imports ZallaLor.MathResourceStudio5.MyMath
Imports ZallaLor.MathResourceStudio5.MyCollections

#End Region 'Imports

Public Class Exponents

    Inherits ExerciseSet

#Region " New Terms "

    ''' <summary>
    ''' Value sets are the source data for the exercises: CreateExercises rebuilds Items from them,
    ''' and WriteElement saves them.
    ''' </summary>
    Private _valueSets As New TCollection(Of ExponentsValueSet)
    ReadOnly Property ValueSets() As TCollection(Of ExponentsValueSet)
        Get
            Return Me._valueSets
        End Get
    End Property


#End Region 'New Terms

#Region " Intrinsic Properties "

    ''' <summary>
    ''' Text form of the exponent setting; GenerateNewData expands it through GetExponents, asking
    ''' for 100 entries.
    ''' </summary>
    Private _exponents As String = 2
    <Browsable(True), _
    TypeConverter(GetType(ZallaLor.MathResourceStudio5.Properties.TypeConverters.ConverterGeneric)), _
    Editor(GetType(ZallaLor.MathResourceStudio5.Properties.Editors.EditorExponents2), GetType(UITypeEditor))> _
    Public Property Exponents() As String
        Get
            Return Me._exponents

        End Get
        Set(ByVal Value As String)
            Me._exponents = Value
        End Set
    End Property


    ''' <summary>
    ''' Upper bound for generated bases; the grid validator limits it to -999 through 999, the same
    ''' range quoted in its grid comment.
    ''' </summary>
    Private _rangeHigh As Integer = 99
    <Browsable(True), _
    PropertyValidator(GetType(PropertyValidatorMinMax), -999, 999)> _
    Public Property RangeHigh() As Integer
        Get
            Return Me._rangeHigh
        End Get
        Set(ByVal Value As Integer)
            Me._rangeHigh = Value
        End Set
    End Property


    ''' <summary>
    ''' Lower bound for bases, with the same limits; it is not checked against RangeHigh here, but
    ''' GenerateNewData passes it through CheckMinValue with the high bound before using it.
    ''' </summary>
    Private _rangeLow As Integer = 1
    <PropertyValidator(GetType(PropertyValidatorMinMax), -999, 999), _
    Browsable(True)> _
    Public Property RangeLow() As Integer
        Get
            Return Me._rangeLow
        End Get
        Set(ByVal Value As Integer)
            Me._rangeLow = Value
        End Set
    End Property


    ''' <summary>
    ''' Shown in the grid as Normal or Balanced, and handed to GetDistributedRandomInteger together
    ''' with the digit ranges.
    ''' </summary>
    Private _distribution As DistributionEnumeration = DistributionEnumeration.Balanced
    <PropertyValueDisplayedAs("Normal", "Balanced"), _
        Browsable(True)> _
    Public Property Distribution() As DistributionEnumeration
        Get
            Return Me._distribution
        End Get
        Set(ByVal Value As DistributionEnumeration)
            Me._distribution = Value
        End Set
    End Property

#End Region 'Intrinsic Properties

#Region " Overrides "

    ''' <summary>
    ''' Builds this set's page in the property grid: base properties first, then Answer Lines and
    ''' the generation inputs, then the base closing step. It throws ArgumentNullException when no
    ''' grid is given.
    ''' </summary>
    Overrides Sub GetProperties(ByVal propGrid As VisualHint.SmartPropertyGrid.PropertyGrid)

        If propGrid Is Nothing Then
            Throw New ArgumentNullException("propGrid")
        End If

        Dim propEnum As PropertyEnumerator = Nothing
        Dim propEnumLast As PropertyEnumerator = Nothing
        Dim intCategories As Integer

        'Get the name and common document properties
        propEnum = MyBase.GetInitialProperties(propGrid)

        'Create an enumerator to store a property as it is created. ***Must be set to a property page value.***
        propEnumLast = propGrid.AppendProperty(propEnum, 2, "Answer Lines", Me, "AnswerLine", "")
        propEnumLast.Property.Feel = propGrid.GetRegisteredFeel("checkbox")
        propEnumLast.Property.Value.Look = New PropertyCheckboxLook
        ' Answer Lines is tagged DocumentRefresh, while the generation inputs below are tagged
        ' ExerciseSetGenerate, so the two kinds of change can be told apart by tag.
        propEnumLast.Property.Tag = PropertyTagEnumeration.DocumentRefresh
        propEnumLast.Property.Comment = "Determines whether an answer line is provided for each exercise."

        'Add properties to the ExerciseSetGeneral category
        Dim strRange As String = -999.ToString("N0", Globalization.CultureInfo.CurrentCulture) & " to " & 999.ToString("N0", Globalization.CultureInfo.CurrentCulture)

        propEnumLast = propGrid.AppendProperty(propEnum, 1, "Exponents", Me, "Exponents", "")
        propEnumLast.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate
        propEnumLast.Property.Comment = "Sets the number of exponents."

        propEnumLast = propGrid.AppendProperty(propEnum, 1, "Range High", Me, "RangeHigh", "")
        propEnumLast.Property.Comment = "Sets the high end of the value range. Valid values: " & strRange
        propEnumLast.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate

        propEnumLast = propGrid.AppendProperty(propEnum, 1, "Range Low", Me, "RangeLow", "")
        propEnumLast.Property.Comment = "Sets the low end of the value range. Valid values: " & strRange
        propEnumLast.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate

        propEnumLast = propGrid.AppendProperty(propEnum, 3, "Distribution", Me, "Distribution", "")
        propEnumLast.Property.Feel = propGrid.GetRegisteredFeel("radiobutton")
        propEnumLast.Property.Value.Look = New PropertyRadioButtonLook
        intCategories = propEnumLast.Property.Value.GetDisplayedValues.Length
        ' One row height per displayed value, so each radio button gets its own line.
        propEnumLast.Property.HeightMultiplier = intCategories
        propEnumLast.Property.Comment = "Determines whether numbers have a normal or balanced distribution of values across the selected range."
        propEnumLast.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate

        'Set the properties to the last item so that future categories and properties can be appended.
        MyBase.GetFinalProperties(propGrid)

    End Sub

    ''' <summary>
    ''' ElementName becomes the XML tag written by WriteElement; the answer bank is switched on for
    ''' every new set.
    ''' </summary>
    Sub New()

        MyBase.New()

        ElementName = "Exponents"
        Name = "Exponents"
        Instructions.Text = "Convert the values."
        HasAnswerBank = True

    End Sub

    ''' <summary>
    ''' Order matters: value sets must exist before solutions are calculated, exercises wrap those
    ''' value sets, and structure is built on the exercises before the base class finishes.
    ''' </summary>
    Overrides Sub ExerciseSetGenerate()

        GenerateNewData()
        SetSolutions()
        CreateExercises()
        CreateStructure()
        MyBase.ExerciseSetGenerate()

    End Sub

    ''' <summary>
    ''' Called after loading, when ValueSets already holds what ReadElement read, so no new data is
    ''' drawn. Unlike generation, it also reapplies formatting; width is only passed on to the base.
    ''' </summary>
    Overrides Sub SetupAfterOpen(ByVal width As Integer)

        SetSolutions()
        CreateExercises()
        CreateStructure()
        RefreshStructure()
        MyBase.SetupAfterOpen(width)

    End Sub

    ''' <summary>
    ''' The base refresh runs first, then each exercise's format, numbering, size and answer line
    ''' are reapplied.
    ''' </summary>
    Overrides Sub Refresh()

        MyBase.Refresh()
        RefreshStructure()

    End Sub

    ''' <summary>
    ''' Draws one base and exponent pair per exercise and retries repeats so that pairs stay unique
    ''' where possible.
    ''' </summary>
    Overrides Sub GenerateNewData()

        Dim intLow As Integer
        Dim intRangeHigh As Integer
        Dim cltDigitRanges As TCollection(Of DigitRange)
        Dim boolMatch As Boolean
        Dim intBase As Integer
        Dim intExponent As Integer
        Dim intExponentCounter As Integer
        Dim intExponentArray() As Integer
        Dim i As Integer
        Dim j As Integer
        Dim p As Integer
        Dim objValueSet As ExponentsValueSet

        intLow = Me.RangeLow
        intRangeHigh = Me.RangeHigh

        ' The counter below starts at zero and wraps after index 99, so exponents are taken in
        ' array order across all exercises and reused every 100 draws.
        intExponentArray = MyMath.Utilities.GetExponents(Me.Exponents, 100)
        intLow = MyMath.Utilities.CheckMinValue(intLow, intRangeHigh)

        'Acquire a collection of balanced ranges
        cltDigitRanges = MyMath.Utilities.SetRanges(intLow, intRangeHigh)

        'Remove existing value sets
        Me.ValueSets.Clear()

        'Count of duplicates
        Me.DuplicateCount = 0

        ' Each exercise gets exactly one value set. A new pair ends the Do at once. A repeat
        ' increments p, and the repeat drawn at p = 1000 is kept and counted as a duplicate, after
        ' which p = 1001 ends the loop. ValueSets.Count therefore ends equal to NumberOfExercises.
        For i = 0 To Me.NumberOfExercises - 1
            p = 0
            Do
                intBase = MyMath.Utilities.GetDistributedRandomInteger(intLow, intRangeHigh, Me.Distribution, cltDigitRanges)
                intExponent = intExponentArray(intExponentCounter)
                intExponentCounter += 1
                If intExponentCounter = 100 Then
                    intExponentCounter = 0
                End If
                ' The new pair is compared only with pairs stored for earlier exercises, and it
                ' matches only when both base and exponent are equal, so base 2 with exponent 3
                ' differs from base 3 with exponent 2. For i = 0 this loop does not run and
                ' boolMatch keeps its starting False.
                For j = 0 To i - 1
                    If intBase = Me.ValueSets(j).Base And intExponent = Me.ValueSets(j).Exponent Then
                        boolMatch = True
                        Exit For
                    End If
                    boolMatch = False
                Next
                If boolMatch Then
                    If p = 1000 Then
                        objValueSet = New ExponentsValueSet
                        objValueSet.Base = intBase
                        objValueSet.Exponent = intExponent
                        Me.ValueSets.Add(objValueSet)
                        Me.DuplicateCount += 1
                    End If
                    p += 1
                Else
                    objValueSet = New ExponentsValueSet
                    objValueSet.Base = intBase
                    objValueSet.Exponent = intExponent
                    Me.ValueSets.Add(objValueSet)
                    Exit Do
                End If
            Loop Until p > 1000
        Next

        'Set the number of exercises having duplicate values
        If Me.DuplicateCount > 0 Then
            ' ShowDuplicates is only switched on here, never off.
            Me.ShowDuplicates = True
        End If

    End Sub

    Overrides Sub ExerciseSetUpdate()
        MyBase.ExerciseSetUpdate()
    End Sub

#End Region 'Overrides

#Region " Custom Methods "

    ''' <summary>
    ''' Runs after the value sets change and before exercises are built, both in generation and
    ''' after reopening.
    ''' </summary>
    Private Sub SetSolutions()
        For Each valueSet As ExponentsValueSet In Me.ValueSets
            valueSet.CalculateSolution()
        Next
    End Sub

    ''' <summary>
    ''' Replaces all items with one exercise per value set, in the same order; ExerciseIndex is the
    ''' position, so value set i, item i and index i line up.
    ''' </summary>
    Sub CreateExercises()

        Dim i As Integer
        Dim objExercise As ExponentsExercise

        'Start with no exercises
        Me.Items.Clear()

        'Create a new exercise for each value set
        For i = 0 To Me.ValueSets.Count - 1
            objExercise = New ExponentsExercise(Me.ValueSets(i))
            objExercise.ExerciseIndex = i
            Me.Items.Add(objExercise)
        Next

    End Sub

    Sub CreateStructure()

        Dim objExercise As Items.Exercise

        ' The loop variable is the base Exercise type, so any exercise in Items is accepted here.
        For Each objExercise In Me.Items
            objExercise.CreateStructure()
        Next

    End Sub

    Sub RefreshStructure()

        Dim objExercise As ExponentsExercise
        ' Unlike CreateStructure, this loop variable is ExponentsExercise, so every item must be
        ' of that type or the cast fails. Dimensions are calculated after formatting and
        ' numbering, before answer line visibility is set.
        For Each objExercise In Me.Items
            objExercise.RefreshStructureFormat(Me.Appearance.MyFont, Me.Appearance.MyColor, Me.Appearance.MyKeyColor)
            objExercise.RefreshExerciseNumber(Me.Numbering.MyFont, Me.Numbering.MyColor)
            objExercise.CalculateDimensions()
            objExercise.SetAnswerLineVisibility(Me.AnswerLine)
        Next
    End Sub

    ''' <summary>
    ''' Reorders value sets and exercises with the same scrambled positions, so pair i still belongs
    ''' to exercise i. For example, with three sets and pos holding 2, 0, 1, the new order is old
    ''' set 2, old set 0, old set 1.
    ''' </summary>
    Overrides Sub Shuffle()

        Dim v As New TCollection(Of ExponentsValueSet)
        Dim shuffledItems As New ItemCollection
        Dim pos As TCollection(Of Integer) = MyMath.Utilities.GetScrambledIntegers(Me.ValueSets.Count)

        'Save in new collections
        Dim i As Integer
        Dim objExercise As Items.Exercise
        For i = 0 To Me.ValueSets.Count - 1
            v.Add(CType(Me.ValueSets(pos(i)).Clone, ExponentsValueSet))
            ' Items is indexed with positions drawn from ValueSets.Count, so Items must hold at
            ' least that many exercises.
            shuffledItems.Add(CType(Me.Items(pos(i)).Clone, Items.Exercise))
        Next

        'New return in the new order
        Me.ValueSets.Clear()
        Me.Items.Clear()
        For Each vs As ExponentsValueSet In v
            Me.ValueSets.Add(CType(vs.Clone, ExponentsValueSet))
        Next
        For Each objExercise In shuffledItems
            Me.Items.Add(CType(objExercise.Clone, Items.Exercise))
        Next

        ' Exercises are rebuilt on the shuffled value sets so that each shares its value set.
        ' Each keeps its old index, the key of its own answer bank entry.
        CreateExercises()
        Me.KeepExerciseIndexes(shuffledItems)
        CreateStructure()
        RefreshStructure()

    End Sub

    ''' <summary>
    ''' Writes this set as one element: General properties, base children, then a ValueSets element
    ''' with one child per value set. ReadElement expects this layout, and the two end calls balance
    ''' the two start calls.
    ''' </summary>
    Overrides Function WriteElement(ByVal writer As XmlTextWriter) As XmlTextWriter

        'Throw an error and exit if the writer is not present
        If writer Is Nothing Then
            Throw New ArgumentNullException("writer")
        End If

        'Write the element tags and properties
        writer.WriteStartElement(Me.ElementName, "http://www.zallalor.com")
        writer = XmlUtilities.WriteProperties(writer, Me, "General")

        'Add child elements
        writer = MyBase.WriteElement(writer)

        'Write value sets, unique to this document part
        writer.WriteStartElement("ValueSets", "http://www.zallalor.com")
        For Each vs As ExponentsValueSet In Me.ValueSets
            writer = vs.WriteXml(writer)
        Next
        writer.WriteEndElement()

        'Write the ending tag
        writer.WriteEndElement()

        Return writer

    End Function

    ''' <summary>
    ''' Writes only the General properties and base options, with no value sets, so the options
    ''' carry settings without the generated data.
    ''' </summary>
    Overrides Function WriteOptions(ByVal writer As XmlTextWriter) As XmlTextWriter

        'Throw an error and exit if the writer is not present
        If writer Is Nothing Then
            Throw New ArgumentNullException("writer")
        End If

        'Write the properties
        writer = XmlUtilities.WriteProperties(writer, Me, "General")

        'Add child options
        writer = MyBase.WriteOptions(writer)

        Return writer

    End Function

    ''' <summary>
    ''' Reverses WriteElement: properties and base content come first, then the first ValueSets
    ''' element at or below the current node, each of whose child elements becomes one value set.
    ''' Value sets are appended in file order to whatever ValueSets already holds, and a missing
    ''' iterator leaves the object unchanged.
    ''' </summary>
    Overrides Sub ReadElement(ByVal iterator As XPathNodeIterator)

        'Exit if an iterator is not present
        If iterator Is Nothing Then
            Exit Sub
        End If

        'Read Properties
        XmlUtilities.ReadProperties(iterator, Me, "General")

        'Read child elements
        MyBase.ReadElement(iterator)

        'Move to the item's children
        Dim iteratorChildren As System.Xml.XPath.XPathNodeIterator

        'Move the iterator to the value set collection
        Dim iteratorValueSetCollection As XPathNodeIterator = iterator.Current.SelectDescendants("ValueSets", "http://www.zallalor.com", True)
        iteratorValueSetCollection.MoveNext()

        'Move the iterator to the value sets
        iteratorValueSetCollection = iteratorValueSetCollection.Current.SelectChildren(XPathNodeType.Element)

        If iteratorValueSetCollection.Count > 0 Then
            'Read the child item(s)
            Dim valueSet As ExponentsValueSet
            Do While iteratorValueSetCollection.MoveNext
                valueSet = New ExponentsValueSet
                ' Each value set reads from its own child elements, not from the value set element
                ' itself.
                iteratorChildren = iteratorValueSetCollection.Current.SelectChildren(XPathNodeType.Element)
                valueSet.ReadXml(iteratorChildren)
                Me.ValueSets.Add(valueSet)
            Loop
        End If

    End Sub

    ''' <summary>
    ''' Mirror of WriteOptions; a missing iterator is ignored.
    ''' </summary>
    Overrides Sub ReadOptions(ByVal iterator As XPathNodeIterator)

        'Exit if an iterator is not present
        If iterator Is Nothing Then
            Return
        End If

        'Read properties
        XmlUtilities.ReadProperties(iterator, Me, "General")

        'Read child options
        MyBase.ReadOptions(iterator)

    End Sub

    ''' <summary>
    ''' Returns True only when the item is an ExponentsExercise and its edit is accepted. The answer
    ''' bank entry keyed by ExerciseIndex then gets the new formatted solution, which is why Shuffle
    ''' keeps the old indexes.
    ''' </summary>
    Public Overrides Function EditItem(ByVal item As Item) As Boolean

        'Make sure an item is present
        If item Is Nothing OrElse item.ItemType <> ItemTypeEnumeration.Exercise Then
            Return False
        End If

        'Confirm a legitimate exercise exists
        Dim objExercise As ExponentsExercise = TryCast(item, ExponentsExercise)
        If objExercise Is Nothing Then
            Return False
        End If

        'Edit the exercise
        If objExercise.Edit() Then

            'Update solution
            Me.AnswerBank.ChangeAnswerBank(objExercise.ExerciseIndex, objExercise.AcquireFormattedSolution())

            Return True

        Else

            Return False

        End If

    End Function

    ''' <summary>
    ''' MemberwiseClone alone would leave the copy sharing the value set collection, so _valueSets
    ''' is replaced with a cloned collection before the base Clone overload copies the inherited
    ''' state into the same object.
    ''' </summary>
    Overrides Function Clone() As Object

        'Create a clone of the current instance
        Dim objClone As Exponents = DirectCast(Me.MemberwiseClone(), Exponents)
        objClone._valueSets = DirectCast(Me.ValueSets.Clone, TCollection(Of ExponentsValueSet))

        'Handle inherited cloning
        objClone = CType(Me.Clone(objClone), Exponents)

        Return objClone

    End Function

#End Region 'Custom

End Class
