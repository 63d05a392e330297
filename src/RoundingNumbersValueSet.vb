Imports System.Globalization
Imports System.Xml
Imports System.Xml.XPath
Imports ZallaLor.MathResourceStudio5.MyMath

''' <summary>
''' One number to round: the generated whole number, its decimal form, the place it is rounded
''' to and the rounded answer. It is shared by reference between the set's ValueSets and its
''' exercise.
''' </summary>
Public Class RoundingNumbersValueSet
    Implements ICloneable

#Region " Properties "

    Private _number As Long
    ''' <summary>
    ''' The generated whole number. DecimalValue is this number scaled by the decimal places.
    ''' </summary>
    Public Property Number() As Long
        Get
            Return _number
        End Get
        Set(ByVal value As Long)
            _number = value
        End Set
    End Property

    Private _decimalValue As Decimal
    Public Property DecimalValue() As Decimal
        Get
            Return _decimalValue
        End Get
        Set(ByVal value As Decimal)
            _decimalValue = value
        End Set
    End Property

    Private _decimalPlaces As Integer
    Public Property DecimalPlaces() As Integer
        Get
            Return _decimalPlaces
        End Get
        Set(ByVal value As Integer)
            _decimalPlaces = value
        End Set
    End Property

    Private _isCurrency As Boolean
    Public Property IsCurrency() As Boolean
        Get
            Return _isCurrency
        End Get
        Set(ByVal value As Boolean)
            _isCurrency = value
        End Set
    End Property

    ''' <summary>
    ''' The number as printed: currency with two decimals, or the current culture's number format
    ''' with DecimalPlaces decimals, zeros kept. DigitizedNumber is built from this text.
    ''' </summary>
    Public ReadOnly Property FormattedValue() As String
        Get
            If IsCurrency Then
                Return DecimalValue.ToString("C2", CultureInfo.CurrentCulture)
            Else
                Return Utilities.FormatNumber(DecimalValue, DecimalPlaces, True)
            End If
        End Get
    End Property

    Private _digitizedNumber As New DigitizedNumber
    Public ReadOnly Property DigitizedNumber() As DigitizedNumber
        Get
            Return _digitizedNumber
        End Get
    End Property

    Private _roundTo As String = String.Empty
    ''' <summary>
    ''' A place value text such as "Hundred (100)", the same text DigitizedNumber gives its digits.
    ''' </summary>
    Public Property RoundTo() As String
        Get
            Return _roundTo
        End Get
        Set(ByVal value As String)
            _roundTo = value
        End Set
    End Property

    Private _roundingMethod As String = "Common"
    ''' <summary>
    ''' "Common" rounds a midpoint away from zero. Any other text rounds it to the even neighbour.
    ''' </summary>
    Public Property RoundingMethod() As String
        Get
            Return _roundingMethod
        End Get
        Set(ByVal value As String)
            _roundingMethod = value
        End Set
    End Property

    Private _roundedValue As Decimal
    Public Property RoundedValue() As Decimal
        Get
            Return _roundedValue
        End Get
        Set(ByVal value As Decimal)
            _roundedValue = value
        End Set
    End Property

    Private _answer As String = String.Empty
    ''' <summary>
    ''' The rounded value as printed on the key. Set by RoundValue.
    ''' </summary>
    Public Property Answer() As String
        Get
            Return _answer
        End Get
        Set(ByVal value As String)
            _answer = value
        End Set
    End Property

#End Region

#Region " Methods "

    ''' <summary>
    ''' Picks one of the active round-to texts at random. Only places this number has are
    ''' candidates, so 45.67 is never rounded to the thousand. When none of them is present, any
    ''' active text may be picked. DigitizedNumber must be built first.
    ''' </summary>
    Public Sub SetRoundToPoint(ByVal activeValues As ArrayList)
        If activeValues Is Nothing OrElse activeValues.Count = 0 Then Exit Sub

        Dim present As New ArrayList
        For Each value As String In activeValues
            If FindDigitIndex(value) >= 0 Then present.Add(value)
        Next
        If present.Count = 0 Then present = activeValues

        SetRoundToPoint(CStr(present(Utilities.GetRandomInteger(0, present.Count))))
    End Sub

    ''' <summary>
    ''' Sets RoundTo and marks the digit in that place as the selected (underlined) digit. A place
    ''' the number does not have leaves no digit selected.
    ''' </summary>
    Public Sub SetRoundToPoint(ByVal roundTo As String)
        Me.RoundTo = roundTo
        Dim index As Integer = FindDigitIndex(roundTo)
        For i As Integer = 0 To DigitizedNumber.Digits.Count - 1
            DigitizedNumber.Digits(i).Selected = (i = index)
        Next
    End Sub

    ''' <summary>
    ''' Rounds DecimalValue to the unit named in RoundTo, the number in brackets ("Hundred (100)"
    ''' rounds to hundreds, "Tenth (0.1)" to tenths). 4,567 to the hundred gives 4,600; 45.65 to
    ''' the tenth gives 45.7 with common rounding and 45.6 with unbiased rounding. The answer keeps
    ''' the decimals of the unit: 4,600 and 45.7. Currency always shows two decimals.
    ''' </summary>
    Public Sub RoundValue()
        Dim unit As Decimal = GetRoundToUnit(RoundTo)
        Dim mode As MidpointRounding = MidpointRounding.ToEven
        If RoundingMethod = "Common" Then mode = MidpointRounding.AwayFromZero

        If unit <= 0D Then
            RoundedValue = DecimalValue
        Else
            RoundedValue = Math.Round(DecimalValue / unit, 0, mode) * unit
        End If

        If IsCurrency Then
            Answer = RoundedValue.ToString("C2", CultureInfo.CurrentCulture)
        Else
            Dim places As Integer = 0
            If unit > 0D AndAlso unit < 1D Then places = Utilities.GetNumberOfDecimalPlaces(unit)
            Answer = Utilities.FormatNumber(RoundedValue, places, True)
        End If
    End Sub

    ''' <summary>
    ''' The index in DigitizedNumber.Digits of the digit whose place text equals placeValue, or -1.
    ''' </summary>
    Private Function FindDigitIndex(ByVal placeValue As String) As Integer
        For i As Integer = 0 To DigitizedNumber.Digits.Count - 1
            If DigitizedNumber.Digits(i).NumericValue AndAlso DigitizedNumber.Digits(i).PlaceValue = placeValue Then
                Return i
            End If
        Next
        Return -1
    End Function

    ''' <summary>
    ''' The number between the brackets of a place text, read in the invariant culture: "Ten (10)"
    ''' gives 10. Text without one gives 0.
    ''' </summary>
    Private Shared Function GetRoundToUnit(ByVal roundTo As String) As Decimal
        If String.IsNullOrEmpty(roundTo) Then Return 0D
        Dim start As Integer = roundTo.IndexOf("("c)
        Dim finish As Integer = roundTo.IndexOf(")"c)
        If start < 0 OrElse finish <= start Then Return 0D
        Dim unit As Decimal
        If Decimal.TryParse(roundTo.Substring(start + 1, finish - start - 1), NumberStyles.Number, CultureInfo.InvariantCulture, unit) Then
            Return unit
        End If
        Return 0D
    End Function

#End Region

#Region " Xml "

    ''' <summary>
    ''' The digits, the rounded value and the rounding method are not written; the set rebuilds
    ''' them after opening.
    ''' </summary>
    Public Function WriteXml(ByVal writer As XmlTextWriter) As XmlTextWriter
        If writer IsNot Nothing Then
            writer.WriteStartElement("valueSet")
            writer.WriteAttributeString("number", Number.ToString(CultureInfo.InvariantCulture))
            writer.WriteAttributeString("decimalValue", DecimalValue.ToString(CultureInfo.InvariantCulture))
            writer.WriteAttributeString("decimalPlaces", DecimalPlaces.ToString(CultureInfo.InvariantCulture))
            writer.WriteAttributeString("isCurrency", CStr(IsCurrency))
            writer.WriteAttributeString("roundTo", RoundTo)
            writer.WriteEndElement()
        End If
        Return writer
    End Function

    ''' <summary>
    ''' The iterator lists the children of a valueSet element; its Current is that element, whose
    ''' attributes are read by name.
    ''' </summary>
    Public Sub ReadXml(ByVal iterator As XPathNodeIterator)
        If iterator Is Nothing Then Exit Sub

        Dim navigator As XPathNavigator = iterator.Current
        Dim text As String

        text = navigator.GetAttribute("number", String.Empty)
        If text <> String.Empty Then Number = Long.Parse(text, NumberStyles.Integer, CultureInfo.InvariantCulture)
        text = navigator.GetAttribute("decimalValue", String.Empty)
        If text <> String.Empty Then DecimalValue = Utilities.DecimalStringToInvariantDecimal(text)
        text = navigator.GetAttribute("decimalPlaces", String.Empty)
        If text <> String.Empty Then DecimalPlaces = Utilities.IntegerStringToInvariantInteger(text)
        text = navigator.GetAttribute("isCurrency", String.Empty)
        If text <> String.Empty Then IsCurrency = CBool(text)
        RoundTo = navigator.GetAttribute("roundTo", String.Empty)
    End Sub

#End Region

    Public Function Clone() As Object Implements ICloneable.Clone
        ' The digits are copied too, so selecting a digit in the copy leaves this one unchanged.
        Dim copy As RoundingNumbersValueSet = CType(MemberwiseClone(), RoundingNumbersValueSet)
        copy._digitizedNumber = CType(_digitizedNumber.Clone(), DigitizedNumber)
        Return copy
    End Function

End Class
