Imports VisualHint.SmartPropertyGrid
Imports ZallaLor.MathResourceStudio5.MyCollections

''' <summary>
''' Division facts: each exercise divides the dividend (index 0 of its number group) by the divisor
''' (index 1). The divisor is drawn from its range and the dividend is a multiple of it within the
''' dividend range, so every quotient is a whole number. One value, chosen by HiddenValue, is
''' hidden.
''' </summary>
Public Class BasicDivision
    Inherits BasicOperations

    Private _dividend As New DividendProperties
    Private _divisor As New DivisorProperties

    Public Property Dividend() As DividendProperties
        Get
            Return _dividend
        End Get
        Set(ByVal value As DividendProperties)
            _dividend = value
        End Set
    End Property

    Public Property Divisor() As DivisorProperties
        Get
            Return _divisor
        End Get
        Set(ByVal value As DivisorProperties)
            _divisor = value
        End Set
    End Property

    ''' <summary>
    ''' Dividends default to 0 to 81 and divisors to 1 to 9, the division facts.
    ''' </summary>
    Public Sub New()
        MyBase.New()
        ElementName = "BasicDivision"
        Name = "Basic Division"
        Instructions.Text = My.Resources.InstructionsDivision
        Dividend.RangeLow = 0
        Dividend.RangeHigh = 81
        Divisor.RangeLow = 1
        Divisor.RangeHigh = 9
    End Sub

    Public Overrides Sub GetProperties(ByVal propGrid As PropertyGrid)
        If propGrid Is Nothing Then Throw New ArgumentNullException("propGrid")

        Dim catGeneral As PropertyEnumerator = GetSecondaryProperties(propGrid)
        BasicOperationsSupport.AppendOperandProperties(propGrid, catGeneral, "Dividend", Dividend, 9999999999999)
        BasicOperationsSupport.AppendOperandProperties(propGrid, catGeneral, "Divisor", Divisor, 99999)
        GetFinalProperties(propGrid)
    End Sub

    ''' <summary>
    ''' For each exercise a non-zero divisor d is drawn, then a quotient q between the dividend
    ''' range's ends divided by d (with the dividend's distribution), and the dividend is q × d.
    ''' Each exercise gets up to 1001 draws to avoid repeating an earlier one. When no divisor or
    ''' multiple fits, the divisor becomes 1 if zero and the dividend is cut to a multiple of it.
    ''' </summary>
    Public Overrides Sub GenerateNewData()
        BasicOperationsSupport.CreateGroups(NumberSet, NumberOfExercises)
        DuplicateCount = 0

        Dim dividendLow As Long = MyMath.NumberSet.CheckMinValue(Dividend.RangeLow, Dividend.RangeHigh)
        Dim dividendHigh As Long = Dividend.RangeHigh
        Dim divisorLow As Long = MyMath.NumberSet.CheckMinValue(Divisor.RangeLow, Divisor.RangeHigh)
        Dim divisorHigh As Long = Divisor.RangeHigh
        Dim dividendRanges As TCollection(Of DigitRange) = Utilities.SetRanges(dividendLow, dividendHigh)
        Dim divisorRanges As TCollection(Of DigitRange) = Utilities.SetRanges(divisorLow, divisorHigh)
        Dim groupIndex As Integer

        For Each group As NumberGroup In NumberSet.Groups
            Dim dividendNumber As Number = group.Numbers(0)
            Dim divisorNumber As Number = group.Numbers(1)
            Dim done As Boolean = False
            Dim validFound As Boolean = False
            Dim validDividend, validDivisor As Long

            For attempt As Integer = 0 To 1000
                Dim d As Long = Utilities.GetRandomLong(divisorLow, divisorHigh, Divisor.Distribution, divisorRanges)
                If d = 0 Then Continue For
                ' The quotients whose multiples lie in the dividend range; a negative divisor
                ' reverses the ends.
                Dim quotientLow As Long = CLng(Math.Ceiling(CDec(If(d > 0, dividendLow, dividendHigh)) / d))
                Dim quotientHigh As Long = CLng(Math.Floor(CDec(If(d > 0, dividendHigh, dividendLow)) / d))
                If quotientLow > quotientHigh Then Continue For

                Dim q As Long = Utilities.GetRandomLong(quotientLow, quotientHigh, Dividend.Distribution, Utilities.SetRanges(quotientLow, quotientHigh))
                dividendNumber.GeneratedValue = q * d
                divisorNumber.GeneratedValue = d
                If Not NumberSet.CheckForDuplicates(groupIndex, group) Then
                    done = True
                    Exit For
                End If
                validFound = True
                validDividend = dividendNumber.GeneratedValue
                validDivisor = d
            Next

            If Not done Then
                If validFound Then
                    dividendNumber.GeneratedValue = validDividend
                    divisorNumber.GeneratedValue = validDivisor
                    DuplicateCount += 1
                Else
                    dividendNumber.GeneratedValue = Utilities.GetRandomLong(dividendLow, dividendHigh, Dividend.Distribution, dividendRanges)
                    divisorNumber.GeneratedValue = Utilities.GetRandomLong(divisorLow, divisorHigh, Divisor.Distribution, divisorRanges)
                    If divisorNumber.GeneratedValue = 0 Then divisorNumber.GeneratedValue = 1
                    dividendNumber.GeneratedValue -= dividendNumber.GeneratedValue Mod divisorNumber.GeneratedValue
                End If
            End If
            groupIndex += 1
        Next

        If DuplicateCount > 0 Then ShowDuplicates = True
    End Sub

    Public Overrides Sub CreateExercises()
        CreateExercises(Function(group) New BasicDivisionExercise(group))
    End Sub

    Protected Overrides Function AcquireSettings() As KeyValuePair(Of String, Object)()
        Return {New KeyValuePair(Of String, Object)("Dividend", Dividend), New KeyValuePair(Of String, Object)("Divisor", Divisor)}
    End Function

    Public Overrides Function Clone() As Object
        Dim newSet As BasicDivision = CType(MemberwiseClone(), BasicDivision)
        newSet.Dividend = CType(Dividend.Clone(), DividendProperties)
        newSet.Divisor = CType(Divisor.Clone(), DivisorProperties)
        newSet = CType(Clone(newSet), BasicDivision)
        ' The cloned exercises carry copies of the number groups; the copy's NumberSet uses them.
        BasicOperationsSupport.TakeNumberSetFromItems(newSet)
        Return newSet
    End Function

End Class
