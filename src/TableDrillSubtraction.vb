' Defines a table-drill subtraction activity. The minuend options supply each values table's
' column header values and the subtrahend options its row header values, and each table becomes
' one exercise. GenerateNewData builds the tables and then fills their headers, after which
' CreateExercises wraps each table and computes its answers. The options are saved and loaded
' under the sections General, Minuend and Subtrahend, and exercise elements are written and read
' in a matching values-then-hints order. Clone gives the copy its own option objects.
Imports System.Xml
Imports System.Xml.XPath
Imports VisualHint.SmartPropertyGrid

Public Class TableDrillSubtraction
    Inherits TableActivity

#Region " Members "
    ''' <summary>
    ''' Range and order for the column header values, passed to SetColumnValues in
    ''' GenerateNewValues.
    ''' </summary>
    Public Property Minuend As TableDrillSubtractionMinuend = New TableDrillSubtractionMinuend
    ''' <summary>
    ''' Range and order for the row header values, passed to SetRowValues in GenerateNewValues.
    ''' </summary>
    Public Property Subtrahend As TableDrillSubtractionSubtrahend = New TableDrillSubtractionSubtrahend
#End Region

#Region " Public "
    Overrides Sub GetProperties(ByVal propGrid As VisualHint.SmartPropertyGrid.PropertyGrid)
        If propGrid Is Nothing Then Throw New ArgumentNullException("propGrid")

        Dim catEnum As PropertyEnumerator = Nothing
        Dim propEnum As PropertyEnumerator = Nothing

        ' Get the base class (TableActivity) properties
        propEnum = MyBase.GetSecondaryProperties(propGrid)

        ' The base class's enumerator is the parent category, so both subcategories sit beneath
        ' the base properties, and the final base properties are appended after them.
        Minuend.GetProperties(propGrid, propEnum, "Minuend (Column Values)")
        Subtrahend.GetProperties(propGrid, propEnum, "Subtrahend (Row Values)")

        MyBase.GetFinalProperties(propGrid)
    End Sub
    ''' <summary>
    ''' Defaults are two exercises per set, with the instruction text taken from the table resource.
    ''' </summary>
    Public Sub New()
        'Set the element name first
        ElementName = "TableDrillSubtraction"

        'Rename this item
        Name = "Table Drill Subtraction"

        'Number of Exercises
        NumberOfExercises = 2

        'Activity Instructions
        Instructions.Text = My.Resources.InstructionsTable
    End Sub
    ''' <summary>
    ''' Clears every existing table first, so values that were generated or loaded earlier are
    ''' replaced.
    ''' </summary>
    Public Overrides Sub GenerateNewData()
        'Clear the Values Table Collection
        MyValuesTables.Clear()

        'Add new Values Table to the Collection (built below)
        Dim ct As Integer
        ' Each table is built one column and one row larger than Columns and Rows, to make room
        ' for the header row of minuend values and the header column of subtrahend values. For
        ' example, Columns 5 and Rows 4 give a 6 by 5 table.
        For ct = 0 To NumberOfExercises - 1
            'BASIC RULE: Values Table ALWAYS corresponds to a set of currently selected properties. ALL
            'math done for this Activity is based only on the information in the current Values Tables.

            Dim valuesTable As MyMath.ValuesTable = New MyMath.ValuesTable

            'Note: Rows and Columns == the AVAILABLE space, not set bondaries
            valuesTable.Build(Enumerations.OperationsEnumeration.Subtraction, Columns + 1, Rows + 1)
            MyValuesTables.Add(valuesTable)
        Next ct

        'Add the values.
        GenerateNewValues()
    End Sub
    ''' <summary>
    ''' Touches only the tables already in MyValuesTables and does nothing when there are none, so
    ''' GenerateNewData calls it after building them.
    ''' </summary>
    Private Sub GenerateNewValues()
        ' The End variables hold the low bounds and the Start variables the high bounds, and each
        ' pair is passed low bound first.
        Dim minuendEnd As Integer = Minuend.RangeLow
        Dim minuendStart As Integer = Minuend.RangeHigh
        Dim subtrahendEnd As Integer = Subtrahend.RangeLow
        Dim subtrahendStart As Integer = Subtrahend.RangeHigh
        ' A low bound above its high bound is pulled down to the high bound, so a Low of 20 with a
        ' High of 18 passes 18 and 18.
        If minuendEnd > minuendStart Then minuendEnd = minuendStart
        If subtrahendEnd > subtrahendStart Then subtrahendEnd = subtrahendStart

        Dim valuesTable As MyMath.ValuesTable
        For Each valuesTable In MyValuesTables
            ' The same MyRandom instance serves every table and both header sets.
            valuesTable.SetColumnValues(minuendEnd, minuendStart, MyRandom, Minuend.Order)
            valuesTable.SetRowValues(subtrahendEnd, subtrahendStart, MyRandom, Subtrahend.Order)
        Next
    End Sub
    ''' <summary>
    ''' Rebuilds Items from scratch with one exercise per values table, in collection order. Each
    ''' exercise's answers are computed before it is added, and its ExerciseIndex is its zero-based
    ''' position.
    ''' </summary>
    Overrides Sub CreateExercises()
        Me.Items.Clear()

        Dim exc As TableDrillSubtractionExercise
        Dim ct As Integer
        For ct = 0 To MyValuesTables.Count - 1
            exc = New TableDrillSubtractionExercise(MyValuesTables(ct))
            exc.CalculateSolution()
            exc.ExerciseIndex = ct
            Me.Items.Add(exc)
        Next
    End Sub
    'XML
    Public Overrides Function WriteElement(ByVal writer As Xml.XmlTextWriter) As Xml.XmlTextWriter
        If writer Is Nothing Then Throw New ArgumentNullException("writer")

        ' Writes, in order, the general properties, the Minuend and Subtrahend sections, the
        ' base-class data and then an Exercises element; ReadElement reads them back in that same
        ' order.
        writer.WriteStartElement(ElementName, "http://www.zallalor.com")

        'Properties
        writer = XmlUtilities.WriteProperties(writer, Me, "General")
        XmlUtilities.WriteProperties(writer, Minuend, "Minuend")
        XmlUtilities.WriteProperties(writer, Subtrahend, "Subtrahend")

        'Write the base class data
        writer = MyBase.WriteElement(writer)

        'Write the Exercises data here
        writer.WriteStartElement("Exercises", "http://www.zallalor.com")
        Dim exc As TableDrillSubtractionExercise
        ' Each exercise writes its values table and then its hints, which is the child order
        ' ReadElement expects.
        For Each exc In Items
            writer = exc.WriteXml(writer)
        Next exc
        writer.WriteEndElement() 'Exercises

        writer.WriteEndElement() 'Element
        Return writer
    End Function
    Public Overrides Function WriteOptions(ByVal writer As Xml.XmlTextWriter) As Xml.XmlTextWriter
        If writer Is Nothing Then Throw New ArgumentNullException("writer")

        'Write the Properties here
        writer = XmlUtilities.WriteProperties(writer, Me, "General")
        XmlUtilities.WriteProperties(writer, Minuend, "Minuend")
        XmlUtilities.WriteProperties(writer, Subtrahend, "Subtrahend")

        'Write the base class data
        writer = MyBase.WriteOptions(writer)

        Return writer
    End Function
    Public Overrides Sub ReadElement(ByVal iterator As XPathNodeIterator)
        ' A null iterator is ignored rather than rejected, unlike the null writers in the write
        ' methods.
        If iterator Is Nothing Then Exit Sub

        'Read the Properties
        XmlUtilities.ReadProperties(iterator, Me, "General")
        XmlUtilities.ReadProperties(iterator, Minuend, "Minuend")
        XmlUtilities.ReadProperties(iterator, Subtrahend, "Subtrahend")

        'Read the base class data
        MyBase.ReadElement(iterator)

        'Read the Exercises data
        Dim exerciseNodes As XPathNodeIterator = iterator.Current.SelectDescendants("Exercises", "http://www.zallalor.com", True)
        ' Moves onto the first Exercises element among the descendants, and only that one is read.
        exerciseNodes.MoveNext()
        ' Each child element of Exercises is one exercise.
        Dim exerciseNode As XPathNodeIterator = exerciseNodes.Current.SelectChildren(XPathNodeType.Element)
        If exerciseNode.Count > 0 Then
            Dim childNodes As XPathNodeIterator
            Dim valuesNode As XPathNodeIterator
            Dim hintsNode As XPathNodeIterator
            Dim valuesTable As MyMath.ValuesTable
            Dim hints As MySystem.Hints
            Do While exerciseNode.MoveNext
                'Get the children to begin processing
                childNodes = exerciseNode.Current.SelectChildren(XPathNodeType.Element)

                ' An exercise's first child is its values table and its second its hints. Both are
                ' appended to the existing collections in document order.
                childNodes.MoveNext()
                valuesNode = childNodes.Current.SelectChildren(XPathNodeType.Element)

                valuesTable = New MyMath.ValuesTable
                valuesTable.ReadDataFromXml(valuesNode)
                MyValuesTables.Add(valuesTable)

                childNodes.MoveNext()
                hintsNode = childNodes.Current.SelectChildren(XPathNodeType.Element)

                hints = New MySystem.Hints
                hints.ReadDataFromXml(hintsNode)
                MyHintsCollections.Add(hints)
            Loop
        End If
    End Sub
    Overrides Sub ReadOptions(ByVal iterator As XPathNodeIterator)
        If iterator Is Nothing Then Exit Sub

        'Read the Properties
        XmlUtilities.ReadProperties(iterator, Me, "General")
        XmlUtilities.ReadProperties(iterator, Minuend, "Minuend")
        XmlUtilities.ReadProperties(iterator, Subtrahend, "Subtrahend")

        'Read the base class data
        MyBase.ReadOptions(iterator)
    End Sub

    'Editing
    Public Overrides Function EditItem(ByVal item As Items.Item) As Boolean
        ' Only exercise items of this activity's exercise type are edited. Any other item, or
        ' Nothing, falls through, and the function returns its default of False.
        If (Not item Is Nothing) AndAlso item.ItemType = Enumerations.ItemTypeEnumeration.Exercise Then
            Dim exc As TableDrillSubtractionExercise = TryCast(item, TableDrillSubtractionExercise)
            If Not exc Is Nothing Then Return exc.Edit()
        End If
    End Function
    Public Overrides Function Clone() As Object
        ' MemberwiseClone shares the option objects, so they are cloned separately to keep edits
        ' on the copy from reaching the original; the base class then completes the copy.
        Dim copy As TableDrillSubtraction = DirectCast(Me.MemberwiseClone, TableDrillSubtraction)
        copy.Minuend = DirectCast(Minuend.Clone(), TableDrillSubtractionMinuend)
        copy.Subtrahend = DirectCast(Subtrahend.Clone(), TableDrillSubtractionSubtrahend)
        copy = DirectCast(MyBase.Clone(copy), TableDrillSubtraction)
        Return copy
    End Function
#End Region

End Class
