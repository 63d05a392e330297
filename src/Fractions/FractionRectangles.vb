' Builds a worksheet of proper fractions drawn as shaded rectangles, with a matching answer bank.
' ExerciseSetGenerate runs the full pipeline in order: random fractions fill myFractions, each
' becomes a value set in ValueSets, the value sets take the current LowestTerms and Task and
' compute their solutions, and then one exercise is built per value set and laid out.
' ExerciseSetUpdate repeats only the later steps, so the same fractions are kept. SetupAfterOpen
' rebuilds the exercises from value sets read from XML. Items and ValueSets are kept parallel by
' index, and each exercise points at its value set, so Shuffle and Clone reconnect the copies.
Imports System.ComponentModel
Imports System.Xml
Imports System.Xml.XPath
Imports VisualHint.SmartPropertyGrid
Imports ZallaLor.MathResourceStudio5.DocData
Imports ZallaLor.MathResourceStudio5.Items
Imports ZallaLor.MathResourceStudio5.Enumerations
Imports ZallaLor.MathResourceStudio5.MyMath
Imports ZallaLor.MathResourceStudio5.MyCollections

Namespace Fractions
    ''' <summary>
    ''' Exercise i in Items is always built from ValueSets(i); any code that reorders or copies one
    ''' collection must keep the other aligned.
    ''' </summary>
    Public Class FractionRectangles : Inherits ExerciseSet

#Region "Declarations"
        ' A collection of fractions used to create each exercise.
        Private myFractions As New TCollection(Of Fraction)

        ' A TCollection is a collection of valuesets. Each valueset defines an exercise.
        Private _valueSets As New TCollection(Of FractionRectanglesValueSet)
        ''' <summary>
        ''' Returns the live collection rather than a copy, so callers that add or clear entries
        ''' change the exercise set directly.
        ''' </summary>
        Public ReadOnly Property ValueSets() As TCollection(Of FractionRectanglesValueSet)
            Get
                Return _valueSets
            End Get
        End Property

        ' User-defined properties.
        Private _task As FractionRectanglesTaskEnumeration = FractionRectanglesTaskEnumeration.IdentifyFraction
        <PropertyValueDisplayedAs("Identify Fraction", "Shade Fraction"), Browsable(True)> _
        Public Property Task() As FractionRectanglesTaskEnumeration
            Get
                Return _task
            End Get
            Set(ByVal value As FractionRectanglesTaskEnumeration)
                _task = value
            End Set
        End Property

        ''' <summary>
        ''' Pipe-separated candidate denominators. GenerateNewData passes this string, with 200, to
        ''' GetRandomIntegerArray and picks each denominator from the resulting array.
        ''' </summary>
        Private _denominators As String = "2|3|4|5|6|8"
        <TypeConverter(GetType(Properties.TypeConverters.ConverterGeneric)), _
         Editor(GetType(Properties.Editors.EditorDenominatorsReduced), GetType(Drawing.Design.UITypeEditor)), _
         Browsable(True)> _
        Public Property Denominators() As String
            Get
                Return _denominators
            End Get
            Set(ByVal value As String)
                _denominators = value
            End Set
        End Property

        ''' <summary>
        ''' Copied onto every value set by UpdateValueSets, so changing it needs only an update, not
        ''' new fractions.
        ''' </summary>
        Private _lowestTerms As Boolean = True
        <PropertyValueDisplayedAs("", ""), Browsable(True)> _
        Public Property LowestTerms() As Boolean
            Get
                Return _lowestTerms
            End Get
            Set(ByVal value As Boolean)
                _lowestTerms = value
            End Set
        End Property

        ''' <summary>
        ''' Handed to each exercise in RefreshStructure; it affects only drawing, which is why its
        ''' grid entry is tagged for a document refresh.
        ''' </summary>
        Private _shadingColor As Color = Color.Silver
        <Editor(GetType(Properties.Editors.EditorColor), GetType(Drawing.Design.UITypeEditor)), _
         Browsable(True), _
         ForceEditor()> _
        Public Property ShadingColor() As Color
            Get
                Return _shadingColor
            End Get
            Set(ByVal value As Color)
                _shadingColor = value
            End Set
        End Property

#End Region

#Region "Getting and setting properties"
        ''' <summary>
        ''' Places this set's own properties between the shared leading and trailing properties. The
        ''' tag on each entry decides what a change triggers: ExerciseSetGenerate draws new
        ''' fractions, ExerciseSetUpdate keeps the fractions but recomputes, and DocumentRefresh
        ''' only redraws.
        ''' </summary>
        Public Overrides Sub GetProperties(ByVal propGrid As VisualHint.SmartPropertyGrid.PropertyGrid)
            If propGrid Is Nothing Then Throw New ArgumentNullException("propGrid")
            Dim myEnum1, myEnum2 As VisualHint.SmartPropertyGrid.PropertyEnumerator

            myEnum1 = GetInitialProperties(propGrid)

            myEnum2 = propGrid.AppendProperty(myEnum1, 2, "Answer Lines", Me, "AnswerLine", "")
            myEnum2.Property.Feel = propGrid.GetRegisteredFeel("checkbox")
            myEnum2.Property.Value.Look = New VisualHint.SmartPropertyGrid.PropertyCheckboxLook
            myEnum2.Property.Tag = PropertyTagEnumeration.DocumentRefresh
            myEnum2.Property.Comment = "Determines whether an answer line is provided for each exercise."

            myEnum2 = propGrid.AppendProperty(myEnum1, 3, "Task", Me, "Task", "")
            myEnum2.Property.Feel = propGrid.GetRegisteredFeel("radiobutton")
            myEnum2.Property.Value.Look = New VisualHint.SmartPropertyGrid.PropertyRadioButtonLook
            ' Gives the radio list one row per displayed option, so the two task choices take two
            ' rows.
            myEnum2.Property.HeightMultiplier = myEnum2.Property.Value.GetDisplayedValues.Length
            myEnum2.Property.Tag = PropertyTagEnumeration.ExerciseSetUpdate

            myEnum2 = propGrid.AppendProperty(myEnum1, 1, "Denominators", Me, "Denominators", "")
            myEnum2.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate
            myEnum2.Property.Comment = "Sets the possible denominator values."

            myEnum2 = propGrid.AppendProperty(myEnum1, 2, "Lowest Terms", Me, "LowestTerms", "")
            myEnum2.Property.Feel = propGrid.GetRegisteredFeel("checkbox")
            myEnum2.Property.Value.Look = New VisualHint.SmartPropertyGrid.PropertyCheckboxLook
            myEnum2.Property.Tag = PropertyTagEnumeration.ExerciseSetUpdate
            myEnum2.Property.Comment = "Specifies whether fractions are in lowest terms."

            myEnum2 = propGrid.AppendProperty(myEnum1, 1, "Shading Color", Me, "ShadingColor", "")
            myEnum2.Property.Tag = PropertyTagEnumeration.DocumentRefresh
            myEnum2.Property.Comment = "The color used to shade the fractional parts. Press the ellipsis button to display the color selection dialog."

            GetFinalProperties(propGrid)

        End Sub

#End Region

        Public Sub New()
            MyBase.New()

            ' Used as the XML element name in WriteElement.
            MyBase.ElementName = "Fractions.FractionRectangles"
            MyBase.Name = "Fraction Identification - Rectangles"
            MyBase.Instructions.Text = "Color the fraction."
            MyBase.HasAnswerBank = True

        End Sub

        ''' <summary>
        ''' The order matters: value sets need the fractions, the exercises need updated value sets,
        ''' and the structure needs the exercises.
        ''' </summary>
        Public Overrides Sub ExerciseSetGenerate()
            GenerateNewData()
            CreateValueSets()
            UpdateValueSets()
            CreateExercises()
            CreateStructure()
            MyBase.ExerciseSetGenerate()
        End Sub

        ''' <summary>
        ''' Reuses the existing ValueSets, so switching Task or LowestTerms re-solves the same
        ''' fractions instead of drawing new ones.
        ''' </summary>
        Public Overrides Sub ExerciseSetUpdate()
            UpdateValueSets()
            CreateExercises()
            CreateStructure()
            MyBase.ExerciseSetUpdate()
        End Sub

        ''' <summary>
        ''' ValueSets is filled by ReadElement before this runs. The exercises are rebuilt from it
        ''' without a new update pass, so the opened document keeps the solutions it was saved with.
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
        ''' Fills myFractions with NumberOfExercises fractions. Each one has a numerator drawn with
        ''' bounds 1 and the chosen denominator. Each candidate is compared with the fractions
        ''' already accepted, and a repeat is redrawn. For example, with Denominators "2" and three
        ''' exercises, only 1/2 can appear, so exercises two and three each retry until the limit
        ''' and are accepted as duplicates, which leaves DuplicateCount at 2.
        ''' </summary>
        Public Overrides Sub GenerateNewData()
            Dim den As Integer
            Dim count, num As Integer
            Dim myFrac As Fraction
            ' The pool of denominators is built once per generation, not once per exercise.
            Dim myDens() As Integer = MyMath.Utilities.GetRandomIntegerArray(Denominators, 200)

            myFractions.Clear()
            DuplicateCount = 0

            For i As Integer = 0 To NumberOfExercises - 1
                count = 0

                ' LOOP to try to find a non-duplicate fraction
                Do
                    den = myDens(MyMath.Utilities.GetRandomCounter200())
                    num = MyRandom.Next(1, den)
                    myFrac = New Fraction(num, den, 0)

                    ' With i = 0 the inner loop does not run and the flag keeps its default False,
                    ' so the first fraction is always accepted. For later exercises, every pass of
                    ' the inner loop assigns the flag.
                    Dim isDuplicateFraction As Boolean
                    For fracIndex As Integer = 0 To i - 1
                        If myFrac = myFractions(fracIndex) Then
                            isDuplicateFraction = True
                            Exit For
                        Else
                            isDuplicateFraction = False
                        End If
                    Next

                    If isDuplicateFraction = False Then
                        myFractions.Add(myFrac)
                        Exit Do
                    Else
                        ' If the fraction has not been generated in 1000 tries, then give up and move on.
                        If count = 1000 Then
                            ' On the try where count reaches 1000, the duplicate is kept and
                            ' counted. The increment below then makes count 1001, which ends the
                            ' Do loop, so the number of exercises is still reached.
                            myFractions.Add(myFrac)
                            DuplicateCount += 1
                        End If
                        count += 1
                    End If
                Loop Until count > 1000
            Next

            ' This only ever turns the flag on; nothing here turns it off when a later generation
            ' has no duplicates.
            If DuplicateCount > 0 Then ShowDuplicates = True

        End Sub

        ''' <summary>
        ''' Discards the old value sets and makes one per fraction, in the same order as
        ''' myFractions.
        ''' </summary>
        Private Sub CreateValueSets()
            ValueSets.Clear()

            For Each frac As Fraction In myFractions
                Dim myValueSet As New FractionRectanglesValueSet
                myValueSet.Fraction = frac
                ValueSets.Add(myValueSet)
            Next

        End Sub

        ''' <summary>
        ''' LowestTerms is assigned before CalculateSolution, so the solution is computed with the
        ''' current setting.
        ''' </summary>
        Private Sub UpdateValueSets()
            For Each valueSet As FractionRectanglesValueSet In ValueSets
                valueSet.LowestTerms = LowestTerms
                valueSet.CalculateSolution()
                valueSet.Task = Task
            Next
        End Sub

        ''' <summary>
        ''' ExerciseIndex records each exercise's position, which EditItem later uses to find its
        ''' entry in the answer bank.
        ''' </summary>
        Public Sub CreateExercises()
            Me.Items.Clear()
            For i As Integer = 0 To ValueSets.Count - 1
                Dim myExercise As New FractionRectanglesExercise(ValueSets(i))
                myExercise.ExerciseIndex = i
                Me.Items.Add(myExercise)
            Next
        End Sub

#Region "Structure"

        Private Sub CreateStructure()
            For Each myExercise As Exercise In Items
                myExercise.CreateStructure()
            Next
        End Sub

        ' This routine is separate from CreateStructure since it needs to be called whenever
        ' the page is repaginated due to page setup changes.
        Private Sub RefreshStructure()
            Dim fr As FractionRectanglesExercise
            Dim myFont As Font = Appearance.MyFont
            ' The numerator and denominator are drawn at 70% of the base size; for example, a 12
            ' pt font gives 8.4 pt. This font is disposed at the end of the method.
            Dim numDenFont As New Font(myFont.FontFamily, CSng(myFont.Size * 0.7), myFont.Style)

            For Each fr In Items
                fr.RefreshStructureFormat(myFont, numDenFont, Appearance.MyColor, Appearance.MyKeyColor, ShadingColor)
                fr.RefreshExerciseNumber(Numbering.MyFont, Numbering.MyColor)
            Next

            SetAnswerLines()

            ' Calculate the size of the exercise.
            For Each fr In Items
                ' Sizes are calculated last so that they see the fonts and answer-line widths set
                ' above.
                fr.CalculateDimensions()
            Next

            numDenFont.Dispose()

        End Sub

        ''' <summary>
        ''' Uses two passes: the first finds the widest answer label and the second gives every
        ''' exercise that width, so all answer lines match. With no items, the width stays 0.
        ''' </summary>
        Private Sub SetAnswerLines()
            Dim tempWidth, answerLineWidth As Integer
            Dim ex As Exercise
            Dim isAnswerLineVisible As Boolean = AnswerLine

            ' Get the maximum answer line width in case the text is different for each exercise.
            For Each ex In Items
                tempWidth = ex.AcquireAnswerLabelWidth
                If tempWidth > answerLineWidth Then answerLineWidth = tempWidth
            Next

            For Each ex In Items
                ex.AnswerLineWidth = answerLineWidth
                ex.SetAnswerLineVisibility(isAnswerLineVisible)
            Next

        End Sub

#End Region

        Public Overrides Sub Shuffle()
            Dim shuffledList As TCollection(Of Int32)
            Dim allExercises As New ItemCollection()
            Dim newValueSets As New TCollection(Of FractionRectanglesValueSet)

            ' A single permutation indexes both collections, so each value set stays paired with
            ' its exercise after the reorder.
            shuffledList = MyMath.Utilities.GetScrambledIntegers(ValueSets.Count)

            ' Place the items in a temp variable.
            For i As Integer = 0 To ValueSets.Count - 1
                newValueSets.Add(CType(ValueSets(shuffledList(i)).Clone, FractionRectanglesValueSet))
                allExercises.Add(CType(Items(shuffledList(i)).Clone, Exercise))
            Next

            ValueSets.Clear()
            Items.Clear()

            For Each vset As FractionRectanglesValueSet In newValueSets
                ValueSets.Add(CType(vset.Clone, FractionRectanglesValueSet))
            Next

            For Each ex As Exercise In allExercises
                Items.Add(CType(ex.Clone, Exercise))
                ' Point the copy back at its reordered value set, so edits and updates reach ValueSets.
                CType(Items(Items.Count - 1), FractionRectanglesExercise).ValueSet = ValueSets(Items.Count - 1)
            Next

        End Sub

#Region "Clone, Write and Read XML"
        Public Overrides Function WriteElement(ByVal writer As XmlTextWriter) As XmlTextWriter
            If writer Is Nothing Then Throw New ArgumentNullException("writer")

            ' The value sets are written under a child element named ValueSets, one entry per
            ' value set; ReadElement expects this same layout.
            writer.WriteStartElement(ElementName, "http://www.zallalor.com")
            writer = XmlUtilities.WriteProperties(writer, Me, "General")
            writer = MyBase.WriteElement(writer)

            ' Write valueSet specifications.
            writer.WriteStartElement("ValueSets", "http://www.zallalor.com")
            For Each valueSet As FractionRectanglesValueSet In ValueSets
                writer = valueSet.WriteXml(writer)
            Next
            writer.WriteEndElement() ' ValueSets

            writer.WriteEndElement() ' Exercise set

            Return writer
        End Function

        Public Overrides Function WriteOptions(ByVal writer As XmlTextWriter) As XmlTextWriter
            If writer Is Nothing Then Throw New ArgumentNullException("writer")

            writer = XmlUtilities.WriteProperties(writer, Me, "General")
            writer = MyBase.WriteOptions(writer)
            Return writer
        End Function

        ''' <summary>
        ''' Reads the general properties and the base data, then turns each child element of the
        ''' first ValueSets descendant into a new value set. Each value set is read from its own
        ''' child elements and added to ValueSets in document order.
        ''' </summary>
        Public Overrides Sub ReadElement(ByVal iterator As XPathNodeIterator)
            Dim iter As XPathNodeIterator
            Dim childIter As XPathNodeIterator

            If iterator Is Nothing Then Exit Sub
            XmlUtilities.ReadProperties(iterator, Me, "General")
            MyBase.ReadElement(iterator)

            ' Read the valueSets.
            iter = iterator.Current.SelectDescendants("ValueSets", "http://www.zallalor.com", True)
            iter.MoveNext()
            iter = iter.Current.SelectChildren(XPathNodeType.Element)
            ' If the ValueSets element has no children, nothing is added.
            If iter.Count > 0 Then
                Dim valueSet As FractionRectanglesValueSet
                Do While iter.MoveNext
                    valueSet = New FractionRectanglesValueSet
                    childIter = iter.Current.SelectChildren(XPathNodeType.Element)
                    valueSet.ReadXml(childIter)
                    ValueSets.Add(valueSet)
                Loop
            End If

        End Sub

        Public Overrides Sub ReadOptions(ByVal iterator As XPathNodeIterator)
            If iterator Is Nothing Then Exit Sub
            XmlUtilities.ReadProperties(iterator, Me, "General")
            MyBase.ReadOptions(iterator)
        End Sub

        ''' <summary>
        ''' Returns False (the default) for a null item, a non-exercise item, an item of another
        ''' type, or an edit that is not confirmed. On success, it replaces the answer-bank entry at
        ''' the exercise's index with its new formatted solution.
        ''' </summary>
        Public Overrides Function EditItem(ByVal item As Item) As Boolean
            If item Is Nothing Then Exit Function
            If item.ItemType <> ItemTypeEnumeration.Exercise Then Exit Function

            Dim fre As FractionRectanglesExercise = TryCast(item, FractionRectanglesExercise)
            If fre Is Nothing Then Exit Function
            If fre.Edit Then
                AnswerBank.ChangeAnswerBank(fre.ExerciseIndex, fre.AcquireFormattedSolution)
                Return True
            End If

        End Function

        Public Overrides Function Clone() As Object
            ' MemberwiseClone shares reference fields with the original, so the value-set
            ' collection is replaced with a cloned one before the base class clones the rest.
            Dim fr As FractionRectangles = CType(Me.MemberwiseClone, FractionRectangles)
            fr._valueSets = CType(Me.ValueSets.Clone, TCollection(Of FractionRectanglesValueSet))
            fr = CType(MyBase.Clone(fr), FractionRectangles)
            ' Point each copied exercise at the copy's own value set, so edits to the copy reach ValueSets.
            For i As Integer = 0 To fr.Items.Count - 1
                ' Relies on the copied Items and ValueSets being in the same order and of the same
                ' length.
                CType(fr.Items(i), FractionRectanglesExercise).ValueSet = fr.ValueSets(i)
            Next
            Return fr
        End Function
#End Region

    End Class

End Namespace
