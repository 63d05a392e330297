Imports VisualHint.SmartPropertyGrid

''' <summary>
''' Addition with regrouping: addend 1 (index 0 of its number group) plus addend 2 (index 1), drawn
''' from their ranges, always carries in at least one column, as in 38 + 45. One value, chosen by
''' HiddenValue, is hidden.
''' </summary>
Public Class BasicAdditionRegrouping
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
    ''' Both addends keep the two-digit default range of 10 to 99.
    ''' </summary>
    Public Sub New()
        MyBase.New()
        ElementName = "BasicAdditionRegrouping"
        Name = "Basic Addition and Regrouping"
        Instructions.Text = My.Resources.InstructionsAddition
    End Sub

    Public Overrides Sub GetProperties(ByVal propGrid As PropertyGrid)
        If propGrid Is Nothing Then Throw New ArgumentNullException("propGrid")

        Dim catGeneral As PropertyEnumerator = GetSecondaryProperties(propGrid)
        BasicOperationsSupport.AppendOperandProperties(propGrid, catGeneral, "Addend 1", Addend1, 9999999999999999)
        BasicOperationsSupport.AppendOperandProperties(propGrid, catGeneral, "Addend 2", Addend2, 9999999999999999)
        GetFinalProperties(propGrid)
    End Sub

    ''' <summary>
    ''' Only pairs of non-negative addends whose sum carries are accepted. When the ranges allow
    ''' none (for example 0 to 4 and 0 to 5), a group keeps its last pair, which does not carry.
    ''' </summary>
    Public Overrides Sub GenerateNewData()
        BasicOperationsSupport.CreateGroups(NumberSet, NumberOfExercises)
        DuplicateCount = BasicOperationsSupport.GeneratePairs(NumberSet, _
            Addend1.RangeLow, Addend1.RangeHigh, Addend1.Distribution, _
            Addend2.RangeLow, Addend2.RangeHigh, Addend2.Distribution, _
            AddressOf BasicOperationsSupport.NeedsCarrying)
        If DuplicateCount > 0 Then ShowDuplicates = True
    End Sub

    Public Overrides Sub CreateExercises()
        CreateExercises(Function(group) New BasicAdditionExercise(group))
    End Sub

    Protected Overrides Function AcquireSettings() As KeyValuePair(Of String, Object)()
        Return {New KeyValuePair(Of String, Object)("Addend1", Addend1), New KeyValuePair(Of String, Object)("Addend2", Addend2)}
    End Function

    Public Overrides Function Clone() As Object
        Dim newSet As BasicAdditionRegrouping = CType(MemberwiseClone(), BasicAdditionRegrouping)
        newSet.Addend1 = CType(Addend1.Clone(), Addend1Properties)
        newSet.Addend2 = CType(Addend2.Clone(), Addend2Properties)
        newSet = CType(Clone(newSet), BasicAdditionRegrouping)
        ' The cloned exercises carry copies of the number groups; the copy's NumberSet uses them.
        BasicOperationsSupport.TakeNumberSetFromItems(newSet)
        Return newSet
    End Function

End Class
