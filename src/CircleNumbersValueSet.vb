' Holds a list of decimal numbers and a task choice, and picks the requested subset out of the
' list into SelectedNumbers. Numbers is filled by Copy or ReadXml, and both add to the list rather
' than replace it. CalculateSolution rebuilds SelectedNumbers from Numbers on each call. WriteXml
' and ReadXml round-trip Grouping, DecimalPlaces and the number list, but not Task or the selected
' results, so CalculateSolution must run again after loading.
Imports System.Xml
Imports System.Xml.XPath
Imports ZallaLor.MathResourceStudio5.MyCollections

Public Class CircleNumbersValueSet
    Implements ICloneable
    ''' <summary>
    ''' Source list in insertion order; IsEqual and the Odd and Even selections both depend on that
    ''' order.
    ''' </summary>
    Private _numbers As New TCollection(Of Decimal)
    ''' <summary>
    ''' Results of the last CalculateSolution call, cleared at the start of each call.
    ''' </summary>
    Private _selectedNumbers As New TCollection(Of Decimal)
    Private _decimalPlaces As Integer
    Private _grouping As CircleNumbersGroupingEnumeration
    Private _task As CircleNumbersEnumeration
    ''' <summary>
    ''' CalculateSolution resets this and BiggestNumber to -99999999 and never writes the computed
    ''' extremes here; those go only to SelectedNumbers.
    ''' </summary>
    Private _smallestNumber As Decimal
    Private _biggestNumber As Decimal

    Public ReadOnly Property Numbers() As TCollection(Of Decimal)
        Get
            Return _numbers
        End Get
    End Property

    Public ReadOnly Property SelectedNumbers() As TCollection(Of Decimal)
        Get
            Return _selectedNumbers
        End Get
    End Property

    Public Property DecimalPlaces() As Integer
        Get
            Return _decimalPlaces
        End Get
        Set(ByVal value As Integer)
            _decimalPlaces = value
        End Set
    End Property

    Public Property Grouping() As CircleNumbersGroupingEnumeration
        Get
            Return _grouping
        End Get
        Set(ByVal value As CircleNumbersGroupingEnumeration)
            _grouping = value
        End Set
    End Property

    Public Property Task() As CircleNumbersEnumeration
        Get
            Return _task
        End Get
        Set(ByVal value As CircleNumbersEnumeration)
            _task = value
        End Set
    End Property

    Public Property SmallestNumber() As Decimal
        Get
            Return _smallestNumber
        End Get
        Set(ByVal value As Decimal)
            _smallestNumber = value
        End Set
    End Property

    Public Property BiggestNumber() As Decimal
        Get
            Return _biggestNumber
        End Get
        Set(ByVal value As Decimal)
            _biggestNumber = value
        End Set
    End Property

    ''' <summary>
    ''' Each Task case scans Numbers once per extreme it needs. For Numbers {4, -2, 7}, Smallest
    ''' yields {-2}, Biggest yields {7} and SmallestBiggest yields {-2, 7}, always smallest first. A
    ''' Task value that no case matches leaves SelectedNumbers empty.
    ''' </summary>
    Public Sub CalculateSolution()
        Dim smallest As Decimal
        Dim biggest As Decimal
        Dim currentValue As Decimal
        SelectedNumbers.Clear()
        SmallestNumber = -99999999D
        BiggestNumber = -99999999D
        Select Case Task
            Case CircleNumbersEnumeration.Smallest
                ' Starting point for the scan; if Numbers is empty, this starting value is what
                ' gets added.
                smallest = 9999999D
                For counter As Integer = 0 To Numbers.Count - 1
                    currentValue = Numbers(counter)
                    If currentValue <= smallest Then smallest = currentValue
                Next
                SelectedNumbers.Add(smallest)
            Case CircleNumbersEnumeration.Biggest
                biggest = -9999999D
                For counter As Integer = 0 To Numbers.Count - 1
                    currentValue = Numbers(counter)
                    If currentValue >= biggest Then biggest = currentValue
                Next
                SelectedNumbers.Add(biggest)
            Case CircleNumbersEnumeration.SmallestBiggest
                smallest = 9999999D
                '   Determine the smallest value in the list.
                For counter As Integer = 0 To Numbers.Count - 1
                    currentValue = Numbers(counter)
                    If currentValue <= smallest Then smallest = currentValue
                Next
                SelectedNumbers.Add(smallest)

                biggest = -9999999D
                '   Determine the biggest value in the list.
                For counter As Integer = 0 To Numbers.Count - 1
                    currentValue = Numbers(counter)
                    If currentValue >= biggest Then biggest = currentValue
                Next
                SelectedNumbers.Add(biggest)
            Case CircleNumbersEnumeration.Odd
                For counter As Integer = 0 To Numbers.Count - 1
                    ' Odd and Even keep the order and any repeats of Numbers, so {3, 3, 4} gives
                    ' {3, 3} for Odd.
                    If MyMath.Utilities.IsEven(Numbers(counter)) = False Then
                        SelectedNumbers.Add(Numbers(counter))
                    End If
                Next
            Case CircleNumbersEnumeration.Even
                For counter As Integer = 0 To Numbers.Count - 1
                    If MyMath.Utilities.IsEven(Numbers(counter)) Then
                        SelectedNumbers.Add(Numbers(counter))
                    End If
                Next
        End Select
    End Sub

    ''' <summary>
    ''' Appends every element of the passed collection to Numbers without clearing it first, so
    ''' calling this twice doubles the list.
    ''' </summary>
    Public Sub Copy(ByVal target As TCollection(Of Decimal))
        Dim number As Decimal
        For counter As Integer = 0 To target.Count - 1
            number = target(counter)
            Numbers.Add(number)
        Next
    End Sub

    ''' <summary>
    ''' The comparison is order-sensitive: {1, 2} and {2, 1} have equal counts but fail at the first
    ''' element.
    ''' </summary>
    Public Function IsEqual(ByVal target As TCollection(Of Decimal)) As Boolean
        If target.Count <> Numbers.Count Then Return False
        For counter As Integer = 0 To target.Count - 1
            If Numbers(counter) <> target(counter) Then Return False
        Next
        Return True
    End Function

    ''' <summary>
    ''' Grouping is written as its integer value and numbers in invariant culture, so 1.5 is always
    ''' "1.5" whatever the user's locale. A Nothing writer is returned untouched.
    ''' </summary>
    Public Function WriteXml(ByVal writer As XmlTextWriter) As XmlTextWriter
        If writer IsNot Nothing Then
            writer.WriteStartElement("valueSet")
            writer.WriteAttributeString("grouping", CInt(Grouping))
            writer.WriteAttributeString("decimalPlaces", DecimalPlaces.ToString(System.Globalization.CultureInfo.InvariantCulture))
            For counter As Integer = 0 To Numbers.Count - 1
                writer.WriteStartElement("number")
                writer.WriteAttributeString("value", Numbers(counter).ToString(Globalization.CultureInfo.InvariantCulture))
                writer.WriteEndElement()
            Next
            writer.WriteEndElement()
        End If
        Return writer
    End Function

    ''' <summary>
    ''' Reads by position, not by name. The iterator's current node must carry grouping and then
    ''' decimalPlaces as its first two attributes, the order WriteXml emits them in. Every node
    ''' reached by MoveNext must have the number value as its first attribute.
    ''' </summary>
    Public Sub ReadXml(ByVal iterator As XPathNodeIterator)
        If iterator Is Nothing Then Return
        iterator.Current.MoveToFirstAttribute()
        Grouping = CType(iterator.Current.Value, CircleNumbersGroupingEnumeration)
        iterator.Current.MoveToNextAttribute()
        DecimalPlaces = MyMath.Utilities.IntegerStringToInvariantInteger(iterator.Current.Value)
        iterator.Current.MoveToParent()
        Dim number As Decimal
        Do While iterator.MoveNext
            iterator.Current.MoveToFirstAttribute()
            number = MyMath.Utilities.DecimalStringToInvariantDecimal(iterator.Current.Value)
            ' Values are appended to whatever Numbers already holds.
            Numbers.Add(number)
            iterator.Current.MoveToParent()
        Loop
    End Sub

    Public Function Clone() As Object Implements ICloneable.Clone
        Dim valueSet As CircleNumbersValueSet
        ' MemberwiseClone copies field references, so the clone shares the same Numbers and
        ' SelectedNumbers collections with the original; adding to one list shows in both.
        valueSet = CType(MemberwiseClone(), CircleNumbersValueSet)
        Return valueSet
    End Function

End Class
