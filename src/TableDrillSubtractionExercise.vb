' Holds one subtraction table exercise built around a values table from the activity.
' CalculateSolution asks the table to subtract, and CreateStructure sizes the display table to
' match and puts the symbol picture in cell 0. RefreshStructureFormat copies the values into the
' display before redrawing. Edit opens the editor dialog on this values table and recomputes the
' answers after an accepted edit.
Imports System.Drawing
Imports System.Xml

Public Class TableDrillSubtractionExercise
    Inherits TableExercise

#Region " Public "
    Public Sub New(ByVal valuesTable As MyMath.ValuesTable)
        Name = "TableDrillSubtraction"
        MyValuesTable = valuesTable
    End Sub
    Public Overrides Sub CalculateSolution()
        MyValuesTable.SubtractValues()
    End Sub
    Public Overrides Sub CreateStructure()
        MyFlexTable.Build(MyValuesTable.Columns, MyValuesTable.Rows)
        Try
            ' If the picture resource throws BadImageFormatException, cell 0 is left without the
            ' symbol instead of stopping the build.
            MyFlexTable.Cells(0).AddPicture(My.Resources.subtraction)
        Catch ex As BadImageFormatException
            'ignore
        End Try
    End Sub
    Public Overrides Sub RefreshStructureFormat(ByVal font As Font, ByVal color As Color, ByVal keyColor As Color, ByVal cellSize As Integer)
        Dim elementCt As Integer
        ' Starts at 1 because cell 0 shows the picture rather than a value.
        For elementCt = 1 To MyValuesTable.Cells.Count - 1
            MyFlexTable.Cells(elementCt).Text = MyValuesTable.Cells(elementCt).Value
        Next elementCt

        MyFlexTable.Refresh(font, color, keyColor, cellSize, String.Empty)
    End Sub
    Public Overrides Function WriteXml(ByVal writer As Xml.XmlTextWriter) As Xml.XmlTextWriter
        ' A null writer writes nothing and is returned as it came.
        If Not writer Is Nothing Then
            'Open the Item tag
            writer.WriteStartElement("Exercise")

            'Write the Values Table contents
            writer = MyValuesTable.WriteDataToXml(writer)

            'Write the Hints Collection contents
            writer = MyHintsCollection.WriteDataToXml(writer)

            'Close the Item tag
            writer.WriteEndElement()

        End If
        Return writer
    End Function
    Public Overrides Function Edit() As Boolean
        Using edtr As New TableDrillSubtractionEditor(MyValuesTable)

        'Set the header information for display
        edtr.GroupBox1.Text = ExerciseNumber.Text

        ' Returns False when the dialog closes with anything but OK (the function's default) or
        ' when UpdateValuesTable returns Nothing. After an accepted edit, the answers are
        ' recalculated from the edited header values.
        Dim Result As DialogResult = edtr.ShowDialog()
        If Result = DialogResult.OK Then
            MyValuesTable = edtr.UpdateValuesTable()
            If MyValuesTable Is Nothing Then 'Then Validation failed
                Return False
            Else
                CalculateSolution()
                Return True
            End If
        End If
        End Using
    End Function
    ''' <summary>
    ''' The flex table, values table, hints and exercise number are copied.
    ''' </summary>
    Public Overloads Overrides Function Clone() As Object
        ' MemberwiseClone alone would share these four members, so each is cloned separately so
        ' that edits to the copy leave the original alone.
        Dim obj As TableDrillSubtractionExercise = DirectCast(Me.MemberwiseClone, TableDrillSubtractionExercise)
        obj.MyFlexTable = DirectCast(Me.MyFlexTable.Clone, Components.FlexTable)
        obj.MyHintsCollection = DirectCast(Me.MyHintsCollection.Clone, MySystem.Hints)
        obj.MyValuesTable = DirectCast(Me.MyValuesTable.Clone, MyMath.ValuesTable)
        obj.ExerciseNumber = DirectCast(Me.ExerciseNumber.Clone, Components.XLabel)
        Return obj
    End Function
#End Region

End Class
