Imports System.Xml
Imports ZallaLor.MathResourceStudio5.MyMath

''' <summary>
''' A single table exercise. Its ValuesTable is the same instance held by the owning
''' TableDrillAddition.
''' </summary>
Public Class TableDrillAdditionExercise
    Inherits TableExercise

    Public Sub New(ByVal valuesTable As ValuesTable)
        MyBase.New()
        Name = "TableDrillAddition"
        MyValuesTable = valuesTable
    End Sub

    ''' <summary>
    ''' Adds the column values to the row values.
    ''' </summary>
    ''' <remarks></remarks>
    Public Overrides Sub CalculateSolution()
        MyValuesTable.AddValues()
    End Sub

    ''' <summary>
    ''' Create new FlexTable for printing.
    ''' </summary>
    ''' <remarks></remarks>
    Public Overrides Sub CreateStructure()
        ' Make sure the MyFlexTable object has values
        MyFlexTable.Build(MyValuesTable.Columns, MyValuesTable.Rows)
        Try
            ' Cell 0 holds the addition picture. A BadImageFormatException is ignored so the table
            ' still builds without it.
            MyFlexTable.Cells(0).AddPicture(My.Resources.addition)
        Catch ex As BadImageFormatException
            ' Trap the BadImageFormatException and continue.
        End Try
    End Sub

    ''' <summary>
    ''' Update the FlexTable values for printing.
    ''' </summary>
    ''' <remarks></remarks>
    Public Overrides Sub RefreshStructureFormat(ByVal font As Font, ByVal color As Color, ByVal keyColor As Color, ByVal cellSize As Integer)
        ' Refresh the values.
        Dim stringValue As String = String.Empty
        Dim i As Integer
        ' Starts at 1 so the picture cell gets no text. With en-US culture, 1234 shows as "1,234"
        ' and 0 as "0".
        For i = 1 To MyValuesTable.Cells.Count - 1
            stringValue = MyValuesTable.Cells(i).Value.ToString("###,##0", System.Globalization.CultureInfo.CurrentCulture)
            MyFlexTable.Cells(i).Text = stringValue
        Next

        ' Update the formatting.
        MyFlexTable.Refresh(font, color, keyColor, cellSize, String.Empty)
    End Sub

#Region "XML Read/Write"
    Public Overrides Function WriteXml(ByVal writer As XmlTextWriter) As XmlTextWriter
        If Not writer Is Nothing Then
            ' Writes values first and hints second, the order TableDrillAddition.ReadElement reads
            ' them in.
            writer.WriteStartElement("Exercise")
            ' Write the values table data.
            writer = MyValuesTable.WriteDataToXml(writer)
            ' Save the exercise hints
            writer = MyHintsCollection.WriteDataToXml(writer)

            writer.WriteEndElement()
        End If
        Return writer
    End Function
#End Region

    Public Overrides Function Edit() As Boolean
        Using editor As New TableDrillAdditionEditor(Me.MyValuesTable)
        ' Set the group box title to the exercise number to give the user context.
        editor.GroupBox1.Text = Me.ExerciseNumber.Text
        ' On Cancel the function returns the default False and the table stays unchanged, since
        ' only UpdateValuesTable writes to it.
        Dim result As DialogResult = editor.ShowDialog
        If result = Windows.Forms.DialogResult.OK Then
            MyValuesTable = editor.UpdateValuesTable()
            If MyValuesTable Is Nothing Then
                Return False
            Else
                ' Calculate the new solution.
                CalculateSolution()
                Return True
            End If
        End If
        End Using
    End Function

    ''' <summary>
    ''' Copies the CurrentItem.
    ''' </summary>
    ''' <returns>TableDrillAdditionExercise Object</returns>
    ''' <remarks></remarks>
    Public Overrides Function Clone() As Object
        Dim myClone As TableDrillAdditionExercise = CType(Me.MemberwiseClone, TableDrillAdditionExercise)
        myClone.MyValuesTable = CType(Me.MyValuesTable.Clone, MyMath.ValuesTable)
        myClone.MyFlexTable = CType(Me.MyFlexTable.Clone, Components.FlexTable)
        myClone.MyHintsCollection = CType(Me.MyHintsCollection.Clone, MySystem.Hints)
        myClone.ExerciseNumber = CType(Me.ExerciseNumber.Clone, Components.XLabel)
        Return myClone
    End Function

End Class
