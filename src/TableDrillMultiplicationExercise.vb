Imports System.Xml
Imports ZallaLor.MathResourceStudio5.Components
Imports ZallaLor.MathResourceStudio5.Enumerations

''' <summary>
''' One multiplication table exercise. It wraps a values table and lays it out in a FlexTable.
''' </summary>
Public Class TableDrillMultiplicationExercise
    Inherits TableExercise


    Public Sub New(ByVal valuesTable As MyMath.ValuesTable)
        Name = "TableDrillMultiplication"
        Me.MyValuesTable = valuesTable
    End Sub

    ' Calculate the solutions.
    Public Overrides Sub CalculateSolution()
        MyValuesTable.MultiplyValues()
    End Sub

    ''' <summary>
    ''' The flex table gets the same dimensions as the values table, so cell indexes match one to
    ''' one.
    ''' </summary>
    Public Overrides Sub CreateStructure()
        ' Calculate the number of columns and rows that are needed.
        MyFlexTable.Build(MyValuesTable.Columns, MyValuesTable.Rows)

        ' A bad image only loses the sign picture; the rest of the structure is still built.
        Try
            ' Add the picture for the multiplication sign.
            MyFlexTable.Cells(0).AddPicture(My.Resources.multiplication)
        Catch ex As BadImageFormatException

        End Try
    End Sub
    Public Overrides Sub RefreshStructureFormat(ByVal font As System.Drawing.Font, ByVal color As System.Drawing.Color, ByVal keyColor As System.Drawing.Color, ByVal cellSize As Integer)
        Dim CellText As String = String.Empty
        ' The loop starts at 1 because cell 0 carries the sign picture. "###,##0" groups thousands
        ' and always shows at least one digit, so 1234 becomes "1,234" in en-US and 0 becomes "0".
        Dim I As Integer

        ' Loop through and make the format changes.
        For I = 1 To MyValuesTable.Cells.Count - 1
            ' Add the formatted cell value.
            CellText = MyValuesTable.Cells(I).Value.ToString("###,##0", Globalization.CultureInfo.CurrentCulture)

            ' Set the cell value.
            MyFlexTable.Cells(I).Text = CellText
        Next

        ' Set the rest of the data in the Flex table.
        MyFlexTable.Refresh(font, color, keyColor, cellSize, String.Empty)
    End Sub

    ' Create the code to write the XML.
    Public Overrides Function WriteXml(ByVal writer As XmlTextWriter) As XmlTextWriter
        ' A Nothing writer writes nothing and is returned unchanged.
        If writer IsNot Nothing Then
            ' The values table is written before the hints because ReadElement reads them back by
            ' position.
            writer.WriteStartElement("Exercise")
            writer = MyValuesTable.WriteDataToXml(writer)
            writer = MyHintsCollection.WriteDataToXml(writer)
            writer.WriteEndElement()
        End If

        Return writer
    End Function

    ' Create the code to edit the item.
    Public Overrides Function Edit() As Boolean
        Dim editor As TableDrillMultiplicationEditor
        Dim Result As DialogResult = DialogResult.Cancel

        editor = New TableDrillMultiplicationEditor(MyValuesTable)
        editor.GroupBox1.Text = ExerciseNumber.Text
        Result = editor.ShowDialog()

        ' Cancel falls through and returns False, the Boolean default.
        If Result = Windows.Forms.DialogResult.OK Then
            ' Update the Values Table.
            MyValuesTable = editor.UpdateValuesTable()
            editor.Dispose()

            ' Make sure there is something to update.
            If MyValuesTable Is Nothing Then
                ' A Nothing result skips recalculating the solution and reports failure.
                Return False
            Else
                ' Calculate the solutions.
                CalculateSolution()

                Return True
            End If
        End If
        editor.Dispose()
    End Function


    ' Create the clone procedure for the item.
    Public Overrides Function Clone() As Object
        ' First create a new object.
        Dim Item As TableDrillMultiplicationExercise = CType(MemberwiseClone(), TableDrillMultiplicationExercise)

        ' Deep clones.
        Item.MyFlexTable = CType(MyFlexTable.Clone, Components.FlexTable)
        Item.MyHintsCollection = CType(MyHintsCollection.Clone, MySystem.Hints)
        Item.MyValuesTable = CType(MyValuesTable.Clone, MyMath.ValuesTable)
        Item.ExerciseNumber = CType(ExerciseNumber.Clone, XLabel)

        Return Item
    End Function

End Class
