Imports ZallaLor.MathResourceStudio5.MyCollections
Imports ZallaLor.MathResourceStudio5.Enumerations

Namespace MyMath
#Region " Number Set  "
''' <summary>
''' A list of number groups. Each group is generated so that no earlier group holds the same values
''' in the same order.
''' </summary>
Public Class NumberSet
    Implements ICloneable

    Private _groups As New TCollection(Of NumberGroup)
    Public ReadOnly Property Groups() As TCollection(Of NumberGroup)
        Get
            Return _groups
        End Get
    End Property

#Region " New "
    Public Sub New()
    End Sub

    ''' <summary>
    ''' Every group gets exactly two Numbers, which GenerateNumberPairs2 relies on when it reads
    ''' Numbers(0) and Numbers(1).
    ''' </summary>
    Public Sub New(ByVal numberOfGroups As Integer, ByVal numberOfGroupItems As Integer)
        Dim group As NumberGroup
        Dim num As Number

        Dim x As Integer
        For x = 0 To numberOfGroups - 1
            group = New NumberGroup
            num = New Number
            group.Numbers.Add(num)
            num = New Number
            group.Numbers.Add(num)
            Groups.Add(group)
        Next
    End Sub
#End Region

#Region " Methods "
    ''' <summary>
    ''' Returns how many groups still matched an earlier group after all attempts. Those groups keep
    ''' their last duplicate values.
    ''' </summary>
    Public Function GenerateNumberPairs2(ByVal bottomRange1 As Long, ByVal topRange1 As Long, ByVal distribution1 As DistributionEnumeration, ByVal bottomRange2 As Long, ByVal topRange2 As Long, ByVal distribution2 As DistributionEnumeration) As Integer

        Dim ctrFailures As Integer
        Dim group As NumberGroup
        Dim num1, num2 As Number
        Dim groupCount As Integer

        'make sure min and max numbers are correct
        bottomRange1 = CheckMinValue(bottomRange1, topRange1)
        bottomRange2 = CheckMinValue(bottomRange2, topRange2)

        'set digit ranges
        Dim digitRanges1 As TCollection(Of DigitRange) = Utilities.SetRanges(bottomRange1, topRange1)
        Dim digitRanges2 As TCollection(Of DigitRange) = Utilities.SetRanges(bottomRange2, topRange2)

        For Each group In Groups
            num1 = group.Numbers(0)
            num2 = group.Numbers(1)

            Dim whileCount As Integer = 0

            Do
                num1.GeneratedValue = Utilities.GetRandomLong(bottomRange1, topRange1, distribution1, digitRanges1)
                num2.GeneratedValue = Utilities.GetRandomLong(bottomRange2, topRange2, distribution2, digitRanges2)

                'if the do not exist earlier in the set
                If Not CheckForDuplicates(groupCount, group) Then
                    'move on
                    Exit Do
                Else
                    'check for failure
                    If whileCount = 1000 Then ctrFailures += 1

                    'increment the counter
                    whileCount += 1

                    'and try again
                End If
            Loop While whileCount <= 1000 'each number pair gets 1,000 attempts to be unique
            groupCount += 1
        Next
        Return ctrFailures
    End Function

    ''' <summary>
    ''' Every number of each group is drawn from the same range, with the same retries and failure
    ''' count as GenerateNumberPairs2.
    ''' </summary>
    Public Function GenerateNewValues(ByVal bottomRange As Long, ByVal topRange As Long, ByVal distribution As DistributionEnumeration) As Integer
        Dim ctrFailures As Integer
        Dim group As NumberGroup
        Dim num As Number
        Dim groupCount As Integer

        'make sure min and max numbers are correct
        bottomRange = CheckMinValue(bottomRange, topRange)

        'create digit ranges
        Dim digitRanges As TCollection(Of DigitRange) = Utilities.SetRanges(bottomRange, topRange)

        For Each group In Groups
            Dim whileCount As Integer = 0

            Do
                For Each num In group.Numbers
                    num.GeneratedValue = Utilities.GetRandomLong(bottomRange, topRange, distribution, digitRanges)
                Next

                If Not CheckForDuplicates(groupCount, group) Then
                    'move on
                    Exit Do
                Else
                    'check for failure
                    If whileCount = 1000 Then ctrFailures += 1

                    'increment the counter
                    whileCount += 1

                    'and try again
                End If
            Loop While whileCount <= 1000 'each number pair gets 1,000 attempts to be unique
            groupCount += 1
        Next
        Return ctrFailures

    End Function

    ''' <summary>
    ''' A reversed range collapses to the top value: min 10, max 5 gives a range of 5 to 5.
    ''' </summary>
    Public Shared Function CheckMinValue(ByVal min As Long, ByVal max As Long) As Long
        'confirm the minValue is less than or equal to the maxValue
        If min > max Then min = max

        Return min
    End Function

    Public Shared Function CheckMinValue(ByVal min As Integer, ByVal max As Integer) As Integer
        'confirm the minValue is less than or equal to the maxValue
        If min > max Then min = max

        Return min
    End Function

    ''' <summary>
    ''' Digits come out lowest first: 305 gives {5, 0, 3}. Characters that IsNumeric rejects are
    ''' skipped.
    ''' </summary>
    Public Shared Function NumberToArray(ByVal number As Long) As Integer()
        Dim i As Integer
        Dim num As Integer
        Dim digits() As Integer = Nothing

        'convert number to an array/collection
        Dim sNumber As String = CStr(number)
        Dim ctr As Integer

        For ctr = sNumber.Length - 1 To 0 Step -1
            If IsNumeric(sNumber.Substring(ctr, 1)) Then
                num = CInt(sNumber.Substring(ctr, 1))
                ReDim Preserve digits(0 To i)
                digits(i) = num
                i += 1
            End If
        Next

        Return digits
    End Function

    ''' <summary>
    ''' Converts a number's digits in an array to an actual numeric value
    ''' </summary>
    ''' <param name="digitArray">An Integer array whose values are the digits of a given number</param>
    ''' <returns>A <see cref="Long">Long</see> numeric value, represnting a number value converted from digitArray</returns>
    ''' <remarks></remarks>
    Public Shared Function ArrayToNumber(ByVal digitArray As Integer()) As Long
        If digitArray Is Nothing Then
            Throw New ArgumentNullException("digitArray")
        End If
        Dim idx As Integer
        Dim number As Long
        Dim sb As New Text.StringBuilder

        For idx = digitArray.Length - 1 To 0 Step -1
            sb.Append(CStr(digitArray(idx)))
        Next
        number = CLng(sb.ToString)

        Return number
    End Function

    ''' <summary>
    ''' Groups match only if all values are equal in the same position, so (3, 5) and (5, 3) count
    ''' as different. Groups of different sizes never match.
    ''' </summary>
    Public Function CheckForDuplicates(ByVal groupCount As Integer, ByVal currentGroup As NumberGroup) As Boolean
        Dim i As Integer
        Dim decValue1, decValue2 As Decimal
        Dim currentValue As Boolean

        'for every group before the newest group
        For i = 0 To groupCount - 1
            'if the number of children are the same
            If currentGroup.Numbers.Count = Me.Groups(i).Numbers.Count Then
                'if there is a match or not
                currentValue = True

                'loop through all of the numbers
                Dim j As Integer
                For j = 0 To currentGroup.Numbers.Count - 1
                    decValue1 = currentGroup.Numbers(j).GeneratedValue
                    decValue2 = Me.Groups(i).Numbers(j).GeneratedValue

                    'if they are not equal
                    If decValue1 <> decValue2 Then
                        'no match...try again
                        currentValue = False
                    End If
                Next

                'return out if we have a match
                If currentValue = True Then
                    Return True
                End If
            End If
        Next
        Return False
    End Function

#End Region

#Region " Clone "
    ''' <summary>
    ''' MemberwiseClone copies only the reference, so the clone shares the Groups collection and its
    ''' numbers with the original.
    ''' </summary>
    Function Clone() As Object Implements System.ICloneable.Clone
        Return MemberwiseClone()
    End Function

#End Region 'ICloneable implementation

End Class
#End Region

#Region " Random Number Generator "
Public Class RandomNumberGenerator

#Region " Properties "
    Private _randomNumbers As New TCollection(Of RandomNumber)
    Public ReadOnly Property RandomNumbers() As TCollection(Of RandomNumber)
        Get
            Return _randomNumbers
        End Get
    End Property

#End Region

#Region " Methods "
    ''' <summary>
    ''' Only the length of numbers is used. Its contents are overwritten with a random order of 0 to
    ''' Length - 1, in the same array that is returned.
    ''' </summary>
    Public Function GetRandomizedNumbers(ByVal numbers() As Integer) As Integer()
        If numbers Is Nothing Then
            Throw New ArgumentNullException("numbers")
        End If
        Dim x As Integer = 0
        Dim max As Integer = 0
        Dim y As Integer = 0

        RandomNumbers.Clear()

        ' Store the numbers to be randomized in a TCollection
        max = numbers.Length

        For x = 0 To max - 1
            Dim randomNumber As New RandomNumber
            randomNumber.Number1 = x
            RandomNumbers.Add(randomNumber)
        Next

        ' Create the array of random petal numbers
        Randomize()
        For x = 0 To max - 1
            ' Rnd is below 1, so y falls in 0 to max - 1 of the shrinking list. Removing each pick
            ' means every index is used exactly once; length 3 may give {2, 0, 1}.
            y = CInt(Int((max * Rnd())))
            numbers(x) = CInt(RandomNumbers(y).Number1)
            RandomNumbers.RemoveAt(y)
            max = max - 1
        Next

        Return numbers
    End Function
#End Region
End Class

Public Class RandomNumber

#Region " Properties "
    Private _lngNumber1 As Long
    Public Property Number1() As Long
        Get
            Return _lngNumber1
        End Get
        Set(ByVal Value As Long)
            _lngNumber1 = Value
        End Set
    End Property

    Private _lngNumber2 As Long
    Public Property Number2() As Long
        Get
            Return _lngNumber2
        End Get
        Set(ByVal Value As Long)
            _lngNumber2 = Value
        End Set
    End Property
#End Region

End Class
#End Region

#Region " Solution Classes "
''' <summary>
''' For objects that are specifically for math
''' </summary>
''' <remarks></remarks>
Public Class Solution
    Implements ICloneable

#Region " Properties "
    ''' <summary>
    ''' The actual value of the solution
    ''' </summary>
    ''' <remarks></remarks>
    Public Property DecimalValue() As Decimal

    ''' <summary>
    ''' Number of deceimal places to print
    ''' </summary>
    ''' <remarks></remarks>
    Public Property DecimalPlaces() As Integer

    ''' <summary>
    ''' Pad decimal places with zeros?
    ''' </summary>
    ''' <remarks></remarks>
    Public Property DecimalPadding() As Boolean

    ''' <summary>
    ''' Round number to DecimalPlaces
    ''' </summary>
    ''' <remarks></remarks>
    Public Property Rounded() As Boolean

    ''' <summary>
    ''' Display as currency?
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property Currency() As Boolean

    ''' <summary>
    ''' How the number will appear on the report. The ToString method will return the FormattedValue property
    ''' for this class.
    ''' </summary>
    ''' <remarks></remarks>
    Public Property FormattedValue() As String = String.Empty

    ''' <summary>
    ''' Format the <see cref="DecimalValue">DecimalValue</see> according to the settings of the property
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub SetFormatting()
        ' FormattedValue is stored, not computed, so this must run again after DecimalValue or any
        ' setting changes. Currency formatting ignores DecimalPlaces and DecimalPadding.
        If Currency Then
            FormattedValue = Utilities.NumberToCurrentCurrency(DecimalValue)
        Else
            FormattedValue = Utilities.FormatNumber(DecimalValue, DecimalPlaces, DecimalPadding)
        End If
    End Sub


#End Region

#Region " Methods "

#End Region

#Region " Clone "
    Function Clone() As Object Implements ICloneable.Clone
        Return MemberwiseClone()
    End Function

#End Region 'ICloneable implementation

End Class

''' <summary>
''' For objects that create math tables
''' </summary>
''' <remarks></remarks>
Public Class ValuesTable
    Implements ICloneable

#Region " Properties "
    Public Property Instructions() As String = String.Empty
    Public Property Columns() As Integer
    Public Property Rows() As Integer
    Public ReadOnly Property Cells() As New TCollection(Of ValuesCell)

    Public Property Operation As OperationsEnumeration
    Public Property CountFrom As Integer
    Public Property CountBy As Integer

#End Region

#Region " Methods "
    ''' <summary>
    ''' Row 0 and column 0 hold the header values and the other cells hold results. Every Set and
    ''' operation method assumes Build has run with the same size.
    ''' </summary>
    Public Sub Build(ByVal operation As OperationsEnumeration, ByVal numberOfColumns As Integer, ByVal numberOfRows As Integer)
        Dim row, column As Integer

        Me.Operation = operation
        Me.Cells.Clear()
        Me.Columns = numberOfColumns
        Me.Rows = numberOfRows

        'build the data table structure
        For row = 0 To Me.Rows - 1
            For column = 0 To Me.Columns - 1
                Dim cell As New ValuesCell
                cell.RowIndex = row
                cell.ColumnIndex = column
                Me.Cells.Add(cell)
            Next
        Next
    End Sub

    Private Function GetCellValue(ByVal row As Integer, ByVal column As Integer) As Integer
        ' Cells are stored row by row. With 4 columns, row 2 column 3 is index 2 * 4 + 3 = 11.
        ' Columns must stay as set by Build or the index points at the wrong cell.
        Dim index As Integer = row * Me.Columns + column
        GetCellValue = Me.Cells(index).Value
        Return CInt(GetCellValue)
    End Function

    Private Sub SetCellValue(ByVal row As Integer, ByVal column As Integer, ByVal value As Integer, Optional ByVal remainder As Integer = 0)
        Dim index As Integer = row * Me.Columns + column
        Me.Cells(index).Value = value
        Me.Cells(index).Remainder = remainder
    End Sub

    Public Sub SetRowColumnValues(ByVal numberSet As NumberSet)

        Dim row As Integer
        ' The row number is also used as the column number, so group k fills both the top header
        ' of column k + 1 and the left header of row k + 1. numberSet needs at least Rows - 1
        ' groups, and Columns must be at least Rows so the top-row index stays in row 0.
        For row = 1 To Rows - 1
            SetCellValue(0, row, CInt(numberSet.Groups(row - 1).Numbers(0).GeneratedValue), 0)
            SetCellValue(row, 0, CInt(numberSet.Groups(row - 1).Numbers(1).GeneratedValue), 0)
        Next
    End Sub

    Public Sub SetRowValues(ByVal rangeLow As Integer, ByVal rangeHigh As Integer, ByVal random As Random, ByVal order As OrderEnumeration)

        Dim row, newValue, y As Integer
        Dim validValue As Boolean
        Dim currentRowValues() As Integer = Nothing

        ' One value is picked for each of rows 1 to Rows - 1, each with up to 101 tries. When the
        ' range holds fewer distinct values than Rows - 1, duplicates remain.
        For row = 0 To Rows - 2
            validValue = True
            y = 0

            'look for a number once for each row in the html table
            Do
                'get a new random number
                newValue = random.Next(rangeLow, rangeHigh + 1)

                'see if the new number has been used before
                'if not, add it and move on
                If Not IsDuplicate(newValue, currentRowValues) Then
                    ReDim Preserve currentRowValues(row)
                    currentRowValues(row) = newValue
                    validValue = False
                    Exit Do
                End If
                y += 1
            Loop While y <= 100

            'if no unique number was found, add the last one to the current array anyway
            If validValue Then
                ReDim Preserve currentRowValues(row)
                currentRowValues(row) = newValue
            End If

        Next

        'are we sorting the values?
        If order = OrderEnumeration.Ascending OrElse order = OrderEnumeration.Descending Then
            Array.Sort(currentRowValues)
        End If

        Dim idx As Integer
        'is this for ascending or descending order?
        'if for descending...
        If order = OrderEnumeration.Descending Then
            'move through the array backwords
            idx = currentRowValues.Length - 1
            For row = 1 To Rows - 1
                SetCellValue(row, 0, currentRowValues(idx), 0)
                idx -= 1
            Next

        Else 'for ascending or random order
            'move forwards though the array
            idx = 0
            For row = 1 To Rows - 1
                SetCellValue(row, 0, currentRowValues(idx), 0)
                idx += 1
            Next
        End If

    End Sub

    Public Sub SetColumnValues(ByVal rangeLow As Integer, ByVal rangeHigh As Integer, ByVal random As Random, ByVal order As OrderEnumeration)

        Dim column, newValue, y As Integer
        Dim validValue As Boolean
        Dim currentColumnValues() As Integer = Nothing

        ' Same scheme as SetRowValues but for the top row: Columns - 1 values go into columns 1 to
        ' Columns - 1 of row 0.
        For column = 0 To Columns - 2
            validValue = True
            y = 0

            'look for a number once for each column in the html table
            Do
                'get a new random number
                newValue = random.Next(rangeLow, rangeHigh + 1)

                'see if the new number has been used before
                'if not, add it and move on
                If Not IsDuplicate(newValue, currentColumnValues) Then
                    ReDim Preserve currentColumnValues(column)
                    currentColumnValues(column) = newValue
                    Exit Do
                End If
                y += 1
            Loop While y <= 100

            'store the number in the current array
            If validValue Then
                ReDim Preserve currentColumnValues(column)
                currentColumnValues(column) = newValue
            End If

        Next

        'are we sorting the values?
        If order = OrderEnumeration.Ascending OrElse order = OrderEnumeration.Descending Then
            Array.Sort(currentColumnValues)
        End If

        Dim idx As Integer
        'is this for ascending or descending order?
        'if for descending...
        If order = OrderEnumeration.Descending Then
            'move through the array backwords
            idx = currentColumnValues.Length - 1
            For column = 1 To Columns - 1
                SetCellValue(0, column, currentColumnValues(idx), 0)
                idx -= 1
            Next

        Else 'for ascending or random order
            'move forwards though the array
            idx = 0
            For column = 1 To Columns - 1
                SetCellValue(0, column, currentColumnValues(idx), 0)
                idx += 1
            Next
        End If

    End Sub

    Public Sub SetCountingValues(ByVal countFrom As Integer, ByVal countBy As Integer, ByVal instructions As String)
        Dim count As Integer = countFrom
        Dim idx As Integer

        'capture values
        _countFrom = countFrom
        _countBy = countBy
        _instructions = instructions

        ' Every cell is filled row by row, headers included. Counting from 2 by 5 in a 3-column
        ' grid gives 2, 7, 12 in row 0 and 17, 22, 27 in row 1.
        For idx = 0 To Me.Cells.Count - 1
            Me.Cells(idx).Value = count
            count += countBy
        Next

    End Sub

    Private Shared Function IsDuplicate(ByVal newValue As Integer, ByVal currentValues() As Integer) As Boolean

        Dim idx As Integer
        ' Nothing means no values have been picked yet.
        If currentValues Is Nothing Then Return False

        For idx = 0 To currentValues.Length - 1
            'if the number is the same as the current number from the set
            If newValue = currentValues(idx) Then
                'return out
                Return True
            End If
        Next
        Return False
    End Function

    ''' <summary>
    ''' The row and column headers must be set first. Only cells with row and column from 1 upward
    ''' are written.
    ''' </summary>
    Public Sub AddValues()
        Dim row, column, columnValue, rowValue As Integer

        'populate the inner values
        For row = 1 To Me.Rows - 1
            rowValue = GetCellValue(row, 0)
            For column = 1 To Me.Columns - 1
                columnValue = GetCellValue(0, column)

                SetCellValue(row, column, rowValue + columnValue, 0)
            Next
        Next
    End Sub

    Public Sub SubtractValues()
        Dim row, column, columnValue, rowValue As Integer

        'populate the inner values
        For row = 1 To Me.Rows - 1
            rowValue = GetCellValue(row, 0)
            For column = 1 To Me.Columns - 1
                columnValue = GetCellValue(0, column)
                ' Column header minus row header: column 9, row 4 gives 5. A larger row header
                ' gives a negative result.
                SetCellValue(row, column, columnValue - rowValue, 0)
            Next
        Next
    End Sub

    Public Sub MultiplyValues()
        Dim row, column, columnValue, rowValue As Integer

        'populate the inner values
        For row = 1 To Me.Rows - 1
            rowValue = GetCellValue(row, 0)
            For column = 1 To Me.Columns - 1
                columnValue = GetCellValue(0, column)
                SetCellValue(row, column, columnValue * rowValue, 0)
            Next
        Next
    End Sub

    Public Sub DivideValues()
        Dim row, column, columnValue, rowValue, result, remainder As Integer

        'populate the inner values
        For row = 1 To Me.Rows - 1
            rowValue = GetCellValue(row, 0)
            For column = 1 To Me.Columns - 1
                columnValue = GetCellValue(0, column)
                Try
                    ' Integer division truncates. A zero row header throws, which is caught and
                    ' stored as a result of 0.
                    result = columnValue \ rowValue
                Catch ex As DivideByZeroException
                    result = 0
                End Try

                'get the remainder
                If rowValue = 0 Then
                    remainder = 0
                Else
                    ' For column 17 and row 5 the result is 3, so the remainder is 17 - 15 = 2.
                    Dim total As Integer = rowValue * result
                    remainder = columnValue - total
                End If

                SetCellValue(row, column, result, remainder)
            Next
        Next

    End Sub

    ''' <summary>
    ''' Write the XML code to store this object to the XmlTextWriter
    ''' </summary>
    ''' <param name="writer">The <see cref="XmlTextWriter" /> object to write the XML code to</param>
    ''' <returns>The <see cref="System.Xml.XmlTextWriter" /> object with this object's data in it</returns>
    ''' <remarks></remarks>
    Public Function WriteDataToXml(ByVal writer As System.Xml.XmlTextWriter) As System.Xml.XmlTextWriter
        ' A writer of Nothing is returned without anything written.
        If Not writer Is Nothing Then
            With writer
                .WriteStartElement("ValuesTable")
                ' Operation is stored as its integer value, so renumbering OperationsEnumeration
                ' members would change what saved tables load as.
                .WriteElementString("Operation", CStr(CInt(Me.Operation)))
                .WriteElementString("Rows", CStr(Me.Rows))
                .WriteElementString("Columns", CStr(Me.Columns))
                .WriteElementString("Instructions", Me.Instructions)
                .WriteElementString("CountFrom", CStr(Me.CountFrom))
                .WriteElementString("CountBy", CStr(Me.CountBy))

                .WriteStartElement("Cells")
                Dim cell As ValuesCell
                For Each cell In Me.Cells
                    .WriteStartElement("cell")
                    ' Only Value is written, not Remainder, so a reloaded division table has every
                    ' remainder at zero. Row and column indexes come back from Build.
                    .WriteAttributeString("value", CStr(cell.Value))
                    .WriteEndElement()
                Next
                .WriteEndElement() 'Cells
                .WriteEndElement() 'ValuesTable
            End With

        End If

        Return writer
    End Function

    ''' <summary>
    ''' Read data from <see cref="System.Xml.XPath.XPathNodeIterator" /> object and re-concretize this object
    ''' </summary>
    ''' <param name="iterator">The <see cref="System.Xml.XPath.XPathNodeIterator" /> to pick data from to re-concretize this object</param>
    ''' <remarks></remarks>
    Public Sub ReadDataFromXml(ByVal iterator As System.Xml.XPath.XPathNodeIterator)
        ' Values are read by position, not by name, so the order must match WriteDataToXml:
        ' Operation, Rows, Columns, Instructions, CountFrom, CountBy, Cells.
        If Not iterator Is Nothing Then
            If iterator.Count > 0 Then
                iterator.MoveNext()
                Me.Operation = CType(CInt(iterator.Current.Value), OperationsEnumeration)
                iterator.MoveNext()
                Dim rowCount As Integer = Utilities.IntegerStringToInvariantInteger(iterator.Current.Value)
                iterator.MoveNext()
                Dim cols As Integer = Utilities.IntegerStringToInvariantInteger(iterator.Current.Value)
                iterator.MoveNext()
                ' Build clears and recreates every cell, so it must run before cell values are
                ' read in. Columns and rows are passed in Build's own order.
                Me.Build(Me.Operation, cols, rowCount)
                Me.Instructions = iterator.Current.Value
                iterator.MoveNext()
                Dim cntFrom As Integer
                ' CountFrom and CountBy are taken only if they parse. If not, the iterator is not
                ' moved, so data without these elements goes straight on to Cells, which as
                ' written here holds no text and fails the parse.
                If Integer.TryParse(iterator.Current.Value, cntFrom) Then
                    Me.CountFrom = cntFrom
                    iterator.MoveNext()
                End If

                Dim cntBy As Integer
                If Integer.TryParse(iterator.Current.Value, cntBy) Then
                    Me.CountBy = cntBy
                    iterator.MoveNext()
                End If

                Dim cellElements As System.Xml.XPath.XPathNodeIterator = iterator.Current.SelectChildren(Xml.XPath.XPathNodeType.Element)
                If cellElements.Count > 0 Then
                    Dim idx As Integer
                    Dim cellNodes As System.Xml.XPath.XPathNodeIterator
                    While cellElements.MoveNext()
                        cellNodes = cellElements.Current.SelectChildren(Xml.XPath.XPathNodeType.Element)
                        cellNodes.Current.MoveToFirstAttribute()
                        Me.Cells(idx).Value = Utilities.IntegerStringToInvariantInteger(cellNodes.Current.Value)
                        idx += 1
                    End While
                End If
            End If

        End If

    End Sub
#End Region

#Region " Clone "
    Function Clone() As Object Implements System.ICloneable.Clone
        Dim vt As ValuesTable = CType(MemberwiseClone(), ValuesTable)
        Dim newCells As New TCollection(Of ValuesCell)

        Dim oldCell, newCell As ValuesCell
        For Each oldCell In Me.Cells
            newCell = CType(oldCell.Clone(), ValuesCell)
            newCells.Add(newCell)
        Next
        ' Cells is read-only, so the copy's list is replaced through its backing field. Without
        ' this the clone and the original would share the same ValuesCell objects.
        vt._cells = newCells

        Return vt
    End Function

#End Region 'ICloneable implementation

End Class

''' <summary>
''' For objects that store cell values
''' </summary>
''' <remarks></remarks>
Public Class ValuesCell
    Implements ICloneable

#Region " Properties "
    Public Property ColumnIndex() As Integer
    Public Property RowIndex() As Integer
    Public Property Value() As Integer
    Public Property Remainder() As Integer 'for division, what is left over after the division

#End Region

#Region " Clone "
    ''' <summary>
    ''' All fields are Integers, so the shallow copy is a full, independent copy.
    ''' </summary>
    Function Clone() As Object Implements System.ICloneable.Clone
        Return MemberwiseClone()

    End Function

#End Region 'ICloneable implementation

End Class

#End Region
End Namespace
