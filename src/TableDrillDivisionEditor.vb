Imports ZallaLor.MathResourceStudio5.MyMath
''' <summary>
''' Dialog that shows one values table as a grid of TableDrillTextBox controls. The control index,
''' the cell index and the counter all equal row * ColumnCount + column. Row 0 holds the dividend
''' keys, column 0 holds the divisor keys, and index 0 is the corner.
''' </summary>
Public Class TableDrillDivisionEditor

#Region " Private member variables"

    Private _valuesTable As MyMath.ValuesTable

#End Region

#Region " Properties"

    Public Property ValuesTable() As ValuesTable
        Get
            Return _valuesTable
        End Get
        Set(ByVal value As ValuesTable)
            _valuesTable = value
        End Set
    End Property

#End Region

#Region " Class constructor"

    ''' <summary>
    ''' InitializeComponent must run before Setup, because Setup builds its controls inside
    ''' tblLayout.
    ''' </summary>
    Public Sub New(ByVal valuesTable As ValuesTable)

        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        Me.ValuesTable = valuesTable
        Setup(valuesTable)
    End Sub

#End Region

#Region " Events and methods for highlight textbox text when form is put on top"

    Private Sub MyEditor_Activated(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Activated
        ' Index 1 is the first dividend key. The caret is placed at its start with nothing
        ' selected.
        Dim textBox As TableDrillTextBox = TryCast(Me.tblLayout.Controls(1), TableDrillTextBox)
        If textBox IsNot Nothing Then
            textBox.Focus()
            textBox.SelectionStart = 0
            textBox.SelectionLength = 0
        End If
    End Sub

#End Region

#Region " Build form contents"

    Private Sub Setup(ByVal valuesTable As ValuesTable)

        ' Suspend layout logic while drawing
        tblLayout.SuspendLayout()

        ' Clear the tblLayout object's column and row style properties 
        ' This is necessary when the table layout panel control was built in the designer
        tblLayout.ColumnStyles.Clear()
        ' Styles left over from the designer are removed so the style counts below match the
        ' table.
        tblLayout.RowStyles.Clear()

        ' Set the table layout panel's column count to the number of columns in the value table
        tblLayout.ColumnCount = valuesTable.Columns
        ' Each column is 30 pixels, plus 1 for its border. For example, 5 columns give a panel
        ' width of 156.
        For columns As Integer = 0 To tblLayout.ColumnCount - 1
            ' Add a new column style definition to the current column
            tblLayout.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 30))
        Next

        ' Set the width of the tblLayout object
        tblLayout.Width = (tblLayout.ColumnCount * 31) + 1

        ' Set the width of the containig form, minimum of 200 pixels
        If tblLayout.Width + 70 > 200 Then
            ' The form width is the panel width plus 70, with a minimum of 200. A 156-pixel panel
            ' gives 226, while 2 columns (63 pixels) give 200.
            Me.Width = tblLayout.Width + 70
        Else
            Me.Width = 200
        End If

        ' Set the table layout panel's row count to the number of rows in the value table
        tblLayout.RowCount = valuesTable.Rows
        ' Each row is 20 pixels, plus 1. For example, 4 rows give a panel height of 85 and a form
        ' height of 225.
        For rows As Integer = 0 To tblLayout.RowCount - 1
            ' Add a new row style definition to the current column
            tblLayout.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 20))
        Next

        ' Set the height of the tblLayout object
        tblLayout.Height = (tblLayout.RowCount * 21) + 1

        ' Set the height of the containing form
        Me.Height = tblLayout.Height + 140


        ' *****ADD COMMON DATA CONTROLS*****
        Dim counter As Integer = 0            ' generic counter
        Dim keyText As String                 ' string variable for the key value
        Dim index As Integer                  ' index position in table layout grid of new control
        Dim myTexBox As TableDrillTextBox     ' generic textbox object 
        ' Controls are added row by row, so each control's index in tblLayout.Controls equals
        ' counter and the matching cell index.
        For row As Integer = 0 To tblLayout.RowCount - 1
            For column As Integer = 0 To tblLayout.ColumnCount - 1
                ' Instantiate the TableDrillTextBox object
                myTexBox = New TableDrillTextBox(column, row, counter)

                ' Set the text property equal to the corresponding value in the values table cells collection (position specified by counter as index)
                myTexBox.Text = CStr(valuesTable.Cells(counter).Value)

                ' Add handlers for textbox events
                AddHandler myTexBox.KeyPress, AddressOf TextBox_KeyPress
                ' Leaving any box recalculates every answer cell.
                AddHandler myTexBox.Leave, AddressOf MyTextBox_Leave

                ' Add the text control to the form
                Me.tblLayout.Controls.Add(myTexBox, column, row)

                ' add to value counter
                counter += 1
            Next column
        Next row

        ' Set key value textboxes as editable and correct default property values
        For row As Integer = 1 To tblLayout.RowCount - 1
            ' Column 0 of each row after the first is a divisor key. Only key boxes are made
            ' editable here.
            index = row * tblLayout.ColumnCount
            myTexBox = TryCast(Me.tblLayout.Controls(index), TableDrillTextBox)
            If myTexBox IsNot Nothing Then
                myTexBox.ReadOnly = False
                myTexBox.ForeColor = Drawing.Color.Black
                myTexBox.TabStop = True
            End If
        Next

        ' Set key value textboxes as editable and correct default property values
        For column As Integer = 1 To tblLayout.ColumnCount
            ' In row 0 the control index equals the column, so these boxes are the dividend keys.
            myTexBox = TryCast(Me.tblLayout.Controls(column), TableDrillTextBox)
            If myTexBox IsNot Nothing Then
                myTexBox.ReadOnly = False
                myTexBox.ForeColor = Drawing.Color.Black
                myTexBox.TabStop = True
            End If
        Next

        ' Set the first textbox with the division format text
        myTexBox = TryCast(Me.tblLayout.Controls(0), TableDrillTextBox)
        ' The corner shows the division format text instead of a number. UpdateValuesTable skips
        ' it because that text is not numeric.
        If myTexBox IsNot Nothing Then
            myTexBox.Text = MyMath.Utilities.GetHorizontalDivisionFormat()
            myTexBox.ForeColor = Drawing.Color.Black
        End If

        ' Resume layout logic after drawing
        tblLayout.ResumeLayout()
        Utilities.PauseForEvents(50)

    End Sub

    ''' <summary>
    ''' Copies box text back into the cells using the same index. Blank text, or text that is not an
    ''' Integer (such as a pasted 9e9), leaves a cell unchanged. Returns Nothing on an out-of-range
    ''' index, which Edit reports as a failure.
    ''' </summary>
    Public Function UpdateValuesTable() As ValuesTable
        Try
            Dim counter As Integer                ' generic counter
            Dim currentNumber As Integer          ' the box's value once it parses as an Integer
            For row As Integer = 0 To tblLayout.RowCount - 1
                For column As Integer = 0 To tblLayout.ColumnCount - 1
                    ' Set myTextBox object equal to the current control (counter is index of the current control)
                    Dim myTextBox As TableDrillTextBox = TryCast(Me.tblLayout.Controls(counter), TableDrillTextBox)
                    If myTextBox IsNot Nothing Then
                        ' Insure that MyTextBox has been filled in
                        If myTextBox.Text.Trim <> String.Empty Then
                            ' Insure that the input is an Integer
                            If Integer.TryParse(myTextBox.Text, currentNumber) Then
                                ' Set the value of the data object (counter = index of the desired cell) equal to the valueof the current textbox
                                Me.ValuesTable.Cells(counter).Value = currentNumber
                            End If
                        End If
                    End If
                    ' Add to counter
                    counter += 1
                Next column
            Next row
            Return Me.ValuesTable
        Catch iOE As IndexOutOfRangeException
            Exceptions.Handle(iOE)
            Return Nothing
        Finally
        End Try

    End Function

#End Region

#Region "Events and methods for digit only data entry in text box controls"

    ''' <summary>
    ''' Allow numbers only as key value for text controls
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub TextBox_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs)
        ' If a number is passed or if a control character passed (backspace, delete, tab, etc.):
        Const handleWhenTrue As Boolean = True
        ' Char.IsNumber also accepts other Unicode numeric characters, such as superscripts. Text
        ' that then fails Integer.TryParse is reset to 1 when the box is left. A minus sign cannot
        ' be typed.
        If Char.IsNumber(e.KeyChar) = handleWhenTrue Then
            e.Handled = False
        ElseIf Char.IsControl(e.KeyChar) = handleWhenTrue Then
            e.Handled = False
        Else
            ' Otherwise cancel the keypress
            e.Handled = True
        End If
    End Sub

    Private Sub MyTextBox_Leave(ByVal sender As Object, ByVal e As EventArgs)
        Dim userValue As TableDrillTextBox = CType(sender, TableDrillTextBox)
        ' The corner holds the division format text, not a key value.
        If userValue Is Me.tblLayout.Controls(0) Then Exit Sub
        If userValue.Text.Trim = My.Resources.NumericValue0 Then
            userValue.Text = My.Resources.NumericValue1
        End If
        ' Test user input for valid values
        Dim currentNumber As Integer = 0
        ' Empty text, or a number beyond the Int32 range such as 3000000000, becomes 1.
        If Integer.TryParse(userValue.Text, currentNumber) = False Then
            ' if false, then set the textbox to 1
            userValue.Text = CStr(1)
        End If
        ' Prevent a zero divisor in the row key column
        If userValue.Column = 0 Then
            ' Only the divisor key column is checked here, so a dividend key may stay 0.
            If currentNumber = 0 Then
                userValue.Text = CStr(1)
            End If
        End If
        CalculateAnswers()
    End Sub

    ''' <summary>
    ''' For each answer cell, the divisor comes from column 0 of its row and the dividend from row 0
    ''' of its column. Integer division drops the remainder and truncates toward zero: 17 \ 5 = 3
    ''' and -7 \ 2 = -3.
    ''' </summary>
    Private Sub CalculateAnswers()
        Dim cellIndex As Integer
        Dim divisor As Integer
        Dim dividend As Integer
        Dim myTextBox As TableDrillTextBox

        ' Set divisor key textbox object
        For row As Integer = 1 To tblLayout.RowCount - 1
            cellIndex = row * tblLayout.ColumnCount
            myTextBox = TryCast(Me.tblLayout.Controls(cellIndex), TableDrillTextBox)
            If myTextBox IsNot Nothing Then
                divisor = CInt(myTextBox.Text)
            End If

            ' Set the dividend key textbox object
            For col As Integer = 1 To tblLayout.ColumnCount - 1
                myTextBox = TryCast(Me.tblLayout.Controls(col), TableDrillTextBox)
                If myTextBox IsNot Nothing Then
                    dividend = CInt(myTextBox.Text)
                End If

                ' Set the solution textbox control
                myTextBox = TryCast(Me.tblLayout.Controls(col + cellIndex), TableDrillTextBox)
                ' When the divisor key is 0, the answer box keeps its previous text.
                If divisor <> 0 Then
                    myTextBox.Text = CStr(dividend \ divisor)
                End If
            Next col
        Next row
    End Sub

#End Region

End Class
