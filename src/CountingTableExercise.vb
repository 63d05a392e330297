''' <summary>
''' Presents one values table as a counting exercise. CreateStructure sizes the display table from
''' the values table, and RefreshStructureFormat copies the formatted values cell by cell and marks
''' answer cells. Edit changes the start, step and instructions through CountingTableEditor. The
''' show-first-last flag is stored here and only takes effect at the next RefreshStructureFormat.
''' </summary>
Public Class CountingTableExercise
    Inherits TableExercise

#Region "New and Copy"

    Private m_showFirstLast As Boolean

    Public Sub New(ByVal valuesTable As MyMath.ValuesTable, ByVal showFirstLast As Boolean)

        Name = "CountingTable"

        MyValuesTable = valuesTable
        m_showFirstLast = showFirstLast

    End Sub

#End Region

#Region "Methods"

    Public Overrides Sub CreateStructure()

        MyFlexTable.Build(MyValuesTable.Columns, _
                          MyValuesTable.Rows)

    End Sub

    Public Overrides Sub RefreshStructureFormat(ByVal font As System.Drawing.Font, ByVal color As System.Drawing.Color, ByVal keyColor As System.Drawing.Color, ByVal cellSize As Integer)

        Dim s As String = String.Empty
        Dim c As Integer
        For c = 0 To MyValuesTable.Cells.Count - 1
            ' The format "###,##0" adds group separators and keeps at least one digit, so 1234
            ' shows as "1,234" in en-US and 0 as "0". Cells are matched by index, which relies on
            ' CreateStructure having built the display table from the same columns and rows.
            s = MyValuesTable.Cells(c).Value.ToString("###,##0", Globalization.CultureInfo.CurrentCulture)
            MyFlexTable.Cells(c).Text = s
        Next
        ' The first and last cells are answers only when they are not shown.
        MyFlexTable.Cells(0).Answer = Not m_showFirstLast
        MyFlexTable.Cells(MyFlexTable.Cells.Count - 1).Answer = Not m_showFirstLast
        MyFlexTable.Refresh(font, color, keyColor, cellSize, MyValuesTable.Instructions)

    End Sub

    Public Sub ApplyShowFirstLast(ByVal showFirstLast As Boolean)

        m_showFirstLast = showFirstLast

    End Sub

#End Region

#Region "Input/Output"

    Public Overrides Function WriteXml(ByVal writer As System.Xml.XmlTextWriter) As System.Xml.XmlTextWriter

        ' A null writer is returned unchanged instead of throwing.
        If writer Is Nothing Then Return writer

        writer.WriteStartElement("Exercise")
        writer = MyValuesTable.WriteDataToXml(writer)
        writer = MyHintsCollection.WriteDataToXml(writer)
        writer.WriteEndElement()

        Return writer

    End Function

#End Region

#Region "Methods"

    Public Overrides Function Edit() As Boolean

        Using MyEditor As CountingTableEditor = New CountingTableEditor
        MyEditor.GroupBox1.Text = ExerciseNumber.Text
        MyEditor.TextBox1.Text = CStr(MyValuesTable.CountFrom)
        MyEditor.TextBox2.Text = CStr(MyValuesTable.CountBy)
        MyEditor.TextBox3.Text = MyValuesTable.Instructions

        Dim DlgResult As DialogResult = MyEditor.ShowDialog

        If DlgResult = DialogResult.OK Then

            ' On OK the editor's FormClosing check has already parsed both numbers, so CInt is
            ' expected to succeed; True is returned only when new values are applied.
            If MyEditor.TextBox1.Text <> String.Empty Then

                Dim cntFrom As Integer = CInt(MyEditor.TextBox1.Text.Trim)
                Dim cntBy As Integer = CInt(MyEditor.TextBox2.Text.Trim)
                Dim instructions As String = MyEditor.TextBox3.Text.Trim

                MyValuesTable.SetCountingValues(cntFrom, cntBy, instructions)

                Return True

            End If

        End If

        Return False

        End Using

    End Function

    Public Overrides Function Clone() As Object

        ' Copies the display table, values table, hints and label so the clone shares none of them
        ' with the original; m_showFirstLast comes along with the shallow copy.
        Dim ob As CountingTableExercise = CType(MemberwiseClone(), CountingTableExercise)
        ob.MyFlexTable = CType(MyFlexTable.Clone(), Components.FlexTable)
        ob.MyValuesTable = CType(MyValuesTable.Clone(), MyMath.ValuesTable)
        ob.MyHintsCollection = CType(MyHintsCollection.Clone(), MySystem.Hints)
        ob.ExerciseNumber = CType(ExerciseNumber.Clone(), Components.XLabel)

        Return ob

    End Function

#End Region

End Class
