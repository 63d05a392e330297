' Holds the inputs and result of one percent exercise, which are a percent, a number and their
' product, along with display options, and turns them into culture-formatted text and XML.
' CalculateSolution must run after Percent or Number changes, because Solution is stored rather
' than computed when read. WriteXml and ReadXml share one attribute order, and ReadXml depends on
' it.
Imports System.Xml.XPath

Public Class PercentAdvancedValueSet
    Implements ICloneable

    Private _number As Decimal
    Public Property Number() As Decimal
        Get
            Return _number
        End Get
        Set(ByVal value As Decimal)
            _number = value
        End Set
    End Property

    Private _percent As Decimal
    Public Property Percent() As Decimal
        Get
            Return _percent
        End Get
        Set(ByVal value As Decimal)
            _percent = value
        End Set
    End Property

    Private _solution As Decimal
    Public Property Solution() As Decimal
        Get
            Return _solution
        End Get
        Set(ByVal value As Decimal)
            _solution = value
        End Set
    End Property

    Private _currency As Boolean
    Public Property Currency() As Boolean
        Get
            Return _currency
        End Get
        Set(ByVal value As Boolean)
            _currency = value
        End Set
    End Property

    Private _hiddenValueStyle As Integer
    Public Property HiddenValueStyle() As Integer
        Get
            Return _hiddenValueStyle
        End Get
        Set(ByVal value As Integer)
            _hiddenValueStyle = value
        End Set
    End Property

    Private _hiddenValue As Integer
    ''' <summary>
    ''' Index of the value shown as the answer gap: 0 is the percent, 1 the number and 2 the
    ''' solution, as read by the exercise's Draw and AcquireFormattedSolution.
    ''' </summary>
    Public Property HiddenValue() As Integer
        Get
            Return _hiddenValue
        End Get
        Set(ByVal value As Integer)
            _hiddenValue = value
        End Set
    End Property

    Private _widestPercent As Integer
    Public Property WidestPercent() As Integer
        Get
            Return _widestPercent
        End Get
        Set(ByVal value As Integer)
            _widestPercent = value
        End Set
    End Property

    Private _widestNumber As Integer
    Public Property WidestNumber() As Integer
        Get
            Return _widestNumber
        End Get
        Set(ByVal value As Integer)
            _widestNumber = value
        End Set
    End Property

    Private _widestAnswer As Integer
    Public Property WidestAnswer() As Integer
        Get
            Return _widestAnswer
        End Get
        Set(ByVal value As Integer)
            _widestAnswer = value
        End Set
    End Property

    Public Sub CalculateSolution()

        ' The percent is scaled to a fraction through Double and turned back into Decimal before
        ' the multiply; for Percent 15 and Number 80, 0.15 × 80 gives a Solution of 12.
        Dim decPercent As Decimal = CDec(CType(Percent, Double) * 0.01)
        Solution = decPercent * Number

    End Sub

    Public Function AcquireFormattedNumericValue() As String
        If Currency = True Then
            ' "C2" uses the current culture's currency symbol with two decimals; otherwise the
            ' custom pattern drops trailing zeros and keeps up to 29 fraction digits, so 12.50
            ' becomes 12.5.
            Return Number.ToString("C2", Globalization.CultureInfo.CurrentCulture)
        Else
            Return Number.ToString("0.#############################", Globalization.CultureInfo.CurrentCulture)
        End If
    End Function

    Public Function AcquireFormattedPercent() As String
        ' The percent sign is appended directly after the culture-formatted number, with no space.
        Dim percentPattern As String = MyMath.Utilities.NumberToCurrentCultureFormat(Percent) & "%"
        Return percentPattern
    End Function

    Public Function AcquireFormattedSolution() As String
        If Currency = True Then
            Return Solution.ToString("C2", Globalization.CultureInfo.CurrentCulture)
        Else
            Return Solution.ToString("0.#############################", Globalization.CultureInfo.CurrentCulture)
        End If
    End Function

    Public Function WriteXml(ByVal writer As Xml.XmlTextWriter) As Xml.XmlTextWriter

        If writer IsNot Nothing Then

            writer.WriteStartElement("valueSet")

            ' Decimals and the hidden index are written with the invariant culture so that a file
            ' saved under one culture reads back under another, while Currency goes through CStr.
            writer.WriteAttributeString("number", Number.ToString(Globalization.CultureInfo.InvariantCulture))
            writer.WriteAttributeString("percent", Percent.ToString(Globalization.CultureInfo.InvariantCulture))
            writer.WriteAttributeString("solution", Solution.ToString(Globalization.CultureInfo.InvariantCulture))
            writer.WriteAttributeString("currency", CStr(Currency))

            writer.WriteAttributeString("hiddenValue", HiddenValue.ToString(Globalization.CultureInfo.InvariantCulture))
            writer.WriteEndElement()

        End If

        Return writer

    End Function

    Public Sub ReadXml(ByVal iterator As XPathNodeIterator)

        If iterator IsNot Nothing Then
            ' Attributes are read by position rather than by name, so they must appear in the
            ' order WriteXml writes them: number, percent, solution, currency, hiddenValue.
            iterator.Current.MoveToFirstAttribute()
            Number = MyMath.Utilities.DecimalStringToInvariantDecimal(iterator.Current.Value)
            iterator.Current.MoveToNextAttribute()
            Percent = MyMath.Utilities.DecimalStringToInvariantDecimal(iterator.Current.Value)
            iterator.Current.MoveToNextAttribute()
            Solution = MyMath.Utilities.DecimalStringToInvariantDecimal(iterator.Current.Value)
            iterator.Current.MoveToNextAttribute()
            ' CBool accepts the "True" or "False" text that CStr wrote.
            Currency = CBool(iterator.Current.Value)
            iterator.Current.MoveToNextAttribute()
            HiddenValue = MyMath.Utilities.IntegerStringToInvariantInteger(iterator.Current.Value)
        End If

    End Sub

    Public Function Clone() As Object Implements System.ICloneable.Clone
        ' Every field is a value type, so the shallow copy is fully independent of the original.
        Return MemberwiseClone()
    End Function

End Class
