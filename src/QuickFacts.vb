' Builds a worksheet of basic arithmetic facts. GenerateNewData draws operand pairs into ValueSets
' for the operations picked in Operation, using the pipe-delimited FirstValue and SecondValue
' lists. SetSolutions computes each answer, CreateExercises wraps each value set in a
' QuickFactsExercise whose ExerciseIndex is its position, and CreateStructure and RefreshStructure
' lay the exercises out. ValueSets and Items run in parallel, with item i built from value set i,
' so anything that reorders or refills one must rebuild the other, as Shuffle does. Saved
' documents store the value sets, and SetupAfterOpen replays the solve, build and layout steps on
' them.
Imports System.Xml
Imports System.Xml.Serialization
Imports System.Xml.XPath
Imports VisualHint.SmartPropertyGrid
Imports ZallaLor.MathResourceStudio5.DocData
Imports ZallaLor.MathResourceStudio5.MyCollections
Imports ZallaLor.MathResourceStudio5.Enumerations
Imports ZallaLor.MathResourceStudio5.Items
Imports ZallaLor.MathResourceStudio5.MyMath
Imports ZallaLor.MathResourceStudio5.Print
Imports ZallaLor.MathResourceStudio5.Properties.Editors
Imports ZallaLor.MathResourceStudio5.Properties.TypeConverters

Public Class QuickFacts
    Inherits ExerciseSet

#Region "Constructor & Events"

    Sub New()
        MyBase.New()

        ' ElementName is the tag WriteElement opens for this set.
        ElementName = "QuickFacts"
        Name = "Quick Facts"
        Instructions.Text = "Calculate."
        HasAnswerBank = True
        OkToPrintForLimited = True

    End Sub


    ''' <summary>
    ''' Order matters: answers are computed on the new value sets before exercises are built from
    ''' them, and layout needs the exercises, so the base call runs last on the finished items.
    ''' </summary>
    Public Overrides Sub ExerciseSetGenerate()

        GenerateNewData()
        SetSolutions()
        CreateExercises()
        CreateStructure()
        MyBase.ExerciseSetGenerate()

    End Sub

    ''' <summary>
    ''' After loading, the value sets restored by ReadElement are solved, turned into exercises and
    ''' laid out before the base setup runs.
    ''' </summary>
    Public Overrides Sub SetupAfterOpen(ByVal width As Integer)
        SetSolutions()
        CreateExercises()
        CreateStructure()
        RefreshStructure()
        MyBase.SetupAfterOpen(width)
    End Sub

    ''' <summary>
    ''' The base refresh runs first, then formatting, answer lines and sizes are reapplied to the
    ''' existing exercises without regenerating any data.
    ''' </summary>
    Public Overrides Sub Refresh()
        MyBase.Refresh()
        RefreshStructure()
    End Sub


    ''' <summary>
    ''' Answers are recomputed in place; the exercises share these value sets, so they do not need
    ''' rebuilding.
    ''' </summary>
    Public Overrides Sub ExerciseSetUpdate()
        SetSolutions()
        MyBase.ExerciseSetUpdate()
    End Sub


#End Region


#Region "Collections"

    ''' <summary>
    ''' Holds one entry per exercise in display order; CreateExercises builds Items index for index
    ''' from this collection.
    ''' </summary>
    Private _valueSets As New TCollection(Of QuickFactsValueSet)()
    Public ReadOnly Property ValueSets() As TCollection(Of QuickFactsValueSet)
        Get
            Return _valueSets
        End Get
    End Property

#End Region


#Region "GenerateExercises"

    ''' <summary>
    ''' Fills ValueSets with NumberOfExercises entries. Each slot gets up to 1001 attempts to avoid
    ''' repeating the operands and operation of an earlier slot; if every attempt repeats, the last
    ''' repeat is kept and counted in DuplicateCount, which raises ShowDuplicates.
    ''' </summary>
    Public Overrides Sub GenerateNewData()
        Dim selectedOperationArray As ArrayList = New ArrayList()
        selectedOperationArray = GetSelectedOperationArray()
        ' GetSelectedOperationArray always adds Addition when nothing is selected, so the list
        ' reaching the draw below is never empty.
        If selectedOperationArray.Count = 0 Then Exit Sub

        ' Utilities builds these pools from the pipe lists; MyRandom.Next(100) below indexes 0 to
        ' 99, so each pool needs at least 100 entries.
        Dim firstValueArray() As Integer = Utilities.GetRandomIntegerArray(FirstValue, 100)
        Dim secondValueArray() As Integer = Utilities.GetRandomIntegerArray(SecondValue, 100)

        Dim minusFirstValueArray() As Integer
        Dim minusSecondValueArray() As Integer

        Dim random As Integer
        Dim select1 As Integer, select2 As Integer

        Dim valueSet As QuickFactsValueSet

        Dim pass As Integer
        Dim duplicate As Boolean

        ValueSets.Clear()

        'Create Data
        DuplicateCount = 0
        For exercise As Integer = 0 To NumberOfExercises - 1
            pass = 0
            Do
                ' Picks an index into the selected operations list, choosing one operation per
                ' attempt.
                random = Utilities.GetRandomInteger(0, selectedOperationArray.Count)
                Dim selectedOperation As QuickFactsOperationEnumeration = CType(selectedOperationArray.Item(random), QuickFactsOperationEnumeration)

                Select Case selectedOperation
                    Case QuickFactsOperationEnumeration.Addition
                        random = MyRandom.Next(100)
                        select1 = firstValueArray(random)
                        random = MyRandom.Next(100)
                        select2 = secondValueArray(random)
                    ' Subtraction avoids negative answers: both lists are reshuffled on every
                    ' attempt, and the first pair in scan order with select1 >= select2 is used.
                    ' Example: first [2,1,3] and second [5,2] try 2-5 and then stop at 2-2.
                    Case QuickFactsOperationEnumeration.Subtraction
                        minusFirstValueArray = GetLimitedValuesArray(FirstValue)
                        minusSecondValueArray = GetLimitedValuesArray(SecondValue)
                        For s1 As Integer = 0 To minusFirstValueArray.Length - 1
                            select1 = minusFirstValueArray(s1)
                            For s2 As Integer = 0 To minusSecondValueArray.Length - 1
                                select2 = minusSecondValueArray(s2)
                                If select1 >= select2 Then Exit For
                            Next
                            If select1 >= select2 Then Exit For
                        Next
                    Case QuickFactsOperationEnumeration.Multiplication
                        random = MyRandom.Next(100)
                        select1 = firstValueArray(random)
                        random = MyRandom.Next(100)
                        select2 = secondValueArray(random)
                    ' Division is built backwards so it divides evenly: a drawn 6 and 3 become 18
                    ' ÷ 3 with quotient 6, and a drawn divisor of 0 is turned into 1.
                    Case QuickFactsOperationEnumeration.Division
                        random = MyRandom.Next(100)
                        select1 = firstValueArray(random)
                        random = MyRandom.Next(100)
                        select2 = secondValueArray(random)
                        If select2 = 0 Then select2 = 1
                        select1 = select1 * select2
                End Select

                ' Compares only against slots already filled in this run; for the first exercise
                ' nothing is compared and duplicate is still False.
                For i As Integer = 0 To exercise - 1
                    If select1 = ValueSets(i).FirstValue And select2 = ValueSets(i).SecondValue And selectedOperation = ValueSets(i).Operation Then
                        duplicate = True
                        Exit For
                    Else
                        duplicate = False
                    End If
                Next

                If Not duplicate Then
                    valueSet = New QuickFactsValueSet()
                    valueSet.FirstValue = select1
                    valueSet.SecondValue = select2
                    valueSet.Operation = selectedOperation
                    ValueSets.Add(valueSet)
                    Exit Do
                Else
                    ' On pass 1000, the 1001st attempt, the repeated pair is accepted; pass then
                    ' becomes 1001 and the loop ends, so each slot receives exactly one value set.
                    If pass = 1000 Then
                        valueSet = New QuickFactsValueSet()
                        valueSet.FirstValue = select1
                        valueSet.SecondValue = select2
                        valueSet.Operation = selectedOperation
                        ValueSets.Add(valueSet)
                        DuplicateCount += 1
                    End If
                End If
                pass += 1
            Loop While pass <= 1000
        Next
        If DuplicateCount > 0 Then ShowDuplicates = True
    End Sub

    ''' <summary>
    ''' Decodes Operation as a bit mask with 1 for Addition, 2 for Subtraction, 4 for Multiplication
    ''' and 8 for Division; each Case lists the values from 1 to 15 that have that bit set. Example:
    ''' 10 (8+2) yields Subtraction, then Division.
    ''' </summary>
    Private Function GetSelectedOperationArray() As ArrayList
        Dim selectedOperationArray As ArrayList = New ArrayList()

        Select Case CInt(Operation)
            Case 1, 3, 5, 7, 9, 11, 13, 15
                selectedOperationArray.Add(QuickFactsOperationEnumeration.Addition)
        End Select

        Select Case CInt(Operation)
            Case 2, 3, 6, 7, 10, 11, 14, 15
                selectedOperationArray.Add(QuickFactsOperationEnumeration.Subtraction)
        End Select

        Select Case CInt(Operation)
            Case 4, 5, 6, 7, 12, 13, 14, 15
                selectedOperationArray.Add(QuickFactsOperationEnumeration.Multiplication)
        End Select

        Select Case CInt(Operation)
            Case 8, 9, 10, 11, 12, 13, 14, 15
                selectedOperationArray.Add(QuickFactsOperationEnumeration.Division)
        End Select

        ' An empty selection, meaning 0 or a value outside 1 to 15, falls back to Addition,
        ' matching the note shown in the property grid.
        If selectedOperationArray.Count = 0 Then selectedOperationArray.Add(QuickFactsOperationEnumeration.Addition)

        Return selectedOperationArray
    End Function


    ''' <summary>
    ''' Splits a list such as "3|7|9" into integers, ordered by the scrambled indexes from
    ''' Utilities.GetScrambledIntegers; CInt throws on any part that cannot be converted.
    ''' </summary>
    Private Shared Function GetLimitedValuesArray(ByVal valuesString As String) As Integer()
        Dim delimiter As Char = "|"c
        Dim values() As String = valuesString.Split(delimiter)
        Dim length As Integer = values.Length
        Dim retArray(length - 1) As Integer
        Dim scrambledIntegers As TCollection(Of Integer) = Utilities.GetScrambledIntegers(length)
        Dim random As Integer
        For i As Integer = 0 To retArray.Length - 1
            random = scrambledIntegers(i)
            retArray(i) = CInt(values(random))
        Next
        Return retArray
    End Function


    ''' <summary>
    ''' Must run whenever the value sets are new or changed, which is why generation, loading and
    ''' ExerciseSetUpdate all call it.
    ''' </summary>
    Private Sub SetSolutions()
        For Each valueSet As QuickFactsValueSet In ValueSets
            valueSet.CalculateSolution()
        Next
    End Sub

#End Region


#Region "CreateExercises"

    ''' <summary>
    ''' Discards the current items and builds one exercise per value set; ExerciseIndex is the
    ''' position i, which EditItem uses as the answer bank key.
    ''' </summary>
    Public Sub CreateExercises()
        Me.Items.Clear()

        For i As Integer = 0 To ValueSets.Count - 1
            Dim exercise As QuickFactsExercise = New QuickFactsExercise(ValueSets(i))
            exercise.ExerciseIndex = i
            Me.Items.Add(exercise)
        Next
    End Sub

    ''' <summary>
    ''' Each exercise builds its layout for the set's current Orientation; every item must be an
    ''' Exercise, or the cast throws.
    ''' </summary>
    Public Sub CreateStructure()
        For Each item As Items.Item In Me.Items
            CType(item, Exercise).CreateStructure(Orientation)
        Next
    End Sub


    ''' <summary>
    ''' Dimensions are calculated last, after fonts, numbering and the shared answer line width have
    ''' been set on every exercise.
    ''' </summary>
    Public Sub RefreshStructure()
        For Each item As Items.Item In Me.Items
            Dim exercise As QuickFactsExercise = CType(item, QuickFactsExercise)
            exercise.Orientation = Orientation
            exercise.RefreshStructureFormat(Me.Appearance.MyFont, Me.Appearance.MyColor, Me.Appearance.MyKeyColor)
            exercise.RefreshExerciseNumber(Me.Numbering.MyFont, Me.Numbering.MyColor)
        Next
        SetAnswerLines()
        For Each item As Items.Item In Me.Items
            CType(item, QuickFactsExercise).CalculateDimensions()
        Next
    End Sub

    Public Sub SetAnswerLines()
        Dim maxAnswerLineWidth As Integer
        Dim exercise As Exercise
        Dim answerLineVisible As Boolean = Me.AnswerLine
        Dim answerLineWidth As Integer

        For Each item As Item In Me.Items
            exercise = CType(item, Exercise)
            maxAnswerLineWidth = exercise.AcquireAnswerLabelWidth()
            If maxAnswerLineWidth > answerLineWidth Then answerLineWidth = maxAnswerLineWidth
        Next

        For Each item As Item In Me.Items
            exercise = CType(item, Exercise)
            exercise.AnswerLineWidth = answerLineWidth
            exercise.SetAnswerLineVisibility(answerLineVisible)
        Next
    End Sub

#End Region


#Region "Shuffle"

    ''' <summary>
    ''' Reorders value sets and exercises with the same permutation, so position i still matches in
    ''' both collections.
    ''' </summary>
    Public Overrides Sub Shuffle()
        Dim scrambledIntegers As TCollection(Of Integer) = Utilities.GetScrambledIntegers(ValueSets.Count)
        Dim tempValueSets As New TCollection(Of QuickFactsValueSet)()
        Dim tempItems As New Items.ItemCollection()

        For i As Integer = 0 To ValueSets.Count - 1
            ' Clones are taken so the temporary lists stay usable after the originals are cleared
            ' below.
            tempValueSets.Add(CType(ValueSets(scrambledIntegers(i)).Clone(), QuickFactsValueSet))
            tempItems.Add(CType(Items(scrambledIntegers(i)).Clone(), Exercise))
        Next

        ValueSets.Clear()
        Items.Clear()

        For Each valueSet As QuickFactsValueSet In tempValueSets
            ValueSets.Add(CType(valueSet.Clone(), QuickFactsValueSet))
        Next

        For Each item As Items.Item In tempItems
            Items.Add(CType(CType(item, Exercise).Clone(), Exercise))
        Next

        ' Exercises are rebuilt on the shuffled value sets so that each shares its value set.
        ' Each keeps its old index, the key of its own answer bank entry.
        CreateExercises()
        KeepExerciseIndexes(tempItems)
        CreateStructure()
        RefreshStructure()
    End Sub

#End Region


#Region "Write xml"


    ''' <summary>
    ''' Inside this set's element, writes the General category properties, then the base content,
    ''' then a ValueSets element with one child per value set; ReadElement reads this same layout.
    ''' </summary>
    Public Overrides Function WriteElement(ByVal writer As System.Xml.XmlTextWriter) As System.Xml.XmlTextWriter
        If writer Is Nothing Then Throw New System.ArgumentNullException("writer")

        writer.WriteStartElement(ElementName, "http://www.zallalor.com")

        writer = XmlUtilities.WriteProperties(writer, Me, "General")
        writer = MyBase.WriteElement(writer)

        'Value Sets
        writer.WriteStartElement("ValueSets", "http://www.zallalor.com")
        For Each valueSet As QuickFactsValueSet In ValueSets
            writer = valueSet.WriteXml(writer)
        Next
        writer.WriteEndElement()

        writer.WriteEndElement()

        Return writer
    End Function

    ''' <summary>
    ''' Writes the same properties and base options as WriteElement, but without the set's own
    ''' element or the value sets.
    ''' </summary>
    Public Overrides Function WriteOptions(ByVal writer As System.Xml.XmlTextWriter) As System.Xml.XmlTextWriter
        If writer Is Nothing Then Throw New System.ArgumentNullException("writer")

        writer = XmlUtilities.WriteProperties(writer, Me, "General")

        writer = MyBase.WriteOptions(writer)

        Return writer
    End Function

#End Region


#Region "Read xml"

    ''' <summary>
    ''' Reads in the order written. Value sets under the first ValueSets descendant are appended to
    ''' ValueSets, each filled from the element children of one entry.
    ''' </summary>
    Public Overrides Sub ReadElement(ByVal iterator As XPathNodeIterator)
        If iterator Is Nothing Then Exit Sub

        XmlUtilities.ReadProperties(iterator, Me, "General")
        MyBase.ReadElement(iterator)

        'Value Sets
        Dim tempIterator As XPathNodeIterator
        Dim valueSetsIterator As XPathNodeIterator = iterator.Current.SelectDescendants("ValueSets", "http://www.zallalor.com", True)
        ' MoveNext positions on the first match; passing True to SelectDescendants lets the
        ' current node itself match too.
        valueSetsIterator.MoveNext()
        valueSetsIterator = valueSetsIterator.Current.SelectChildren(XPathNodeType.Element)
        If valueSetsIterator.Count > 0 Then
            Do While valueSetsIterator.MoveNext()
                tempIterator = valueSetsIterator.Current.SelectChildren(XPathNodeType.Element)
                Dim valueSet As New QuickFactsValueSet()
                valueSet.ReadXml(tempIterator)
                ValueSets.Add(valueSet)
            Loop
        End If
    End Sub

    Public Overrides Sub ReadOptions(ByVal iterator As XPathNodeIterator)
        If iterator Is Nothing Then Exit Sub

        XmlUtilities.ReadProperties(iterator, Me, "General")
        MyBase.ReadOptions(iterator)
    End Sub

#End Region


#Region "Edit Item"

    ''' <summary>
    ''' Only this set's exercises can be edited; after a confirmed edit, the answer bank entry at
    ''' the exercise's index is replaced with its new formatted solution.
    ''' </summary>
    Public Overrides Function EditItem(ByVal item As Items.Item) As Boolean
        If item Is Nothing OrElse Not item.ItemType = ItemTypeEnumeration.Exercise Then Return False

        Dim exercise As QuickFactsExercise = TryCast(item, QuickFactsExercise)
        If exercise Is Nothing Then Return False

        Dim enteredOk As Boolean = exercise.Edit()

        If Not enteredOk Then Return False

        AnswerBank.ChangeAnswerBank(exercise.ExerciseIndex, exercise.AcquireFormattedSolution())
        Return True

    End Function

#End Region


#Region "Properties"

    ''' <summary>
    ''' A bit mask of the selected operations, decoded by GetSelectedOperationArray; it defaults to
    ''' Addition.
    ''' </summary>
    Dim _operation As QuickFactsOperationEnumerations = QuickFactsOperationEnumerations.Addition
    <System.ComponentModel.Browsable(True), PropertyValueDisplayedAs(New String() {"Addition", "Subtraction", "Multiplication", "Division"})> _
    Public Property Operation() As QuickFactsOperationEnumerations
        Get
            Return _operation
        End Get
        Set(ByVal value As QuickFactsOperationEnumerations)
            _operation = value
        End Set
    End Property


    ''' <summary>
    ''' A pipe-delimited integer list; GenerateNewData reads it through Utilities for addition,
    ''' multiplication and division, and through GetLimitedValuesArray for subtraction.
    ''' </summary>
    Private _firstValue As String = "1|2|3|4|5|6|7|8|9"
    <System.ComponentModel.Browsable(True), _
    System.ComponentModel.TypeConverter(GetType(ConverterGeneric)), _
    System.ComponentModel.Editor(GetType(EditorQuickFacts), GetType(System.Drawing.Design.UITypeEditor))> _
    Public Property FirstValue() As String
        Get
            Return _firstValue
        End Get
        Set(ByVal value As String)
            _firstValue = value
        End Set
    End Property

    ''' <summary>
    ''' The second operand list, in the same format; for division these values become the divisors.
    ''' </summary>
    Private _secondValue As String = "1|2|3|4|5|6|7|8|9"
    <System.ComponentModel.Browsable(True), _
    System.ComponentModel.TypeConverter(GetType(ConverterGeneric)), _
    System.ComponentModel.Editor(GetType(EditorQuickFacts), GetType(System.Drawing.Design.UITypeEditor))> _
    Public Property SecondValue() As String
        Get
            Return _secondValue
        End Get
        Set(ByVal value As String)
            _secondValue = value
        End Set
    End Property

#End Region


#Region "GetProperties"

    ''' <summary>
    ''' This function assigns the documents properties to the property grid.
    ''' </summary>
    ''' <param name="propGrid">The property grid used to display the properties..</param>
    ''' <remarks>The properties are displayed in the order they appear here.</remarks>
    Public Overrides Sub GetProperties(ByVal propGrid As PropertyGrid)
        If propGrid Is Nothing Then Throw New System.ArgumentNullException("propGrid")

        Dim pe0 As PropertyEnumerator = Nothing
        Dim pe1 As PropertyEnumerator = Nothing

        pe0 = GetInitialProperties(propGrid)

        pe1 = propGrid.AppendProperty(pe0, 3, "Exercise Orientation", Me, "Orientation", "")
        pe1.Property.Feel = propGrid.GetRegisteredFeel("radiobutton")
        pe1.Property.Value.Look = New PropertyRadioButtonLook()
        ' The height is set to the number of choices so every radio button is visible; Operation
        ' does the same for its checkboxes.
        pe1.Property.HeightMultiplier = pe1.Property.Value.GetDisplayedValues().Length
        ' Orientation, Operation and both value lists are tagged ExerciseSetGenerate, while Answer
        ' Lines is tagged DocumentRefresh.
        pe1.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate
        pe1.Property.Comment = "Sets the exercise orientation."

        pe1 = propGrid.AppendProperty(pe0, 2, "Answer Lines", Me, "AnswerLine", "")
        pe1.Property.Feel = propGrid.GetRegisteredFeel("checkbox")
        pe1.Property.Value.Look = New PropertyCheckboxLook()
        pe1.Property.Tag = PropertyTagEnumeration.DocumentRefresh
        pe1.Property.Comment = "Determines whether an answer line is provided for each exercise."

        pe1 = propGrid.AppendProperty(pe0, 2, "Operation", Me, "Operation", "")
        pe1.Property.Feel = propGrid.GetRegisteredFeel("checkbox")
        pe1.Property.Value.Look = New PropertyCheckboxLook()
        pe1.Property.HeightMultiplier = pe1.Property.Value.GetDisplayedValues().Length
        pe1.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate
        pe1.Property.Comment = "Sets the operations. NOTE: If no operations are selected, the activity will default to the addition operation."

        pe1 = propGrid.AppendProperty(pe0, 1, "First Value", Me, "FirstValue", "")
        pe1.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate
        pe1.Property.Comment = "Specifies the range of first values."

        pe1 = propGrid.AppendProperty(pe0, 1, "Second Value", Me, "SecondValue", "")
        pe1.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate
        pe1.Property.Comment = "Specifies the range of second values."


        GetFinalProperties(propGrid)

    End Sub

#End Region


#Region "Clone"

    ''' <summary>
    ''' MemberwiseClone would share the value set collection, so it is replaced with a clone before
    ''' the base Clone(doc) completes the copy.
    ''' </summary>
    Public Overrides Function Clone() As Object
        Dim doc As QuickFacts = CType(Me.MemberwiseClone(), QuickFacts)
        doc._valueSets = CType(Me.ValueSets.Clone(), TCollection(Of QuickFactsValueSet))
        doc = CType(Clone(doc), QuickFacts)
        Return doc
    End Function

#End Region

End Class
