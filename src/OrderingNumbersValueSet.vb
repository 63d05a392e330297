' Keeps a list of decimal numbers with an order, a grouping and a decimal-place setting, and
' produces a sorted copy of the list. Copy or ReadXml fills Numbers. CalculateSolution sorts
' Numbers into OrderedNumbers and leaves Numbers unchanged. WriteXml and ReadXml carry the
' settings and Numbers, but not OrderedNumbers, to and from a valueSet element, so OrderedNumbers
' is only valid after CalculateSolution has run.
Imports System.Xml.XPath
Imports System.Xml
Imports System.Globalization
Imports ZallaLor.MathResourceStudio5.MyCollections
Imports ZallaLor.MathResourceStudio5.MyMath
Imports ZallaLor.MathResourceStudio5.Enumerations

Public Class OrderingNumbersValueSet : Implements ICloneable

    Private _numbers As TCollection(Of Decimal)
    Public ReadOnly Property Numbers() As TCollection(Of Decimal)
        Get
            Return _numbers
        End Get
    End Property

    ''' <summary>
    ''' Rebuilt from scratch by each CalculateSolution call and never written to XML, so it must be
    ''' recalculated after ReadXml.
    ''' </summary>
    Private [_orderedNumbers] As TCollection(Of Decimal)
    Public ReadOnly Property OrderedNumbers() As TCollection(Of Decimal)
        Get
            Return [_orderedNumbers]
        End Get
    End Property

    Private [_order] As OrderingNumbersOrderEnumeration
    Public Property Order() As OrderingNumbersOrderEnumeration
        Get
            Return [_order]
        End Get
        Set(ByVal value As OrderingNumbersOrderEnumeration)
            [_order] = value
        End Set
    End Property

    ''' <summary>
    ''' Stored and serialized only; the sort in CalculateSolution does not read it.
    ''' </summary>
    Private _decimalPlaces As Integer
    Public Property DecimalPlaces() As Integer
        Get
            Return _decimalPlaces
        End Get
        Set(ByVal value As Integer)
            _decimalPlaces = value
        End Set
    End Property

    Private [_grouping] As OrderingNumbersGroupingEnumeration
    Public Property Grouping() As OrderingNumbersGroupingEnumeration
        Get
            Return [_grouping]
        End Get
        Set(ByVal value As OrderingNumbersGroupingEnumeration)
            [_grouping] = value
        End Set
    End Property

#Region "Constructors"

    Public Sub New()
        MyBase.New()
        _numbers = New TCollection(Of Decimal)
        _orderedNumbers = New TCollection(Of Decimal)
    End Sub

#End Region 'Constructors

    ''' <summary>
    ''' Selection sort: each pass finds the extreme value left in a working copy, appends it and
    ''' removes one matching entry. Duplicates survive: Numbers {3, 1, 3} with GreatestToLeast gives
    ''' 3, 3, 1. If Order matches neither case, OrderedNumbers stays empty.
    ''' </summary>
    Public Sub CalculateSolution()
        Dim smallest As Decimal
        Dim largest As Decimal
        Dim number As Decimal
        ' The passes below consume this working copy, so Numbers keeps its original order.
        Dim unordered As New TCollection(Of Decimal)
        For i As Integer = 0 To Numbers.Count - 1
            number = Numbers(i)
            unordered.Add(number)
        Next 'i
        OrderedNumbers.Clear()


        Select Case Order
            Case OrderingNumbersOrderEnumeration.GreatestToLeast
                For i As Integer = 0 To Numbers.Count - 1
                    ' Any remaining value can replace this seed; if every remaining value equals
                    ' Decimal.MinValue, the seed already equals them.
                    largest = Decimal.MinValue
                    For j As Integer = 0 To unordered.Count - 1
                        number = unordered(j)
                        If number > largest Then
                            largest = number
                        End If
                    Next 'j
                    OrderedNumbers.Add(largest)
                    ' Exit For stops after the first match, so an equal value stays behind for a
                    ' later pass.
                    For k As Integer = 0 To unordered.Count - 1
                        number = unordered(k)
                        If number = largest Then
                            unordered.Remove(largest)
                            Exit For
                        End If
                    Next 'k
                Next 'i
            Case OrderingNumbersOrderEnumeration.LeastToGreatest
                For i As Integer = 0 To Numbers.Count - 1
                    smallest = Decimal.MaxValue
                    For j As Integer = 0 To unordered.Count - 1
                        number = unordered(j)
                        If number <= smallest Then
                            smallest = number
                        End If
                    Next 'j
                    OrderedNumbers.Add(smallest)
                    For k As Integer = 0 To unordered.Count - 1
                        number = unordered(k)
                        If number = smallest Then
                            unordered.Remove(smallest)
                            Exit For
                        End If
                    Next 'k
                Next 'i
        End Select
    End Sub

    ''' <summary>
    ''' Appends without clearing Numbers first, so two calls accumulate both lists.
    ''' </summary>
    Public Sub Copy(ByVal target As TCollection(Of Decimal))
        Dim number As Decimal
        For i As Integer = 0 To target.Count - 1 Step 1
            number = target(i)
            Numbers.Add(number)
        Next
    End Sub

    ''' <summary>
    ''' Compares Numbers position by position, so {1, 2} and {2, 1} count as unequal.
    ''' </summary>
    Public Function IsEqual(ByVal target As TCollection(Of Decimal)) As Boolean
        If target.Count <> Numbers.Count Then
            Return False
        Else
            For i As Integer = 0 To target.Count - 1
                If Numbers(i) <> target(i) Then Return False
            Next 'i
            Return True
        End If
    End Function

#Region "Read/Write XML"

    Public Function WriteXml(ByVal writer As XmlTextWriter) As XmlTextWriter
        If writer Is Nothing Then
        Else
            writer.WriteStartElement("valueSet")
            ' The enum values are converted implicitly to strings here, and ReadXml converts them
            ' back with CType.
            writer.WriteAttributeString("order", Order)
            writer.WriteAttributeString("grouping", Grouping)
            writer.WriteAttributeString("decimalPlaces", _
                 DecimalPlaces.ToString(CultureInfo.InvariantCulture))
            For i As Integer = 0 To Numbers.Count - 1 Step 1
                writer.WriteStartElement("number")
                writer.WriteAttributeString("value", Numbers(i).ToString(CultureInfo.InvariantCulture))
                writer.WriteEndElement()
            Next 'i
            writer.WriteEndElement()
        End If
        Return writer
    End Function

    ''' <summary>
    ''' Reads attributes by position, not by name, so they must come in the order WriteXml writes
    ''' them: order, grouping, decimalPlaces. The current node before MoveNext must be the valueSet
    ''' element, and each later node must be a number element whose first attribute holds the value.
    ''' Numbers is appended to, not cleared.
    ''' </summary>
    Public Sub ReadXml(ByVal iterator As XPathNodeIterator)
        Dim number As Decimal
        If Not iterator Is Nothing Then
            iterator.Current.MoveToFirstAttribute()
            Order = CType(iterator.Current.Value, OrderingNumbersOrderEnumeration)
            iterator.Current.MoveToNextAttribute()
            Grouping = CType(iterator.Current.Value, OrderingNumbersGroupingEnumeration)
            iterator.Current.MoveToNextAttribute()
            DecimalPlaces = Utilities.IntegerStringToInvariantInteger(iterator.Current.Value)
            iterator.Current.MoveToParent()
            While iterator.MoveNext()
                iterator.Current.MoveToFirstAttribute()
                number = Utilities.DecimalStringToInvariantDecimal(iterator.Current.Value)
                Numbers.Add(number)
                iterator.Current.MoveToParent()
            End While
        End If
    End Sub

#End Region 'Read/Write XML
#Region "ICloneable"

    ''' <summary>
    ''' MemberwiseClone copies field references, so the clone shares the Numbers and OrderedNumbers
    ''' collections with this instance.
    ''' </summary>
    Public Function Clone() As Object Implements System.ICloneable.Clone
        Return DirectCast(MyBase.MemberwiseClone(), OrderingNumbersValueSet)
    End Function

#End Region 'ICloneable
End Class
