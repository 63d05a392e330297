' Builds a set of "make the sum" exercises, each pairing a first addend with a target sum stored
' as a two-number group in NumberSet. Generation draws one group per exercise from the FirstAddend
' and Sum settings. Every rebuild path then runs the same order: copy generated values into
' modified values, apply formatting, wrap each group in a MakeSumExercise, then lay each one out
' by Orientation. Settings and groups are saved to XML, and after a load SetupAfterOpen rebuilds
' the exercises from the groups that were read.
Imports ZallaLor.MathResourceStudio5.DocData

Public Class MakeSum
    Inherits ExerciseSet

    ''' <summary>
    ''' One NumberGroup per exercise, with the first addend at index 0 and the sum at index 1;
    ''' GenerateNewData and ReadElement both fill it in that order.
    ''' </summary>
    Private _numberSet As New ZallaLor.MathResourceStudio5.MyMath.NumberSet
    ''' <summary>
    ''' GenerateNumberPairs reads RangeLow, RangeHigh and Distribution from this, and it is saved
    ''' under the FirstAddend XML group.
    ''' </summary>
    Private _firstAddend As New MakeFirstAddendProperties
    Private _sum As New MakeSumProperties


    Property NumberSet() As ZallaLor.MathResourceStudio5.MyMath.NumberSet
        Set(ByVal value As ZallaLor.MathResourceStudio5.MyMath.NumberSet)
            _numberSet = value
        End Set
        Get
            Return _numberSet
        End Get
    End Property

    Property FirstAddend() As MakeFirstAddendProperties
        Get
            Return _firstAddend
        End Get
        Set(ByVal value As MakeFirstAddendProperties)
            _firstAddend = value
        End Set
    End Property

    Property Sum() As MakeSumProperties
        Get
            Return _sum
        End Get
        Set(ByVal value As MakeSumProperties)
            _sum = value
        End Set
    End Property


    ''' <summary>
    ''' Rows are appended under the enumerator returned by GetInitialProperties, and
    ''' GetFinalProperties runs after every row of this set has been added.
    ''' </summary>
    Public Overrides Sub GetProperties(ByVal propGrid As VisualHint.SmartPropertyGrid.PropertyGrid)

        If propGrid Is Nothing Then Throw New ArgumentNullException("propGrid")

        Dim pe As VisualHint.SmartPropertyGrid.PropertyEnumerator = Nothing
        Dim parent As VisualHint.SmartPropertyGrid.PropertyEnumerator = Nothing

        pe = GetInitialProperties(propGrid)

        ' AnswerLine takes effect in RefreshStructure, and this row is tagged DocumentRefresh.
        parent = propGrid.AppendProperty(pe, 2, "Answer Lines", Me, "AnswerLine", "")
        parent.Property.Feel = propGrid.GetRegisteredFeel("checkbox")
        parent.Property.Value.Look = New VisualHint.SmartPropertyGrid.PropertyCheckboxLook()
        parent.Property.Tag = Enumerations.PropertyTagEnumeration.DocumentRefresh
        parent.Property.Comment = "Determines whether an answer line is provided for each exercise."

        ' Orientation is read in CreateStructure, which ExerciseSetUpdate runs, and this row
        ' carries the ExerciseSetUpdate tag.
        parent = propGrid.AppendProperty(pe, 3, "Exercise Orientation", Me, "Orientation", "")
        parent.Property.Feel = propGrid.GetRegisteredFeel("radiobutton")
        parent.Property.Value.Look = New VisualHint.SmartPropertyGrid.PropertyRadioButtonLook
        ' One line of height per orientation choice so that every radio button shows; for example,
        ' three choices give a row three lines tall.
        parent.Property.HeightMultiplier = parent.Property.Value.GetDisplayedValues().Length
        parent.Property.Tag = Enumerations.PropertyTagEnumeration.ExerciseSetUpdate
        parent.Property.Comment = "Sets the exercise orientation."

        Me.FirstAddend.GetProperties(propGrid, pe, "First Addend")

        Me.Sum.GetProperties(propGrid, pe, "Sum")

        GetFinalProperties(propGrid)

    End Sub

    Sub New()

        MyBase.New()

        ' ElementName becomes the outer XML element written by WriteElement.
        ElementName = "MakeSum"
        Name = "Make Sum"
        Instructions.Text = "What number should be added to the first number to make the second number?"
        ' EditItem writes to the answer bank after each successful edit.
        HasAnswerBank = True

    End Sub

    ''' <summary>
    ''' New groups are drawn first because every later step reads NumberSet.
    ''' </summary>
    Public Overrides Sub ExerciseSetGenerate()

        GenerateNewData()
        SetRounding()
        SetFormatting()
        CreateExercises()
        CreateStructure()
        MyBase.ExerciseSetGenerate()

    End Sub

    ''' <summary>
    ''' Rebuilds from the existing groups without drawing new numbers, so the values survive a
    ''' settings change.
    ''' </summary>
    Public Overrides Sub ExerciseSetUpdate()

        SetRounding()
        SetFormatting()
        CreateExercises()
        CreateStructure()
        CalculateSolutions()
        MyBase.ExerciseSetUpdate()

    End Sub

    ''' <summary>
    ''' Runs after a load, when NumberSet already holds the groups read by ReadElement; fonts,
    ''' colors and answer lines are applied again before the base class receives the width.
    ''' </summary>
    Public Overrides Sub SetupAfterOpen(ByVal width As Integer)

        SetRounding()
        SetFormatting()
        CreateExercises()
        CreateStructure()
        RefreshStructure()
        MyBase.SetupAfterOpen(width)

    End Sub

    ''' <summary>
    ''' CType throws unless every item is an Items.Exercise; CreateExercises adds only
    ''' MakeSumExercise objects.
    ''' </summary>
    Sub CreateStructure()

        Dim exercise As Items.Exercise

        For Each itm As Items.Item In Items
            exercise = CType(itm, Items.Exercise)
            exercise.CreateStructure(Me.Orientation)
        Next

    End Sub

    Public Overrides Sub Refresh()
        MyBase.Refresh()
        Me.RefreshStructure()
    End Sub

    ''' <summary>
    ''' Makes NumberOfExercises groups with two empty numbers each, so GenerateNumberPairs can
    ''' address Numbers(0) and Numbers(1); with zero exercises no groups are made.
    ''' </summary>
    Public Overrides Sub GenerateNewData()
        Me.NumberSet.Groups.Clear()
        Dim i As Integer

        For i = 0 To Me.NumberOfExercises - 1
            Dim ng As New MyMath.NumberGroup
            Dim n As New MyMath.Number
            ng.Numbers.Add(n)
            n = New MyMath.Number
            ng.Numbers.Add(n)
            Me.NumberSet.Groups.Add(ng)
        Next

        GenerateNumberPairs()

    End Sub

    Private Sub GenerateNumberPairs()

        Dim firstAddendPartition As MyCollections.TCollection(Of MyMath.DigitRange)
        Dim sumPartition As MyCollections.TCollection(Of MyMath.DigitRange)
        Dim firstAddendDistribution As Enumerations.DistributionEnumeration
        Dim sumDistribution As Enumerations.DistributionEnumeration
        Dim counter As Integer
        Dim ng As MyMath.NumberGroup
        Dim i As Integer
        Dim sumLow As Integer
        Dim firstAddendLow As Integer
        Dim sumHigh As Integer
        Dim firstAddendHigh As Integer
        Dim firstAddendNumber As MyMath.Number
        Dim sumNumber As MyMath.Number
        Dim localNewLow As Integer
        Dim localNew As Integer


        sumLow = Me.Sum.RangeLow
        firstAddendLow = Me.FirstAddend.RangeLow
        sumHigh = Me.Sum.RangeHigh
        firstAddendHigh = Me.FirstAddend.RangeHigh

        sumDistribution = Me.Sum.Distribution
        firstAddendDistribution = Me.FirstAddend.Distribution

        ' Reset so the count covers only this run.
        Me.DuplicateCount = 0

        firstAddendLow = MyMath.NumberSet.CheckMinValue(firstAddendLow, firstAddendHigh)
        sumLow = MyMath.NumberSet.CheckMinValue(sumLow, sumHigh)

        ' The sum range may not start below the addend range; for example, a sum range of 1..20
        ' with an addend range of 5..9 becomes 5..20.
        If sumLow < firstAddendLow Then
            sumLow = firstAddendLow
        End If
        firstAddendPartition = MyMath.Utilities.SetRanges(firstAddendLow, firstAddendHigh)
        sumPartition = MyMath.Utilities.SetRanges(sumLow, sumHigh)

        ' Each group's sum is drawn first, then its first addend. While the sum is below sumHigh,
        ' the addend's upper bound is the sum. For example, a sum of 7 with an addend range of
        ' 2..10 gives an addend drawn up to 7. A sum equal to sumHigh uses the addend range up to
        ' the sum.
        For Each ng In Me.NumberSet.Groups
            firstAddendNumber = ng.Numbers(0)
            sumNumber = ng.Numbers(1)
            counter = 0
            Do
                sumNumber.GeneratedValue = MyMath.Utilities.GetRandomLong(sumLow, sumHigh, sumDistribution, sumPartition)
                ' Below sumHigh, the sum itself caps the addend, so the addend can never be larger
                ' than the sum.
                If sumHigh > sumNumber.GeneratedValue Then
                    localNew = CInt(sumNumber.GeneratedValue)
                    localNewLow = MyMath.NumberSet.CheckMinValue(firstAddendLow, localNew)
                Else
                    ' At sumHigh the cap is the smaller of the sum and firstAddendHigh; for
                    ' example, a sum of 20 with an addend range of 5..9 draws the addend from 5 to
                    ' 9.
                    localNewLow = firstAddendLow
                    localNew = CInt(Math.Min(sumNumber.GeneratedValue, firstAddendHigh))
                End If

                firstAddendNumber.GeneratedValue = MyMath.Utilities.GetRandomLong(localNewLow, localNew, firstAddendDistribution, firstAddendPartition)
                ' CheckForDuplicates is given this group's index i, and a result of no duplicate
                ' ends the retries.
                If Not NumberSet.CheckForDuplicates(i, ng) Then Exit Do
                ' Counted at most once per group, on the 1001st attempt when counter is 1000; the
                ' loop then ends and the group keeps its last, duplicate pair.
                If counter = 1000 Then
                    Me.DuplicateCount = Me.DuplicateCount + 1
                End If
                counter = counter + 1
            Loop While counter <= 1000

            ' i starts at zero through the Integer default and follows the group's position.
            i = i + 1
        Next

        If Me.DuplicateCount > 0 Then
            Me.ShowDuplicates = True
        End If

    End Sub

    ''' <summary>
    ''' One exercise per group in group order, so ExerciseIndex c matches the group's position and
    ''' the answer-bank index that EditItem uses.
    ''' </summary>
    Sub CreateExercises()

        Dim ng As MakeSumExercise
        Me.Items.Clear()

        For c As Integer = 0 To Me.NumberSet.Groups.Count - 1

            ng = New MakeSumExercise(Me.NumberSet.Groups(c))
            ng.CalculateSolution()
            ng.ExerciseIndex = c
            Me.Items.Add(ng)

        Next

    End Sub

    ''' <summary>
    ''' No rounding is applied: each modified value is just the Long generated value converted to
    ''' Decimal, and Rounded is cleared.
    ''' </summary>
    Sub SetRounding()

        For Each ng As MyMath.NumberGroup In Me.NumberSet.Groups
            ng.Numbers(0).ModifiedValue = CDec(ng.Numbers(0).GeneratedValue)
            ng.Numbers(0).Rounded = False
            ng.Numbers(1).ModifiedValue = CDec(ng.Numbers(1).GeneratedValue)
            ng.Numbers(1).Rounded = False
        Next

    End Sub

    Sub SetFormatting()

        For Each ng As MyMath.NumberGroup In Me.NumberSet.Groups
            ng.Numbers(0).DecimalPadding = True
            ng.Numbers(0).Currency = False
            ng.Numbers(0).SetDecimalFormatting()

            ng.Numbers(1).DecimalPadding = True
            ng.Numbers(1).Currency = False
            ng.Numbers(1).SetDecimalFormatting()
        Next
    End Sub

    Public Sub CalculateSolutions()
        For Each exercise As Items.Exercise In Items
            exercise.CalculateSolution()
        Next
    End Sub


    ''' <summary>
    ''' Fonts, colors and numbering are applied to every exercise before any dimensions are
    ''' calculated or answer-line visibility is set from AnswerLine.
    ''' </summary>
    Sub RefreshStructure()

        For Each e As MakeSumExercise In Me.Items
            e.RefreshStructureFormat(Appearance.MyFont, Appearance.MyColor, Appearance.MyKeyColor)
            e.RefreshExerciseNumber(Numbering.MyFont, Numbering.MyColor)
        Next

        For Each e As MakeSumExercise In Me.Items
            e.CalculateDimensions()
            e.SetAnswerLineVisibility(Me.AnswerLine)
        Next


    End Sub

    ''' <summary>
    ''' Writes the outer element in the zallalor namespace, then the General, FirstAddend and Sum
    ''' property groups, the base-class content, and an Exercises element holding each exercise's
    ''' XML; ReadElement expects this layout.
    ''' </summary>
    Public Overrides Function WriteElement(ByVal writer As System.Xml.XmlTextWriter) As System.Xml.XmlTextWriter

        If writer Is Nothing Then Throw New ArgumentNullException("writer")

        writer.WriteStartElement(Me.ElementName, "http://www.zallalor.com")

        writer = XmlUtilities.WriteProperties(writer, Me, "General")
        XmlUtilities.WriteProperties(writer, Me.FirstAddend, "FirstAddend")
        XmlUtilities.WriteProperties(writer, Me.Sum, "Sum")

        writer = MyBase.WriteElement(writer)

        writer.WriteStartElement("Exercises", "http://www.zallalor.com")

        For Each e As MakeSumExercise In Items
            writer = e.WriteXml(writer)
        Next

        writer.WriteEndElement()
        ' The first call closes Exercises and the second closes the outer ElementName element.
        writer.WriteEndElement()

        Return writer

    End Function

#Region " Read/Write Options "
    ''' <summary>
    ''' Writes the same settings as WriteElement but no exercise data.
    ''' </summary>
    Public Overrides Function WriteOptions(ByVal writer As System.Xml.XmlTextWriter) As System.Xml.XmlTextWriter

        If writer Is Nothing Then Throw New ArgumentNullException("writer")

        writer = XmlUtilities.WriteProperties(writer, Me, "General")
        XmlUtilities.WriteProperties(writer, Me.FirstAddend, "FirstAddend")
        XmlUtilities.WriteProperties(writer, Me.Sum, "Sum")

        writer = MyBase.WriteOptions(writer)

        Return writer

    End Function

#End Region

    ''' <summary>
    ''' After reading the property groups, rebuilds NumberSet from the Exercises element: each child
    ''' element becomes a group, and each of that child's elements becomes a Number.
    ''' </summary>
    Public Overrides Sub ReadElement(ByVal iterator As System.Xml.XPath.XPathNodeIterator)

        If iterator Is Nothing Then Exit Sub

        XmlUtilities.ReadProperties(iterator, Me, "General", "MyProperties")
        XmlUtilities.ReadProperties(iterator, Me.FirstAddend, "FirstAddend", "")
        XmlUtilities.ReadProperties(iterator, Me.Sum, "Sum", "")

        MyBase.ReadElement(iterator)

        Dim exercises As System.Xml.XPath.XPathNodeIterator
        Dim e As MyMath.Number

        exercises = iterator.Current.SelectDescendants("Exercises", "http://www.zallalor.com", True)
        exercises.MoveNext()
        exercises = exercises.Current.SelectChildren(System.Xml.XPath.XPathNodeType.Element)
        If exercises.Count > 0 Then
            Do While exercises.MoveNext()
                Dim nodes As System.Xml.XPath.XPathNodeIterator
                Dim ng As New MyMath.NumberGroup

                nodes = exercises.Current.SelectChildren(System.Xml.XPath.XPathNodeType.Element)
                Do While nodes.MoveNext
                    e = New MyMath.Number

                    ' read values
                    nodes.Current.MoveToFirstAttribute()
                    ' Attribute order matters: the first attribute is GeneratedValue and the
                    ' second is DecimalPlaces, both parsed with the invariant culture, and a
                    ' malformed value throws FormatException.
                    e.GeneratedValue = Int64.Parse(nodes.Current.Value, Globalization.CultureInfo.InvariantCulture)
                    nodes.Current.MoveToNextAttribute()
                    e.DecimalPlaces = Integer.Parse(nodes.Current.Value, Globalization.CultureInfo.InvariantCulture)

                    ng.Numbers.Add(e)
                    ' Moves the navigator back from the attribute to its element before the
                    ' iterator advances.
                    nodes.Current.MoveToParent()
                Loop
                ' Groups are appended to whatever NumberSet already holds.
                NumberSet.Groups.Add(ng)
            Loop
        End If

    End Sub


#Region " Read/Write Options "
    Public Overrides Sub ReadOptions(ByVal iterator As System.Xml.XPath.XPathNodeIterator)

        If iterator Is Nothing Then Exit Sub

        XmlUtilities.ReadProperties(iterator, Me, "General", "MyProperties")
        XmlUtilities.ReadProperties(iterator, Me.FirstAddend, "FirstAddend", "")
        XmlUtilities.ReadProperties(iterator, Me.Sum, "Sum", "")

        MyBase.ReadOptions(iterator)

    End Sub
#End Region

    ''' <summary>
    ''' Returns False for a null item, a non-exercise, a non-MakeSumExercise or a rejected edit; on
    ''' success, the answer-bank entry at the exercise's index takes the new formatted solution.
    ''' </summary>
    Public Overrides Function EditItem(ByVal item As Items.Item) As Boolean

        If item Is Nothing Then Return False
        If item.ItemType <> Enumerations.ItemTypeEnumeration.Exercise Then Return False

        Dim e As MakeSumExercise

        e = TryCast(item, MakeSumExercise)
        If e Is Nothing Then Return False
        If Not e.Edit() Then Return False

        Me.AnswerBank.ChangeAnswerBank(e.ExerciseIndex, e.NumberGroup.Solution.FormattedValue)
        Return True

    End Function

    Public Overrides Function Clone() As Object
        ' MemberwiseClone shares the reference fields, so NumberSet, FirstAddend and Sum are
        ' replaced with their own clones.
        Dim MySum As MakeSum = CType(Me.MemberwiseClone(), MakeSum)
        MySum.NumberSet = CType(Me.NumberSet.Clone(), MyMath.NumberSet)
        MySum.FirstAddend = CType(Me.FirstAddend.Clone(), MakeFirstAddendProperties)
        MySum.Sum = CType(Me.Sum.Clone(), MakeSumProperties)

        ' The copy then goes through the one-argument Clone overload, and that overload's result
        ' is returned.
        MySum = CType(Clone(MySum), MakeSum)

        Return MySum
    End Function
End Class
