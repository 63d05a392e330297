Imports VisualHint.SmartPropertyGrid
Imports System.Xml
Imports System.Xml.XPath

''' <summary>
''' Addition facts: each exercise adds addend 1 (index 0 of its number group) and addend 2 (index
''' 1), each drawn from its own range. One value, chosen by HiddenValue, is hidden.
''' </summary>
Public Class BasicAddition
    Inherits BasicOperations

    Private _addend1 As New Addend1Properties
    Private _addend2 As New Addend2Properties

    Public Property Addend1() As Addend1Properties
        Get
            Return _addend1
        End Get
        Set(ByVal value As Addend1Properties)
            _addend1 = value
        End Set
    End Property

    Public Property Addend2() As Addend2Properties
        Get
            Return _addend2
        End Get
        Set(ByVal value As Addend2Properties)
            _addend2 = value
        End Set
    End Property

    ''' <summary>
    ''' Both addends default to the single digits 0 to 9.
    ''' </summary>
    Public Sub New()
        MyBase.New()
        ElementName = "BasicAddition"
        Name = "Basic Addition"
        Instructions.Text = My.Resources.InstructionsAddition
        Addend1.RangeLow = 0
        Addend1.RangeHigh = 9
        Addend2.RangeLow = 0
        Addend2.RangeHigh = 9
    End Sub

    Public Overrides Sub GetProperties(ByVal propGrid As PropertyGrid)
        If propGrid Is Nothing Then Throw New ArgumentNullException("propGrid")

        Dim catGeneral As PropertyEnumerator = GetSecondaryProperties(propGrid)
        BasicOperationsSupport.AppendOperandProperties(propGrid, catGeneral, "Addend 1", Addend1, 9999999999999999)
        BasicOperationsSupport.AppendOperandProperties(propGrid, catGeneral, "Addend 2", Addend2, 9999999999999999)
        GetFinalProperties(propGrid)
    End Sub

    ''' <summary>
    ''' Any pair from the two ranges is accepted; only repeats of an earlier exercise are avoided.
    ''' </summary>
    Public Overrides Sub GenerateNewData()
        BasicOperationsSupport.CreateGroups(NumberSet, NumberOfExercises)
        DuplicateCount = BasicOperationsSupport.GeneratePairs(NumberSet, _
            Addend1.RangeLow, Addend1.RangeHigh, Addend1.Distribution, _
            Addend2.RangeLow, Addend2.RangeHigh, Addend2.Distribution, _
            Function(a As Long, b As Long) True)
        If DuplicateCount > 0 Then ShowDuplicates = True
    End Sub

    ''' <summary>
    ''' ExerciseIndex equals the group's position, which EditItem uses as the answer bank index.
    ''' </summary>
    Public Overrides Sub CreateExercises()
        Items.Clear()
        For i As Integer = 0 To NumberSet.Groups.Count - 1
            Dim exercise As New BasicAdditionExercise(NumberSet.Groups(i))
            exercise.CalculateSolution()
            exercise.ExerciseIndex = i
            Items.Add(exercise)
        Next
    End Sub

    Public Overrides Function WriteElement(ByVal writer As XmlTextWriter) As XmlTextWriter
        If writer Is Nothing Then Throw New ArgumentNullException("writer")

        writer.WriteStartElement(ElementName, "http://www.zallalor.com")
        writer = XmlUtilities.WriteProperties(writer, Me, "General")
        XmlUtilities.WriteProperties(writer, Addend1, "Addend1")
        XmlUtilities.WriteProperties(writer, Addend2, "Addend2")
        writer = MyBase.WriteElement(writer)
        writer = BasicOperationsSupport.WriteExercises(writer, Me)
        writer.WriteEndElement()
        Return writer
    End Function

    Public Overrides Function WriteOptions(ByVal writer As XmlTextWriter) As XmlTextWriter
        If writer Is Nothing Then Throw New ArgumentNullException("writer")

        writer = XmlUtilities.WriteProperties(writer, Me, "General")
        XmlUtilities.WriteProperties(writer, Addend1, "Addend1")
        XmlUtilities.WriteProperties(writer, Addend2, "Addend2")
        writer = MyBase.WriteOptions(writer)
        Return writer
    End Function

    Public Overrides Sub ReadElement(ByVal iterator As XPathNodeIterator)
        If iterator Is Nothing Then Exit Sub

        XmlUtilities.ReadProperties(iterator, Me, "General", "MyProperties")
        XmlUtilities.ReadProperties(iterator, Addend1, "Addend1", "Addend1Properties")
        XmlUtilities.ReadProperties(iterator, Addend2, "Addend2", "Addend2Properties")
        MyBase.ReadElement(iterator)
        BasicOperationsSupport.ReadExercises(iterator, Me)
    End Sub

    Public Overrides Sub ReadOptions(ByVal iterator As XPathNodeIterator)
        If iterator Is Nothing Then Exit Sub

        XmlUtilities.ReadProperties(iterator, Me, "General", "MyProperties")
        XmlUtilities.ReadProperties(iterator, Addend1, "Addend1", "Addend1Properties")
        XmlUtilities.ReadProperties(iterator, Addend2, "Addend2", "Addend2Properties")
        MyBase.ReadOptions(iterator)
    End Sub

    Public Overrides Function EditItem(ByVal item As Items.Item) As Boolean
        If item Is Nothing OrElse item.ItemType <> Enumerations.ItemTypeEnumeration.Exercise Then Return False

        Dim exercise As BasicAdditionExercise = TryCast(item, BasicAdditionExercise)
        If exercise Is Nothing OrElse Not exercise.Edit() Then Return False

        AnswerBank.ChangeAnswerBank(exercise.ExerciseIndex, exercise.AcquireFormattedSolution())
        Return True
    End Function

    Public Overrides Function Clone() As Object
        Dim newSet As BasicAddition = CType(MemberwiseClone(), BasicAddition)
        newSet.Addend1 = CType(Addend1.Clone(), Addend1Properties)
        newSet.Addend2 = CType(Addend2.Clone(), Addend2Properties)
        newSet = CType(Clone(newSet), BasicAddition)
        ' The cloned exercises carry copies of the number groups; the copy's NumberSet uses them.
        BasicOperationsSupport.TakeNumberSetFromItems(newSet)
        Return newSet
    End Function

End Class
