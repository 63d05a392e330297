Option Explicit On
Option Strict On
Option Infer Off

Imports System.Globalization
Imports System.Xml
Imports System.Xml.XPath
Imports ZallaLor.MathResourceStudio5.Components
Imports ZallaLor.MathResourceStudio5.MyMath

Namespace Fractions
''' <summary>
''' Represents a fraction.
''' The fraction can be a mixed number (fraction with whole number or 
''' cardinal number), a simple fraction (just a numerator and denominator), or
''' a stand-alone whole number.
''' </summary>
''' <remarks></remarks>
Public Class Fraction
    Implements ICloneable

#Region " Private Constants "

    Private Const ModuleName As String = "Fraction"

#End Region

#Region " Private Data "

    ''' <summary>
    ''' The value held is the cardinal number plus numerator / denominator. No setter validates, so
    ''' a zero denominator can be stored. ToString, ToDecimal and the +, * and / operators read it
    ''' as having no fractional part. Normalize, ToMixedNumber and the ordering comparisons can
    ''' divide by it with integer division, which throws DivideByZeroException.
    ''' </summary>
    Private _numerator As Int32

    Private _denominator As Int32

    Private _cardinalNumber As Int32

    Private _allowCardinalNumberZero As Boolean

    Private _hiddenNumerator As Boolean

    Private _hiddenDenominator As Boolean

#End Region

#Region " Public Properties "

    Public Property Numerator() As Int32
        Get
            Return _numerator
        End Get
        Set(ByVal Value As Int32)
            _numerator = Value
        End Set
    End Property

    Public Property Denominator() As Int32
        Get
            Return _denominator
        End Get
        Set(ByVal Value As Int32)
            _denominator = Value
        End Set
    End Property

    Public Property CardinalNumber() As Int32
        Get
            Return _cardinalNumber
        End Get
        Set(ByVal Value As Int32)
            _cardinalNumber = Value
        End Set
    End Property

    Public Property AllowCardinalNumberZero() As Boolean
        Get
            Return _allowCardinalNumberZero
        End Get
        Set(ByVal Value As Boolean)
            _allowCardinalNumberZero = Value
        End Set
    End Property

    Public Property HiddenNumerator() As Boolean
        Get
            Return _hiddenNumerator
        End Get
        Set(ByVal Value As Boolean)
            _hiddenNumerator = Value
        End Set
    End Property

    Public Property HiddenDenominator() As Boolean
        Get
            Return _hiddenDenominator
        End Get
        Set(ByVal Value As Boolean)
            _hiddenDenominator = Value
        End Set
    End Property

#End Region

#Region " Public Methods"

#Region " Constructors "

    ''' <summary>
    ''' Creates a fraction (properties are set to zero).
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub New()

        MyBase.New()

    End Sub

    ''' <summary>
    ''' Creates a fraction with the specified cardinal number, numerator and
    ''' denominator.
    ''' </summary>
    ''' <param name="numerator"></param>
    ''' <param name="denominator"></param>
    ''' <param name="cardinalNumber"></param>
    ''' <remarks></remarks>
    Public Sub New(ByVal numerator As Int32, ByVal denominator As Int32, ByVal cardinalNumber As Int32)

        Me.New()

        Me._numerator = numerator
        Me._denominator = denominator
        Me._cardinalNumber = cardinalNumber

    End Sub

    ''' <summary>
    ''' Creates a fraction using the specified decimal value.
    ''' </summary>
    ''' <param name="value"></param>
    ''' <remarks></remarks>
    Public Sub New(ByVal value As Decimal)

        Me.New()

        ' Round the decimal value to the first decimal place
        Dim roundedValue As Decimal = Math.Round(value, 1)

        ' Identify the cardinal number (whole number)
        Dim wholeNumber As Int32
        ' Only one decimal place survives rounding, and Math.Round on a Decimal rounds midpoints
        ' to even: 2.75 becomes 2.8, 2.65 becomes 2.6.
        wholeNumber = CType(Fix(roundedValue), Int32)

        ' Set the cardinal number to 1, if zero
        If (wholeNumber = 0) Then
            ' A value below 1 would make Remainder divide by zero. Forcing 1 avoids that; the
            ' cardinal number itself is taken from the rounded value, so 0.4 gives 4/10.
            wholeNumber = 1
        End If

        ' Identify the numerator and denominator
        Dim fractionalNumber As Decimal = Decimal.Remainder(roundedValue, _
            wholeNumber)
        Dim numberOfDecimalPlaces As Int32
        numberOfDecimalPlaces = Utilities.GetNumberOfDecimalPlaces(fractionalNumber)
        ' The denominator is 10 to the power of the digit count, and the numerator is the
        ' fractional part scaled by it. With one decimal place, 2.8 gives 2 8/10. The result is
        ' not reduced.
        Dim fractionDenominator As Int32 = CInt(Math.Pow(10, numberOfDecimalPlaces))
        Dim fractionNumerator As Int32 = Convert.ToInt32(Decimal.Multiply(fractionalNumber, _
            fractionDenominator))

        ' Assign the arguments to the new fraction
        Me._cardinalNumber = CType(Fix(roundedValue), Int32)
        Me._numerator = fractionNumerator
        Me._denominator = fractionDenominator

    End Sub

    ''' <summary>
    ''' Creates a fraction from the specified XFraction.
    ''' </summary>
    ''' <param name="value"></param>
    ''' <remarks></remarks>
    Public Sub New(ByVal value As XFractionLabel)

        Me.New()

        ' A "#" text marks a slot with no number, and that field keeps 0. Any other text is
        ' converted with CType and must be a valid integer, or the conversion throws.
        If (value.CardinalNumber.Text <> "#") Then
            Me._cardinalNumber = CType(value.CardinalNumber.Text, Int32)
        End If

        If (value.Numerator.Text <> "#") Then
            Me._numerator = CType(value.Numerator.Text, Int32)
        End If

        If (value.Denominator.Text <> "#") Then
            Me._denominator = CType(value.Denominator.Text, Int32)
        End If

    End Sub

#End Region

#Region " Conversions"

    ''' <summary>
    ''' Normalizes the fraction by reducing the numerator and denominator to
    ''' lowest terms; if the argument <paramref name="asMixedNumber">As
    ''' Boolean</paramref> is True, the result is also written as a mixed number.
    ''' </summary>
    ''' <param name="asMixedNumber">If this argument is set to True, whole 
    ''' units are moved from the numerator into the cardinal number.</param>
    ''' <remarks></remarks>
    Public Sub Normalize(ByVal asMixedNumber As Boolean)

        Dim num As Int32 = Me._numerator
        Dim den As Int32 = Me._denominator
        Dim cardNum As Int32 = Me._cardinalNumber

        ' A zero numerator also zeroes the denominator. This turns the value into a stand-alone
        ' whole number that ToString prints as the cardinal number only.
        If (num = 0) Then

            Me._numerator = 0
            Me._denominator = 0
            Me._cardinalNumber = cardNum

        Else

            ' so that the demonimator will have no extra negative signs ("--" or "-+")
            If den < 0 Then
                ' Moving the sign to the numerator keeps the denominator positive, which the num
                ' >= den test below relies on.
                num = -num
                den = -den
            End If

            ' GCD returns 1 rather than 0 when one operand is zero, so these two divisions never
            ' divide by zero. A zero denominator can still fail in the mixed-number step below.
            Dim commonDivisor As Int32 = GCD(num, den) ' Find the GCD of the numerator and the denominator
            num = num \ commonDivisor ' Normalize the Numerator
            den = den \ commonDivisor ' Normalize the Denominator

            If (asMixedNumber = True) Then
                ' Only non-negative numerators are split out, so a negative improper fraction
                ' stays improper. Example: 1 14/4 reduces to 7/2, then becomes cardinal 1 + 3 = 4
                ' with numerator 1, giving 4 1/2.
                If (num >= den) Then
                    cardNum = cardNum + num \ den ' Find the Cardinal Number
                    num = num Mod den ' Find the remainder
                End If
            End If

            Me._numerator = num
            Me._denominator = den
            Me._cardinalNumber = cardNum

        End If

    End Sub

    ''' <summary>
    ''' Normalizes the fraction by reducing the numerator and denominator 
    ''' to lowest terms.
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub ToLowestTerms()

        ' This is the same reduction as Normalize(False); keep the two in step. Example: 6/-8
        ' becomes -3/4.
        Dim num As Int32 = Me._numerator
        Dim den As Int32 = Me._denominator
        Dim cardNum As Int32 = Me._cardinalNumber

        If (num = 0) Then

            Me._numerator = 0
            Me._denominator = 0
            Me._cardinalNumber = cardNum

        Else

            ' so that the demonimator will have no extra negative signs ("--" or "-+")
            If (den < 0) Then
                num = -num
                den = -den
            End If

            Dim commonDivisor As Int32 = GCD(num, den) ' Find the GCD of the numerator and the denominator
            num = num \ commonDivisor ' Normalize the Numerator
            den = den \ commonDivisor ' Normalize the Denominator

            Me._numerator = num
            Me._denominator = den
            Me._cardinalNumber = cardNum

        End If

    End Sub

    ''' <summary>
    ''' Folds a positive cardinal number into the numerator: 2 1/3 becomes 7/3. A zero or negative
    ''' cardinal number is left as it is, and the denominator is never reduced.
    ''' </summary>
    Public Sub ToImproperFraction()

        Dim num As Int32 = Me._numerator
        Dim den As Int32 = Me._denominator
        Dim cardNum As Int32 = Me._cardinalNumber

        If (cardNum > 0) Then

            If (num > 0) Then
                num = (cardNum * den) + num
                cardNum = 0
            Else
                ' With a zero or negative numerator, the numerator is replaced by the scaled whole
                ' number alone: 3 with denominator 4 becomes 12/4. A zero denominator is read as 1.
                If (den = 0) Then den = 1
                num = cardNum * den
                cardNum = 0
            End If

        End If

        Me._numerator = num
        Me._denominator = den
        Me._cardinalNumber = cardNum

    End Sub

    Public Sub ToMixedNumber()

        Dim num As Int32 = Me._numerator
        Dim den As Int32 = Me._denominator
        Dim cardNum As Int32 = Me._cardinalNumber

        ' The zero-numerator guard skips the split for 0/0. A positive numerator over a zero
        ' denominator throws DivideByZeroException here. Example: 11/4 becomes 2 3/4, and any
        ' existing cardinal number is added to.
        If (num >= den) AndAlso (num <> 0) Then
            cardNum = cardNum + num \ den ' Find the Cardinal Number
            num = num Mod den ' Find the remainder
        End If

        Me._numerator = num
        Me._denominator = den
        Me._cardinalNumber = cardNum

    End Sub

    ''' <summary>
    ''' Only the numerator is cleared and the denominator is kept. A zero numerator is enough for
    ''' ToString to print the cardinal number alone.
    ''' </summary>
    Public Sub ToStandAloneWholeNumber()

        ' Truncate the numerator
        Me._numerator = 0

    End Sub

    ''' <summary>
    ''' Decrements the numerator of the fraction for each divisor that it
    ''' shares with the denominator, in five passes.
    ''' The denominator remains unchanged. 
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub NormalizeNumerator()

        ' Make five passes over the possible common divisors
        If (_numerator > 1) Then

            ' Each inner loop fixes its start value when it begins, so changes to _numerator
            ' inside it do not move the bounds. Example: 6/8 drops to 5 at n = 2 in the first
            ' pass, and no later pass finds a shared divisor, leaving 5/8. Numerators of 1 or less
            ' are untouched.
            For i As Integer = 0 To 4

                For n As Integer = _numerator To 2 Step -1

                    If ((_numerator Mod n = 0) AndAlso (_denominator Mod n = 0)) Then

                        ' Decrement the numerator
                        _numerator -= 1

                    End If

                Next

            Next

        End If

    End Sub

#End Region

#Region " Helper methods "

    ''' <summary>
    ''' Euclid's algorithm on absolute values. GCD(12, 18) swaps to 18, 12; then 18 mod 12 = 6; it
    ''' swaps to 12, 6; and 12 mod 6 = 0 returns 6. When either operand is 0 the result is 1, not
    ''' the other operand, so callers can always divide by it. Math.Abs throws OverflowException for
    ''' Int32.MinValue.
    ''' </summary>
    Private Shared Function GCD(ByVal den1 As Int32, ByVal den2 As Int32) As Int32

        ' Reduce negative sign "--" or "-+" 
        den1 = Math.Abs(den1)
        den2 = Math.Abs(den2)

        Dim intTemp As Int32

        ' Find the Greatest Common Divisor
        Do
            'swap den1 and den2 if den1 is less than den2
            If (den1 < den2) Then
                intTemp = den1
                den1 = den2
                den2 = intTemp
            End If

            'exit function if den2 is 0, otherwise use mod
            If (den2 = 0) Then
                Return 1
            Else
                den1 = den1 Mod den2
            End If

            'exit loop if den1 = 0, otherwise loop again
        Loop Until (den1 = 0)

        ' Return the GCD
        Return den2

    End Function

    ''' <summary>
    ''' The cardinal number is folded into the numerator. The result always has cardinal 0 and the
    ''' same denominator, with a zero denominator read as 1.
    ''' </summary>
    Private Shared Function MixedNumberToImproperFraction(ByVal frac As Fraction) _
        As Fraction

        Dim improperFraction As Fraction
        Dim num As Int32
        Dim den As Int32 = frac.Denominator

        If (den = 0) Then den = 1

        If (frac.CardinalNumber <> 0) Then
            num = (frac.CardinalNumber * den) + frac.Numerator
        Else
            num = frac.Numerator
        End If

        improperFraction = New Fraction(num, den, 0)

        Return improperFraction

    End Function

#End Region

#Region " Accessors "

    ''' <summary>
    ''' Returns the specified fraction as a concatenated, well-formed, NUMERIC 
    ''' string.
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks>The string can be returned in any of the following formats: 
    ''' "a/b" or "c #/#", depending on the form of the fraction.</remarks>
    Public Overrides Function ToString() As String


        ' The numerator and denominator are always printed with invariant digits, and the cardinal
        ' number goes through the culture-aware helper. A zero numerator or a denominator of 0
        ' prints the cardinal number alone, and a denominator of 1 prints the cardinal number plus
        ' the numerator. The possible forms are "3", "3/4" and "2 3/4".
        Try

            If (Me._numerator = 0) Then
                Return String.Format(CultureInfo.InvariantCulture, "{0}", _
                Utilities.NumberToCurrentCultureFormat(Me._cardinalNumber) _
                )
            ElseIf ((Me._denominator = 0) Or (Me._denominator = 1)) Then
                Return String.Format(CultureInfo.InvariantCulture, "{0}", _
                Utilities.NumberToCurrentCultureFormat(Me._cardinalNumber + If(Me._denominator = 1, Me._numerator, 0)) _
                )
            Else
                If (Me._cardinalNumber = 0) Then
                    Return String.Format(CultureInfo.InvariantCulture, _
                        "{0}/{1}", _
                        Me._numerator, _
                        Me._denominator)
                Else
                    Return String.Format(CultureInfo.InvariantCulture, _
                        "{0} {1}/{2}", _
                        Utilities.NumberToCurrentCultureFormat(Me._cardinalNumber), _
                        Me._numerator, _
                        Me._denominator)
                End If
            End If

        Catch fx As FormatException

            ' Formatting failures are reported through Exceptions.Handle and yield an empty string
            ' instead of propagating.
            Exceptions.Handle(fx)

            Return String.Empty

        Catch en As ArgumentNullException

            Exceptions.Handle(en)

            Return String.Empty

        End Try

    End Function

    ''' <summary>
    ''' Returns the current fraction as a decimal or 0 (zero), if an error occurs.
    ''' </summary>
    ''' <returns>Decimal</returns>
    ''' <remarks>Returns a Decimal if the operation is successful or Decimal.Zero
    ''' if the an error occurs.</remarks>
    Public Function ToDecimal() As Decimal

        Try

            Dim value As Decimal

            If Me._denominator <> 0 Then

                ' The / operator on two Int32 values is Double division, and New Decimal(Double)
                ' keeps at most 15 significant digits, so 1/3 becomes 0.333333333333333.
                value = New Decimal(Me._numerator / Me._denominator)

                value = Decimal.Add(value, Me._cardinalNumber)

            Else

                ' NOTE: if the denominator is 0 then return the number of
                ' units as the value of the fraction.
                value = New Decimal(Me._cardinalNumber)

            End If

            Return value

        Catch dbz As DivideByZeroException

            Exceptions.Handle(dbz)

            Return Decimal.Zero

        Catch ax As ArithmeticException

            Exceptions.Handle(ax)

            Return Decimal.Zero

        End Try

    End Function

#End Region

#Region " Operators" '(+ - * / = <> < > <= >=)

    Public Shared Operator +(ByVal fraction1 As Fraction, ByVal fraction2 As Fraction) As Fraction
        If fraction1 Is Nothing Then Throw New ArgumentNullException("fraction1")
        If fraction2 Is Nothing Then Throw New ArgumentNullException("fraction2")

        ' An operand with a zero numerator or zero denominator contributes only its cardinal
        ' number, so 2 plus 1/3 gives 2 1/3 without ever using a 0 denominator.
        If ((fraction1._numerator = 0) Or (fraction1._denominator = 0)) Then
            Return New Fraction(fraction2._numerator, fraction2._denominator, _
                fraction1._cardinalNumber + fraction2._cardinalNumber)
        ElseIf ((fraction2._numerator = 0) Or (fraction2._denominator = 0)) Then
            Return New Fraction(fraction1._numerator, fraction1._denominator, _
                fraction1._cardinalNumber + fraction2._cardinalNumber)
        Else
            If (fraction1.Denominator = fraction2.Denominator) Then
                Return New Fraction( _
                    fraction1._numerator + fraction2._numerator, _
                    fraction1._denominator, fraction1._cardinalNumber + _
                    fraction2._cardinalNumber)
            Else
                ' Different denominators are cross-multiplied over their product, and nothing is
                ' reduced: 1 1/2 + 2/3 gives 1 7/6. Call Normalize(True) to get 2 1/6.
                Return New Fraction( _
                    (fraction1._numerator * fraction2._denominator) + _
                    (fraction2._numerator * fraction1._denominator), _
                    fraction1._denominator * fraction2._denominator, _
                    fraction1._cardinalNumber + fraction2._cardinalNumber)
            End If
        End If
    End Operator

    ''' <summary>
    ''' Same logic as operator +; keep both in step.
    ''' </summary>
    Public Shared Function Add(ByVal fraction1 As Fraction, _
     ByVal fraction2 As Fraction) As Fraction

        If fraction1 Is Nothing Then Throw New ArgumentNullException("fraction1")
        If fraction2 Is Nothing Then Throw New ArgumentNullException("fraction2")

        If ((fraction1._numerator = 0) Or (fraction1._denominator = 0)) Then
            Return New Fraction(fraction2._numerator, fraction2._denominator, _
                fraction1._cardinalNumber + fraction2._cardinalNumber)
        ElseIf ((fraction2._numerator = 0) Or (fraction2._denominator = 0)) Then
            Return New Fraction(fraction1._numerator, fraction1._denominator, _
                fraction1._cardinalNumber + fraction2._cardinalNumber)
        Else
            If (fraction1.Denominator = fraction2.Denominator) Then
                Return New Fraction( _
                    fraction1._numerator + fraction2._numerator, _
                    fraction1._denominator, fraction1._cardinalNumber + _
                    fraction2._cardinalNumber)
            Else
                Return New Fraction( _
                    (fraction1._numerator * fraction2._denominator) + _
                    (fraction2._numerator * fraction1._denominator), _
                    fraction1._denominator * fraction2._denominator, _
                    fraction1._cardinalNumber + fraction2._cardinalNumber)
            End If
        End If

    End Function

    Public Shared Operator -(ByVal fraction1 As Fraction, ByVal fraction2 As Fraction) As Fraction
        If fraction1 Is Nothing Then Throw New ArgumentNullException("fraction1")
        If fraction2 Is Nothing Then Throw New ArgumentNullException("fraction2")

        ' Both operands are made improper first, so the result always has cardinal 0 and may have
        ' a negative numerator: 1 1/2 - 2/3 becomes 9/6 - 4/6 = 5/6.
        Dim newImproperFraction1 As Fraction = MixedNumberToImproperFraction(fraction1)
        Dim newImproperFraction2 As Fraction = MixedNumberToImproperFraction(fraction2)

        Dim LCD As Int32

        If newImproperFraction1.Denominator <> newImproperFraction2.Denominator Then
            ' The product of the denominators is used, not the least common denominator.
            LCD = newImproperFraction1.Denominator * newImproperFraction2.Denominator
        Else
            LCD = newImproperFraction1.Denominator
        End If

        Dim intTempNumerator1 As Int32 = (LCD \ newImproperFraction1.Denominator) * newImproperFraction1.Numerator
        Dim intTempNumerator2 As Int32 = (LCD \ newImproperFraction2.Denominator) * newImproperFraction2.Numerator

        Return New Fraction((intTempNumerator1 - intTempNumerator2), LCD, 0)
    End Operator

    ''' <summary>
    ''' Same logic as operator -; keep both in step.
    ''' </summary>
    Public Shared Function Subtract(ByVal fraction1 As Fraction, _
     ByVal fraction2 As Fraction) As Fraction

        If fraction1 Is Nothing Then Throw New ArgumentNullException("fraction1")
        If fraction2 Is Nothing Then Throw New ArgumentNullException("fraction2")

        Dim newImproperFraction1 As Fraction = MixedNumberToImproperFraction(fraction1)
        Dim newImproperFraction2 As Fraction = MixedNumberToImproperFraction(fraction2)

        Dim LCD As Int32

        If newImproperFraction1.Denominator <> newImproperFraction2.Denominator Then
            LCD = newImproperFraction1.Denominator * newImproperFraction2.Denominator
        Else
            LCD = newImproperFraction1.Denominator
        End If

        Dim intTempNumerator1 As Int32 = (LCD \ newImproperFraction1.Denominator) * newImproperFraction1.Numerator
        Dim intTempNumerator2 As Int32 = (LCD \ newImproperFraction2.Denominator) * newImproperFraction2.Numerator

        Return New Fraction((intTempNumerator1 - intTempNumerator2), LCD, 0)

    End Function

    Public Shared Operator *(ByVal fraction1 As Fraction, ByVal fraction2 As Fraction) As Fraction
        If fraction1 Is Nothing Then Throw New ArgumentNullException("fraction1")
        If fraction2 Is Nothing Then Throw New ArgumentNullException("fraction2")

        Dim denominator1 As Int32 = fraction1._denominator
        ' A zero denominator is read as 1, so a whole number c becomes c/1 before multiplying.
        If denominator1 = 0 Then denominator1 = 1

        Dim denominator2 As Int32 = fraction2._denominator
        If denominator2 = 0 Then denominator2 = 1

        Dim intTempImproperFraction1 As Int32 = (fraction1._cardinalNumber * denominator1) + fraction1._numerator
        Dim intTempImproperFraction2 As Int32 = (fraction2._cardinalNumber * denominator2) + fraction2._numerator

        ' Both operands are made improper, and the result has cardinal 0 and is not reduced: 1 1/2
        ' × 2/3 = 3/2 × 2/3 = 6/6.
        Return New Fraction(intTempImproperFraction1 * intTempImproperFraction2, denominator1 * denominator2, 0)
    End Operator

    ''' <summary>
    ''' Same logic as operator *; keep both in step.
    ''' </summary>
    Public Shared Function Multiply(ByVal fraction1 As Fraction, _
     ByVal fraction2 As Fraction) As Fraction

        If fraction1 Is Nothing Then Throw New ArgumentNullException("fraction1")
        If fraction2 Is Nothing Then Throw New ArgumentNullException("fraction2")

        Dim denominator1 As Int32 = fraction1._denominator
        If denominator1 = 0 Then denominator1 = 1

        Dim denominator2 As Int32 = fraction2._denominator
        If denominator2 = 0 Then denominator2 = 1

        Dim intTempImproperFraction1 As Int32 = (fraction1._cardinalNumber * denominator1) _
            + fraction1._numerator
        Dim intTempImproperFraction2 As Int32 = (fraction2._cardinalNumber * denominator2) _
            + fraction2._numerator

        Return New Fraction( _
            intTempImproperFraction1 * intTempImproperFraction2, _
            denominator1 * denominator2, 0)

    End Function

    Public Shared Operator /(ByVal fraction1 As Fraction, ByVal fraction2 As Fraction) As Fraction
        If fraction1 Is Nothing Then Throw New ArgumentNullException("fraction1")
        If fraction2 Is Nothing Then Throw New ArgumentNullException("fraction2")

        Dim denominator1 As Int32 = fraction1._denominator
        If denominator1 = 0 Then denominator1 = 1

        Dim denominator2 As Int32 = fraction2._denominator
        If denominator2 = 0 Then denominator2 = 1

        Dim intTempImproperFraction1 As Int32 = (fraction1._cardinalNumber * denominator1) + fraction1._numerator
        Dim intTempImproperFraction2 As Int32 = (fraction2._cardinalNumber * denominator2) + fraction2._numerator

        ' Multiplies by the reciprocal: 1 1/2 ÷ 2/3 = (3 × 3)/(2 × 2) = 9/4. A divisor whose value
        ' is zero gives a zero denominator here instead of an exception.
        Return New Fraction(intTempImproperFraction1 * denominator2, denominator1 * intTempImproperFraction2, 0)
    End Operator

    ''' <summary>
    ''' Same logic as operator /; keep both in step.
    ''' </summary>
    Public Shared Function Divide(ByVal fraction1 As Fraction, _
     ByVal fraction2 As Fraction) As Fraction

        If fraction1 Is Nothing Then Throw New ArgumentNullException("fraction1")
        If fraction2 Is Nothing Then Throw New ArgumentNullException("fraction2")

        Dim denominator1 As Int32 = fraction1._denominator
        If denominator1 = 0 Then denominator1 = 1

        Dim denominator2 As Int32 = fraction2._denominator
        If denominator2 = 0 Then denominator2 = 1

        Dim intTempImproperFraction1 As Int32 = (fraction1._cardinalNumber _
            * denominator1) + fraction1._numerator
        Dim intTempImproperFraction2 As Int32 = (fraction2._cardinalNumber _
            * denominator2) + fraction2._numerator

        Return New Fraction(intTempImproperFraction1 * denominator2, _
            denominator1 * intTempImproperFraction2, 0)

    End Function

    Public Shared Operator =(ByVal fraction1 As Fraction, _
     ByVal fraction2 As Fraction) As Boolean
        ' Compares the stored fields, not the values. 1/2 and 2/4, or 1 1/2 and 3/2, are unequal
        ' here, while Compare returns 0 for both pairs. There is no Nothing check, so a Nothing
        ' operand raises NullReferenceException.
        If (fraction1._cardinalNumber = fraction2._cardinalNumber) And (fraction1._numerator = fraction2._numerator) And (fraction1._denominator = fraction2._denominator) Then
            Return True
        Else
            Return False
        End If
    End Operator

    ''' <summary>
    ''' Compares field by field like operator =, but throws ArgumentNullException for Nothing.
    ''' </summary>
    Public Shared Function Equals(ByVal fraction1 As Fraction, _
     ByVal fraction2 As Fraction) As Boolean

        If fraction1 Is Nothing Then Throw New ArgumentNullException("fraction1")
        If fraction2 Is Nothing Then Throw New ArgumentNullException("fraction2")

        If (fraction1._cardinalNumber = fraction2._cardinalNumber) _
          And (fraction1._numerator = fraction2._numerator) _
          And (fraction1._denominator = fraction2._denominator) Then
            Return True
        Else
            Return False
        End If

    End Function

    Public Shared Operator >(ByVal fraction1 As Fraction, ByVal fraction2 As Fraction) As Boolean
        If fraction1 Is Nothing Then Throw New ArgumentNullException("fraction1")
        If fraction2 Is Nothing Then Throw New ArgumentNullException("fraction2")

        Dim fractionCopy1 As New Fraction(fraction1._numerator, fraction1._denominator, fraction1._cardinalNumber)
        Dim fractionCopy2 As New Fraction(fraction2._numerator, fraction2._denominator, fraction2._cardinalNumber)

        ' Working on normalized mixed-number copies leaves the operands unchanged and lets the
        ' cardinal numbers be compared first. A positive numerator over a zero denominator throws
        ' DivideByZeroException inside Normalize.
        fractionCopy1.Normalize(True)
        fractionCopy2.Normalize(True)

        Dim intGCD As Int32
        Dim intTempNumerator1 As Int32
        Dim intTempNumerator2 As Int32

        If fractionCopy1._cardinalNumber > fractionCopy2._cardinalNumber Then
            Return True
        ElseIf fractionCopy1._cardinalNumber < fractionCopy2._cardinalNumber Then
            Return False
        Else
            If fractionCopy1._denominator <> fractionCopy2._denominator Then
                ' Numerators are scaled to the product of the two denominators, so 1/2 against 2/3
                ' becomes 3/6 against 4/6.
                If fractionCopy1._denominator = 0 Then fractionCopy1._denominator = 1
                If fractionCopy2._denominator = 0 Then fractionCopy2._denominator = 1
                intGCD = fractionCopy1._denominator * fractionCopy2._denominator

                intTempNumerator1 = (intGCD \ fractionCopy1._denominator) * fractionCopy1._numerator
                intTempNumerator2 = (intGCD \ fractionCopy2._denominator) * fractionCopy2._numerator
            Else
                intTempNumerator1 = fractionCopy1._numerator
                intTempNumerator2 = fractionCopy2._numerator
            End If

            ' Falling through to End Operator returns False, the default Boolean value.
            If intTempNumerator1 > intTempNumerator2 Then Return True

        End If

    End Operator

    ''' <summary>
    ''' Orders by value and returns 1, 0 or -1. Equal values written differently return 0, unlike
    ''' with operator =.
    ''' </summary>
    Public Shared Function Compare(ByVal fraction1 As Fraction, _
     ByVal fraction2 As Fraction) As Int32

        If fraction1 Is Nothing Then Throw New ArgumentNullException("fraction1")
        If fraction2 Is Nothing Then Throw New ArgumentNullException("fraction2")

        Dim fractionCopy1 As New Fraction(fraction1._numerator, fraction1._denominator, fraction1._cardinalNumber)
        Dim fractionCopy2 As New Fraction(fraction2._numerator, fraction2._denominator, fraction2._cardinalNumber)

        fractionCopy1.Normalize(True)
        fractionCopy2.Normalize(True)

        Dim intGCD As Int32
        Dim intTempNumerator1 As Int32
        Dim intTempNumerator2 As Int32

        If fractionCopy1._cardinalNumber > fractionCopy2._cardinalNumber Then
            Return 1
        ElseIf fractionCopy1._cardinalNumber < fractionCopy2._cardinalNumber Then
            Return -1
        Else
            If fractionCopy1._denominator <> fractionCopy2._denominator Then
                If fractionCopy1._denominator = 0 Then fractionCopy1._denominator = 1
                If fractionCopy2._denominator = 0 Then fractionCopy2._denominator = 1
                intGCD = fractionCopy1._denominator * fractionCopy2._denominator

                intTempNumerator1 = (intGCD \ fractionCopy1._denominator) * fractionCopy1._numerator
                intTempNumerator2 = (intGCD \ fractionCopy2._denominator) * fractionCopy2._numerator
            Else
                intTempNumerator1 = fractionCopy1._numerator
                intTempNumerator2 = fractionCopy2._numerator
            End If

            If intTempNumerator1 > intTempNumerator2 Then
                Return 1
            ElseIf intTempNumerator1 = intTempNumerator2 Then
                Return 0
            Else
                Return -1
            End If
        End If

    End Function

    ''' <summary>
    ''' Mirror of operator &gt;. Falling through to End Operator returns False.
    ''' </summary>
    Public Shared Operator <(ByVal fraction1 As Fraction, ByVal fraction2 As Fraction) As Boolean
        If fraction1 Is Nothing Then Throw New ArgumentNullException("fraction1")
        If fraction2 Is Nothing Then Throw New ArgumentNullException("fraction2")

        Dim fractionCopy1 As New Fraction(fraction1._numerator, fraction1._denominator, fraction1._cardinalNumber)
        Dim fractionCopy2 As New Fraction(fraction2._numerator, fraction2._denominator, fraction2._cardinalNumber)

        fractionCopy1.Normalize(True)
        fractionCopy2.Normalize(True)

        Dim intGCD As Int32
        Dim intTempNumerator1 As Int32
        Dim intTempNumerator2 As Int32

        If fractionCopy1._cardinalNumber < fractionCopy2._cardinalNumber Then
            Return True
        ElseIf fractionCopy1._cardinalNumber > fractionCopy2._cardinalNumber Then
            Return False
        Else
            If fractionCopy1._denominator <> fractionCopy2._denominator Then
                If fractionCopy1._denominator = 0 Then fractionCopy1._denominator = 1
                If fractionCopy2._denominator = 0 Then fractionCopy2._denominator = 1
                intGCD = fractionCopy1._denominator * fractionCopy2._denominator

                intTempNumerator1 = (intGCD \ fractionCopy1._denominator) * fractionCopy1._numerator
                intTempNumerator2 = (intGCD \ fractionCopy2._denominator) * fractionCopy2._numerator
            Else
                intTempNumerator1 = fractionCopy1._numerator
                intTempNumerator2 = fractionCopy2._numerator
            End If

            If intTempNumerator1 < intTempNumerator2 Then
                Return True
            End If
        End If
    End Operator

    Public Shared Operator <=(ByVal fraction1 As Fraction, ByVal fraction2 As Fraction) As Boolean
        If fraction1 Is Nothing Then Throw New ArgumentNullException("fraction1")
        If fraction2 Is Nothing Then Throw New ArgumentNullException("fraction2")

        ' Equality here is by value through Compare, and < also compares by value.
        If (Compare(fraction1, fraction2) = 0) Or (fraction1 < fraction2) Then
            Return True
        Else
            Return False
        End If
    End Operator

    Public Shared Operator >=(ByVal fraction1 As Fraction, ByVal fraction2 As Fraction) As Boolean
        If fraction1 Is Nothing Then Throw New ArgumentNullException("fraction1")
        If fraction2 Is Nothing Then Throw New ArgumentNullException("fraction2")

        ' Equality here is by value through Compare, and > also compares by value.
        If (Compare(fraction1, fraction2) = 0) Or (fraction1 > fraction2) Then
            Return True
        Else
            Return False
        End If
    End Operator

    ''' <summary>
    ''' The field-wise negation of operator =. It also has no Nothing check.
    ''' </summary>
    Public Shared Operator <>(ByVal fraction1 As Fraction, _
     ByVal fraction2 As Fraction) As Boolean

        If (fraction1._cardinalNumber <> fraction2._cardinalNumber) _
          Or (fraction1._numerator <> fraction2._numerator) _
          Or (fraction1._denominator <> fraction2._denominator) Then
            Return True
        Else
            Return False
        End If

    End Operator

#End Region

#End Region

#Region " ICloneable "

    Public Function Clone() As Object Implements System.ICloneable.Clone
        ' All fields are Int32 or Boolean, so the memberwise copy shares nothing with the
        ' original.
        Return CType(Me.MemberwiseClone(), Fraction)
    End Function

#End Region

#Region " IXmlWritable (WriteXml) and IXmlReadable (ReadXml) "

    Public Function WriteXml(ByVal writer As XmlTextWriter) As XmlTextWriter

        ' A Nothing writer writes nothing and returns Nothing. Otherwise the same writer is
        ' returned for chaining.
        If (writer Is Nothing) Then

            Return Nothing

        Else

            With writer

                .WriteStartElement("fraction")

                ' ReadXml reads attributes by position, so wholeNumber, numerator and denominator
                ' must stay the first three, in this order. CStr writes the flags as "True" or
                ' "False". AllowCardinalNumberZero is not written.
                .WriteAttributeString("wholeNumber", Me.CardinalNumber.ToString( _
                    CultureInfo.InvariantCulture))
                .WriteAttributeString("numerator", Me.Numerator.ToString( _
                    CultureInfo.InvariantCulture))
                .WriteAttributeString("denominator", Me.Denominator.ToString( _
                    CultureInfo.InvariantCulture))
                .WriteAttributeString("hiddenDenominator", CStr(Me.HiddenDenominator))
                .WriteAttributeString("hiddenNumerator", CStr(Me.HiddenNumerator))

                .WriteEndElement()

            End With

        End If

        Return writer

    End Function

    ''' <summary>
    ''' iterator.Current must be the parent of the fraction element, and only its first child
    ''' element is read. The hidden flags are read back when present; otherwise they keep their
    ''' current values.
    ''' </summary>
    Public Sub ReadXml(ByVal iterator As XPathNodeIterator)

        If (iterator IsNot Nothing) Then

            ' Select the child elements
            Dim i As XPathNodeIterator = iterator.Current.SelectChildren( _
                XPathNodeType.Element)

            ' Traverse the nodes
            i.MoveNext()

            ' Set the current value of the property or field from the value stored
            ' in the node attribute
            i.Current.MoveToFirstAttribute()
            ' Attributes are taken by position, not by name, matching the order in which WriteXml
            ' writes them.
            Me.CardinalNumber = Utilities.IntegerStringToInvariantInteger(i.Current.Value)

            i.Current.MoveToNextAttribute()
            Me.Numerator = Utilities.IntegerStringToInvariantInteger(i.Current.Value)

            i.Current.MoveToNextAttribute()
            Me.Denominator = Utilities.IntegerStringToInvariantInteger(i.Current.Value)

            If (i.Current.MoveToNextAttribute()) Then
                Me.HiddenDenominator = CBool(i.Current.Value)
                If (i.Current.MoveToNextAttribute()) Then
                    Me.HiddenNumerator = CBool(i.Current.Value)
                End If
            End If

        End If

    End Sub

#End Region

End Class
End Namespace
