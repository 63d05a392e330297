Imports ZallaLor.MathResourceStudio5.MyMath

''' <summary>
''' Dialog that edits one ValuesTable. Controls are added row by row, so a cell's control index is
''' row × ColumnCount + column. For example, with 4 columns, row 2 starts at index 8.
''' </summary>
Public Class TableDrillAdditionEditor

#Region "Properties"
    Public Property ValuesTable() As ValuesTable
#End Region

#Region "Constructor"
    ''' <summary>
    ''' Assigns the valuesTable object to the form's valuesTable object.
    ''' </summary>
    ''' <param name="valuesTable"></param>
    ''' <remarks></remarks>
    Public Sub New(ByVal valuesTable As ValuesTable)

        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        Me.ValuesTable = valuesTable

        ' Setup the Layout Table
        Setup(valuesTable)
    End Sub

#End Region

    Private Sub MyEditor_Activated(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Activated
        ' Index 1 is the first column header value, the first editable cell, so focus starts
        ' there.
        Dim textBox As TableDrillTextBox = TryCast(tblLayout.Controls(1), TableDrillTextBox)

        If Not textBox Is Nothing Then
            textBox.Focus()
            textBox.SelectionStart = 0
            textBox.SelectionLength = 0
        End If
    End Sub

    ''' <summary>
    ''' Build the Layout Table with data table values.
    ''' </summary>
    ''' <param name="valuesTable"></param>
    ''' <remarks></remarks>
    Private Sub Setup(ByVal valuesTable As ValuesTable)
        ' Add the values to the table.
        tblLayout.SuspendLayout()
        tblLayout.ColumnStyles.Clear() ' Columns
        tblLayout.RowStyles.Clear() ' Rows
        Dim c, r As Integer
        Dim i As Integer
        Dim textBox As TableDrillTextBox

        ' Set the Columns
        tblLayout.ColumnCount = valuesTable.Columns

        ' Add the ColumnStyles to the table
        For c = 0 To tblLayout.ColumnCount - 1
            tblLayout.ColumnStyles.Add(New ColumnStyle(SizeType.Absolute, 30))
        Next
        ' Add padding between each column.
        tblLayout.Width = (tblLayout.ColumnCount * 31) + 1
        ' Check if minimum width is greater than the table width.
        If (tblLayout.Width + 70) > 200 Then
            ' Each 30-pixel column takes 31 pixels with padding. Six columns give a 187-pixel
            ' table and a 257-pixel form. Up to 4 columns the 200-pixel minimum applies (4 give
            ' 125 + 70 = 195).
            Me.Width = (tblLayout.Width + 70)
        Else
            Me.Width = 200
        End If

        ' Set the Rows
        tblLayout.RowCount = valuesTable.Rows

        ' Add the RowStyles to the table
        For r = 0 To tblLayout.RowCount - 1
            tblLayout.RowStyles.Add(New RowStyle(SizeType.Absolute, 20))
        Next
        ' Add padding between each row and resize the group box accordingly.
        tblLayout.Height = (tblLayout.RowCount * 21) + 1
        ' Each row takes 21 pixels. Six rows give a 127-pixel table and a 267-pixel form.
        Me.Height = tblLayout.Height + 140

        ' Add the TextBoxes to the table with text, color, alignment, etc.
        For r = 0 To tblLayout.RowCount - 1
            For c = 0 To tblLayout.ColumnCount - 1
                textBox = New TableDrillTextBox(c, r, i)
                textBox.Text = CStr(valuesTable.Cells(i).Value)
                AddHandler textBox.KeyPress, AddressOf MyTextBox_KeyPress
                AddHandler textBox.Leave, AddressOf MyTextBox_Leave
                tblLayout.Controls.Add(textBox, c, r)
                i += 1
            Next
        Next

        ' Make the Row Values editable.
        For r = 1 To tblLayout.RowCount - 1
            ' Row headers sit in column 0 from row 1 down. Body cells stay read-only because only
            ' the sums go there.
            i = (r * tblLayout.ColumnCount) ' First Column of each Row
            textBox = TryCast(tblLayout.Controls(i), TableDrillTextBox)
            If Not textBox Is Nothing Then
                textBox.ReadOnly = False
                textBox.ForeColor = Color.Black
                textBox.TabStop = True
            End If
        Next

        ' Make the Column Values editable.
        For c = 1 To tblLayout.ColumnCount
            textBox = TryCast(tblLayout.Controls(c), TableDrillTextBox)
            If Not textBox Is Nothing Then
                textBox.ReadOnly = False
                textBox.ForeColor = Color.Black
                textBox.TabStop = True
            End If
        Next

        ' Initialize operator
        textBox = TryCast(tblLayout.Controls(0), TableDrillTextBox)
        If Not textBox Is Nothing Then
            ' The corner cell shows the operator symbol rather than a number, which is why the sum
            ' loops start at index 1.
            textBox.Text = My.Resources.SymbolAddition
            textBox.ForeColor = Color.Black
        End If

        tblLayout.ResumeLayout()

        ' Pause to show changes.
        Utilities.PauseForEvents(50)
    End Sub

    ''' <summary>
    ''' Return the updated value table.
    ''' </summary>
    ''' <returns>ValuesTable</returns>
    ''' <remarks></remarks>
    Public Function UpdateValuesTable() As ValuesTable
        ' Write the values from the GUI back to the ValuesTable object from which it was created.
        Dim r, c, i As Integer
        Dim number As Integer
        Dim textBox As TableDrillTextBox
        For r = 0 To tblLayout.RowCount - 1
            For c = 0 To tblLayout.ColumnCount - 1
                textBox = TryCast(tblLayout.Controls(i), TableDrillTextBox)
                If Not textBox Is Nothing Then
                    ' Blank text, or text that is not an Integer (such as a pasted 9e9), leaves that
                    ' cell's stored value unchanged.
                    If textBox.Text.Trim <> String.Empty AndAlso Integer.TryParse(textBox.Text, number) Then
                        ValuesTable.Cells(i).Value = number
                    End If
                End If
                i += 1
            Next
        Next
        ' Returns the same ValuesTable passed to the constructor, now changed in place.
        Return ValuesTable
    End Function

    Private Sub MyTextBox_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs)
        Dim validateNumbers As Boolean = True
        ' Only digits and control keys such as Backspace get through; everything else is
        ' swallowed.
        If validateNumbers = System.Char.IsNumber(e.KeyChar) Then
            e.Handled = False ' Allow the keypress.
        ElseIf validateNumbers = System.Char.IsControl(e.KeyChar) Then
            e.Handled = False ' Allow the keypress.
        Else
            e.Handled = True ' Swallow the keypress.
        End If
    End Sub

    Private Sub MyTextBox_Leave(ByVal sender As Object, ByVal e As System.EventArgs)
        Dim hintTextBox As TableDrillTextBox = DirectCast(sender, TableDrillTextBox)
        Dim number As Integer
        ' Outside cell 0, which keeps its sign, text that is not an Integer is reset to 0 before
        ' the sums are recalculated, because CalculateAnswers converts every header text with CInt.
        If hintTextBox IsNot tblLayout.Controls(0) AndAlso Not Integer.TryParse(hintTextBox.Text, number) Then hintTextBox.Text = CStr(0)
        CalculateAnswers()
    End Sub

    ''' <summary>
    ''' Add the column values to the row values.
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub CalculateAnswers()
        Dim i, c, r As Integer
        Dim value1, value2 As Integer
        Dim textBox As TableDrillTextBox

        ' Iterate through the rows.
        For r = 1 To tblLayout.RowCount - 1
            i = r * tblLayout.ColumnCount ' First Column of each Row

            ' Init value2 to the row value 
            textBox = TryCast(tblLayout.Controls(i), TableDrillTextBox)
            If Not textBox Is Nothing Then value2 = CInt(textBox.Text)

            ' Iterate through the columns
            For c = 1 To tblLayout.ColumnCount - 1
                ' Init value1 to the column value
                textBox = TryCast(tblLayout.Controls(c), TableDrillTextBox)
                If Not textBox Is Nothing Then value1 = CInt(textBox.Text)

                ' Calculate the value.
                textBox = TryCast(tblLayout.Controls(c + i), TableDrillTextBox)
                ' Each body cell shows the column header plus the row header; for example, 3 and 5
                ' give 8. Only the display changes here; the ValuesTable is written in
                ' UpdateValuesTable.
                textBox.Text = CStr(value1 + value2)
            Next
        Next
    End Sub

End Class
