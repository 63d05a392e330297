' Generates and manages a worksheet set of line-measuring exercises. Random raw lengths are drawn
' between the minimum and maximum settings, and each is wrapped in a value set that calculates its
' own solution. One exercise is then built over each value set. The value sets are the only
' generated data that is saved. Generating, reopening and shuffling all rebuild in the same order:
' value sets, then CreateExercises, then CreateStructure. WriteElement and ReadElement store the
' options, the base data and the value set list, in that order.
Imports ZallaLor.MathResourceStudio5.Enumerations
Imports ZallaLor.MathResourceStudio5.MyMath
Imports ZallaLor.MathResourceStudio5.MyCollections
Imports ZallaLor.MathResourceStudio5.DocData
Imports ZallaLor.MathResourceStudio5.Items
Imports VisualHint.SmartPropertyGrid
Imports System.ComponentModel
Imports System.Xml.XPath

Namespace Geometry
Public Class MeasuringLines
    Inherits ExerciseSet

    ''' <summary>
    ''' Holds the generated data. Each exercise keeps a reference to one of these entries, so the
    ''' list must be filled before CreateExercises runs.
    ''' </summary>
    Private _valueSets As New TCollection(Of MeasuringLinesValueSet)
    Public ReadOnly Property ValueSets() As TCollection(Of MeasuringLinesValueSet)
        Get
            Return Me._valueSets
        End Get
    End Property

#Region "Properties"
    ''' <summary>
    ''' Holds the unit, or fraction of an inch, that answers are rounded to. It is one of the seven
    ''' strings shown as radio buttons in GetProperties, and it is copied into each value set before
    ''' that set's solution is calculated.
    ''' </summary>
    Private _measureToNearest As String = "cm"
    <Browsable(True)> _
    <PropertyValueDisplayedAsAttribute(New String() {"cm", "mm", "1""", "1/2""", "1/4""", "1/8""", "1/16"""})> _
    Public Property MeasureToNearest() As String
        Get
            Return Me._measureToNearest
        End Get
        Set(ByVal value As String)
            Me._measureToNearest = value
        End Set
    End Property

    ''' <summary>
    ''' Sets the longest raw line length drawn by GenerateNewData, in the hundredths-of-an-inch
    ''' units described in GetProperties. The grid validator keeps it within 25 to 1300.
    ''' </summary>
    Private _maxLength As Integer = 700
    <Browsable(True)> _
    <PropertyValidator(GetType(PropertyValidatorMinMax), New Object() {25, 1300})> _
    Public Property MaxLength() As Integer
        Get
            Return Me._maxLength
        End Get
        Set(ByVal value As Integer)
            Me._maxLength = value
        End Set
    End Property

    ''' <summary>
    ''' Sets the shortest raw line length. Nothing here keeps it at or below MaxLength, so
    ''' GenerateNewData passes both values through Utilities.CheckMinValue before drawing.
    ''' </summary>
    Private _minLength As Integer = 100
    <Browsable(True)> _
    <PropertyValidator(GetType(PropertyValidatorMinMax), New Object() {25, 1300})> _
    Public Property MinLength() As Integer
        Get
            Return Me._minLength
        End Get
        Set(ByVal value As Integer)
            Me._minLength = value
        End Set
    End Property
#End Region

    ''' <summary>
    ''' Adds the three generation options between the base class's initial and final grid entries,
    ''' and gives each one the ExerciseSetGenerate tag.
    ''' </summary>
    Public Overrides Sub GetProperties(ByVal propGrid As VisualHint.SmartPropertyGrid.PropertyGrid)
        If (propGrid Is Nothing) Then Throw New ArgumentNullException("propGrid")

        Dim initial, cat As VisualHint.SmartPropertyGrid.PropertyEnumerator
        initial = Me.GetInitialProperties(propGrid)

        cat = propGrid.AppendProperty(initial, 3, "Measure to Nearest", Me, "MeasureToNearest", "")
        cat.Property.Feel = propGrid.GetRegisteredFeel("radiobutton")
        cat.Property.Value.Look = New PropertyRadioButtonLook
        ' Makes the row tall enough for one radio button per displayed value, which is seven with
        ' the current attribute list.
        cat.Property.HeightMultiplier = cat.Property.Value.GetDisplayedValues.Length
        cat.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate
        cat.Property.Comment = "Sets the measuring task."

        cat = propGrid.AppendProperty(initial, 5, "Minimum Line Length", Me, "MinLength", "")
        cat.Property.Feel = propGrid.GetRegisteredFeel("editupdown")
        cat.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate
        cat.Property.Comment = "Sets the minimum length of the lines in 100ths of an inch (25 = 1/4 inch, 40 = 1 cm). Valid values: 25 to 1300"

        cat = propGrid.AppendProperty(initial, 5, "Maximum Line Length", Me, "MaxLength", "")
        cat.Property.Feel = propGrid.GetRegisteredFeel("editupdown")
        cat.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate
        cat.Property.Comment = "Sets the maximum length of the lines in 100ths of an inch (25 = 1/4 inch, 40 = 1 cm). Valid values: 25 to 1300"

        Me.GetFinalProperties(propGrid)

    End Sub

    ''' <summary>
    ''' ElementName is also the element name that WriteElement writes.
    ''' </summary>
    Public Sub New()
        Me.ElementName = "Geometry.MeasuringLines"
        Me.Name = "Measuring Lines"
        Me.Instructions.Text = "Measure the lines."
        Me.HasAnswerBank = True
    End Sub

    'Generate Data
    Public Overrides Sub ExerciseSetGenerate()
        ' Order matters here: exercises are built over the fresh value sets, and structures over
        ' the fresh exercises, before the base class runs its part.
        Me.GenerateNewData()
        Me.CreateExercises()
        Me.CreateStructure()
        MyBase.ExerciseSetGenerate()
    End Sub

    Public Overrides Sub SetupAfterOpen(ByVal width As Integer)
        ' Only value sets are stored, so solutions are recalculated from the loaded raw lengths
        ' using the MeasureToNearest that was read with the options. Exercises and layout are then
        ' rebuilt from scratch.
        Me.SetSolutions()
        Me.CreateExercises()
        Me.CreateStructure()
        Me.RefreshStructure()
        MyBase.SetupAfterOpen(width)
    End Sub

    Public Overrides Sub Refresh()
        MyBase.Refresh()
        Me.RefreshStructure()
    End Sub

    Public Overrides Sub ExerciseSetUpdate()
        MyBase.ExerciseSetUpdate()
    End Sub

    'Generate Data
    Public Overrides Sub GenerateNewData()
        ' For each exercise, draws lengths until one has a LineLength not already in the list,
        ' making at most 1001 attempts. On the last attempt (key = 1000) the value set is kept
        ' even if it repeats and is counted in DuplicateCount; key then becomes 1001 and the loop
        ' ends.
        Dim min, length As Integer
        Dim key, max As Integer
        min = Me.MinLength
        max = Me.MaxLength
        min = Utilities.CheckMinValue(min, max)
        Me.ValueSets.Clear()
        Me.DuplicateCount = 0

        Dim vs As MeasuringLinesValueSet
        For index As Integer = 0 To Me.NumberOfExercises - 1
            key = 0
            Do
                vs = New MeasuringLinesValueSet
                ' The upper bound of Next is exclusive, so adding 1 makes MaxLength reachable:
                ' with 100 and 700, lengths run from 100 to 700 inclusive.
                length = Me.MyRandom.Next(min, max + 1)
                vs.MeasureToNearest = Me.MeasureToNearest
                vs.RawLineLength = length
                ' Each candidate gets its unit and solution before the duplicate check.
                ' IsDuplicate compares LineLength, not RawLineLength.
                vs.CalculateSolution()
                If Me.IsDuplicate(vs) = False Then
                    Me.ValueSets.Add(vs)
                    Exit Do
                End If
                If key = 1000 Then
                    Me.ValueSets.Add(vs)
                    Me.DuplicateCount += 1
                End If
                key += 1
            Loop While key <= 1000
        Next

        ' The flag is raised only when at least one forced duplicate was kept in this run.
        If Me.DuplicateCount > 0 Then Me.ShowDuplicates = True
    End Sub

    ''' <summary>
    ''' Scans every value set generated so far, so a full run does work that grows with the square
    ''' of NumberOfExercises. An empty list gives False.
    ''' </summary>
    Private Function IsDuplicate(ByVal valueSet As MeasuringLinesValueSet) As Boolean
        For c As Integer = 0 To Me.ValueSets.Count - 1
            If Me.ValueSets(c).LineLength = valueSet.LineLength Then Return True
        Next c
        Return False
    End Function

    ''' <summary>
    ''' Reapplies the current unit to every stored value set and recalculates it, so reopened
    ''' answers follow MeasureToNearest.
    ''' </summary>
    Private Sub SetSolutions()
        For Each vs As MeasuringLinesValueSet In Me.ValueSets
            vs.MeasureToNearest = Me.MeasureToNearest
            vs.CalculateSolution()
        Next

    End Sub

    'Structure
    Public Sub CreateExercises()
        ' Discards the existing exercises and builds one per value set. Each receives the value
        ' set object itself, not a copy, so Edit changes the stored data; ExerciseIndex records
        ' that value set's position in the list.
        Dim ex As MeasuringLinesExercise
        Me.Items.Clear()
        For c As Integer = 0 To Me.ValueSets.Count - 1
            ex = New MeasuringLinesExercise(Me.ValueSets(c))
            ex.ExerciseIndex = c
            Me.Items.Add(ex)
        Next
    End Sub

    Public Sub CreateStructure()
        For Each ex As Exercise In Me.Items
            ex.CreateStructure()
        Next
    End Sub

    Public Sub RefreshStructure()
        Dim textFont As Font = Me.Appearance.MyFont
        ' Creates a secondary font at 70% of the set's font size, so 12 pt gives 8.4 pt. It is
        ' handed to every solution label and disposed once all exercises have been formatted.
        Dim reducedTextFont As New Font(textFont.FontFamily, CType((textFont.Size * 0.7), Single), textFont.Style)

        ' For Each casts every item to MeasuringLinesExercise, so Items must hold only that type
        ' here.
        For Each ex As MeasuringLinesExercise In Me.Items
            ex.RefreshStructureFormat(textFont, reducedTextFont, Me.Appearance.MyColor, Me.Appearance.MyKeyColor)
            ex.RefreshExerciseNumber(Me.Numbering.MyFont, Me.Numbering.MyColor)
            ex.CalculateDimensions()
        Next ex

        reducedTextFont.Dispose()

    End Sub

    ''' <summary>
    ''' Copies the value sets and exercises into new lists in scrambled order, then refills both
    ''' originals with further clones. The two lists must stay the same length and aligned by
    ''' position, because one index picks from both.
    ''' </summary>
    Public Overrides Sub Shuffle()
        Dim scrambledNumbers As TCollection(Of Integer)
        Dim scrambledVS As New TCollection(Of MeasuringLinesValueSet)
        Dim scrambledEx As New ItemCollection

        ' Each returned number is used as an index into both lists, so it must lie between 0 and
        ' Count - 1.
        scrambledNumbers = Utilities.GetScrambledIntegers(Me.ValueSets.Count)

        For i As Integer = 0 To Me.ValueSets.Count - 1
            scrambledVS.Add(CType(Me.ValueSets.Item(scrambledNumbers(i)).Clone, MeasuringLinesValueSet))
            scrambledEx.Add(CType(Me.Items.Item(scrambledNumbers(i)).Clone, Exercise))
        Next i

        Me.ValueSets.Clear()
        Me.Items.Clear()

        For Each vs As MeasuringLinesValueSet In scrambledVS
            Me.ValueSets.Add(CType(vs.Clone, MeasuringLinesValueSet))
        Next

        Dim ex As Exercise
        For Each ex In scrambledEx
            Me.Items.Add(CType(ex.Clone, Exercise))
        Next

        ' Exercises are rebuilt on the shuffled value sets so that each shares its value set.
        ' Each keeps its old index, the key of its own answer bank entry.
        Me.CreateExercises()
        Me.KeepExerciseIndexes(scrambledEx)
        Me.CreateStructure()
        Me.RefreshStructure()

    End Sub

#Region "File-IO"

#Region "Save"
    ''' <summary>
    ''' Writes the set as one element: the options under "General", then the base data, then a
    ''' ValueSets child with each value set in list order. ReadElement expects this layout.
    ''' </summary>
    Public Overrides Function WriteElement(ByVal writer As System.Xml.XmlTextWriter) As System.Xml.XmlTextWriter
        If (writer Is Nothing) Then Throw New ArgumentNullException("writer")

        writer.WriteStartElement(Me.ElementName, "http://www.zallalor.com")

        writer = XmlUtilities.WriteProperties(writer, Me, "General")

        writer = MyBase.WriteElement(writer)

        writer.WriteStartElement("ValueSets", "http://www.zallalor.com")

        For Each vs As MeasuringLinesValueSet In Me.ValueSets
            writer = vs.WriteXml(writer)
        Next

        writer.WriteEndElement()

        'Close the main element
        writer.WriteEndElement()

        Return writer
    End Function

    Public Overrides Function WriteOptions(ByVal writer As System.Xml.XmlTextWriter) As System.Xml.XmlTextWriter
        If (writer Is Nothing) Then Throw New ArgumentNullException("writer")

        ' Writes only the settings and no value sets, so saved options carry no generated lines.
        writer = XmlUtilities.WriteProperties(writer, Me, "General")

        writer = MyBase.WriteOptions(writer)

        Return writer

    End Function
#End Region

#Region "Read"
    ''' <summary>
    ''' Reads the options and base data, then locates the first ValueSets descendant. Each of its
    ''' child elements becomes one value set, which is read from that element's own children and
    ''' appended to the current list.
    ''' </summary>
    Public Overrides Sub ReadElement(ByVal iterator As System.Xml.XPath.XPathNodeIterator)
        If (iterator Is Nothing) Then Exit Sub

        XmlUtilities.ReadProperties(iterator, Me, "General")

        MyBase.ReadElement(iterator)

        Dim itX As XPathNodeIterator
        Dim vsIterator As System.Xml.XPath.XPathNodeIterator = iterator.Current.SelectDescendants("ValueSets", "http://www.zallalor.com", True)
        vsIterator.MoveNext()
        vsIterator = vsIterator.Current.SelectChildren(XPathNodeType.Element)
        If vsIterator.Count > 0 Then
            Dim vs As MeasuringLinesValueSet
            Do While vsIterator.MoveNext()
                vs = New MeasuringLinesValueSet
                itX = vsIterator.Current.SelectChildren(XPathNodeType.Element)
                vs.ReadXml(itX)
                Me.ValueSets.Add(vs)
            Loop
        End If

    End Sub

    Public Overrides Sub ReadOptions(ByVal iterator As System.Xml.XPath.XPathNodeIterator)
        If iterator Is Nothing Then Exit Sub

        XmlUtilities.ReadProperties(iterator, Me, "General")

        MyBase.ReadOptions(iterator)

    End Sub
#End Region

#End Region

    ''' <summary>
    ''' Returns True only when the editor is confirmed with a value. Every other path ends without a
    ''' Return, so the result is False. On success, the answer bank entry at the exercise's
    ''' ExerciseIndex is replaced with the new formatted solution.
    ''' </summary>
    Public Overrides Function EditItem(ByVal item As ZallaLor.MathResourceStudio5.Items.Item) As Boolean
        If (item IsNot Nothing) AndAlso (item.ItemType = ZallaLor.MathResourceStudio5.Enumerations.ItemTypeEnumeration.Exercise) Then
            Dim ex As MeasuringLinesExercise = TryCast(item, MeasuringLinesExercise)
            If ex IsNot Nothing Then
                If ex.Edit Then
                    Me.AnswerBank.ChangeAnswerBank(ex.ExerciseIndex, ex.AcquireFormattedSolution)
                    Return True
                End If
            End If
        End If
    End Function

    'Clone
    Public Overrides Function Clone() As Object
        Dim myClone As MeasuringLines = CType(Me.MemberwiseClone, MeasuringLines)
        ' MemberwiseClone would leave both objects sharing one value set list, so the list is
        ' cloned before the copy goes to the base Clone overload.
        myClone._valueSets = CType(Me.ValueSets.Clone(), TCollection(Of MeasuringLinesValueSet))
        myClone = CType(Me.Clone(myClone), MeasuringLines)
        Return myClone
    End Function


End Class
End Namespace
