' Builds a worksheet of equivalent-fraction exercises. GenerateNewData draws a random base
' fraction for each exercise into ValueSets, and UpdateValueSets applies the chosen hidden values.
' CreateExercises then turns each value set into an exercise item at the same index, and
' CreateStructure and RefreshStructure lay those items out. Items and ValueSets are parallel
' collections, so code that reorders, copies or reloads them (Shuffle, Clone, ReadElement followed
' by SetupAfterOpen) must keep item i tied to value set i. Settings appear on the property grid
' and are saved as XML, together with the value sets, under the element named by ElementName.
Imports System.ComponentModel
Imports System.Xml
Imports System.Xml.XPath
Imports ZallaLor.MathResourceStudio5.Enumerations
Imports ZallaLor.MathResourceStudio5.Items
Imports ZallaLor.MathResourceStudio5.DocData
Imports VisualHint.SmartPropertyGrid
Imports ZallaLor.MathResourceStudio5.Properties.TypeConverters
Imports ZallaLor.MathResourceStudio5.MyCollections
Imports ZallaLor.MathResourceStudio5.Properties.Editors

Namespace Fractions
    Public Class EquivalentFractions
        Inherits ExerciseSet

        ''' <summary>
        ''' Holds one value set per exercise, in exercise order; exercises are built from and
        ''' pointed at these objects, so replacing the collection means re-pointing them, as Shuffle
        ''' and Clone do.
        ''' </summary>
        Private _valueSets As New TCollection(Of EquivalentFractionsValueSet)
        Public ReadOnly Property ValueSets() As TCollection(Of EquivalentFractionsValueSet)
            Get
                Return _valueSets
            End Get
        End Property

        <Browsable(True), PropertyValueDisplayedAs("1 Fraction", "2 Fractions", "3 Fractions")> _
        Public Property NumberOfEquivalentFractions() As NumberOfFractionsEnumeration = NumberOfFractionsEnumeration.One

        <Browsable(True), PropertyValueDisplayedAs("Numerators", "Denominators", "Mixed")> _
        Public Property HiddenValues() As HiddenValuesEnumeration = HiddenValuesEnumeration.Numerators

        ''' <summary>
        ''' Pipe-separated list of candidate denominators, turned into a random pool by
        ''' GenerateNewData.
        ''' </summary>
        <Browsable(True), Editor(GetType(EditorDenominators), GetType(System.Drawing.Design.UITypeEditor)), TypeConverter(GetType(ConverterGeneric))> _
        Public Property Denominators() As String = "3|4|5|6|8"

        ''' <summary>
        ''' Adds this set's three settings between the shared properties from GetInitialProperties
        ''' and GetFinalProperties. The tags name the two rebuild paths: NumberOfEquivalentFractions
        ''' and Denominators carry ExerciseSetGenerate, which here redraws every fraction, while
        ''' HiddenValues carries ExerciseSetUpdate, which here only reapplies hidden values to the
        ''' existing sets.
        ''' </summary>
        Public Overrides Sub GetProperties(ByVal propGrid As PropertyGrid)
            If propGrid Is Nothing Then Throw New ArgumentNullException("propGrid")
            With Me
                Dim subSectionParent As PropertyEnumerator = GetInitialProperties(propGrid)
                Dim subSection As PropertyEnumerator = propGrid.AppendProperty(subSectionParent, 3, "Equivalent Fractions", Me, "NumberOfEquivalentFractions", "")
                With subSection.Property
                    .Feel = propGrid.GetRegisteredFeel("radiobutton")
                    .Value.Look = New PropertyRadioButtonLook
                    ' One row per radio option, so the three display strings on
                    ' NumberOfEquivalentFractions give a height of three rows.
                    .HeightMultiplier = .Value.GetDisplayedValues.Length
                    .Tag = PropertyTagEnumeration.ExerciseSetGenerate
                    .Comment = "Sets the number of equivalent fractions in each exercise."
                End With

                subSection = propGrid.AppendProperty(subSectionParent, 3, "Hidden Values", Me, "HiddenValues", "")
                With subSection.Property
                    .Feel = propGrid.GetRegisteredFeel("radiobutton")
                    .Value.Look = New PropertyRadioButtonLook
                    .HeightMultiplier = .Value.GetDisplayedValues.Length
                    .Tag = PropertyTagEnumeration.ExerciseSetUpdate
                    .Comment = "Determines which values are hidden."
                End With

                subSection = propGrid.AppendProperty(subSectionParent, 1, "Denominators", Me, "Denominators", "")
                subSection.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate
                subSection.Property.Comment = "Sets the possible denominator values."

                GetFinalProperties(propGrid)
            End With
        End Sub

        Public Sub New()
            ' ElementName is also the name of the XML element that WriteElement opens for this
            ' set.
            ElementName = "Fractions.EquivalentFractions"
            Name = "Equivalent Fractions"
            Instructions.Text = "Complete the equivalent fractions."
            HasAnswerBank = True
            OkToPrintForLimited = True
        End Sub

        ''' <summary>
        ''' Full rebuild in a fixed order: new data must exist before hidden values are applied, and
        ''' exercises must be recreated from the new ValueSets before CreateStructure walks Items;
        ''' without CreateExercises the items would still be built from the old sets.
        ''' </summary>
        Public Overrides Sub ExerciseSetGenerate()
            GenerateNewData()
            UpdateValueSets()
            CreateExercises()
            CreateStructure()
            MyBase.ExerciseSetGenerate()
        End Sub

        ''' <summary>
        ''' Lighter path for a HiddenValues change: the fractions and exercise items stay, and only
        ''' the hidden values in each value set are rewritten.
        ''' </summary>
        Public Overrides Sub ExerciseSetUpdate()
            UpdateValueSets()
            MyBase.ExerciseSetUpdate()
        End Sub

        ''' <summary>
        ''' ReadElement fills ValueSets, and this rebuilds the exercise items from them, then
        ''' structures, formats and measures them before the base setup runs.
        ''' </summary>
        Public Overrides Sub SetupAfterOpen(ByVal width As Integer)
            CreateExercises()
            CreateStructure()
            RefreshStructure()
            MyBase.SetupAfterOpen(width)
        End Sub

        Public Overrides Sub Refresh()
            MyBase.Refresh()
            RefreshStructure()
        End Sub

        ''' <summary>
        ''' Draws NumberOfExercises value sets, each a random base fraction plus its equivalents,
        ''' retrying to avoid repeating an earlier set; a set that still repeats on the last try is
        ''' kept anyway, counted in DuplicateCount, and turns on ShowDuplicates.
        ''' </summary>
        Public Overrides Sub GenerateNewData()
            ' Pool of denominators built from the Denominators string; GetRandomCounter200 picks
            ' an index into it on each try.
            Dim denominators() As Integer = MathResourceStudio5.MyMath.Utilities.GetRandomIntegerArray(Me.Denominators, 200)
            Dim denominator, reducedNumerator As Integer
            With Me.ValueSets
                .Clear()
                DuplicateCount = 0
                Dim duplicate, copy As Boolean
                Dim fraction As Fraction
                Dim valueSet As EquivalentFractionsValueSet
                For index As Integer = 0 To NumberOfExercises - 1
                    Dim counter As Integer = 0
                    Do
                        denominator = denominators(MathResourceStudio5.MyMath.Utilities.GetRandomCounter200)
                        ' The numerator is drawn with 1 as the lower bound and the chosen
                        ' denominator as the upper bound.
                        reducedNumerator = MyRandom.Next(1, denominator)
                        fraction = New Fraction(reducedNumerator, denominator, 0)
                        valueSet = New EquivalentFractionsValueSet
                        valueSet.BaseFraction = CType(fraction.Clone, Fraction)
                        valueSet.NumberOfEquivalents = NumberOfEquivalentFractions
                        valueSet.AddEquivalents()
                        ' The candidate is compared with every earlier set, position by position,
                        ' and counts as a copy only when all fractions match; for example, [2/3,
                        ' 4/6] and [2/3, 6/9] differ at the second position. For the first
                        ' exercise this loop does not run, so duplicate stays False.
                        For i As Integer = 0 To (index - 1)
                            copy = True
                            For j As Integer = 0 To valueSet.Fractions.Count - 1
                                If valueSet.Fractions.Item(j) <> .Item(i).Fractions.Item(j) Then
                                    copy = False
                                    Exit For
                                End If
                            Next j
                            If copy Then
                                duplicate = True
                                Exit For
                            Else
                                duplicate = False
                            End If
                        Next i
                        If Not duplicate Then
                            .Add(CType(valueSet.Clone, EquivalentFractionsValueSet))
                            Exit Do
                        Else
                            ' At counter 1000 the repeated set is added so that every exercise
                            ' still gets a value set; counter then becomes 1001 and the Do loop
                            ' ends, after 1001 tries in all.
                            If counter = 1000 Then
                                .Add(CType(valueSet.Clone, EquivalentFractionsValueSet))
                                DuplicateCount += 1
                            End If
                        End If
                        counter += 1
                    Loop While counter <= 1000
                Next index
                If DuplicateCount > 0 Then ShowDuplicates = True
            End With
        End Sub

        ''' <summary>
        ''' Copies the set-level HiddenValues choice into each value set and has that set recompute
        ''' which values are hidden.
        ''' </summary>
        Private Sub UpdateValueSets()
            For Each valueSet As EquivalentFractionsValueSet In Me.ValueSets
                valueSet.HiddenValues = Me.HiddenValues
                valueSet.SetHiddenValues()
            Next valueSet
        End Sub

        ''' <summary>
        ''' Replaces all items with one exercise per value set; ExerciseIndex records the position,
        ''' and EditItem later uses it as the answer bank slot.
        ''' </summary>
        Public Sub CreateExercises()
            Items.Clear()
            Dim exercise As EquivalentFractionsExercise
            For index As Integer = 0 To ValueSets.Count - 1
                exercise = New EquivalentFractionsExercise(ValueSets.Item(index))
                exercise.ExerciseIndex = index
                Me.Items.Add(exercise)
            Next index
        End Sub

        Private Sub CreateStructure()
            Dim exercise As EquivalentFractionsExercise
            For Each item As Item In Me.Items
                exercise = CType(item, EquivalentFractionsExercise)
                exercise.CreateStructure()
            Next item
        End Sub

        ''' <summary>
        ''' Formats every exercise with the appearance font and a fraction font at 70% of its size
        ''' (12 pt gives 8.4 pt), sets shared answer lines, and then measures each exercise;
        ''' measuring comes last so it sees the final fonts and answer line width.
        ''' </summary>
        Private Sub RefreshStructure()
            'Create font for numerators and denominators (smaller than exercise font).
            Dim fontExerciseItems As System.Drawing.Font
            Dim fontFractionItems As System.Drawing.Font
            fontExerciseItems = Appearance.MyFont
            Dim fontFractionSize As Single = CType(fontExerciseItems.Size * 0.7, Single)
            fontFractionItems = New System.Drawing.Font(fontExerciseItems.FontFamily, fontFractionSize, fontExerciseItems.Style)

            Dim exercise As EquivalentFractionsExercise
            For Each item As Item In Me.Items
                exercise = CType(item, EquivalentFractionsExercise)
                exercise.RefreshStructureFormat(fontExerciseItems, fontFractionItems, Appearance.MyColor, Appearance.MyKeyColor)
                exercise.RefreshExerciseNumber(Numbering.MyFont, Numbering.MyColor)
            Next item

            ' Calculate exercise dimensions.
            SetAnswerLines()
            For Each item As Item In Items
                exercise = CType(item, EquivalentFractionsExercise)
                exercise.CalculateDimensions()
            Next item

            ' Only the font created here is disposed; the exercise font comes from Appearance and
            ' is not disposed here.
            fontFractionItems.Dispose()

        End Sub

        ''' <summary>
        ''' Runs in two passes: the first finds the widest answer label, and the second gives every
        ''' exercise that width so the lines align (label widths 30, 45 and 40 all get 45).
        ''' Visibility follows the AnswerLine setting.
        ''' </summary>
        Private Sub SetAnswerLines()
            Dim width As Integer
            Dim exercise As Exercise
            Dim maxWidth As Integer
            Dim anwserLines As Boolean = AnswerLine
            For Each item As Item In Items
                exercise = CType(item, Exercise)
                width = exercise.AcquireAnswerLabelWidth
                If width > maxWidth Then maxWidth = width
            Next item
            For Each item As Item In Items
                exercise = CType(item, Exercise)
                exercise.AnswerLineWidth = maxWidth
                exercise.SetAnswerLineVisibility(anwserLines)
            Next item
        End Sub

        ''' <summary>
        ''' Applies one scrambled index list to both ValueSets and Items so that value set i and
        ''' exercise i stay paired, staging clones in temporary collections before the originals are
        ''' cleared.
        ''' </summary>
        Public Overrides Sub Shuffle()
            Dim exercises As New TCollection(Of EquivalentFractionsValueSet)
            Dim newItems As New ItemCollection
            Dim indexes As TCollection(Of Integer) = MathResourceStudio5.MyMath.Utilities.GetScrambledIntegers(ValueSets.Count)
            For index As Integer = 0 To ValueSets.Count - 1
                exercises.Add(CType(ValueSets.Item(indexes(index)).Clone, EquivalentFractionsValueSet))
                newItems.Add(CType(Items.Item(indexes(index)).Clone, Exercise))
            Next index
            ValueSets.Clear()
            Items.Clear()
            For Each exercise As EquivalentFractionsValueSet In exercises
                ValueSets.Add(CType(exercise.Clone, EquivalentFractionsValueSet))
            Next exercise
            For Each item As Exercise In newItems
                Items.Add(CType(item.Clone, Exercise))
                ' Point the copy back at its reordered value set, so edits and updates reach ValueSets.
                CType(Items(Items.Count - 1), EquivalentFractionsExercise).ValueSet = ValueSets(Items.Count - 1)
            Next item
        End Sub

        Public Overrides Function WriteElement(ByVal writer As System.Xml.XmlTextWriter) As System.Xml.XmlTextWriter
            If writer Is Nothing Then Throw New ArgumentNullException("writer")
            ' Writes this element with the General properties, then the base class content, then a
            ' ValueSets element holding one child per value set; ReadElement reads the same parts
            ' back.
            writer.WriteStartElement(Me.ElementName, "http://www.zallalor.com")

            writer = XmlUtilities.WriteProperties(writer, Me, "General")

            writer = MyBase.WriteElement(writer)

            writer.WriteStartElement("ValueSets", "http://www.zallalor.com")
            With Me
                For Each valueSet As EquivalentFractionsValueSet In .ValueSets
                    writer = valueSet.WriteXml(writer)
                Next valueSet
            End With
            writer.WriteEndElement()

            writer.WriteEndElement() 'ClassName

            Return writer
        End Function

        ''' <summary>
        ''' Writes only the General settings and base options, not the value sets. An
        ''' InvalidOperationException raised while writing is passed to Exceptions.Handle, and the
        ''' writer is returned as it stands.
        ''' </summary>
        Public Overrides Function WriteOptions(ByVal writer As System.Xml.XmlTextWriter) As System.Xml.XmlTextWriter
            Try
                If writer Is Nothing Then Throw New ArgumentNullException("writer")
                writer = XmlUtilities.WriteProperties(writer, Me, "General")
                writer = MyBase.WriteOptions(writer)
                Return writer
            Catch ex As InvalidOperationException
                Exceptions.Handle(ex)
                Return writer
            End Try
        End Function

        ''' <summary>
        ''' Reads the settings, then the first ValueSets element below the current node; each child
        ''' element becomes one value set built from that child's own elements. Sets are appended
        ''' without clearing ValueSets, and no exercise items are built here; SetupAfterOpen's
        ''' CreateExercises builds them from ValueSets.
        ''' </summary>
        Public Overrides Sub ReadElement(ByVal iterator As XPathNodeIterator)
            If iterator Is Nothing Then Exit Sub
            XmlUtilities.ReadProperties(iterator, Me, "General")
            MyBase.ReadElement(iterator)
            Dim nodes As XPathNodeIterator = iterator.Current.SelectDescendants("ValueSets", "http://www.zallalor.com", True)
            Dim children As XPathNodeIterator
            nodes.MoveNext()
            nodes = nodes.Current.SelectChildren(XPathNodeType.Element)
            If nodes.Count > 0 Then
                Dim valueSet As EquivalentFractionsValueSet
                Do While nodes.MoveNext()
                    children = nodes.Current.SelectChildren(XPathNodeType.Element)
                    valueSet = New EquivalentFractionsValueSet()
                    valueSet.ReadXml(children)
                    Me.ValueSets.Add(valueSet)
                Loop
            End If
        End Sub

        ''' <summary>
        ''' Reads only the General settings and base options, mirroring WriteOptions.
        ''' </summary>
        Public Overrides Sub ReadOptions(ByVal iterator As XPathNodeIterator)
            If iterator Is Nothing Then Exit Sub
            XmlUtilities.ReadProperties(iterator, Me, "General")
            MyBase.ReadOptions(iterator)
        End Sub

        ''' <summary>
        ''' Returns False (Nothing converts to False for a Boolean) for a null item, a non-exercise
        ''' item, another exercise type or a cancelled edit. After a confirmed edit, the answer bank
        ''' entry at the exercise's ExerciseIndex is replaced with its new formatted solution.
        ''' </summary>
        Public Overrides Function EditItem(ByVal item As MathResourceStudio5.Items.Item) As Boolean
            If item Is Nothing Then Return Nothing
            Dim exercise As EquivalentFractionsExercise
            If item.ItemType = Enumerations.ItemTypeEnumeration.Exercise Then
                exercise = TryCast(item, EquivalentFractionsExercise)
                If exercise Is Nothing Then Exit Function
                If exercise.Edit Then
                    AnswerBank.ChangeAnswerBank(exercise.ExerciseIndex, exercise.AcquireFormattedSolution)
                    Return True
                End If
            End If
        End Function

        Public Overrides Function Clone() As Object
            ' MemberwiseClone leaves the copy sharing _valueSets, so the collection is cloned
            ' before MyBase.Clone finishes the copy. The loop below pairs items with value sets by
            ' index, so the two need the same count and order.
            Dim clonedSet As EquivalentFractions = CType(MemberwiseClone(), EquivalentFractions)
            With clonedSet
                ._valueSets = CType(ValueSets.Clone, TCollection(Of EquivalentFractionsValueSet))
                clonedSet = CType(MyBase.Clone(clonedSet), EquivalentFractions)
            End With
            ' Point each copied exercise at the copy's own value set, so edits to the copy reach ValueSets.
            For i As Integer = 0 To clonedSet.Items.Count - 1
                CType(clonedSet.Items(i), EquivalentFractionsExercise).ValueSet = clonedSet.ValueSets(i)
            Next
            Return clonedSet
        End Function

    End Class
End Namespace
