''' <summary>
''' Dialog that shows one values table as a grid of text boxes. Cell 0 shows the multiplication
''' sign, and products are recalculated whenever focus leaves a box.
''' </summary>
Public Class TableDrillMultiplicationEditor

    ' Declare the columns and rows for the table.
    Private _valuesTable As MyMath.ValuesTable
    Public Property ValuesTable() As MyMath.ValuesTable
        Get
            Return _valuesTable
        End Get
        Set(ByVal value As MyMath.ValuesTable)
            _valuesTable = value
        End Set
    End Property

    Public Sub New(ByVal valuesTable As MyMath.ValuesTable)
        InitializeComponent()

        ' Assign the values table.
        Me.ValuesTable = valuesTable

        ' Setup the table layout.
        Setup(valuesTable)
    End Sub

    ''' <summary>
    ''' Controls(1) is the first header cell to the right of the sign. A zero-length selection
    ''' leaves the caret at the start instead of highlighting the text.
    ''' </summary>
    Private Sub MyEditor_Activated(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Activated
        ' Give the defined textbox the focus.
        Dim TextBox As TableDrillTextBox = TryCast(tblLayout.Controls(1), TableDrillTextBox)
        If TextBox IsNot Nothing Then
            TextBox.Focus()
            TextBox.SelectionStart = 0
            TextBox.SelectionLength = 0
        End If
    End Sub

    Private Sub Setup(ByVal valuesTable As MyMath.ValuesTable)
        ' Setup the table.
        Dim row, column, cell, cellLow As Integer
        Dim textBoxCurrent As TableDrillTextBox

        tblLayout.SuspendLayout()

        tblLayout.ColumnStyles.Clear()
        tblLayout.RowStyles.Clear()

        ' Set the column quantity and width.
        tblLayout.ColumnCount = valuesTable.Columns

        For column = 0 To tblLayout.ColumnCount - 1
            tblLayout.ColumnStyles.Add(New ColumnStyle(SizeType.Absolute, 30))
        Next
        ' Each column is 30 pixels plus one, with one more at the edge. For example, 11 columns
        ' give 342 pixels and a form 412 wide. Four or fewer columns keep the 200-pixel minimum.
        tblLayout.Width = (tblLayout.ColumnCount * 31) + 1

        ' Resize the table in case we need to.
        If tblLayout.Width + 70 > 200 Then
            Me.Width = tblLayout.Width + 70
        Else
            Me.Width = 200
        End If

        ' Set the row quantity and height.
        tblLayout.RowCount = valuesTable.Rows

        For row = 0 To tblLayout.RowCount - 1
            tblLayout.RowStyles.Add(New RowStyle(SizeType.Absolute, 20))
        Next
        ' Rows use the same scheme at 20 pixels each. For example, 11 rows give 232 pixels and a
        ' form 372 high.
        tblLayout.Height = (tblLayout.RowCount * 21) + 1

        ' Resize the table in case we need to.
        Me.Height = tblLayout.Height + 140

        ' Position the textboxes.
        For row = 0 To tblLayout.RowCount - 1
            For column = 0 To tblLayout.ColumnCount - 1

                ' Create the textboxes.
                textBoxCurrent = New TableDrillTextBox(column, row, cell)
                textBoxCurrent.Text = valuesTable.Cells(cell).Value
                AddHandler textBoxCurrent.KeyPress, AddressOf TextBox_KeyPress
                AddHandler textBoxCurrent.Leave, AddressOf MyTextBox_Leave
                Me.tblLayout.Controls.Add(textBoxCurrent, column, row)

                ' Increment the cell.
                cell = cell + 1
            Next
        Next

        ' Set the correct properties.
        For row = 1 To tblLayout.RowCount - 1
            ' Index of this row's first cell, which holds the row's multiplier.
            cellLow = row * tblLayout.ColumnCount
            textBoxCurrent = TryCast(tblLayout.Controls(cellLow), TableDrillTextBox)

            If textBoxCurrent IsNot Nothing Then
                ' Set the textbox to be editable.
                textBoxCurrent.ReadOnly = False
                textBoxCurrent.ForeColor = Color.Black
                textBoxCurrent.TabStop = True
            End If
        Next

        For column = 1 To tblLayout.ColumnCount
            textBoxCurrent = TryCast(tblLayout.Controls(column), TableDrillTextBox)
            If textBoxCurrent IsNot Nothing Then
                ' Set the textbox to be editable.
                textBoxCurrent.ReadOnly = False
                textBoxCurrent.ForeColor = Color.Black
                textBoxCurrent.TabStop = True
            End If
        Next

        ' This is set after the loop, so the sign replaces the value text of cell 0.
        textBoxCurrent = TryCast(tblLayout.Controls(0), TableDrillTextBox)
        If textBoxCurrent IsNot Nothing Then
            ' Set the 1, 1 textbox.
            textBoxCurrent.Text = My.Resources.SymbolMultiplication
            textBoxCurrent.ForeColor = Color.Black
        End If

        tblLayout.ResumeLayout()

        ' Pause to make sure the events get through..
        Utilities.PauseForEvents(50)
    End Sub

    Public Function UpdateValuesTable() As MyMath.ValuesTable
        Dim cell As Integer
        Dim column As Integer
        Dim row As Integer
        Dim TextBox As TableDrillTextBox
        Dim value As Integer

        Try
            ' Go through and update the displayed values.
            For row = 0 To tblLayout.RowCount - 1
                For column = 0 To tblLayout.ColumnCount - 1
                    TextBox = TryCast(tblLayout.Controls(cell), TableDrillTextBox)
                    ' A blank box, or one whose text is not an Integer (such as a pasted 9e9), leaves
                    ' the cell's previous value in place.
                    If TextBox IsNot Nothing Then

                        ' Set the value.
                        If TextBox.Text.Trim <> String.Empty AndAlso Integer.TryParse(TextBox.Text, value) Then
                            ' Writes straight into the ValuesTable given to the constructor, so
                            ' the caller's table changes in place.
                            ValuesTable.Cells(cell).Value = value
                        End If
                    End If

                    ' Increment the cell.
                    cell = cell + 1
                Next
            Next

            Return ValuesTable

        Catch ex As IndexOutOfRangeException
            ' On an index error the caller gets Nothing instead of the table.
            Exceptions.Handle(ex)
            Return Nothing

        Finally

        End Try
    End Function

    Private Sub TextBox_KeyPress(ByVal sender As Object, ByVal e As KeyPressEventArgs)
        ' Because this is always True, the tests reduce to IsNumber and IsControl. Digits and
        ' control keys such as Backspace pass, and every other character, including a minus sign,
        ' is swallowed.
        Dim AllowOnlyNumbers As Boolean = True

        ' Allow only numbers.
        If AllowOnlyNumbers = Char.IsNumber(e.KeyChar) Then
            e.Handled = False
        ElseIf AllowOnlyNumbers = Char.IsControl(e.KeyChar) Then
            e.Handled = False
        Else
            e.Handled = True
        End If
    End Sub
    Private Sub MyTextBox_Leave(ByVal sender As Object, ByVal e As EventArgs)
        Dim TableTextBox As TableDrillTextBox = CType(sender, TableDrillTextBox)
        Dim value As Integer

        ' Outside cell 0, which keeps its sign, text that is not a whole Integer, including an empty box, becomes "0" so that
        ' CalculateAnswers can convert every header.
        If TableTextBox IsNot tblLayout.Controls(0) AndAlso Not Integer.TryParse(TableTextBox.Text, value) Then
            TableTextBox.Text = 0
        End If

        ' Calculate the answers in the table.
        CalculateAnswers()
    End Sub
    ''' <summary>
    ''' Rebuilds every product from the headers. For example, multiplicand 3 and multiplier 4 put 12
    ''' in their shared cell.
    ''' </summary>
    Private Sub CalculateAnswers()
        ' Finds out if the answer is correct.
        Dim cell As Integer
        Dim column As Integer
        Dim multiplicand As Integer
        Dim multiplier As Integer
        Dim row As Integer
        Dim TextBox As TableDrillTextBox

        ' Cycle through the table.
        For row = 1 To tblLayout.RowCount - 1
            ' Get the multiplier.
            cell = row * tblLayout.ColumnCount
            TextBox = TryCast(tblLayout.Controls(cell), TableDrillTextBox)
            If TextBox IsNot Nothing Then
                multiplier = CType(TextBox.Text, Integer)
            End If

            For column = 1 To tblLayout.ColumnCount - 1
                ' Get the multiplicand.
                TextBox = TryCast(tblLayout.Controls(column), TableDrillTextBox)
                If TextBox IsNot Nothing Then
                    multiplicand = CType(TextBox.Text, Integer)
                End If

                ' Get the expected answer.
                TextBox = TryCast(tblLayout.Controls(column + cell), TableDrillTextBox)
                ' Index arithmetic: with 11 columns, row 2's multiplier is cell 22 and its product
                ' for column 3 is cell 25.
                TextBox.Text = multiplicand * multiplier
            Next
        Next
    End Sub

End Class
