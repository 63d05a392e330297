Imports System.Xml
Imports System.Xml.XPath

Imports VisualHint.SmartPropertyGrid

Imports ZallaLor.MathResourceStudio5.XmlUtilities

Imports ZallaLor.MathResourceStudio5.DocData
Imports ZallaLor.MathResourceStudio5.MyCollections
Imports ZallaLor.MathResourceStudio5.Items
Imports ZallaLor.MathResourceStudio5.Enumerations
Imports ZallaLor.MathResourceStudio5.Components

Namespace Puzzles

''' <summary>
''' Exercise set of addition box puzzles. ValueSets holds the puzzle data, one entry per exercise,
''' and Items holds the drawable exercises built from it in the same order.
''' </summary>
Public Class AdditionBox

    Inherits ExerciseSet

#Region " Constructor "

    ''' <summary>
    ''' Constructor.
    ''' </summary>
    Public Sub New()
        'ElementName
        Me.ElementName = "Puzzles.AdditionBox"
        'Name
        Me.Name = "Addition Box"
        'NumberOfExercises
        Me.NumberOfExercises = 1
        'Instructions
        Me.Instructions.Text = "Solve."
        'HasAnswerBank
        Me.HasAnswerBank = False
        'OkToPrintForLimited
        Me.OkToPrintForLimited = True
    End Sub

#End Region

#Region " Properties "

#Region " Exercise Properties "

    ''' <summary>
    ''' Kept in step with Items by position: CreateExercises wraps ValueSets(i) as the exercise with
    ''' ExerciseIndex i.
    ''' </summary>
    Private _valueSets As New TCollection(Of AdditionBoxValueSet)
    ''' <summary>ValueSets/exercises in this item.</summary>
    Public ReadOnly Property ValueSets() As TCollection(Of AdditionBoxValueSet)
        Get
            Return _valueSets
        End Get
    End Property

    Private _boxSize As AdditionBoxSizeEnumeration = AdditionBoxSizeEnumeration.FourX
    <System.ComponentModel.Browsable(True)> _
    <PropertyValueDisplayedAs(New String() {"2 x 2", "3 x 3", "4 x 4", "5 x 5", "6 x 6", "7 x 7", "8 x 8", "9 x 9", "10 x 10"})> _
    Public Property BoxSize() As AdditionBoxSizeEnumeration
        Get
            Return _boxSize
        End Get
        Set(ByVal value As AdditionBoxSizeEnumeration)
            _boxSize = value
        End Set
    End Property

    Private _hidden As AdditionBoxHiddenEnumeration = AdditionBoxHiddenEnumeration.Fifty
    <PropertyValueDisplayedAs(New String() {"10%", "20%", "30%", "40%", "50%", "60%", "70%", "80%"})> _
    <System.ComponentModel.Browsable(True)> _
    Public Property Hidden() As AdditionBoxHiddenEnumeration
        Get
            Return _hidden
        End Get
        Set(ByVal value As AdditionBoxHiddenEnumeration)
            _hidden = value
        End Set
    End Property

    Private _rangeHigh As Integer = 10
    <PropertyValidator(GetType(PropertyValidatorMinMax), -999, 999)> _
    <System.ComponentModel.Browsable(True)> _
    Public Property RangeHigh() As Integer
        Get
            Return _rangeHigh
        End Get
        Set(ByVal value As Integer)
            _rangeHigh = value
        End Set
    End Property

    Private _rangeLow As Integer = 1
    <PropertyValidator(GetType(PropertyValidatorMinMax), -999, 999)> _
    <System.ComponentModel.Browsable(True)> _
    Public Property RangeLow() As Integer
        Get
            Return _rangeLow
        End Get
        Set(ByVal value As Integer)
            _rangeLow = value
        End Set
    End Property

    Private _distribution As DistributionEnumeration = DistributionEnumeration.Balanced
    <PropertyValueDisplayedAs(New String() {"Normal", "Balanced"})> _
    <System.ComponentModel.Browsable(True)> _
    Public Property Distribution() As DistributionEnumeration
        Get
            Return _distribution
        End Get
        Set(ByVal value As DistributionEnumeration)
            _distribution = value
        End Set
    End Property

    ''' <summary>
    ''' Kept as text and passed unchanged to ApplyValues during generation.
    ''' </summary>
    Private _decimals As String = CStr(0)
    <System.ComponentModel.Browsable(True)> _
    <System.ComponentModel.TypeConverter(GetType(ZallaLor.MathResourceStudio5.Properties.TypeConverters.ConverterGeneric))> _
    <System.ComponentModel.Editor(GetType(ZallaLor.MathResourceStudio5.Properties.Editors.EditorDecimalPlaces), GetType(System.Drawing.Design.UITypeEditor))> _
    Public Property Decimals() As String
        Get
            Return _decimals
        End Get
        Set(ByVal value As String)
            _decimals = value
        End Set
    End Property


#End Region

#End Region

#Region " Methods "

#Region " GetProperties "

    ''' <summary>
    ''' This method populates the property grid with the properties
    ''' pertinent to this item.  This shouldn't be called outside of this
    ''' item.
    ''' </summary>
    Public Overrides Sub GetProperties(ByVal propGrid As PropertyGrid)
        'Make sure parameter is passed.
        If propGrid Is Nothing Then
            Throw New ArgumentNullException(NameOf(propGrid))
        End If
        'Source Properties
        Dim sourceProperties As PropertyEnumerator = Nothing
        Dim property1 As PropertyEnumerator = Nothing
        'Populate sourceProperties with the controls
        'initial properties of this item.
        sourceProperties = GetInitialProperties(propGrid)

        'BoxSize
        property1 = propGrid.AppendProperty(sourceProperties, 3, "Box Size", Me, "BoxSize", "")
        property1.Property.Feel = propGrid.GetRegisteredFeel("radiobutton")
        property1.Property.Value.Look = New PropertyRadioButtonLook()
        'Add room for 9 choices.
        property1.Property.HeightMultiplier = property1.Property.Value.GetDisplayedValues().Length
        property1.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate
        property1.Property.Comment = "Sets the size of the addition box as number of rows by number of columns."

        'Range Low and High
        Dim validRangeText As String = (-999).ToString("N0", Globalization.CultureInfo.CurrentCulture) & " to " & (999).ToString("N0", Globalization.CultureInfo.CurrentCulture)
        'RangeHigh
        property1 = propGrid.AppendProperty(sourceProperties, 1, "Range High", Me, "RangeHigh", "")
        property1.Property.Comment = "Sets the high end of the value range. Valid values: " & validRangeText
        property1.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate
        'RangeLow
        property1 = propGrid.AppendProperty(sourceProperties, 1, "Range Low", Me, "RangeLow", "")
        property1.Property.Comment = "Sets the low end of the value range. Valid values: " & validRangeText
        property1.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate

        'Distribution
        property1 = propGrid.AppendProperty(sourceProperties, 3, "Distribution", Me, "Distribution", "")
        property1.Property.Feel = propGrid.GetRegisteredFeel("radiobutton")
        property1.Property.Value.Look = New PropertyRadioButtonLook()
        'Add room for 2 choices.
        property1.Property.HeightMultiplier = property1.Property.Value.GetDisplayedValues().Length
        property1.Property.Comment = "Determines whether numbers have a normal or balanced distribution of values across the selected range."
        property1.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate

        'Decimals
        property1 = propGrid.AppendProperty(sourceProperties, 8001, "Decimals", Me, "Decimals", "")
        property1.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate
        property1.Property.Comment = "Sets the number of decimal places in the numbers."

        'Hidden
        property1 = propGrid.AppendProperty(sourceProperties, 3, "Hidden Values", Me, "Hidden", "")
        property1.Property.Feel = propGrid.GetRegisteredFeel("radiobutton")
        property1.Property.Value.Look = New PropertyRadioButtonLook()
        'Add room for 8 choices.
        property1.Property.HeightMultiplier = property1.Property.Value.GetDisplayedValues().Length
        property1.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate
        property1.Property.Comment = "Sets the approximate percentage of values that are hidden."

        'Finally, load up the other properties.
        Me.GetFinalProperties(propGrid)
    End Sub

#End Region

#Region " AdditionBoxSet Generic Methods "

    ''' <summary>
    ''' This regenerates the data for a new set of exercises.
    ''' </summary>
    ''' <remarks>This uses the overridden version only.</remarks>
    Public Overrides Sub ExerciseSetGenerate()
        'Overrides the default method: This is customized for this item.
        Me.GenerateNewData()
        ' Order matters: GenerateNewData fills ValueSets, CreateExercises wraps each set in an
        ' exercise, and CreateStructure then builds each exercise's table from its set.
        Me.CreateExercises()
        'Once the exercises have been remade, we need to create the structure in relation to the exercise set classes.
        Me.CreateStructure()
        'Always call MyBase.ExerciseSetGenerate.
        MyBase.ExerciseSetGenerate()
    End Sub

    ''' <summary>
    ''' This method is called after opening an XML file.  This exists so
    ''' that the set can update itself after knowing the column width.
    ''' </summary>
    Public Overrides Sub SetupAfterOpen(ByVal width As Integer)
        ' Rebuilds exercises from the ValueSets read from the file, without generating new data,
        ' so an opened file keeps its puzzles.
        Me.CreateExercises()
        Me.CreateStructure()
        Me.RefreshStructure()
        'Always call MyBase.SetupAfterOpen!
        MyBase.SetupAfterOpen(width)
    End Sub

    ''' <summary>Update method for the exercise set after editing an exercise using dialogs.</summary>
    Public Overrides Sub Refresh()
        ' Base refresh runs first, then the exercise formatting is reapplied.
        MyBase.Refresh()
        Me.RefreshStructure()
    End Sub
    ''' <summary>Refresh SelectedItem after formatting changes.</summary>
    Public Overrides Sub ExerciseSetUpdate()
        Me.RefreshStructure()
        'Always call MyBase.ExerciseSetUpdate()
        MyBase.ExerciseSetUpdate()
    End Sub

    ''' <summary>This regenerates the data for a new set of exercises.</summary>
    Public Overrides Sub GenerateNewData()
        'Set counters for exercise set generation.
        Dim ValueSet As AdditionBoxValueSet
        Dim i As Integer
        Dim t As Integer
        'Get valid range.
        Dim validLow As Integer = Me.RangeLow
        Dim validHigh As Integer = Me.RangeHigh
        ' The range is prepared once here, and every exercise in this run uses the same low and
        ' high values.
        validLow = MyMath.Utilities.CheckMinValue(validLow, validHigh)
        'Clear up the collections... 
        Me.ValueSets.Clear()
        ' Reset per generation, so the count reflects only this set's duplicates.
        Me.DuplicateCount = 0

        'Start making exercise set.
        For i = 0 To Me.NumberOfExercises - 1
            'Make the exercise...
            t = 0
            ' Up to 51 attempts per exercise (t = 0 to 50). A unique puzzle leaves the loop at
            ' once. Otherwise attempt 50 is kept anyway, so every exercise always gets exactly one
            ' value set: 5 exercises always give 5 ValueSets.
            Do
                'Create set of values. (i.e, one exercise's worth)
                ValueSet = New AdditionBoxValueSet()
                'BoxSize
                ValueSet.BoxSize = CInt(Me.BoxSize)
                'This builds the table data objects, setting column/row counts, totals, and answers.
                ValueSet.ValuesTable.Build(CInt(Me.BoxSize))
                'Apply the values to the data table.
                ValueSet.ValuesTable.ApplyValues(validLow, validHigh, CInt(Me.Hidden), Me.MyRandom, Me.Distribution, Me.Decimals)
                'Calculate the answers and remove outliers from the data table structures.
                ValueSet.ValuesTable.CalculateAnswers()

                'Now check to see if this is already in the collection.
                If Not Me.IsDuplicate(ValueSet) Then
                    'It's a keeper.
                    Me.ValueSets.Add(ValueSet)      'Add the problem to the ValueSets collection.
                    Exit Do
                ElseIf t = 50 Then
                    Me.ValueSets.Add(ValueSet)      'Add the problem to the ValueSets collection.
                    Me.DuplicateCount += 1
                End If
                'For Do/Loop.
                t += 1
                ' Reached after the forced add on attempt 50, which ends the retries.
                If t > 50 Then Exit Do
            Loop
        Next
        ' Only ever set to True here. A run with no duplicates does not clear it.
        If Me.DuplicateCount > 0 Then Me.ShowDuplicates = True
    End Sub

    ''' <summary>
    ''' This function checks to see if AdditionBoxValueSet is already in the collection.
    ''' </summary>
    ''' <param name="valueSet">Single exercise's worth of data set.</param>
    Private Function IsDuplicate(ByVal valueSet As AdditionBoxValueSet) As Boolean
        ' Two sets count as duplicates when every cell Value matches position by position.
        ' Precondition: valueSet has at least as many cells as each stored set, because its cells
        ' are indexed by the stored set's count.
        For t As Integer = 0 To Me.ValueSets.Count - 1
            Dim allSame As Boolean = True
            For i As Integer = 0 To Me.ValueSets(t).ValuesTable.Cells.Count - 1
                If Me.ValueSets(t).ValuesTable.Cells(i).Value <> valueSet.ValuesTable.Cells(i).Value Then
                    allSame = False
                    Exit For
                End If
            Next
            If allSame Then
                'It is a duplicate.
                Return True
            End If
        Next
        Return False
    End Function

    ''' <summary>This assigns the constants and the values to the exercises.</summary>
    Public Sub CreateExercises()
        Dim i As Integer
        Dim exercise As AdditionBoxExercise
        'Clear the sets
        Me.Items.Clear()

        'Assign constants and values.
        For i = 0 To Me.ValueSets.Count - 1
            exercise = New AdditionBoxExercise(Me.ValueSets(i))
            exercise.ExerciseIndex = i
            Me.Items.Add(exercise)
        Next
    End Sub

    ''' <summary>This creates the puzzle and adds to AnswerBank.</summary>
    Public Sub CreateStructure()
        ' Must follow CreateExercises, because it builds tables for whatever Items currently
        ' holds.
        For Each exercise As Exercise In Me.Items
            exercise.CreateStructure()
        Next
    End Sub

    ''' <summary>Just updates formatting.</summary>
    Public Sub RefreshStructure()
        'Update appearance.
        For Each exercise As AdditionBoxExercise In Me.Items
            exercise.RefreshStructureFormat(Me.Appearance.MyFont, Me.Appearance.MyColor, Me.Appearance.MyKeyColor)
            exercise.RefreshExerciseNumber(Me.Numbering.MyFont, Me.Numbering.MyColor)
        Next
        'Do Height and SetLocations after producing exercise, as sizes may change.
        For Each exercise As AdditionBoxExercise In Me.Items
            exercise.CalculateDimensions()
        Next
    End Sub

    ''' <summary>Shuffles the exercise set. (or, re-orders exercises to change order of exercises)</summary>
    Public Overrides Sub Shuffle()
        ' The same scrambled index list reorders both ValueSets and Items, so the set and the
        ' exercise at each position still belong together.
        Dim sets As New TCollection(Of AdditionBoxValueSet)
        Dim exercises As New ItemCollection
        'Scrambles the number sequence
        Dim myInts As TCollection(Of Integer) = MyMath.Utilities.GetScrambledIntegers(Me.ValueSets.Count)
        'Create and scramble a cloned collection.
        For i As Integer = 0 To Me.ValueSets.Count - 1
            ' Copies are taken before the two collections are cleared below, because both are
            ' refilled from these copies.
            sets.Add(DirectCast(Me.ValueSets(myInts(i)).Clone, AdditionBoxValueSet))
            exercises.Add(DirectCast(Me.Items(myInts(i)).Clone, Exercise))
        Next

        'Empty the current collection.
        Me.ValueSets.Clear()
        Me.Items.Clear()
        'Add the scrambled items.
        For Each [set] As AdditionBoxValueSet In sets
            Me.ValueSets.Add(DirectCast([set].Clone, AdditionBoxValueSet))
        Next
        For Each exercise As Exercise In exercises
            Me.Items.Add(DirectCast(exercise.Clone, Exercise))
        Next
    End Sub

#End Region

#Region " Write XML "

    ''' <summary>
    ''' Writes the XML for this item.
    ''' </summary>
    Public Overrides Function WriteElement(ByVal writer As XmlTextWriter) As XmlTextWriter
        'Make sure valid writer was passed.
        If writer Is Nothing Then
            Throw New ArgumentNullException(NameOf(writer))
        End If
        ' Layout read back by ReadElement: general properties, then base content, then one
        ' ValueSets element holding each value set.
        writer.WriteStartElement(Me.ElementName, "http://www.zallalor.com")
        writer = XmlUtilities.WriteProperties(writer, Me, "General")
        writer = MyBase.WriteElement(writer)
        'Items
        writer.WriteStartElement("ValueSets", "http://www.zallalor.com")
        For Each ValueSet As AdditionBoxValueSet In Me.ValueSets
            writer = ValueSet.WriteXml(writer)
        Next
        writer.WriteEndElement()
        ' Closes ValueSets first and then the item element opened above.
        writer.WriteEndElement()
        'End the exercise set element.
        Return writer
    End Function

    ''' <summary>
    ''' Write the XML for exercise set options.
    ''' </summary>
    Public Overrides Function WriteOptions(ByVal writer As XmlTextWriter) As XmlTextWriter
        'Make sure valid writer was passed.
        If writer Is Nothing Then
            Throw New ArgumentNullException(NameOf(writer))
        End If
        writer = XmlUtilities.WriteProperties(writer, Me, "General")
        writer = MyBase.WriteOptions(writer)
        Return writer
    End Function

#End Region

#Region " Read XML "

    ''' <summary>
    ''' Reads the XML for this item.
    ''' </summary>
    Public Overrides Sub ReadElement(ByVal iterator As XPathNodeIterator)
        'Make sure that valid iterator is passed.
        If iterator Is Nothing Then
            Exit Sub
        End If
        'Get properties.
        XmlUtilities.ReadProperties(iterator, Me, "General")
        'Read the other components.
        MyBase.ReadElement(iterator)

        Dim childIterator As XPathNodeIterator
        ' Finds the first ValueSets element at or below the current node. With matchSelf True, the
        ' current node itself can match.
        Dim nodeIterator As XPathNodeIterator = iterator.Current.SelectDescendants("ValueSets", "http://www.zallalor.com", True)    'GoTo the node that has the item.
        nodeIterator.MoveNext()
        ' Each element child is one value set.
        nodeIterator = nodeIterator.Current.SelectChildren(XPathNodeType.Element)
        If nodeIterator.Count > 0 Then
            Dim item As AdditionBoxValueSet
            ' Read sets are appended to ValueSets. The collection is not cleared here.
            While nodeIterator.MoveNext
                item = New AdditionBoxValueSet()
                ' ReadXml receives the element children of the value set, not the value set
                ' element itself.
                childIterator = nodeIterator.Current.SelectChildren(XPathNodeType.Element)
                item.ReadXml(childIterator)
                Me.ValueSets.Add(item)
            End While
        End If
    End Sub

    ''' <summary>
    ''' Reads the XML for exercise set options.
    ''' </summary>
    Public Overrides Sub ReadOptions(ByVal iterator As XPathNodeIterator)
        'Make sure that valid iterator is passed.
        If iterator Is Nothing Then
            Exit Sub
        End If
        'Get properties.
        XmlUtilities.ReadProperties(iterator, Me, "General")
        'Read the other components.
        MyBase.ReadOptions(iterator)
    End Sub

#End Region

#Region " Edit Item "

    ''' <summary>
    ''' Callback for editing exercises in ResourceControl.
    ''' </summary>
    ''' <returns>True for refresh needed.</returns>
    Public Overrides Function EditItem(ByVal item As Item) As Boolean
        'Handle nulls.
        If item Is Nothing Then Return False
        ' Only exercises can be edited. Anything else, or a failed cast, ends at End Function and
        ' returns False.
        If item.ItemType = ItemTypeEnumeration.Exercise Then
            Dim exercise As AdditionBoxExercise = TryCast(item, AdditionBoxExercise)
            ' AdditionBoxExercise.Edit only shows a message and returns False, so this branch does
            ' not update the answer bank for this item.
            If exercise IsNot Nothing AndAlso exercise.Edit() Then
                'Need Refresh!
                Me.AnswerBank.ChangeAnswerBank(exercise.ExerciseIndex, exercise.AcquireFormattedSolution())
                Return True
            End If
        End If
    End Function

#End Region

#Region " Clone "

    ''' <summary>
    ''' Copies the data of this object to a new instance.
    ''' </summary>
    Public Overrides Function Clone() As Object
        ' MemberwiseClone copies the _valueSets reference. It is replaced below so the clone does
        ' not share the original's collection object.
        Dim tEx As AdditionBox = DirectCast(MemberwiseClone, AdditionBox)
        'Reinitialize collection.
        tEx._valueSets = DirectCast(Me.ValueSets.Clone, TCollection(Of AdditionBoxValueSet))
        'Also clone base members.
        Return DirectCast(Me.Clone(tEx), AdditionBox)
    End Function

#End Region

#End Region

End Class

End Namespace
