''' <summary>
''' Holds a square grid of decimal cells for an addition-box puzzle, together with the sum of each
''' row, each column and both diagonals. Build must run first. It creates boxSize + 2 rows and
''' columns and one Cell object per position, and each cell is shared by its Row, its Column and the
''' flat Cells list, where its Index is its row-major position. ApplyValues then gives each cell a
''' random value and marks a share of them with Answer, and CalculateAnswers fills AnswerRow,
''' AnswerColumn and the two diagonal cells from the current values. Clone rebuilds that sharing in
''' the copy, and the XML methods save and restore only the flat Cells list, relying on an earlier
''' Build of the same size.
''' </summary>
Public Class AdditionBoxValuesTable
    Implements ICloneable, IDisposable

#Region " Primary Properties "
    ''' <summary>
    ''' Each Column lists the cells of one grid column from top to bottom, and these are the same
    ''' objects found in Rows and Cells.
    ''' </summary>
    Public Columns As New MyCollections.TCollection(Of AdditionBoxValuesTable.Column)
    Public Rows As New MyCollections.TCollection(Of AdditionBoxValuesTable.Row)
    ''' <summary>
    ''' Flat list in row-major order, where a cell's Index equals its position; Clone and ReadXml
    ''' both depend on that match.
    ''' </summary>
    Public Cells As New MyCollections.TCollection(Of AdditionBoxValuesTable.Cell)
#End Region
#Region " Calculated Properties "
    ''' <summary>
    ''' AnswerColumn holds one cell per row carrying that row's sum, and AnswerRow holds one cell
    ''' per column carrying that column's sum; these cells are separate objects that are not in
    ''' Cells.
    ''' </summary>
    Public AnswerColumn As New AdditionBoxValuesTable.Column
    Public AnswerRow As New AdditionBoxValuesTable.Row
    ''' <summary>
    ''' Each diagonal sum is a single cell, filled by CalculateAnswers.
    ''' </summary>
    Public AnswerDiagonalDown As New AdditionBoxValuesTable.Cell
    Public AnswerDiagonalUp As New AdditionBoxValuesTable.Cell
#End Region

#Region " Methods "
    ''' <summary>
    ''' Clears the three grid lists and builds a (boxSize + 2) by (boxSize + 2) grid, so the default
    ''' boxSize of 4 gives 6 rows, 6 columns and 36 cells.
    ''' </summary>
    Public Sub Build(ByVal boxSize As Integer)
        Me.Columns.Clear()
        Me.Rows.Clear()
        Me.Cells.Clear()

        Dim cellIndex As Integer = 0
        Dim cell As AdditionBoxValuesTable.Cell
        Dim column As AdditionBoxValuesTable.Column
        Dim row As AdditionBoxValuesTable.Row
        ' The range 0 To boxSize + 1 is inclusive, so boxSize + 2 columns are made; the row loop
        ' below does the same.
        For i As Integer = 0 To boxSize + 1
            column = New AdditionBoxValuesTable.Column
            Me.Columns.Add(column)
        Next
        For i As Integer = 0 To boxSize + 1
            row = New AdditionBoxValuesTable.Row
            Me.Rows.Add(row)
        Next
        ' Cells are numbered row by row, so the cell at row r and column c gets Index r *
        ' Columns.Count + c; in a 6 by 6 grid, row 2 column 3 gets Index 15. Each object is added
        ' to its Row, its Column and Cells, so a change made through any one of these views shows
        ' in the others.
        For r As Integer = 0 To Me.Rows.Count - 1
            For c As Integer = 0 To Me.Columns.Count - 1
                cell = New AdditionBoxValuesTable.Cell
                cell.RowIndex = r
                Me.Rows(r).Cells.Add(cell)
                cell.ColumnIndex = c
                Me.Columns(c).Cells.Add(cell)
                cell.Index = cellIndex
                cellIndex += 1
                Me.Cells.Add(cell)
            Next
        Next
        ' One answer cell per column, in column order, so AnswerRow.Cells(c) lines up with column
        ' c; only ColumnIndex is set on these cells.
        For c As Integer = 0 To Me.Columns.Count - 1
            cell = New AdditionBoxValuesTable.Cell
            cell.ColumnIndex = c
            Me.AnswerRow.Cells.Add(cell)
        Next
        ' One answer cell per row, so AnswerColumn.Cells(r) lines up with row r; only RowIndex is
        ' set on these cells.
        For r As Integer = 0 To Me.Rows.Count - 1
            cell = New AdditionBoxValuesTable.Cell
            cell.RowIndex = r
            Me.AnswerColumn.Cells.Add(cell)
        Next
    End Sub
    ''' <summary>
    ''' Must follow Build, because it writes into cells that already exist. Each cell gets an
    ''' integer from GetDistributedRandomInteger, driven by rangeLow, rangeHigh and myDistribution,
    ''' times a multiplier picked at random from the array built from myDecimals. A share of cells
    ''' set by hiddenPercent then gets Answer set to True; this method never sets Answer back to
    ''' False.
    ''' </summary>
    Public Sub ApplyValues(ByVal rangeLow As Integer, _
                           ByVal rangeHigh As Integer, _
                           ByVal hiddenPercent As Integer, _
                           ByVal myRandom As Random, _
                           ByVal myDistribution As Enumerations.DistributionEnumeration, _
                           ByVal myDecimals As String)

        'FORM THE DECIMAL MULTIPLIERS
        Dim decimals() As Decimal = MyMath.Utilities.AcquireDecimalMultipliers(myDecimals, 100)
        Dim myDecimal As Decimal
        Dim numberOfDecimals As Integer
        Dim digitRanges = MyMath.Utilities.SetRanges(rangeLow, rangeHigh)

        'APPLY BASE VALUES (BEFORE DECIMALS)
        Dim baseValue As Decimal
        For Each cell In Me.Cells
            baseValue = MyMath.Utilities.GetDistributedRandomInteger(rangeLow, _
                                                             rangeHigh, _
                                                             myDistribution, _
                                                             digitRanges)
            ' GetRandomCounter100 supplies the index into the multiplier array that
            ' AcquireDecimalMultipliers built with the size argument 100, so each cell can get a
            ' different multiplier.
            myDecimal = decimals(MyMath.Utilities.GetRandomCounter100())
            numberOfDecimals = MyMath.Utilities.GetNumberOfDecimalPlaces(myDecimal)
            ' For example, a base value of 37 with a multiplier of 0.1 stores 3.7.
            cell.Value = baseValue * myDecimal
        Next cell

        'DETERMINE HOW MANY OF THE CELLS WILL BE HIDDEN
        Dim total As Integer = Me.Columns.Count * Me.Rows.Count
        ' total equals Cells.Count because Build makes every row span every column; each cell's
        ' scrambled integer serves as its random rank.
        Dim scrambled As MyCollections.TCollection(Of Integer) = MyMath.Utilities.GetScrambledIntegers(total)
        Dim multiplier As Single
        ' hiddenPercent is a code from 0 to 7 that maps to the fractions 0.1 to 0.8. Any other
        ' value leaves multiplier at 0, which makes the threshold -1.
        Select Case hiddenPercent
            Case 0 : multiplier = 0.1
            Case 1 : multiplier = 0.2
            Case 2 : multiplier = 0.3
            Case 3 : multiplier = 0.4
            Case 4 : multiplier = 0.5
            Case 5 : multiplier = 0.6
            Case 6 : multiplier = 0.7
            Case 7 : multiplier = 0.8
        End Select
        For i As Integer = 0 To Cells.Count - 1
            ' A cell is marked when its rank falls below total * multiplier - 1. With 36 cells and
            ' code 2 the limit is 36 * 0.3 - 1 = 9.8, so ranks 0 through 9 pass; that is 10 cells
            ' when the scrambled values are 0 to 35, each once.
            If scrambled(i) < total * multiplier - 1 Then
                Me.Cells(i).Answer = True
            End If
        Next
    End Sub
    ''' <summary>
    ''' Recomputes every answer from the current cell values, so it must run after values are
    ''' applied or loaded. It reads the grid through both Rows and Columns, which gives the same
    ''' result because both hold the same cell objects. The down diagonal uses Rows(c).Cells(c),
    ''' which relies on the square grid that Build makes.
    ''' </summary>
    Public Sub CalculateAnswers()
        Dim total As Decimal
        ' Column sums: AnswerRow.Cells(c) gets the total of column c, read down every row.
        For c As Integer = 0 To Me.Columns.Count - 1
            total = 0
            For r As Integer = 0 To Me.Rows.Count - 1
                total += Me.Rows(r).Cells(c).Value
            Next
            Me.AnswerRow.Cells(c).Value = total
        Next
        ' Row sums: Columns(c).Cells(r) is the same object as Rows(r).Cells(c), so
        ' AnswerColumn.Cells(r) gets the total across row r.
        For r As Integer = 0 To Me.Rows.Count - 1
            total = 0
            For c As Integer = 0 To Me.Columns.Count - 1
                total += Me.Columns(c).Cells(r).Value
            Next
            Me.AnswerColumn.Cells(r).Value = total
        Next
        total = 0
        For c As Integer = 0 To Me.Columns.Count - 1
            total += Me.Rows(c).Cells(c).Value
        Next
        Me.AnswerDiagonalDown.Value = total

        total = 0
        ' The up diagonal runs from bottom-left to top-right; in a 6 by 6 grid it adds row 5
        ' column 0, then row 4 column 1, and so on up to row 0 column 5.
        Dim rowIndex As Integer = Me.Rows.Count - 1
        For c As Integer = 0 To Me.Columns.Count - 1
            total += Me.Rows(rowIndex).Cells(c).Value
            rowIndex -= 1
        Next
        Me.AnswerDiagonalUp.Value = total
    End Sub
#End Region

#Region " ICloneable Interface "
    ''' <summary>
    ''' MemberwiseClone alone would leave the copy sharing every list and cell with the original, so
    ''' the lists are replaced. Cells is deep-copied first, and then each copied Row and Column is
    ''' refilled with the new cells found through cell.Index, which keeps the
    ''' one-object-per-position sharing in the copy. This relies on each cell's Index matching its
    ''' position in Cells.
    ''' </summary>
    Public Function Clone() As Object Implements System.ICloneable.Clone
        Dim newObject As AdditionBoxValuesTable = CType(MemberwiseClone(), AdditionBoxValuesTable)
        Dim newCells As New MyCollections.TCollection(Of AdditionBoxValuesTable.Cell)
        For Each cell As AdditionBoxValuesTable.Cell In Me.Cells
            newCells.Add(CType(cell.Clone(), AdditionBoxValuesTable.Cell))
        Next
        newObject.Cells = newCells
        Dim newColumns As New MyCollections.TCollection(Of AdditionBoxValuesTable.Column)
        For Each column As AdditionBoxValuesTable.Column In Me.Columns
            Dim newColumn As AdditionBoxValuesTable.Column = CType(column.Clone(), AdditionBoxValuesTable.Column)
            ' The cell copies that Column.Clone made are discarded here and replaced with
            ' references into newCells, so the copy's Columns and Cells point to the same objects.
            newColumn.Cells = New MyCollections.TCollection(Of AdditionBoxValuesTable.Cell)
            For Each cell As AdditionBoxValuesTable.Cell In column.Cells
                newColumn.Cells.Add(newCells(cell.Index))
            Next
            newColumns.Add(newColumn)
        Next
        newObject.Columns = newColumns
        Dim newRows As New MyCollections.TCollection(Of AdditionBoxValuesTable.Row)
        For Each row As AdditionBoxValuesTable.Row In Me.Rows
            Dim newRow As AdditionBoxValuesTable.Row = CType(row.Clone(), AdditionBoxValuesTable.Row)
            newRow.Cells = New MyCollections.TCollection(Of AdditionBoxValuesTable.Cell)
            For Each cell As AdditionBoxValuesTable.Cell In row.Cells
                newRow.Cells.Add(newCells(cell.Index))
            Next
            newRows.Add(newRow)
        Next
        newObject.Rows = newRows
        ' The answer lines and diagonal cells get independent copies; their cells are not in
        ' Cells, so they need no remapping.
        newObject.AnswerColumn = CType(Me.AnswerColumn.Clone(), AdditionBoxValuesTable.Column)
        newObject.AnswerRow = CType(Me.AnswerRow.Clone(), AdditionBoxValuesTable.Row)
        newObject.AnswerDiagonalDown = CType(Me.AnswerDiagonalDown.Clone(), AdditionBoxValuesTable.Cell)
        newObject.AnswerDiagonalUp = CType(Me.AnswerDiagonalUp.Clone(), AdditionBoxValuesTable.Cell)
        Return newObject
    End Function
#End Region

#Region " File Functionality "
    ''' <summary>
    ''' Writes one valuesTable element holding a cell element for each entry of Cells, in index
    ''' order. Rows, columns and answers are not written; AdditionBoxValueSet.ReadXml rebuilds them
    ''' with Build and CalculateAnswers. A writer of Nothing is returned with nothing written.
    ''' </summary>
    Public Function WriteXml(ByVal writer As System.Xml.XmlTextWriter) As System.Xml.XmlTextWriter
        If writer IsNot Nothing Then
            writer.WriteStartElement("valuesTable")
            For Each cell In Me.Cells
                cell.WriteXml(writer)
            Next
            writer.WriteEndElement()
        End If
        Return writer
    End Function
    ''' <summary>
    ''' Matches child elements to Cells purely by order, so Build must already have made at least as
    ''' many cells as there are saved cell elements. Values land in row-major order, the same order
    ''' WriteXml used, and the answers are not recomputed here.
    ''' </summary>
    Public Sub ReadXml(ByVal iterator As System.Xml.XPath.XPathNodeIterator)
        If iterator IsNot Nothing Then
            Dim indexValue As Integer
            Dim iteratorCurrent = iterator.Current.SelectChildren(System.Xml.XPath.XPathNodeType.Element)
            If iteratorCurrent.Count > 0 Then
                While iteratorCurrent.MoveNext()
                    Me.Cells(indexValue).ReadXml(iteratorCurrent)
                    indexValue += 1
                End While
            End If
        End If
    End Sub
#End Region

#Region " IDisposable Interface "
    Private disposedValue As Boolean = False        ' To detect redundant calls
    ''' <summary>
    ''' Disposes the three grid lists and the four answer objects on the first call; later calls
    ''' skip the work because disposedValue is already True.
    ''' </summary>
    Protected Overridable Sub Dispose(ByVal disposing As Boolean)
        If Not Me.disposedValue Then
            If disposing Then
                Me.Cells.Dispose()
                Me.Columns.Dispose()
                Me.Rows.Dispose()
                Me.AnswerColumn.Dispose()
                Me.AnswerRow.Dispose()
                Me.AnswerDiagonalDown.Dispose()
                Me.AnswerDiagonalUp.Dispose()
            End If
        End If
        Me.disposedValue = True
    End Sub
    Public Sub Dispose() Implements IDisposable.Dispose
        Dispose(True)       ' Do not change this code.  
        GC.SuppressFinalize(Me)
    End Sub
#End Region

#Region " Column "
    ''' <summary>
    ''' A view of one grid column; in a built table its cells are shared with the owning table.
    ''' </summary>
    Public Class Column
        Implements ICloneable, IDisposable
        Public Property Cells() As New MyCollections.TCollection(Of AdditionBoxValuesTable.Cell)

#Region " ICloneable Interface "
        ''' <summary>
        ''' Copies each cell, so a cloned Column is detached from the table's cells until
        ''' AdditionBoxValuesTable.Clone swaps in the shared copies.
        ''' </summary>
        Public Function Clone() As Object Implements System.ICloneable.Clone
            Dim newObject As AdditionBoxValuesTable.Column = CType(MemberwiseClone(), AdditionBoxValuesTable.Column)
            Dim newCells As New MyCollections.TCollection(Of AdditionBoxValuesTable.Cell)
            For Each cell As AdditionBoxValuesTable.Cell In Me.Cells
                newCells.Add(CType(cell.Clone(), AdditionBoxValuesTable.Cell))
            Next
            newObject.Cells = newCells
            Return newObject
        End Function
#End Region

#Region " IDisposable Interface "
        Private disposedValue As Boolean = False        ' To detect redundant calls
        Protected Overridable Sub Dispose(ByVal disposing As Boolean)
            If Not Me.disposedValue Then
                If disposing Then
                    ' _cells is the backing field of the auto-implemented Cells property.
                    Me._cells.Dispose()
                End If
            End If
            Me.disposedValue = True
        End Sub
        Public Sub Dispose() Implements IDisposable.Dispose
            Dispose(True)
            GC.SuppressFinalize(Me)
        End Sub
#End Region

    End Class
#End Region
#Region " Row "
    Public Class Row
        Implements ICloneable, IDisposable

        Public Property Cells() As New MyCollections.TCollection(Of AdditionBoxValuesTable.Cell)

#Region " ICloneable Interface "
        ''' <summary>
        ''' Works like Column.Clone: each cell is copied, and the table's Clone later replaces these
        ''' copies with shared ones.
        ''' </summary>
        Public Function Clone() As Object Implements System.ICloneable.Clone
            Dim newObject As AdditionBoxValuesTable.Row = CType(MemberwiseClone(), AdditionBoxValuesTable.Row)
            Dim newCells As New MyCollections.TCollection(Of AdditionBoxValuesTable.Cell)
            For Each cell As AdditionBoxValuesTable.Cell In Me.Cells
                newCells.Add(CType(cell.Clone(), AdditionBoxValuesTable.Cell))
            Next
            newObject.Cells = newCells
            Return newObject
        End Function
#End Region

#Region " IDisposable Interface "
        Private disposedValue As Boolean = False        ' To detect redundant calls
        Protected Overridable Sub Dispose(ByVal disposing As Boolean)
            If Not Me.disposedValue Then
                If disposing Then
                    Me._cells.Dispose()
                End If
            End If
            Me.disposedValue = True
        End Sub
        Public Sub Dispose() Implements IDisposable.Dispose
            Dispose(True)
            GC.SuppressFinalize(Me)
        End Sub
#End Region

    End Class
#End Region
#Region " Cell "
    ''' <summary>
    ''' One grid position; Build sets Index, RowIndex and ColumnIndex on grid cells, while answer
    ''' cells carry only RowIndex or only ColumnIndex.
    ''' </summary>
    Public Class Cell
        Implements ICloneable, IDisposable

        Public Property Index() As Integer

        Public Property ColumnIndex() As Integer

        Public Property RowIndex() As Integer

        Public Property Value() As Decimal

        ''' <summary>
        ''' Set to True by ApplyValues for the share of cells chosen through hiddenPercent.
        ''' </summary>
        Public Property Answer() As Boolean

#Region " ICloneable Interface "
        ''' <summary>
        ''' A shallow copy is a full copy here, because every field is a value type.
        ''' </summary>
        Public Function Clone() As Object Implements System.ICloneable.Clone
            Return MemberwiseClone()
        End Function
#End Region

#Region " File Functionality "
        ''' <summary>
        ''' Writes value before answer, and ReadXml reads the attributes by position, so this order
        ''' must be kept.
        ''' </summary>
        Public Function WriteXml(ByVal writer As System.Xml.XmlTextWriter) As System.Xml.XmlTextWriter
            If writer IsNot Nothing Then
                writer.WriteStartElement("cell")
                ' The value is written with the invariant culture so it reads back the same under
                ' any culture. CStr on a Boolean gives True or False, which CBool reads back.
                writer.WriteAttributeString("value", Me.Value.ToString(Globalization.CultureInfo.InvariantCulture))
                writer.WriteAttributeString("answer", CStr(Me.Answer))
                writer.WriteEndElement()
            End If
            Return writer
        End Function
        Public Sub ReadXml(ByVal iterator As System.Xml.XPath.XPathNodeIterator)
            If iterator IsNot Nothing Then
                Dim iteratorCurrent = iterator.Current.SelectChildren(System.Xml.XPath.XPathNodeType.Element)
                ' Moves to the first attribute, which WriteXml always makes the value attribute.
                iteratorCurrent.Current.MoveToFirstAttribute()
                ' Files saved before used the current culture, which is tried when the invariant
                ' form does not parse.
                If Not Decimal.TryParse(iteratorCurrent.Current.Value, Globalization.NumberStyles.Float, Globalization.CultureInfo.InvariantCulture, Me.Value) Then
                    Me.Value = CDec(iteratorCurrent.Current.Value)
                End If
                iteratorCurrent.Current.MoveToNextAttribute()
                ' The second attribute is answer, read back with CBool from the True or False text
                ' written by CStr.
                Me.Answer = CBool(iteratorCurrent.Current.Value)
                ' Returns from the attribute to the element.
                iteratorCurrent.Current.MoveToParent()
            End If
        End Sub
#End Region

#Region " IDisposable Interface "
        Private disposedValue As Boolean = False        ' To detect redundant calls
        ''' <summary>
        ''' Cell owns nothing disposable, so this only records that Dispose has run.
        ''' </summary>
        Protected Overridable Sub Dispose(ByVal disposing As Boolean)
            If Not Me.disposedValue Then
                If disposing Then
                End If
            End If
            Me.disposedValue = True
        End Sub
        Public Sub Dispose() Implements IDisposable.Dispose
            Dispose(True)
            GC.SuppressFinalize(Me)
        End Sub
#End Region

    End Class
#End Region

End Class
