' Holds the numbers of one percent-of exercise (a whole-number percent and value, the stored
' solution, a currency flag, which value is hidden and how) and formats them with the current
' culture for display. Solution is stored, not computed on read, so CalculateSolution must run
' after Percent or NumericValue change. WriteXml and ReadXml persist five attributes in one fixed
' order, and ReadXml depends on that order. Clone yields an independent copy because every field
' is a value type.
Imports System.Globalization
Imports System.Xml
Imports System.Xml.XPath

Public Class PercentBasicValueSet
    Implements ICloneable

    Private _numericValue As Integer
    Private _percent As Integer
    Private _solution As Double
    Private _currency As Boolean
    Private _hiddenValueStyle As Integer
    ''' <summary>
    ''' Callers read 0, 1 and 2 as percent, numeric value and solution; other values hide nothing in
    ''' the exercise's drawing.
    ''' </summary>
    Private _hiddenValue As Integer
    Private _widestPercent As Integer
    Private _widestNumber As Integer
    Private _widestAnswer As Integer

#Region "        Constructor"
    Public Sub New()
        MyBase.New()
    End Sub
#End Region

    Public Property NumericValue() As Integer
        Get
            Return Me._numericValue
        End Get
        Set(ByVal value As Integer)
            Me._numericValue = value
        End Set
    End Property

    Public Property Percent() As Integer
        Get
            Return Me._percent
        End Get
        Set(ByVal value As Integer)
            Me._percent = value
        End Set
    End Property

    Public Property Solution() As Double
        Get
            Return Me._solution
        End Get
        Set(ByVal value As Double)
            Me._solution = value
        End Set
    End Property

    Public Property Currency() As Boolean
        Get
            Return Me._currency
        End Get
        Set(ByVal value As Boolean)
            Me._currency = value
        End Set
    End Property

    Public Property HiddenValueStyle() As Integer
        Get
            Return Me._hiddenValueStyle
        End Get
        Set(ByVal value As Integer)
            Me._hiddenValueStyle = value
        End Set
    End Property

    Public Property HiddenValue() As Integer
        Get
            Return Me._hiddenValue
        End Get
        Set(ByVal value As Integer)
            Me._hiddenValue = value
        End Set
    End Property

    Public Property WidestPercent() As Integer
        Get
            Return Me._widestPercent
        End Get
        Set(ByVal value As Integer)
            Me._widestPercent = value
        End Set
    End Property

    Public Property WidestNumber() As Integer
        Get
            Return Me._widestNumber
        End Get
        Set(ByVal value As Integer)
            Me._widestNumber = value
        End Set
    End Property

    Public Property WidestAnswer() As Integer
        Get
            Return Me._widestAnswer
        End Get
        Set(ByVal value As Integer)
            Me._widestAnswer = value
        End Set
    End Property

#Region "        Math"
    ''' <summary>
    ''' The percent is scaled to a fraction in Double arithmetic, e.g. 15% of 80 gives 0.15 * 80 =
    ''' 12; results can carry binary rounding because fractions like 0.15 are inexact.
    ''' </summary>
    Public Sub CalculateSolution()
        Dim newPercent As Double = CDbl(Me.Percent) * 0.01
        Dim result As Double = newPercent * Me.NumericValue
        Me.Solution = result
    End Sub

#End Region

#Region "        Formatted Data Getters"
    Public Function FormattedNumericValue() As String
        If Me.Currency Then
            ' "C2" uses the culture's currency symbol with two decimals, so an integer value
            ' always ends in .00, e.g. 80 → "$80.00" in en-US.
            Return Me.NumericValue.ToString("C2", CultureInfo.CurrentCulture)
        Else
            Return Me.NumericValue.ToString("n0", CultureInfo.CurrentCulture)
        End If
    End Function

    Public Function FormattedPercent() As String
        ' "n0" adds group separators and no decimals, e.g. 1500 → "1,500%" in en-US.
        Return Me.Percent.ToString("n0", CultureInfo.CurrentCulture) + "%"
    End Function

    Public Function FormattedSolution() As String
        If Me.Currency Then
            Return Me.Solution.ToString("C2", CultureInfo.CurrentCulture)
        Else
            ' The custom format drops trailing zeros and the decimal point for whole results (12 →
            ' "12", 2.5 → "2.5") and has no group separators, unlike the "n0" used for the value.
            Return Me.Solution.ToString("0.#############################", CultureInfo.CurrentCulture)
        End If
    End Function

#End Region

#Region "        Save, Load Functions"
    Public Function WriteXml(ByVal writer As XmlTextWriter) As XmlTextWriter
        If Not writer Is Nothing Then
            writer.WriteStartElement("valueSet")
            ' Invariant culture keeps the file readable on machines with other locale settings.
            writer.WriteAttributeString("numericValue", Me.NumericValue.ToString(CultureInfo.InvariantCulture))
            writer.WriteAttributeString("percent", Me.Percent.ToString(CultureInfo.InvariantCulture))
            writer.WriteAttributeString("solution", Me.Solution.ToString(CultureInfo.InvariantCulture))
            ' CStr writes "True" or "False", which CBool in ReadXml parses back.
            writer.WriteAttributeString("currency", CStr(Me.Currency))
            writer.WriteAttributeString("hiddenValue", Me.HiddenValue.ToString(CultureInfo.InvariantCulture))
            writer.WriteEndElement()
        End If

        Return writer
    End Function

    Public Sub ReadXml(ByVal iterator As XPathNodeIterator)
        If Not iterator Is Nothing Then

            ' Attributes are taken by position, not by name, so they must appear in the order
            ' WriteXml writes them; Solution is restored from the file rather than recalculated.
            iterator.Current.MoveToFirstAttribute()
            Me.NumericValue = MyMath.Utilities.IntegerStringToInvariantInteger(iterator.Current.Value)

            iterator.Current.MoveToNextAttribute()
            Me.Percent = MyMath.Utilities.IntegerStringToInvariantInteger(iterator.Current.Value)

            iterator.Current.MoveToNextAttribute()
            Me.Solution = CDbl(MyMath.Utilities.DecimalStringToInvariantDecimal(iterator.Current.Value))

            iterator.Current.MoveToNextAttribute()
            Me.Currency = CBool(iterator.Current.Value)

            iterator.Current.MoveToNextAttribute()
            Me.HiddenValue = MyMath.Utilities.IntegerStringToInvariantInteger(iterator.Current.Value)

        End If
    End Sub

#End Region

    Public Function Clone() As Object Implements System.ICloneable.Clone

        ' A shallow copy suffices here since all fields are value types.
        Return Me.MemberwiseClone()
    End Function

End Class
