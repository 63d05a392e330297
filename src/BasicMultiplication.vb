Imports VisualHint.SmartPropertyGrid

''' <summary>
''' Multiplication facts: each exercise multiplies the multiplicand (index 0 of its number group)
''' by the multiplier (index 1), each drawn from its own range. One value, chosen by HiddenValue,
''' is hidden.
''' </summary>
Public Class BasicMultiplication
    Inherits BasicOperations

    Private _multiplicand As New MyMultiplicandProperties
    Private _multiplier As New MyMultiplicandProperties

    Public Property Multiplicand() As MyMultiplicandProperties
        Get
            Return _multiplicand
        End Get
        Set(ByVal value As MyMultiplicandProperties)
            _multiplicand = value
        End Set
    End Property

    Public Property Multiplier() As MyMultiplicandProperties
        Get
            Return _multiplier
        End Get
        Set(ByVal value As MyMultiplicandProperties)
            _multiplier = value
        End Set
    End Property

    ''' <summary>
    ''' Both factors default to the single digits 0 to 9.
    ''' </summary>
    Public Sub New()
        MyBase.New()
        ElementName = "BasicMultiplication"
        Name = "Basic Multiplication"
        Instructions.Text = My.Resources.InstructionsMultiplication
        Multiplicand.RangeLow = 0
        Multiplicand.RangeHigh = 9
        Multiplier.RangeLow = 0
        Multiplier.RangeHigh = 9
    End Sub

    Public Overrides Sub GetProperties(ByVal propGrid As PropertyGrid)
        If propGrid Is Nothing Then Throw New ArgumentNullException("propGrid")

        Dim catGeneral As PropertyEnumerator = GetSecondaryProperties(propGrid)
        BasicOperationsSupport.AppendOperandProperties(propGrid, catGeneral, "Multiplicand", Multiplicand, 9999999999999)
        BasicOperationsSupport.AppendOperandProperties(propGrid, catGeneral, "Multiplier", Multiplier, 9999999999999)
        GetFinalProperties(propGrid)
    End Sub

    ''' <summary>
    ''' Any pair from the two ranges is accepted; only repeats of an earlier exercise are avoided.
    ''' </summary>
    Public Overrides Sub GenerateNewData()
        BasicOperationsSupport.CreateGroups(NumberSet, NumberOfExercises)
        DuplicateCount = BasicOperationsSupport.GeneratePairs(NumberSet, _
            Multiplicand.RangeLow, Multiplicand.RangeHigh, Multiplicand.Distribution, _
            Multiplier.RangeLow, Multiplier.RangeHigh, Multiplier.Distribution, _
            Function(a As Long, b As Long) True)
        If DuplicateCount > 0 Then ShowDuplicates = True
    End Sub

    Public Overrides Sub CreateExercises()
        CreateExercises(Function(group) New BasicMultiplicationExercise(group))
    End Sub

    Protected Overrides Function AcquireSettings() As KeyValuePair(Of String, Object)()
        Return {New KeyValuePair(Of String, Object)("Multiplicand", Multiplicand), New KeyValuePair(Of String, Object)("Multiplier", Multiplier)}
    End Function

    Public Overrides Function Clone() As Object
        Dim newSet As BasicMultiplication = CType(MemberwiseClone(), BasicMultiplication)
        newSet.Multiplicand = CType(Multiplicand.Clone(), MyMultiplicandProperties)
        newSet.Multiplier = CType(Multiplier.Clone(), MyMultiplicandProperties)
        newSet = CType(Clone(newSet), BasicMultiplication)
        ' The cloned exercises carry copies of the number groups; the copy's NumberSet uses them.
        BasicOperationsSupport.TakeNumberSetFromItems(newSet)
        Return newSet
    End Function

End Class
