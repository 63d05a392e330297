''' <summary>
''' An exercise set in which each exercise adds two fractions, one per addend.
''' </summary>
Public Class FractionsAddition
    Inherits FractionOperations

#Region " Properties "

    ''' <summary>
    ''' A <see cref="FractionsAdditionAddend1">FractionsAdditionAddend1</see> object which stores information about the first addend of the addition problem.
    ''' </summary>
    ''' <value>A <see cref="FractionsAdditionAddend1">FractionsAdditionAddend1</see> object.</value>
    ''' <returns>The <see cref="FractionsAdditionAddend1">FractionsAdditionAddend1</see> object set in <see cref="FractionsAddition.Addend1">Addend1</see>.</returns>
    Public Property Addend1 As New FractionsAdditionAddend1

    ''' <summary>
    ''' A <see cref="FractionsAdditionAddend2">FractionsAdditionAddend2</see> object which stores information about the second addend of the addition problem.
    ''' </summary>
    ''' <value>A <see cref="FractionsAdditionAddend2">FractionsAdditionAddend2</see> object.</value>
    ''' <returns>The <see cref="FractionsAdditionAddend2">FractionsAdditionAddend2</see> object set in <see cref="FractionsAddition.Addend2">Addend2</see>.</returns>
    Public Property Addend2 As New FractionsAdditionAddend2

#End Region

#Region " Constructors "

    ''' <summary>
    ''' Creates a new instance of the <see cref="FractionsAddition">FractionsAddition</see> object.
    ''' </summary>
    Public Sub New()
        ' ElementName is the XML element WriteElement writes, so changing it changes the saved
        ' file format.
        ElementName = "FractionsAddition"
        Name = "Fractions Addition"
        Instructions.Text = My.Resources.Resources.InstructionsAddition
        HasAnswerBank = True
        OkToPrintForLimited = True
    End Sub

#End Region

#Region " Overridden Methods "

    Public Overrides Sub GetProperties(propGrid As VisualHint.SmartPropertyGrid.PropertyGrid)
        If propGrid Is Nothing Then Throw New ArgumentNullException("propGrid")

        Dim primaryNode As VisualHint.SmartPropertyGrid.PropertyEnumerator = Nothing
        Dim secondaryNode As VisualHint.SmartPropertyGrid.PropertyEnumerator = Nothing

        primaryNode = GetSecondaryProperties(propGrid)
        secondaryNode = propGrid.AppendProperty(primaryNode, 3, "Exercise Orientation", Me, "Orientation", "")
        secondaryNode.Property.Feel = propGrid.GetRegisteredFeel("radiobutton")
        secondaryNode.Property.Value.Look = New VisualHint.SmartPropertyGrid.PropertyRadioButtonLook
        ' Gives each radio option its own row.
        secondaryNode.Property.HeightMultiplier = secondaryNode.Property.Value.GetDisplayedValues.Length
        secondaryNode.Property.Tag = Enumerations.PropertyTagEnumeration.ExerciseSetGenerate
        secondaryNode.Property.Comment = "Sets the exercise orientation."

        Addend1.GetProperties(propGrid, primaryNode, "Addend 1")
        Addend2.GetProperties(propGrid, primaryNode, "Addend 2")

        GetFinalProperties(propGrid)
    End Sub

    ''' <summary>
    ''' Creates a set of unique <see cref="Fractions.Fraction">Fractions</see>.
    ''' </summary>
    ''' <remarks>This method is used when a new <see cref="ExerciseSet">ExerciseSet</see> is create or when the <see cref="ExerciseSet.NumberOfExercises">NumberOfExercises</see> in the <see cref="ExerciseSet">ExerciseSet</see> is changed.</remarks>
    Public Overrides Sub GenerateNewData()
        GenerateFractions()
    End Sub

    Private Sub GenerateFractions()
        Dim denominators1 As Integer() = MyMath.Utilities.GetRandomIntegerArray(Addend1.Denominators, 200)
        Dim denominators2 As Integer() = MyMath.Utilities.GetRandomIntegerArray(Addend2.Denominators, 200)
        Dim denominator1, denominator2 As Integer
        Dim fraction1, fraction2 As Fractions.Fraction
        Dim currentGroup As Fractions.FractionGroup
        Dim primeNumerator1, primeNumerator2 As Integer
        Dim primeCardinalNumber1, primeCardinalNumber2 As Integer
        Dim lowRange1 As Integer = Addend1.CardinalNumbers.RangeLow
        Dim highRange1 As Integer = Addend1.CardinalNumbers.RangeHigh
        Dim lowRange2 As Integer = Addend2.CardinalNumbers.RangeLow
        Dim highRange2 As Integer = Addend2.CardinalNumbers.RangeHigh

        lowRange1 = MyMath.Utilities.CheckMinValue(lowRange1, highRange1)
        lowRange2 = MyMath.Utilities.CheckMinValue(lowRange2, highRange2)

        ' Cleared so that FractionGroups(i) for i below the current index holds only this run's
        ' groups, which CheckForDuplicates relies on.
        FractionGroups.Clear()

        DuplicateCount = 0
        ' Each exercise gets up to 1001 tries to find a new pair. If every try is a duplicate, the
        ' last pair is kept anyway and counted in DuplicateCount.
        For i1 = 0 To NumberOfExercises - 1
            'create a new fraction group to hold the fraction numerators
            currentGroup = New Fractions.FractionGroup

            'perform loop to prevent duplicates
            For i2 = 0 To 1000
                'clear current group
                currentGroup.Fractions.Clear()

                'calculate cardinal numbers
                If Addend1.CardinalNumbers.UseCardinalNumbers = True Then primeCardinalNumber1 = MyRandom.Next(lowRange1, highRange1 + 1) Else primeCardinalNumber1 = 0
                ' The upper bound of Next is exclusive, so + 1 includes highRange, e.g. range 1–3
                ' yields 1, 2 or 3. The value is 0 when cardinal numbers are off.
                If Addend2.CardinalNumbers.UseCardinalNumbers = True Then primeCardinalNumber2 = MyRandom.Next(lowRange2, highRange2 + 1) Else primeCardinalNumber2 = 0

                'calculate denominators
                denominator1 = denominators1(MyMath.Utilities.GetRandomCounter200())
                ' With CommonDenominators the second addend reuses the first denominator, unless
                ' that denominator is 0, in which case it draws its own.
                If CommonDenominators = True And denominator1 <> 0 Then
                    denominator2 = denominator1
                Else
                    denominator2 = denominators2(MyMath.Utilities.GetRandomCounter200())
                End If

                'calculate numerators
                primeNumerator1 = MyRandom.Next(1, denominator1)
                ' Next(1, d) yields 1 to d − 1, e.g. d = 8 gives 1–7, and d = 1 gives 1. A
                ' denominator below 1 makes Next throw.
                primeNumerator2 = MyRandom.Next(1, denominator2)

                'create fractions for exercise
                fraction1 = New Fractions.Fraction(primeNumerator1, denominator1, primeCardinalNumber1)
                If Addend1.LowestTerms = True Then fraction1.NormalizeNumerator()
                fraction2 = New Fractions.Fraction(primeNumerator2, denominator2, primeCardinalNumber2)
                If Addend2.LowestTerms = True Then fraction2.NormalizeNumerator()

                'ensure cardinal numbers are shown appropriately
                If Addend1.CardinalNumbers.UseCardinalNumbers = True Then
                    ' The display conversion applies only when cardinal numbers are in use.
                    ' Otherwise the fraction stays as generated.
                    If Addend1.CardinalNumbers.DisplayAs = Enumerations.FractionStyleEnumerationExpanded.ImproperFraction Then
                        fraction1.ToImproperFraction()
                        fraction1.AllowCardinalNumberZero = False
                    ElseIf Addend1.CardinalNumbers.DisplayAs = Enumerations.FractionStyleEnumerationExpanded.StandAlone Then
                        fraction1.ToStandAloneWholeNumber()
                    End If
                End If
                If Addend2.CardinalNumbers.UseCardinalNumbers = True Then
                    If Addend2.CardinalNumbers.DisplayAs = Enumerations.FractionStyleEnumerationExpanded.ImproperFraction Then
                        fraction2.ToImproperFraction()
                        fraction2.AllowCardinalNumberZero = False
                    ElseIf Addend2.CardinalNumbers.DisplayAs = Enumerations.FractionStyleEnumerationExpanded.StandAlone Then
                        fraction2.ToStandAloneWholeNumber()
                    End If
                End If

                currentGroup.Fractions.Add(fraction1)
                currentGroup.Fractions.Add(fraction2)

                ' Comparison is only against earlier exercises. A unique pair ends the retry loop
                ' at once.
                If CheckForDuplicates(i1, currentGroup) = False Then Exit For
                If i2 = 1000 Then DuplicateCount += 1
            Next

            FractionGroups.Add(currentGroup)
        Next

        If DuplicateCount > 0 Then ShowDuplicates = True
    End Sub

    ''' <summary>
    ''' A pair counts as a duplicate only when both addends match in the same order, so a + b and b
    ''' + a are different.
    ''' </summary>
    Private Function CheckForDuplicates(groupIndex As Integer, currentGroup As Fractions.FractionGroup) As Boolean
        For i = 0 To groupIndex - 1
            If FractionGroups(i).Fractions(0) = currentGroup.Fractions(0) And FractionGroups(i).Fractions(1) = currentGroup.Fractions(1) Then
                Return True
            End If
        Next
        Return False
    End Function

    ''' <summary>
    ''' Initializes <see cref="FractionsAdditionExercise">FractionsAdditionExercises</see> for the <see cref="FractionsAddition">FractionsAddition</see> object.
    ''' </summary>
    Public Overrides Sub CreateExercises()
        ' One exercise is made per group. ExerciseIndex equals the group index, which EditItem
        ' uses to find the matching answer bank entry.
        Me.Items.Clear()
        Dim exercise As FractionsAdditionExercise

        For groupIndex = 0 To FractionGroups.Count - 1
            exercise = New FractionsAdditionExercise(FractionGroups(groupIndex))
            ' Answer options must be set before CalculateSolution so the solution follows them.
            exercise.AnswerAsMixedNumber = AnswersAsMixedNumber
            exercise.AnswerInLowestTerms = AnswersInLowestTerms

            exercise.CalculateSolution()
            exercise.ExerciseIndex = groupIndex

            Items.Add(exercise)
        Next
    End Sub

    ''' <summary>
    ''' Writes the content of the <see cref="FractionsAddition">FractionsAddition</see> to the specified XmlTextWriter.
    ''' </summary>
    ''' <param name="writer">The <see cref="Xml.XmlTextWriter">XmlTextWriter</see> to which the Base Text element of the <see cref="FractionsAddition">FractionsAddition</see> will be written.</param>
    ''' <returns>The <see cref="Xml.XmlTextWriter">XmlTextWriter</see> containing the content of the <see cref="FractionsAddition">FractionsAddition</see>.</returns>
    Public Overrides Function WriteElement(writer As System.Xml.XmlTextWriter) As System.Xml.XmlTextWriter
        If writer Is Nothing Then Throw New ArgumentNullException("writer")

        ' The order written here (general properties, Addend1, Addend2, base content, then
        ' Exercises) is the order ReadElement reads back. The Exercises namespace must match the
        ' one ReadElement searches for.
        writer.WriteStartElement(ElementName, "http://www.zallalor.com")

        writer = XmlUtilities.WriteProperties(writer, Me, "General")

        writer = Addend1.WriteProperties(writer)

        writer = Addend2.WriteProperties(writer)

        writer = MyBase.WriteElement(writer)

        writer.WriteStartElement("Exercises", "http://www.zallalor.com")

        Dim exercise As FractionsAdditionExercise
        For Each item As Items.Item In Me.Items
            exercise = DirectCast(item, FractionsAdditionExercise)
            writer = exercise.WriteXml(writer)
        Next

        writer.WriteEndElement()

        writer.WriteEndElement()

        Return writer
    End Function

    ''' <summary>
    ''' Only writes options.
    ''' </summary>
    ''' <param name="writer"></param>
    ''' <returns></returns>
    Public Overrides Function WriteOptions(writer As System.Xml.XmlTextWriter) As System.Xml.XmlTextWriter
        If writer Is Nothing Then Throw New ArgumentNullException("writer")

        writer = XmlUtilities.WriteProperties(writer, Me, "General")

        writer = Addend1.WriteProperties(writer)

        writer = Addend2.WriteProperties(writer)

        writer = MyBase.WriteOptions(writer)

        Return writer
    End Function

    ''' <summary>
    ''' Reads the content passed into the <see cref="FractionsAddition">FractionsAddition</see> via an XmlTextWriter and populates it's own values.
    ''' </summary>
    ''' <param name="iterator">An XPathIterator that points to the Base Text element of the <see cref="FractionsAddition">FractionsAddition</see> that will be read.</param>
    Public Overrides Sub ReadElement(iterator As System.Xml.XPath.XPathNodeIterator)
        ' Loaded groups are added to FractionGroups without clearing it first.
        If iterator Is Nothing = False Then
            XmlUtilities.ReadProperties(iterator, Me, "General")

            Addend1.ReadProperties(iterator)

            Addend2.ReadProperties(iterator)

            MyBase.ReadElement(iterator)

            Dim cardinalNumber, numerator, denominator As Integer
            Dim exerciseIterator As Xml.XPath.XPathNodeIterator
            Dim fraction As Fractions.Fraction
            Dim currentGroup As Fractions.FractionGroup
            ' matchSelf is True, so the search also checks the current node. Only the first
            ' Exercises element found is read.
            exerciseIterator = iterator.Current.SelectDescendants("Exercises", "http://www.zallalor.com", True)
            exerciseIterator.MoveNext()
            exerciseIterator = exerciseIterator.Current.SelectChildren(Xml.XPath.XPathNodeType.Element)
            ' With no exercise elements, FractionGroups is left unchanged.
            If exerciseIterator.Count > 0 Then
                While exerciseIterator.MoveNext = True
                    currentGroup = New Fractions.FractionGroup
                    Dim fractionIterator As Xml.XPath.XPathNodeIterator = exerciseIterator.Current.SelectChildren(Xml.XPath.XPathNodeType.Element)
                    While fractionIterator.MoveNext = True
                        ' Each fraction's attributes are read by position as cardinal number,
                        ' numerator and denominator; names are ignored.
                        fractionIterator.Current.MoveToFirstAttribute()
                        cardinalNumber = MyMath.Utilities.IntegerStringToInvariantInteger(fractionIterator.Current.Value)
                        fractionIterator.Current.MoveToNextAttribute()
                        numerator = MyMath.Utilities.IntegerStringToInvariantInteger(fractionIterator.Current.Value)
                        fractionIterator.Current.MoveToNextAttribute()
                        denominator = MyMath.Utilities.IntegerStringToInvariantInteger(fractionIterator.Current.Value)
                        fraction = New Fractions.Fraction(numerator, denominator, cardinalNumber)
                        currentGroup.Fractions.Add(fraction)
                        ' Moves Current back from the attribute to the fraction element before the
                        ' next MoveNext.
                        fractionIterator.Current.MoveToParent()
                    End While

                    FractionGroups.Add(currentGroup)
                End While
            End If
        End If
    End Sub

    ''' <summary>
    ''' Reads the options from the file into the <see cref="FractionsAddition">FractionsAddition</see> object.
    ''' </summary>
    ''' <param name="iterator"></param>
    ''' <remarks>This allows you to select options without actually reading in problems.  This can be used, for example, to set the options for a new 
    ''' exercise set.</remarks>
    Public Overrides Sub ReadOptions(iterator As System.Xml.XPath.XPathNodeIterator)
        If iterator Is Nothing = False Then
            XmlUtilities.ReadProperties(iterator, Me, "General")

            Addend1.ReadProperties(iterator)

            Addend2.ReadProperties(iterator)

            MyBase.ReadOptions(iterator)
        End If
    End Sub

    ''' <summary>
    ''' Edits an <see cref="FractionsAdditionExercise">FractionsAdditionExercise</see>.
    ''' </summary>
    ''' <param name="item">The <see cref="FractionsAdditionExercise">FractionsAdditionExercise</see> to edit.</param>
    ''' <returns>True/False depending on whether or not the exercise was edited.</returns>
    ''' <remarks>The <see cref="FractionsAdditionExercise">FractionsAdditionExercise</see> object passed into this method should have it's Solution property set to Nothing, except when added to a <see cref="FractionsAddition">FractionsAddition</see> upon loading an existing <see cref="ExerciseSet">ExerciseSet</see>.</remarks>
    Public Overrides Function EditItem(item As Items.Item) As Boolean
        ' Returns True only when the exercise was edited. The answer bank entry at ExerciseIndex
        ' is then replaced with the new solution text, so Solution must be set after Edit.
        If item Is Nothing = False Then
            If item.ItemType = Enumerations.ItemTypeEnumeration.Exercise Then
                Dim exercise As FractionsAdditionExercise
                exercise = TryCast(item, FractionsAdditionExercise)
                If exercise Is Nothing = False Then
                    If exercise.Edit = True Then
                        AnswerBank.ChangeAnswerBank(exercise.ExerciseIndex, exercise.Solution.ToString)
                        Return True
                    End If
                End If
            End If
        End If
        Return False
    End Function

#If NETCF <> True Then
    ''' <summary>
    ''' Provides a deep copy of the object.
    ''' </summary>
    Public Overrides Function Clone() As System.Object
        ' The addends are replaced with copies so option changes on the clone do not reach this
        ' set. The copy is then passed to the Clone(Object) overload.
        Dim newObject As FractionsAddition
        newObject = DirectCast(MemberwiseClone(), FractionsAddition)
        newObject.Addend1 = DirectCast(Addend1.Clone(), FractionsAdditionAddend1)
        newObject.Addend2 = DirectCast(Addend2.Clone(), FractionsAdditionAddend2)
        newObject = DirectCast(Me.Clone(newObject), FractionsAddition)
        Return newObject
    End Function

#End If

#End Region

End Class
