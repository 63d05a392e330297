' Builds and manages a set of Pythagorean theorem exercises. It draws random width, height and
' value-adjustment triples within user-set limits, turns each into an exercise, formats and lays
' them out, and saves or loads them as XML. New generation runs GenerateNewData, CreateExercises,
' CreateStructure, then the base. After opening a file, the stored value sets take the place of
' the first step. ValueSets and Items stay paired by position: CreateExercises sets this up,
' Shuffle keeps it, and EditItem relies on it through ExerciseIndex.
Imports ZallaLor.MathResourceStudio5.MyCollections
Imports ZallaLor.MathResourceStudio5.Geometry
Imports ZallaLor.MathResourceStudio5.Enumerations
Imports ZallaLor.MathResourceStudio5.Items
Imports VisualHint.SmartPropertyGrid
Imports System.ComponentModel

Namespace Geometry.Pythagorean
Public Class PythagoreanTheorem
    Inherits ZallaLor.MathResourceStudio5.DocData.ExerciseSet

#Region "Declarations"

    ''' <summary>
    ''' One value set per exercise, in exercise order. It is filled by GenerateNewData or
    ''' ReadElement and read by CreateExercises.
    ''' </summary>
    Private _valueSets As New TCollection(Of PythagoreanTheoremValueSet)
    ''' <summary>
    ''' Selects the range for ValuesAdjustment through GetUnitValueLow and GetUnitValueHigh.
    ''' </summary>
    Private _unitSize As UnitSizeEnumeration = UnitSizeEnumeration.Small

    ''' <summary>
    ''' Limits for the random shape width and height drawn in GenerateNewData. The grid validator
    ''' restricts each to 50 through 700.
    ''' </summary>
    Private _maxWidth As Integer = 300
    Private _minWidth As Integer = 200
    Private _maxHeight As Integer = 150
    Private _minHeight As Integer = 75

    Private _lineColor As Color = Color.Black

#End Region

#Region "Properties"

    Public ReadOnly Property ValueSets() As TCollection(Of PythagoreanTheoremValueSet)
        Get
            Return _valueSets
        End Get
    End Property

    <Browsable(True), _
    PropertyValueDisplayedAs(New String() {"Small", "Medium", "Large"})> _
    Public Property UnitSize() As UnitSizeEnumeration
        Get
            Return _unitSize
        End Get
        Set(ByVal value As UnitSizeEnumeration)
            _unitSize = value
        End Set
    End Property

    <Browsable(True), _
    PropertyValidator(GetType(PropertyValidatorMinMax), 50, 700)> _
    Public Property MaxWidth() As Integer
        Get
            Return _maxWidth
        End Get
        Set(ByVal value As Integer)
            _maxWidth = value
        End Set
    End Property

    <Browsable(True), _
    PropertyValidator(GetType(PropertyValidatorMinMax), 50, 700)> _
    Public Property MinWidth() As Integer
        Get
            Return _minWidth
        End Get
        Set(ByVal value As Integer)
            _minWidth = value
        End Set
    End Property

    <Browsable(True), _
    PropertyValidator(GetType(PropertyValidatorMinMax), 50, 700)> _
    Public Property MaxHeight() As Integer
        Get
            Return _maxHeight
        End Get
        Set(ByVal value As Integer)
            _maxHeight = value
        End Set
    End Property

    <Browsable(True), _
    PropertyValidator(GetType(PropertyValidatorMinMax), 50, 700)> _
    Public Property MinHeight() As Integer
        Get
            Return _minHeight
        End Get
        Set(ByVal value As Integer)
            _minHeight = value
        End Set
    End Property

    <Browsable(True), _
    ForceEditor(), _
    Editor(GetType(ZallaLor.MathResourceStudio5.Properties.Editors.EditorColor), GetType(System.Drawing.Design.UITypeEditor))> _
    Public Property LineColor() As Color
        Get
            Return _lineColor
        End Get
        Set(ByVal value As Color)
            _lineColor = value
        End Set
    End Property
#End Region

#Region " Property Grid Populate "
    ''' <summary>
    ''' Appends this set's entries under the enumerator returned by GetInitialProperties and ends
    ''' with GetFinalProperties. It throws if no grid is passed.
    ''' </summary>
    Public Overrides Sub GetProperties(ByVal propGrid As VisualHint.SmartPropertyGrid.PropertyGrid)
        'Check to see that propGrid has been initialized.
        If propGrid Is Nothing Then Throw New ArgumentNullException("propGrid")

        Dim prpInitial As PropertyEnumerator = Nothing
        Dim prpEnum As PropertyEnumerator = Nothing

        prpInitial = GetInitialProperties(propGrid)

        'ANSWER LINE
        prpEnum = propGrid.AppendProperty(prpInitial, 2, "Answer Lines", Me, "AnswerLine", "")
        prpEnum.Property.Feel = propGrid.GetRegisteredFeel("checkbox")
        prpEnum.Property.Value.Look = New PropertyCheckboxLook
        ' Answer lines and line color are only read by SetAnswerLines and RefreshStructure, so
        ' they are tagged DocumentRefresh. Unit size and the width and height limits feed
        ' GenerateNewData, so they are tagged ExerciseSetGenerate.
        prpEnum.Property.Tag = PropertyTagEnumeration.DocumentRefresh
        prpEnum.Property.Comment = "Determines whether an answer line is provided for each exercise."

        'UNIT SIZE
        prpEnum = propGrid.AppendProperty(prpInitial, 3, "Unit Size", Me, "UnitSize", "")
        prpEnum.Property.Feel = propGrid.GetRegisteredFeel("radiobutton")
        prpEnum.Property.Value.Look = New PropertyRadioButtonLook()
        ' One row per displayed choice, so the three unit sizes give a radio list three rows tall.
        prpEnum.Property.HeightMultiplier = prpEnum.Property.Value.GetDisplayedValues.Length
        prpEnum.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate
        prpEnum.Property.Comment = "Adjusts the relative size of the values representing the polygon dimensions."

        'LINE COLOR
        prpEnum = propGrid.AppendProperty(prpInitial, 1, "Line Color", Me, "LineColor", "")
        prpEnum.Property.Tag = PropertyTagEnumeration.DocumentRefresh
        prpEnum.Property.Comment = "The color used to display the lines in the shape. Press the ellipsis button to display the color selection dialog."

        Dim prpSubCategory As PropertyEnumerator = Nothing
        'WIDTH
        prpSubCategory = propGrid.AppendSubCategory(prpInitial, 1, "Width")
        'Minimum Width
        prpEnum = propGrid.AppendProperty(prpSubCategory, 5, "Minimum", Me, "MinWidth", "")
        prpEnum.Property.Feel = propGrid.GetRegisteredFeel("editupdown")
        prpEnum.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate
        prpEnum.Property.Comment = "Sets the minimum width of the triangles as drawn on the page in 100ths of an inch (25 = 1/4 inch, 40 = 1 cm). Valid values: 50 to 700"

        'Maximum Width
        prpEnum = propGrid.AppendProperty(prpSubCategory, 5, "Maximum", Me, "MaxWidth", "")
        prpEnum.Property.Feel = propGrid.GetRegisteredFeel("editupdown")
        prpEnum.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate
        prpEnum.Property.Comment = "Sets the maximum width of the triangles as drawn on the page in 100ths of an inch (25 = 1/4 inch, 40 = 1 cm). Valid values: 50 to 700"

        'HEIGHT
        prpSubCategory = propGrid.AppendSubCategory(prpInitial, 1, "Height")
        'Minimum Height
        prpEnum = propGrid.AppendProperty(prpSubCategory, 5, "Minimum", Me, "MinHeight", "")
        prpEnum.Property.Feel = propGrid.GetRegisteredFeel("editupdown")
        prpEnum.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate
        prpEnum.Property.Comment = "Sets the minimum height of the triangles as drawn on the page in 100ths of an inch (25 = 1/4 inch, 40 = 1 cm). Valid values: 50 to 700"

        'Maximum Height
        prpEnum = propGrid.AppendProperty(prpSubCategory, 5, "Maximum", Me, "MaxHeight", "")
        prpEnum.Property.Feel = propGrid.GetRegisteredFeel("editupdown")
        prpEnum.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate
        prpEnum.Property.Comment = "Sets the maximum height of the triangles as drawn on the page in 100ths of an inch (25 = 1/4 inch, 40 = 1 cm). Valid values: 50 to 700"

        GetFinalProperties(propGrid)
    End Sub
#End Region

#Region "Construction"
    Public Sub New()
        ElementName = "Geometry.Pythagorean.PythagoreanTheorem"
        Name = "Pythagorean Theorem"
        Me.Instructions.Text = "Find the length of the side."
        ' EditItem keeps AnswerBank in step with edited exercises.
        Me.HasAnswerBank = True
    End Sub
#End Region

#Region "Exercise Set Commands"
    ''' <summary>
    ''' Each step consumes the previous one's output: new value sets, then one exercise per set,
    ''' then each exercise's visual parts. Only after that does the base class run its own
    ''' generation.
    ''' </summary>
    Public Overrides Sub ExerciseSetGenerate()
        GenerateNewData()
        CreateExercises()
        CreateStructure()
        MyBase.ExerciseSetGenerate()
    End Sub

    ''' <summary>
    ''' The value sets already come from ReadElement, so no new data is drawn. Exercises are rebuilt
    ''' from the loaded sets and formatted by RefreshStructure before the base setup receives the
    ''' width.
    ''' </summary>
    Public Overrides Sub SetupAfterOpen(ByVal width As Integer)
        CreateExercises()
        CreateStructure()
        RefreshStructure()

        MyBase.SetupAfterOpen(width)

    End Sub

    ''' <summary>
    ''' The base refresh runs first, then every exercise is reformatted from the current appearance
    ''' settings.
    ''' </summary>
    Public Overrides Sub Refresh()
        MyBase.Refresh()
        RefreshStructure()
    End Sub

    Public Overrides Sub ExerciseSetUpdate()

        MyBase.ExerciseSetUpdate()

    End Sub
#End Region

#Region "Generate Data"

    ''' <summary>
    ''' For each of NumberOfExercises slots, this makes up to 1001 attempts (inner index 0 to 1000)
    ''' and keeps the first candidate that IsDuplicate finds new. If every attempt repeats an
    ''' existing set, the last candidate is added anyway and DuplicateCount increases. Each slot
    ''' therefore adds exactly one set, and ShowDuplicates is turned on when any repeat was kept.
    ''' </summary>
    Public Overrides Sub GenerateNewData()
        'Create Value Sets for each Exercises
        Dim intIndex1 As Integer
        Dim intIndex2 As Integer
        Dim intMinWidth As Integer = MinWidth
        Dim intMaxWidth As Integer = MaxWidth
        Dim intMinHeight As Integer = MinHeight
        Dim intMaxHeight As Integer = MaxHeight
        Dim intLow As Integer = GetUnitValueLow()
        Dim intHigh As Integer = GetUnitValueHigh()

        Dim valueSet As PythagoreanTheoremValueSet

        ' Each minimum is passed together with its maximum through CheckMinValue before any draw.
        intMinWidth = MyMath.Utilities.CheckMinValue(intMinWidth, intMaxWidth)
        intMinHeight = MyMath.Utilities.CheckMinValue(intMinHeight, intMaxHeight)
        ' Clearing first means IsDuplicate compares only against sets from this run, and
        ' DuplicateCount counts only this run's repeats.
        ValueSets.Clear()
        DuplicateCount = 0

        For intIndex1 = 0 To NumberOfExercises - 1
            For intIndex2 = 0 To 1000
                valueSet = New PythagoreanTheoremValueSet
                ' The +1 lets MaxWidth and MaxHeight themselves be drawn when Next excludes its
                ' upper bound, as System.Random does.
                valueSet.ShapeWidth = MyRandom.Next(intMinWidth, intMaxWidth + 1)
                valueSet.ShapeHeight = MyRandom.Next(intMinHeight, intMaxHeight + 1)
                ' The unit range is scaled to hundredths. With Small, the integer comes from the
                ' range 5 to 10, so a draw of 7 becomes 0.07.
                valueSet.ValuesAdjustment = CDec(MyRandom.Next(intLow, intHigh) * 0.01)


                'If item is not a duplicate, add it to the collection and exit the inner loop
                'to begin the next item.
                If Not IsDuplicate(valueSet) Then
                    ValueSets.Add(valueSet)
                    Exit For
                End If

                'The code below executes on repeats only after it tries 1000 times to create an exercise that is not a duplicate.
                If intIndex2 = 1000 Then
                    ValueSets.Add(valueSet)
                    DuplicateCount += 1
                End If
            Next
        Next

        If DuplicateCount > 0 Then ShowDuplicates = True

    End Sub

    ''' <summary>
    ''' Check if the value Set in question matches any of the existing Value Sets created and thus is a duplicate.
    ''' </summary>
    ''' <param name="valueSet"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function IsDuplicate(ByVal valueSet As PythagoreanTheoremValueSet) As Boolean

        ' A candidate counts as a duplicate only when width, height and adjustment all match a
        ' single existing set; matching one or two of them is allowed. An empty collection gives
        ' False.
        Dim intAmount As Integer
        Dim intItem As Integer
        intAmount = ValueSets.Count - 1

        For intItem = 0 To intAmount
            If ValueSets.Item(intItem).ShapeWidth = valueSet.ShapeWidth And _
                ValueSets.Item(intItem).ShapeHeight = valueSet.ShapeHeight And _
                ValueSets.Item(intItem).ValuesAdjustment = valueSet.ValuesAdjustment Then
                Return True
            End If
        Next
        Return False
    End Function

    ''' <summary>
    ''' Lower bound of the adjustment draw per unit size: Small 5, Medium 10, Large 80. Any unlisted
    ''' value returns the default 0.
    ''' </summary>
    Private Function GetUnitValueLow() As Integer
        Select Case UnitSize
            Case UnitSizeEnumeration.Small
                Return 5
            Case UnitSizeEnumeration.Medium
                Return 10
            Case UnitSizeEnumeration.Large
                Return 80
        End Select
    End Function

    ''' <summary>
    ''' Upper bound paired with GetUnitValueLow, giving ranges of 5–10, 10–80 and 80–200 before the
    ''' 0.01 scaling. Medium and Large each start at the previous size's top value.
    ''' </summary>
    Private Function GetUnitValueHigh() As Integer
        Select Case UnitSize
            Case UnitSizeEnumeration.Small
                Return 10
            Case UnitSizeEnumeration.Medium
                Return 80
            Case UnitSizeEnumeration.Large
                Return 200
        End Select
    End Function

#End Region

#Region "Create Exercises"
    ''' <summary>
    ''' Rebuilds Items from scratch, one exercise per value set. Each position is stored in
    ''' ExerciseIndex so EditItem can address the matching answer bank entry.
    ''' </summary>
    Public Sub CreateExercises()
        Dim intItem As Integer
        Dim pytExercise As PythagoreanTheoremExercise

        Items.Clear()

        For intItem = 0 To ValueSets.Count - 1
            pytExercise = New PythagoreanTheoremExercise(ValueSets.Item(intItem))
            pytExercise.ExerciseIndex = intItem
            Items.Add(pytExercise)
        Next

    End Sub
#End Region

#Region "Create Structure"
    ''' <summary>
    ''' Each exercise builds its own visual parts. Call this after CreateExercises so that Items is
    ''' populated.
    ''' </summary>
    Public Sub CreateStructure()
        Dim eItem As Exercise
        For Each eItem In Me.Items
            eItem.CreateStructure()
        Next
    End Sub
#End Region

#Region "Refresh Structure"

    ''' <summary>
    ''' Every exercise receives the document font, a smaller answer font, the appearance colors and
    ''' the line color, then its numbering font, and only then recalculates its size. The dimensions
    ''' depend on the formatting just applied.
    ''' </summary>
    Public Sub RefreshStructure()
        'Refresh the overall format for all types of exercises.
        Dim font As Font = MyBase.Appearance.MyFont
        Dim fontAnswerLabel As Font
        Dim sngAnswerSize As Single
        Dim exercise As PythagoreanTheoremExercise

        'Reduce the answer key font size.
        sngAnswerSize = CSng(font.Size * 0.7)
        fontAnswerLabel = New Font(font.FontFamily, sngAnswerSize, font.Style)

        For Each exercise In Items
            exercise.RefreshStructureFormat(font, fontAnswerLabel, MyBase.Appearance.MyColor, MyBase.Appearance.MyKeyColor, LineColor)
            exercise.RefreshExerciseNumber(MyBase.Numbering.MyFont, MyBase.Numbering.MyColor)
            exercise.CalculateDimensions()
        Next
        ' The temporary answer font is released once every exercise has been formatted with it.
        fontAnswerLabel.Dispose()

        'Set the answer lines.
        SetAnswerLines()


    End Sub

    ''' <summary>
    ''' Applies the set-wide AnswerLine option to each exercise. RefreshStructure calls this after
    ''' formatting.
    ''' </summary>
    Public Sub SetAnswerLines()
        Dim item As Exercise
        For Each item In Me.Items
            item.SetAnswerLineVisibility(MyBase.AnswerLine)
        Next
    End Sub
#End Region

#Region "Shuffle"
    ''' <summary>
    ''' One scrambled index list reorders both collections, so the value set and the exercise at
    ''' each position still belong together. Entry intItem of that list picks which original entry
    ''' moves to position intItem, which requires Items and ValueSets to have equal counts. Copies
    ''' are held in temporary collections because the originals are cleared before refilling, and
    ''' each copy is cloned again on the way back.
    ''' </summary>
    Public Overrides Sub Shuffle()
        Dim pytValuesTemp As TCollection(Of PythagoreanTheoremValueSet) = New TCollection(Of PythagoreanTheoremValueSet)
        Dim iteTemp As ItemCollection = New ItemCollection
        Dim intScramble As TCollection(Of Integer) = MyMath.Utilities.GetScrambledIntegers(ValueSets.Count)
        Dim intItem As Integer
        Dim pytVal As PythagoreanTheoremValueSet
        Dim itmExercise As Exercise
        For intItem = 0 To ValueSets.Count - 1
            pytValuesTemp.Add(DirectCast(ValueSets.Item(intScramble.Item(intItem)).Clone, PythagoreanTheoremValueSet))
            iteTemp.Add(DirectCast(Items.Item(intScramble.Item(intItem)).Clone, Exercise))
        Next
        ValueSets.Clear()
        Items.Clear()

        For Each pytVal In pytValuesTemp
            Me.ValueSets.Add(DirectCast(pytVal.Clone, PythagoreanTheoremValueSet))
        Next

        For Each itmExercise In iteTemp
            Me.Items.Add(DirectCast(itmExercise.Clone, Exercise))
        Next
    End Sub
#End Region

#Region " Write XML "
    ''' <summary>
    ''' Save any special data associated with the document
    ''' </summary>
    ''' <param name="writer"></param>
    ''' <remarks></remarks>
    Public Overrides Function WriteElement(ByVal writer As System.Xml.XmlTextWriter) As System.Xml.XmlTextWriter
        If writer Is Nothing Then Throw New ArgumentNullException("writer")

        Dim pythag As PythagoreanTheoremValueSet
        ' Layout: an outer element named by ElementName holds the General properties, the base
        ' content, and a ValueSets element with one child per value set. The two final
        ' WriteEndElement calls close ValueSets first and then the outer element.
        writer.WriteStartElement(ElementName, "http://www.zallalor.com")
        writer = XmlUtilities.WriteProperties(writer, Me, "General")

        writer = MyBase.WriteElement(writer)
        writer.WriteStartElement("ValueSets", "http://www.zallalor.com")
        For Each pythag In ValueSets
            writer = pythag.WriteXml(writer)
        Next
        writer.WriteEndElement()
        writer.WriteEndElement()
        Return writer
    End Function

    ''' <summary>
    ''' Options hold only the General properties and the base options, with no value sets.
    ''' </summary>
    Public Overrides Function WriteOptions(ByVal writer As System.Xml.XmlTextWriter) As System.Xml.XmlTextWriter
        If writer Is Nothing Then Throw New ArgumentNullException("writer")
        writer = XmlUtilities.WriteProperties(writer, Me, "General")
        writer = MyBase.WriteOptions(writer)
        Return writer
    End Function
#End Region

#Region "Read XML"
    ''' <summary>
    ''' Read in any special data associated with the document. Data must be read in based on the structure of the
    ''' document XML.
    ''' </summary>
    ''' <param name="iterator"></param>
    ''' <remarks></remarks>
    Public Overrides Sub ReadElement(ByVal iterator As System.Xml.XPath.XPathNodeIterator)
        'Verify that the iterator is not nothing.
        If iterator IsNot Nothing Then
            ' Reads properties and base data first. It then finds the first ValueSets descendant
            ' and appends one value set per child element to ValueSets, in document order.
            XmlUtilities.ReadProperties(iterator, Me, "General")
            MyBase.ReadElement(iterator)

            Dim xpathRoot As System.Xml.XPath.XPathNodeIterator
            Dim pythag As PythagoreanTheoremValueSet
            Dim xpath As System.Xml.XPath.XPathNodeIterator
            xpath = iterator.Current.SelectDescendants("ValueSets", "http://www.zallalor.com", True)
            xpath.MoveNext()
            ' Moves from the ValueSets element to its child elements, one per saved value set.
            xpath = xpath.Current.SelectChildren(System.Xml.XPath.XPathNodeType.Element)
            If xpath.Count > 0 Then
                While xpath.MoveNext
                    pythag = New PythagoreanTheoremValueSet
                    ' Each value set's ReadXml receives an iterator over that element's child
                    ' elements, not the element itself.
                    xpathRoot = xpath.Current.SelectChildren(System.Xml.XPath.XPathNodeType.Element)
                    pythag.ReadXml(xpathRoot)
                    ValueSets.Add(pythag)
                End While
            End If
        End If

    End Sub

    ''' <summary>
    ''' Mirrors WriteOptions: General properties first, then the base options.
    ''' </summary>
    Public Overrides Sub ReadOptions(ByVal iterator As System.Xml.XPath.XPathNodeIterator)
        If iterator IsNot Nothing Then
            XmlUtilities.ReadProperties(iterator, Me, "General")
            MyBase.ReadOptions(iterator)
        End If
    End Sub
#End Region

#Region "Edit"
    ''' <summary>
    ''' Only exercises of this set's type are edited. After a successful edit, the answer bank entry
    ''' at ExerciseIndex takes the new formatted solution, and every other path returns the default
    ''' False.
    ''' </summary>
    Public Overrides Function EditItem(ByVal item As ZallaLor.MathResourceStudio5.Items.Item) As Boolean
        If item IsNot Nothing AndAlso item.ItemType = ItemTypeEnumeration.Exercise Then
            Dim pytExercise As PythagoreanTheoremExercise = TryCast(item, PythagoreanTheoremExercise)
            If pytExercise IsNot Nothing Then
                If pytExercise.Edit Then
                    AnswerBank.ChangeAnswerBank(pytExercise.ExerciseIndex, pytExercise.AcquireFormattedSolution)
                    Return True
                End If
            End If
        End If
    End Function
#End Region

#Region "Clone"
    ''' <summary>
    ''' MemberwiseClone would leave both objects sharing one value-set collection, so the collection
    ''' is cloned separately before the copy goes through the base Clone overload.
    ''' </summary>
    Public Overrides Function Clone() As Object
        Dim clonedTheorem As PythagoreanTheorem = DirectCast(MemberwiseClone(), PythagoreanTheorem)
        clonedTheorem._valueSets = DirectCast(_valueSets.Clone, TCollection(Of PythagoreanTheoremValueSet))
        clonedTheorem = DirectCast(Clone(clonedTheorem), PythagoreanTheorem)
        Return clonedTheorem

    End Function
#End Region

End Class
End Namespace
