Imports System.ComponentModel
Imports System.Drawing.Design
Imports System.Xml
Imports System.Xml.XPath
Imports VisualHint.SmartPropertyGrid
Imports ZallaLor.MathResourceStudio5.DocData
Imports ZallaLor.MathResourceStudio5.Enumerations
Imports ZallaLor.MathResourceStudio5.Items
Imports ZallaLor.MathResourceStudio5.MyCollections

''' <summary>
''' Each InputOutputValueSet becomes one table of four rows. All rows in a table share one
''' operation and one second value.
''' </summary>
Public Class InputOutput : Inherits ExerciseSet

#Region "Private Variables"
    Private _valueSets As New TCollection(Of InputOutputValueSet)
    Private _operation As InputOutputOperationEnumerations = InputOutputOperationEnumerations.Addition
    Private _firstValueRangeHigh As Integer = 10
    Private _firstValueRangeLow As Integer = 1
    Private _secondValueRangeHigh As Integer = 10
    Private _secondValueRangeLow As Integer = 1
    Private _tableCompletion As Boolean = True
    Private _tableWidth As Integer = 180
    Private _headerColor As Color = Color.LightSteelBlue
#End Region

#Region "Properties"

    Friend Property ValueSets As TCollection(Of InputOutputValueSet)
        Get
            Return _valueSets
        End Get
        Set(value As TCollection(Of InputOutputValueSet))
            _valueSets = value
        End Set
    End Property

    <PropertyValueDisplayedAs(New String() {"Addition", "Subtraction", "Multiplication", "Division"})> _
    <Browsable(True)> _
    Public Property Operation As InputOutputOperationEnumerations
        Get
            Return _operation
        End Get
        Set(value As InputOutputOperationEnumerations)
            _operation = value
        End Set
    End Property

    <PropertyValidator(GetType(PropertyValidatorMinMax), New Object() {-999, 999}), _
    Browsable(True)> _
    Public Property FirstValueRangeHigh As Integer
        Get
            Return _firstValueRangeHigh
        End Get
        Set(value As Integer)
            _firstValueRangeHigh = value
        End Set
    End Property

    <PropertyValidator(GetType(PropertyValidatorMinMax), New Object() {-999, 999}), _
    Browsable(True)> _
    Public Property FirstValueRangeLow As Integer
        Get
            Return _firstValueRangeLow
        End Get
        Set(value As Integer)
            _firstValueRangeLow = value
        End Set
    End Property

    <PropertyValidator(GetType(PropertyValidatorMinMax), New Object() {-999, 999}), _
    Browsable(True)> _
    Public Property SecondValueRangeHigh As Integer
        Get
            Return _secondValueRangeHigh
        End Get
        Set(value As Integer)
            _secondValueRangeHigh = value
        End Set
    End Property

    <PropertyValidator(GetType(PropertyValidatorMinMax), New Object() {-999, 999}), _
    Browsable(True)> _
    Public Property SecondValueRangeLow As Integer
        Get
            Return _secondValueRangeLow
        End Get
        Set(value As Integer)
            _secondValueRangeLow = value
        End Set
    End Property


    <PropertyValueDisplayedAs(New String() {"", ""}), _
    Browsable(True)> _
    Public Property TableCompletion As Boolean
        Get
            Return _tableCompletion
        End Get
        Set(value As Boolean)
            _tableCompletion = value
        End Set
    End Property

    <PropertyValidator(GetType(PropertyValidatorMinMax), New Object() {100, 300}), _
    Browsable(True)> _
    Public Property TableWidth As Integer
        Get
            Return _tableWidth
        End Get
        Set(value As Integer)
            _tableWidth = value
        End Set
    End Property

    <Browsable(True), _
    Editor(GetType(Properties.Editors.EditorColor), GetType(UITypeEditor)), _
    ForceEditor()> _
    Public Property HeaderColor As Color
        Get
            Return _headerColor
        End Get
        Set(value As Color)
            _headerColor = value
        End Set
    End Property
#End Region

#Region "Overloaded Methods"

    Public Overrides Sub GetProperties(propGrid As VisualHint.SmartPropertyGrid.PropertyGrid)
        If propGrid Is Nothing Then Throw New ArgumentNullException("propGrid")
        Dim propertyEnum As PropertyEnumerator = Nothing
        Dim prop As PropertyEnumerator = Nothing
        Dim subProp As PropertyEnumerator = Nothing

        propertyEnum = GetInitialProperties(propGrid)

        'operation
        prop = propGrid.AppendProperty(propertyEnum, 2, "Operation", Me, "Operation", "")
        prop.Property.Feel = propGrid.GetRegisteredFeel("checkbox")
        prop.Property.Value.Look = New PropertyCheckboxLook()
        ' One grid row is given to each displayed operation name, so every checkbox gets its
        ' own line.
        prop.Property.HeightMultiplier = prop.Property.Value.GetDisplayedValues.Length
        prop.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate
        prop.Property.Comment = "Sets the active operations. NOTE: If no operations are selected, the activity will default to the addition operation."

        'first value
        prop = propGrid.AppendSubCategory(propertyEnum, 1, "First Value")

        subProp = propGrid.AppendProperty(prop, 1, "Range High", Me, "FirstValueRangeHigh", "")
        subProp.Property.Comment = "Sets the high end of the value range. Valid values: -999 to 999."
        subProp.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate

        subProp = propGrid.AppendProperty(prop, 1, "Range Low", Me, "FirstValueRangeLow", "")
        subProp.Property.Comment = "Sets the low end of the value range. Valid values: -999 to 999."
        subProp.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate

        'second value
        prop = propGrid.AppendSubCategory(propertyEnum, 1, "Second Value")

        subProp = propGrid.AppendProperty(prop, 1, "Range High", Me, "SecondValueRangeHigh", "")
        subProp.Property.Comment = "Sets the high end of the value range. Valid values: -999 to 999."
        subProp.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate

        subProp = propGrid.AppendProperty(prop, 1, "Range Low", Me, "SecondValueRangeLow", "")
        subProp.Property.Comment = "Sets the low end of the value range. Valid values: -999 to 999."
        subProp.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate

        prop = propGrid.AppendSubCategory(propertyEnum, 1, "Table")
        subProp = propGrid.AppendProperty(prop, 2, "Table Completion", Me, "TableCompletion", "")
        subProp.Property.Feel = propGrid.GetRegisteredFeel("checkbox")
        subProp.Property.Value.Look = New PropertyCheckboxLook()
        subProp.Property.Tag = PropertyTagEnumeration.DocumentRefresh
        subProp.Property.Comment = "Sets whether the input output table must be completed by the student."

        subProp = propGrid.AppendProperty(prop, 5, "Width", Me, "TableWidth", "")
        subProp.Property.Feel = propGrid.GetRegisteredFeel("editupdown")
        subProp.Property.Comment = "Sets the width of each match-up exercise in 100ths of an inch (25 = 1/4 inch, 40 = 1 cm). Valid values: 100 to 300"
        subProp.Property.Tag = PropertyTagEnumeration.DocumentRefresh

        subProp = propGrid.AppendProperty(prop, 1, "Header Color", Me, "HeaderColor", "")
        subProp.Property.Tag = PropertyTagEnumeration.DocumentRefresh
        subProp.Property.Comment = "The background color of the table header. Press the ellipsis button to display the color selection dialog."

        GetFinalProperties(propGrid)
    End Sub
#End Region

#Region "New"
    ''' <summary>
    ''' New sets start with three tables and no answer bank.
    ''' </summary>
    Public Sub New()
        MyBase.New()
        ElementName = "InputOutput"
        Name = "Input Output"
        Instructions.Text = "Fill in the empty blanks. Write a rule to represent the relationship between input and output."
        HasAnswerBank = False
        NumberOfExercises = 3
    End Sub
#End Region

#Region "Public Methods"

#Region "ExerciseSetGenerate"
    ''' <summary>
    ''' The order matters. Data is generated first, exercises are built from it, and then their
    ''' structure is built before the base class runs.
    ''' </summary>
    Public Overrides Sub ExerciseSetGenerate()
        GenerateNewData()
        CreateExercises()
        CreateStructure()
        MyBase.ExerciseSetGenerate()
    End Sub
#End Region

#Region "SetupRestoredDocument"
    ''' <summary>
    ''' Value sets have already been loaded by ReadElement, so nothing is regenerated here.
    ''' Exercises are rebuilt from the saved values and formatted before the base setup uses
    ''' their size.
    ''' </summary>
    Public Overrides Sub SetupAfterOpen(width As Integer)
        CreateExercises()
        CreateStructure()
        'recreate the structure objects here.
        RefreshStructure()
        MyBase.SetupAfterOpen(width)
    End Sub
#End Region

#Region "Refresh"
    Public Overrides Sub Refresh()
        MyBase.Refresh()
        RefreshStructure()
    End Sub

    Public Overrides Sub ExerciseSetUpdate()
        MyBase.ExerciseSetUpdate()
    End Sub
#End Region

#Region "GenerateData"
    Public Overrides Sub GenerateNewData()
        ' Get the array of selected operations
        Dim selectedOperations As New ArrayList
        Dim operation As InputOutputOperationEnumeration
        Dim randomIndex As Integer

        selectedOperations = GetSelectedOperationArray()
        If selectedOperations.Count = 0 Then Exit Sub

        ' Old sets are removed first, so the table-level IsDuplicate only compares against
        ' tables made in this run.
        ValueSets.Clear()

        DuplicateCount = 0
        ' Exactly NumberOfExercises sets are added. A set still duplicated after 101 draws is
        ' kept anyway and counted in DuplicateCount.
        For value = 0 To NumberOfExercises - 1
            ' initialize a new value set
            Dim valueSet As New InputOutputValueSet()
            For duplicateAttempt = 0 To 100
                ' randomly select an operation from the list of selected ops
                randomIndex = MyRandom.Next(0, selectedOperations.Count)
                operation = CType(selectedOperations(randomIndex), InputOutputOperationEnumeration)
                ' assign operation collection to the operation in value set
                valueSet.InputOutputValues = GetOperationValuesCollection(operation)
                ' Check that this value does not already exist in the document, then break.
                If Not IsDuplicate(valueSet) Then
                    ValueSets.Add(valueSet)
                    Exit For
                End If
                If duplicateAttempt = 100 Then
                    ValueSets.Add(valueSet)
                    DuplicateCount += 1
                End If
            Next
        Next

        'show user if there are duplicates
        If DuplicateCount > 0 Then
            ' This only ever turns the flag on; nothing here turns it off.
            ShowDuplicates = True
        End If

    End Sub

    ''' <summary>
    ''' Returns one table of four rows that all share a single random second value. A new second
    ''' value is drawn on each restart.
    ''' </summary>
    Private Function GetOperationValuesCollection(ByVal operation As InputOutputOperationEnumeration) As TCollection(Of InputOutputValue)
        Dim operationValues As New TCollection(Of InputOutputValue)
        Dim sum As Integer
        Dim value1 As Integer
        Dim rangeLow1, rangeHigh1 As Integer
        Dim value2 As Integer
        Dim rangeLow2, rangeHigh2 As Integer
        Dim duplicateCount As Integer
        Dim tempValue As InputOutputValue
        Dim isDuplicateCombination As Boolean

        ' Check that proper range parameters are being used
        rangeLow1 = FirstValueRangeLow
        rangeHigh1 = FirstValueRangeHigh
        rangeLow2 = SecondValueRangeLow
        rangeHigh2 = SecondValueRangeHigh
        rangeLow1 = MyMath.Utilities.CheckMinValue(rangeLow1, rangeHigh1)
        rangeLow2 = MyMath.Utilities.CheckMinValue(rangeLow2, rangeHigh2)

        ' For a passed operation, assign values to each member of the collection
        ' Check to make sure that no duplicates exist
        For duplicateRestartCount = 0 To 5
            ' Clear the operationValues collection every time a new duplicate check is made
            operationValues.Clear()
            ' Select a random constant for second value of input output relationship
            value2 = MyRandom.Next(rangeLow2, rangeHigh2 + 1)
            ' initiate local flag for duplicates
            isDuplicateCombination = False

            ' Each pass adds exactly one row, so every table has four rows. The table-level
            ' IsDuplicate indexes rows 0 to 3 on that basis.
            For duplicateCheck = 0 To 3

                ' Begin duplicate scan here - if four duplicate are found in a row,
                ' begin next group of four
                For duplicateCount = 0 To 50
                    tempValue = New InputOutputValue
                    ' pick a value for value1 in the relationship value2 + value1 = sum
                    Select Case operation
                        Case InputOutputOperationEnumeration.Addition
                            value1 = MyRandom.Next(rangeLow1, rangeHigh1 + 1)
                            sum = value1 + value2
                            Exit Select
                        Case InputOutputOperationEnumeration.Subtraction
                            ' Prevent negative numbers from being used in this problem...
                            ' Try up to 100 times to find a number for value1 to prevent a negative sum from being used.
                            For attempt = 0 To 100
                                ' Up to 101 draws are made to get value1 >= value2. If none
                                ' succeeds, the last draw is kept and the output is negative.
                                ' For example, first range 1 to 3 with value2 = 5 always gives
                                ' a negative output.
                                value1 = MyRandom.Next(rangeLow1, rangeHigh1 + 1)
                                If Not value1 < value2 Then Exit For
                            Next
                            sum = value1 - value2
                            Exit Select
                        ' With both ranges limited to -999..999, the largest product in
                        ' magnitude is 999 × 999 = 998001, well inside Integer.
                        Case InputOutputOperationEnumeration.Multiplication
                            value1 = MyRandom.Next(rangeLow1, rangeHigh1 + 1)
                            sum = value1 * value2
                            Exit Select
                        ' The drawn number becomes the quotient and the input is quotient ×
                        ' value2, so every division comes out exact. For example, value2 = 4
                        ' and a draw of 6 give input 24 and output 6. Here the first range
                        ' limits the output, not the input.
                        Case InputOutputOperationEnumeration.Division
                            ' Pick a value for "sum" which is in the valueRange family
                            value1 = MyRandom.Next(rangeLow1, rangeHigh1 + 1)
                            sum = value1
                            value1 = value1 * value2
                            Exit Select
                    End Select

                    tempValue.Input1 = value1
                    tempValue.Input2 = value2
                    tempValue.Output = sum
                    tempValue.Operation = operation
                    If Not IsDuplicate(tempValue, operationValues) Then
                        operationValues.Add(tempValue)
                        ' Each unique row clears the flag. A restart therefore depends only on
                        ' whether the row added last was forced in as a duplicate.
                        isDuplicateCombination = False
                        Exit For
                    Else
                        If duplicateCount = 50 Then
                            operationValues.Add(tempValue)
                            isDuplicateCombination = True
                            Exit For
                        End If
                    End If
                Next duplicateCount ' Scan for duplicates

            Next duplicateCheck
            ' After six passes, the last table is returned whether or not it holds duplicates.
            If Not isDuplicateCombination Then
                Exit For
            End If

        Next

        Return operationValues

    End Function

    ''' <summary>
    ''' A row counts as a duplicate only when operation, both inputs and output all match an
    ''' existing row. An empty collection never matches.
    ''' </summary>
    Private Function IsDuplicate(ByVal opValues As InputOutputValue, opValuesCollection As TCollection(Of InputOutputValue)) As Boolean
        ' Receives ValueItem to be compared to all current values in Collection of ValueItems
        ' Function discerns whether or not the ValueItem values exist in the collection already


        ' Initialize variables
        Dim count As Integer
        Dim duplicateFound As Boolean
        ' Loop through the collection of current values
        For count = 0 To opValuesCollection.Count - 1
            ' Test for duplicate values
            If opValuesCollection(count).Input1 = opValues.Input1 AndAlso _
            opValuesCollection(count).Input2 = opValues.Input2 AndAlso _
            opValuesCollection(count).Operation = opValues.Operation AndAlso _
            opValuesCollection(count).Output = opValues.Output _
            Then duplicateFound = True
        Next
        Return duplicateFound
    End Function

    ''' <summary>
    ''' A table counts as used if any one of its rows equals the row in the same position of an
    ''' earlier table. Both tables must have at least four rows.
    ''' </summary>
    Private Function IsDuplicate(ByVal valueSet As InputOutputValueSet) As Boolean
        'Loops through all value sets, running inner loop to
        'check every value in each value set to make sure that that exact set hasn't already been used
        For i = 0 To ValueSets.Count - 1
            For j = 0 To 3
                If ValueSets(i).InputOutputValues.Item(j).Operation = valueSet.InputOutputValues.Item(j).Operation AndAlso _
                    ValueSets(i).InputOutputValues.Item(j).Input1 = valueSet.InputOutputValues.Item(j).Input1 AndAlso _
                    ValueSets(i).InputOutputValues.Item(j).Input2 = valueSet.InputOutputValues.Item(j).Input2 AndAlso _
                    ValueSets(i).InputOutputValues.Item(j).Output = valueSet.InputOutputValues.Item(j).Output Then
                    Return True
                End If
            Next
        Next
        Return False
    End Function
#End Region

    Private Function GetSelectedOperationArray() As ArrayList
        ' create operation index
        Dim selectedOperations As New ArrayList
        ' Operation is read as bit flags: 1 is addition, 2 subtraction, 4 multiplication and 8
        ' division. Each Case lists every value from 1 to 15 that contains that bit. For
        ' example, 5 selects addition and multiplication. 0, or any value above 15, matches no
        ' case.
        Dim opIndex As Integer = Operation
        Select Case opIndex
            Case 1, 3, 5, 7, 9, 11, 13, 15 'scan to see if it is going to be addition
                selectedOperations.Add(InputOutputOperationEnumeration.Addition)
                Exit Select
        End Select
        Select Case opIndex
            Case 2, 3, 6, 7, 10, 11, 14, 15 'scan to see if it is going to be subtraction
                selectedOperations.Add(InputOutputOperationEnumeration.Subtraction)
                Exit Select
        End Select
        Select Case opIndex
            Case 4, 5, 6, 7, 12, 13, 14, 15 'scan to see if it is going to be multiplication
                selectedOperations.Add(InputOutputOperationEnumeration.Multiplication)
                Exit Select
        End Select
        Select Case opIndex
            Case 8, 9, 10, 11, 12, 13, 14, 15 'scan to see if it is going to be division
                selectedOperations.Add(InputOutputOperationEnumeration.Division)
                Exit Select
        End Select
        ' This fallback means the list is never empty.
        If selectedOperations.Count = 0 Then selectedOperations.Add(InputOutputOperationEnumeration.Addition)
        Return selectedOperations
    End Function
#End Region

#Region "Structure"

    ''' <summary>
    ''' Replaces every item. ExerciseIndex follows the current order of ValueSets.
    ''' </summary>
    Public Sub CreateExercises()
        Items.Clear()
        For index As Integer = 0 To ValueSets.Count - 1
            Dim exercise As New InputOutputExercise(ValueSets(index))
            exercise.ExerciseIndex = index
            Items.Add(exercise)
        Next
    End Sub

    ''' <summary>
    ''' Needs CreateExercises to have filled Items first.
    ''' </summary>
    Public Sub CreateStructure()
        For Each exercise As Items.Exercise In Items
            exercise.CreateStructure()
        Next
    End Sub

    ''' <summary>
    ''' Every item is cast to InputOutputExercise, so any other item type in Items throws. Sizes
    ''' are measured only after formatting, because CalculateDimensions reads the table's size.
    ''' </summary>
    Public Sub RefreshStructure()
        For Each exercise As InputOutputExercise In Items
            exercise.RefreshStructureFormat(Appearance.MyFont, Appearance.MyColor, Appearance.MyKeyColor, TableCompletion, TableWidth, HeaderColor)
            exercise.RefreshExerciseNumber(Numbering.MyFont, Numbering.MyColor)
        Next
        For Each exercise As InputOutputExercise In Items
            exercise.CalculateDimensions()
        Next
    End Sub

#End Region

#Region "Shuffle"
    ''' <summary>
    ''' Both collections are indexed with the same scrambled position, so the Nth value set and
    ''' the Nth exercise stay paired. This relies on Items and ValueSets having the same count.
    ''' </summary>
    Public Overrides Sub Shuffle()
        ' Create new Collections
        Dim newValueSetCollection As New TCollection(Of InputOutputValueSet)
        Dim newItemCollection As New Items.ItemCollection
        Dim scrambledIntegers As TCollection(Of Integer)

        ' Fill Collections
        scrambledIntegers = MyMath.Utilities.GetScrambledIntegers(ValueSets.Count)

        For valueSetIndex = 0 To ValueSets.Count - 1
            newValueSetCollection.Add(CType(ValueSets.Item(scrambledIntegers(valueSetIndex)).Clone, InputOutputValueSet))
            newItemCollection.Add(CType(Items.Item(scrambledIntegers(valueSetIndex)).Clone, Items.Exercise))
        Next

        ' Clear old Collections
        ValueSets.Clear()
        Items.Clear()

        ' Copy new Collections into old, now shuffled, Collections
        For Each valueSet As InputOutputValueSet In newValueSetCollection
            ValueSets.Add(CType(valueSet.Clone, InputOutputValueSet))
        Next

        For Each item As Items.Item In newItemCollection
            Items.Add(CType(item.Clone, Items.Exercise))
        Next
    End Sub
#End Region

#Region "Write Xml"

    ''' <summary>
    ''' The element order written here is general properties, then base properties, then
    ''' ValueSets. ReadElement reads them back in that order. The namespace must match the one
    ''' ReadElement searches.
    ''' </summary>
    Public Overrides Function WriteElement(writer As XmlTextWriter) As XmlTextWriter
        'verify that the writer variable has been initialized
        If writer Is Nothing Then Throw New ArgumentNullException("writer")
        'write the XML

        'write the InputOutput element start tag and namespace declaration
        writer.WriteStartElement(ElementName, "http://www.publisher.example")

        'write all of the general properties
        writer = XmlUtilities.WriteProperties(writer, Me, "General")

        'write all of the ExerciseSet properties
        writer = MyBase.WriteElement(writer)

        'write all the value sets
        writer.WriteStartElement("ValueSets", "http://www.publisher.example")

        For Each valueSet As InputOutputValueSet In ValueSets
            writer = valueSet.WriteXml(writer)
        Next

        writer.WriteEndElement() 'close ValueSets

        writer.WriteEndElement() 'close InputOutput element

        Return writer 'return the writer so WriteXml in Project can do its thing!
    End Function

    Public Overrides Function WriteOptions(writer As XmlTextWriter) As XmlTextWriter
        'verify that the writer variable has been initialized
        If writer Is Nothing Then Throw New ArgumentNullException("writer")
        'write the XML

        'write all of the general properties
        writer = XmlUtilities.WriteProperties(writer, Me, "General")

        'write all of the ExerciseSet properties
        writer = MyBase.WriteOptions(writer)

        Return writer 'return the writer so WriteXml in Project can do its thing!
    End Function

#End Region

#Region "Read Xml"

    Public Overrides Sub ReadElement(iterator As XPathNodeIterator)
        If (iterator IsNot Nothing) Then
            'read all of the general properties
            XmlUtilities.ReadProperties(iterator, Me, "General")
            'read all of the exerciseset properties
            MyBase.ReadElement(iterator)
            Dim attributeIterator As XPathNodeIterator
            ' Takes the first ValueSets element found at or below the current node. Each child
            ' element of it is one value set.
            Dim valueSetIterator As XPathNodeIterator = iterator.Current.SelectDescendants("ValueSets", "http://www.publisher.example", True)
            'select the first ValueSets in the document
            valueSetIterator.MoveNext()
            'select the children of the ValueSets element
            valueSetIterator = valueSetIterator.Current.SelectChildren(XPathNodeType.Element)
            ' Value sets read here are appended; nothing in this method clears ValueSets
            ' beforehand.
            If valueSetIterator.Count > 0 Then
                Dim valueSet As InputOutputValueSet
                While valueSetIterator.MoveNext()
                    valueSet = New InputOutputValueSet
                    'select all of the attributes of the valueSet in the XmlDocument
                    attributeIterator = valueSetIterator.Current.SelectChildren(XPathNodeType.Element)
                    valueSet.ReadXml(attributeIterator)
                    ValueSets.Add(valueSet)
                End While
            End If
        End If
    End Sub

    Public Overrides Sub ReadOptions(iterator As XPathNodeIterator)
        If (iterator IsNot Nothing) Then
            'read all of the general properties
            XmlUtilities.ReadProperties(iterator, Me, "General")
            'read all of the exerciseset properties
            MyBase.ReadOptions(iterator)
        End If
    End Sub

    ''' <summary>
    ''' Returns True only for an InputOutputExercise whose Edit reports a change.
    ''' </summary>
    Public Overrides Function EditItem(ByVal item As Items.Item) As Boolean
        Dim result As Boolean
        If item IsNot Nothing AndAlso item.ItemType = Enumerations.ItemTypeEnumeration.Exercise Then
            Dim exercise As InputOutputExercise = TryCast(item, InputOutputExercise)
            If exercise IsNot Nothing AndAlso exercise.Edit() Then result = True
        End If
        Return result
    End Function

#End Region

#Region "Clone"
    ''' <summary>
    ''' MemberwiseClone would share ValueSets with the source, so the collection is replaced
    ''' with a clone before the base class copies its own fields.
    ''' </summary>
    Public Overrides Function Clone() As Object
        Dim newObject As InputOutput = CType(MyBase.MemberwiseClone, InputOutput)
        newObject.ValueSets = CType(Me.ValueSets.Clone, TCollection(Of InputOutputValueSet))
        newObject = CType(MyBase.Clone(newObject), InputOutput)
        Return newObject
    End Function
#End Region

End Class
