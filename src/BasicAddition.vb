Imports VisualHint.SmartPropertyGrid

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

    Public Overrides Sub CreateExercises()
        CreateExercises(Function(group) New BasicAdditionExercise(group))
    End Sub

    Protected Overrides Function AcquireSettings() As KeyValuePair(Of String, Object)()
        Return {New KeyValuePair(Of String, Object)("Addend1", Addend1), New KeyValuePair(Of String, Object)("Addend2", Addend2)}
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
