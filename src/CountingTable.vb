' Defines a counting-table activity. Its property-grid settings bound a random start value and
' step. GenerateNewData draws one values table per exercise and avoids repeating a start/step
' pair, and CreateExercises wraps each table in a CountingTableExercise. Data flows from the
' settings into MyValuesTables, then into Items; ReadElement refills MyValuesTables from XML
' instead of generating. WriteElement and ReadElement mirror each other: settings, base content,
' then an Exercises element whose children each hold a values table followed by hints.
Imports System.ComponentModel

Public Class CountingTable
    Inherits TableActivity

#Region "Custom Properties"

    ''' <summary>
    ''' When False, the first and last cells are marked as answers; when True, they are shown as
    ''' given numbers (see CountingTableExercise.RefreshStructureFormat).
    ''' </summary>
    Private _showFirstLast As Boolean = False
    <VisualHint.SmartPropertyGrid.PropertyValueDisplayedAs("", "")> _
    <Browsable(True)> _
    Public Property ShowFirstLast() As Boolean
        Get
            Return _showFirstLast
        End Get
        Set(ByVal value As Boolean)
            _showFirstLast = value
        End Set
    End Property

    ''' <summary>
    ''' Bounds for the random starting number; the validator attributes limit each bound to
    ''' -1000..1000, and GenerateNewData draws between StartAtLow and StartAtHigh.
    ''' </summary>
    Private _startAtLow As Integer = 1
    <Browsable(True), VisualHint.SmartPropertyGrid.PropertyValidator(GetType(VisualHint.SmartPropertyGrid.PropertyValidatorMinMax), _
    -1000, 1000)> _
    Public Property StartAtLow() As Integer
        Get
            Return _startAtLow
        End Get
        Set(ByVal value As Integer)
            _startAtLow = value
        End Set
    End Property

    Private _startAtHigh As Integer = 9
    <Browsable(True), VisualHint.SmartPropertyGrid.PropertyValidator(GetType(VisualHint.SmartPropertyGrid.PropertyValidatorMinMax), _
    -1000, 1000)> _
    Public Property StartAtHigh() As Integer
        Get
            Return _startAtHigh
        End Get
        Set(ByVal value As Integer)
            _startAtHigh = value
        End Set
    End Property

    ''' <summary>
    ''' Bounds for the random step; the validator allows zero and negative values here as well.
    ''' </summary>
    Private _countByHigh As Integer = 9
    <Browsable(True), VisualHint.SmartPropertyGrid.PropertyValidator(GetType(VisualHint.SmartPropertyGrid.PropertyValidatorMinMax), _
    -1000, 1000)> _
    Public Property CountByHigh() As Integer
        Get
            Return _countByHigh
        End Get
        Set(ByVal value As Integer)
            _countByHigh = value
        End Set
    End Property

    Private _countByLow As Integer = 1
    <Browsable(True), VisualHint.SmartPropertyGrid.PropertyValidator(GetType(VisualHint.SmartPropertyGrid.PropertyValidatorMinMax), _
    -1000, 1000)> _
    Public Property CountByLow() As Integer
        Get
            Return _countByLow
        End Get
        Set(ByVal value As Integer)
            _countByLow = value
        End Set
    End Property

    ''' <summary>
    ''' Builds the grid page in three stages. The base secondary properties come first, and their
    ''' enumerator becomes the parent for this class's entries. Then come the ShowFirstLast checkbox
    ''' and the Start At and Count By subcategories, and last the base final properties. Properties
    ''' are bound by name string, so renaming a property means changing the matching literal here.
    ''' </summary>
    Public Overrides Sub GetProperties(ByVal propGrid As VisualHint.SmartPropertyGrid.PropertyGrid)

        If propGrid Is Nothing Then _
        Throw New System.ArgumentNullException("propGrid")

        Dim generalEnum As VisualHint.SmartPropertyGrid.PropertyEnumerator = Nothing
        Dim propEnum As VisualHint.SmartPropertyGrid.PropertyEnumerator = Nothing
        generalEnum = MyBase.GetSecondaryProperties(propGrid)

        With propGrid
            propEnum = .AppendProperty(generalEnum, 2, "Show First and Last Numbers", _
                                      Me, "ShowFirstLast", String.Empty)
            With propEnum.Property
                .Feel = propGrid.GetRegisteredFeel("checkbox")
                .Value.Look = New VisualHint.SmartPropertyGrid.PropertyCheckboxLook
                ' The tag differs from the range settings below, which use ExerciseSetGenerate, so
                ' whatever reads the tag can treat this change apart from them.
                .Tag = Enumerations.PropertyTagEnumeration.ExerciseSetUpdateSecondary
                .Comment = "Sets whether the first and last numbers are shown in the table."
            End With

            Dim rangeEnum As VisualHint.SmartPropertyGrid.PropertyEnumerator
            Dim rangeMin As Integer = -1000
            Dim rangeMax As Integer = 1000
            ' Produces text such as "-1,000 to 1,000" in an en-US culture, appended to each range
            ' comment; it has to be kept in step with the validator attributes by hand.
            Dim rangeText As String = rangeMin.ToString("N0", Globalization.CultureInfo.CurrentCulture) & " to " & _
            rangeMax.ToString("N0", Globalization.CultureInfo.CurrentCulture)

            propEnum = .AppendSubCategory(generalEnum, 1, "Start At")

            ' High is appended before Low, so the grid lists them in that order.
            rangeEnum = .AppendProperty(propEnum, 1, "Range High", _
                                      Me, "StartAtHigh", String.Empty)
            rangeEnum.Property.Comment = "Sets the high end of the start-at value range. Valid values: " & rangeText
            rangeEnum.Property.Tag = Enumerations.PropertyTagEnumeration.ExerciseSetGenerate

            rangeEnum = .AppendProperty(propEnum, 1, "Range Low", _
                                      Me, "StartAtLow", String.Empty)
            rangeEnum.Property.Comment = "Sets the low end of the start-at value range. Valid values: " & rangeText
            rangeEnum.Property.Tag = Enumerations.PropertyTagEnumeration.ExerciseSetGenerate

            rangeMin = -1000
            rangeMax = 1000
            rangeText = rangeMin.ToString("N0", Globalization.CultureInfo.CurrentCulture) & " to " & _
                         rangeMax.ToString("N0", Globalization.CultureInfo.CurrentCulture)

            propEnum = .AppendSubCategory(generalEnum, 1, "Count By")

            rangeEnum = .AppendProperty(propEnum, 1, "Range High", _
                                      Me, "CountByHigh", String.Empty)
            rangeEnum.Property.Comment = "Sets the high end of the count-by value range. Valid values: " & rangeText
            rangeEnum.Property.Tag = Enumerations.PropertyTagEnumeration.ExerciseSetGenerate

            rangeEnum = .AppendProperty(propEnum, 1, "Range Low", _
                                      Me, "CountByLow", String.Empty)
            rangeEnum.Property.Comment = "Sets the low end of the count-by value range. Valid values: " & rangeText
            rangeEnum.Property.Tag = Enumerations.PropertyTagEnumeration.ExerciseSetGenerate

        End With

        MyBase.GetFinalProperties(propGrid)

    End Sub

#End Region

    Public Sub New()

        MyBase.New()

        ElementName = "CountingTable"
        Name = "Counting Table"
        ' GenerateNewData produces this many values tables, one per exercise.
        NumberOfExercises = 2
        Instructions.Text = My.Resources.InstructionsTable
        OkToPrintForLimited = True

    End Sub

#Region "Data Properties"

    ''' <summary>
    ''' Rebuilds MyValuesTables from scratch, then sets ShowDuplicates if any table had to be
    ''' accepted as a repeat.
    ''' </summary>
    Public Overrides Sub GenerateNewData()

        Dim r, retry, pv, minCountBy, maxCountBy, minStartAt, maxStartAt As Integer
        Dim initialCount, countBy, startAt, endAt As Integer
        Dim instructions As String

        minCountBy = CountByLow
        maxCountBy = CountByHigh
        minStartAt = StartAtLow
        maxStartAt = StartAtHigh
        instructions = String.Empty

        ' Each low bound is passed with its high bound through CheckMinValue before any drawing,
        ' and the returned value replaces the low bound.
        minCountBy = MyMath.Utilities.CheckMinValue(minCountBy, maxCountBy)
        minStartAt = MyMath.Utilities.CheckMinValue(minStartAt, maxStartAt)

        MyValuesTables.Clear()

        ' DuplicateCount is reset here and counts only tables forced in on the last retry.
        DuplicateCount = 0
        For r = 0 To NumberOfExercises - 1
            retry = 0
            Dim vt As MyMath.ValuesTable
            ' Retry runs from 0 to 1000, so there are at most 1001 attempts. On attempt 1000 a
            ' still-duplicate table is added anyway and counted, retry becomes 1001 and the loop
            ' ends, so each pass of r adds exactly one table.
            Do
                vt = New MyMath.ValuesTable
                countBy = MyRandom.Next(minCountBy, maxCountBy + 1)
                initialCount = MyRandom.Next(minStartAt, maxStartAt + 1)

                vt.Build(Enumerations.OperationsEnumeration.Addition, Columns, Rows)

                pv = Columns * Rows
                ' This is the last value of a table with pv cells: initialCount + (pv - 1) *
                ' countBy. For 10 columns by 10 rows, a start of 5 and a step of 3 give 100 * 3 +
                ' 5 - 3 = 302.
                endAt = pv * countBy + initialCount - countBy

                ' For that example the text reads "Count by 3 from 5 to 302".
                instructions = "Count by " & countBy & " from " & _
                initialCount & " to " & endAt
                vt.SetCountingValues(initialCount, countBy, instructions)

                If IsDuplicate(vt) = False Then
                    MyValuesTables.Add(vt)
                    Exit Do
                End If

                If retry = 1000 Then
                    MyValuesTables.Add(vt)
                    DuplicateCount += 1
                End If

                retry += 1

            Loop While retry <= 1000

        Next

        If DuplicateCount > 0 Then ShowDuplicates = True

    End Sub

    ''' <summary>
    ''' Compares only CountFrom and CountBy against tables already accepted. It returns False while
    ''' MyValuesTables is empty, so the first table is always accepted.
    ''' </summary>
    Private Function IsDuplicate(ByVal table As MyMath.ValuesTable) As Boolean

        Dim t As Integer
        For t = 0 To MyValuesTables.Count - 1
            If MyValuesTables(t).CountFrom = table.CountFrom And MyValuesTables(t).CountBy = table.CountBy Then Return True
        Next
        Return False

    End Function

    ''' <summary>
    ''' Creates one exercise per values table, with ExerciseIndex set to its list position. It must
    ''' follow GenerateNewData or ReadElement so that MyValuesTables is filled.
    ''' </summary>
    Public Overrides Sub CreateExercises()

        Items.Clear()
        Dim MyExercise As CountingTableExercise
        Dim e As Integer
        For e = 0 To MyValuesTables.Count - 1
            MyExercise = New CountingTableExercise(MyValuesTables(e), ShowFirstLast)
            MyExercise.ExerciseIndex = e
            Items.Add(MyExercise)
        Next

    End Sub

    ''' <summary>
    ''' Copies the current ShowFirstLast into every exercise before the base step runs; each item is
    ''' cast to CountingTableExercise, so any other item type in Items makes the cast throw.
    ''' </summary>
    Public Overrides Sub ApplyShowFirstLast()

        Dim MyExercise As CountingTableExercise
        For Each item As Items.Item In Items
            MyExercise = CType(item, CountingTableExercise)
            MyExercise.ApplyShowFirstLast(ShowFirstLast)
        Next

        MyBase.ApplyShowFirstLast()

    End Sub

#End Region

#Region "Input/Output"

    ''' <summary>
    ''' Writes the outer element named by ElementName, the General-category properties, the base
    ''' content, then an Exercises element with one child per exercise. The two end-element calls
    ''' close Exercises and then the outer element, which is the layout ReadElement expects.
    ''' </summary>
    Public Overrides Function WriteElement(ByVal writer As System.Xml.XmlTextWriter) As System.Xml.XmlTextWriter

        If writer Is Nothing Then _
        Throw New System.ArgumentNullException("writer")

        writer.WriteStartElement(ElementName, "http://www.zallalor.com")
        writer = XmlUtilities.WriteProperties(writer, Me, "General")
        writer = MyBase.WriteElement(writer)

        writer.WriteStartElement("Exercises", "http://www.zallalor.com")

        For Each item As Items.Item In Items
            Dim MyExercise As CountingTableExercise = CType(item, CountingTableExercise)
            writer = MyExercise.WriteXml(writer)
        Next

        writer.WriteEndElement()

        writer.WriteEndElement()

        Return writer

    End Function

    ''' <summary>
    ''' Writes settings only, with no exercise data, for ReadOptions to restore.
    ''' </summary>
    Public Overrides Function WriteOptions(ByVal writer As System.Xml.XmlTextWriter) As System.Xml.XmlTextWriter

        If writer Is Nothing Then _
        Throw New System.ArgumentNullException("writer")

        writer = XmlUtilities.WriteProperties(writer, Me, "General")
        writer = MyBase.WriteOptions(writer)

        Return writer

    End Function

    ''' <summary>
    ''' Returns quietly on a null iterator instead of throwing as the writers do. It adds to
    ''' MyValuesTables and MyHintsCollections without clearing them.
    ''' </summary>
    Public Overrides Sub ReadElement(ByVal iterator As System.Xml.XPath.XPathNodeIterator)

        If iterator Is Nothing Then Exit Sub

        XmlUtilities.ReadProperties(iterator, Me, _
                          "General", "MyProperties")
        MyBase.ReadElement(iterator)

        Dim MyEnumerator As System.Xml.XPath.XPathNodeIterator
        Dim MyExercisesIterator As System.Xml.XPath.XPathNodeIterator
        Dim MyExerciseIterator As System.Xml.XPath.XPathNodeIterator

        Dim exercisesIterator As System.Xml.XPath.XPathNodeIterator = _
                           iterator.Current.SelectDescendants("Exercises", _
                           "http://www.zallalor.com", True)

        ' The result of MoveNext is not checked, so an Exercises element is assumed to exist.
        exercisesIterator.MoveNext()

        Dim exercisesEnumerator As System.Xml.XPath.XPathNodeIterator = _
               exercisesIterator.Current.SelectChildren(System.Xml.XPath.XPathNodeType.Element)

        If exercisesEnumerator.Count > 0 Then

            Do While exercisesEnumerator.MoveNext()
                ' Each Exercise element should hold two child elements, values table first and
                ' hints second, the order CountingTableExercise.WriteXml writes them; each child's
                ' own children go to the matching reader.
                MyExercisesIterator = exercisesEnumerator.Current.SelectChildren(System.Xml.XPath.XPathNodeType.Element)

                MyExercisesIterator.MoveNext()

                MyExerciseIterator = MyExercisesIterator.Current.SelectChildren(System.Xml.XPath.XPathNodeType.Element)

                Dim vt As MyMath.ValuesTable = New MyMath.ValuesTable
                vt.ReadDataFromXml(MyExerciseIterator)
                MyValuesTables.Add(vt)

                MyExercisesIterator.MoveNext()

                MyEnumerator = MyExercisesIterator.Current.SelectChildren(System.Xml.XPath.XPathNodeType.Element)
                Dim hs As MySystem.Hints = New MySystem.Hints
                hs.ReadDataFromXml(MyEnumerator)
                MyHintsCollections.Add(hs)

            Loop

        End If

    End Sub

    Public Overrides Sub ReadOptions(ByVal iterator As System.Xml.XPath.XPathNodeIterator)

        If iterator Is Nothing Then Exit Sub

        XmlUtilities.ReadProperties(iterator, Me, _
                          "General", "MyProperties")
        MyBase.ReadOptions(iterator)

    End Sub

#End Region

#Region "Methods"

    ''' <summary>
    ''' Returns the exercise's Edit result, and False for null items, non-exercise items or
    ''' exercises of another class.
    ''' </summary>
    Public Overrides Function EditItem(ByVal item As Items.Item) As Boolean

        If item Is Nothing Then Return False

        If item.ItemType = Enumerations.ItemTypeEnumeration.Exercise Then
            Dim MyItem As CountingTableExercise = TryCast(item,  _
                                          CountingTableExercise)

            If MyItem Is Nothing = False Then
                Return MyItem.Edit
            End If

        End If

        Return False

    End Function

    Public Overrides Function Clone() As Object

        ' Takes a shallow copy first, then hands it to the Clone overload that takes an object.
        Dim ob As CountingTable = CType(MemberwiseClone(), CountingTable)
        ob = CType(Clone(ob), CountingTable)
        Return ob

    End Function

#End Region

End Class
