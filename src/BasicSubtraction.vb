Imports VisualHint.SmartPropertyGrid

''' <summary>
''' Subtraction facts: each exercise takes the subtrahend (index 1 of its number group) from the
''' minuend (index 0), each drawn from its own range, and the difference is never negative. One
''' value, chosen by HiddenValue, is hidden.
''' </summary>
Public Class BasicSubtraction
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
    ''' Minuends default to 0 to 18 and subtrahends to 0 to 9, the subtraction facts.
    ''' </summary>
    Public Sub New()
        MyBase.New()
        ElementName = "BasicSubtraction"
        Name = "Basic Subtraction"
        Instructions.Text = My.Resources.InstructionsSubtraction
        Minuend.RangeLow = 0
        Minuend.RangeHigh = 18
        Subtrahend.RangeLow = 0
        Subtrahend.RangeHigh = 9
    End Sub

    Public Overrides Sub GetProperties(ByVal propGrid As PropertyGrid)
        If propGrid Is Nothing Then Throw New ArgumentNullException("propGrid")

        Dim catGeneral As PropertyEnumerator = GetSecondaryProperties(propGrid)
        BasicOperationsSupport.AppendOperandProperties(propGrid, catGeneral, "Minuend", Minuend, 9999999999999999)
        BasicOperationsSupport.AppendOperandProperties(propGrid, catGeneral, "Subtrahend", Subtrahend, 9999999999999999)
        GetFinalProperties(propGrid)
    End Sub

    ''' <summary>
    ''' Only pairs whose minuend is at least the subtrahend are accepted. When the ranges allow
    ''' none, the last pair drawn is swapped, so the difference still is not negative.
    ''' </summary>
    Public Overrides Sub GenerateNewData()
        BasicOperationsSupport.CreateGroups(NumberSet, NumberOfExercises)
        DuplicateCount = BasicOperationsSupport.GeneratePairs(NumberSet, _
            Minuend.RangeLow, Minuend.RangeHigh, Minuend.Distribution, _
            Subtrahend.RangeLow, Subtrahend.RangeHigh, Subtrahend.Distribution, _
            Function(m As Long, s As Long) m >= s)
        For Each group As NumberGroup In NumberSet.Groups
            If group.Numbers(0).GeneratedValue < group.Numbers(1).GeneratedValue Then
                Dim smaller As Long = group.Numbers(0).GeneratedValue
                group.Numbers(0).GeneratedValue = group.Numbers(1).GeneratedValue
                group.Numbers(1).GeneratedValue = smaller
            End If
        Next
        If DuplicateCount > 0 Then ShowDuplicates = True
    End Sub

    Public Overrides Sub CreateExercises()
        CreateExercises(Function(group) New BasicSubtractionExercise(group))
    End Sub

    Protected Overrides Function AcquireSettings() As KeyValuePair(Of String, Object)()
        Return {New KeyValuePair(Of String, Object)("Minuend", Minuend), New KeyValuePair(Of String, Object)("Subtrahend", Subtrahend)}
    End Function

    Public Overrides Function Clone() As Object
        Dim newSet As BasicSubtraction = CType(MemberwiseClone(), BasicSubtraction)
        newSet.Minuend = CType(Minuend.Clone(), MinuendProperties)
        newSet.Subtrahend = CType(Subtrahend.Clone(), SubtrahendProperties)
        newSet = CType(Clone(newSet), BasicSubtraction)
        ' The cloned exercises carry copies of the number groups; the copy's NumberSet uses them.
        BasicOperationsSupport.TakeNumberSetFromItems(newSet)
        Return newSet
    End Function

End Class
