''' <summary>
''' Editing dialog for one values table. Row 0 holds the minuends, column 0 the subtrahends, cell 0
''' the symbol, and the other cells hold the answers, which are recalculated whenever a box loses
''' focus.
''' </summary>
Public Class TableDrillSubtractionEditor

#Region " Members "
    Public Property ValuesTable As MyMath.ValuesTable
#End Region

#Region " Public "
    ''' <summary>
    ''' ValuesTable keeps the passed object itself. UpdateValuesTable writes into that same object.
    ''' </summary>
    Public Sub New(ByVal valuesTable As MyMath.ValuesTable)
        ' This call is required by the designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        Me.ValuesTable = valuesTable

        'Set up the table layout in this form
        'The tblLayout instance is added inside the groupbox container.
        Setup(valuesTable)
    End Sub
    ''' <summary>
    ''' Set the focus on to the first editable cell.
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub MyEditor_Activated(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Activated
        ' Controls(1) is row 0, column 1, the first minuend, because cells are added row by row.
        Dim txtbx As TableDrillTextBox = TryCast(tblLayout.Controls(1), TableDrillTextBox)
        If Not txtbx Is Nothing Then
            txtbx.Focus()
            txtbx.SelectionStart = 0
            txtbx.SelectionLength = 0
        End If
    End Sub
    Private Sub Setup(ByVal valuesTable As MyMath.ValuesTable)
        'IMPORTANT: Clear the Column AND the Row Style collections FIRST, so that they are not expanded
        'unnecessarily.
        tblLayout.SuspendLayout()
        tblLayout.ColumnStyles.Clear()
        tblLayout.RowStyles.Clear()

        'set the proper size and coordinates
        tblLayout.ColumnCount = valuesTable.Columns
        Dim ct1, colCt, rowCt, colIndex, cellCt As Integer
        For ct1 = 0 To tblLayout.ColumnCount - 1
            'NOTE: Minimum column width is 30, otherwise the text won't fit even when centered.
            tblLayout.ColumnStyles.Add(New ColumnStyle(SizeType.Absolute, 30))
        Next ct1

        'Work on the width first
        tblLayout.Width = (tblLayout.ColumnCount * 31) + 1
        'Set the form Width based on the sum of the Table layout Width + the margin space
        If (tblLayout.Width + 70) > 200 Then
            ' Each column takes 31 plus 1 overall. For example, 5 columns make the table 156 wide
            ' and the form 226. With 3 columns the table is 94, and 94 + 70 = 164 is below the
            ' minimum, so the form stays 200.
            Me.Width = tblLayout.Width + 70
        Else
            'Otherwise the minimum width with margins = 200
            Me.Width = 200
        End If

        'Height: set the row count and the row heights
        tblLayout.RowCount = valuesTable.Rows
        Dim ct2 As Integer
        For ct2 = 0 To tblLayout.RowCount - 1
            ' Each row takes 21 plus 1, and the form adds 140. For example, 4 rows make the table
            ' 85 high and the form 225.
            tblLayout.RowStyles.Add(New RowStyle(SizeType.Absolute, 20))
        Next ct2

        'Set the Height.
        tblLayout.Height = (tblLayout.RowCount * 21) + 1

        'NOTE: This form places the TableLayoutPanel INSIDE the GroupBox, so the margins include the groupbox
        'around the table and the buttons below it.
        Me.Height = tblLayout.Height + 140

        'Now add the cells
        For rowCt = 0 To tblLayout.RowCount - 1
            For colCt = 0 To tblLayout.ColumnCount - 1
                ' colIndex runs across all cells row by row, so the control index equals the
                ' values-table cell index: row * ColumnCount + column. Every loop below relies on
                ' this.
                Dim txtbx As TableDrillTextBox = New TableDrillTextBox(colCt, rowCt, colIndex)
                txtbx.Text = valuesTable.Cells(colIndex).Value
                AddHandler txtbx.KeyPress, AddressOf MyTextBox_KeyPress
                AddHandler txtbx.Leave, AddressOf MyTextBox_Leave
                tblLayout.Controls.Add(txtbx, colCt, rowCt)
                colIndex += 1
            Next colCt
        Next rowCt

        'NOTE: The numbers need to have ReadOnly be False, the Color black, and the TabStop be True. All other Textboxes
        'should have the opposite settings. TabStops are important so that the tabindex order works.

        'Set the side numbers first
        For rowCt = 1 To tblLayout.RowCount - 1
            ' This is the column 0 cell of the row, the subtrahend. For example, with 4 columns,
            ' row 2 is index 8.
            cellCt = rowCt * tblLayout.ColumnCount
            Dim txtbx As TableDrillTextBox = TryCast(tblLayout.Controls(cellCt), TableDrillTextBox)
            If Not txtbx Is Nothing Then
                txtbx.ReadOnly = False
                txtbx.ForeColor = Color.Black
                txtbx.TabStop = True
            End If
        Next rowCt

        'Set the top numbers second
        For colCt = 1 To tblLayout.ColumnCount - 1
            Dim txtbx As TableDrillTextBox = TryCast(tblLayout.Controls(colCt), TableDrillTextBox)
            If Not txtbx Is Nothing Then
                txtbx.ReadOnly = False
                txtbx.ForeColor = Color.Black
                txtbx.TabStop = True
            End If
        Next colCt

        'Set the Symbol next
        Dim txtSymbl As TableDrillTextBox = TryCast(tblLayout.Controls(0), TableDrillTextBox)
        If Not txtSymbl Is Nothing Then
            txtSymbl.Text = My.Resources.SymbolSubtraction
            txtSymbl.ForeColor = Color.Black
        End If

        'All else is expected to be ReadOnly = True, Color Black, and TabStop = False.

        'Clean up and redraw
        tblLayout.ResumeLayout()
        Utilities.PauseForEvents(50)
    End Sub
    ''' <summary>
    ''' Copies Integer text back into ValuesTable using the same row-major index. Blank boxes, and
    ''' boxes whose text is not an Integer (such as a pasted 9e9), keep their previous values.
    ''' Returns Nothing on IndexOutOfRangeException, which Edit treats as failure.
    ''' </summary>
    Public Function UpdateValuesTable() As MyMath.ValuesTable
        Dim cellCt As Integer
        Try
            'Generate the corresponding value in the values table for each cell
            Dim colCt As Integer
            Dim rowCt As Integer
            Dim txtbx As TableDrillTextBox
            Dim value As Integer
            Try
                For rowCt = 0 To tblLayout.RowCount - 1
                    For colCt = 0 To tblLayout.ColumnCount - 1
                        txtbx = TryCast(tblLayout.Controls(cellCt), TableDrillTextBox)
                        If Not txtbx Is Nothing AndAlso txtbx.Text.Trim <> String.Empty AndAlso Integer.TryParse(txtbx.Text, value) Then
                            Me.ValuesTable.Cells(cellCt).Value = value
                        End If
                        cellCt += 1
                    Next colCt
                Next rowCt

                Return Me.ValuesTable
            Catch ex As IndexOutOfRangeException
                Exceptions.Handle(ex)
                Return Nothing
            End Try
        Finally
        End Try
    End Function
    Private Sub MyTextBox_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs)
        Select Case True
            ' Only number characters and control keys such as Backspace get through. A minus sign
            ' is rejected, so negative values cannot be typed here.
            Case Char.IsNumber(e.KeyChar)
                e.Handled = False
            Case Char.IsControl(e.KeyChar)
                e.Handled = False
            Case Else
                e.Handled = True
        End Select
    End Sub
    Private Sub MyTextBox_Leave(ByVal sender As Object, ByVal e As System.EventArgs)
        Dim txtbx As TableDrillTextBox = CType(sender, TableDrillTextBox)
        Dim val As Integer = 0
        ' Outside cell 0, which keeps its sign, text that does not parse, including an empty box,
        ' becomes 0 so the CInt calls in CalculateAnswers get a number.
        If txtbx IsNot tblLayout.Controls(0) AndAlso Int32.TryParse(txtbx.Text, val) = False Then
            txtbx.Text = 0
        End If

        'Calculate the answers
        CalculateAnswers()
    End Sub
    ''' <summary>
    ''' The answer at (row, column) is that column's top number minus that row's side number. For
    ''' example, 15 - 7 = 8. Only cells with both row and column at 1 or above are rewritten.
    ''' </summary>
    Private Sub CalculateAnswers()
        Dim cellCt As Integer
        Dim subtrahend As Integer
        Dim minuend As Integer
        Dim txtbx As TableDrillTextBox
        Dim rowCt As Integer
        Dim colCt As Integer
        For rowCt = 1 To tblLayout.RowCount - 1
            cellCt = rowCt * tblLayout.ColumnCount
            txtbx = TryCast(tblLayout.Controls(cellCt), TableDrillTextBox)
            If Not txtbx Is Nothing Then
                subtrahend = CInt(txtbx.Text)
            End If
            For colCt = 1 To tblLayout.ColumnCount - 1
                txtbx = TryCast(tblLayout.Controls(colCt), TableDrillTextBox)
                If Not txtbx Is Nothing Then
                    minuend = CInt(txtbx.Text)
                End If
                txtbx = TryCast((tblLayout.Controls(colCt + cellCt)), TableDrillTextBox)
                txtbx.Text = minuend - subtrahend
            Next
        Next
    End Sub
#End Region

End Class
