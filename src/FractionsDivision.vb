Imports System.Drawing
Imports System.Xml
Imports System.Xml.XPath

''' <summary>
''' Worksheet section for fraction division. It generates the operand pairs, turns them into solved
''' exercises, and saves or loads both settings and exercises as XML.
''' </summary>
Public Class FractionsDivision
    Inherits FractionOperations

#Region "Constructor"
    Public Sub New()
        ElementName = "FractionsDivision"
        Name = "Fractions Division"
        Instructions.Text = My.Resources.InstructionsDivision
        hasAnswerBank = True
        Orientation = Enumerations.OrientationEnumeration.Horizontal
    End Sub
#End Region

#Region "Properties"
    Private m_divisor As New FractionsDivisionDivisor 'Adds default value
    Public Property Divisor() As FractionsDivisionDivisor
        Get
            Return m_divisor
        End Get
        Set(ByVal value As FractionsDivisionDivisor)
            m_divisor = value
        End Set
    End Property

    Private m_dividend As New FractionsDivisionDividend 'Adds default value
    Public Property Dividend() As FractionsDivisionDividend
        Get
            Return m_dividend
        End Get
        Set(ByVal value As FractionsDivisionDividend)
            m_dividend = value
        End Set
    End Property
#End Region

#Region "Methods"
    ''' <summary>
    ''' Rows are added in a fixed order: general settings, then Divisor, then Dividend, then the
    ''' final rows, all under the enumerator from GetSecondaryProperties.
    ''' </summary>
    Public Overrides Sub GetProperties(ByVal propGrid As VisualHint.SmartPropertyGrid.PropertyGrid)
        'To be sure things don't fall apart.
        If propGrid Is Nothing Then
            Throw New ArgumentNullException("propGrid")
        End If
        Dim propEnum As VisualHint.SmartPropertyGrid.PropertyEnumerator = Nothing
        propEnum = GetSecondaryProperties(propGrid)
        Divisor.GetProperties(propGrid, propEnum, "Divisor")
        Dividend.GetProperties(propGrid, propEnum, "Dividend")
        GetFinalProperties(propGrid)
    End Sub

    Public Overrides Sub GenerateNewData()
        GenerateFractions()
    End Sub

    ''' <summary>
    ''' Rebuilds FractionGroups from scratch. Divisor settings shape Fractions(1) and Dividend
    ''' settings shape Fractions(0). CalculateSolution divides Fractions(0) by Fractions(1).
    ''' </summary>
    Private Sub GenerateFractions()
        'Create a pre-generated array of denominators.
        Dim intSharedDenominator As Integer
        Dim intSharedDenominator2 As Integer
        ' Both pools are fetched once per run, not once per exercise. Further down, a pool shorter
        ' than 200 entries means no denominators are set, and that operand gets denominator 0.
        Dim intSharedDenominatorArray() As Integer = MyMath.Utilities.GetRandomIntegerArray(Divisor.Denominators, 200)
        Dim intSharedDenominatorArray2() As Integer = MyMath.Utilities.GetRandomIntegerArray(Dividend.Denominators, 200)

        Dim oFraction1 As Fractions.Fraction
        Dim oFraction2 As Fractions.Fraction
        Dim oFractionGroup As Fractions.FractionGroup
        Dim fraction1Numerator As Integer
        Dim fraction2Numerator As Integer

        'Override fraction fragment properties to deal with whether whole numbers are allowed.
        'Fraction 1
        Dim NumberRangeLowA As Integer = Divisor.CardinalNumbers.RangeLow
        Dim NumberRangeHighA As Integer = Divisor.CardinalNumbers.RangeHigh
        'Fraction 2
        Dim NumberRangeLowB As Integer = Dividend.CardinalNumbers.RangeLow
        Dim NumberRangeHighB As Integer = Dividend.CardinalNumbers.RangeHigh
        'Don't allow minimum value to be greater than the maximum value. If so, just make them equal.
        NumberRangeLowA = MyMath.Utilities.CheckMinValue(NumberRangeLowA, NumberRangeHighA)
        NumberRangeLowB = MyMath.Utilities.CheckMinValue(NumberRangeLowB, NumberRangeHighB)

        'First re-initialize the fraction group for a new set of fractions
        FractionGroups.Clear()

        'Initialize
        DuplicateCount = 0

        Dim wholeA As Integer
        Dim wholeB As Integer
        Dim UseWholesA As Boolean
        Dim UseWholesB As Boolean

        'Add exercises based on the number of exercises requested
        For i As Integer = 0 To NumberOfExercises - 1
            oFractionGroup = New Fractions.FractionGroup
            'Try for no duplicates 1000 times
            For Attempts As Integer = 0 To 1000
                'Re-initialize the collection of objects for new values
                oFractionGroup.Fractions.Clear()
                If Divisor.CardinalNumbers.UseCardinalNumbers Then
                    ' The +1 lets RangeHigh itself be drawn, e.g. a range of 1 to 5 can yield 5.
                    wholeA = MyRandom.Next(NumberRangeLowA, NumberRangeHighA + 1)
                    UseWholesA = True
                Else
                    wholeA = 0
                    UseWholesA = False
                End If
                If Dividend.CardinalNumbers.UseCardinalNumbers Then
                    wholeB = MyRandom.Next(NumberRangeLowB, NumberRangeHighB + 1)
                    UseWholesB = True
                Else
                    wholeB = 0
                    UseWholesB = False
                End If

                'Check for no existing denominator set.
                If intSharedDenominatorArray.Length < 200 Then
                    ' A zero denominator also forces a zero numerator below, so that operand
                    ' carries only its whole number.
                    intSharedDenominator = 0
                Else
                    'Get next denominator.
                    intSharedDenominator = intSharedDenominatorArray( _
                        MyMath.Utilities.GetRandomCounter200)
                End If

                'Assign the shared denominator in both fractions to value in array.
                If CommonDenominators And intSharedDenominator <> 0 Then
                    ' With common denominators on, both operands share the first pick, e.g. 3/8
                    ' and 5/8. Without a first pick, the second pool is used instead.
                    intSharedDenominator2 = intSharedDenominator
                Else
                    'Check for no existing denominator set.
                    If intSharedDenominatorArray2.Length < 200 Then
                        intSharedDenominator2 = 0
                    Else
                        'Get next denominator.
                        intSharedDenominator2 = intSharedDenominatorArray2( _
                                        MyMath.Utilities.GetRandomCounter200)
                    End If
                End If

                'Pick the numerators below the denominators.
                If intSharedDenominator <> 0 Then
                    ' The numerator stays below the denominator, so the fraction part is proper
                    ' before any improper conversion, e.g. denominator 8 gives 1 to 7.
                    fraction1Numerator = MyRandom.Next(1, intSharedDenominator)
                Else
                    fraction1Numerator = 0
                End If
                If intSharedDenominator2 <> 0 Then
                    fraction2Numerator = MyRandom.Next(1, intSharedDenominator2)
                Else
                    fraction2Numerator = 0
                End If

                'Add the two fractions to the colleciton.
                oFraction1 = New Fractions.Fraction(fraction1Numerator, intSharedDenominator, wholeA)
                ' Lowest terms is applied before the improper conversion, so the improper form is
                ' built from the reduced fraction.
                If Divisor.LowestTerms Then
                    oFraction1.NormalizeNumerator()
                End If
                oFraction2 = New Fractions.Fraction(fraction2Numerator, intSharedDenominator2, wholeB)
                If Dividend.LowestTerms Then
                    oFraction2.NormalizeNumerator()
                End If
                ' Whole numbers are only reshaped when they are in use. Otherwise the whole number
                ' is 0 and the fraction stays as generated.
                If Divisor.CardinalNumbers.UseCardinalNumbers Then
                    If Divisor.CardinalNumbers.DisplayAs = Enumerations.FractionStyleEnumerationExpanded.ImproperFraction Then
                        'Determines whether to display the Fraction as an improper fraction (numerator is bigger than denominator).
                        oFraction1.ToImproperFraction()
                        oFraction1.AllowCardinalNumberZero = False
                    ElseIf Divisor.CardinalNumbers.DisplayAs = Enumerations.FractionStyleEnumerationExpanded.StandAlone Then
                        oFraction1.ToStandAloneWholeNumber()
                    End If
                End If
                If Dividend.CardinalNumbers.UseCardinalNumbers Then
                    If Dividend.CardinalNumbers.DisplayAs = Enumerations.FractionStyleEnumerationExpanded.ImproperFraction Then
                        'Determines whether to display the Fraction as an improper fraction (numerator is bigger than denominator).
                        oFraction2.ToImproperFraction()
                        oFraction2.AllowCardinalNumberZero = False
                    ElseIf Dividend.CardinalNumbers.DisplayAs = Enumerations.FractionStyleEnumerationExpanded.StandAlone Then
                        oFraction2.ToStandAloneWholeNumber()
                    End If
                End If
                'Add them to the collection of fractions: the dividend first, then the divisor.
                oFractionGroup.Fractions.Add(oFraction2)
                ' Order matters: position 0 is divided by position 1, and duplicates are compared
                ' position by position.
                oFractionGroup.Fractions.Add(oFraction1)

                'Now check for duplicates already existing.
                If Not CheckForDuplicates(i, oFractionGroup) Then
                    'No duplicates, exit.
                    Exit For
                End If
                'For trouble-shooting only. Tells how many times duplicates have occurred. 
                'Only need to check on last generation.
                If Attempts = 1000 Then
                    ' Reached only when the final try still duplicated, so each count is one
                    ' exercise kept as a duplicate.
                    DuplicateCount += 1
                End If
            Next
            'Now add it to the collection of fraction value groups.
            FractionGroups.Add(oFractionGroup)
        Next

        'Let developer know if there are duplicates.
        If DuplicateCount > 0 Then
            ' Only ever set here, never cleared in this method.
            ShowDuplicates = True
        End If
    End Sub

    ''' <summary>
    ''' Compares against earlier groups of the current run only. The order of the pair matters, so
    ''' a÷b and b÷a are not duplicates. Needs groupIndex to be no larger than FractionGroups.Count.
    ''' </summary>
    Private Function CheckForDuplicates(ByVal groupIndex As Integer, ByVal currentGroup As Fractions.FractionGroup) As Boolean
        'Loop through the array, comparing the current group to the others.
        For i As Integer = 0 To groupIndex - 1
            'If found in previous groups, then return with value.
            If FractionGroups(i).Fractions(0) = currentGroup.Fractions(0) And FractionGroups(i).Fractions(1) = currentGroup.Fractions(1) Then
                Return True
            End If
        Next
        'Wasn't found.
        Return False
    End Function

    ''' <summary>
    ''' Rebuilds Items from FractionGroups, so it must run after generating or reading groups.
    ''' </summary>
    Public Overrides Sub CreateExercises()

        'First clear the collection
        Items.Clear()

        Dim exercise As FractionsDivisionExercise
        'Loop through the number of exercises needed
        For i As Integer = 0 To FractionGroups.Count - 1
            exercise = New FractionsDivisionExercise(FractionGroups(i))
            'Set extra parameters
            exercise.AnswerAsMixedNumber = AnswersAsMixedNumber
            exercise.AnswerInLowestTerms = AnswersInLowestTerms
            'Now go solve this exerise.
            exercise.CalculateSolution()
            'Add resulting exercise as an Item to the collection in FractionOperations
            exercise.ExerciseIndex = i
            Items.Add(exercise)
        Next i
    End Sub

    ''' <summary>
    ''' Write order is general settings, Divisor, Dividend, base, then Exercises. ReadElement reads
    ''' in that same order and looks up Exercises in this same namespace.
    ''' </summary>
    Public Overrides Function WriteElement(ByVal writer As System.Xml.XmlTextWriter) As System.Xml.XmlTextWriter
        'To be sure things don't fall apart.
        If writer Is Nothing Then
            Throw New ArgumentNullException("writer")
        End If
        'Write out the parent element that contains the third-party samespace.
        writer.WriteStartElement(ElementName, "http://www.zallalor.com")
        'Add any properties to this workbook here.
        writer = XmlUtilities.WriteProperties(writer, Me, "General")
        writer = Me.Divisor.WriteProperties(writer)
        writer = Me.Dividend.WriteProperties(writer)
        'Now let the base class write its components.
        writer = MyBase.WriteElement(writer)
        'Output specific exercise values
        Dim exercise As FractionsDivisionExercise
        'Write out all of the exercises in this subset
        writer.WriteStartElement("Exercises", "http://www.zallalor.com") 'Id of parent node
        For Each itm As Items.Item In Items
            ' Every item must be a FractionsDivisionExercise, or CType throws
            ' InvalidCastException.
            exercise = CType(itm, FractionsDivisionExercise)
            'Write out the values for each exercise.
            writer = exercise.WriteXml(writer)
        Next
        writer.WriteEndElement()
        'End of the original entry element
        writer.WriteEndElement()
        Return writer
    End Function

    ''' <summary>
    ''' Same settings as WriteElement but without exercises. The order must match ReadOptions.
    ''' </summary>
    Public Overrides Function WriteOptions(ByVal writer As System.Xml.XmlTextWriter) As System.Xml.XmlTextWriter
        'To be sure things don't fall apart.
        If writer Is Nothing Then
            Throw New ArgumentNullException("writer")
        End If
        'Options only.
        'Add any properties to this workbook here.
        writer = XmlUtilities.WriteProperties(writer, Me, "General")
        writer = Me.Divisor.WriteProperties(writer)
        writer = Me.Dividend.WriteProperties(writer)
        'Now let the parent write its components.
        writer = MyBase.WriteOptions(writer)
        Return writer
    End Function

    ''' <summary>
    ''' A Nothing iterator reads nothing. FractionGroups is not cleared here, so read groups are
    ''' appended.
    ''' </summary>
    Public Overrides Sub ReadElement(ByVal iterator As System.Xml.XPath.XPathNodeIterator)
        'Only read if there is data to read.
        If Not iterator Is Nothing Then
            'Read the values that are easy to read off of the element.
            'Change iterator to display options.
            XmlUtilities.ReadProperties(iterator, Me, "General")
            Me.Divisor.ReadProperties(iterator)
            Me.Dividend.ReadProperties(iterator)
            'Now let the parent read its values such as Font, Orientation, etc.
            MyBase.ReadElement(iterator)
            Dim denominator As Integer
            Dim fraction As Fractions.Fraction
            Dim fractionGroup As Fractions.FractionGroup
            'Loop through the children to create new Exercises
            Dim elementIterator As XPathNodeIterator = iterator.Current.SelectDescendants("Exercises", "http://www.zallalor.com", True)
            elementIterator.MoveNext()
            ' Each child element of Exercises becomes one fraction group, with its own child
            ' elements as the fractions.
            elementIterator = elementIterator.Current.SelectChildren(XPathNodeType.Element)
            If elementIterator.Count > 0 Then
                While elementIterator.MoveNext
                    fractionGroup = New Fractions.FractionGroup
                    Dim elementIterator2 As XPathNodeIterator = elementIterator.Current.SelectChildren(XPathNodeType.Element)
                    'Loop through the three attribute values for each fraction: whole number, numerator and denominator.
                    Dim intValue As Integer
                    While elementIterator2.MoveNext
                        ' Attributes are read by position: whole number first, then numerator,
                        ' then denominator. The writer must keep that attribute order.
                        elementIterator2.Current.MoveToFirstAttribute()
                        intValue = MyMath.Utilities.IntegerStringToInvariantInteger(elementIterator2.Current.Value)
                        elementIterator2.Current.MoveToNextAttribute()
                        Dim numerator As Integer = MyMath.Utilities.IntegerStringToInvariantInteger(elementIterator2.Current.Value)
                        elementIterator2.Current.MoveToNextAttribute()
                        denominator = MyMath.Utilities.IntegerStringToInvariantInteger(elementIterator2.Current.Value)
                        ' The constructor order is numerator, denominator, whole, unlike the order
                        ' the attributes are read in.
                        fraction = New Fractions.Fraction(numerator, denominator, intValue)
                        fractionGroup.Fractions.Add(fraction)
                        ' Moves Current back from the attribute to its element before the next
                        ' MoveNext.
                        elementIterator2.Current.MoveToParent()
                    End While
                    'Now add it to the collection of fraction value groups.
                    FractionGroups.Add(fractionGroup)
                End While
            End If
        End If
    End Sub

    ''' <summary>
    ''' Mirror of WriteOptions: general settings, Divisor, Dividend, then base.
    ''' </summary>
    Public Overrides Sub ReadOptions(ByVal iterator As System.Xml.XPath.XPathNodeIterator)
        'Only read if there is data to read.
        If Not iterator Is Nothing Then
            'Read the values that are easy to read off of the element.
            'Change iterator to display options.
            XmlUtilities.ReadProperties(iterator, Me, "General")
            Me.Divisor.ReadProperties(iterator)
            Me.Dividend.ReadProperties(iterator)
            'Now let the parent read its values such as Font, Orientation, etc.
            MyBase.ReadOptions(iterator)
        End If
    End Sub

    ''' <summary>
    ''' Returns True only for a non-null exercise item whose dialog was accepted. In that case the
    ''' answer bank entry at ExerciseIndex gets the new solution text.
    ''' </summary>
    Public Overrides Function EditItem(ByVal item As Items.Item) As Boolean
        If Not item Is Nothing Then
            If item.ItemType = Enumerations.ItemTypeEnumeration.Exercise Then
                Dim exercise As FractionsDivisionExercise = TryCast(item, FractionsDivisionExercise)
                If Not exercise Is Nothing Then
                    If exercise.Edit Then
                        AnswerBank.ChangeAnswerBank(exercise.ExerciseIndex, exercise.Solution.ToString())
                        Return True
                    End If
                End If
            End If
        End If
        Return False
    End Function

    Public Overrides Function Clone() As Object
        Dim source As FractionsDivision
        'Get a copy of the exercise.
        source = CType(MemberwiseClone(), FractionsDivision)
        source.Divisor = CType(Me.Divisor.Clone(), FractionsDivisionDivisor)
        source.Dividend = CType(Me.Dividend.Clone(), FractionsDivisionDividend)
        'Let parent add it's own properties to class.
        source = CType(Clone(source), FractionsDivision)
        Return source
    End Function
#End Region

End Class
