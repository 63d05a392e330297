Imports System.Xml
Imports System.Xml.XPath
Imports VisualHint.SmartPropertyGrid
Imports ZallaLor.MathResourceStudio5.Components
Imports ZallaLor.MathResourceStudio5.Enumerations
Imports ZallaLor.MathResourceStudio5.Items

''' <summary>
''' Multiplication table drill activity. Each exercise is one ValuesTable. Its top row holds the
''' multiplicands, its left column the multipliers, and the inner cells the products.
''' </summary>
Public Class TableDrillMultiplication
    Inherits TableActivity

    ' Declare the unique properties of this activity.
    Private _multiplicand As TableDrillMultiplicationMultiplicand
    ''' <summary>
    ''' GetProperties, GenerateNewValues and Clone use this without checking it, so it must never be
    ''' Nothing. The constructor sets it.
    ''' </summary>
    Public Property Multiplicand() As TableDrillMultiplicationMultiplicand
        Get
            Return _multiplicand
        End Get
        Set(ByVal value As TableDrillMultiplicationMultiplicand)
            _multiplicand = value
        End Set
    End Property

    Private _multiplier As TableDrillMultiplicationMultiplier
    Public Property Multiplier() As TableDrillMultiplicationMultiplier
        Get
            Return _multiplier
        End Get
        Set(ByVal value As TableDrillMultiplicationMultiplier)
            _multiplier = value
        End Set
    End Property

    ' Create the code to get the options for this activity.
    Public Overrides Sub GetProperties(ByVal propGrid As PropertyGrid)
        If propGrid Is Nothing Then Throw New ArgumentNullException("propGrid")

        ' Get the parent's properties.
        Dim PropertyEnumerator As PropertyEnumerator = Nothing
        Dim CategoryEnum As PropertyEnumerator = Nothing

        ' Get the parent's properties.
        CategoryEnum = GetSecondaryProperties(propGrid)

        ' Get the unique properties.
        Multiplicand.GetProperties(propGrid, CategoryEnum, "Multiplicand (Column Values)")
        Multiplier.GetProperties(propGrid, CategoryEnum, "Multiplier (Row Values)")

        ' Get the parent's properties.
        GetFinalProperties(propGrid)
    End Sub

    Public Sub New()

        ' The factor objects are created first, so they exist before any options are read or
        ' shown.
        Multiplicand = New TableDrillMultiplicationMultiplicand
        Multiplier = New TableDrillMultiplicationMultiplier

        ElementName = "TableDrillMultiplication"
        Name = "Table-Drill Multiplication"
        NumberOfExercises = 2
        Instructions.Text = My.Resources.InstructionsTable
        OkToPrintForLimited = True
    End Sub

    ' Prepare the random values to be used in the activity.
    Public Overrides Sub GenerateNewData()
        ' Start a new ValuesTables object.
        MyValuesTables.Clear()

        ' Fill in the number of values we need.
        Dim I As Integer
        Dim ValuesTable1 As MyMath.ValuesTable
        For I = 0 To NumberOfExercises - 1
            ' Create a new values table and add it to the values tables collection.
            ValuesTable1 = New MyMath.ValuesTable
            ' One extra column and one extra row hold the factors. For example, Columns = 10 and
            ' Rows = 10 give an 11 x 11 table.
            ValuesTable1.Build(OperationsEnumeration.Multiplication, Columns + 1, Rows + 1)
            MyValuesTables.Add(ValuesTable1)
        Next

        ' Set the values.
        GenerateNewValues()
    End Sub
    Private Sub GenerateNewValues()
        ' Fill in the number of values we need.
        Dim MathDrillOperandColumnLow As Integer
        Dim MathDrillOperandRowLow As Integer
        Dim MathDrillOperandColumnHigh As Integer
        Dim MathDrillOperandRowHigh As Integer

        ' Set the range using the MyMultiplier object.
        MathDrillOperandColumnLow = Multiplicand.RangeLow
        MathDrillOperandRowLow = Multiplier.RangeLow
        MathDrillOperandColumnHigh = Multiplicand.RangeHigh
        MathDrillOperandRowHigh = Multiplier.RangeHigh

        ' An inverted range collapses to its high end. For example, low 12 and high 5 give the
        ' single value 5 for every header.
        If MathDrillOperandColumnLow > MathDrillOperandColumnHigh Then
            MathDrillOperandColumnLow = MathDrillOperandColumnHigh
        End If

        If MathDrillOperandRowLow > MathDrillOperandRowHigh Then
            MathDrillOperandRowLow = MathDrillOperandRowHigh
        End If

        ' Loop through each values table and create the exercises.
        Dim ValuesTable As MyMath.ValuesTable
        ' Every table gets the same ranges and orders. With Random order the tables differ only
        ' through MyRandom.
        For Each ValuesTable In MyValuesTables
            ' Fill in the values for the table.
            ValuesTable.SetColumnValues(MathDrillOperandColumnLow, MathDrillOperandColumnHigh, MyRandom, Multiplicand.Order)
            ValuesTable.SetRowValues(MathDrillOperandRowLow, MathDrillOperandRowHigh, MyRandom, Multiplier.Order)
        Next
    End Sub

    ' Create the code to create the exercises for this activity.
    Public Overrides Sub CreateExercises()
        Dim I As Integer
        Dim exercise As TableDrillMultiplicationExercise

        ' Clear the existing exercises.
        Items.Clear()

        ' ExerciseIndex is zero-based and matches the table's position in MyValuesTables.
        For I = 0 To MyValuesTables.Count - 1
            exercise = New TableDrillMultiplicationExercise(MyValuesTables(I))

            ' Calculate the solutions.
            exercise.CalculateSolution()

            ' Add the index.
            exercise.ExerciseIndex = I

            ' Add the exercise to the collection.
            Items.Add(exercise)
        Next
    End Sub

    ' Create the code to write the XML.
    Public Overrides Function WriteElement(ByVal writer As XmlTextWriter) As XmlTextWriter
        If writer Is Nothing Then Throw New ArgumentNullException("writer")

        writer.WriteStartElement(ElementName, "http://www.zallalor.com")

        ' Write the unique properties of this activity.
        writer = XmlUtilities.WriteProperties(writer, Me, "General")
        ' ReadElement and ReadOptions read these groups back by the same names, so renaming
        ' "General", "Multiplicand" or "Multiplier" breaks loading saved files.
        XmlUtilities.WriteProperties(writer, Multiplicand, "Multiplicand")
        XmlUtilities.WriteProperties(writer, Multiplier, "Multiplier")

        ' Write the parental properties.
        writer = MyBase.WriteElement(writer)

        ' Write the exercises.
        writer.WriteStartElement("Exercises", "http://www.zallalor.com")
        Dim Item As TableDrillMultiplicationExercise
        ' Each exercise writes its values table first and its hints second. ReadElement relies on
        ' that order.
        For Each Item In Items
            writer = Item.WriteXml(writer)
        Next
        writer.WriteEndElement()

        writer.WriteEndElement()

        Return writer
    End Function
    ''' <summary>
    ''' Writes the same option groups as WriteElement, but without the exercises.
    ''' </summary>
    Public Overrides Function WriteOptions(ByVal writer As XmlTextWriter) As XmlTextWriter
        If writer Is Nothing Then Throw New ArgumentNullException("writer")

        writer = XmlUtilities.WriteProperties(writer, Me, "General")
        XmlUtilities.WriteProperties(writer, Multiplicand, "Multiplicand")
        XmlUtilities.WriteProperties(writer, Multiplier, "Multiplier")
        writer = MyBase.WriteOptions(writer)
        Return writer
    End Function

    ' Create the code to read the XML.
    Public Overrides Sub ReadElement(ByVal iterator As XPathNodeIterator)
        ' A Nothing iterator leaves the activity unchanged.
        If iterator IsNot Nothing Then
            ' Read the unique properties of this activity.
            XmlUtilities.ReadProperties(iterator, Me, "General", "MyProperties")
            XmlUtilities.ReadProperties(iterator, Multiplicand, "Multiplicand")
            XmlUtilities.ReadProperties(iterator, Multiplier, "Multiplier")

            ' Read the parental properties.
            MyBase.ReadElement(iterator)

            ' Read the exercises.
            ' Create an iterator for this activity.
            Dim IteratorChild1 As XPathNodeIterator = iterator.Current.SelectDescendants("Exercises", "http://www.zallalor.com", True)
            ' Get the first item.
            IteratorChild1.MoveNext()

            ' Create an iterator for the exercises.
            Dim IteratorChild2 As XPathNodeIterator = IteratorChild1.Current.SelectChildren(XPathNodeType.Element)
            ' An empty Exercises element adds no tables or hints.
            If IteratorChild2.Count > 0 Then
                Dim IteratorExercise As XPathNodeIterator
                Dim IteratorDataChild As XPathNodeIterator
                Dim IteratorDataHints As XPathNodeIterator
                ' Process each exercise.
                While IteratorChild2.MoveNext
                    ' Create an iterator for the data of the exercise.
                    IteratorExercise = IteratorChild2.Current.SelectChildren(XPathNodeType.Element)

                    ' Read the values.
                    IteratorExercise.MoveNext()
                    ' The first child element of an exercise is always read as the values table
                    ' and the second as the hints. This matches the order
                    ' TableDrillMultiplicationExercise.WriteXml writes them.
                    IteratorDataChild = IteratorExercise.Current.SelectChildren(XPathNodeType.Element)
                    Dim ValuesTable As New MyMath.ValuesTable
                    ValuesTable.ReadDataFromXml(IteratorDataChild)
                    MyValuesTables.Add(ValuesTable)

                    ' Read the hints.
                    IteratorExercise.MoveNext()
                    IteratorDataHints = IteratorExercise.Current.SelectChildren(XPathNodeType.Element)
                    Dim Hints As New MySystem.Hints
                    Hints.ReadDataFromXml(IteratorDataHints)
                    MyHintsCollections.Add(Hints)
                End While
            End If
        End If
    End Sub
    ''' <summary>
    ''' Reads only the option groups and leaves existing tables and exercises alone.
    ''' </summary>
    Public Overrides Sub ReadOptions(ByVal iterator As XPathNodeIterator)
        If iterator IsNot Nothing Then
            XmlUtilities.ReadProperties(iterator, Me, "General", "MyProperties")
            XmlUtilities.ReadProperties(iterator, Multiplicand, "Multiplicand")
            XmlUtilities.ReadProperties(iterator, Multiplier, "Multiplier")
            MyBase.ReadOptions(iterator)
        End If
    End Sub

    ' Create the code to edit the item.
    Public Overrides Function EditItem(ByVal item As Item) As Boolean
        ' Any item that is not a TableDrillMultiplicationExercise falls through and returns False,
        ' the default of a Boolean function.
        If item IsNot Nothing AndAlso item.ItemType = ItemTypeEnumeration.Exercise Then
            Dim exercise As TableDrillMultiplicationExercise = TryCast(item, TableDrillMultiplicationExercise)
            If exercise IsNot Nothing Then
                Return exercise.Edit()
            End If
        End If
    End Function

    ' Create the clone procedure for the activity.
    Public Overrides Function Clone() As Object
        ' First create a new object.
        Dim Item As TableDrillMultiplication = CType(MemberwiseClone(), TableDrillMultiplication)

        ' Deep clones.
        Item.Multiplicand = CType(Multiplicand.Clone, TableDrillMultiplicationMultiplicand)
        ' MemberwiseClone leaves the clone sharing the original's factor objects. Copying both of
        ' them means that changing ranges on one activity leaves the other alone.
        Item.Multiplier = CType(Multiplier.Clone, TableDrillMultiplicationMultiplier)

        ' Clone the stuff from the parent.
        Item = CType(Clone(Item), TableDrillMultiplication)

        Return Item
    End Function

End Class
