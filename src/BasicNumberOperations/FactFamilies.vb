Imports System.Xml, System.Xml.XPath
Imports ZallaLor.MathResourceStudio5.DocData
Imports ZallaLor.MathResourceStudio5.MyCollections
Imports ZallaLor.MathResourceStudio5.Enumerations
Imports ZallaLor.MathResourceStudio5.Items

Namespace BasicNumberOperations
''' <summary>
''' Fact families: each exercise is a triangle of two values and their result, with the four
''' related facts below it (3 + 4 = 7, 4 + 3 = 7, 7 - 3 = 4, 7 - 4 = 3, or the same with × and
''' ÷). Each value set in ValueSets is shared with the exercise at the same index.
''' </summary>
Public Class FactFamilies
    Inherits ExerciseSet

#Region " Variables and Properties "

    Private _valueSets As New TCollection(Of FactFamiliesValueSet)
    Public ReadOnly Property ValueSets() As TCollection(Of FactFamiliesValueSet)
        Get
            Return _valueSets
        End Get
    End Property

    Private _additionSubtraction As Boolean = True
    <ComponentModel.Browsable(True), VisualHint.SmartPropertyGrid.PropertyValueDisplayedAs("", "")> _
    Public Property AdditionSubtraction() As Boolean
        Get
            Return _additionSubtraction
        End Get
        Set(ByVal Value As Boolean)
            _additionSubtraction = Value
        End Set
    End Property

    Private _multiplicationDivision As Boolean
    <ComponentModel.Browsable(True), VisualHint.SmartPropertyGrid.PropertyValueDisplayedAs("", "")> _
    Public Property MultiplicationDivision() As Boolean
        Get
            Return _multiplicationDivision
        End Get
        Set(ByVal Value As Boolean)
            _multiplicationDivision = Value
        End Set
    End Property

    Private _firstValueRangeHigh As Integer = 10
    <ComponentModel.Browsable(True), VisualHint.SmartPropertyGrid.PropertyValidator( _
     GetType(VisualHint.SmartPropertyGrid.PropertyValidatorMinMax), 1, 999)> _
    Public Property FirstValueRangeHigh() As Integer
        Get
            Return _firstValueRangeHigh
        End Get
        Set(ByVal Value As Integer)
            _firstValueRangeHigh = Value
        End Set
    End Property

    Private _firstValueRangeLow As Integer = 1
    <ComponentModel.Browsable(True), VisualHint.SmartPropertyGrid.PropertyValidator( _
     GetType(VisualHint.SmartPropertyGrid.PropertyValidatorMinMax), 1, 999)> _
    Public Property FirstValueRangeLow() As Integer
        Get
            Return _firstValueRangeLow
        End Get
        Set(ByVal Value As Integer)
            _firstValueRangeLow = Value
        End Set
    End Property

    Private _secondValueRangeHigh As Integer = 10
    <ComponentModel.Browsable(True), VisualHint.SmartPropertyGrid.PropertyValidator( _
     GetType(VisualHint.SmartPropertyGrid.PropertyValidatorMinMax), 1, 999)> _
    Public Property SecondValueRangeHigh() As Integer
        Get
            Return _secondValueRangeHigh
        End Get
        Set(ByVal Value As Integer)
            _secondValueRangeHigh = Value
        End Set
    End Property

    Private _secondValueRangeLow As Integer = 1
    <ComponentModel.Browsable(True), VisualHint.SmartPropertyGrid.PropertyValidator( _
     GetType(VisualHint.SmartPropertyGrid.PropertyValidatorMinMax), 1, 999)> _
    Public Property SecondValueRangeLow() As Integer
        Get
            Return _secondValueRangeLow
        End Get
        Set(ByVal Value As Integer)
            _secondValueRangeLow = Value
        End Set
    End Property

    Public Overrides Sub GetProperties(ByVal propGrid As VisualHint.SmartPropertyGrid.PropertyGrid)

        If propGrid Is Nothing Then
            Throw New System.ArgumentNullException("propGrid")
        End If

        Dim parentEnumerator As VisualHint.SmartPropertyGrid.PropertyEnumerator = Nothing
        Dim enumerator As VisualHint.SmartPropertyGrid.PropertyEnumerator = Nothing
        Dim childEnumerator As VisualHint.SmartPropertyGrid.PropertyEnumerator = Nothing

        parentEnumerator = GetInitialProperties(propGrid)

        enumerator = propGrid.AppendProperty(parentEnumerator, 2, "Addition and Subtraction", Me, _
         "AdditionSubtraction", "")
        enumerator.Property.Feel = propGrid.GetRegisteredFeel("checkbox")
        enumerator.Property.Value.Look = New VisualHint.SmartPropertyGrid.PropertyCheckboxLook()
        enumerator.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate
        enumerator.Property.Comment = "Includes fact families of addition and subtraction. NOTE: If " & _
         "neither kind is selected, addition and subtraction are used."

        enumerator = propGrid.AppendProperty(parentEnumerator, 2, "Multiplication and Division", Me, _
         "MultiplicationDivision", "")
        enumerator.Property.Feel = propGrid.GetRegisteredFeel("checkbox")
        enumerator.Property.Value.Look = New VisualHint.SmartPropertyGrid.PropertyCheckboxLook()
        enumerator.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate
        enumerator.Property.Comment = "Includes fact families of multiplication and division."

        enumerator = propGrid.AppendSubCategory(parentEnumerator, 1, "First Value")

        childEnumerator = propGrid.AppendProperty(enumerator, 1, "Range High", Me, _
         "FirstValueRangeHigh", "")
        childEnumerator.Property.Comment = "Sets the high end of the value range. Valid values: " & _
         "1 to 999."
        childEnumerator.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate

        childEnumerator = propGrid.AppendProperty(enumerator, 1, "Range Low", Me, _
         "FirstValueRangeLow", "")
        childEnumerator.Property.Comment = "Sets the low end of the value range. Valid values: " & _
         "1 to 999."
        childEnumerator.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate

        enumerator = propGrid.AppendSubCategory(parentEnumerator, 1, "Second Value")

        childEnumerator = propGrid.AppendProperty(enumerator, 1, "Range High", Me, _
         "SecondValueRangeHigh", "")
        childEnumerator.Property.Comment = "Sets the high end of the value range. Valid values: " & _
         "1 to 999."
        childEnumerator.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate

        childEnumerator = propGrid.AppendProperty(enumerator, 1, "Range Low", Me, _
         "SecondValueRangeLow", "")
        childEnumerator.Property.Comment = "Sets the low end of the value range. Valid values: " & _
         "1 to 999."
        childEnumerator.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate

        GetFinalProperties(propGrid)

    End Sub

    ''' <summary>
    ''' The answers are the numbers of the four facts, drawn in the key colour inside each
    ''' exercise, so the set has no answer bank.
    ''' </summary>
    Public Sub New()
        ElementName = "BasicNumberOperations.FactFamilies"
        Name = "Fact Families"
        Instructions.Text = "Complete the fact family for each set of numbers."
        HasAnswerBank = False
    End Sub

#End Region

#Region " Generate "

    ''' <summary>
    ''' Solutions need the new values, exercises are built from the value sets, and structure is
    ''' built from the exercises.
    ''' </summary>
    Public Overrides Sub ExerciseSetGenerate()
        GenerateNewData()
        SetSolutions()
        CreateExercises()
        CreateStructure()
        MyBase.ExerciseSetGenerate()
    End Sub

    ''' <summary>
    ''' Keeps the current values and rebuilds the exercises from them.
    ''' </summary>
    Public Overrides Sub ExerciseSetUpdate()
        SetSolutions()
        CreateExercises()
        CreateStructure()
        MyBase.ExerciseSetUpdate()
    End Sub

    ''' <summary>
    ''' Keeps the value sets read by ReadElement and rebuilds the exercises from them.
    ''' </summary>
    Public Overrides Sub SetupAfterOpen(ByVal width As Integer)
        SetSolutions()
        CreateExercises()
        CreateStructure()
        RefreshStructure()
        MyBase.SetupAfterOpen(width)
    End Sub

    Public Overrides Sub [Refresh]()
        MyBase.Refresh()
        RefreshStructure()
    End Sub

    ''' <summary>
    ''' Each family draws its first value from the first range and its second value from the second
    ''' range, and its kind (0 addition and subtraction, 1 multiplication and division) from the
    ''' selected kinds. A family counts as a repeat of an earlier one when it has the same kind and
    ''' the same two values in either order; each family gets up to 1001 draws to avoid that.
    ''' </summary>
    Public Overrides Sub GenerateNewData()

        Dim kinds As New List(Of Integer)
        If AdditionSubtraction Then kinds.Add(0)
        If MultiplicationDivision Then kinds.Add(1)
        If kinds.Count = 0 Then kinds.Add(0)

        Dim v1Low As Integer = MathResourceStudio5.MyMath.Utilities.CheckMinValue(FirstValueRangeLow, FirstValueRangeHigh)
        Dim v1High As Integer = FirstValueRangeHigh
        Dim v2Low As Integer = MathResourceStudio5.MyMath.Utilities.CheckMinValue(SecondValueRangeLow, SecondValueRangeHigh)
        Dim v2High As Integer = SecondValueRangeHigh

        ValueSets.Clear()
        DuplicateCount = 0

        For i As Integer = 0 To NumberOfExercises - 1
            Dim valueSet As New FactFamiliesValueSet
            For countCheck As Integer = 0 To 1000
                valueSet.FactFamilyType = kinds(MyRandom.Next(0, kinds.Count))
                valueSet.Value1 = MyRandom.Next(v1Low, v1High + 1)
                valueSet.Value2 = MyRandom.Next(v2Low, v2High + 1)
                If Not IsDuplicate(valueSet) Then Exit For
                If countCheck = 1000 Then DuplicateCount += 1
            Next
            ValueSets.Add(valueSet)
        Next

        If DuplicateCount > 0 Then
            ShowDuplicates = True
        End If

    End Sub

    Private Function IsDuplicate(ByVal valueSet As FactFamiliesValueSet) As Boolean
        For Each earlier As FactFamiliesValueSet In ValueSets
            If earlier.FactFamilyType = valueSet.FactFamilyType AndAlso _
             ((earlier.Value1 = valueSet.Value1 AndAlso earlier.Value2 = valueSet.Value2) OrElse _
             (earlier.Value1 = valueSet.Value2 AndAlso earlier.Value2 = valueSet.Value1)) Then
                Return True
            End If
        Next
        Return False
    End Function

    Private Sub SetSolutions()
        For Each valueSet As FactFamiliesValueSet In ValueSets
            valueSet.CalculateSolution()
        Next
    End Sub

    ''' <summary>
    ''' Each exercise is given the value set itself, not a copy, so an edit of the exercise is also
    ''' what WriteElement saves.
    ''' </summary>
    Public Sub CreateExercises()
        Items.Clear()
        Dim newExercise As FactFamiliesExercise
        For i As Integer = 0 To ValueSets.Count - 1
            newExercise = New FactFamiliesExercise(ValueSets(i))
            newExercise.ExerciseIndex = i
            Items.Add(newExercise)
        Next
    End Sub

    Public Sub CreateStructure()
        For Each currentExercise As Exercise In Items
            currentExercise.CreateStructure()
        Next
    End Sub

    Public Sub RefreshStructure()
        For Each familyExercise As FactFamiliesExercise In Items
            familyExercise.RefreshStructureFormat(Appearance.MyFont, Appearance.MyColor, Appearance.MyKeyColor)
            familyExercise.RefreshExerciseNumber(Numbering.MyFont, Numbering.MyColor)
            familyExercise.CalculateDimensions()
        Next
    End Sub

    ''' <summary>
    ''' The same scrambled order is applied to ValueSets and Items, moving the objects themselves,
    ''' so each exercise keeps sharing its value set.
    ''' </summary>
    Public Overrides Sub Shuffle()
        Dim order As TCollection(Of Integer) = MathResourceStudio5.MyMath.Utilities.GetScrambledIntegers(ValueSets.Count)
        Dim shuffledSets As New List(Of FactFamiliesValueSet)
        Dim shuffledItems As New List(Of Item)

        For i As Integer = 0 To ValueSets.Count - 1
            shuffledSets.Add(ValueSets(order(i)))
            shuffledItems.Add(Items(order(i)))
        Next

        ValueSets.Clear()
        Items.Clear()
        For i As Integer = 0 To shuffledSets.Count - 1
            ValueSets.Add(shuffledSets(i))
            Items.Add(shuffledItems(i))
        Next
    End Sub

#End Region

#Region " Read / Write "

    Public Overrides Function WriteElement(ByVal writer As System.Xml.XmlTextWriter) _
     As System.Xml.XmlTextWriter

        If writer Is Nothing Then
            Throw New System.ArgumentNullException("writer")
        End If

        writer.WriteStartElement(ElementName, "http://www.zallalor.com")
        writer = XmlUtilities.WriteProperties(writer, Me, "General")
        writer = MyBase.WriteElement(writer)

        ' The exercises write nothing themselves, so the shared value sets are saved here.
        writer.WriteStartElement("ValueSets", "http://www.zallalor.com")
        For Each valueSet As FactFamiliesValueSet In ValueSets
            writer = valueSet.WriteXml(writer)
        Next
        writer.WriteEndElement()

        writer.WriteEndElement()

        Return writer

    End Function

    Public Overrides Function WriteOptions(ByVal writer As System.Xml.XmlTextWriter) _
     As System.Xml.XmlTextWriter

        If writer Is Nothing Then
            Throw New System.ArgumentNullException("writer")
        End If

        writer = XmlUtilities.WriteProperties(writer, Me, "General")
        writer = MyBase.WriteOptions(writer)

        Return writer

    End Function

    Public Overrides Sub ReadElement(ByVal iterator As System.Xml.XPath.XPathNodeIterator)

        If iterator Is Nothing Then Exit Sub

        XmlUtilities.ReadProperties(iterator, Me, "General")
        MyBase.ReadElement(iterator)

        Dim valueSetsIterator As XPathNodeIterator = iterator.Current. _
         SelectDescendants("ValueSets", "http://www.zallalor.com", True)
        If valueSetsIterator.MoveNext() Then
            Dim valueSetIterator As XPathNodeIterator = valueSetsIterator.Current.SelectChildren( _
             XPathNodeType.Element)
            Do While valueSetIterator.MoveNext
                Dim valueSet As New FactFamiliesValueSet()
                ' ReadXml moves the navigator it is given onto the attributes, so it reads from a
                ' copy and this iterator stays on the element.
                valueSet.ReadXml(valueSetIterator.Clone())
                ValueSets.Add(valueSet)
            Loop
        End If

    End Sub

    Public Overrides Sub ReadOptions(ByVal iterator As System.Xml.XPath.XPathNodeIterator)

        If iterator Is Nothing Then Exit Sub

        XmlUtilities.ReadProperties(iterator, Me, "General")
        MyBase.ReadOptions(iterator)

    End Sub

#End Region

    Public Overrides Function EditItem(ByVal item As Item) As Boolean

        If item Is Nothing OrElse item.ItemType <> ItemTypeEnumeration.Exercise Then Return False

        Dim editedExercise As FactFamiliesExercise = TryCast(item, FactFamiliesExercise)
        If editedExercise Is Nothing Then Return False

        Return editedExercise.Edit()

    End Function

    ''' <summary>
    ''' The copy gets its own value sets and builds its exercises over them, so that its exercises
    ''' and ValueSets stay shared with each other and not with this set.
    ''' </summary>
    Public Overrides Function Clone() As Object

        Dim activity As FactFamilies = CType(Me.MemberwiseClone, FactFamilies)
        activity._valueSets = CType(Me.ValueSets.Clone, TCollection(Of FactFamiliesValueSet))
        activity = CType(Clone(activity), FactFamilies)
        activity.CreateExercises()
        activity.CreateStructure()
        activity.RefreshStructure()

        Return activity

    End Function

End Class
End Namespace
