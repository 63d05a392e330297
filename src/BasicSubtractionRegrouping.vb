Imports VisualHint.SmartPropertyGrid

''' <summary>
''' Subtraction with regrouping: the subtrahend (index 1 of its number group) is taken from the
''' minuend (index 0), both drawn from their ranges; the difference is not negative and at least
''' one column borrows, as in 52 - 17. One value, chosen by HiddenValue, is hidden.
''' </summary>
Public Class BasicSubtractionRegrouping
    Inherits BasicOperations

    Private _minuend As New MinuendProperties
    Private _subtrahend As New SubtrahendProperties

    Public Property Minuend() As MinuendProperties
        Get
            Return _minuend
        End Get
        Set(ByVal value As MinuendProperties)
            _minuend = value
        End Set
    End Property

    Public Property Subtrahend() As SubtrahendProperties
        Get
            Return _subtrahend
        End Get
        Set(ByVal value As SubtrahendProperties)
            _subtrahend = value
        End Set
    End Property

    ''' <summary>
    ''' Both numbers keep the two-digit default range of 10 to 99.
    ''' </summary>
    Public Sub New()
        MyBase.New()
        ElementName = "BasicSubtractionRegrouping"
        Name = "Basic Subtraction and Regrouping"
        Instructions.Text = My.Resources.InstructionsSubtraction
    End Sub

    Public Overrides Sub GetProperties(ByVal propGrid As PropertyGrid)
        If propGrid Is Nothing Then Throw New ArgumentNullException("propGrid")

        Dim catGeneral As PropertyEnumerator = GetSecondaryProperties(propGrid)
        BasicOperationsSupport.AppendOperandProperties(propGrid, catGeneral, "Minuend", Minuend, 9999999999999999)
        BasicOperationsSupport.AppendOperandProperties(propGrid, catGeneral, "Subtrahend", Subtrahend, 9999999999999999)
        GetFinalProperties(propGrid)
    End Sub

    ''' <summary>
    ''' Only pairs that borrow, with a minuend at least the subtrahend, are accepted. When the
    ''' ranges allow none, a group keeps its last pair, which then does not borrow.
    ''' </summary>
    Public Overrides Sub GenerateNewData()
        BasicOperationsSupport.CreateGroups(NumberSet, NumberOfExercises)
        DuplicateCount = BasicOperationsSupport.GeneratePairs(NumberSet, _
            Minuend.RangeLow, Minuend.RangeHigh, Minuend.Distribution, _
            Subtrahend.RangeLow, Subtrahend.RangeHigh, Subtrahend.Distribution, _
            AddressOf BasicOperationsSupport.NeedsBorrowing)
        If DuplicateCount > 0 Then ShowDuplicates = True
    End Sub

    Public Overrides Sub CreateExercises()
        CreateExercises(Function(group) New BasicSubtractionExercise(group))
    End Sub

    Protected Overrides Function AcquireSettings() As KeyValuePair(Of String, Object)()
        Return {New KeyValuePair(Of String, Object)("Minuend", Minuend), New KeyValuePair(Of String, Object)("Subtrahend", Subtrahend)}
    End Function

    Public Overrides Function Clone() As Object
        Dim newSet As BasicSubtractionRegrouping = CType(MemberwiseClone(), BasicSubtractionRegrouping)
        newSet.Minuend = CType(Minuend.Clone(), MinuendProperties)
        newSet.Subtrahend = CType(Subtrahend.Clone(), SubtrahendProperties)
        newSet = CType(Clone(newSet), BasicSubtractionRegrouping)
        ' The cloned exercises carry copies of the number groups; the copy's NumberSet uses them.
        BasicOperationsSupport.TakeNumberSetFromItems(newSet)
        Return newSet
    End Function

End Class
