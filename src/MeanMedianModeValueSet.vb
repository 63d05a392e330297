' Holds a list of decimal numbers and the statistics chosen for them (mean, median, mode, range),
' stored as label/text pairs that a table layout displays. LoadValues copies the numbers, turns on
' the requested statistics and builds the pairs. All statistics are computed on the ordered list
' from the shared math helper. WriteXml and ReadXml store and restore the numbers and the finished
' pairs, not the Show flags. The pairs keep the fixed order mean, median, mode, range, so their
' position tells which statistic each is.
Imports System.Xml
Imports System.Xml.XPath
Imports System.Globalization

''' <summary>
''' Values and Elements are read-only references, but callers can still change their contents.
''' </summary>
Public Class MeanMedianModeValueSet
    Implements ICloneable

#Region " Constructors "
    Public Sub New()

    End Sub
#End Region

#Region " Interface "
    Private _values As New MyCollections.TCollection(Of Decimal)
    Public ReadOnly Property Values() As MyCollections.TCollection(Of Decimal)
        Get
            Return _values
        End Get
    End Property
    Private _elements As New MyCollections.TCollection(Of MeanMedianModeElement)
    Public ReadOnly Property Elements() As MyCollections.TCollection(Of MeanMedianModeElement)
        Get
            Return _elements
        End Get
    End Property

    Public Property ShowMean() As Boolean
    Public Property ShowMedian() As Boolean
    Public Property ShowMode() As Boolean
    Public Property ShowRange() As Boolean
#End Region


    ''' <summary>
    ''' The flags are only ever set to True here, so a statistic turned on by an earlier call stays
    ''' on. CreateElements appends to Elements, so the pairs from earlier calls are kept as well.
    ''' </summary>
    Public Sub LoadValues(ByVal myValues As MyCollections.TCollection(Of Decimal), ByVal operations As ArrayList)
        Values.Clear()
        Dim value As Decimal
        For i As Integer = 0 To myValues.Count - 1
            value = myValues(i)
            Values.Add(value)
        Next
        ' Each entry must convert to MeanMedianModeOperations; entries that match no case are
        ' ignored.
        For i As Integer = 0 To operations.Count - 1
            Select Case CType(operations(i), MeanMedianModeOperations)
                Case MeanMedianModeOperations.Mean
                    ShowMean = True
                Case MeanMedianModeOperations.Median
                    ShowMedian = True
                Case MeanMedianModeOperations.Mode
                    ShowMode = True
                Case MeanMedianModeOperations.Range
                    ShowRange = True
            End Select
        Next
        CreateElements()
    End Sub

    ''' <summary>
    ''' Adds one element for each flag that is set, in the fixed order mean, median, mode, range.
    ''' Mode is kept as text because it may list several values or read "none".
    ''' </summary>
    Private Sub CreateElements()
        Dim newElement As MeanMedianModeElement = Nothing
        ' The median, range and mode steps read this list by position, so their results depend on
        ' its order.
        Dim mySortedNumbers As MyCollections.TCollection(Of Decimal) = MyMath.Utilities.GetOrderedNumbers(Values, True)
        If ShowMean Then
            newElement = New MeanMedianModeElement
            newElement.Value = MyMath.Utilities.NumberToCurrentCultureFormat(FindTheMean(mySortedNumbers))
            newElement.Label = "Mean ="
            Elements.Add(newElement)
        End If
        If ShowMedian Then
            newElement = New MeanMedianModeElement
            newElement.Value = MyMath.Utilities.NumberToCurrentCultureFormat(FindTheMedian(mySortedNumbers))
            newElement.Label = "Median ="
            Elements.Add(newElement)
        End If
        If ShowMode Then
            newElement = New MeanMedianModeElement
            newElement.Value = FindTheMode(mySortedNumbers)
            newElement.Label = "Mode ="
            Elements.Add(newElement)
        End If
        If ShowRange Then
            newElement = New MeanMedianModeElement
            newElement.Value = MyMath.Utilities.NumberToCurrentCultureFormat(FindTheRange(mySortedNumbers))
            newElement.Label = "Range ="
            Elements.Add(newElement)
        End If
    End Sub

    Private Function FindTheMean(ByVal values As MyCollections.TCollection(Of Decimal)) As Decimal
        Dim myResult As Decimal
        Dim total As Decimal
        For i As Integer = 0 To values.Count - 1
            total = Decimal.Add(total, values(i))
        Next
        ' Rounded to 3 decimal places; for example, 1, 2, 4 gives 7/3 = 2.333. An empty list makes
        ' the division throw DivideByZeroException.
        myResult = Decimal.Round(Decimal.Divide(total, values.Count), 3)
        Return myResult
    End Function

    Private Function FindTheMedian(ByVal values As MyCollections.TCollection(Of Decimal)) As Decimal
        Dim myResult As Decimal
        Dim myIndex As Integer
        ' With 4 values the middle pair is at indexes 1 and 2 and is averaged; with 5 values index
        ' 2 is taken directly.
        If MyMath.Utilities.IsEven(values.Count) Then
            myIndex = values.Count \ 2 - 1
            myResult = Decimal.Divide(Decimal.Add(values(myIndex), values(myIndex + 1)), 2D)
        Else
            myIndex = values.Count \ 2
            myResult = values(myIndex)
        End If
        Return myResult
    End Function

    ''' <summary>
    ''' Last minus first, so with the values 2, 5, 9 the range is 7.
    ''' </summary>
    Private Function FindTheRange(ByVal values As MyCollections.TCollection(Of Decimal)) As Decimal
        Return Decimal.Subtract(values(values.Count - 1), values(0))
    End Function

    ''' <summary>
    ''' Returns every most-frequent value, formatted and joined with ", ", or "none" when no value
    ''' repeats. For example, 1, 2, 2, 3, 3, 5 gives "2, 3".
    ''' </summary>
    Private Function FindTheMode(ByVal values As MyCollections.TCollection(Of Decimal)) As String
        Dim myResult As String = String.Empty
        Dim mode As Decimal
        Dim count As Integer
        Dim currentModeValue As ModeValue = Nothing
        Dim foundValue As Decimal
        Dim myModeValues As New MyCollections.TCollection(Of ModeValue)
        Dim modeValues As MyCollections.TCollection(Of ModeValue)
        Dim modesAvailable As Integer
        Dim currentModeValues As ModeValue


        'Add our initial sort through
        For i As Integer = 0 To values.Count - 1
            ' A new entry starts whenever the value changes, so only equal values that sit next to
            ' each other are counted together.
            If i = 0 OrElse values(i) <> mode Then
                mode = values(i)
                currentModeValue = New ModeValue
                currentModeValue.Value = mode
                myModeValues.Add(currentModeValue)
            Else
                ' Occurrences counts repeats after the first, so a value seen 3 times has
                ' Occurrences 2.
                currentModeValue.Occurrences += 1
            End If
        Next

        'Remove all ModeValues that do not have occurrences
        For i As Integer = myModeValues.Count - 1 To 0 Step -1
            ' Entries at 0 occurred only once and cannot be a mode.
            If myModeValues(i).Occurrences = 0 Then
                myModeValues.RemoveAt(i)
            End If
        Next

        'Find out how many modes we have
        modesAvailable = myModeValues.Count

        'Loop sorting through arrangement by occurrence
        currentModeValues = Nothing
        modeValues = New MyCollections.TCollection(Of ModeValue)
        ' Selection sort by frequency: each pass takes the highest count, keeping the earliest on
        ' a tie because the comparison is strict, then removes that value so the next pass finds
        ' the next highest.
        For i As Integer = 0 To modesAvailable - 1
            count = 0
            For Each myModeValue As ModeValue In myModeValues
                If myModeValue.Occurrences > count Then
                    count = myModeValue.Occurrences
                    foundValue = myModeValue.Value
                End If
            Next
            ' Every entry left has a count of at least 1, so this holds on each pass.
            If count > 0 Then
                currentModeValues = New ModeValue
                currentModeValues.Occurrences = count
                currentModeValues.Value = foundValue
                modeValues.Add(currentModeValues)
            End If

            ' After the first loop each value has a single entry, so removing the first match
            ' removes exactly the one chosen.
            For j As Integer = myModeValues.Count - 1 To 0 Step -1
                If myModeValues(j).Value = foundValue Then
                    myModeValues.RemoveAt(j)
                    Exit For
                End If
            Next
        Next

        'Find only the values with the greatest amount of occurrences listed order by value
        Dim modeValues2 As New MyCollections.TCollection(Of Decimal)
        Dim greatestOccurrences As Decimal
        For i As Integer = 0 To modeValues.Count - 1
            ' Because the list is in descending order, only the leading entries that share the top
            ' count pass this test.
            If modeValues(i).Occurrences >= greatestOccurrences Then
                greatestOccurrences = modeValues(i).Occurrences
                myResult += MyMath.Utilities.NumberToCurrentCultureFormat(modeValues(i).Value) & ", "
            End If
        Next

        'Finalize result
        If myResult = String.Empty Then
            ' Reached when every value occurs once or the list is empty.
            myResult = "none"
        Else
            ' Drops the trailing ", " added after the last value.
            myResult = myResult.Substring(0, myResult.Length - 2)
        End If

        Return myResult.Trim

    End Function

    ''' <summary>
    ''' Compares position by position, so the same numbers in a different order are not equal.
    ''' </summary>
    Public Function IsEqual(ByVal target As MyCollections.TCollection(Of Decimal)) As Boolean
        If target.Count <> Values.Count Then Return False
        For i As Integer = 0 To target.Count - 1
            If Values(i) <> target(i) Then Return False
        Next
        Return True
    End Function

    ''' <summary>
    ''' Writes valueSet &gt; values &gt; value and elements &gt; element, the layout ReadXml
    ''' expects. Numbers use the invariant culture; element text is written exactly as it was
    ''' formatted. A null writer is returned without writing.
    ''' </summary>
    Public Function WriteXml(ByVal writer As XmlTextWriter) As XmlTextWriter
        If writer Is Nothing Then Return writer
        'start object
        writer.WriteStartElement("valueSet")
        'start values
        writer.WriteStartElement("values")
        For i As Integer = 0 To Values.Count - 1
            writer.WriteElementString("value", Values(i).ToString(CultureInfo.InvariantCulture))
        Next
        'end values
        writer.WriteEndElement()
        'start elements
        writer.WriteStartElement("elements")
        For i As Integer = 0 To Elements.Count - 1
            'start element
            writer.WriteStartElement("element")
            writer.WriteAttributeString("label", Elements(i).Label)
            writer.WriteAttributeString("value", Elements(i).Value)
            'end element
            writer.WriteEndElement()
        Next
        'end elements
        writer.WriteEndElement()
        'end object
        writer.WriteEndElement()
        Return writer
    End Function

    ''' <summary>
    ''' Expects an iterator over the values and elements containers in written order, and appends to
    ''' the existing collections.
    ''' </summary>
    Public Sub ReadXml(ByVal iterator As XPathNodeIterator)
        If iterator Is Nothing Then Exit Sub
        Dim myValue As Decimal
        Dim newElement As MeanMedianModeElement
        'read valueSet
        iterator.MoveNext()
        'read values
        Dim myValueIterator As XPathNodeIterator = iterator.Current.SelectChildren(XPathNodeType.Element)
        While myValueIterator.MoveNext()
            'value
            myValueIterator.Current.MoveToFirstAttribute()
            ' A value element written by WriteXml has no attributes, so the move above fails, the
            ' navigator stays on the element, and Value is the element's text.
            myValue = MyMath.Utilities.DecimalStringToInvariantDecimal(myValueIterator.Current.Value)
            Values.Add(myValue)
        End While
        'read elements
        iterator.MoveNext()
        ' Reads the label and value attributes by position, so they must appear in the order
        ' WriteXml writes them.
        Dim elementIterator As XPathNodeIterator = iterator.Current.SelectChildren(XPathNodeType.Element)
        While elementIterator.MoveNext()
            elementIterator.Current.MoveToFirstAttribute()
            'create a new object
            newElement = New MeanMedianModeElement
            'element name
            newElement.Label = elementIterator.Current.Value
            elementIterator.Current.MoveToNextAttribute()
            'value
            newElement.Value = elementIterator.Current.Value
            Elements.Add(newElement)
            ' Returns from the attribute to the element so the iterator can move to the next
            ' sibling.
            elementIterator.Current.MoveToParent()
        End While
    End Sub


    ''' <summary>
    ''' Copies only the field values, so the clone shares the same value and element collections as
    ''' the original.
    ''' </summary>
    Public Function Clone() As System.Object Implements System.ICloneable.Clone
        Return Me.MemberwiseClone()
    End Function

End Class
