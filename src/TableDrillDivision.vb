Imports System.Drawing.Font
Imports System.Drawing.Drawing2D
Imports System.Xml
Imports System.Drawing.Image
Imports ZallaLor.MathResourceStudio5.Items
Imports ZallaLor.MathResourceStudio5.MySystem
Imports ZallaLor.MathResourceStudio5.MyMath
Imports ZallaLor.MathResourceStudio5.Components
Imports ZallaLor.MathResourceStudio5.Enumerations
Imports System.Xml.XPath
Imports VisualHint.SmartPropertyGrid

''' <summary>
''' Activity that builds division table drills. Dividend settings fill the column keys and Divisor
''' settings fill the row keys of each table.
''' </summary>
Public Class TableDrillDivision
    Inherits TableActivity

#Region " Member variables"

    ''' <summary>
    ''' Each instance starts with its own settings objects. Clone replaces both, so copies never
    ''' share them.
    ''' </summary>
    Private _dividend As New TableDrillDivisionDividend
    Private _divisor As New TableDrillDivisionDivisor

#End Region

#Region " Public properties"

    ''' <summary>
    ''' Get/set the Dividend object
    ''' </summary>
    ''' <value></value>
    ''' <remarks></remarks>
    Public Property Dividend() As TableDrillDivisionDividend
        Get
            Return _dividend
        End Get
        Set(ByVal value As TableDrillDivisionDividend)
            _dividend = value
        End Set
    End Property

    ''' <summary>
    ''' Get/set the Divisor object
    ''' </summary>
    ''' <value></value>
    ''' <remarks></remarks>
    Public Property Divisor() As TableDrillDivisionDivisor
        Get
            Return _divisor
        End Get
        Set(ByVal value As TableDrillDivisionDivisor)
            _divisor = value
        End Set
    End Property

#End Region

#Region " Public methods"

    ''' <summary>
    ''' Add math property definitions to object
    ''' </summary>
    ''' <param name="propGrid"></param>
    ''' <remarks></remarks>
    Public Overrides Sub GetProperties(ByVal propGrid As PropertyGrid)
        If propGrid Is Nothing Then
            Throw New ArgumentNullException("propGrid")
        End If
        Dim PropertyEnum As PropertyEnumerator = Nothing
        Dim catEnum As PropertyEnumerator = Nothing
        ' The Dividend and Divisor subcategories are appended under the enumerator returned here
        ' in call order, so the grid shows Dividend first.
        PropertyEnum = GetSecondaryProperties(propGrid)
        Dividend.GetProperties(propGrid, PropertyEnum, "Dividend (Column Values)")
        Divisor.GetProperties(propGrid, PropertyEnum, "Divisor (Row Values)")
        GetFinalProperties(propGrid)
    End Sub

    ''' <summary>
    ''' Constructor
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub New()
        MyBase.New()
        ElementName = "TableDrillDivision"
        Name = "Table Drill Division"
        NumberOfExercises = 2
        Instructions.Text = My.Resources.InstructionsTable
    End Sub

    ''' <summary>
    ''' Clears and populates the MyValuesTables collection with newly generated ValuesTable objects
    ''' </summary>
    ''' <remarks></remarks>
    Public Overrides Sub GenerateNewData()
        ' Existing tables are dropped, so edits made through EditItem are lost when data is
        ' regenerated.
        MyValuesTables.Clear()
        ' One table is built per exercise. With NumberOfExercises at 0 or below, the collection
        ' stays empty.
        For i As Integer = 0 To NumberOfExercises - 1
            ' Create a new ValuesTable object
            Dim valuesTable As New ValuesTable

            ' Build the value table object with random values
            ' YOU MUST ADD 1 TO COLUMNS AND ROWS BECAUSE ADDITION TABLE VALUE TABLE WASN'T BUILT WITH THE KEY BEING PART OF THE COLUMN AND ROW LETHGTS
            valuesTable.Build(OperationsEnumeration.Division, Me.Columns + 1, Me.Rows + 1)

            ' Add the randomly-generated value table to the collection
            MyValuesTables.Add(valuesTable)
        Next i
        ' Generate new values for the collection of ValuesTable objects
        GenerateNewValues()
    End Sub

    ''' <summary>
    ''' Generate the value for each of the ValueTable objects in the MyValueTables property
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub GenerateNewValues()

        ' Set numeric data based on dividend properties
        Dim dividendHighValue As Integer
        Dim dividendLowValue As Integer
        dividendLowValue = Dividend.RangeLow
        dividendHighValue = Dividend.RangeHigh

        ' Set numeric data based on divisor properties
        Dim divisorHighValue As Integer
        Dim divisorLowValue As Integer
        divisorLowValue = Divisor.RangeLow
        divisorHighValue = Divisor.RangeHigh

        ' An inverted range collapses to its high end instead of being swapped. For example, low
        ' 50 and high 30 make every dividend 30.
        If dividendLowValue > dividendHighValue Then
            dividendLowValue = dividendHighValue
        End If
        ' Divisors follow the same rule: low 9 and high 4 make every divisor 4.
        If divisorLowValue > divisorHighValue Then
            divisorLowValue = divisorHighValue
        End If

        ' Generate new values for the problem(s)
        For Each valuesTable As ValuesTable In MyValuesTables
            ' Columns get dividends and rows get divisors, and both calls draw from the shared
            ' MyRandom instance.
            valuesTable.SetColumnValues(dividendLowValue, dividendHighValue, Me.MyRandom, Dividend.Order)
            valuesTable.SetRowValues(divisorLowValue, divisorHighValue, Me.MyRandom, Divisor.Order)
        Next valuesTable
    End Sub

    ''' <summary>
    ''' Create exercises that feature randomly-generated value tables with values pre-populated
    ''' </summary>
    ''' <remarks>Overrides Activity.CreateExercises</remarks>
    Public Overrides Sub CreateExercises()
        ' Clear the Exercises collection
        Items.Clear()

        ' Build exercises
        For i As Integer = 0 To MyValuesTables.Count - 1
            Dim exercise As New TableDrillDivisionExercise(MyValuesTables(i))
            ' The answer key is filled in before the exercise is added, so every item in Items
            ' already carries its solution.
            exercise.CalculateSolution()
            ' ExerciseIndex matches the table's position in MyValuesTables.
            exercise.ExerciseIndex = i
            Items.Add(exercise)
        Next i
    End Sub

    ''' <summary>
    ''' Write xml for this object
    ''' </summary>
    ''' <param name="writer"></param>
    ''' <returns>writer as XmlTextWriter</returns>
    ''' <remarks></remarks>
    Public Overrides Function WriteElement(ByVal writer As System.Xml.XmlTextWriter) As System.Xml.XmlTextWriter
        ' Sections are written in this order: General, Dividend, Divisor, base items, then
        ' Exercises. ReadElement reads them in the same order, so keep the two in step.
        If writer Is Nothing Then
            Throw New ArgumentNullException("writer")
        End If
        ' <TableDrillDivision ...>
        writer.WriteStartElement(ElementName, "http://www.zallalor.com")

        ' ***** General options *****
        writer = XmlUtilities.WriteProperties(writer, Me, "General")

        ' ***** Options for Dividend *****
        XmlUtilities.WriteProperties(writer, Dividend, "Dividend")

        ' ***** Options for Divisor *****
        XmlUtilities.WriteProperties(writer, Divisor, "Divisor")

        ' ***** Base activity items *****
        writer = MyBase.WriteElement(writer)

        ' <Exercises>
        writer.WriteStartElement("Exercises", "http://www.zallalor.com")
        ' Write each TableDrillDivisionExercise object
        For Each exercise As TableDrillDivisionExercise In Items
            ' Each exercise writes one Exercise element. Its first child is the values table and
            ' its second is the hints, which is the positional layout ReadElement expects.
            writer = exercise.WriteXml(writer)
        Next exercise

        ' </Exercises>
        writer.WriteEndElement()

        ' </TableDrillDivision>
        writer.WriteEndElement()
        Return writer
    End Function

    ''' <summary>
    ''' Writes xml for storing property settings only
    ''' </summary>
    ''' <param name="writer"></param>
    ''' <returns></returns>
    Public Overrides Function WriteOptions(ByVal writer As System.Xml.XmlTextWriter) As System.Xml.XmlTextWriter
        ' Only InvalidOperationException is caught. The ArgumentNullException thrown below is not,
        ' so a null writer still reaches the caller.
        Try
            If writer Is Nothing Then
                Throw New ArgumentNullException("writer")
            End If

            ' ***** General options *****
            writer = XmlUtilities.WriteProperties(writer, Me, "General")

            ' ***** Options for Dividend *****
            XmlUtilities.WriteProperties(writer, Dividend, "Dividend")

            ' ***** Options for Divisor *****
            XmlUtilities.WriteProperties(writer, Divisor, "Divisor")


            ' ***** Base activity items *****
            writer = MyBase.WriteOptions(writer)
            Return writer

        Catch ex As InvalidOperationException
            Exceptions.Handle(ex)
            ' After a handled failure, the writer is returned with whatever had been written so
            ' far.
            Return writer
        Finally
        End Try

    End Function

    ''' <summary>
    ''' Read xml for this object
    ''' </summary>
    ''' <param name="iterator"></param>
    ''' <remarks></remarks>
    Public Overrides Sub ReadElement(ByVal iterator As System.Xml.XPath.XPathNodeIterator)
        ' A null iterator reads nothing and leaves the current settings and tables as they were.
        If iterator IsNot Nothing Then
            ' ***** General options *****
            XmlUtilities.ReadProperties(iterator, Me, "General")

            ' ***** Options for Dividend *****
            XmlUtilities.ReadProperties(iterator, Dividend, "Dividend")

            ' ***** Options for Divisor *****
            XmlUtilities.ReadProperties(iterator, Divisor, "Divisor")

            ' ***** Base activity items *****
            MyBase.ReadElement(iterator)

            ' <Exercises>
            Dim exercisesIterator As XPathNodeIterator = iterator.Current.SelectDescendants("Exercises", "http://www.zallalor.com", True)
            Dim exerciseIterator As XPathNodeIterator
            Dim itemsIterator As XPathNodeIterator
            ' Only the first Exercises element found among the descendants is read.
            exercisesIterator.MoveNext()

            ' ***** ValuesTables and Hints Collections *****
            ' Populate the ValuesTables and Hints collections
            ' Find '<Exercise>' elements
            Dim myIterator As XPathNodeIterator = exercisesIterator.Current.SelectChildren(XPathNodeType.Element)
            ' Tables and hints are appended. Entries already in MyValuesTables and
            ' MyHintsCollections are not cleared first.
            If myIterator.Count > 0 Then
                While myIterator.MoveNext()
                    ' Children of each Exercise are taken by position, not by name: the first is
                    ' read as a ValuesTable and the second as Hints.
                    exerciseIterator = myIterator.Current.SelectChildren(XPathNodeType.Element)

                    ' Move to the <ValuesTable> element
                    exerciseIterator.MoveNext()

                    ' Select ValuesTable element
                    itemsIterator = exerciseIterator.Current.SelectChildren(XPathNodeType.Element)

                    ' Create a new values table
                    Dim valuesTable As New ValuesTable

                    ' Call function to parse nodeIterator for ValuesTable data
                    valuesTable.ReadDataFromXml(itemsIterator)

                    ' Add the value table to the collection
                    MyValuesTables.Add(valuesTable)

                    ' Move to <Hints> element
                    exerciseIterator.MoveNext()

                    ' Select Hints element
                    itemsIterator = exerciseIterator.Current.SelectChildren(XPathNodeType.Element)

                    ' Create new Hints object
                    Dim hints As New Hints

                    ' Read the Hints element
                    hints.ReadDataFromXml(itemsIterator)

                    ' Add hints to hints collection
                    MyHintsCollections.Add(hints)
                End While
            End If
        End If
    End Sub

    ''' <summary>
    ''' Read xml for property settings
    ''' </summary>
    ''' <param name="iterator"></param>
    ''' <remarks></remarks>
    Public Overrides Sub ReadOptions(ByVal iterator As XPathNodeIterator)
        ' Reads the same sections WriteOptions writes. No exercises or tables are loaded.
        If iterator IsNot Nothing Then
            ' ***** General options *****
            XmlUtilities.ReadProperties(iterator, Me, "General")

            ' ***** Options for Dividend *****
            XmlUtilities.ReadProperties(iterator, Dividend, "Dividend")

            ' ***** Options for Divisor *****
            XmlUtilities.ReadProperties(iterator, Divisor, "Divisor")

            ' ***** Base activity items *****
            MyBase.ReadOptions(iterator)
        End If
    End Sub

    ''' <summary>
    ''' Pop-up the editing form for editing items
    ''' </summary>
    ''' <param name="item"></param>
    ''' <returns></returns>
    Public Overrides Function EditItem(ByVal item As Items.Item) As Boolean
        ' Returns False when the item is Nothing, is not an exercise, or is a different exercise
        ' type.
        If item IsNot Nothing Then
            If item.ItemType = ItemTypeEnumeration.Exercise Then
                Dim exercise As TableDrillDivisionExercise = TryCast(item, TableDrillDivisionExercise)
                If exercise IsNot Nothing Then
                    Return exercise.Edit()
                End If
            End If
        End If
    End Function

    Public Overrides Function Clone() As Object
        ' MemberwiseClone shares references, so the settings objects are replaced with their own
        ' copies below.
        Dim copy As TableDrillDivision = MemberwiseClone()
        copy.Dividend = Dividend.Clone
        copy.Divisor = Divisor.Clone
        copy = Clone(copy)
        Return copy
    End Function

#End Region

End Class
