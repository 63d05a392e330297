Imports System.Globalization
Imports System.Xml
Imports System.Xml.XPath
Imports ZallaLor.MathResourceStudio5.MyMath

''' <summary>
''' One place value exercise: a number, the digit chosen from it and that digit's place value,
''' which is the answer. It is shared by reference between the set's ValueSets and its exercise.
''' </summary>
Public Class PlaceValueValueSet
    Implements ICloneable

#Region " Properties "

    Private _decimalValue As Decimal
    ''' <summary>
    ''' The number. Its scale (the decimals it was made or typed with, zeros included) sets the
    ''' decimal places shown.
    ''' </summary>
    Public Property DecimalValue() As Decimal
        Get
            Return _decimalValue
        End Get
        Set(ByVal value As Decimal)
            _decimalValue = value
        End Set
    End Property

    ''' <summary>
    ''' The decimals the number keeps: 45.60 gives 2.
    ''' </summary>
    Public ReadOnly Property DecimalPlaces() As Integer
        Get
            Return (Decimal.GetBits(DecimalValue)(3) >> 16) And &HFF
        End Get
    End Property

    Public ReadOnly Property FormattedValue() As String
        Get
            Return Utilities.FormatNumber(DecimalValue, DecimalPlaces, True)
        End Get
    End Property

    Private _digitizedNumber As New DigitizedNumber
    Public ReadOnly Property DigitizedNumber() As DigitizedNumber
        Get
            Return _digitizedNumber
        End Get
    End Property

    Private _selectedDigitIndex As Integer = -1
    ''' <summary>
    ''' Index in DigitizedNumber.Digits of the underlined digit, counting separators too.
    ''' </summary>
    Public Property SelectedDigitIndex() As Integer
        Get
            Return _selectedDigitIndex
        End Get
        Set(ByVal value As Integer)
            _selectedDigitIndex = value
        End Set
    End Property

    Private _placeValue As String = String.Empty
    ''' <summary>
    ''' The answer: the place of the selected digit, such as "Hundred (100)".
    ''' </summary>
    Public Property PlaceValue() As String
        Get
            Return _placeValue
        End Get
        Set(ByVal value As String)
            _placeValue = value
        End Set
    End Property

#End Region

#Region " Methods "

    ''' <summary>
    ''' Rebuilds DigitizedNumber from the formatted number.
    ''' </summary>
    Public Sub ValueToDigits()
        DigitizedNumber.NumberToDigits(FormattedValue, DecimalPlaces)
    End Sub

    ''' <summary>
    ''' Picks one digit at random among those with a named place. ValueToDigits must run first.
    ''' </summary>
    Public Sub DetermineSelectedDigitIndex()
        Dim candidates As New List(Of Integer)
        For i As Integer = 0 To DigitizedNumber.Digits.Count - 1
            If IsPlaceDigit(i) Then candidates.Add(i)
        Next
        If candidates.Count = 0 Then
            SelectedDigitIndex = -1
        Else
            SelectedDigitIndex = candidates(Utilities.GetRandomInteger(0, candidates.Count))
        End If
    End Sub

    ''' <summary>
    ''' Marks the selected digit and takes its place as the answer. An index that no longer fits
    ''' the digits, after an edit for example, is chosen again.
    ''' </summary>
    Public Sub SetPlaceValue()
        If Not IsPlaceDigit(SelectedDigitIndex) Then DetermineSelectedDigitIndex()

        For i As Integer = 0 To DigitizedNumber.Digits.Count - 1
            DigitizedNumber.Digits(i).Selected = (i = SelectedDigitIndex)
        Next

        If SelectedDigitIndex >= 0 Then
            PlaceValue = DigitizedNumber.Digits(SelectedDigitIndex).PlaceValue
        Else
            PlaceValue = String.Empty
        End If
    End Sub

    Private Function IsPlaceDigit(ByVal index As Integer) As Boolean
        If index < 0 OrElse index >= DigitizedNumber.Digits.Count Then Return False
        Dim digit As Digit = DigitizedNumber.Digits(index)
        Return digit.NumericValue AndAlso Not String.IsNullOrEmpty(digit.PlaceValue)
    End Function

#End Region

#Region " Xml "

    Public Function WriteXml(ByVal writer As XmlTextWriter) As XmlTextWriter
        If writer IsNot Nothing Then
            writer.WriteStartElement("valueSet")
            writer.WriteAttributeString("decimalValue", DecimalValue.ToString(CultureInfo.InvariantCulture))
            writer.WriteAttributeString("selectedDigitIndex", SelectedDigitIndex.ToString(CultureInfo.InvariantCulture))
            writer.WriteEndElement()
        End If
        Return writer
    End Function

    ''' <summary>
    ''' The iterator lists the children of a valueSet element; its Current is that element, whose
    ''' attributes are read by name. The invariant text keeps trailing zeros, so the decimal
    ''' places survive.
    ''' </summary>
    Public Sub ReadXml(ByVal iterator As XPathNodeIterator)
        If iterator Is Nothing Then Exit Sub

        Dim text As String = iterator.Current.GetAttribute("decimalValue", String.Empty)
        If text <> String.Empty Then DecimalValue = Utilities.DecimalStringToInvariantDecimal(text)
        text = iterator.Current.GetAttribute("selectedDigitIndex", String.Empty)
        If text <> String.Empty Then SelectedDigitIndex = Utilities.IntegerStringToInvariantInteger(text)
    End Sub

#End Region

    Public Function Clone() As Object Implements ICloneable.Clone
        Dim copy As PlaceValueValueSet = CType(MemberwiseClone(), PlaceValueValueSet)
        copy._digitizedNumber = CType(_digitizedNumber.Clone(), DigitizedNumber)
        Return copy
    End Function

End Class
