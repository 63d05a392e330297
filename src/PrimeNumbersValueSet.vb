' Holds the number for a prime-factor exercise and a display string of its prime factors, ending
' with whether the number is prime. It also writes the number to XML and reads it back. Setting
' NumericValue does not update Solution, so CalculateSolution must be called after any change.
' ReadXml restores only the number and leaves Solution unchanged.
Imports ZallaLor.MathResourceStudio5.MyMath
Imports System.Text
Imports System.Globalization
Imports System.Xml
Imports System.Xml.XPath

Public Class PrimeNumbersValueSet
    Implements ICloneable

#Region "  Instance Variables  "

    Private _numericValue As Integer
    Private _solution As String

#End Region

#Region "  Properties  "

    Public Property NumericValue() As Integer
        Get
            Return _numericValue
        End Get
        Set(ByVal Value As Integer)
            _numericValue = Value
        End Set
    End Property

    Public Property Solution() As String
        Get
            Return _solution
        End Get
        Set(ByVal Value As String)
            _solution = Value
        End Set
    End Property

#End Region

#Region "  Methods  "

    ''' <summary>
    ''' Joins the factors with the multiplication symbol, leaving it off after the last one. Factors
    ''' 2, 2 and 3 give "2", symbol, "2", symbol, "3", then " (No)", because IsNumberPrime is False.
    ''' </summary>
    Public Sub CalculateSolution()
        Dim factors(0) As Long
        Dim solutionStringBuilder As New StringBuilder

        factors = MyMath.Utilities.PrimeFactors(NumericValue)

        For index As Integer = 0 To factors.Length - 1
            If index = factors.Length - 1 Then
                solutionStringBuilder.Append(factors(index).ToString("n0", CultureInfo.CurrentCulture))
            Else
                solutionStringBuilder.Append(factors(index).ToString("n0", CultureInfo.CurrentCulture) _
                    & My.Resources.SymbolMultiplication)
            End If
        Next

        Dim primeString As String = String.Empty
        If MyMath.Utilities.IsNumberPrime(NumericValue) Then
            primeString = "Yes"
        Else
            primeString = "No"
        End If
        ' "Yes" and "No" are literal text here, unlike the symbol, which comes from resources.
        solutionStringBuilder.Append(" (" & primeString & ")")

        Me.Solution = solutionStringBuilder.ToString
    End Sub

#End Region

#Region "  XML Read / Write  "

    Public Function WriteXml(ByVal writer As System.Xml.XmlTextWriter) As System.Xml.XmlTextWriter
        If writer IsNot Nothing Then
            writer.WriteStartElement("valueSet")
            ' Invariant culture writes the number without group separators, whatever the current
            ' culture.
            writer.WriteAttributeString("numericValue", NumericValue.ToString(CultureInfo.InvariantCulture))
            writer.WriteEndElement()
        End If

        Return writer
    End Function

    Public Sub ReadXml(ByVal iterator As XPathNodeIterator)
        If iterator IsNot Nothing Then
            ' Reads only the first attribute of the current node, so it relies on numericValue
            ' being that attribute, which matches WriteXml writing only that one.
            iterator.Current.MoveToFirstAttribute()
            Me.NumericValue = MyMath.Utilities.IntegerStringToInvariantInteger(iterator.Current.Value)
        End If
    End Sub

#End Region

#Region "  IClonable.Clone  "

    Public Function Clone() As Object Implements System.ICloneable.Clone
        ' The fields are an Integer and an immutable String, so a memberwise copy shares nothing
        ' that can be changed.
        Dim newValueSet As PrimeNumbersValueSet = MemberwiseClone()
        Return newValueSet
    End Function

#End Region

End Class
