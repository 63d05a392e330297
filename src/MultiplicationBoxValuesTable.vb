' Holds the numbers of a square multiplication box and the products that answer it. Build lays out
' a grid of boxSize + 2 rows and columns in which every Cell object is shared by its Row, its
' Column and the flat Cells list, and adds one answer cell per column and per row. ApplyValues
' then fills each grid cell with a random number and sets Answer on a share of them, and
' CalculateAnswers multiplies along every column, every row and both diagonals. Clone deep-copies
' the shared layout, and WriteXml and ReadXml store and restore only the grid cells in Cells
' order, so ReadXml needs Build to have run first.
Imports System.Xml
Imports System.Xml.XPath
Imports System.Globalization
Imports ZallaLor.MathResourceStudio5.MyMath
Imports ZallaLor.MathResourceStudio5.Enumerations
Imports ZallaLor.MathResourceStudio5.MyCollections

Public Class MultiplicationBoxValuesTable
    Implements ICloneable

#Region " Declarations "

    ''' <summary>
    ''' Columns and Rows index the same Cell objects that Cells lists, so a value set through one is
    ''' seen through the others.
    ''' </summary>
    Public Columns As New TCollection(Of Column)
    Public Rows As New TCollection(Of Row)
    ''' <summary>
    ''' Flat list in row-major order; after Build each cell's Index equals its position here, which
    ''' Clone relies on.
    ''' </summary>
    Public Cells As New TCollection(Of Cell)

    ''' <summary>
    ''' AnswerColumn gets one cell per row holding that row's product, and AnswerRow one cell per
    ''' column holding that column's product; CalculateAnswers fills both.
    ''' </summary>
    Public AnswerColumn As New Column
    Public AnswerRow As New Row
    ''' <summary>
    ''' Products along the top-left to bottom-right diagonal and along the bottom-left to top-right
    ''' diagonal.
    ''' </summary>
    Public AnswerDiagonalDown As New Cell
    Public AnswerDiagonalUp As New Cell

#End Region

#Region " Methods "

    Public Sub Build(ByVal boxSize As Integer)

        'Clear all collections...
        Me.Columns.Clear()
        Me.Rows.Clear()
        Me.Cells.Clear()

        Dim cellIndex As Integer
        ' The grid is two wider than boxSize in each direction: boxSize 4 gives 6 columns, 6 rows
        ' and 36 cells.
        For columnIndex As Integer = 0 To boxSize + 1
            Dim myColumn As New Column
            Me.Columns.Add(myColumn)
        Next

        For rowIndex As Integer = 0 To boxSize + 1
            Dim myRow As New Row
            Me.Rows.Add(myRow)
        Next

        ' Row-major walk with cellIndex starting at 0, so Index is rowIndex * column count +
        ' columnIndex; in a 6-by-6 grid, row 2, column 3 gets Index 15.
        For rowIndex As Integer = 0 To Me.Rows.Count - 1
            For columnIndex As Integer = 0 To Me.Columns.Count - 1
                Dim myCell As New Cell
                myCell.RowIndex = rowIndex
                ' The same Cell instance goes into its row, its column and Cells, which is what
                ' lets CalculateAnswers reach it through either rows or columns.
                Me.Rows(rowIndex).Cells.Add(myCell)

                myCell.ColumnIndex = columnIndex
                Me.Columns(columnIndex).Cells.Add(myCell)

                myCell.Index = cellIndex
                cellIndex += 1

                Me.Cells.Add(myCell)
            Next
        Next

        'Add answer cells...

        For columnIndex As Integer = 0 To Me.Columns.Count - 1
            ' Answer cells are separate objects outside Cells, so WriteXml does not save them and
            ' they must be recomputed after loading.
            Dim answerCell As New Cell
            answerCell.ColumnIndex = columnIndex
            Me.AnswerRow.Cells.Add(answerCell)
        Next

        For rowIndex As Integer = 0 To Me.Rows.Count - 1
            Dim answerCell As New Cell
            answerCell.RowIndex = rowIndex
            Me.AnswerColumn.Cells.Add(answerCell)
        Next

    End Sub

    ''' <summary>
    ''' Works on the cells Build created. Each cell's number comes from GetDistributedRandomInteger
    ''' for the given range and distribution, using digit ranges prepared once from the same bounds.
    ''' </summary>
    Public Sub ApplyValues(ByVal rangeLow As Integer, _
                           ByVal rangeHigh As Integer, _
                           ByVal hiddenPercent As Integer, _
                           ByVal myRandom As Random, _
                           ByVal myDistribution As DistributionEnumeration, _
                           ByVal myDecimals As String)

        Dim decimals As Decimal() = Utilities.AcquireDecimalMultipliers(myDecimals, 100)
        Dim decimalMultiplier As Decimal
        Dim decimalCount As Integer

        Dim myDigitRanges As TCollection(Of DigitRange) = Utilities.SetRanges(rangeLow, rangeHigh)
        Dim myNumber As Decimal

        For Each myCell As Cell In Me.Cells
            myNumber = Utilities.GetDistributedRandomInteger(rangeLow, rangeHigh, myDistribution, myDigitRanges)
            ' A multiplier is picked afresh for each cell, so cells in one table can carry
            ' different numbers of decimal places.
            decimalMultiplier = decimals(Utilities.GetRandomCounter100)
            decimalCount = Utilities.GetNumberOfDecimalPlaces(decimalMultiplier)
            ' The stored value is the drawn number times the multiplier; for example 7 with a
            ' multiplier of 0.1 gives 0.7.
            myCell.Value = myNumber * decimalMultiplier
        Next

        'Determine hidden ones...
        Dim totalCells As Integer = Me.Columns.Count * Me.Rows.Count
        ' Each cell is paired with the scrambled integer at its own position; comparing those with
        ' a threshold picks which cells get Answer set.
        Dim myScrambledIntegers As TCollection(Of Integer) = Utilities.GetScrambledIntegers(totalCells)

        Dim percentage As Single
        ' hiddenPercent 0 to 7 selects 10% to 80%; any other value leaves percentage at 0, making
        ' the threshold -1.
        Select Case hiddenPercent
            Case 0 : percentage = 0.1
            Case 1 : percentage = 0.2
            Case 2 : percentage = 0.3
            Case 3 : percentage = 0.4
            Case 4 : percentage = 0.5
            Case 5 : percentage = 0.6
            Case 6 : percentage = 0.7
            Case 7 : percentage = 0.8
        End Select

        For indexA As Integer = 0 To Me.Cells.Count - 1
            ' Threshold is totalCells * percentage - 1: with 36 cells and hiddenPercent 2, 36 *
            ' 0.3 - 1 = 9.8, so cells whose scrambled number is 9 or lower are marked. Answer is
            ' only ever set to True here, so flags from an earlier call stay set.
            If myScrambledIntegers(indexA) < ((totalCells * percentage) - 1) Then
                Me.Cells(indexA).Answer = True
            End If
        Next

    End Sub

    ''' <summary>
    ''' Expects the square grid from Build, since both diagonals index Rows by column position.
    ''' Decimal products beyond the Decimal range throw OverflowException.
    ''' </summary>
    Public Sub CalculateAnswers()

        'Column Answers
        Dim columnIndex As Integer
        Dim rowIndex As Integer
        Dim columnAnswer As Decimal

        For columnIndex = 0 To Me.Columns.Count - 1
            columnAnswer = 1
            For rowIndex = 0 To Me.Rows.Count - 1
                ' Rows(r).Cells(c) is the same object as Columns(c).Cells(r); a column holding 2,
                ' 3 and 4 gives 24.
                columnAnswer *= Me.Rows(rowIndex).Cells(columnIndex).Value
            Next
            Me.AnswerRow.Cells(columnIndex).Value = columnAnswer
        Next

        Dim rowAnswer As Decimal

        For rowIndex = 0 To Me.Rows.Count - 1
            rowAnswer = 1
            For columnIndex = 0 To Me.Columns.Count - 1
                rowAnswer *= Me.Columns(columnIndex).Cells(rowIndex).Value
            Next
            Me.AnswerColumn.Cells(rowIndex).Value = rowAnswer
        Next

        'Down Diagonal Answer
        Dim answerDataOne As Decimal = 1
        For indexA As Integer = 0 To Me.Columns.Count - 1
            ' Takes row i, column i for each i, starting at the top-left.
            answerDataOne *= Me.Rows(indexA).Cells(indexA).Value
        Next
        Me.AnswerDiagonalDown.Value = answerDataOne

        'Up Diagonal Answer
        Dim answerDataTwo As Decimal = 1
        ' Starts at the bottom row and climbs one row per column, so a 6-by-6 grid uses (5,0),
        ' (4,1) through (0,5).
        Dim upRowIndex As Integer = Me.Rows.Count - 1
        For indexB As Integer = 0 To Me.Columns.Count - 1
            answerDataTwo *= Me.Rows(upRowIndex).Cells(indexB).Value
            upRowIndex -= 1
        Next
        Me.AnswerDiagonalUp.Value = answerDataTwo

    End Sub

#End Region

#Region " ICloneable Members "

    ''' <summary>
    ''' In the copy, as in the original, Rows, Columns and Cells hold the same Cell objects.
    ''' </summary>
    Public Function Clone() As Object Implements System.ICloneable.Clone

        Dim newTable As MultiplicationBoxValuesTable
        ' MemberwiseClone copies only references, so every collection is replaced below to keep
        ' the copy from sharing cells with this table.
        newTable = MemberwiseClone()

        Dim newCells As TCollection(Of Cell) = New TCollection(Of Cell)
        For Each myCell As Cell In Me.Cells
            newCells.Add(CType(myCell.Clone, Cell))
        Next
        newTable.Cells = newCells

        Dim newColumns As TCollection(Of Column) = New TCollection(Of Column)
        For Each myColumn As Column In Me.Columns
            ' Column.Clone deep-copies its cells, detaching them from the rows; those copies are
            ' discarded and replaced with cells from newCells looked up by Index, which holds only
            ' while Index equals each cell's position in Cells.
            Dim newColumn As Column = CType(myColumn.Clone, Column)
            newColumn.Cells = New TCollection(Of Cell)
            For Each myCell As Cell In myColumn.Cells
                newColumn.Cells.Add(newCells(myCell.Index))
            Next
            newColumns.Add(newColumn)
        Next
        newTable.Columns = newColumns

        Dim newRows As TCollection(Of Row) = New TCollection(Of Row)
        For Each myRow As Row In Me.Rows
            Dim newRow As Row = CType(myRow.Clone, Row)
            newRow.Cells = New TCollection(Of Cell)
            For Each myCell As Cell In myRow.Cells
                newRow.Cells.Add(newCells(myCell.Index))
            Next
            newRows.Add(newRow)
        Next
        newTable.Rows = newRows

        ' Answer cells are outside Cells and shared with nothing, so their own deep copies
        ' suffice.
        newTable.AnswerColumn = CType(Me.AnswerColumn.Clone, Column)
        newTable.AnswerRow = CType(Me.AnswerRow.Clone, Row)
        newTable.AnswerDiagonalDown = CType(Me.AnswerDiagonalDown.Clone, Cell)
        newTable.AnswerDiagonalUp = CType(Me.AnswerDiagonalUp.Clone, Cell)

        Return newTable

    End Function

#End Region

#Region " XML "

    ''' <summary>
    ''' Writes one cell element per entry of Cells in row-major order, leaving answer cells out; a
    ''' Nothing writer is returned with nothing written.
    ''' </summary>
    Public Function WriteXml(ByVal writer As XmlTextWriter) As XmlTextWriter

        If Not writer Is Nothing Then

            writer.WriteStartElement("valuesTable")
            For Each myCell As Cell In Me.Cells
                myCell.WriteXml(writer)
            Next
            writer.WriteEndElement()

        End If

        Return writer

    End Function

    ''' <summary>
    ''' Fills existing cells by position, so Build must first create at least as many cells as there
    ''' are stored elements; the first element goes to Cells(0), the next to Cells(1), and so on.
    ''' </summary>
    Public Sub ReadXml(ByVal iterator As XPathNodeIterator)

        Dim cellIndex As Integer

        If Not iterator Is Nothing Then

            'Get table children...
            Dim myIterator As XPathNodeIterator = iterator.Current.SelectChildren(XPathNodeType.Element)

            If myIterator.Count > 0 Then
                While myIterator.MoveNext()
                    ' myIterator is positioned on the current cell element when passed in.
                    Me.Cells(cellIndex).ReadXml(myIterator)
                    cellIndex += 1
                End While
            End If

        End If

    End Sub

#End Region

#Region " Class Column "

    Public Class Column
        Implements ICloneable

#Region " Declarations "
        Private _cells As TCollection(Of Cell) = New TCollection(Of Cell)
#End Region

#Region " Properties "

        Public Property Cells() As TCollection(Of Cell)
            Get
                Return _cells
            End Get
            Set(ByVal value As TCollection(Of Cell))
                _cells = value
            End Set
        End Property

#End Region

#Region " ICloneable Members "

        ''' <summary>
        ''' Deep-copies the cells, so the copy no longer shares them with any row; the table's Clone
        ''' replaces this list for that reason.
        ''' </summary>
        Public Function Clone() As Object Implements System.ICloneable.Clone

            Dim newColumn As Column
            newColumn = MemberwiseClone()

            Dim newCells As TCollection(Of Cell) = New TCollection(Of Cell)
            For Each myCell As Cell In Me.Cells
                newCells.Add(CType(myCell.Clone, Cell))
            Next
            newColumn.Cells = newCells

            Return newColumn

        End Function

#End Region

    End Class

#End Region

#Region " Class Row "

    Public Class Row
        Implements ICloneable

#Region " Declarations "
        Private _cells As TCollection(Of Cell) = New TCollection(Of Cell)
#End Region

#Region " Properties "

        Public Property Cells() As TCollection(Of Cell)
            Get
                Return _cells
            End Get
            Set(ByVal value As TCollection(Of Cell))
                _cells = value
            End Set
        End Property

#End Region

#Region " ICloneable Members "

        ''' <summary>
        ''' Deep-copies the cells like Column.Clone, so the table's Clone also replaces this list to
        ''' restore sharing.
        ''' </summary>
        Public Function Clone() As Object Implements System.ICloneable.Clone

            Dim newRow As Row
            newRow = MemberwiseClone()

            Dim newCells As TCollection(Of Cell) = New TCollection(Of Cell)
            For Each myCell As Cell In Me.Cells
                newCells.Add(CType(myCell.Clone, Cell))
            Next
            newRow.Cells = newCells

            Return newRow

        End Function

#End Region

    End Class

#End Region

#Region " Class Cell "

    ''' <summary>
    ''' Index is the cell's position in the table's Cells list, RowIndex and ColumnIndex its grid
    ''' position, and Answer the flag set in ApplyValues' hiding step.
    ''' </summary>
    Public Class Cell
        Implements ICloneable

#Region " Declarations "

        Private _index As Integer
        Private _columnIndex As Integer
        Private _rowIndex As Integer
        Private _value As Decimal
        Private _answer As Boolean

#End Region

#Region " Properties "

        Public Property Index() As Integer
            Get
                Return _index
            End Get
            Set(ByVal value As Integer)
                _index = value
            End Set
        End Property

        Public Property ColumnIndex() As Integer
            Get
                Return _columnIndex
            End Get
            Set(ByVal value As Integer)
                _columnIndex = value
            End Set
        End Property

        Public Property RowIndex() As Integer
            Get
                Return _rowIndex
            End Get
            Set(ByVal value As Integer)
                _rowIndex = value
            End Set
        End Property

        Public Property Value() As Decimal
            Get
                Return _value
            End Get
            Set(ByVal value As Decimal)
                _value = value
            End Set
        End Property

        Public Property Answer() As Boolean
            Get
                Return _answer
            End Get
            Set(ByVal value As Boolean)
                _answer = value
            End Set
        End Property

#End Region

#Region " Construction "

        Public Sub New()
            MyBase.New()
        End Sub

#End Region

#Region " ICloneable Members "

        ''' <summary>
        ''' Every field is a value type, so MemberwiseClone gives a fully independent copy.
        ''' </summary>
        Public Function Clone() As Object Implements System.ICloneable.Clone

            Dim newCell As Cell
            newCell = MemberwiseClone()

            Return newCell

        End Function

#End Region

#Region " XML "

        Public Function WriteXml(ByVal writer As XmlTextWriter) As XmlTextWriter

            If Not writer Is Nothing Then

                writer.WriteStartElement("cell")
                ' The value is written with the invariant culture so it reads back the same under
                ' any culture.
                writer.WriteAttributeString("value", Me.Value.ToString(CultureInfo.InvariantCulture))
                ' Answer is converted implicitly to its string form, which ReadXml converts back
                ' the same way.
                writer.WriteAttributeString("answer", Me.Answer)
                writer.WriteEndElement()

            End If

            Return writer

        End Function

        ''' <summary>
        ''' Reads the first attribute as value and the second as answer, so it depends on WriteXml
        ''' writing them in that order.
        ''' </summary>
        Public Sub ReadXml(ByVal iterator As XPathNodeIterator)

            If Not iterator Is Nothing Then

                'Get cell children...
                Dim myIterator As XPathNodeIterator = iterator.Current.SelectChildren(XPathNodeType.Element)

                myIterator.Current.MoveToFirstAttribute()
                ' Files saved before used the current culture, which is tried when the
                ' invariant form does not parse.
                Dim parsedValue As Decimal
                If Decimal.TryParse(myIterator.Current.Value, NumberStyles.Float, CultureInfo.InvariantCulture, parsedValue) Then
                    Me.Value = parsedValue
                Else
                    Me.Value = myIterator.Current.Value
                End If
                myIterator.Current.MoveToNextAttribute()
                Me.Answer = myIterator.Current.Value

                ' Moves the navigator from the attribute back to its element.
                myIterator.Current.MoveToParent()

            End If

        End Sub

#End Region

    End Class

#End Region

End Class
