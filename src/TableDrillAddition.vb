Imports System.Xml
Imports ZallaLor.MathResourceStudio5.Enumerations
Imports ZallaLor.MathResourceStudio5.MyMath
Imports VisualHint.SmartPropertyGrid
Imports ZallaLor.MathResourceStudio5.Combinations
Imports ZallaLor.MathResourceStudio5.Items
Imports ZallaLor.MathResourceStudio5.MyDocument.EditorPages
Imports System.Xml.XPath
Imports ZallaLor.MathResourceStudio5.My
Imports ZallaLor.MathResourceStudio5.MySystem

''' <summary>
''' One addition drill exercise set. Each of the NumberOfExercises tables takes its column values
''' from Addend1 and its row values from Addend2, and each body cell holds their sum.
''' </summary>
Public Class TableDrillAddition
    Inherits TableActivity

    ' MyProperties
    Public Property Addend1() As New TableDrillAdditionAddend1
    Public Property Addend2() As New TableDrillAdditionAddend2

    ''' <summary>
    ''' Configure the items in the property grid.
    ''' </summary>
    ''' <param name="propGrid"></param>
    ''' <remarks></remarks>
    Public Overrides Sub GetProperties(ByVal propGrid As PropertyGrid)
        ' Validate method parameters.
        If propGrid Is Nothing Then Throw New System.ArgumentNullException("propGrid")

        ' Establish values needed to populate property grid.
        Dim categoryEnumPrevious As PropertyEnumerator = Nothing
        Dim currentPE As PropertyEnumerator = Nothing

        ' Get the general secondary property grid properties.
        currentPE = GetSecondaryProperties(propGrid)

        ' Get the properties specific to this exercise
        ' The subcategory appears before the properties listed below.
        Addend1.GetProperties(propGrid, currentPE, "Addend 1 (Column Values)")
        Addend2.GetProperties(propGrid, currentPE, "Addend 2 (Row Values)")

        ' Get the general final property grid properties.
        GetFinalProperties(propGrid)
    End Sub

    Public Sub New()
        MyBase.New()
        ElementName = "TableDrillAddition"
        Name = "Table Drill Addition"
        NumberOfExercises = 2
        Me.Instructions.Text = My.Resources.InstructionsTable
    End Sub

    ''' <summary>
    ''' Discards every existing table, including edited ones, then builds blank tables and fills
    ''' them.
    ''' </summary>
    Public Overrides Sub GenerateNewData()
        ' Clear the collection.
        MyValuesTables.Clear()
        ' Add at least the minimum instances of the valuestable object.
        Dim i As Integer
        For i = 0 To NumberOfExercises - 1
            Dim valuesTable As New ValuesTable
            ' The extra column and row hold the header values, and the corner cell holds the
            ' operator. For example, Columns 5 and Rows 4 builds a 6 by 5 table.
            valuesTable.Build(OperationsEnumeration.Addition, Columns + 1, Rows + 1)
            MyValuesTables.Add(valuesTable)
        Next
        ' Fill in values for the valuestables.
        GenerateNewValues()
    End Sub

    ''' <summary>
    ''' Generate the values in the blank table structure.
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub GenerateNewValues()
        Dim rangeLowC As Integer = Addend1.RangeLow
        Dim rangeHighC As Integer = Addend1.RangeHigh
        Dim rangeLowR As Integer = Addend2.RangeLow
        Dim rangeHighR As Integer = Addend2.RangeHigh
        ' An inverted range is collapsed rather than rejected. Low 12 with high 7 becomes 7 to 7,
        ' so every header value is 7.
        If rangeLowC > rangeHighC Then rangeLowC = rangeHighC
        If rangeLowR > rangeHighR Then rangeLowR = rangeHighR

        For Each valuesTable As ValuesTable In MyValuesTables
            ' All tables draw from the same MyRandom, so each table gets its own values from one
            ' sequence.
            valuesTable.SetColumnValues(rangeLowC, rangeHighC, MyRandom, Addend1.Order)
            valuesTable.SetRowValues(rangeLowR, rangeHighR, MyRandom, Addend2.Order)
        Next
    End Sub

    ''' <summary>
    ''' Create exercises for the exercise set based on the values objects.
    ''' </summary>
    ''' <remarks></remarks>
    Public Overrides Sub CreateExercises()
        Items.Clear()
        Dim i As Integer
        For i = 0 To MyValuesTables.Count - 1
            ' The exercise wraps this same ValuesTable. CalculateSolution writes the sums into the
            ' MyValuesTables entry, and ExerciseIndex matches its position.
            Dim exercise As New TableDrillAdditionExercise(MyValuesTables(i))
            exercise.CalculateSolution()
            exercise.ExerciseIndex = i
            Items.Add(exercise)
        Next
    End Sub

#Region "XML Exercise/Options Read/Write"
    ''' <summary>
    ''' Section order is General, Addend1, Addend2, the base options, then Exercises. ReadElement
    ''' and ReadOptions look the sections up by these same names.
    ''' </summary>
    Public Overrides Function WriteElement(ByVal writer As XmlTextWriter) As XmlTextWriter
        ' Validate method parameters.
        If writer Is Nothing Then Throw New System.ArgumentNullException("writer")

        writer.WriteStartElement(ElementName, "http://www.zallalor.com")

        ' Write the properties in the property grid.
        writer = XmlUtilities.WriteProperties(writer, Me, "General")
        XmlUtilities.WriteProperties(writer, Me.Addend1, "Addend1")
        XmlUtilities.WriteProperties(writer, Me.Addend2, "Addend2")

        ' Get the document options for the exercise
        writer = MyBase.WriteElement(writer)

        ' Write the Exercises and Hints
        writer.WriteStartElement("Exercises", "http://www.zallalor.com")
        For Each itm As Item In Items
            ' Every item must be a TableDrillAdditionExercise, or the cast throws.
            writer = DirectCast(itm, TableDrillAdditionExercise).WriteXml(writer)
        Next
        writer.WriteEndElement()

        ' Close the writer.
        writer.WriteEndElement()

        Return writer
    End Function

    Public Overrides Function WriteOptions(ByVal writer As XmlTextWriter) As XmlTextWriter
        Try
            ' Validate method parameters.
            If writer Is Nothing Then Throw New System.ArgumentNullException("writer")

            ' Write the properties in the property grid.
            writer = XmlUtilities.WriteProperties(writer, Me, "General")
            XmlUtilities.WriteProperties(writer, Me.Addend1, "Addend1")
            XmlUtilities.WriteProperties(writer, Me.Addend2, "Addend2")

            ' Get the document options for the exercise
            writer = MyBase.WriteOptions(writer)

            Return writer
        Catch ex As InvalidOperationException
            Exceptions.Handle(ex)
            Return writer
        End Try
    End Function

    ''' <summary>
    ''' Appends to MyValuesTables and MyHintsCollections without clearing them, so tables already
    ''' present are kept alongside the loaded ones.
    ''' </summary>
    Public Overrides Sub ReadElement(ByVal iterator As XPathNodeIterator)
        If Not iterator Is Nothing Then
            ' Read the element into the properties in the property grid.
            XmlUtilities.ReadProperties(iterator, Me, "General", "MyProperties")
            XmlUtilities.ReadProperties(iterator, Me.Addend1, "Addend1", "Addend1Properties")
            XmlUtilities.ReadProperties(iterator, Me.Addend2, "Addend2", "Addend2Properties")

            ' Read the document options for the exercise.
            MyBase.ReadElement(iterator)

            ' Get the Exercises Node.
            Dim exercisesNode As XPathNodeIterator = iterator.Current.SelectDescendants("Exercises", "http://www.zallalor.com", True)

            exercisesNode.MoveNext()

            ' Read the exercises and hints into the collections
            Dim exerciseNodes As XPathNodeIterator = exercisesNode.Current.SelectChildren(XPathNodeType.Element)
            If exerciseNodes.Count > 0 Then
                While exerciseNodes.MoveNext()
                    ' Each Exercise element is read as values first and hints second, the order
                    ' TableDrillAdditionExercise.WriteXml writes them in.
                    Dim itemNodes As XPathNodeIterator = exerciseNodes.Current.SelectChildren(XPathNodeType.Element)
                    itemNodes.MoveNext()
                    Dim valuesNodes As XPathNodeIterator = itemNodes.Current.SelectChildren(XPathNodeType.Element)
                    Dim valuesTable As New ValuesTable
                    valuesTable.ReadDataFromXml(valuesNodes)
                    MyValuesTables.Add(valuesTable)
                    itemNodes.MoveNext()
                    Dim hintsNodes As XPathNodeIterator = itemNodes.Current.SelectChildren(XPathNodeType.Element)
                    Dim hints As New Hints
                    hints.ReadDataFromXml(hintsNodes)
                    MyHintsCollections.Add(hints)
                End While
            End If
        End If
    End Sub

    Public Overrides Sub ReadOptions(ByVal iterator As XPathNodeIterator)
        If Not iterator Is Nothing Then
            ' Read the element into the properties in the property grid.
            XmlUtilities.ReadProperties(iterator, Me, "General", "MyProperties")
            XmlUtilities.ReadProperties(iterator, Me.Addend1, "Addend1", "Addend1Properties")
            XmlUtilities.ReadProperties(iterator, Me.Addend2, "Addend2", "Addend2Properties")

            ' Read the document options for the exercise.
            MyBase.ReadOptions(iterator)

        End If
    End Sub
#End Region

    ''' <summary>
    ''' Edits the selected Item Column.
    ''' </summary>
    ''' <param name="item">Item Column</param>
    ''' <returns>True for successful edit, otherwise False.</returns>
    ''' <remarks></remarks>
    Public Overrides Function EditItem(ByVal item As Item) As Boolean
        ' Any other item, or Nothing, falls through, and the function returns the default False.
        If Not item Is Nothing AndAlso item.ItemType = ItemTypeEnumeration.Exercise Then
            Dim exercise As TableDrillAdditionExercise = TryCast(item, TableDrillAdditionExercise)

            If Not exercise Is Nothing Then
                Return exercise.Edit()
            End If
        End If

    End Function

    Public Overrides Function Clone() As Object
        Dim myClone As TableDrillAddition = CType(Me.MemberwiseClone, TableDrillAddition)
        ' The addends are cloned so the copy's range settings can change without touching the
        ' original; MemberwiseClone alone would share them.
        myClone.Addend1 = CType(Me.Addend1.Clone, TableDrillAdditionAddend1)
        myClone.Addend2 = CType(Me.Addend2.Clone, TableDrillAdditionAddend2)
        ' Get the base class of the exercise type.
        myClone = DirectCast(Me.Clone(myClone), TableDrillAddition)
        Return myClone
    End Function

End Class
