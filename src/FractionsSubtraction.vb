' Builds, saves and reloads a set of fraction subtraction exercises. Each exercise is a group of
' two fractions: the minuend first, then the subtrahend. GenerateNewData fills FractionGroups with
' random pairs drawn from the minuend and subtrahend settings, retrying until the subtrahend is
' smaller and the pair is not a repeat. CreateExercises then turns each group into an exercise
' with its solution, so FractionGroups must be filled first, either by generation or by
' ReadElement. Saving and loading handle the general, minuend, subtrahend and inherited settings
' in one fixed order, and EditItem copies an edited exercise's solution into the answer bank.
Imports System.Xml

Public Class FractionsSubtraction
    Inherits FractionOperations
    ''' <summary>
    ''' Minuend settings read during generation (denominator list, cardinal range and display style,
    ''' lowest terms); Clone gives each copy its own instance.
    ''' </summary>
    Private _minuend As New FractionsSubtractionMinuend
    Public Property Minuend() As FractionsSubtractionMinuend
        Get
            Return _minuend
        End Get

        Set(ByVal value As FractionsSubtractionMinuend)
            _minuend = value
        End Set
    End Property

    ''' <summary>
    ''' Subtrahend settings, read the same way as the minuend's during generation and cloned
    ''' separately in Clone.
    ''' </summary>
    Private _subtrahend As New FractionsSubtractionSubtrahend
    Public Property Subtrahend() As FractionsSubtractionSubtrahend
        Get
            Return _subtrahend
        End Get

        Set(ByVal value As FractionsSubtractionSubtrahend)
            _subtrahend = value
        End Set
    End Property
    ''' <summary>
    ''' Fills the grid in order: an orientation radio-button list goes under the secondary
    ''' properties, the minuend and subtrahend then add their entries under that same parent, and
    ''' the inherited final properties come last.
    ''' </summary>
    Public Overrides Sub GetProperties(ByVal propGrid As VisualHint.SmartPropertyGrid.PropertyGrid)
        If propGrid Is Nothing Then Throw New ArgumentNullException("propGrid")

        Dim propEnum, orientationPropEnum As VisualHint.SmartPropertyGrid.PropertyEnumerator
        propEnum = Me.GetSecondaryProperties(propGrid)
        orientationPropEnum = propGrid.AppendProperty(propEnum, 3, "Exercise Orientation", Me, "Orientation", "")
        With orientationPropEnum.Property
            .Feel = propGrid.GetRegisteredFeel("radiobutton")
            .Value.Look = New VisualHint.SmartPropertyGrid.PropertyRadioButtonLook
            ' Each radio button needs its own row, so two orientation choices give a double-height
            ' row.
            .HeightMultiplier = .Value.GetDisplayedValues().Length
            .Tag = Enumerations.PropertyTagEnumeration.ExerciseSetGenerate
            .Comment = "Sets the exercise orientation."
        End With

        Minuend.GetProperties(propGrid, propEnum, "Minuend")
        Subtrahend.GetProperties(propGrid, propEnum, "Subtrahend")
        Me.GetFinalProperties(propGrid)
    End Sub

    Public Sub New()
        ' ElementName becomes the XML start element written by WriteElement.
        Me.ElementName = "FractionsSubtraction"
        Me.Name = "Fractions Subtraction"
        Me.Instructions.Text = My.Resources.InstructionsSubtraction
        Me.HasAnswerBank = True
    End Sub

    ''' <summary>
    ''' Only FractionGroups changes here; Items is rebuilt from it by CreateExercises.
    ''' </summary>
    Public Overrides Sub GenerateNewData()
        GenerateFractions()
    End Sub
    ''' <summary>
    ''' For each exercise, makes up to 1001 attempts at a pair that repeats no earlier group. Within
    ''' an attempt, cardinal numbers are picked first, then up to 201 denominator and numerator
    ''' draws are made until the subtrahend is below the minuend.
    ''' </summary>
    Private Sub GenerateFractions()
        'fill the denominators array with random numbers between 0-199;
        'this array will be used to populate each fraction denominator
        'for a given exercise.
        Dim minuendDenominatorArray() As Integer = _
            MyMath.Utilities.GetRandomIntegerArray(Minuend.Denominators, 200)
        Dim subtrahendDenominatorArray() As Integer = _
            MyMath.Utilities.GetRandomIntegerArray(Subtrahend.Denominators, 200)
        Dim minuendDenominator, subtrahendDenominator As Integer

        'create two fraction objects that will hold the generated values
        Dim minuendFraction As Fractions.Fraction = Nothing
        Dim subtrahendFraction As Fractions.Fraction = Nothing

        Dim mCardinal, sCardinal As Integer

        Dim minuendNumerator As Integer
        Dim subtrahendNumerator As Integer
        ' The ranges are copied to locals so CheckMinValue can adjust the low bounds without
        ' changing the settings.
        Dim cardLow As Integer = Minuend.CardinalNumbers.RangeLow
        Dim cardHigh As Integer = Minuend.CardinalNumbers.RangeHigh
        Dim scardLow As Integer = Subtrahend.CardinalNumbers.RangeLow
        Dim scardHigh As Integer = Subtrahend.CardinalNumbers.RangeHigh
        Dim fg As Fractions.FractionGroup

        'check the minimum value numerator>denominator
        cardLow = MyMath.Utilities.CheckMinValue(cardLow, cardHigh)
        scardLow = MyMath.Utilities.CheckMinValue(scardLow, scardHigh)

        FractionGroups.Clear() 'remove any previous data
        DuplicateCount = 0 'the number of times two exercises contain the same values
        'create the exercises (one for each row (width) of the numerator exercise set
        For index1 As Integer = 0 To NumberOfExercises - 1 'number of rows (width)
            fg = New Fractions.FractionGroup
            ' The loop exits as soon as the group is not a duplicate; otherwise the last attempt
            ' is kept.
            For index2 As Integer = 0 To 1000
                ' Cleared on each attempt so a rejected duplicate pair does not stay in the group.
                fg.Fractions.Clear()
                'get the first random cardinal number
                If (Subtrahend.CardinalNumbers.UseCardinalNumbers = True) AndAlso _
                    Minuend.CardinalNumbers.UseCardinalNumbers = True Then
                    ' The subtrahend gets a cardinal only when both sides use cardinal numbers;
                    ' otherwise it is zero.
                    sCardinal = MyRandom.Next(scardLow, scardHigh + 1)
                Else
                    sCardinal = 0
                End If
                'get the second cardinal number; make sure the
                'numbers are are not both zero.
                If Minuend.CardinalNumbers.UseCardinalNumbers Then
                    ' StandAlone needs a minuend cardinal strictly above the subtrahend's. With
                    ' sCardinal 3 and range 1 to 5 the draw is from 4 to 5; if the high bound is
                    ' 3, mCardinal is set to 4 even though that lies outside the range.
                    If Minuend.CardinalNumbers.DisplayAs = Enumerations.FractionStyleEnumerationExpanded.StandAlone Then
                        For index As Integer = 0 To 10
                            If cardLow < sCardinal + 1 Then
                                If cardHigh < sCardinal + 1 Then mCardinal = sCardinal + 1 Else mCardinal = MyRandom.Next(sCardinal + 1, cardHigh + 1)
                            Else
                                mCardinal = MyRandom.Next(cardLow, cardHigh + 1)
                            End If
                            If mCardinal > sCardinal Then Exit For
                        Next index
                    Else
                        ' Other styles allow an equal cardinal. With sCardinal 3 and range 1 to 5
                        ' the draw is from 3 to 5, and a high bound below 3 sets it to 3.
                        For index As Integer = 0 To 10
                            If cardLow < sCardinal Then
                                If cardHigh < sCardinal Then mCardinal = sCardinal Else mCardinal = MyRandom.Next(sCardinal, cardHigh + 1)
                            Else
                                mCardinal = MyRandom.Next(cardLow, cardHigh + 1)
                            End If
                            If mCardinal >= sCardinal Then Exit For
                        Next index
                    End If
                Else
                    ' Without minuend cardinals both whole parts are zero, because the
                    ' subtrahend's was also set to zero above.
                    mCardinal = 0
                End If

                ' Up to 201 draws are made; if none puts the subtrahend below the minuend, the
                ' last pair is kept.
                For index As Integer = 0 To 200
                    'get a denominator from the predefined lists
                    minuendDenominator = minuendDenominatorArray(MyMath.Utilities.GetRandomCounter200)
                    'if using common denominator and the
                    'denominator is not zero, use the numbers
                    'previously randomly generated
                    'else get a second denominator
                    If CommonDenominators = True And minuendDenominator <> Nothing Then
                        ' Reached only with common denominators and a non-zero minuend
                        ' denominator, since an Integer compared with Nothing is compared with
                        ' zero. A zero from the list makes the subtrahend draw its own
                        ' denominator.
                        subtrahendDenominator = minuendDenominator
                    Else
                        subtrahendDenominator = subtrahendDenominatorArray(MyMath.Utilities.GetRandomCounter200)
                    End If
                    ' if the cardinal numbers are NOT equal, it is OK to have one or both
                    'numerators equal 0;
                    'if the cardinal numbers are equal, make sure that
                    'the numerators aren't both zero.
                    If mCardinal = sCardinal Then
                        'equal cardinal numbers
                        'make sure that the numerators are not both zero.
                        If CommonDenominators Then
                            ' Equal whole parts with a shared denominator need the larger
                            ' numerator on the minuend. For denominator 6 the subtrahend numerator
                            ' is 1 to 4 and the minuend's runs from one above it up to 5.
                            ' Denominator 2 gives 1/2 on both sides, which fails the smaller-than
                            ' check and forces another draw.
                            If minuendDenominator = 2 Then
                                minuendNumerator = 1
                                subtrahendNumerator = 1
                            Else
                                subtrahendNumerator = MyRandom.Next(1, subtrahendDenominator - 1)
                                minuendNumerator = MyRandom.Next(subtrahendNumerator + 1, minuendDenominator)
                            End If
                        Else
                            ' Each numerator is drawn from 1 up to one less than its own
                            ' denominator; the comparison below decides whether the pair is kept.
                            minuendNumerator = MyRandom.Next(1, minuendDenominator)
                            subtrahendNumerator = MyRandom.Next(1, subtrahendDenominator)
                        End If
                    Else
                        'unequal cardinal numbers
                        'numerators OK to equal zero
                        If CommonDenominators Then
                            ' Here the minuend's whole part is the larger one, so the numerator
                            ' order is reversed. For denominator 6 the minuend numerator is 1 to 4
                            ' and the subtrahend's runs from one above it up to 5, e.g. 4 1/6
                            ' minus 2 5/6, where the fractional part of the minuend is the
                            ' smaller.
                            If minuendDenominator = 2 Then
                                minuendNumerator = 1
                                subtrahendNumerator = 1
                            Else
                                minuendNumerator = MyRandom.Next(1, minuendDenominator - 1)
                                subtrahendNumerator = MyRandom.Next(minuendNumerator + 1, subtrahendDenominator)
                            End If
                        Else
                            minuendNumerator = MyRandom.Next(1, minuendDenominator)
                            subtrahendNumerator = MyRandom.Next(1, subtrahendDenominator)
                        End If
                    End If
                    minuendFraction = New Fractions.Fraction(minuendNumerator, minuendDenominator, mCardinal)

                    ' Normalizing happens before the comparison, so the check uses the values that
                    ' will be stored.
                    If Minuend.LowestTerms = True Then minuendFraction.NormalizeNumerator()
                    subtrahendFraction = New Fractions.Fraction(subtrahendNumerator, subtrahendDenominator, sCardinal)
                    If Subtrahend.LowestTerms = True Then subtrahendFraction.NormalizeNumerator()
                    'make sure the subtrahend is less than the minuend
                    If subtrahendFraction < minuendFraction Then
                        Exit For
                    End If
                    'counter to stop potential infinite loop
                Next index
                'format the cardinal number for cardinals.
                If Minuend.CardinalNumbers.UseCardinalNumbers Then
                    ' Display style is applied only after the comparison, so the check always
                    ' works on the mixed form built above.
                    If Minuend.CardinalNumbers.DisplayAs = Enumerations.FractionStyleEnumerationExpanded.ImproperFraction Then
                        minuendFraction.ToImproperFraction()
                        minuendFraction.AllowCardinalNumberZero = False
                    ElseIf Minuend.CardinalNumbers.DisplayAs = Enumerations.FractionStyleEnumerationExpanded.StandAlone Then
                        minuendFraction.ToStandAloneWholeNumber()
                    End If
                End If
                ' The subtrahend follows its own display setting, so the two fractions can be
                ' shown in different styles.
                If Subtrahend.CardinalNumbers.UseCardinalNumbers Then
                    If Subtrahend.CardinalNumbers.DisplayAs = Enumerations.FractionStyleEnumerationExpanded.ImproperFraction Then
                        subtrahendFraction.ToImproperFraction()
                        subtrahendFraction.AllowCardinalNumberZero = False
                    ElseIf Subtrahend.CardinalNumbers.DisplayAs = Enumerations.FractionStyleEnumerationExpanded.StandAlone Then
                        subtrahendFraction.ToStandAloneWholeNumber()
                    End If
                End If
                fg.Fractions.Add(minuendFraction)
                fg.Fractions.Add(subtrahendFraction)
                ' A non-duplicate ends the attempts. A duplicate on the last attempt is counted
                ' and still added below, so every exercise slot gets a group.
                If CheckForDuplicates(index1, fg) = False Then
                    Exit For
                Else
                    If index2 = 1000 Then
                        DuplicateCount += 1
                    End If
                End If
            Next index2
            FractionGroups.Add(fg)

        Next index1
        ' ShowDuplicates is set when at least one exercise kept a repeated pair; it is not set
        ' back to False here when there are none.
        If DuplicateCount > 0 Then ShowDuplicates = True


    End Sub
    ''' <summary>
    ''' Returns True when an earlier group has the same minuend and the same subtrahend, using the
    ''' fraction equality operator. During generation, the groups before groupIndex are all the
    ''' groups added so far. Position matters: the same two fractions in swapped order do not count
    ''' as a duplicate.
    ''' </summary>
    Private Function CheckForDuplicates(ByVal groupIndex As Integer, _
                                        ByVal currentGroup As Fractions.FractionGroup) As Boolean

        For index As Integer = 0 To groupIndex - 1
            If FractionGroups(index).Fractions(0) = currentGroup.Fractions(0) And _
            FractionGroups(index).Fractions(1) = currentGroup.Fractions(1) Then
                Return True
            End If

        Next index
        Return False
    End Function

    ''' <summary>
    ''' Rebuilds Items from FractionGroups, one exercise per group in the same order; an empty group
    ''' list leaves no items.
    ''' </summary>
    Public Overrides Sub CreateExercises()
        Me.Items.Clear()
        Dim exercise As FractionsSubtractionExercise
        For counter As Integer = 0 To FractionGroups.Count - 1
            exercise = New FractionsSubtractionExercise(FractionGroups(counter))
            exercise.AnswerAsMixedNumber = AnswersAsMixedNumber
            exercise.AnswerInLowestTerms = AnswersInLowestTerms
            exercise.CalculateSolution()
            ' ExerciseIndex matches the group position and is the answer bank slot that EditItem
            ' later updates.
            exercise.ExerciseIndex = counter
            Me.Items.Add(exercise)
        Next counter
    End Sub

    ''' <summary>
    ''' Writes settings in the order general, minuend, subtrahend, inherited, then an Exercises
    ''' element holding each item; ReadElement reads them back in the same order.
    ''' </summary>
    Public Overrides Function WriteElement(ByVal writer As System.Xml.XmlTextWriter) As System.Xml.XmlTextWriter
        If writer Is Nothing Then Throw New ArgumentNullException("writer")

        writer.WriteStartElement(ElementName, "http://www.zallalor.com")

        writer = XmlUtilities.WriteProperties(writer, Me, "General")
        writer = Minuend.WriteProperties(writer)
        writer = Subtrahend.WriteProperties(writer)

        writer = MyBase.WriteElement(writer) 'inherited

        writer.WriteStartElement("Exercises", "http://www.zallalor.com")
        Dim exercise As FractionsSubtractionExercise
        For Each exercise In Me.Items
            writer = exercise.WriteXml(writer)
        Next
        writer.WriteEndElement()

        writer.WriteEndElement() 'Fractions Subtraction
        Return writer
    End Function
    ''' <summary>
    ''' Writes the same settings as WriteElement but no exercises. If an InvalidOperationException
    ''' is thrown, the writer is returned as it stands, possibly with only part of the settings
    ''' written. A null writer still throws, since ArgumentNullException is not caught.
    ''' </summary>
    Public Overrides Function WriteOptions(ByVal writer As System.Xml.XmlTextWriter) As System.Xml.XmlTextWriter
        Try
            If writer Is Nothing Then Throw New ArgumentNullException("writer")
            writer = XmlUtilities.WriteProperties(writer, Me, "General")
            writer = Minuend.WriteProperties(writer)
            writer = Subtrahend.WriteProperties(writer)

            writer = MyBase.WriteOptions(writer) 'inherited
            Return writer
        Catch ex As InvalidOperationException
            Return writer
        End Try


    End Function
    ''' <summary>
    ''' A null iterator is ignored. Loaded groups are appended to FractionGroups, which is not
    ''' cleared here.
    ''' </summary>
    Public Overrides Sub ReadElement(ByVal iterator As System.Xml.XPath.XPathNodeIterator)

        If iterator Is Nothing = False Then
            XmlUtilities.ReadProperties(iterator, Me, "General")
            Minuend.ReadProperties(iterator)
            Subtrahend.ReadProperties(iterator)
            MyBase.ReadElement(iterator)

            Dim exercisesIterator, groupIterator As XPath.XPathNodeIterator
            Dim fractionIterator As XPath.XPathNodeIterator
            ' Only the first Exercises descendant is used; each of its child elements is one
            ' group, and each of their child elements is one fraction.
            exercisesIterator = iterator.Current.SelectDescendants("Exercises", "http://www.zallalor.com", True)
            exercisesIterator.MoveNext()
            groupIterator = exercisesIterator.Current.SelectChildren(XPath.XPathNodeType.Element)
            If groupIterator.Count > 0 Then
                Dim value, den, num As Integer
                Dim fg As Fractions.FractionGroup
                Dim fraction As Fractions.Fraction
                While groupIterator.MoveNext
                    fg = New Fractions.FractionGroup
                    fractionIterator = groupIterator.Current.SelectChildren(XPath.XPathNodeType.Element)
                    While fractionIterator.MoveNext()
                        ' Attributes are read by position, not name: cardinal number first, then
                        ' numerator, then denominator, so each fraction element must carry them in
                        ' that order.
                        fractionIterator.Current.MoveToFirstAttribute()
                        value = MyMath.Utilities.IntegerStringToInvariantInteger(fractionIterator.Current.Value)
                        fractionIterator.Current.MoveToNextAttribute()
                        num = MyMath.Utilities.IntegerStringToInvariantInteger(fractionIterator.Current.Value)
                        fractionIterator.Current.MoveToNextAttribute()
                        den = MyMath.Utilities.IntegerStringToInvariantInteger(fractionIterator.Current.Value)
                        fraction = New Fractions.Fraction(num, den, value)
                        fg.Fractions.Add(fraction)
                        ' Moves back from the attributes to the fraction element before the
                        ' iterator advances to the next fraction.
                        fractionIterator.Current.MoveToParent()
                    End While
                    FractionGroups.Add(fg)
                End While
            End If
        End If
    End Sub

    ''' <summary>
    ''' Loads settings only, in the order WriteOptions writes them; FractionGroups and Items are
    ''' left unchanged.
    ''' </summary>
    Public Overrides Sub ReadOptions(ByVal iterator As System.Xml.XPath.XPathNodeIterator)

        If iterator Is Nothing = False Then
            XmlUtilities.ReadProperties(iterator, Me, "General")
            Minuend.ReadProperties(iterator)
            Subtrahend.ReadProperties(iterator)
            MyBase.ReadOptions(iterator)
        End If
    End Sub

    ''' <summary>
    ''' Handles only exercise items of this class. After a confirmed edit, the answer bank entry at
    ''' the exercise's index is replaced with the solution text, and True tells the caller that
    ''' something changed.
    ''' </summary>
    Public Overrides Function EditItem(ByVal item As ZallaLor.MathResourceStudio5.Items.Item) As Boolean

        If item Is Nothing = False AndAlso item.ItemType = Enumerations.ItemTypeEnumeration.Exercise Then
            Dim exercise As FractionsSubtractionExercise = TryCast(item, FractionsSubtractionExercise)
            If exercise Is Nothing = False AndAlso exercise.Edit = True Then
                AnswerBank.ChangeAnswerBank(exercise.ExerciseIndex, _
                                            exercise.Solution.ToString)
                Return True
            End If
        End If
        Return False
    End Function

    ''' <summary>
    ''' MemberwiseClone copies fields shallowly, so the minuend and subtrahend settings are replaced
    ''' with their own clones before the base Clone overload completes the copy; without this,
    ''' changing one copy's settings would change the other's.
    ''' </summary>
    Public Overrides Function Clone() As Object
        Dim newSubtraction As FractionsSubtraction = CType(Me.MemberwiseClone(), FractionsSubtraction)
        newSubtraction.Minuend = CType(Me.Minuend.Clone(), FractionsSubtractionMinuend)
        newSubtraction.Subtrahend = CType(Me.Subtrahend.Clone(), FractionsSubtractionSubtrahend)
        newSubtraction = CType(Me.Clone(newSubtraction), FractionsSubtraction)
        Return newSubtraction
    End Function
End Class
