' Builds and persists a set of fraction multiplication exercises, each made from two randomly
' generated factors. GenerateNewData fills FractionGroups with one two-fraction group per
' exercise, using each factor's denominator list, cardinal-number range, display style and
' lowest-terms flag. It retries when a pair repeats an earlier exercise and counts the exercises
' that stay duplicates. CreateExercises then turns each group into a
' FractionsMultiplicationExercise with its solution computed, so it depends on FractionGroups
' already being filled by generation or by ReadElement. WriteElement and ReadElement store the
' settings, the base data and the generated fractions, while WriteOptions and ReadOptions store
' only the settings.
Imports ZallaLor.MathResourceStudio5.Enumerations
Imports VisualHint.SmartPropertyGrid


Public Class FractionsMultiplication
    Inherits FractionOperations

    ''' <summary>
    ''' Both factor settings objects exist from construction, because GetProperties,
    ''' GenerateFractions and the XML methods use them without checking for Nothing.
    ''' </summary>
    Dim _factor1 As New FractionsMultiplicationFactor1
    Dim _factor2 As New FractionsMultiplicationFactor2

    Public Property Factor1() As FractionsMultiplicationFactor1
        Get
            Return _factor1
        End Get
        Set(ByVal Value As FractionsMultiplicationFactor1)
            _factor1 = Value
        End Set
    End Property

    Public Property Factor2() As FractionsMultiplicationFactor2
        Get
            Return _factor2
        End Get
        Set(ByVal Value As FractionsMultiplicationFactor2)
            _factor2 = Value
        End Set
    End Property

#Region " GetProperties "
    Public Overrides Sub GetProperties(ByVal propGrid As PropertyGrid)
        If propGrid Is Nothing Then Throw New ArgumentNullException("propGrid")

        Dim e_Secondary As PropertyEnumerator = Nothing

        ' The two factor subcategories are appended under the enumerator the base's secondary
        ' section returns, between that section and the base's final section.
        e_Secondary = GetSecondaryProperties(propGrid)

        Me.Factor1.GetProperties(propGrid, e_Secondary, "Factor 1")
        Me.Factor2.GetProperties(propGrid, e_Secondary, "Factor 2")

        GetFinalProperties(propGrid)

    End Sub
#End Region

#Region " New "

    ''' <summary>
    ''' ElementName becomes the root element WriteElement writes. HasAnswerBank is set because
    ''' EditItem updates the answer bank.
    ''' </summary>
    Public Sub New()
        ElementName = "FractionsMultiplication"
        Name = "Fractions Multiplication"
        Instructions.Text = My.Resources.InstructionsMultiplication
        HasAnswerBank = True
        Orientation = OrientationEnumeration.Horizontal
    End Sub

#End Region

#Region " GenerateNewData, GenerateFractions, and CheckForDuplicates"

    ''' <summary>
    ''' Calls GenerateFractions all relevant math and orients
    ''' the data appropriately  (if necessary).
    ''' </summary>
    Public Overrides Sub GenerateNewData()
        GenerateFractions()
    End Sub

    Private Sub GenerateFractions()
        ' Each denominator string becomes an integer array. GenerateFractions treats any array
        ' shorter than 200 entries as unusable and falls back to a denominator of 0.
        Dim denom1Array() As Integer = MyMath.Utilities.GetRandomIntegerArray(Me.Factor1.Denominators, 200)
        Dim denom2Array() As Integer = MyMath.Utilities.GetRandomIntegerArray(Me.Factor2.Denominators, 200)
        Dim denom1Value As Integer
        Dim denom2Value As Integer
        Dim factor1 As Fractions.Fraction
        Dim factor2 As Fractions.Fraction
        Dim currentGroup As Fractions.FractionGroup
        Dim numerator1Value As Integer
        Dim numerator2Value As Integer
        Dim cardinal1Value As Integer
        Dim cardinal2Value As Integer
        Dim low1 As Integer = Me.Factor1.CardinalNumbers.RangeLow
        Dim High1 As Integer = Me.Factor1.CardinalNumbers.RangeHigh
        Dim low2 As Integer = Me.Factor2.CardinalNumbers.RangeLow
        Dim High2 As Integer = Me.Factor2.CardinalNumbers.RangeHigh

        ' Each lower bound is passed through CheckMinValue against its high bound before it is
        ' used as the lower argument to MyRandom.Next.
        low1 = MyMath.Utilities.CheckMinValue(low1, High1)
        low2 = MyMath.Utilities.CheckMinValue(low2, High2)

        FractionGroups.Clear()

        ' The count is reset on each generation, but ShowDuplicates is only ever set to True here
        ' and is never cleared.
        duplicateCount = 0

        Dim i As Integer
        For i = 0 To NumberOfExercises - 1
            currentGroup = New Fractions.FractionGroup
            Dim y As Integer = 0
            ' Up to 1001 attempts are made, with y running from 0 to 1000. If the attempt with y =
            ' 1000 is still a duplicate, duplicateCount rises by one, y becomes 1001 and the loop
            ' ends, so that duplicate pair is kept.
            Do
                ' The same group object is reused across attempts, so the previous attempt's two
                ' fractions must be removed first.
                currentGroup.Fractions.Clear()

                Dim usecn1 As Boolean
                Dim usecn2 As Boolean
                If Me.Factor1.CardinalNumbers.UseCardinalNumbers Then
                    ' The +1 makes RangeHigh itself a possible result when Next has an exclusive
                    ' upper bound, as System.Random.Next does. For example, a range of 1 to 3
                    ' calls Next(1, 4) and yields 1, 2 or 3.
                    cardinal1Value = MyRandom.Next(low1, High1 + 1)
                    usecn1 = True
                Else
                    cardinal1Value = 0
                    usecn1 = False
                End If

                If Me.Factor2.CardinalNumbers.UseCardinalNumbers Then
                    cardinal2Value = MyRandom.Next(low2, High2 + 1)
                    usecn2 = True
                Else
                    cardinal2Value = 0
                    usecn2 = False
                End If

                ' This parses as (Length >= 200) = False, so it is true exactly when the array is
                ' shorter than 200 entries.
                If denom1Array.Length >= 200 = False Then
                    denom1Value = 0
                Else
                    denom1Value = denom1Array(MyMath.Utilities.GetRandomCounter200())
                End If

                ' With common denominators on, factor 2 copies factor 1's denominator and ignores
                ' its own list. It uses its own list only when factor 1's denominator came out 0.
                If Me.commondenominators And denom1Value <> 0 Then
                    denom2Value = denom1Value
                ElseIf denom2Array.Length >= 200 = False Then
                    denom2Value = 0
                Else
                    denom2Value = denom2Array(MyMath.Utilities.GetRandomCounter200())
                End If

                If denom1Value <> 0 Then
                    ' A numerator is drawn below the denominator, so with an exclusive upper bound
                    ' a denominator of 4 gives 1, 2 or 3, which is always a proper fraction part.
                    numerator1Value = MyRandom.Next(1, denom1Value)
                Else
                    numerator1Value = 0
                End If

                If denom2Value <> 0 Then
                    numerator2Value = MyRandom.Next(1, denom2Value)
                Else
                    numerator2Value = 0
                End If

                factor1 = New Fractions.Fraction(numerator1Value, denom1Value, cardinal1Value)
                factor1.AllowCardinalNumberZero = usecn1
                If Me.Factor1.LowestTerms Then factor1.NormalizeNumerator()
                factor2 = New Fractions.Fraction(numerator2Value, denom2Value, cardinal2Value)
                factor2.AllowCardinalNumberZero = usecn2
                If Me.Factor2.LowestTerms Then factor2.NormalizeNumerator()

                ' The display-style conversion runs after NormalizeNumerator. For improper
                ' fractions, AllowCardinalNumberZero is switched off again after the conversion.
                If Me.Factor1.CardinalNumbers.UseCardinalNumbers = True Then
                    If Me.Factor1.CardinalNumbers.DisplayAs = FractionStyleEnumerationExpanded.ImproperFraction Then
                        factor1.ToImproperFraction()
                        factor1.AllowCardinalNumberZero = False
                    ElseIf Me.Factor1.CardinalNumbers.DisplayAs = FractionStyleEnumerationExpanded.StandAlone Then
                        factor1.ToStandAloneWholeNumber()
                    End If
                End If

                If Me.Factor2.CardinalNumbers.UseCardinalNumbers = True Then
                    If Me.Factor2.CardinalNumbers.DisplayAs = FractionStyleEnumerationExpanded.ImproperFraction Then
                        factor2.ToImproperFraction()
                        factor2.AllowCardinalNumberZero = False
                    ElseIf Me.Factor2.CardinalNumbers.DisplayAs = FractionStyleEnumerationExpanded.StandAlone Then
                        factor2.ToStandAloneWholeNumber()
                    End If
                End If

                currentGroup.Fractions.Add(factor1)
                currentGroup.Fractions.Add(factor2)

                'changed the logic for having no infinite loop
                'the first thing this method does is clear the fractions list
                'so no reason to call this again
                If CheckForDuplicates(i, currentGroup) = False Then
                    Exit Do
                Else
                    If y = 1000 Then duplicateCount += 1
                End If

                y += 1
            Loop While y <= 1000

            FractionGroups.Add(currentGroup)
        Next

        ' ShowDuplicates is set once at least one exercise had to keep a duplicate pair after all
        ' its attempts.
        If DuplicateCount > 0 Then
            ShowDuplicates = True
        End If

    End Sub

    ''' <summary>
    ''' Compares fraction by fraction in position order using the Fraction = operator, so the pairs
    ''' (a, b) and (b, a) count as different. groupIndex must not exceed FractionGroups.Count.
    ''' </summary>
    Private Function CheckForDuplicates(ByVal groupIndex As Integer, ByVal currentGroup As Fractions.FractionGroup) As Boolean
        Dim found As Boolean

        Dim i As Integer

        For i = 0 To groupIndex - 1
            If FractionGroups(i).Fractions(0) = currentGroup.Fractions(0) And FractionGroups(i).Fractions(1) = currentGroup.Fractions(1) Then
                found = True
                Exit For
            End If
        Next

        Return found

    End Function

#End Region

#Region " CreateExercises "
    ''' <summary>
    ''' Rebuilds Items from FractionGroups. ExerciseIndex matches each exercise's position, and
    ''' EditItem uses that index to update the answer bank.
    ''' </summary>
    Public Overrides Sub CreateExercises()

        Items.Clear()

        Dim i As Integer
        Dim exercise As FractionsMultiplicationExercise

        For i = 0 To FractionGroups.Count - 1

            exercise = New FractionsMultiplicationExercise(FractionGroups.Item(i))
            exercise.AnswerAsMixedNumber = AnswersAsMixedNumber
            exercise.AnswerInLowestTerms = AnswersInLowestTerms
            exercise.CalculateSolution()
            exercise.ExerciseIndex = i

            Me.Items.Add(exercise)

        Next

    End Sub
#End Region

#Region " Xml "

#Region " WriteElement "
    ''' <summary>
    ''' The layout is a namespaced root element holding the general properties, the two factors'
    ''' settings, the base class content and an Exercises element with each exercise's XML.
    ''' ReadElement expects this shape.
    ''' </summary>
    Public Overrides Function WriteElement(ByVal writer As System.Xml.XmlTextWriter) As System.Xml.XmlTextWriter
        If writer Is Nothing Then Throw New ArgumentNullException("writer")


        writer.WriteStartElement(ElementName, "http://www.zallalor.com")
        writer = XmlUtilities.WriteProperties(writer, Me, "General")
        writer = Factor1.WriteProperties(writer)
        writer = Factor2.WriteProperties(writer)

        writer = MyBase.WriteElement(writer)

        writer.WriteStartElement("Exercises", "http://www.zallalor.com")

        Dim exercise As FractionsMultiplicationExercise

        For Each exercise In Items
            writer = exercise.WriteXml(writer)
        Next

        writer.WriteEndElement()

        writer.WriteEndElement()

        Return writer
    End Function

#End Region

#Region " WriteOptions "
    ''' <summary>
    ''' Writes the same settings as WriteElement, but without the root element and without the
    ''' exercises.
    ''' </summary>
    Public Overrides Function WriteOptions(ByVal writer As System.Xml.XmlTextWriter) As System.Xml.XmlTextWriter
        If writer Is Nothing Then Throw New ArgumentNullException("writer")

        writer = XmlUtilities.WriteProperties(writer, Me, "General")
        writer = Factor1.WriteProperties(writer)
        writer = Factor2.WriteProperties(writer)

        Return MyBase.WriteOptions(writer)
    End Function
#End Region

#Region " ReadElement "
    ''' <summary>
    ''' Each reader receives its own clone of the iterator, so every one of them starts from the
    ''' same position. Fractions read here are appended to FractionGroups, which is not cleared
    ''' first.
    ''' </summary>
    Public Overrides Sub ReadElement(ByVal iterator As System.Xml.XPath.XPathNodeIterator)
        Dim iter1 As System.Xml.XPath.XPathNodeIterator

        If iterator Is Nothing = False Then
            XmlUtilities.ReadProperties(iterator.Clone, Me, "General")
            Factor1.ReadProperties(iterator.Clone)
            Factor2.ReadProperties(iterator.Clone)
            MyBase.ReadElement(iterator.Clone())

            iter1 = iterator.Current.SelectDescendants("Exercises", "http://www.zallalor.com", True)
            iter1.MoveNext()
            iter1 = iter1.Current.SelectChildren(System.Xml.XPath.XPathNodeType.Element)

            Dim denominator As Integer
            Dim fraction As Fractions.Fraction
            Dim group As Fractions.FractionGroup

            If iter1.Count > 0 Then
                Do While iter1.MoveNext
                    group = New Fractions.FractionGroup
                    Dim iter2 As System.Xml.XPath.XPathNodeIterator = iter1.Current.SelectChildren(System.Xml.XPath.XPathNodeType.Element)
                    Dim onum As Integer
                    Dim cardinal As Integer

                    ' Attributes are read by position: the first three must be, in order, the
                    ' cardinal number, the numerator and the denominator.
                    Do While iter2.MoveNext
                        iter2.Current.MoveToFirstAttribute()
                        cardinal = MyMath.Utilities.IntegerStringToInvariantInteger(iter2.Current.Value)

                        iter2.Current.MoveToNextAttribute()
                        onum = MyMath.Utilities.IntegerStringToInvariantInteger(iter2.Current.Value)
                        iter2.Current.MoveToNextAttribute()
                        denominator = MyMath.Utilities.IntegerStringToInvariantInteger(iter2.Current.Value)

                        fraction = New Fractions.Fraction(onum, denominator, cardinal)


                        group.Fractions.Add(fraction)
                        ' Moves the shared Current navigator from the attribute back to its
                        ' element before the next MoveNext continues from it.
                        iter2.Current.MoveToParent()
                    Loop

                    FractionGroups.Add(group)

                Loop
            End If

        End If

    End Sub
#End Region

#Region " ReadOptions "
    ''' <summary>
    ''' Reads only the settings that WriteOptions writes: the general properties, both factors and
    ''' the base options.
    ''' </summary>
    Public Overrides Sub ReadOptions(ByVal iterator As System.Xml.XPath.XPathNodeIterator)

        If iterator Is Nothing = False Then
            XmlUtilities.ReadProperties(iterator.Clone, Me, "General")
            Factor1.ReadProperties(iterator.Clone)
            Factor2.ReadProperties(iterator.Clone)

            MyBase.ReadOptions(iterator.Clone)
        End If

    End Sub
#End Region

#End Region

    ''' <summary>
    ''' Returns True only for an Exercise item of this type whose Edit returns True. In that case
    ''' the answer-bank entry at its ExerciseIndex is replaced with the solution text.
    ''' </summary>
    Public Overrides Function EditItem(ByVal item As Items.Item) As Boolean
        Dim success As Boolean

        If item Is Nothing = False AndAlso item.ItemType = ItemTypeEnumeration.Exercise Then

            Dim exerciseClicked As FractionsMultiplicationExercise = TryCast(item, FractionsMultiplicationExercise)
            If exerciseClicked Is Nothing = False Then
                If exerciseClicked.Edit = True Then
                    Me.AnswerBank.ChangeAnswerBank(exerciseClicked.ExerciseIndex, exerciseClicked.Solution.ToString())
                    success = True
                End If
            End If

        End If

        Return success

    End Function

    ''' <summary>
    ''' MemberwiseClone would share the factor objects, so each one is replaced by its own clone
    ''' before the base Clone(fm) overload runs. The object that overload returns is the result.
    ''' </summary>
    Public Overrides Function Clone() As Object
        Dim fm As FractionsMultiplication

        fm = CType(MemberwiseClone(), FractionsMultiplication)
        fm.Factor1 = CType(Factor1.Clone(), FractionsMultiplicationFactor1)
        fm.Factor2 = CType(Factor2.Clone(), FractionsMultiplicationFactor2)

        fm = CType(Me.Clone(fm), FractionsMultiplication)


        Return fm

    End Function

End Class
