Imports System.Xml
Imports System.Xml.XPath
Imports VisualHint.SmartPropertyGrid
Imports ZallaLor.MathResourceStudio5.Items
Imports ZallaLor.MathResourceStudio5.MyCollections
Imports ZallaLor.MathResourceStudio5.MyMath
Imports ZallaLor.MathResourceStudio5.DocData

Namespace Money
Partial Public Class MoneyInWords
    Inherits ExerciseSet

#Region " Constructor "
    ''' <summary>
    ''' DefaultConstructor constructor.
    ''' </summary>
    Public Sub New()
        MyBase.New()

        ' ElementName becomes the element name written in WriteElement.
        Me.ElementName = "Money.MoneyInWords"
        Me.Name = "Money in Words"
        Me.Instructions.Text = "Express the currency values in words."
        Me.HasAnswerBank = True
    End Sub
#End Region

#Region " Methods "
    ''' <summary>
    ''' Order matters. New values come first, then solutions for them, then exercises built from the
    ''' value sets, then their structure.
    ''' </summary>
    Public Overrides Sub ExerciseSetGenerate()
        Me.GenerateNewData()
        Me.SetSolutions()
        Me.CreateExercises()
        Me.CreateStructure()
        MyBase.ExerciseSetGenerate()
    End Sub ' Sub: ExerciseSetGenerate

    ''' <summary>
    ''' No GenerateNewData here, so values loaded from the file are kept. Only the solutions are
    ''' recomputed from the current options.
    ''' </summary>
    Public Overrides Sub SetupAfterOpen(ByVal width As Integer)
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

    ''' <summary>
    ''' Only the solutions are recalculated. The values, and their count, stay the same.
    ''' </summary>
    Public Overrides Sub ExerciseSetUpdate()
        Me.SetSolutions()
        MyBase.ExerciseSetUpdate()
    End Sub

    Public Overrides Sub GenerateNewData()
        ' Local copies, so any swap by CheckMinValue does not change the stored properties.
        Dim RangeLow As Long = Me.RangeLow
        Dim RangeHigh As Long = Me.RangeHigh

        ' Check to verify that the lower value is less than the upper. Switch if false.
        RangeLow = Utilities.CheckMinValue(RangeLow, RangeHigh)

        ' Set the range for getting random integers.'
        Dim Ranges As TCollection(Of DigitRange) = Utilities.SetRanges(RangeLow, RangeHigh)
        Dim DuplicateFound As Boolean
        Dim Counter As Integer
        Dim WholeNumber As Decimal

        Me.ValueSets.Clear()
        Me.DuplicateCount = 0

        ' Flag duplicates when encountered.
        For i As Integer = 0 To NumberOfExercises - 1
            Counter = 0
            Do
                WholeNumber = Utilities.GetRandomLong(RangeLow, RangeHigh, Me.Distribution, Ranges)
                ' The random whole number is a count of cents: 1234 becomes 12.34.
                WholeNumber = CDec(CDbl(WholeNumber) * 0.01)

                ' With i = 0 this loop does not run and DuplicateFound is still False from its
                ' declaration, so the first value is always kept.
                For j As Integer = 0 To i - 1
                    If WholeNumber = Me.ValueSets(j).Number Then
                        DuplicateFound = True
                        Exit For
                    End If
                    DuplicateFound = False
                Next

                If Not DuplicateFound Then
                    Dim ValueSet As New MoneyInWordsValueSet
                    ValueSet.Number = WholeNumber
                    Me.ValueSets.Add(ValueSet)
                    Exit Do

                Else
                    ' Counter = 1000 is the last pass, because the loop condition fails once
                    ' Counter reaches 1001.
                    If Counter = 1000 Then
                        Dim ValueSet As New MoneyInWordsValueSet
                        ValueSet.Number = WholeNumber
                        Me.ValueSets.Add(ValueSet)
                        Me.DuplicateCount += 1
                    End If
                End If
                Counter += 1
            Loop While (Counter <= 1000)
        Next  ' Loop: i As Integer = 0 To NumberOfExercises - 1

        ' ShowDuplicates is only ever set to True here, never cleared.
        If Me.DuplicateCount > 0 Then
            Me.ShowDuplicates = True
        End If
    End Sub

    ''' <summary>
    ''' Creates the solutions.
    ''' </summary>
    Private Sub SetSolutions()
        ' The set-wide options are copied into each value set before CalculateSolution, so a
        ' changed option takes effect only after this runs.
        For Each ValueSet As MoneyInWordsValueSet In Me.ValueSets
            ValueSet.Task = Me.Task
            ValueSet.Currency = Me.Currency
            ValueSet.ConjunctionHundreds = Me.ConjunctionHundreds
            ValueSet.ConjunctionDecimals = Me.ConjunctionDecimals
            ValueSet.CalculateSolution()
        Next
    End Sub  ' Sub: SetSolutions

    ''' <summary>
    ''' Creates the exercise items for this exerciseSet.
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub CreateExercises()
        ' ExerciseIndex is the position in ValueSets. EditItem uses it to replace the matching
        ' AnswerBank entry.
        Me.Items.Clear()
        Dim obj As MoneyInWordsExercise
        For i As Integer = 0 To Me.ValueSets.Count - 1
            obj = New MoneyInWordsExercise(Me.ValueSets(i))
            obj.ExerciseIndex = i
            Me.Items.Add(obj)
        Next
    End Sub  ' Sub: CreateExercises

    ''' <summary>
    ''' Creates the structure of the exercises.
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub CreateStructure()
        Dim MyExercise As Exercise
        For Each MyExercise In Me.Items
            MyExercise.CreateStructure()
        Next
    End Sub

    ''' <summary>
    ''' Resets the exercise numbering.
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub RefreshStructure()
        Dim Exercise As MoneyInWordsExercise
        For Each Exercise In Me.Items
            Exercise.RefreshStructureFormat(Me.Appearance.MyFont, Me.Appearance.MyColor, Me.Appearance.MyKeyColor)
            Exercise.RefreshExerciseNumber(Me.Numbering.MyFont, Me.Numbering.MyColor)
        Next

        ' Dimensions are calculated in a second pass, after every exercise has its formatting and
        ' number.
        For Each Exercise In Me.Items
            Exercise.CalculateDimensions()
        Next
    End Sub

    ''' <summary>
    ''' Adjusts the width of the txtQuestion control according
    ''' to the specified column width.
    ''' </summary>
    ''' <param name="columnWidth">width of the column in pixels</param>
    ''' <param name="numberOfItemColumns">number of item columns</param>
    ''' <remarks></remarks>
    Public Overrides Sub AdjustQuestionsToFitColumnWidth(ByVal columnWidth As Integer, ByVal numberOfItemColumns As Integer)
        Dim maxNumberLabelWidth As Integer
        Dim MyWidth As Integer

        Dim MyExercise As MoneyInWordsExercise

        For Each MyExercise In Me.Items
            If MyExercise.AcquireNumberLabelWidth > maxNumberLabelWidth Then
                maxNumberLabelWidth = MyExercise.AcquireNumberLabelWidth
            End If
        Next

        ' With several columns an extra 8 is subtracted on top of the 4. For example, a 300 column
        ' with a widest number label of 20 gives 276 in one column and 268 in several.
        If numberOfItemColumns > 1 Then
            MyWidth = columnWidth - maxNumberLabelWidth - 4 - 8
        Else
            MyWidth = columnWidth - maxNumberLabelWidth - 4
        End If

        For Each MyExercise In Me.Items
            MyExercise.ReCalculateDimensions(MyWidth)
        Next

        ' Expanded lines are created after every exercise has its new width.
        For Each MyExercise In Me.Items
            MyExercise.CreateExpandedLines()
        Next

        ' Only use aligned answer lines and answer line parts for the
        ' MoneyInWords.
        Me.SetAnswerLines()
    End Sub  ' Sub: AdjustQuestionsToFitColumnWidth

    ''' <summary>
    ''' Set the width of answer lines if needed.
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub SetAnswerLines()
        Dim answerLabelWidth As Integer
        Dim maxAnswerLabelWidth As Integer

        Dim numberLabelWidth As Integer
        Dim maxNumberLabelWidth As Integer

        Dim answerLineVisible As Boolean = Me.AnswerLine

        ' Find the maximum width used for answer lines to get same
        ' width for all answer lines, so that they end at the same
        ' horizontal position in a column.
        Dim Exercise As MoneyInWordsExercise

        For Each Exercise In Me.Items
            answerLabelWidth = Exercise.AcquireAnswerLabelWidth()
            If answerLabelWidth > maxAnswerLabelWidth Then
                maxAnswerLabelWidth = answerLabelWidth
            End If
        Next

        For Each Exercise In Me.Items
            numberLabelWidth = Exercise.AcquireNumberLabelWidth()
            If numberLabelWidth > maxNumberLabelWidth Then
                maxNumberLabelWidth = numberLabelWidth
            End If
        Next

        ' Every exercise gets the widest number label and answer width, so answer lines end at the
        ' same horizontal position.
        For Each Exercise In Me.Items
            Exercise.NumberLabelWidth = maxNumberLabelWidth
            Exercise.AnswerLineWidth = maxAnswerLabelWidth
            Exercise.SetAnswerLineVisibility(answerLineVisible)
        Next
    End Sub

    ''' <summary>
    ''' Shuffles items by shuffling the order in the array, for example.
    ''' </summary>
    Public Overrides Sub Shuffle()
        Dim ShuffledSet As New TCollection(Of MoneyInWordsValueSet)
        Dim ShuffledItems As New MathResourceStudio5.Items.ItemCollection
        ' ValueSets and Items are permuted with the same Numbers, so Items(i) still belongs to
        ' ValueSets(i). Items needs at least as many entries as ValueSets, which CreateExercises
        ' ensures.
        Dim Numbers As TCollection(Of Integer) = Utilities.GetScrambledIntegers(Me.ValueSets.Count)

        For i As Integer = 0 To Me.ValueSets.Count - 1
            ShuffledSet.Add(DirectCast(Me.ValueSets(Numbers(i)).Clone, MoneyInWordsValueSet))
            ShuffledItems.Add(DirectCast(Me.Items(Numbers(i)).Clone, Items.Exercise))
        Next

        Me.ValueSets.Clear()
        Me.Items.Clear()

        For Each ValueSet As MoneyInWordsValueSet In ShuffledSet
            Me.ValueSets.Add(DirectCast(ValueSet.Clone, MoneyInWordsValueSet))
        Next

        For Each item As Items.Exercise In ShuffledItems
            Me.Items.Add(DirectCast(item.Clone, Items.Exercise))
            ' Point the copy back at its reordered value set, so edits and updates reach ValueSets.
            DirectCast(Me.Items(Me.Items.Count - 1), MoneyInWordsExercise).ValueSet = Me.ValueSets(Me.Items.Count - 1)
        Next
    End Sub  ' Sub: Shuffle

#End Region

#Region " XmlUtilities Methods "
    Public Overrides Function WriteElement(ByVal writer As XmlTextWriter) As XmlTextWriter
        If writer Is Nothing Then
            Throw New ArgumentNullException("writer")
        End If

        ' ReadElement looks up ValueSets in this same namespace, so the two must match.
        writer.WriteStartElement(ElementName, "http://www.zallalor.com")

        ' Write properties of this class.
        writer = XmlUtilities.WriteProperties(writer, Me, "General")

        ' Call the base class WriteElement method.
        writer = MyBase.WriteElement(writer)

        ' Value sets are written after the class and base-class properties, inside this element.
        writer.WriteStartElement("ValueSets", "http://www.zallalor.com")
        For Each ValueSet As MoneyInWordsValueSet In Me.ValueSets
            writer = ValueSet.WriteXml(writer)
        Next
        writer.WriteEndElement()

        ' write end element (or element).
        writer.WriteEndElement()
        Return writer
    End Function

    Public Overrides Function WriteOptions(ByVal writer As XmlTextWriter) As XmlTextWriter
        If writer Is Nothing Then
            Throw New ArgumentNullException("writer")
        End If

        ' Write properties of this class.
        writer = XmlUtilities.WriteProperties(writer, Me, "General")

        ' Call the base class WriteOptions method.
        writer = MyBase.WriteOptions(writer)

        Return writer
    End Function

    Public Overrides Sub ReadElement(ByVal iterator As XPathNodeIterator)
        If Not iterator Is Nothing Then

            ' Read properties of this class.
            XmlUtilities.ReadProperties(iterator, Me, "General")

            ' Call the base class ReadElement method.
            MyBase.ReadElement(iterator)

            ' Read class data here.
            Dim ValueIterator As XPathNodeIterator = iterator.Current.SelectDescendants("ValueSets", "http://www.zallalor.com", True)
            ' Moves to the first ValueSets element found. Each of its child elements is one value
            ' set, whose own child elements go to ReadXml.
            ValueIterator.MoveNext()
            ValueIterator = ValueIterator.Current.SelectChildren(XPathNodeType.Element)
            Dim Elements As XPathNodeIterator

            If ValueIterator.Count > 0 Then
                Do While ValueIterator.MoveNext
                    Dim ValueSet As New MoneyInWordsValueSet
                    Elements = ValueIterator.Current.SelectChildren(XPathNodeType.Element)
                    ValueSet.ReadXml(Elements)
                    ' Value sets read here are appended, and ValueSets is not cleared in this
                    ' method.
                    Me.ValueSets.Add(ValueSet)
                Loop
            End If
        End If
    End Sub

    Public Overrides Sub ReadOptions(ByVal iterator As XPathNodeIterator)
        If Not iterator Is Nothing Then

            ' Read properties of this class.
            XmlUtilities.ReadProperties(iterator, Me, "General")

            ' Call the base class ReadOptions method.
            MyBase.ReadOptions(iterator)
        End If
    End Sub

    ''' <summary>
    ''' Edits an exercise item.
    ''' </summary>
    ''' <param name="item"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Overrides Function EditItem(ByVal item As Items.Item) As Boolean
        If Not item Is Nothing Then
            If item.ItemType = Enumerations.ItemTypeEnumeration.Exercise Then
                Dim exercise As MoneyInWordsExercise = TryCast(item, MoneyInWordsExercise)

                If Not exercise Is Nothing Then
                    If exercise.Edit() Then
                        ' A successful edit replaces the answer bank entry at this exercise's
                        ' index with its new formatted solution. A cancelled edit, or any other
                        ' kind of item, returns False.
                        Me.AnswerBank.ChangeAnswerBank(exercise.ExerciseIndex, exercise.AcquireFormattedSolution())
                        Return True
                    End If
                End If
            End If
        End If
        Return False
    End Function
#End Region

#Region " ICloneable "
    ''' <summary>
    ''' Creates a copy of the item.
    ''' </summary>
    ''' <returns></returns>
    Public Overrides Function Clone() As Object
        ' This MoneyInWords will copy the properties of the inherited 
        ' classes. The copy will do a deep-copy of properties of objects 
        ' of the MoneyInWords.
        Dim MoneyInWords1 As MoneyInWords = DirectCast(Me.MemberwiseClone(), MoneyInWords)

        ' MemberwiseClone would leave both objects sharing one _valueSets collection, so the copy
        ' gets its own cloned collection.
        MoneyInWords1._valueSets = DirectCast(Me.ValueSets.Clone(), TCollection(Of MoneyInWordsValueSet))

        MoneyInWords1 = DirectCast(Clone(MoneyInWords1), MoneyInWords)

        Return MoneyInWords1
    End Function
#End Region

End Class
End Namespace
