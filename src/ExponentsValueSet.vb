''' <summary>
''' Holds a base and an exponent as Integers and derives the power as three display strings: a whole
''' number, or a fraction of 1 over a denominator, with "0" marking an unused part.
''' CalculateSolution has to be called after Base or Exponent changes, because their setters don't
''' touch the strings; it chooses a case from the exponent's sign and uses PowerDigits to write
''' large powers in full digits. Only the base and exponent go to and from XML, as two attributes in
''' that order, so the strings must be recalculated after ReadXml. Clone makes a field-by-field
''' copy.
''' </summary>
Public Class ExponentsValueSet
    Implements ICloneable

    Private _base As Integer
    Private _exponent As Integer
    ''' <summary>
    ''' These stay empty until CalculateSolution fills them with digit text.
    ''' </summary>
    Private _numerator As String = String.Empty
    Private _denominator As String = String.Empty
    Private _wholeNumber As String = String.Empty

    '----------------------------------------------------------------------------
    '   Base
    '----------------------------------------------------------------------------
    Public Property [Base]() As Integer
        Get
            Return _base
        End Get
        Set(ByVal value As Integer)
            _base = value
        End Set
    End Property

    '----------------------------------------------------------------------------
    '   Exponent
    '----------------------------------------------------------------------------
    Public Property Exponent() As Integer
        Get
            Return _exponent
        End Get
        Set(ByVal value As Integer)
            _exponent = value
        End Set
    End Property

    '----------------------------------------------------------------------------
    '   Numerator
    '----------------------------------------------------------------------------
    Public Property Numerator() As String
        Get
            Return _numerator
        End Get
        Set(ByVal value As String)
            _numerator = value
        End Set
    End Property

    '----------------------------------------------------------------------------
    '   Denominator
    '----------------------------------------------------------------------------
    Public Property Denominator() As String
        Get
            Return _denominator
        End Get
        Set(ByVal value As String)
            _denominator = value
        End Set
    End Property

    '----------------------------------------------------------------------------
    '   WholeNumber
    '----------------------------------------------------------------------------
    Public Property WholeNumber() As String
        Get
            Return _wholeNumber
        End Get
        Set(ByVal value As String)
            _wholeNumber = value
        End Set
    End Property

    '----------------------------------------------------------------------------
    '   CalculateSolution
    '----------------------------------------------------------------------------
    Public Sub CalculateSolution()
        ' Any base to the power zero gives 1, including base 0. Implicit conversion stores "1",
        ' and "0" in both fraction parts.
        If Me.Exponent = 0 Then
            Me.WholeNumber = 1
            Me.Numerator = 0
            Me.Denominator = 0
        Else
            Dim answer As Double
            ' A negative exponent is written as 1 over the base raised to the exponent's absolute
            ' value, so 2^-3 gives numerator "1" and denominator "8".
            If (Me.Exponent < 0) Then
                If (Me.Base < 0) Then
                    answer = (-1 * (Math.Pow(Math.Abs(Me.Base), Math.Abs(Me.Exponent))))
                Else
                    answer = (Math.Pow(Me.Base, Math.Abs(Me.Exponent)))
                End If

                ' The denominator is written out in full digits, with no group separators,
                ' unlike the whole number.
                Me.Denominator = PowerDigits(answer)
                ' A denominator of "1", as with base 1, collapses to the whole number 1 with no
                ' fraction.
                If Me.Denominator = CStr(1) Then
                    Me.WholeNumber = 1
                    Me.Denominator = 0
                    Me.Numerator = 0
                Else
                    ' Otherwise the answer is the fraction 1 over the denominator, with whole
                    ' number 0.
                    Me.WholeNumber = 0
                    Me.Numerator = 1
                End If
            Else
                If (Me.Base < 0) Then
                    answer = (-1 * Math.Pow(Math.Abs(Me.Base), Me.Exponent))
                Else
                    answer = (Math.Pow(Me.Base, Me.Exponent))
                End If

                ' A positive exponent gives a whole number only. The round trip through CDec lets
                ' "n0" add group separators, so 2^10 shows as "1,024" under en-US, and a power
                ' beyond Decimal's range makes CDec throw.
                Me.WholeNumber = CDec(PowerDigits(answer)).ToString("n0", Globalization.CultureInfo.CurrentCulture)
                Me.Denominator = 0
                Me.Numerator = 0
            End If
        End If
    End Sub

    '----------------------------------------------------------------------------
    '   PowerDigits
    '----------------------------------------------------------------------------
    Private Function PowerDigits(ByVal answer As Double) As String
        ' At this size and above, a Double can't hold every integer exactly. Between the two
        ' bounds the power is rebuilt by repeated Decimal multiplication, so 10^16 comes from 16
        ' multiplications by 10.
        If Math.Abs(answer) >= 1.0E+15 AndAlso Math.Abs(answer) < 1.0E+28 Then
            Dim exact As Decimal = 1D
            For i As Integer = 1 To Math.Abs(Me.Exponent)
                exact *= Math.Abs(CDec(Me.Base))
            Next
            ' The loop uses the absolute base, so Math.Sign restores the sign of the Double
            ' result; invariant culture gives plain digits without separators.
            Return (Math.Sign(answer) * exact).ToString(Globalization.CultureInfo.InvariantCulture)
        ElseIf Math.Abs(answer) >= 1.0E+28 Then
            ' Past Decimal's safe range, the Double is written in fixed-point with no decimals
            ' rather than exponent notation.
            Return answer.ToString("F0", Globalization.CultureInfo.InvariantCulture)
        End If
        ' Below 1e15 the power is a whole number, so CStr gives plain digits, such as "1024" for
        ' 2^10.
        Return CStr(answer)
    End Function

    '----------------------------------------------------------------------------
    '   WriteXml
    '----------------------------------------------------------------------------
    Public Function WriteXml(ByVal writer As System.Xml.XmlTextWriter) As System.Xml.XmlTextWriter
        ' A null writer is returned unchanged and nothing is written.
        If Not writer Is Nothing Then
            writer.WriteStartElement("valueSet")
            ' Invariant culture keeps the saved digits the same on every locale.
            writer.WriteAttributeString("base", Me.Base.ToString(Globalization.CultureInfo.InvariantCulture))
            writer.WriteAttributeString("exponent", Me.Exponent.ToString(Globalization.CultureInfo.InvariantCulture))
            writer.WriteEndElement()
        End If
        Return writer
    End Function

    '----------------------------------------------------------------------------
    '   ReadXml
    '----------------------------------------------------------------------------
    Public Sub ReadXml(ByVal iterator As System.Xml.XPath.XPathNodeIterator)
        If Not iterator Is Nothing Then
            ' Attributes are read by position, not by name, so base must come before exponent, as
            ' WriteXml writes them. The solution strings are not updated here.
            iterator.Current.MoveToFirstAttribute()
            Me.Base = MyMath.Utilities.IntegerStringToInvariantInteger(iterator.Current.Value)
            iterator.Current.MoveToNextAttribute()
            Me.Exponent = MyMath.Utilities.IntegerStringToInvariantInteger(iterator.Current.Value)
        End If
    End Sub

    '----------------------------------------------------------------------------
    '   Clone
    '----------------------------------------------------------------------------
    Public Function Clone() As Object Implements System.ICloneable.Clone
        ' Every field is a value type or an immutable string, so this shallow copy is fully
        ' independent of the original.
        Dim ValueSet As ExponentsValueSet = Me.MemberwiseClone
        Return ValueSet
    End Function

End Class
