' Generates, lays out, saves and loads a set of multiplication-box puzzles. GenerateNewData fills
' ValueSets with one randomized value table per exercise and retries to avoid repeats.
' CreateExercises then wraps each set in a MultiplicationBoxExercise in Items, CreateStructure
' builds each exercise's table, and RefreshStructure formats and measures those tables.
' ExerciseSetGenerate runs that whole chain, while SetupAfterOpen skips generation because
' ReadElement has already restored ValueSets from XML. The settings are shown in a property grid
' by GetProperties and written and read through XmlUtilities under the "General" key;
' MultiplicationBoxItem pairs a number with its text and a Boolean Answer flag.
Option Strict On
Namespace Puzzles
    Public Class MultiplicationBox
        Inherits DocData.ExerciseSet


#Region "General Properties"

        ''' <summary>
        ''' Holds one value set per exercise; after CreateExercises, entry j is wrapped by item j of
        ''' Items. Clone gives the copy its own collection in place of this reference.
        ''' </summary>
        Private _valueSets As New MyCollections.TCollection(Of MultiplicationBoxValueSet)
        Public ReadOnly Property ValueSets() As MyCollections.TCollection(Of MultiplicationBoxValueSet)
            Get
                Return _valueSets
            End Get
        End Property

        ''' <summary>
        ''' Its underlying integer, taken with CInt, goes to both valueSet.BoxSize and
        ''' ValuesTable.Build in GenerateNewData, so the enum's numeric values are what size every
        ''' generated table.
        ''' </summary>
        Private _boxSize As MultiplicationBoxSizeEnumeration = MultiplicationBoxSizeEnumeration.ThreeX
        <System.ComponentModel.Browsable(True), VisualHint.SmartPropertyGrid.PropertyValueDisplayedAs("2 x 2", "3 x 3", "4 x 4", "5 x 5")> _
        Public Property BoxSize() As MultiplicationBoxSizeEnumeration
            Get
                Return _boxSize
            End Get
            Set(ByVal value As MultiplicationBoxSizeEnumeration)
                _boxSize = value
            End Set
        End Property

        ''' <summary>
        ''' Passed through CInt to ApplyValues as the hiding amount; the grid text calls it an
        ''' approximate percentage, so how many cells are hidden depends on ApplyValues.
        ''' </summary>
        Private _hidden As MultiplicationBoxHiddenEnumeration = MultiplicationBoxHiddenEnumeration.Fifty
        <VisualHint.SmartPropertyGrid.PropertyValueDisplayedAs("10%", "20%", "30%", _
         "40%", "50%", "60%", _
         "70%", "80%"), System.ComponentModel.Browsable(True)> _
        Public Property Hidden() As MultiplicationBoxHiddenEnumeration
            Get
                Return _hidden
            End Get
            Set(ByVal value As MultiplicationBoxHiddenEnumeration)
                _hidden = value
            End Set
        End Property

        ''' <summary>
        ''' Read only by GenerateNewData, which uses it as the high bound as it stands. The
        ''' validator limits and the RangeDisplay text built in GetProperties both state -999 to
        ''' 999, so changing one means changing the other.
        ''' </summary>
        Private _rangeHigh As Integer = 10
        <VisualHint.SmartPropertyGrid.PropertyValidator(GetType(VisualHint.SmartPropertyGrid.PropertyValidatorMinMax), -999, 999), _
        System.ComponentModel.Browsable(True)> _
        Public Property RangeHigh() As Integer
            Get
                Return _rangeHigh
            End Get
            Set(ByVal value As Integer)
                _rangeHigh = value
            End Set
        End Property

        ''' <summary>
        ''' GenerateNewData passes this with RangeHigh to CheckMinValue and uses the returned value
        ''' as the low bound, rather than this value directly.
        ''' </summary>
        Private _rangeLow As Integer = 1
        <System.ComponentModel.Browsable(True), _
        VisualHint.SmartPropertyGrid.PropertyValidator(GetType(VisualHint.SmartPropertyGrid.PropertyValidatorMinMax), -999, 999)> _
        Public Property RangeLow() As Integer
            Get
                Return _rangeLow
            End Get
            Set(ByVal value As Integer)
                _rangeLow = value
            End Set
        End Property


        ''' <summary>
        ''' Forwarded unchanged to ApplyValues for every candidate table.
        ''' </summary>
        Private _distribution As Enumerations.DistributionEnumeration = Enumerations.DistributionEnumeration.Balanced
        <VisualHint.SmartPropertyGrid.PropertyValueDisplayedAs("Normal", "Balanced"), _
        System.ComponentModel.Browsable(True)> _
        Public Property Distribution() As Enumerations.DistributionEnumeration
            Get
                Return _distribution
            End Get
            Set(ByVal value As Enumerations.DistributionEnumeration)
                _distribution = value
            End Set
        End Property

        ''' <summary>
        ''' Decimal places are kept as text, starting as "0" from CStr(0), and handed to ApplyValues
        ''' unchanged; the grid edits the value through EditorDecimalPlaces and the generic
        ''' converter.
        ''' </summary>
        Private _decimals As String = CStr(0)
        <System.ComponentModel.Editor(GetType(Properties.Editors.EditorDecimalPlaces), GetType(System.Drawing.Design.UITypeEditor)), _
        System.ComponentModel.Browsable(True), _
        System.ComponentModel.TypeConverter(GetType(Properties.TypeConverters.ConverterGeneric))> _
        Public Property Decimals() As String
            Get
                Return _decimals
            End Get
            Set(ByVal value As String)
                _decimals = value
            End Set
        End Property

#End Region
#Region "Methods"

        ''' <summary>
        ''' Builds the grid page in three stages: base entries from GetInitialProperties, then the
        ''' six settings appended under that iterator in the order shown, then GetFinalProperties.
        ''' Each of the six settings is tagged ExerciseSetGenerate. Throws on a null grid rather
        ''' than failing partway through.
        ''' </summary>
        Public Overloads Overrides Sub GetProperties(ByVal propGrid As VisualHint.SmartPropertyGrid.PropertyGrid)
            If propGrid Is Nothing Then Throw New ArgumentNullException("propGrid")
            Dim iterator As VisualHint.SmartPropertyGrid.PropertyEnumerator = Nothing
            Dim proppair As VisualHint.SmartPropertyGrid.PropertyEnumerator = Nothing

            iterator = Me.GetInitialProperties(propGrid)

            'GENERAL

            proppair = propGrid.AppendProperty(iterator, 3, "Box Size", Me, "BoxSize", "")
            proppair.Property.Feel = propGrid.GetRegisteredFeel("radiobutton")
            proppair.Property.Value.Look = New VisualHint.SmartPropertyGrid.PropertyRadioButtonLook
            ' Makes the row tall enough for one radio button per displayed value; for example, the
            ' four size labels give a height multiplier of 4.
            proppair.Property.HeightMultiplier = proppair.Property.Value.GetDisplayedValues.Length
            proppair.Property.Tag = Enumerations.PropertyTagEnumeration.ExerciseSetGenerate
            proppair.Property.Comment = "Sets the size of the addition box as number of rows by number of columns."

            ' Built once and shared by both range comments. It uses the current culture's number
            ' format so the limits read in the user's locale.
            Dim RangeDisplay As String = (-999).ToString("N0", System.Globalization.CultureInfo.CurrentCulture) _
            & " to " & CInt(999).ToString("N0", System.Globalization.CultureInfo.CurrentCulture)

            proppair = propGrid.AppendProperty(iterator, 1, "Range High", Me, "RangeHigh", "")
            proppair.Property.Comment = "Sets the high end of the value range. Valid values: " & RangeDisplay
            proppair.Property.Tag = Enumerations.PropertyTagEnumeration.ExerciseSetGenerate

            proppair = propGrid.AppendProperty(iterator, 1, "Range Low", Me, "RangeLow", "")
            proppair.Property.Comment = "Sets the low end of the value range. Valid values: " & RangeDisplay
            proppair.Property.Tag = Enumerations.PropertyTagEnumeration.ExerciseSetGenerate

            proppair = propGrid.AppendProperty(iterator, 3, "Distribution", Me, "Distribution", "")
            proppair.Property.Feel = propGrid.GetRegisteredFeel("radiobutton")
            proppair.Property.Value.Look = New VisualHint.SmartPropertyGrid.PropertyRadioButtonLook
            proppair.Property.HeightMultiplier = proppair.Property.Value.GetDisplayedValues.Length
            proppair.Property.Comment = "Determines whether numbers have a normal or balanced distribution of values across the selected range."
            proppair.Property.Tag = Enumerations.PropertyTagEnumeration.ExerciseSetGenerate

            proppair = propGrid.AppendProperty(iterator, 8001, "Decimals", Me, "Decimals", "")
            proppair.Property.Tag = Enumerations.PropertyTagEnumeration.ExerciseSetGenerate
            proppair.Property.Comment = "Sets the number of decimal places in the numbers."

            proppair = propGrid.AppendProperty(iterator, 3, "Hidden Values", Me, "Hidden", "")
            proppair.Property.Feel = propGrid.GetRegisteredFeel("radiobutton")
            proppair.Property.Value.Look = New VisualHint.SmartPropertyGrid.PropertyRadioButtonLook
            proppair.Property.HeightMultiplier = proppair.Property.Value.GetDisplayedValues.Length
            proppair.Property.Tag = Enumerations.PropertyTagEnumeration.ExerciseSetGenerate
            proppair.Property.Comment = "Sets the approximate percentage of values that are hidden."

            Me.GetFinalProperties(propGrid)
        End Sub

        ''' <summary>
        ''' Sets the identity strings, one exercise by default, the "Solve." instructions and no
        ''' answer bank. Because VB names are case-insensitive, elementName is the same member that
        ''' WriteElement reads as ElementName for the XML element name.
        ''' </summary>
        Public Sub New()
            MyBase.New()
            elementName = "Puzzles.MultiplicationBox"
            name = "Multiplication Box"
            NumberOfExercises = 1
            Me.Instructions.Text = "Solve."
            Me.HasAnswerBank = False
        End Sub

        ''' <summary>
        ''' The order matters: new data first, then exercises wrapping that data, then their tables,
        ''' and finally the base class step. Calling CreateExercises before GenerateNewData would
        ''' wrap the previous sets.
        ''' </summary>
        Public Overrides Sub ExerciseSetGenerate()
            Me.GenerateNewData()
            Me.CreateExercises()
            Me.CreateStructure()
            MyBase.ExerciseSetGenerate()
        End Sub

        ''' <summary>
        ''' Runs after a document is loaded, when ReadElement has already filled ValueSets. Only the
        ''' exercises and tables are rebuilt, then formatted and measured, before the base class
        ''' receives the width.
        ''' </summary>
        Public Overrides Sub SetupAfterOpen(ByVal width As Integer)
            Me.CreateExercises()
            Me.CreateStructure()
            Me.RefreshStructure()
            MyBase.SetupAfterOpen(width)
        End Sub

        ''' <summary>
        ''' The base refresh runs first, then fonts, colors and sizes are reapplied to every
        ''' exercise.
        ''' </summary>
        Public Overrides Sub Refresh()
            MyBase.Refresh()
            Me.RefreshStructure()
        End Sub

        ''' <summary>
        ''' Reformats and remeasures the existing tables only; ValueSets is not touched here.
        ''' </summary>
        Public Overrides Sub ExerciseSetUpdate()
            Me.RefreshStructure()
            MyBase.ExerciseSetUpdate()
        End Sub

        ''' <summary>
        ''' Builds up to 51 candidate tables (k from 0 to 50) for each exercise and keeps the first
        ''' one that matches no earlier set. If all 51 collide, the 51st is kept anyway and counted
        ''' in DuplicateCount. Each exercise therefore adds exactly one set, so ValueSets ends with
        ''' NumberOfExercises entries, or none if that count is 0 or less.
        ''' </summary>
        Public Overrides Sub GenerateNewData()
            Dim low As Integer = RangeLow
            Dim high As Integer = RangeHigh

            ' The returned value becomes the low bound for every candidate in this run; high is
            ' used as read.
            low = MyMath.Utilities.CheckMinValue(low, high)

            Dim k As Integer, a As Integer

            ' Clearing first means IsDuplicate compares only against sets from this run. Resetting
            ' DuplicateCount keeps the tally per generation.
            ValueSets.Clear()
            DuplicateCount = 0

            For a = 0 To Me.NumberOfExercises - 1
                For k = 0 To 50
                    Dim valueSet As New MultiplicationBoxValueSet
                    valueSet.BoxSize = CInt(Me.BoxSize)
                    ' Each candidate gets a fresh table that is built at the box size, filled from
                    ' the range using the shared MyRandom, and then passed through
                    ' CalculateAnswers.
                    valueSet.ValuesTable.Build(CInt(Me.BoxSize))
                    valueSet.ValuesTable.ApplyValues(low, high, CInt(Me.Hidden), MyRandom, Me.Distribution, Me.Decimals)
                    valueSet.ValuesTable.CalculateAnswers()

                    If IsDuplicate(valueSet) = False Then
                        ValueSets.Add(valueSet)
                        Exit For
                    Else
                        ' This is the last attempt (the 51st). The set is accepted even though it
                        ' repeats an earlier one.
                        If k = 50 Then
                            ValueSets.Add(valueSet)
                            DuplicateCount += 1
                        End If
                    End If
                Next
            Next

            ' The flag is raised only when at least one forced duplicate was kept; a run with no
            ' duplicates leaves it as it was.
            If Me.DuplicateCount > 0 Then ShowDuplicates = True

        End Sub

        ''' <summary>
        ''' Returns True if any earlier set has the same value in every cell position. With no
        ''' earlier sets it returns False. Cells are compared by
        ''' index, which relies on all sets in one generation sharing BoxSize.
        ''' </summary>
        Private Function IsDuplicate(ByVal valueSet As MultiplicationBoxValueSet) As Boolean
            Dim j As Integer, k As Integer

            For j = 0 To Me.ValueSets.Count - 1
                Dim same As Boolean = True
                For k = 0 To Me.ValueSets(j).ValuesTable.Cells.Count - 1
                    ' The first cell that differs ends the comparison with this stored set, and
                    ' the search moves on to the next one.
                    If Not (Me.ValueSets(j).ValuesTable.Cells(k).Value = valueSet.ValuesTable.Cells(k).Value) Then
                        same = False
                        Exit For
                    End If
                Next
                If same Then Return True
            Next


        End Function

        ''' <summary>
        ''' Rebuilds Items from scratch so that item j wraps ValueSets(j) by reference and carries
        ''' ExerciseIndex j, which EditItem passes to the answer bank. Tables are not built here, so
        ''' CreateStructure must follow.
        ''' </summary>
        Public Sub CreateExercises()
            Dim j As Integer
            Dim ex As MultiplicationBoxExercise

            Me.Items.Clear()

            For j = 0 To ValueSets.Count - 1
                ex = New MultiplicationBoxExercise(ValueSets(j))
                ex.ExerciseIndex = j
                Me.Items.Add(ex)
            Next
        End Sub

        ''' <summary>
        ''' Builds each exercise's table from its value set. Fonts, colors and sizes are applied
        ''' later by RefreshStructure.
        ''' </summary>
        Public Sub CreateStructure()
            Dim ex As Items.Exercise

            For Each ex In items
                ex.CreateStructure()
            Next
        End Sub

        ''' <summary>
        ''' Formats every table and exercise number in a first pass, then measures all exercises in
        ''' a second pass, so CalculateDimensions sees the final fonts. The loop variable's type
        ''' means every item in Items must be a MultiplicationBoxExercise, or the cast fails.
        ''' </summary>
        Public Sub RefreshStructure()
            Dim ex As MultiplicationBoxExercise
            For Each ex In items
                ex.RefreshStructureFormat(Me.Appearance.MyFont, Me.Appearance.MyColor, Me.Appearance.MyKeyColor)
                ex.RefreshExerciseNumber(Me.Numbering.MyFont, Me.Numbering.MyColor)
            Next

            For Each ex In Me.Items
                ex.CalculateDimensions()
            Next
        End Sub

        ''' <summary>
        ''' Reorders value sets and exercises with the same index list, so position j in both new
        ''' lists holds what was at exerciseOrder(j). For example, with three sets and order 2, 0,
        ''' 1, the old third set comes first in both. Entries are cloned before clearing and cloned
        ''' again when added back, so the lists share no objects with their old contents.
        ''' </summary>
        Public Overrides Sub Shuffle()
            Dim j As Integer
            Dim exerciseOrder As MyCollections.TCollection(Of Integer)
            Dim copyValues As New MyCollections.TCollection(Of MultiplicationBoxValueSet)

            Dim copyItems As New Items.ItemCollection
            exerciseOrder = MyMath.Utilities.GetScrambledIntegers(ValueSets.Count)

            For j = 0 To ValueSets.Count - 1
                copyValues.Add(DirectCast(ValueSets(exerciseOrder(j)).Clone, MultiplicationBoxValueSet))
                copyItems.Add(DirectCast(Me.Items(exerciseOrder(j)).Clone, Items.Exercise))
            Next

            ValueSets.Clear()
            Me.Items.Clear()

            For Each valueSet As MultiplicationBoxValueSet In copyValues
                ValueSets.Add(DirectCast(valueSet.Clone, MultiplicationBoxValueSet))
            Next

            For Each item As Items.Item In copyItems
                Me.Items.Add(DirectCast(item.Clone, Items.Exercise))
            Next
        End Sub

        ''' <summary>
        ''' Writes one element holding the General properties, the base class content, and a
        ''' ValueSets child with one entry per set in list order. ReadElement looks for this same
        ''' layout and namespace.
        ''' </summary>
        Public Overrides Function WriteElement(ByVal writer As System.Xml.XmlTextWriter) As System.Xml.XmlTextWriter
            If writer Is Nothing Then Throw New ArgumentNullException("writer")

            writer.WriteStartElement(Me.ElementName, "http://www.zallalor.com")

            writer = XmlUtilities.WriteProperties(writer, Me, "General")

            writer = MyBase.WriteElement(writer)

            writer.WriteStartElement("ValueSets", "http://www.zallalor.com")
            For Each valueSet As MultiplicationBoxValueSet In Me.ValueSets
                writer = valueSet.WriteXml(writer)
            Next
            writer.WriteEndElement()

            ' Closes the outer element opened at the start.
            writer.WriteEndElement()

            Return writer
        End Function

        ''' <summary>
        ''' Writes settings only, without the generated value sets that WriteElement includes.
        ''' </summary>
        Public Overrides Function WriteOptions(ByVal writer As System.Xml.XmlTextWriter) As System.Xml.XmlTextWriter
            If writer Is Nothing Then Throw New ArgumentNullException("writer")
            writer = XmlUtilities.WriteProperties(writer, Me, "General")
            writer = MyBase.WriteOptions(writer)
            Return writer
        End Function

        ''' <summary>
        ''' Restores the settings and base content, then finds the first ValueSets descendant and
        ''' appends a new value set for each of its child elements, in document order. A null
        ''' iterator leaves the object unchanged.
        ''' </summary>
        Public Overrides Sub ReadElement(ByVal iterator As System.Xml.XPath.XPathNodeIterator)
            If iterator Is Nothing Then Exit Sub
            Dim iterator2 As System.Xml.XPath.XPathNodeIterator

            XmlUtilities.ReadProperties(iterator, Me, "General")
            MyBase.ReadElement(iterator)

            iterator2 = iterator.Current.SelectDescendants("ValueSets", "http://www.zallalor.com", True)
            ' MoveNext must position the iterator on the first ValueSets match before Current is
            ' used.
            iterator2.MoveNext()
            iterator2 = iterator2.Current.SelectChildren(System.Xml.XPath.XPathNodeType.Element)

            If iterator2.Count > 0 Then
                Dim valueSet As MultiplicationBoxValueSet
                Do While iterator2.MoveNext
                    valueSet = New MultiplicationBoxValueSet
                    ' Each set reads the child elements of its own element.
                    valueSet.ReadXml(iterator2.Current.SelectChildren(System.Xml.XPath.XPathNodeType.Element))
                    ValueSets.Add(valueSet)
                Loop
            End If

        End Sub

        Public Overrides Sub ReadOptions(ByVal iterator As System.Xml.XPath.XPathNodeIterator)
            If iterator Is Nothing Then Exit Sub

            XmlUtilities.ReadProperties(iterator, Me, "General")
            MyBase.ReadOptions(iterator)
        End Sub

        ''' <summary>
        ''' Only exercise items of this puzzle type are considered; any other item gives False. If
        ''' the edit succeeds, the answer bank entry at the exercise's ExerciseIndex is replaced
        ''' with its formatted solution. Otherwise the function ends with the default False.
        ''' </summary>
        Public Overrides Function EditItem(ByVal item As Items.Item) As Boolean
            If item Is Nothing OrElse Not item.ItemType = Enumerations.ItemTypeEnumeration.Exercise Then Return False

            Dim boxExercise As MultiplicationBoxExercise = TryCast(item, MultiplicationBoxExercise)

            If boxExercise Is Nothing Then Return False

            If boxExercise.Edit = True Then
                AnswerBank.ChangeAnswerBank(boxExercise.ExerciseIndex, boxExercise.AcquireFormattedSolution)
                Return True
            End If
        End Function

        ''' <summary>
        ''' MemberwiseClone copies references, so the value set collection is replaced with
        ''' ValueSets.Clone before the base Clone completes the copy.
        ''' </summary>
        Public Overrides Function Clone() As Object
            Dim m As MultiplicationBox = DirectCast(Me.MemberwiseClone, MultiplicationBox)
            m._valueSets = DirectCast(Me.ValueSets.Clone, MyCollections.TCollection(Of MultiplicationBoxValueSet))
            m = DirectCast(MyBase.Clone(m), MultiplicationBox)
            Return m
        End Function

#End Region

    End Class

    ''' <summary>
    ''' Holds one box entry. Setting NumericValue also rewrites StringValue with its CStr text, so
    ''' 12 gives "12". Setting StringValue alone leaves NumericValue unchanged.
    ''' </summary>
    Public Class MultiplicationBoxItem
        Public Sub New()

        End Sub

        Private _numericValue As Integer
        Public Property NumericValue() As Integer
            Get
                Return _numericValue
            End Get
            Set(ByVal value As Integer)
                _numericValue = value
                _stringValue = CStr(value)
            End Set
        End Property

        Private _stringValue As String
        Public Property StringValue() As String
            Get
                Return _stringValue
            End Get
            Set(ByVal value As String)
                _stringValue = value
            End Set
        End Property

        Private _answer As Boolean
        Public Property Answer() As Boolean
            Get
                Return _answer
            End Get
            Set(ByVal value As Boolean)
                _answer = value
            End Set
        End Property

    End Class
End Namespace
