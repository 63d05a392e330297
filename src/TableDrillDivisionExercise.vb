Imports ZallaLor.MathResourceStudio5.Components
Imports ZallaLor.MathResourceStudio5.MySystem
Imports ZallaLor.MathResourceStudio5.MyMath
Imports System.Drawing
Imports System.Xml

''' <summary>
''' Exercise built on one values table whose first row and first column are the keys. The answer key
''' comes from DivideValues on that table.
''' </summary>
Public Class TableDrillDivisionExercise
    Inherits TableExercise

#Region " Constructors"

    Public Sub New(ByVal valuesTable As ValuesTable)
        MyBase.New()
        Name = "TableDrillDivision"
        ' Assign the values table object from the activity to the exercise
        MyValuesTable = valuesTable
    End Sub

#End Region

#Region " Public methods"

    ''' <summary>
    ''' Perform the value table's division operation
    ''' </summary>
    Public Overrides Sub CalculateSolution()
        ' Divide the row and column values
        MyValuesTable.DivideValues()
    End Sub

    ''' <summary>
    ''' Build the table structure of the exercise
    ''' </summary>
    ''' <remarks></remarks>
    Public Overrides Sub CreateStructure()
        ' Build the FlexTable layout of the exercise
        ' THIS MUST BE ADDITION TABLE VALUE TABLE BECAUSE WE ADDED 1 TO COLUMNS AND ROWS ON CONSTRUCTION
        MyFlexTable.Build(MyValuesTable.Columns, MyValuesTable.Rows)

        ' *****Add PICTURE TO FIRST CELL*****
        Try
            ' Call the AddPicture() function of the MyFlexTable object passing the location of the picture resource
            MyFlexTable.Cells(0).AddPicture(My.Resources.division)
        Catch ex As BadImageFormatException
            ' Do nothing, don't want to scare anyone. ^*
        End Try
    End Sub

    ''' <summary>
    ''' Set each subsequent textbox control's formatting and text value
    ''' </summary>
    ''' <param name="font"></param>
    ''' <param name="color"></param>
    ''' <param name="keyColor"></param>
    ''' <param name="cellSize"></param>
    ''' <remarks></remarks>
    Public Overrides Sub RefreshStructureFormat(ByVal font As Font, ByVal color As Color, ByVal keyColor As Drawing.Color, ByVal cellSize As Integer)
        ' Cell 0 is skipped so the division picture added in CreateStructure stays in place. A
        ' cell with a remainder prints on two lines: for example, value 3 with remainder 2 gives
        ' "3", a line break, then "r2".
        Dim printText As String = String.Empty
        ' Set the text of each cell after the first
        For index As Integer = 1 To MyValuesTable.Cells.Count - 1
            If MyValuesTable.Cells(index).Remainder = 0 Then
                printText = CStr(MyValuesTable.Cells(index).Value)
            Else
                printText = CStr(MyValuesTable.Cells(index).Value) & ControlChars.NewLine & "r" & CStr(MyValuesTable.Cells(index).Remainder)
            End If
            ' FlexTable cells are indexed the same way as the values table cells.
            MyFlexTable.Cells(index).Text = printText
        Next index

        ' Set table format
        MyFlexTable.Refresh(font, color, keyColor, cellSize, String.Empty)
    End Sub

    ''' <summary>
    ''' Write contents of this cell within into an xml string
    ''' </summary>
    ''' <param name="writer"></param>
    ''' <returns>subject: Xml text writer object. By returning a reference to the writer, we also return everything that has already been written to the xml string.</returns>
    ''' <remarks>This sub creates an Exercise node parent node for all of the children nodes inside the cell.</remarks>
    Public Overrides Function WriteXml(ByVal writer As System.Xml.XmlTextWriter) As System.Xml.XmlTextWriter
        ' With a null writer, nothing is written and Nothing is returned.
        If writer IsNot Nothing Then
            ' ***** <Exercise> ... </Exercise> *****
            writer.WriteStartElement("Exercise")

            ' Write the ValuesTable class xml
            writer = MyValuesTable.WriteDataToXml(writer)

            ' Write the Hints class xml
            writer = MyHintsCollection.WriteDataToXml(writer)

            ' ***** </Exercise> *****
            writer.WriteEndElement()
        End If

        ' Return a reference to the current text writer object
        Return writer
    End Function

    ''' <summary>
    ''' Launch exercise editing form
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Overrides Function Edit() As Boolean
        ' The group box caption takes the exercise number text.
        Using form As New TableDrillDivisionEditor(MyValuesTable)
        form.GroupBox1.Text = ExerciseNumber.Text
        Dim result As System.Windows.Forms.DialogResult = form.ShowDialog()
        ' Cancel leaves the table untouched, because the dialog only writes cells in
        ' UpdateValuesTable. The function then returns False.
        If result = System.Windows.Forms.DialogResult.OK Then
            MyValuesTable = form.UpdateValuesTable()
            If MyValuesTable Is Nothing Then
                Return False
            Else
                ' Answers are recomputed from the edited keys, because the dialog's answer boxes
                ' hold only whole quotients without remainders.
                CalculateSolution()
                Return True
            End If
        End If
        End Using
    End Function

    ''' <summary>
    ''' FlexTable, values table, hints and the exercise number get their own copies.
    ''' </summary>
    Public Overrides Function Clone() As Object
        ' Do a shallow copy first
        Dim copy As TableDrillDivisionExercise = MemberwiseClone()
        ' Now do a deep copy
        copy.MyFlexTable = CType(MyFlexTable.Clone, ZallaLor.MathResourceStudio5.Components.FlexTable)
        copy.MyHintsCollection = CType(MyHintsCollection.Clone, ZallaLor.MathResourceStudio5.MySystem.Hints)
        copy.MyValuesTable = CType(MyValuesTable.Clone, ValuesTable)
        copy.ExerciseNumber = CType(ExerciseNumber.Clone, ZallaLor.MathResourceStudio5.Components.XLabel)
        Return copy
    End Function

#End Region

End Class
