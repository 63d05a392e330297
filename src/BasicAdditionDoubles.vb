Imports VisualHint.SmartPropertyGrid

''' <summary>
''' Doubles: each exercise adds a number to itself (n + n), so both numbers of its group are equal.
''' n comes from the addend range, or from the sum limits when they are applied. One value, chosen
''' by HiddenValue, is hidden.
''' </summary>
Public Class BasicAdditionDoubles
    Inherits BasicOperations

    Private _addend As New Addend1Properties
    Private _limitSums As New BasicAdditionDoublesLimitSums

    Public Property Addend() As Addend1Properties
        Get
            Return _addend
        End Get
        Set(ByVal value As Addend1Properties)
            _addend = value
        End Set
    End Property

    Public Property LimitSums() As BasicAdditionDoublesLimitSums
        Get
            Return _limitSums
        End Get
        Set(ByVal value As BasicAdditionDoublesLimitSums)
            _limitSums = value
        End Set
    End Property

    ''' <summary>
    ''' The addend defaults to 1 to 10, which gives the sums 2 to 20 of the default limits.
    ''' </summary>
    Public Sub New()
        MyBase.New()
        ElementName = "BasicAdditionDoubles"
        Name = "Basic Addition - Doubles"
        Instructions.Text = My.Resources.InstructionsAddition
        Addend.RangeLow = 1
        Addend.RangeHigh = 10
    End Sub

    Public Overrides Sub GetProperties(ByVal propGrid As PropertyGrid)
        If propGrid Is Nothing Then Throw New ArgumentNullException("propGrid")

        Dim catGeneral As PropertyEnumerator = GetSecondaryProperties(propGrid)
        BasicOperationsSupport.AppendOperandProperties(propGrid, catGeneral, "Addend", Addend, 9999999999999999)
        LimitSums.GetProperties(propGrid, catGeneral, "Sum Limits")
        GetFinalProperties(propGrid)
    End Sub

    ''' <summary>
    ''' With the limits applied, n keeps to the addend range and to sums from MinimumSum to
    ''' MaximumSum (n from MinimumSum / 2 rounded up to MaximumSum / 2 rounded down). When the two
    ''' do not overlap, the sum limits win. Repeats of an earlier exercise are avoided where the
    ''' range allows.
    ''' </summary>
    Public Overrides Sub GenerateNewData()
        Dim low As Long = Addend.RangeLow
        Dim high As Long = Addend.RangeHigh

        If LimitSums.Limit Then
            Dim limitLow As Long = CLng(Math.Ceiling(LimitSums.MinimumSum / 2.0))
            Dim limitHigh As Long = LimitSums.MaximumSum \ 2
            low = Math.Max(low, limitLow)
            high = Math.Min(high, limitHigh)
            If low > high Then
                low = limitLow
                high = limitHigh
            End If
        End If

        BasicOperationsSupport.CreateGroups(NumberSet, NumberOfExercises)
        DuplicateCount = BasicOperationsSupport.GenerateDoubles(NumberSet, low, high, Addend.Distribution)
        If DuplicateCount > 0 Then ShowDuplicates = True
    End Sub

    Public Overrides Sub CreateExercises()
        CreateExercises(Function(group) New BasicAdditionDoublesExercise(group))
    End Sub

    Protected Overrides Function AcquireSettings() As KeyValuePair(Of String, Object)()
        Return {New KeyValuePair(Of String, Object)("Addend", Addend), New KeyValuePair(Of String, Object)("LimitSums", LimitSums)}
    End Function

    Public Overrides Function Clone() As Object
        Dim newSet As BasicAdditionDoubles = CType(MemberwiseClone(), BasicAdditionDoubles)
        newSet.Addend = CType(Addend.Clone(), Addend1Properties)
        newSet.LimitSums = CType(LimitSums.Clone(), BasicAdditionDoublesLimitSums)
        newSet = CType(Clone(newSet), BasicAdditionDoubles)
        ' The cloned exercises carry copies of the number groups; the copy's NumberSet uses them.
        BasicOperationsSupport.TakeNumberSetFromItems(newSet)
        Return newSet
    End Function

End Class
