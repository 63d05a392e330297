' Splits a formatted number string into a collection of Digit objects, one per character, and
' labels each numeric character with its place value. NumberToDigits reads the string right to
' left so that place counting can start at the smallest decimal place. It then stores the digits
' left to right, replacing any earlier contents. Clear and Clone act on the same Digits
' collection.
Imports ZallaLor.MathResourceStudio5.MyCollections

Namespace MyMath
Public Class DigitizedNumber
    Implements ICloneable

    Public Sub New()
    End Sub

    Private _digits As New TCollection(Of Digit)
    Public ReadOnly Property Digits() As TCollection(Of Digit)
        Get
            Return Me._digits
        End Get
    End Property

    ''' <summary>
    ''' Returns decimalPlaces unchanged; the useful result is the refilled Digits collection. An
    ''' empty string leaves Digits empty.
    ''' </summary>
    Public Function NumberToDigits(ByVal formattedValue As String, ByVal decimalPlaces As Integer) As Integer

        ' we use decimal places to truncate, use maximum decimal place values
        Dim digitDisplayIndex As Integer
        Dim digit As Digit

        Dim tempDigits As New TCollection(Of Digit)

        digitDisplayIndex = -1
        Dim stringValue As String = String.Empty
        Dim place As Integer
        ' Sets the place of the rightmost digit. Place 5 is ones, so with 2 decimal places the
        ' last digit starts at 3 (hundredths). With more than 5 decimal places, place starts below
        ' 0 and those digits get no label until place reaches 0.
        place = 5 - decimalPlaces

        ' clear digits
        Me.Digits.Clear()

        ' go through each character and process it
        ' we start at the last
        ' last index is .Length - 1
        Dim i As Integer
        ' Worked trace for "1,234.56" with 2 decimal places: "6" is Hundredth (2) and "5" is Tenth
        ' (1). The separator is skipped without advancing place. Then "4" is One (-1), "3" is Ten
        ' (-2), "2" is Hundred (-3), and "1" is Thousand (-4) after the comma.
        For i = formattedValue.Length - 1 To 0 Step -1
            digit = New Digit()
            stringValue = formattedValue.Substring(i, 1)
            digit.StringValue = stringValue

            ' only do this if it is numeric and not a comma or period
            If IsNumeric(stringValue) Then

                digit.NumericValue = True

                ' Places above 14 match no case, so such digits keep a Nothing PlaceValue and a
                ' RoundingDecimals of 0.
                Select Case place
                    Case 0
                        digit.PlaceValue = "Hundred Thousandth (0.00001)"
                        digit.RoundingDecimals = 5
                    Case 1
                        digit.PlaceValue = "Ten Thousandth (0.0001)"
                        digit.RoundingDecimals = 4
                    Case 2
                        digit.PlaceValue = "Thousandth (0.001)"
                        digit.RoundingDecimals = 3
                    Case 3
                        digit.PlaceValue = "Hundredth (0.01)"
                        digit.RoundingDecimals = 2
                    Case 4
                        digit.PlaceValue = "Tenth (0.1)"
                        digit.RoundingDecimals = 1
                    Case 5
                        digit.PlaceValue = "One (1)"
                        digit.RoundingDecimals = -1
                    Case 6
                        digit.PlaceValue = "Ten (10)"
                        digit.RoundingDecimals = -2
                    Case 7
                        digit.PlaceValue = "Hundred (100)"
                        digit.RoundingDecimals = -3
                    Case 8
                        digit.PlaceValue = "Thousand (1000)"
                        digit.RoundingDecimals = -4
                    Case 9
                        digit.PlaceValue = "Ten Thousand (10000)"
                        digit.RoundingDecimals = -5
                    Case 10
                        digit.PlaceValue = "Hundred Thousand (100000)"
                        digit.RoundingDecimals = -6
                    Case 11
                        digit.PlaceValue = "Million (1000000)"
                        digit.RoundingDecimals = -7
                    Case 12
                        digit.PlaceValue = "Ten Million (10000000)"
                        digit.RoundingDecimals = -8
                    Case 13
                        digit.PlaceValue = "Hundred Million (100000000)"
                        digit.RoundingDecimals = -9
                    Case 14
                        digit.PlaceValue = "Billion (1000000000)"
                        digit.RoundingDecimals = -10
                End Select

                place += 1

            End If

            tempDigits.Add(digit)
            digitDisplayIndex += 1

        Next i

        ' add to our collection in reverse order
        For i = tempDigits.Count - 1 To 0 Step -1
            Me.Digits.Add(CType(tempDigits(i).Clone(), Digit))
        Next i

        Return decimalPlaces

    End Function

#Region "GENERAL METHODS"

    Public Sub Clear()
        Me.Digits.Clear()
    End Sub

#End Region

#Region "Cloneable Interface"
    ''' <summary>
    ''' After the memberwise copy, the clone gets its own collection from TCollection.Clone, so
    ''' adding or removing digits in one object does not affect the other.
    ''' </summary>
    Public Function Clone() As Object Implements System.ICloneable.Clone

        Dim newDigitizedNumber As DigitizedNumber
        newDigitizedNumber = CType(Me.MemberwiseClone(), DigitizedNumber)
        newDigitizedNumber._digits = CType(Me._digits.Clone(), TCollection(Of Digit))
        Return newDigitizedNumber

    End Function
#End Region

End Class
End Namespace
