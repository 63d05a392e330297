Imports System.ComponentModel
Imports System.Drawing.Design
Imports System.Xml
Imports System.Xml.XPath
Imports VisualHint.SmartPropertyGrid
Imports ZallaLor.MathResourceStudio5.Items
Imports ZallaLor.MathResourceStudio5.DocData
Imports ZallaLor.MathResourceStudio5.MyCollections
Imports ZallaLor.MathResourceStudio5.MyMath
Imports ZallaLor.MathResourceStudio5.Enumerations
Imports ZallaLor.MathResourceStudio5.Properties.Editors
Imports ZallaLor.MathResourceStudio5.Properties.TypeConverters

''' <summary>
''' Exercise set of number-notation conversions. Each entry in ValueSets holds one number, and Items
''' holds one ExpandedNotationExercise per value set at the same index. CreateExercises, Shuffle and
''' SetAnswerLines all rely on that pairing.
''' </summary>
Public Class ExpandedNotation
    Inherits ExerciseSet
    ''' <summary>
    ''' Clone replaces this collection with a copy. Without that, regenerating or shuffling a clone
    ''' would also change the original's numbers.
    ''' </summary>
    Private _valueSets As New TCollection(Of ExpandedNotationValueSet)
    Public ReadOnly Property ValueSets() As TCollection(Of ExpandedNotationValueSet)
        Get
            Return _valueSets
        End Get
    End Property

    '*****************************************************************************************
    'Purpose: Defines the element properties for the exercise set.
    '*****************************************************************************************
    Private _exercisesPerRow As String = "Auto"
    <Browsable(True), TypeConverter(GetType(ConverterQuestionsPerRowLimited2))> _
    Public Overrides Property ExercisesPerRow() As String
        Get
            Return _exercisesPerRow
        End Get
        Set(ByVal value As String)
            _exercisesPerRow = value
        End Set
    End Property

    Private _task As String = "Standard to Words"
    ''' <summary>
    ''' SetDefaultInstructions compares these texts exactly, so any entry added here needs a
    ''' matching Case there. The count of entries also sets the height of the radio list in
    ''' GetProperties.
    ''' </summary>
    <Browsable(True), PropertyValueDisplayedAs("Standard to Words", "Words to Standard", _
        "Standard to Expanded", "Expanded to Standard", "Standard to Full Expanded", _
        "Full Expanded to Standard", "Standard to Place Value", "Place Value to Standard")> _
    Public Property Task() As String
        Get
            Return _task
        End Get
        Set(ByVal value As String)
            _task = value
        End Set
    End Property


    'Set default values for range values. 
    Private _rangeHigh As Long = 9999
    ''' <summary>
    ''' The setters never compare the two bounds. GenerateNewData passes both through
    ''' Utilities.CheckMinValue before drawing. The limits 1 and 9999999999999 are repeated as text
    ''' in GetProperties and must stay in step.
    ''' </summary>
    <Browsable(True), PropertyValidator(GetType(PropertyValidatorMinMax), 1L, 9999999999999L)> _
    Public Property RangeHigh() As Long
        Get
            Return _rangeHigh
        End Get
        Set(ByVal value As Long)
            _rangeHigh = value
        End Set
    End Property


    Private _rangeLow As Long = 10
    ''' <summary>
    ''' Same validator limits as RangeHigh, and no check against RangeHigh here.
    ''' </summary>
    <Browsable(True), PropertyValidator(GetType(PropertyValidatorMinMax), 1L, 9999999999999L)> _
    Public Property RangeLow() As Long
        Get
            Return _rangeLow
        End Get
        Set(ByVal value As Long)
            _rangeLow = value
        End Set
    End Property

    Private _distribution As DistributionEnumeration = DistributionEnumeration.Normal
    <Browsable(True), PropertyValueDisplayedAs("Normal", "Balanced")> _
    Public Property Distribution() As DistributionEnumeration
        Get
            Return _distribution
        End Get
        Set(ByVal value As DistributionEnumeration)
            _distribution = value
        End Set
    End Property

    'Added to control the number of decimal places. 
    Private _decimalPlaces As String = CStr(0)
    ''' <summary>
    ''' Kept as text and handed unchanged to Utilities.AcquireDecimalMultipliers in GenerateNewData.
    ''' </summary>
    <Browsable(True), TypeConverter(GetType(ConverterGeneric)), _
        Editor(GetType(EditorDecimalPlaces), GetType(UITypeEditor))> _
    Public Property DecimalPlaces() As String
        Get
            Return _decimalPlaces
        End Get
        Set(ByVal value As String)
            _decimalPlaces = value
        End Set
    End Property

    Private _useDefaultInstructions As Boolean = True
    ''' <summary>
    ''' Both display texts are empty because GetProperties shows this row as a checkbox.
    ''' </summary>
    <Browsable(True), PropertyValueDisplayedAs("", "")> _
    Public Property UseDefaultInstructions() As Boolean
        Get
            Return _useDefaultInstructions
        End Get
        Set(ByVal value As Boolean)
            _useDefaultInstructions = value
        End Set
    End Property
    ''' <summary>
    ''' Adds this set's rows between the shared initial and final rows. Range, distribution and
    ''' decimal rows are tagged ExerciseSetGenerate because they change which numbers are drawn.
    ''' Task is tagged ExerciseSetUpdateSecondary, which keeps the numbers and only redoes
    ''' instructions and solutions.
    ''' </summary>
    Public Overrides Sub GetProperties(ByVal propGrid As VisualHint.SmartPropertyGrid.PropertyGrid)
        If propGrid Is Nothing Then Throw New ArgumentNullException("propGrid")
        Dim currentCategory As PropertyEnumerator = Nothing
        Dim prop As PropertyEnumerator = Nothing

        currentCategory = GetInitialProperties(propGrid)

        'The Boolean property UseDefaultInstructions determines whether the 
        'object will use the default instructions based on the select task, or 
        'whether it will use the custom instructions provided by the user. 
        prop = propGrid.AppendProperty(currentCategory, 2, "Use Default Instructions", Me, "UseDefaultInstructions", "")
        prop.Property.Feel = propGrid.GetRegisteredFeel("checkbox")
        prop.Property.Value.Look = New PropertyCheckboxLook
        prop.Property.Tag = PropertyTagEnumeration.DocumentRefresh
        prop.Property.Comment = "Sets whether the default instructions are used in place of any custom instructions."

        ' AnswerLine is inherited. SetAnswerLines reads it to show or hide every answer line.
        Dim temp As PropertyEnumerator = propGrid.AppendProperty(currentCategory, 2, "Answer Lines", Me, "AnswerLine", "")
        temp.Property.Feel = propGrid.GetRegisteredFeel("checkbox")
        temp.Property.Value.Look = New PropertyCheckboxLook
        temp.Property.Tag = PropertyTagEnumeration.DocumentRefresh
        temp.Property.Comment = "Determines whether an answer line is provided for each exercise."

        'Task Property
        prop = propGrid.AppendProperty(currentCategory, 3, "Task", Me, "Task", "")
        prop.Property.Feel = propGrid.GetRegisteredFeel("radiobutton")
        prop.Property.Value.Look = New PropertyRadioButtonLook
        ' One row of height per option, giving eight for Task and two for Distribution.
        prop.Property.HeightMultiplier = prop.Property.Value.GetDisplayedValues.Length
        prop.Property.Tag = PropertyTagEnumeration.ExerciseSetUpdateSecondary
        prop.Property.Comment = "Sets the activity task."

        ' This text must match the PropertyValidator bounds on RangeLow and RangeHigh. Under an
        ' en-US culture the high end reads 9,999,999,999,999.
        Dim lowRange As String = 1.ToString("N0", Globalization.CultureInfo.CurrentCulture)
        Dim sep As String = " to "
        Dim highRange As String = 9999999999999L.ToString("N0", Globalization.CultureInfo.CurrentCulture)
        Dim validValues As String = lowRange & sep & highRange


        'RangeHigh Property
        prop = propGrid.AppendProperty(currentCategory, 1, "Range High", Me, "RangeHigh", "")
        prop.Property.Comment = "Sets the high end of the value range. Valid values: " & validValues
        prop.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate

        'RangeLow Property
        prop = propGrid.AppendProperty(currentCategory, 1, "Range Low", Me, "RangeLow", "")
        prop.Property.Comment = "Sets the low end of the value range. Valid values: " & validValues
        prop.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate

        'Distribution Property
        prop = propGrid.AppendProperty(currentCategory, 3, "Distribution", Me, "Distribution", "")
        prop.Property.Feel = propGrid.GetRegisteredFeel("radiobutton")
        prop.Property.Value.Look = New PropertyRadioButtonLook
        prop.Property.HeightMultiplier = prop.Property.Value.GetDisplayedValues.Length
        prop.Property.Comment = "Determines whether numbers have a normal or balanced distribution of values across the selected range."
        prop.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate

        'Decimal Places Property
        prop = propGrid.AppendProperty(currentCategory, 8001, "Decimals", Me, "DecimalPlaces", "")
        prop.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate
        prop.Property.Comment = "Sets the number of decimal places."

        GetFinalProperties(propGrid)
    End Sub


    '*****************************************************************************************
    'Purpose : The Constructor...
    '*****************************************************************************************
    Public Sub New()
        ElementName = "ExpandedNotation" 'Used in the XML file.
        Name = "Expanded Notation" 'Used when the element is placed in the Document Window.                         
        ' Field initializers have already run, so with the default Task the text becomes "Write
        ' each value in words."
        SetDefaultInstructions()
        HasAnswerBank = True
    End Sub

     
    '*****************************************************************************************
    'Purpose : Algorithm to implement when a new exercise set is added to the Document Window 
    '          and when the GenerateNew command is chosen by the user.  For this case we be
    '          calling methods that will generate a new array of values, use those values to 
    '          calculate the solutions, create the exercises and set their structure format.          
    '*****************************************************************************************
    Public Overrides Sub ExerciseSetGenerate()
        ' Order matters. Numbers come first, then solutions from the current Task are set on the
        ' value sets, then one exercise is built per value set, and layout comes last.
        GenerateNewData()
        SetSolutions()
        CreateExercises()
        CreateStructure()
        MyBase.ExerciseSetGenerate()
    End Sub


    '*****************************************************************************************
    'Purpose : Algorithm to implement after the exercise set is read in during the opening
    '           of a file.  We don't need to regenerate the values that were read in.
    '*****************************************************************************************
    Public Overrides Sub SetupAfterOpen(ByVal width As Integer)
        ' GenerateNewData is not called, so the numbers read from the file are kept. Solutions are
        ' recalculated from the loaded Task.
        SetSolutions()
        CreateExercises()
        CreateStructure()
        ' RefreshStructure works on the exercises just created, applying fonts and colours before
        ' measuring.
        RefreshStructure()
        MyBase.SetupAfterOpen(width)
    End Sub

    '*****************************************************************************************
    'Purpose : Algorithm to implement after a change of template or after a change was 
    '          made to any numbering/spacing property has been changed at the document 
    '          level.  Call methods to refresh the exercise structure.
    '*****************************************************************************************
    Public Overrides Sub Refresh()
        MyBase.Refresh()
        RefreshStructure()
    End Sub

    '*****************************************************************************************
    'Purpose : Algorithm to implement when a task/properties at the element level have been 
    '          changed.  Since the solutions are effected, reset the solutions of the 
    '          individual valueSets.
    '*****************************************************************************************
    Public Overrides Sub ExerciseSetUpdate()
        SetSolutions()
        MyBase.ExerciseSetUpdate()
    End Sub


    Public Overrides Sub ExerciseSetUpdateSecondary()
        ' Instructions depend only on Task, so they are reset here. With UseDefaultInstructions
        ' off, any custom text is left as is.
        SetDefaultInstructions()
        SetSolutions()
        MyBase.ExerciseSetUpdateSecondary()
    End Sub

    '************************************************************************************
    'Purpose: Generates a new set of values based on the range specified by the user 
    '   In this case RangeLow and RangeHigh
    '***********************************************************************************
    Public Overrides Sub GenerateNewData()
        Dim lowValue As Long = Me.RangeLow

        Dim highValue As Long = Me.RangeHigh

        'Decimals
        Dim numberMultiplier As Decimal() = Utilities.AcquireDecimalMultipliers(DecimalPlaces, 100)

        ' The bound is checked before SetRanges, so the digit ranges are built from the checked
        ' pair.
        lowValue = Utilities.CheckMinValue(lowValue, highValue)

        Dim rangeDigits As TCollection(Of DigitRange) = Utilities.SetRanges(lowValue, highValue)

        Dim number As Decimal
        '************************************************************************************
        'Generate the array of numbers according to the number of exercises. Since, we are
        'using a random number generator that can possibly generate duplicates of previous 
        'values, we must check to make sure that the value is unique.  The array has to be 
        'cleared of all previous values.  This is important when the user selects "Generate"
        'to generate a new set of numbers.  The number of previous values in the array may 
        'have been more than the number of values that we need to generate based on the number
        'of exercises property.
        '************************************************************************************
        Me.ValueSets.Clear()
        Dim numberDuplicate As Boolean
        Dim i As Integer, j As Integer
        Dim counter As Integer
        Dim newSet As ExpandedNotationValueSet
        ' Reset for each generation. ShowDuplicates is set below only when at least one value had
        ' to be reused.
        Me.DuplicateCount = 0
        For i = 0 To Me.NumberOfExercises - 1
            counter = 0
            ' Each slot gets up to 1001 draws: counter runs 0 to 1000. On draw 1000 the value is
            ' kept even if it repeats, so the set always ends with NumberOfExercises entries. A
            ' range with fewer distinct values than NumberOfExercises always reaches this.
            Do
                number = Utilities.GetRandomLong( _
                    lowValue, highValue, _
                    Distribution, _
                    rangeDigits)

                ' Scaling by a randomly picked multiplier happens before the duplicate check, so
                ' uniqueness is judged on the final value.
                number = number * numberMultiplier(Utilities.GetRandomCounter100)


                'Begin the check for duplicates. In the contained loop we check to see if the value is 
                'equal to a previously generated value.  If the value generated is equal to a previous
                'value, the loop is cancelled and a new number is generated.  When we are unsuccessful 
                'in the past 1000 attempts, we use the current value even though it could be flagged 
                'as a duplicate. 
                For j = 0 To i - 1
                    ' Compares only with the i values already kept. For i = 0 the loop body never
                    ' runs, and numberDuplicate is still False from its declaration.
                    If number = Me.ValueSets.Item(j).Number Then
                        numberDuplicate = True
                        Exit For
                    Else
                        numberDuplicate = False
                    End If
                Next

                If Not numberDuplicate Then
                    newSet = New ExpandedNotationValueSet
                    newSet.Number = number
                    Me.ValueSets.Add(newSet)
                    Exit Do
                ElseIf counter = 1000 Then
                    ' Forced acceptance on the last permitted draw, counted so the user can be
                    ' told about duplicates.
                    newSet = New ExpandedNotationValueSet
                    newSet.Number = number
                    Me.ValueSets.Add(newSet)
                    Me.DuplicateCount += 1
                End If
                ' After a forced add, counter becomes 1001 and the Do loop ends.
                counter += 1
            Loop Until counter > 1000
        Next

        If Me.DuplicateCount > 0 Then Me.ShowDuplicates = True

    End Sub


    '*****************************************************************************************
    'Purpose: Set the solutions of all ValueSets.
    '*****************************************************************************************
    Private Sub SetSolutions()
        For Each valueSet As ExpandedNotationValueSet In Me.ValueSets
            'Note: Before we can calculate the solutions, the Task needs to be set. 
            '      Task is a read/write property within ExpandedNotationValueSet
            valueSet.Task = Me.Task
            valueSet.CalculateSolution()
        Next
    End Sub

    '*************************************************************************************
    'Purpose: Acquires the default instructions based on the selected task. In some 
    '   cases the instruction might not change.
    '*************************************************************************************
    Private Sub SetDefaultInstructions()
        If UseDefaultInstructions = True Then
            ' Task must match one of these texts exactly. Any other value leaves Instructions.Text
            ' unchanged.
            Select Case Me.Task
                Case "Standard to Words"
                    Instructions.Text = "Write each value in words."
                Case "Words to Standard"
                    Instructions.Text = "Provide the standard notation for each value."
                Case "Standard to Expanded"
                    Instructions.Text = "Provide the expanded notation for each value."
                Case "Expanded to Standard"
                    Instructions.Text = "Provide the standard notation for each value."
                Case "Standard to Full Expanded"
                    Instructions.Text = "Provide the expanded notation for each value."
                Case "Full Expanded to Standard"
                    Instructions.Text = "Provide the standard notation for each value."
                Case "Standard to Place Value"
                    Instructions.Text = "Provide the place value notation for each value."
                Case "Place Value to Standard"
                    Instructions.Text = "Provide the standard notation for each value."
            End Select
        End If
    End Sub

    '*****************************************************************************************
    'Purpose: Create each of the exercises and add them to the exercises collection.
    '*****************************************************************************************
    Public Sub CreateExercises()
        ' Clearing first keeps Items one-to-one with ValueSets when a regeneration produces fewer
        ' exercises.
        Me.Items.Clear()
        Dim i As Integer
        Dim newExercise As ExpandedNotationExercise
        For i = 0 To Me.ValueSets.Count - 1
            newExercise = New ExpandedNotationExercise(Me.ValueSets(i))
            newExercise.ExerciseIndex = i 'Used to access the appropriate answer from the answer bank.
            Me.Items.Add(newExercise)
        Next
    End Sub

    Public Sub CreateStructure()
        For Each currentExercise As Exercise In Me.Items
            currentExercise.CreateStructure()
        Next
    End Sub

    Public Sub RefreshStructure()
        ' The For Each casts every item to ExpandedNotationExercise, so any other item type in
        ' Items throws InvalidCastException.
        For Each currentExercise As ExpandedNotationExercise In Me.Items
            currentExercise.RefreshStructureFormat(Me.Appearance.MyFont, Me.Appearance.MyColor, Me.Appearance.MyKeyColor)
            currentExercise.RefreshExerciseNumber(Me.Numbering.MyFont, Numbering.MyColor)

        Next

        ' Measuring runs in a separate pass, after every exercise has had its fonts and colours
        ' applied.
        For Each child As ExpandedNotationExercise In Me.Items
            child.CalculateDimensions()
        Next

    End Sub

    '*****************************************************************************************
    'Purpose: Establish and adjust the spacing for multiple the number of columns based on 
    'the user's selection for the task.
    '*****************************************************************************************
    Public Overrides Sub AdjustQuestionsToFitColumnWidth(ByVal columnWidth As Integer, ByVal numberOfItemColumns As Integer)
        'Number label width is the exercise number width. 
        Dim numberLabelWidth As Integer
        ' Uses the widest number label in the set so all exercises share one left margin. The
        ' result is 0 when Items is empty.
        For Each currentExercise As ExpandedNotationExercise In Me.Items
            If currentExercise.AcquireNumberLabelWidth > numberLabelWidth Then
                numberLabelWidth = currentExercise.AcquireNumberLabelWidth
            End If
        Next

        'Question width is the space available for all the other non-floating objects.
        Dim questionWidth As Integer
        ' 4 is always taken off, and 8 more only when there are several columns. Example:
        ' columnWidth 300 and a label width of 20 give 268 with two columns and 276 with one.
        If numberOfItemColumns > 1 Then
            questionWidth = columnWidth - numberLabelWidth - 4 - 8
        Else
            questionWidth = columnWidth - numberLabelWidth - 4
        End If

        'Calculate the notation line widths
        For Each currentExercise As ExpandedNotationExercise In Me.Items
            ' Widths must be set before CreateExpandedLines builds the lines. SetAnswerLines runs
            ' last, on the resulting labels.
            currentExercise.ReCalculateDimensions(questionWidth)
        Next

        'Create the lines
        For Each currentExercise As ExpandedNotationExercise In Me.Items
            currentExercise.CreateExpandedLines()
        Next

        SetAnswerLines()

    End Sub

   


    ''' <summary>
    ''' Gives every exercise the widest answer label and the widest number label in the set, so
    ''' answer lines line up across rows.
    ''' </summary>
    Public Sub SetAnswerLines()
        Dim tempWidth As Integer

        'Set the labels and setting the width. 

        Dim answerLineDisplay As Boolean = Me.AnswerLine
        Dim math1Line1LabelWidth As Integer

        Dim answerLineWidth As Integer

        Dim currentExercise As ExpandedNotationExercise


        For Each currentExercise In Me.Items
            tempWidth = currentExercise.AcquireAnswerLabelWidth
            If tempWidth > answerLineWidth Then answerLineWidth = tempWidth
        Next

        For Each currentExercise In Me.Items
            tempWidth = currentExercise.AcquireNumberLabelWidth
            If tempWidth > math1Line1LabelWidth Then math1Line1LabelWidth = tempWidth
        Next

        For Each currentExercise In Me.Items
            'Set width
            currentExercise.NumberLabelWidth = math1Line1LabelWidth
            currentExercise.AnswerLineWidth = answerLineWidth
            currentExercise.SetAnswerLineVisibility(answerLineDisplay)
        Next
    End Sub

    '*****************************************************************************************
    'Purpose: Shuffle the value sets and the exercises in the same random order and 
    '         replace the current collections with clones of the shuffled items.
    '*****************************************************************************************
    Public Overrides Sub Shuffle()
        ' Both lists are built from the same index list, so exercise k stays paired with value set
        ' k. Items must have at least as many entries as ValueSets. The old entries are cleared
        ' only after both shuffled lists exist.
        Dim temp As New TCollection(Of ExpandedNotationValueSet)
        Dim tempExercises As New ItemCollection
        Dim randomArray As TCollection(Of Integer) = Utilities.GetScrambledIntegers(Me.ValueSets.Count())
        Dim i As Integer
        Dim tempElement As ExpandedNotationValueSet
        Dim tempExercise As Exercise


        For i = 0 To Me.ValueSets.Count - 1
            temp.Add(CType(Me.ValueSets.Item(randomArray.Item(i)).Clone, ExpandedNotationValueSet))
            tempExercises.Add(CType(Me.Items.Item(randomArray.Item(i)).Clone, Exercise))
        Next

        Me.ValueSets.Clear()
        Me.Items.Clear()

        For Each tempElement In temp
            Me.ValueSets.Add(CType(tempElement.Clone, ExpandedNotationValueSet))
        Next


        For Each tempExercise In tempExercises
            Me.Items.Add(CType(tempExercise.Clone, Exercise))
            ' Point the copy back at its reordered value set, so edits and updates reach ValueSets.
            CType(Me.Items(Me.Items.Count - 1), ExpandedNotationExercise).ValueSet = Me.ValueSets(Me.Items.Count - 1)
        Next
    End Sub

   
#Region "XML & their helper functions"
    ''' <summary>
    ''' Properties are written first because XmlTextWriter accepts attributes only before any child
    ''' content of the element. The namespace URI must equal the one ReadElement searches for.
    ''' </summary>
    Public Overrides Function WriteElement(ByVal writer As XmlTextWriter) As XmlTextWriter
        If writer Is Nothing Then Throw New ArgumentNullException("writer")
        writer.WriteStartElement(Me.ElementName, "http://www.mathresources.example")
        'Element Attributes.
        'Write all properties that are marked with the XmlAttribute custom 
        'attribute and are being displayed in the "General" category.  This 
        'writes all properties that will become XML attributes of the field 
        'element.  If a property has the XmlAttribute attribute but it's 
        'not displayed in this Category it will not be written.
        writer = XmlUtilities.WriteProperties(writer, Me, "General")

        'Element Children
        writer = MyBase.WriteElement(writer)

        'Write the element that holds the collection of questions.
        writer.WriteStartElement("ValueSets", "http://www.mathresources.example")
        For Each valueSet As ExpandedNotationValueSet In Me.ValueSets
            writer = valueSet.WriteXml(writer)
        Next
        'Close the valueSets element.
        writer.WriteEndElement()

        'Close the element.
        writer.WriteEndElement()

        Return writer
    End Function

    Public Overrides Function WriteOptions(ByVal writer As XmlTextWriter) As XmlTextWriter
        If writer Is Nothing Then Throw New ArgumentNullException("writer")

        'Write all properties that are marked with the XmlAttribute custom 
        'attribute and are being displayed in the "General" category.  This 
        'writes all properties that will become XML attributes of the field 
        'element.  If a property has the XmlAttribute attribute but it's 
        'not displayed in this Category it will not be written.
        writer = XmlUtilities.WriteProperties(writer, Me, "General")

        writer = MyBase.WriteOptions(writer)

        Return writer
    End Function

    ''' <summary>
    ''' Value sets are appended to ValueSets, so this expects a set whose collection is still empty,
    ''' as right after construction. Solutions and exercises are built later by SetupAfterOpen.
    ''' </summary>
    Public Overrides Sub ReadElement(ByVal iterator As XPathNodeIterator)
        If iterator Is Nothing Then Exit Sub
        XmlUtilities.ReadProperties(iterator, Me, "General")
        MyBase.ReadElement(iterator)

        Dim valueSetNodes As XPathNodeIterator
        Dim valueSetProperties As XPathNodeIterator

        'Move to the node that contains the sets collection.
        valueSetNodes = iterator.Current.SelectDescendants("ValueSets", "http://www.mathresources.example", True)

        'Move to the Valuesets Element.  The method returns a copy of the current 
        'iterator.  So we first move the copy to the ValueSets element and we create
        'another reference to that location.  This way we can create a reference to all
        'the child nodes/properties of the ValueSets element.
        valueSetNodes.MoveNext()
        valueSetNodes = valueSetNodes.Current.SelectChildren(XPathNodeType.Element)

        ' With an empty ValueSets element nothing is added and the set loads with no exercises.
        If valueSetNodes.Count > 0 Then
            'Iterate through the ValueSets element.  Create a reference to all
            'the child nodes/properties of the ValueSet element.  Use the same
            'iterator to obtain the remaining ValueSet elements which will contain
            'the information of the subsequent sets.
            Do While valueSetNodes.MoveNext = True
                valueSetProperties = valueSetNodes.Current.SelectChildren(XPathNodeType.Element)

                'Create and add a new Question set object.  
                Dim newSet As New ExpandedNotationValueSet
                newSet.ReadXml(valueSetProperties)
                Me.ValueSets.Add(newSet)
            Loop
        End If


    End Sub

    Public Overrides Sub ReadOptions(ByVal iterator As XPathNodeIterator)
        If iterator Is Nothing Then Exit Sub
        XmlUtilities.ReadProperties(iterator, Me, "General")
        MyBase.ReadOptions(iterator)
    End Sub
#End Region

    ''' <summary>
    ''' Returns True only when an ExpandedNotationExercise reports a completed edit. Any other item
    ''' leaves the answer bank unchanged and returns False.
    ''' </summary>
    Public Overrides Function EditItem(ByVal item As Item) As Boolean
        Dim retVal As Boolean
        If Not item Is Nothing Then
            If item.ItemType = ItemTypeEnumeration.Exercise Then
                Dim selectedExercise As ExpandedNotationExercise = TryCast(item, ExpandedNotationExercise)
                If Not selectedExercise Is Nothing Then
                    If selectedExercise.Edit = True Then
                        ' The answer bank is addressed by the ExerciseIndex assigned in
                        ' CreateExercises.
                        Me.AnswerBank.ChangeAnswerBank(selectedExercise.ExerciseIndex, selectedExercise.AcquireFormattedSolution())
                        retVal = True
                    End If
                End If
            End If
        End If
        Return retVal
    End Function

    Public Overrides Function Clone() As Object
        ' MemberwiseClone shares the ValueSets collection, so a cloned collection replaces it
        ' before the base clone step.
        Dim cloned As ExpandedNotation = CType(Me.MemberwiseClone(), ExpandedNotation)

        cloned._valueSets = CType(Me.ValueSets.Clone, TCollection(Of ExpandedNotationValueSet))
        cloned = CType(Clone(cloned), ExpandedNotation)
        Return cloned
    End Function
End Class
