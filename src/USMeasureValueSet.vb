''' <summary>
''' Converts a quantity between US customary units of one category (weight, liquid volume, dry
''' volume, linear length or cooking measures) and builds display text for the question and its
''' answer. A caller fills OriginalUnit (value, abbreviation, category), sets the target
''' abbreviation on ConvertedUnit and picks RemainderOptions, then calls CalculateSolution. That
''' call chooses one private method by remainder mode and category. The method writes
''' ConvertedUnit.Value and, for whole-unit conversions to a larger unit, the shared Remainder
''' field, and CalculateSolution then turns both into FormattedSolution. WriteXml and ReadXml handle
''' the two units in the same order, original first, and Clone gives a shallow copy that shares both
''' unit objects.
''' </summary>
Public Class USMeasureValueSet
    Implements ICloneable
    ''' <summary>
    ''' Leftover amount, in the original unit, from the last whole-unit conversion to a larger unit.
    ''' CalculateSolution zeroes it before each conversion and appends it to the solution text only
    ''' when it is non-zero; multiplying branches and all the decimal-mode methods leave it at that
    ''' zero.
    ''' </summary>
    Private Remainder As Decimal
    ''' <summary>
    ''' Created with New, so a fresh set already has a unit object to fill before any property is
    ''' assigned. The conversion methods only read this object's Value, Abbreviation and Category;
    ''' ReadXml is the member here that loads data into it.
    ''' </summary>
    Private _originalUnit As New MeasuresUnit
    ''' <summary>
    ''' Also created with New; callers set its Abbreviation to choose the target, and
    ''' CalculateSolution writes its Value with the numeric result.
    ''' </summary>
    Private _convertedUnit As New MeasuresUnit
    ''' <summary>
    ''' Chooses the method family: Remainders and NoRemainders select the whole-unit methods,
    ''' DecimalRemainders the WithDecimals methods.
    ''' </summary>
    Private _remainderOptions As USMeasureRemaindersEnumeration
    ''' <summary>
    ''' Both formatted strings are Nothing until CalculateSolution first runs, and each call
    ''' overwrites them, so text assigned through the public setters does not survive a calculation.
    ''' </summary>
    Private _formattedSolution As String
    Private _formattedQuestion As String

    ''' <summary>
    ''' The US unit to convert from.
    ''' </summary>
    Public Property OriginalUnit() As MeasuresUnit
        Get
            Return _originalUnit
        End Get
        Set(ByVal value As MeasuresUnit)
            ' Replaces the held unit object; later conversions read the new one, and assigning
            ' Nothing makes CalculateSolution fail on its first Abbreviation read.
            _originalUnit = value
        End Set
    End Property

    ''' <summary>
    ''' The US unit to convert to.
    ''' </summary>
    Public Property ConvertedUnit() As MeasuresUnit
        Get
            Return _convertedUnit
        End Get
        Set(ByVal value As MeasuresUnit)
            ' The object assigned here is the one CalculateSolution writes Value into, so a caller
            ' that keeps a reference to it sees the numeric result there as well as in
            ' FormattedSolution.
            _convertedUnit = value
        End Set
    End Property

    Public Property RemainderOptions() As USMeasureRemaindersEnumeration
        Get
            Return _remainderOptions
        End Get
        Set(ByVal Value As USMeasureRemaindersEnumeration)
            _remainderOptions = Value
        End Set
    End Property

    ''' <summary>
    ''' Formatted solution.  Set within CalculateSolution.
    ''' </summary>
    Public Property FormattedSolution() As String
        Get
            Return _formattedSolution
        End Get
        Set(ByVal value As String)
            _formattedSolution = value
        End Set
    End Property

    ''' <summary>
    ''' Formatted question.  Set within CalculateSolution.
    ''' </summary>
    Public Property FormattedQuestion() As String
        Get
            Return _formattedQuestion
        End Get
        Set(ByVal value As String)
            _formattedQuestion = value
        End Set
    End Property

    ''' <summary>
    ''' Three outcomes, tested in this order: an empty original abbreviation gives "No Unit" for
    ''' both strings; equal abbreviations copy the value across; anything else goes through a
    ''' conversion method and is then formatted, with the remainder appended if one is left. Nothing
    ''' is returned; the results are left in ConvertedUnit.Value, FormattedSolution and
    ''' FormattedQuestion.
    ''' </summary>
    Public Sub CalculateSolution()
        'set up strings
        Dim sConverted As String
        Dim sRemainder As String
        'these variables used if remainders are allowed and the unit conversion doesn't work nicely, like oz to lb
        If OriginalUnit.Abbreviation = String.Empty Then
            FormattedSolution = "No Unit"
            FormattedQuestion = "No Unit"
        ElseIf OriginalUnit.Abbreviation = ConvertedUnit.Abbreviation Then
            ConvertedUnit.Value = OriginalUnit.Value
            FormattedSolution = ConvertedUnit.Value & " " & ConvertedUnit.Abbreviation
            FormattedQuestion = MyMath.Utilities.NumberToCurrentCultureFormat(OriginalUnit.Value) & " " & OriginalUnit.Abbreviation
        Else
            ' Must be cleared here because multiplying branches and decimal-mode methods never
            ' assign Remainder; without this, a leftover from an earlier call, say 3 oz, would be
            ' appended to a later 2 lb to oz answer.
            Remainder = 0
            ' Remainders and NoRemainders share the whole-unit methods, so under either option a
            ' leftover is computed and shown. Any other enum value matches neither case, no method
            ' runs, and ConvertedUnit.Value keeps its previous content, which is then formatted as
            ' the answer.
            Select Case RemainderOptions
                Case USMeasureRemaindersEnumeration.Remainders, USMeasureRemaindersEnumeration.NoRemainders
                    ' Category is compared as an exact string. An unlisted category runs nothing,
                    ' and so does an abbreviation pair that a method does not list; in both cases
                    ' the old ConvertedUnit.Value is formatted as the answer.
                    Select Case OriginalUnit.Category
                        Case "Weight"
                            ' Each whole-unit method multiplies when going to a smaller unit, e.g.
                            ' 3 lb to oz gives 48 and no remainder, and uses integer division plus
                            ' Remainder when going to a larger one.
                            GetWeightConversion()
                        Case "Liquid Volume"
                            GetLiquidVolumeConversion()
                        Case "Dry Volume"
                            GetDryVolumeConversion()
                        Case "Linear"
                            GetLinearConversion()
                        Case "Cooking"
                            GetCookingConversion()
                    End Select
                ' Decimal mode divides exactly instead, so Remainder stays at the zero set above
                ' and the solution text never carries a remainder part.
                Case USMeasureRemaindersEnumeration.DecimalRemainders
                    Select Case OriginalUnit.Category
                        Case "Weight"
                            GetWeightConversionWithDecimals()
                        Case "Liquid Volume"
                            GetLiquidVolumeConversionWithDecimals()
                        Case "Dry Volume"
                            GetDryVolumeConversionWithDecimals()
                        Case "Linear"
                            GetLinearConversionWithDecimals()
                        Case "Cooking"
                            GetCookingConversionWithDecimals()
                    End Select
                    ' Only decimal-mode results are rounded, to 4 places with halves away from
                    ' zero: 2 ft to yd gives 0.666..., stored as 0.6667, and 1 oz to t gives
                    ' 0.00003125, which rounds to zero. Whole-unit results skip this, so a
                    ' fractional input that is multiplied keeps all its digits.
                    ConvertedUnit.Value = Decimal.Round(ConvertedUnit.Value, 4, MidpointRounding.AwayFromZero)
            End Select

            ' Built from the original value and abbreviation only, so it reads the same whichever
            ' conversion ran.
            FormattedQuestion = MyMath.Utilities.NumberToCurrentCultureFormat(OriginalUnit.Value) & " " & OriginalUnit.Abbreviation
            'determine if a remainder is needed
            sConverted = MyMath.Utilities.NumberToCurrentCultureFormat(ConvertedUnit.Value)
            sRemainder = MyMath.Utilities.NumberToCurrentCultureFormat(Remainder)
            ' An exact zero test; a Remainder of 0.0 also counts as none. For 40 ft to rd the
            ' method leaves 2 and 7, so the else branch joins the formatted 2, "rd", the formatted
            ' 7 and "ft".
            If Remainder = 0 Then
                FormattedSolution = sConverted & " " & ConvertedUnit.Abbreviation
            Else
                ' The leftover is labelled with the original abbreviation because every method
                ' takes it with Decimal.Remainder on the original value.
                FormattedSolution = sConverted & " " & ConvertedUnit.Abbreviation & " " & sRemainder & " " & OriginalUnit.Abbreviation
            End If
        End If
    End Sub

    ''' <summary>
    ''' Whole-unit weight conversions among oz, lb and t, using 16 oz per lb and 2000 lb per t (so
    ''' 32000 oz per t). Smaller-to-larger pairs set both ConvertedUnit.Value and Remainder;
    ''' larger-to-smaller pairs multiply and can give fractions, e.g. 1.5 t to lb gives 3000.
    ''' </summary>
    Private Sub GetWeightConversion()
        Select Case OriginalUnit.Abbreviation
            Case "oz"
                Select Case ConvertedUnit.Abbreviation
                    Case "lb"
                        ' Converting to a larger unit takes whole units by integer division
                        ' and keeps the leftover in the original unit: 35 oz gives 2 lb with 3
                        ' oz left, shown as "2 lb 3 oz". Int drops a fraction first, so 35.5 oz
                        ' gives 2 lb with 3.5 oz left. A value outside the Int64 range throws
                        ' OverflowException.
                        ConvertedUnit.Value = Int(OriginalUnit.Value) \ 16
                        ' Decimal.Remainder keeps the sign of the original value, and \ truncates
                        ' toward zero, so -35 oz gives -2 lb and a Remainder of -3.
                        Remainder = Decimal.Remainder(OriginalUnit.Value, 16)
                    Case "t"
                        ' 32000 is 16 × 2000; 70000 oz gives 2 t with 6000 oz left (70000 -
                        ' 64000).
                        ConvertedUnit.Value = Int(OriginalUnit.Value) \ 32000
                        Remainder = Decimal.Remainder(OriginalUnit.Value, 32000)
                End Select
            Case "lb"
                Select Case ConvertedUnit.Abbreviation
                    Case "oz"
                        ' A multiplication has no leftover, so Remainder keeps the zero that
                        ' CalculateSolution set.
                        ConvertedUnit.Value = OriginalUnit.Value * 16
                    Case "t"
                        ' Small inputs give a zero whole part: 1 lb to t is Int(1) \ 2000 = 0, so
                        ' the answer is 0 t with 1 lb left.
                        ConvertedUnit.Value = Int(OriginalUnit.Value) \ 2000
                        Remainder = Decimal.Remainder(OriginalUnit.Value, 2000)
                End Select
            Case "t"
                Select Case ConvertedUnit.Abbreviation
                    Case "oz"
                        ConvertedUnit.Value = OriginalUnit.Value * 32000
                    Case "lb"
                        ConvertedUnit.Value = OriginalUnit.Value * 2000
                End Select
        End Select
    End Sub

    ''' <summary>
    ''' Whole-unit liquid conversions among fl oz, c, pt, qt and gal on one chain of factors: 8 fl
    ''' oz per c, 2 c per pt, 2 pt per qt and 4 qt per gal. Every divisor and multiplier is the
    ''' product of the steps between the two units, e.g. fl oz to gal is 8 × 2 × 2 × 4 = 128.
    ''' </summary>
    Private Sub GetLiquidVolumeConversion()
        Select Case OriginalUnit.Abbreviation
            Case "fl oz"
                Select Case ConvertedUnit.Abbreviation
                    Case "c"
                        ConvertedUnit.Value = Int(OriginalUnit.Value) \ 8
                        Remainder = Decimal.Remainder(OriginalUnit.Value, 8)
                    Case "pt"
                        ConvertedUnit.Value = Int(OriginalUnit.Value) \ 16
                        Remainder = Decimal.Remainder(OriginalUnit.Value, 16)
                    Case "qt"
                        ConvertedUnit.Value = Int(OriginalUnit.Value) \ 32
                        Remainder = Decimal.Remainder(OriginalUnit.Value, 32)
                    Case "gal"
                        ' 300 fl oz gives 2 gal, since 300 \ 128 is 2, with 44 fl oz left (300 -
                        ' 256).
                        ConvertedUnit.Value = Int(OriginalUnit.Value) \ 128
                        Remainder = Decimal.Remainder(OriginalUnit.Value, 128)
                End Select

            Case "c"
                Select Case ConvertedUnit.Abbreviation
                    Case "fl oz"
                        ConvertedUnit.Value = OriginalUnit.Value * 8
                    Case "pt"
                        ' 5 c to pt gives 2 pt with 1 c left.
                        ConvertedUnit.Value = Int(OriginalUnit.Value) \ 2
                        Remainder = Decimal.Remainder(OriginalUnit.Value, 2)
                    Case "qt"
                        ConvertedUnit.Value = Int(OriginalUnit.Value) \ 4
                        Remainder = Decimal.Remainder(OriginalUnit.Value, 4)
                    Case "gal"
                        ConvertedUnit.Value = Int(OriginalUnit.Value) \ 16
                        Remainder = Decimal.Remainder(OriginalUnit.Value, 16)
                End Select
            Case "pt"
                Select Case ConvertedUnit.Abbreviation
                    Case "fl oz"
                        ConvertedUnit.Value = OriginalUnit.Value * 16
                    Case "c"
                        ConvertedUnit.Value = OriginalUnit.Value * 2
                    Case "qt"
                        ConvertedUnit.Value = Int(OriginalUnit.Value) \ 2
                        Remainder = Decimal.Remainder(OriginalUnit.Value, 2)
                    Case "gal"
                        ConvertedUnit.Value = Int(OriginalUnit.Value) \ 8
                        Remainder = Decimal.Remainder(OriginalUnit.Value, 8)
                End Select

            Case "qt"
                Select Case ConvertedUnit.Abbreviation
                    Case "fl oz"
                        ConvertedUnit.Value = OriginalUnit.Value * 32
                    Case "c"
                        ConvertedUnit.Value = OriginalUnit.Value * 4
                    Case "pt"
                        ConvertedUnit.Value = OriginalUnit.Value * 2
                    Case "gal"
                        ' 10 qt to gal gives 2 gal and 2 qt.
                        ConvertedUnit.Value = Int(OriginalUnit.Value) \ 4
                        Remainder = Decimal.Remainder(OriginalUnit.Value, 4)
                End Select

            Case "gal"
                Select Case ConvertedUnit.Abbreviation
                    Case "fl oz"
                        ConvertedUnit.Value = OriginalUnit.Value * 128
                    Case "c"
                        ConvertedUnit.Value = OriginalUnit.Value * 16
                    Case "pt"
                        ConvertedUnit.Value = OriginalUnit.Value * 8
                    Case "qt"
                        ConvertedUnit.Value = OriginalUnit.Value * 4
                End Select
        End Select

    End Sub

    ''' <summary>
    ''' Whole-unit conversions across eleven cooking measures on one chain: 6 drop per pinch, 2
    ''' pinch per ds, 8 ds per tsp, 3 tsp per tbsp, 2 tbsp per fl oz, 4 fl oz per gi, 2 gi per c, 2
    ''' c per pt, 2 pt per qt, 4 qt per gal. Each factor is the product along that chain, e.g. drop
    ''' to tsp is 6 × 2 × 8 = 96. Changing one step means changing every factor that spans it, in
    ''' both directions here and in GetCookingConversionWithDecimals. The fl oz, c, pt, qt and gal
    ''' pairs use the same factors as the liquid table; Category decides which table runs.
    ''' </summary>
    Private Sub GetCookingConversion()
        Select Case OriginalUnit.Abbreviation
            Case "drop"
                Select Case ConvertedUnit.Abbreviation
                    Case "pinch"
                        ConvertedUnit.Value = Int(OriginalUnit.Value) \ 6
                        Remainder = Decimal.Remainder(OriginalUnit.Value, 6)
                    Case "ds"
                        ConvertedUnit.Value = Int(OriginalUnit.Value) \ 12
                        Remainder = Decimal.Remainder(OriginalUnit.Value, 12)
                    Case "tsp"
                        ConvertedUnit.Value = Int(OriginalUnit.Value) \ 96
                        Remainder = Decimal.Remainder(OriginalUnit.Value, 96)
                    Case "tbsp"
                        ConvertedUnit.Value = Int(OriginalUnit.Value) \ 288
                        Remainder = Decimal.Remainder(OriginalUnit.Value, 288)
                    Case "fl oz"
                        ConvertedUnit.Value = Int(OriginalUnit.Value) \ 576
                        Remainder = Decimal.Remainder(OriginalUnit.Value, 576)
                    Case "gi"
                        ConvertedUnit.Value = Int(OriginalUnit.Value) \ 2304
                        Remainder = Decimal.Remainder(OriginalUnit.Value, 2304)
                    Case "c"
                        ConvertedUnit.Value = Int(OriginalUnit.Value) \ 4608
                        Remainder = Decimal.Remainder(OriginalUnit.Value, 4608)
                    Case "pt"
                        ConvertedUnit.Value = Int(OriginalUnit.Value) \ 9216
                        Remainder = Decimal.Remainder(OriginalUnit.Value, 9216)
                    Case "qt"
                        ConvertedUnit.Value = Int(OriginalUnit.Value) \ 18432
                        Remainder = Decimal.Remainder(OriginalUnit.Value, 18432)
                    Case "gal"
                        ' The largest factor, 73728, is the whole chain multiplied out; 100000
                        ' drop gives 1 gal with 26272 drop left.
                        ConvertedUnit.Value = Int(OriginalUnit.Value) \ 73728
                        Remainder = Decimal.Remainder(OriginalUnit.Value, 73728)
                End Select
            Case "pinch"
                Select Case ConvertedUnit.Abbreviation
                    Case "drop"
                        ConvertedUnit.Value = OriginalUnit.Value * 6
                    Case "ds"
                        ' 7 pinch to ds gives 3 ds and 1 pinch left.
                        ConvertedUnit.Value = Int(OriginalUnit.Value) \ 2
                        Remainder = Decimal.Remainder(OriginalUnit.Value, 2)
                    Case "tsp"
                        ConvertedUnit.Value = Int(OriginalUnit.Value) \ 16
                        Remainder = Decimal.Remainder(OriginalUnit.Value, 16)
                    Case "tbsp"
                        ConvertedUnit.Value = Int(OriginalUnit.Value) \ 48
                        Remainder = Decimal.Remainder(OriginalUnit.Value, 48)
                    Case "fl oz"
                        ConvertedUnit.Value = Int(OriginalUnit.Value) \ 96
                        Remainder = Decimal.Remainder(OriginalUnit.Value, 96)
                    Case "gi"
                        ConvertedUnit.Value = Int(OriginalUnit.Value) \ 384
                        Remainder = Decimal.Remainder(OriginalUnit.Value, 384)
                    Case "c"
                        ConvertedUnit.Value = Int(OriginalUnit.Value) \ 768
                        Remainder = Decimal.Remainder(OriginalUnit.Value, 768)
                    Case "pt"
                        ConvertedUnit.Value = Int(OriginalUnit.Value) \ 1536
                        Remainder = Decimal.Remainder(OriginalUnit.Value, 1536)
                    Case "qt"
                        ConvertedUnit.Value = Int(OriginalUnit.Value) \ 3072
                        Remainder = Decimal.Remainder(OriginalUnit.Value, 3072)
                    Case "gal"
                        ConvertedUnit.Value = Int(OriginalUnit.Value) \ 12288
                        Remainder = Decimal.Remainder(OriginalUnit.Value, 12288)
                End Select
            Case "ds"
                Select Case ConvertedUnit.Abbreviation
                    Case "drop"
                        ConvertedUnit.Value = OriginalUnit.Value * 12
                    Case "pinch"
                        ConvertedUnit.Value = OriginalUnit.Value * 2
                    Case "tsp"
                        ' 20 ds to tsp gives 2 tsp with 4 ds left.
                        ConvertedUnit.Value = Int(OriginalUnit.Value) \ 8
                        Remainder = Decimal.Remainder(OriginalUnit.Value, 8)
                    Case "tbsp"
                        ConvertedUnit.Value = Int(OriginalUnit.Value) \ 24
                        Remainder = Decimal.Remainder(OriginalUnit.Value, 24)
                    Case "fl oz"
                        ConvertedUnit.Value = Int(OriginalUnit.Value) \ 48
                        Remainder = Decimal.Remainder(OriginalUnit.Value, 48)
                    Case "gi"
                        ConvertedUnit.Value = Int(OriginalUnit.Value) \ 192
                        Remainder = Decimal.Remainder(OriginalUnit.Value, 192)
                    Case "c"
                        ConvertedUnit.Value = Int(OriginalUnit.Value) \ 384
                        Remainder = Decimal.Remainder(OriginalUnit.Value, 384)
                    Case "pt"
                        ConvertedUnit.Value = Int(OriginalUnit.Value) \ 768
                        Remainder = Decimal.Remainder(OriginalUnit.Value, 768)
                    Case "qt"
                        ConvertedUnit.Value = Int(OriginalUnit.Value) \ 1536
                        Remainder = Decimal.Remainder(OriginalUnit.Value, 1536)
                    Case "gal"
                        ConvertedUnit.Value = Int(OriginalUnit.Value) \ 6144
                        Remainder = Decimal.Remainder(OriginalUnit.Value, 6144)
                End Select
            Case "tsp"
                Select Case ConvertedUnit.Abbreviation
                    Case "drop"
                        ConvertedUnit.Value = OriginalUnit.Value * 96
                    Case "pinch"
                        ConvertedUnit.Value = OriginalUnit.Value * 16
                    Case "ds"
                        ConvertedUnit.Value = OriginalUnit.Value * 8
                    Case "tbsp"
                        ' 10 tsp gives 3 tbsp and 1 tsp; 10.5 tsp gives 3 tbsp and 1.5 tsp,
                        ' because Int drops the half before \ while Decimal.Remainder keeps it.
                        ConvertedUnit.Value = Int(OriginalUnit.Value) \ 3
                        Remainder = Decimal.Remainder(OriginalUnit.Value, 3)
                    Case "fl oz"
                        ConvertedUnit.Value = Int(OriginalUnit.Value) \ 6
                        Remainder = Decimal.Remainder(OriginalUnit.Value, 6)
                    Case "gi"
                        ConvertedUnit.Value = Int(OriginalUnit.Value) \ 24
                        Remainder = Decimal.Remainder(OriginalUnit.Value, 24)
                    Case "c"
                        ConvertedUnit.Value = Int(OriginalUnit.Value) \ 48
                        Remainder = Decimal.Remainder(OriginalUnit.Value, 48)
                    Case "pt"
                        ConvertedUnit.Value = Int(OriginalUnit.Value) \ 96
                        Remainder = Decimal.Remainder(OriginalUnit.Value, 96)
                    Case "qt"
                        ConvertedUnit.Value = Int(OriginalUnit.Value) \ 192
                        Remainder = Decimal.Remainder(OriginalUnit.Value, 192)
                    Case "gal"
                        ConvertedUnit.Value = Int(OriginalUnit.Value) \ 768
                        Remainder = Decimal.Remainder(OriginalUnit.Value, 768)
                End Select
            Case "tbsp"
                Select Case ConvertedUnit.Abbreviation
                    Case "drop"
                        ' Larger to smaller keeps fractions of the input: 2.5 tbsp gives 720 drop
                        ' (2.5 × 288).
                        ConvertedUnit.Value = OriginalUnit.Value * 288
                    Case "pinch"
                        ConvertedUnit.Value = OriginalUnit.Value * 48
                    Case "ds"
                        ConvertedUnit.Value = OriginalUnit.Value * 24
                    Case "tsp"
                        ConvertedUnit.Value = OriginalUnit.Value * 3
                    Case "fl oz"
                        ConvertedUnit.Value = Int(OriginalUnit.Value) \ 2
                        Remainder = Decimal.Remainder(OriginalUnit.Value, 2)
                    Case "gi"
                        ConvertedUnit.Value = Int(OriginalUnit.Value) \ 8
                        Remainder = Decimal.Remainder(OriginalUnit.Value, 8)
                    Case "c"
                        ConvertedUnit.Value = Int(OriginalUnit.Value) \ 16
                        Remainder = Decimal.Remainder(OriginalUnit.Value, 16)
                    Case "pt"
                        ConvertedUnit.Value = Int(OriginalUnit.Value) \ 32
                        Remainder = Decimal.Remainder(OriginalUnit.Value, 32)
                    Case "qt"
                        ConvertedUnit.Value = Int(OriginalUnit.Value) \ 64
                        Remainder = Decimal.Remainder(OriginalUnit.Value, 64)
                    Case "gal"
                        ConvertedUnit.Value = Int(OriginalUnit.Value) \ 256
                        Remainder = Decimal.Remainder(OriginalUnit.Value, 256)
                End Select
            Case "fl oz"
                Select Case ConvertedUnit.Abbreviation
                    Case "drop"
                        ConvertedUnit.Value = OriginalUnit.Value * 576
                    Case "pinch"
                        ConvertedUnit.Value = OriginalUnit.Value * 96
                    Case "ds"
                        ConvertedUnit.Value = OriginalUnit.Value * 48
                    Case "tsp"
                        ConvertedUnit.Value = OriginalUnit.Value * 6
                    Case "tbsp"
                        ConvertedUnit.Value = OriginalUnit.Value * 2
                    Case "gi"
                        ' 9 fl oz to gi gives 2 gi and 1 fl oz.
                        ConvertedUnit.Value = Int(OriginalUnit.Value) \ 4
                        Remainder = Decimal.Remainder(OriginalUnit.Value, 4)
                    Case "c"
                        ConvertedUnit.Value = Int(OriginalUnit.Value) \ 8
                        Remainder = Decimal.Remainder(OriginalUnit.Value, 8)
                    Case "pt"
                        ConvertedUnit.Value = Int(OriginalUnit.Value) \ 16
                        Remainder = Decimal.Remainder(OriginalUnit.Value, 16)
                    Case "qt"
                        ConvertedUnit.Value = Int(OriginalUnit.Value) \ 32
                        Remainder = Decimal.Remainder(OriginalUnit.Value, 32)
                    Case "gal"
                        ConvertedUnit.Value = Int(OriginalUnit.Value) \ 128
                        Remainder = Decimal.Remainder(OriginalUnit.Value, 128)
                End Select
            Case "gi"
                Select Case ConvertedUnit.Abbreviation
                    Case "drop"
                        ConvertedUnit.Value = OriginalUnit.Value * 2304
                    Case "pinch"
                        ConvertedUnit.Value = OriginalUnit.Value * 384
                    Case "ds"
                        ConvertedUnit.Value = OriginalUnit.Value * 192
                    Case "tsp"
                        ConvertedUnit.Value = OriginalUnit.Value * 24
                    Case "tbsp"
                        ConvertedUnit.Value = OriginalUnit.Value * 8
                    Case "fl oz"
                        ConvertedUnit.Value = OriginalUnit.Value * 4
                    Case "c"
                        ' 5 gi to c gives 2 c and 1 gi.
                        ConvertedUnit.Value = Int(OriginalUnit.Value) \ 2
                        Remainder = Decimal.Remainder(OriginalUnit.Value, 2)
                    Case "pt"
                        ConvertedUnit.Value = Int(OriginalUnit.Value) \ 4
                        Remainder = Decimal.Remainder(OriginalUnit.Value, 4)
                    Case "qt"
                        ConvertedUnit.Value = Int(OriginalUnit.Value) \ 8
                        Remainder = Decimal.Remainder(OriginalUnit.Value, 8)
                    Case "gal"
                        ConvertedUnit.Value = Int(OriginalUnit.Value) \ 32
                        Remainder = Decimal.Remainder(OriginalUnit.Value, 32)
                End Select
            Case "c"
                Select Case ConvertedUnit.Abbreviation
                    Case "drop"
                        ConvertedUnit.Value = OriginalUnit.Value * 4608
                    Case "pinch"
                        ConvertedUnit.Value = OriginalUnit.Value * 768
                    Case "ds"
                        ConvertedUnit.Value = OriginalUnit.Value * 384
                    Case "tsp"
                        ConvertedUnit.Value = OriginalUnit.Value * 48
                    Case "tbsp"
                        ConvertedUnit.Value = OriginalUnit.Value * 16
                    Case "fl oz"
                        ConvertedUnit.Value = OriginalUnit.Value * 8
                    Case "gi"
                        ConvertedUnit.Value = OriginalUnit.Value * 2
                    Case "pt"
                        ' 3.5 c to pt gives 1 pt (Int(3.5) \ 2) with 1.5 c left.
                        ConvertedUnit.Value = Int(OriginalUnit.Value) \ 2
                        Remainder = Decimal.Remainder(OriginalUnit.Value, 2)
                    Case "qt"
                        ConvertedUnit.Value = Int(OriginalUnit.Value) \ 4
                        Remainder = Decimal.Remainder(OriginalUnit.Value, 4)
                    Case "gal"
                        ConvertedUnit.Value = Int(OriginalUnit.Value) \ 16
                        Remainder = Decimal.Remainder(OriginalUnit.Value, 16)
                End Select
            Case "pt"
                Select Case ConvertedUnit.Abbreviation
                    Case "drop"
                        ConvertedUnit.Value = OriginalUnit.Value * 9216
                    Case "pinch"
                        ConvertedUnit.Value = OriginalUnit.Value * 1536
                    Case "ds"
                        ConvertedUnit.Value = OriginalUnit.Value * 768
                    Case "tsp"
                        ConvertedUnit.Value = OriginalUnit.Value * 96
                    Case "tbsp"
                        ConvertedUnit.Value = OriginalUnit.Value * 32
                    Case "fl oz"
                        ConvertedUnit.Value = OriginalUnit.Value * 16
                    Case "gi"
                        ConvertedUnit.Value = OriginalUnit.Value * 4
                    Case "c"
                        ConvertedUnit.Value = OriginalUnit.Value * 2
                    Case "qt"
                        ConvertedUnit.Value = Int(OriginalUnit.Value) \ 2
                        Remainder = Decimal.Remainder(OriginalUnit.Value, 2)
                    Case "gal"
                        ConvertedUnit.Value = Int(OriginalUnit.Value) \ 8
                        Remainder = Decimal.Remainder(OriginalUnit.Value, 8)
                End Select
            Case "qt"
                Select Case ConvertedUnit.Abbreviation
                    Case "drop"
                        ConvertedUnit.Value = OriginalUnit.Value * 18432
                    Case "pinch"
                        ConvertedUnit.Value = OriginalUnit.Value * 3072
                    Case "ds"
                        ConvertedUnit.Value = OriginalUnit.Value * 1536
                    Case "tsp"
                        ConvertedUnit.Value = OriginalUnit.Value * 192
                    Case "tbsp"
                        ConvertedUnit.Value = OriginalUnit.Value * 64
                    Case "fl oz"
                        ConvertedUnit.Value = OriginalUnit.Value * 32
                    Case "gi"
                        ConvertedUnit.Value = OriginalUnit.Value * 8
                    Case "c"
                        ConvertedUnit.Value = OriginalUnit.Value * 4
                    Case "pt"
                        ConvertedUnit.Value = OriginalUnit.Value * 2
                    Case "gal"
                        ' qt to gal uses 4 here, as in the liquid table.
                        ConvertedUnit.Value = Int(OriginalUnit.Value) \ 4
                        Remainder = Decimal.Remainder(OriginalUnit.Value, 4)
                End Select
            Case "gal"
                Select Case ConvertedUnit.Abbreviation
                    Case "drop"
                        ConvertedUnit.Value = OriginalUnit.Value * 73728
                    Case "pinch"
                        ConvertedUnit.Value = OriginalUnit.Value * 12288
                    Case "ds"
                        ConvertedUnit.Value = OriginalUnit.Value * 6144
                    Case "tsp"
                        ConvertedUnit.Value = OriginalUnit.Value * 768
                    Case "tbsp"
                        ConvertedUnit.Value = OriginalUnit.Value * 256
                    Case "fl oz"
                        ConvertedUnit.Value = OriginalUnit.Value * 128
                    Case "gi"
                        ConvertedUnit.Value = OriginalUnit.Value * 32
                    Case "c"
                        ConvertedUnit.Value = OriginalUnit.Value * 16
                    Case "pt"
                        ConvertedUnit.Value = OriginalUnit.Value * 8
                    Case "qt"
                        ConvertedUnit.Value = OriginalUnit.Value * 4
                End Select
        End Select
    End Sub

    ''' <summary>
    ''' Whole-unit dry conversions among pt, qt, pk and bu: 2 pt per qt, 8 qt per pk and 4 pk per
    ''' bu, so pt to bu is 64. Category sends dry pt and qt here rather than to the liquid table,
    ''' despite the shared abbreviations.
    ''' </summary>
    Private Sub GetDryVolumeConversion()
        Select Case OriginalUnit.Abbreviation
            Case "pt"
                Select Case ConvertedUnit.Abbreviation
                    Case "qt"
                        ConvertedUnit.Value = Int(OriginalUnit.Value) \ 2
                        Remainder = Decimal.Remainder(OriginalUnit.Value, 2)
                    Case "pk"
                        ConvertedUnit.Value = Int(OriginalUnit.Value) \ 16
                        Remainder = Decimal.Remainder(OriginalUnit.Value, 16)
                    Case "bu"
                        ' 100 pt to bu gives 1 bu with 36 pt left.
                        ConvertedUnit.Value = Int(OriginalUnit.Value) \ 64
                        Remainder = Decimal.Remainder(OriginalUnit.Value, 64)
                End Select
            Case "qt"
                Select Case ConvertedUnit.Abbreviation
                    Case "pt"
                        ConvertedUnit.Value = OriginalUnit.Value * 2
                    Case "pk"
                        ConvertedUnit.Value = Int(OriginalUnit.Value) \ 8
                        Remainder = Decimal.Remainder(OriginalUnit.Value, 8)
                    Case "bu"
                        ConvertedUnit.Value = Int(OriginalUnit.Value) \ 32
                        Remainder = Decimal.Remainder(OriginalUnit.Value, 32)
                End Select

            Case "pk"
                Select Case ConvertedUnit.Abbreviation
                    Case "pt"
                        ConvertedUnit.Value = OriginalUnit.Value * 16
                    Case "qt"
                        ConvertedUnit.Value = OriginalUnit.Value * 8
                    Case "bu"
                        ' 9 pk gives 2 bu and 1 pk.
                        ConvertedUnit.Value = Int(OriginalUnit.Value) \ 4
                        Remainder = Decimal.Remainder(OriginalUnit.Value, 4)
                End Select

            Case "bu"
                Select Case ConvertedUnit.Abbreviation
                    Case "pt"
                        ConvertedUnit.Value = OriginalUnit.Value * 64
                    Case "qt"
                        ConvertedUnit.Value = OriginalUnit.Value * 32
                    Case "pk"
                        ConvertedUnit.Value = OriginalUnit.Value * 4
                    Case "bu"
                        'nothing required
                End Select
        End Select
    End Sub

    ''' <summary>
    ''' Whole-unit lengths among in, ft, yd, rd and mi: 12 in per ft, 3 ft per yd, 16.5 ft (5.5 yd,
    ''' 198 in) per rd and 5280 ft (1760 yd, 320 rd) per mi. Pairs with a whole factor use Int with
    ''' \ like the other methods; ft and yd to rd take a Double quotient because their factors carry
    ''' a half.
    ''' </summary>
    Private Sub GetLinearConversion()
        Select Case OriginalUnit.Abbreviation
            Case "in"
                Select Case ConvertedUnit.Abbreviation
                    Case "ft"
                        ConvertedUnit.Value = Int(OriginalUnit.Value) \ 12
                        Remainder = Decimal.Remainder(OriginalUnit.Value, 12)
                    Case "yd"
                        ' 100 in to yd gives 2 yd and 28 in.
                        ConvertedUnit.Value = Int(OriginalUnit.Value) \ 36
                        Remainder = Decimal.Remainder(OriginalUnit.Value, 36)
                    Case "rd"
                        ConvertedUnit.Value = Int(OriginalUnit.Value) \ 198
                        Remainder = Decimal.Remainder(OriginalUnit.Value, 198)
                    Case "mi"
                        ' 63360 is 12 × 5280; 70000 in gives 1 mi with 6640 in left.
                        ConvertedUnit.Value = Int(OriginalUnit.Value) \ 63360
                        Remainder = Decimal.Remainder(OriginalUnit.Value, 63360)
                End Select
            Case "ft"
                Select Case ConvertedUnit.Abbreviation
                    Case "in"
                        ConvertedUnit.Value = OriginalUnit.Value * 12
                    Case "yd"
                        ConvertedUnit.Value = Int(OriginalUnit.Value) \ 3
                        Remainder = Decimal.Remainder(OriginalUnit.Value, 3)
                    Case "rd"
                        ' \ would convert 16.5 to a Long before dividing, rounding it to 16, so
                        ' the quotient is taken as a Double and Int floors it: 40 / 16.5 =
                        ' 2.42..., giving 2 rd.
                        ConvertedUnit.Value = Int(Convert.ToDouble(OriginalUnit.Value) / 16.5)
                        ' Decimal.Remainder gives the feet left after the whole rods, halves
                        ' kept: 40 Mod 16.5 = 7, because 40 - 33 = 7, and 17 ft leaves 0.5 ft.
                        Remainder = Decimal.Remainder(OriginalUnit.Value, 16.5D)
                    Case "mi"
                        ' 6000 ft gives 1 mi and 720 ft.
                        ConvertedUnit.Value = Int(OriginalUnit.Value) \ 5280
                        Remainder = Decimal.Remainder(OriginalUnit.Value, 5280)
                End Select
            Case "yd"
                Select Case ConvertedUnit.Abbreviation
                    Case "in"
                        ConvertedUnit.Value = OriginalUnit.Value * 36
                    Case "ft"
                        ConvertedUnit.Value = OriginalUnit.Value * 3
                    Case "rd"
                        ' For yards, \ would round 5.5 to 6, so the same Double route is used: 12
                        ' yd / 5.5 = 2.18..., giving 2 rd, and Decimal.Remainder leaves 12 - 11 =
                        ' 1 yd.
                        ConvertedUnit.Value = Int(Convert.ToDouble(OriginalUnit.Value) / 5.5)
                        Remainder = Decimal.Remainder(OriginalUnit.Value, 5.5D)
                    Case "mi"
                        ConvertedUnit.Value = Int(OriginalUnit.Value) \ 1760
                        Remainder = Decimal.Remainder(OriginalUnit.Value, 1760)
                End Select
            Case "rd"
                Select Case ConvertedUnit.Abbreviation
                    Case "in"
                        ConvertedUnit.Value = OriginalUnit.Value * 198
                    Case "ft"
                        ' A whole number of rods can give a fractional result with no remainder: 3
                        ' rd gives 49.5 ft.
                        ConvertedUnit.Value = Convert.ToDouble(OriginalUnit.Value) * 16.5
                    Case "yd"
                        ConvertedUnit.Value = Convert.ToDouble(OriginalUnit.Value) * 5.5
                    Case "mi"
                        ' 1000 rd to mi gives 3 mi with 40 rd left.
                        ConvertedUnit.Value = Int(OriginalUnit.Value) \ 320
                        Remainder = Decimal.Remainder(OriginalUnit.Value, 320)
                End Select

            Case "mi"
                Select Case ConvertedUnit.Abbreviation
                    Case "in"
                        ConvertedUnit.Value = OriginalUnit.Value * 63360
                    Case "ft"
                        ConvertedUnit.Value = OriginalUnit.Value * 5280
                    Case "yd"
                        ConvertedUnit.Value = OriginalUnit.Value * 1760
                    Case "rd"
                        ' 2 mi gives 640 rd.
                        ConvertedUnit.Value = OriginalUnit.Value * 320
                    Case "mi"
                        'nothing required
                End Select
        End Select
    End Sub

    ''' <summary>
    ''' Decimal-mode form of GetWeightConversion with the same factors; every pair is a plain
    ''' multiply or divide, so 35 oz to lb gives 2.1875 and Remainder is never touched.
    ''' CalculateSolution rounds the result afterwards.
    ''' </summary>
    Private Sub GetWeightConversionWithDecimals()
        Select Case OriginalUnit.Abbreviation
            Case "oz"
                Select Case ConvertedUnit.Abbreviation
                    Case "lb"
                        ' / is ordinary division, not \, so 8 oz gives 0.5 lb rather than 0 lb and
                        ' 8 oz.
                        ConvertedUnit.Value = OriginalUnit.Value / 16
                    Case "t"
                        ConvertedUnit.Value = OriginalUnit.Value / 32000
                End Select
            Case "lb"
                Select Case ConvertedUnit.Abbreviation
                    Case "oz"
                        ConvertedUnit.Value = OriginalUnit.Value * 16
                    Case "t"
                        ConvertedUnit.Value = OriginalUnit.Value / 2000
                End Select
            Case "t"
                Select Case ConvertedUnit.Abbreviation
                    Case "oz"
                        ConvertedUnit.Value = OriginalUnit.Value * 32000
                    Case "lb"
                        ConvertedUnit.Value = OriginalUnit.Value * 2000
                End Select
        End Select
    End Sub

    ''' <summary>
    ''' Same factors as GetLiquidVolumeConversion with exact division; 300 fl oz to gal gives
    ''' 2.34375, which CalculateSolution rounds to 2.3438.
    ''' </summary>
    Private Sub GetLiquidVolumeConversionWithDecimals()
        Select Case OriginalUnit.Abbreviation
            Case "fl oz"
                Select Case ConvertedUnit.Abbreviation
                    Case "c"
                        ConvertedUnit.Value = OriginalUnit.Value / 8
                    Case "pt"
                        ConvertedUnit.Value = OriginalUnit.Value / 16
                    Case "qt"
                        ConvertedUnit.Value = OriginalUnit.Value / 32
                    Case "gal"
                        ConvertedUnit.Value = OriginalUnit.Value / 128
                End Select

            Case "c"
                Select Case ConvertedUnit.Abbreviation
                    Case "fl oz"
                        ConvertedUnit.Value = OriginalUnit.Value * 8
                    Case "pt"
                        ConvertedUnit.Value = OriginalUnit.Value / 2
                    Case "qt"
                        ConvertedUnit.Value = OriginalUnit.Value / 4
                    Case "gal"
                        ConvertedUnit.Value = OriginalUnit.Value / 16
                End Select
            Case "pt"
                Select Case ConvertedUnit.Abbreviation
                    Case "fl oz"
                        ConvertedUnit.Value = OriginalUnit.Value * 16
                    Case "c"
                        ConvertedUnit.Value = OriginalUnit.Value * 2
                    Case "qt"
                        ConvertedUnit.Value = OriginalUnit.Value / 2
                    Case "gal"
                        ConvertedUnit.Value = OriginalUnit.Value / 8
                End Select

            Case "qt"
                Select Case ConvertedUnit.Abbreviation
                    Case "fl oz"
                        ConvertedUnit.Value = OriginalUnit.Value * 32
                    Case "c"
                        ConvertedUnit.Value = OriginalUnit.Value * 4
                    Case "pt"
                        ConvertedUnit.Value = OriginalUnit.Value * 2
                    Case "gal"
                        ConvertedUnit.Value = OriginalUnit.Value / 4
                End Select

            Case "gal"
                Select Case ConvertedUnit.Abbreviation
                    Case "fl oz"
                        ConvertedUnit.Value = OriginalUnit.Value * 128
                    Case "c"
                        ConvertedUnit.Value = OriginalUnit.Value * 16
                    Case "pt"
                        ConvertedUnit.Value = OriginalUnit.Value * 8
                    Case "qt"
                        ConvertedUnit.Value = OriginalUnit.Value * 4
                End Select
        End Select
    End Sub

    ''' <summary>
    ''' Decimal-mode form of the cooking table, same factors in both directions; very small results
    ''' vanish after CalculateSolution rounds them, e.g. 1 drop to gal (1/73728) becomes 0.
    ''' </summary>
    Private Sub GetCookingConversionWithDecimals()
        Select Case OriginalUnit.Abbreviation
            Case "drop"
                Select Case ConvertedUnit.Abbreviation
                    Case "pinch"
                        ConvertedUnit.Value = OriginalUnit.Value / 6
                    Case "ds"
                        ConvertedUnit.Value = OriginalUnit.Value / 12
                    Case "tsp"
                        ConvertedUnit.Value = OriginalUnit.Value / 96
                    Case "tbsp"
                        ConvertedUnit.Value = OriginalUnit.Value / 288
                    Case "fl oz"
                        ConvertedUnit.Value = OriginalUnit.Value / 576
                    Case "gi"
                        ConvertedUnit.Value = OriginalUnit.Value / 2304
                    Case "c"
                        ConvertedUnit.Value = OriginalUnit.Value / 4608
                    Case "pt"
                        ConvertedUnit.Value = OriginalUnit.Value / 9216
                    Case "qt"
                        ConvertedUnit.Value = OriginalUnit.Value / 18432
                    Case "gal"
                        ConvertedUnit.Value = OriginalUnit.Value / 73728
                End Select
            Case "pinch"
                Select Case ConvertedUnit.Abbreviation
                    Case "drop"
                        ConvertedUnit.Value = OriginalUnit.Value * 6
                    Case "ds"
                        ConvertedUnit.Value = OriginalUnit.Value / 2
                    Case "tsp"
                        ConvertedUnit.Value = OriginalUnit.Value / 16
                    Case "tbsp"
                        ConvertedUnit.Value = OriginalUnit.Value / 48
                    Case "fl oz"
                        ConvertedUnit.Value = OriginalUnit.Value / 96
                    Case "gi"
                        ConvertedUnit.Value = OriginalUnit.Value / 384
                    Case "c"
                        ConvertedUnit.Value = OriginalUnit.Value / 768
                    Case "pt"
                        ConvertedUnit.Value = OriginalUnit.Value / 1536
                    Case "qt"
                        ConvertedUnit.Value = OriginalUnit.Value / 3072
                    Case "gal"
                        ConvertedUnit.Value = OriginalUnit.Value / 12288
                End Select
            Case "ds"
                Select Case ConvertedUnit.Abbreviation
                    Case "drop"
                        ConvertedUnit.Value = OriginalUnit.Value * 12
                    Case "pinch"
                        ConvertedUnit.Value = OriginalUnit.Value * 2
                    Case "tsp"
                        ConvertedUnit.Value = OriginalUnit.Value / 8
                    Case "tbsp"
                        ConvertedUnit.Value = OriginalUnit.Value / 24
                    Case "fl oz"
                        ConvertedUnit.Value = OriginalUnit.Value / 48
                    Case "gi"
                        ConvertedUnit.Value = OriginalUnit.Value / 192
                    Case "c"
                        ConvertedUnit.Value = OriginalUnit.Value / 384
                    Case "pt"
                        ConvertedUnit.Value = OriginalUnit.Value / 768
                    Case "qt"
                        ConvertedUnit.Value = OriginalUnit.Value / 1536
                    Case "gal"
                        ConvertedUnit.Value = OriginalUnit.Value / 6144
                End Select
            Case "tsp"
                Select Case ConvertedUnit.Abbreviation
                    Case "drop"
                        ConvertedUnit.Value = OriginalUnit.Value * 96
                    Case "pinch"
                        ConvertedUnit.Value = OriginalUnit.Value * 16
                    Case "ds"
                        ConvertedUnit.Value = OriginalUnit.Value * 8
                    Case "tbsp"
                        ' 10 tsp gives 3.3333 after rounding, where the whole-unit table gives 3
                        ' tbsp and 1 tsp.
                        ConvertedUnit.Value = OriginalUnit.Value / 3
                    Case "fl oz"
                        ConvertedUnit.Value = OriginalUnit.Value / 6
                    Case "gi"
                        ConvertedUnit.Value = OriginalUnit.Value / 24
                    Case "c"
                        ConvertedUnit.Value = OriginalUnit.Value / 48
                    Case "pt"
                        ConvertedUnit.Value = OriginalUnit.Value / 96
                    Case "qt"
                        ConvertedUnit.Value = OriginalUnit.Value / 192
                    Case "gal"
                        ConvertedUnit.Value = OriginalUnit.Value / 768
                End Select
            Case "tbsp"
                Select Case ConvertedUnit.Abbreviation
                    Case "drop"
                        ConvertedUnit.Value = OriginalUnit.Value * 288
                    Case "pinch"
                        ConvertedUnit.Value = OriginalUnit.Value * 48
                    Case "ds"
                        ConvertedUnit.Value = OriginalUnit.Value * 24
                    Case "tsp"
                        ConvertedUnit.Value = OriginalUnit.Value * 3
                    Case "fl oz"
                        ConvertedUnit.Value = OriginalUnit.Value / 2
                    Case "gi"
                        ConvertedUnit.Value = OriginalUnit.Value / 8
                    Case "c"
                        ConvertedUnit.Value = OriginalUnit.Value / 16
                    Case "pt"
                        ConvertedUnit.Value = OriginalUnit.Value / 32
                    Case "qt"
                        ConvertedUnit.Value = OriginalUnit.Value / 64
                    Case "gal"
                        ConvertedUnit.Value = OriginalUnit.Value / 256
                End Select
            Case "fl oz"
                Select Case ConvertedUnit.Abbreviation
                    Case "drop"
                        ConvertedUnit.Value = OriginalUnit.Value * 576
                    Case "pinch"
                        ConvertedUnit.Value = OriginalUnit.Value * 96
                    Case "ds"
                        ConvertedUnit.Value = OriginalUnit.Value * 48
                    Case "tsp"
                        ConvertedUnit.Value = OriginalUnit.Value * 6
                    Case "tbsp"
                        ConvertedUnit.Value = OriginalUnit.Value * 2
                    Case "gi"
                        ConvertedUnit.Value = OriginalUnit.Value / 4
                    Case "c"
                        ConvertedUnit.Value = OriginalUnit.Value / 8
                    Case "pt"
                        ConvertedUnit.Value = OriginalUnit.Value / 16
                    Case "qt"
                        ConvertedUnit.Value = OriginalUnit.Value / 32
                    Case "gal"
                        ConvertedUnit.Value = OriginalUnit.Value / 128
                End Select

            Case "gi"
                Select Case ConvertedUnit.Abbreviation
                    Case "drop"
                        ConvertedUnit.Value = OriginalUnit.Value * 2304
                    Case "pinch"
                        ConvertedUnit.Value = OriginalUnit.Value * 384
                    Case "ds"
                        ConvertedUnit.Value = OriginalUnit.Value * 192
                    Case "tsp"
                        ConvertedUnit.Value = OriginalUnit.Value * 24
                    Case "tbsp"
                        ConvertedUnit.Value = OriginalUnit.Value * 8
                    Case "fl oz"
                        ConvertedUnit.Value = OriginalUnit.Value * 4
                    Case "c"
                        ConvertedUnit.Value = OriginalUnit.Value / 2
                    Case "pt"
                        ConvertedUnit.Value = OriginalUnit.Value / 4
                    Case "qt"
                        ConvertedUnit.Value = OriginalUnit.Value / 8
                    Case "gal"
                        ConvertedUnit.Value = OriginalUnit.Value / 32
                End Select
            Case "c"
                Select Case ConvertedUnit.Abbreviation
                    Case "drop"
                        ConvertedUnit.Value = OriginalUnit.Value * 4608
                    Case "pinch"
                        ConvertedUnit.Value = OriginalUnit.Value * 768
                    Case "ds"
                        ConvertedUnit.Value = OriginalUnit.Value * 384
                    Case "tsp"
                        ConvertedUnit.Value = OriginalUnit.Value * 48
                    Case "tbsp"
                        ConvertedUnit.Value = OriginalUnit.Value * 16
                    Case "fl oz"
                        ConvertedUnit.Value = OriginalUnit.Value * 8
                    Case "gi"
                        ConvertedUnit.Value = OriginalUnit.Value * 2
                    Case "pt"
                        ConvertedUnit.Value = OriginalUnit.Value / 2
                    Case "qt"
                        ConvertedUnit.Value = OriginalUnit.Value / 4
                    Case "gal"
                        ConvertedUnit.Value = OriginalUnit.Value / 16
                End Select
            Case "pt"
                Select Case ConvertedUnit.Abbreviation
                    Case "drop"
                        ConvertedUnit.Value = OriginalUnit.Value * 9216
                    Case "pinch"
                        ConvertedUnit.Value = OriginalUnit.Value * 1536
                    Case "ds"
                        ConvertedUnit.Value = OriginalUnit.Value * 768
                    Case "tsp"
                        ConvertedUnit.Value = OriginalUnit.Value * 96
                    Case "tbsp"
                        ConvertedUnit.Value = OriginalUnit.Value * 32
                    Case "fl oz"
                        ConvertedUnit.Value = OriginalUnit.Value * 16
                    Case "gi"
                        ConvertedUnit.Value = OriginalUnit.Value * 4
                    Case "c"
                        ConvertedUnit.Value = OriginalUnit.Value * 2
                    Case "qt"
                        ConvertedUnit.Value = OriginalUnit.Value / 2
                    Case "gal"
                        ConvertedUnit.Value = OriginalUnit.Value / 8
                End Select
            Case "qt"
                Select Case ConvertedUnit.Abbreviation
                    Case "drop"
                        ConvertedUnit.Value = OriginalUnit.Value * 18432
                    Case "pinch"
                        ConvertedUnit.Value = OriginalUnit.Value * 3072
                    Case "ds"
                        ConvertedUnit.Value = OriginalUnit.Value * 1536
                    Case "tsp"
                        ConvertedUnit.Value = OriginalUnit.Value * 192
                    Case "tbsp"
                        ConvertedUnit.Value = OriginalUnit.Value * 64
                    Case "fl oz"
                        ConvertedUnit.Value = OriginalUnit.Value * 32
                    Case "gi"
                        ConvertedUnit.Value = OriginalUnit.Value * 8
                    Case "c"
                        ConvertedUnit.Value = OriginalUnit.Value * 4
                    Case "pt"
                        ConvertedUnit.Value = OriginalUnit.Value * 2
                    Case "gal"
                        ConvertedUnit.Value = OriginalUnit.Value / 4
                End Select
            Case "gal"
                Select Case ConvertedUnit.Abbreviation
                    Case "drop"
                        ConvertedUnit.Value = OriginalUnit.Value * 73728
                    Case "pinch"
                        ConvertedUnit.Value = OriginalUnit.Value * 12288
                    Case "ds"
                        ConvertedUnit.Value = OriginalUnit.Value * 6144
                    Case "tsp"
                        ConvertedUnit.Value = OriginalUnit.Value * 768
                    Case "tbsp"
                        ConvertedUnit.Value = OriginalUnit.Value * 256
                    Case "fl oz"
                        ConvertedUnit.Value = OriginalUnit.Value * 128
                    Case "gi"
                        ConvertedUnit.Value = OriginalUnit.Value * 32
                    Case "c"
                        ConvertedUnit.Value = OriginalUnit.Value * 16
                    Case "pt"
                        ConvertedUnit.Value = OriginalUnit.Value * 8
                    Case "qt"
                        ConvertedUnit.Value = OriginalUnit.Value * 4
                End Select
        End Select
    End Sub

    ''' <summary>
    ''' Dry-volume table with exact division: 100 pt to bu gives 1.5625.
    ''' </summary>
    Private Sub GetDryVolumeConversionWithDecimals()
        Select Case OriginalUnit.Abbreviation
            Case "pt"
                Select Case ConvertedUnit.Abbreviation
                    Case "qt"
                        ConvertedUnit.Value = OriginalUnit.Value / 2
                    Case "pk"
                        ConvertedUnit.Value = OriginalUnit.Value / 16
                    Case "bu"
                        ConvertedUnit.Value = OriginalUnit.Value / 64
                End Select

            Case "qt"
                Select Case ConvertedUnit.Abbreviation
                    Case "pt"
                        ConvertedUnit.Value = OriginalUnit.Value * 2
                    Case "pk"
                        ' 20 qt to pk gives 2.5 here, against 2 pk and 4 qt in whole-unit mode.
                        ConvertedUnit.Value = OriginalUnit.Value / 8
                    Case "bu"
                        ConvertedUnit.Value = OriginalUnit.Value / 32
                End Select

            Case "pk"
                Select Case ConvertedUnit.Abbreviation
                    Case "pt"
                        ConvertedUnit.Value = OriginalUnit.Value * 16
                    Case "qt"
                        ConvertedUnit.Value = OriginalUnit.Value * 8
                    Case "bu"
                        ConvertedUnit.Value = OriginalUnit.Value / 4
                End Select

            Case "bu"
                Select Case ConvertedUnit.Abbreviation
                    Case "pt"
                        ConvertedUnit.Value = OriginalUnit.Value * 64
                    Case "qt"
                        ConvertedUnit.Value = OriginalUnit.Value * 32
                    Case "pk"
                        ConvertedUnit.Value = OriginalUnit.Value * 4
                End Select
        End Select
    End Sub

    ''' <summary>
    ''' Linear table with exact division; rd conversions from ft and yd go through Double as in
    ''' GetLinearConversion, so 40 ft to rd gives 2.4242 once CalculateSolution rounds it.
    ''' </summary>
    Private Sub GetLinearConversionWithDecimals()
        Select Case OriginalUnit.Abbreviation
            Case "in"
                Select Case ConvertedUnit.Abbreviation
                    Case "ft"
                        ConvertedUnit.Value = OriginalUnit.Value / 12
                    Case "yd"
                        ConvertedUnit.Value = OriginalUnit.Value / 36
                    Case "rd"
                        ConvertedUnit.Value = OriginalUnit.Value / 198
                    Case "mi"
                        ConvertedUnit.Value = OriginalUnit.Value / 63360
                End Select
            Case "ft"
                Select Case ConvertedUnit.Abbreviation
                    Case "in"
                        ConvertedUnit.Value = OriginalUnit.Value * 12
                    Case "yd"
                        ConvertedUnit.Value = OriginalUnit.Value / 3
                    Case "rd"
                        ' 1 ft / 16.5 is 0.060606..., stored as 0.0606 after the rounding step.
                        ConvertedUnit.Value = Convert.ToDouble(OriginalUnit.Value) / 16.5
                    Case "mi"
                        ConvertedUnit.Value = OriginalUnit.Value / 5280
                End Select
            Case "yd"
                Select Case ConvertedUnit.Abbreviation
                    Case "in"
                        ConvertedUnit.Value = OriginalUnit.Value * 36
                    Case "ft"
                        ConvertedUnit.Value = OriginalUnit.Value * 3
                    Case "rd"
                        ' 12 yd / 5.5 is 2.181818..., stored as 2.1818 after rounding.
                        ConvertedUnit.Value = Convert.ToDouble(OriginalUnit.Value) / 5.5
                    Case "mi"
                        ConvertedUnit.Value = OriginalUnit.Value / 1760
                End Select
            Case "rd"
                Select Case ConvertedUnit.Abbreviation
                    Case "in"
                        ConvertedUnit.Value = OriginalUnit.Value * 198
                    Case "ft"
                        ConvertedUnit.Value = Convert.ToDouble(OriginalUnit.Value) * 16.5
                    Case "yd"
                        ConvertedUnit.Value = Convert.ToDouble(OriginalUnit.Value) * 5.5
                    Case "mi"
                        ' 1000 rd gives 3.125 mi.
                        ConvertedUnit.Value = OriginalUnit.Value / 320
                End Select
            Case "mi"
                Select Case ConvertedUnit.Abbreviation
                    Case "in"
                        ConvertedUnit.Value = OriginalUnit.Value * 63360
                    Case "ft"
                        ConvertedUnit.Value = OriginalUnit.Value * 5280
                    Case "yd"
                        ConvertedUnit.Value = OriginalUnit.Value * 1760
                    Case "rd"
                        ConvertedUnit.Value = OriginalUnit.Value * 320
                End Select
        End Select
    End Sub

    ''' <summary>
    ''' Writes one valueSet element holding the original unit's XML and then the converted unit's,
    ''' the order ReadXml expects. Each unit's WriteXml returns the writer, which is reassigned and
    ''' handed back to the caller for further writing. RemainderOptions and the formatted strings
    ''' are not written by this method. A Nothing writer produces no output and Nothing is returned.
    ''' </summary>
    Public Function WriteXml(ByVal writer As System.Xml.XmlTextWriter) As System.Xml.XmlTextWriter
        If Not writer Is Nothing Then
            writer.WriteStartElement("valueSet")
            ' Original first, converted second; ReadXml reads them back in that order, so swapping
            ' these calls would swap the units on reload.
            writer = OriginalUnit.WriteXml(writer)
            writer = ConvertedUnit.WriteXml(writer)
            ' WriteEndElement closes the innermost open element, so it ends valueSet only if both
            ' unit writers closed whatever elements they opened.
            writer.WriteEndElement()
        End If
        Return writer
    End Function

    ''' <summary>
    ''' Loads the units by calling ReadXml on the existing OriginalUnit and ConvertedUnit objects
    ''' rather than assigning new ones, reading consecutive nodes in the order WriteXml wrote them.
    ''' A Nothing iterator leaves both units unchanged.
    ''' </summary>
    Public Sub ReadXml(ByVal iterator As System.Xml.XPath.XPathNodeIterator)
        If Not iterator Is Nothing Then
            'iterator should be pointed at the valueSet element
            iterator.MoveNext()
            'the OriginalUnit element
            Me.OriginalUnit.ReadXml(iterator)
            ' This second move assumes the iterator still sits on the original unit's node after
            ' its ReadXml; if that read advanced it, the converted unit would be read from the
            ' wrong node.
            iterator.MoveNext()
            'the convertedUnit element
            Me.ConvertedUnit.ReadXml(iterator)
        End If
    End Sub

    ''' <summary>
    ''' MemberwiseClone copies fields shallowly: the clone gets its own Remainder and
    ''' RemainderOptions values but shares the same OriginalUnit and ConvertedUnit objects.
    ''' CalculateSolution on the clone therefore overwrites the ConvertedUnit.Value that the
    ''' original also sees, while assigning a new unit through the clone's setter does not affect
    ''' the original.
    ''' </summary>
    Public Function Clone() As Object Implements System.ICloneable.Clone
        Return Me.MemberwiseClone()
    End Function

End Class
