' Builds and keeps a worksheet of division-with-remainder exercises, each held as a NumberGroup
' whose Numbers(0) is the dividend and Numbers(1) the divisor. GenerateNewData makes the empty
' two-number groups, and GenerateNumberPairs fills them with random values drawn from the Dividend
' and Divisor settings. SetRounding and SetFormatting then work over the same groups.
' CreateExercises wraps each group in an exercise that works out its solution, and EditItem pushes
' an edited solution back into the answer bank by its index. The XML write and read methods use a
' shared layout: General, Dividend and Divisor property sections, then the base content, and in
' WriteElement and ReadElement an Exercises element.
Imports System.Xml
Imports System.Xml.XPath
Imports ZallaLor.MathResourceStudio5.Enumerations
Imports ZallaLor.MathResourceStudio5.Items
Imports ZallaLor.MathResourceStudio5.MyMath
Imports ZallaLor.MathResourceStudio5.MyCollections
Imports VisualHint.SmartPropertyGrid

Public Class AdvancedDivisionRemainders
    Inherits AdvancedOperations

#Region "Properties"
    Private _dividend As New RemaindersDividendProperties
    Private _divisor As New RemaindersDivisorProperties

    Public Property Dividend() As RemaindersDividendProperties
        Get
            Return _dividend
        End Get
        Set(ByVal value As RemaindersDividendProperties)
            _dividend = value
        End Set
    End Property

    Public Property Divisor() As RemaindersDivisorProperties
        Get
            Return _divisor
        End Get
        Set(ByVal value As RemaindersDivisorProperties)
            _divisor = value
        End Set
    End Property
#End Region

#Region "Overloaded Get Methods"

    ''' <summary>
    ''' Adds the Dividend and Divisor entries under the enumerator returned by
    ''' GetSecondaryProperties, so they appear between the base class's secondary and final
    ''' properties.
    ''' </summary>
    Public Overrides Sub GetProperties(ByVal propGrid As PropertyGrid)
        If propGrid Is Nothing Then Throw New ArgumentNullException("propGrid")
        Dim secondaryProperties As PropertyEnumerator = Nothing

        secondaryProperties = GetSecondaryProperties(propGrid)
        Dividend.GetProperties(propGrid, secondaryProperties, "Dividend")
        Divisor.GetProperties(propGrid, secondaryProperties, "Divisor")
        GetFinalProperties(propGrid)
    End Sub

#End Region


#Region "New Method"

    Public Sub New()
        ' ElementName is also the tag of the outer XML element written by WriteElement.
        ElementName = "AdvancedDivisionRemainders"
        Name = "Advanced Division - Remainders"
        Instructions.Text = My.Resources.InstructionsDivision
        HasAnswerBank = True
        OkToPrintForLimited = True


    End Sub

#End Region


#Region "Overrides"

    ''' <summary>
    ''' Each group gets exactly two Numbers because GenerateNumberPairs and the rounding and
    ''' formatting passes read Numbers(0) and Numbers(1) without checking. If NumberOfExercises is
    ''' 0, no groups are made and nothing is generated.
    ''' </summary>
    Public Overrides Sub GenerateNewData()
        NumberSet.Groups.Clear()
        Dim exercise As Int32
        Dim exerciseGroup As NumberGroup
        Dim numObj As Number
        For exercise = 0 To NumberOfExercises - 1
            exerciseGroup = New NumberGroup
            numObj = New Number
            exerciseGroup.Numbers.Add(numObj)
            numObj = New Number
            exerciseGroup.Numbers.Add(numObj)
            NumberSet.Groups.Add(exerciseGroup)
        Next
        GenerateNumberPairs()

        If Me.DuplicateCount > 0 Then Me.ShowDuplicates = True

    End Sub

    ''' <summary>
    ''' For each group, draws a dividend and divisor until NumberSet.CheckForDuplicates reports no
    ''' match for this group. It gives up after 1001 draws, keeps the last pair and counts one
    ''' duplicate.
    ''' </summary>
    Private Sub GenerateNumberPairs()

        Dim dividendRanges As TCollection(Of DigitRange)
        Dim divisorRanges As TCollection(Of DigitRange)
        Dim dividendDistribution As DistributionEnumeration
        Dim divisorDistribution As DistributionEnumeration
        Dim tries As Int32

        Dim currentGroup As NumberGroup
        ' currentNumber starts at 0 and goes up once per group, so it always matches the position
        ' of currentGroup in NumberSet.Groups.
        Dim currentNumber As Int32
        Dim num0 As Number
        Dim num1 As Number
        Dim lowDividend As Int64 = Dividend.RangeLow
        Dim lowDivisor As Int64 = Divisor.RangeLow
        Dim highDividend As Int64 = Dividend.RangeHigh
        Dim highDivisor As Int64 = Divisor.RangeHigh

        dividendDistribution = Dividend.Distribution
        divisorDistribution = Divisor.Distribution
        DuplicateCount = 0

        ' The low bounds are adjusted against the high bounds before the ranges are built, so the
        ' ranges and the draws both use the adjusted lows.
        lowDividend = NumberSet.CheckMinValue(lowDividend, highDividend)
        lowDivisor = NumberSet.CheckMinValue(lowDivisor, highDivisor)
        dividendRanges = Utilities.SetRanges(lowDividend, highDividend)
        divisorRanges = Utilities.SetRanges(lowDivisor, highDivisor)

        For Each currentGroup In NumberSet.Groups
            num0 = currentGroup.Numbers.Item(0)
            num1 = currentGroup.Numbers.Item(1)
            tries = 0
            Do
                num0.GeneratedValue = Utilities.GetRandomLong(lowDividend, highDividend, dividendDistribution, dividendRanges)
                num1.GeneratedValue = Utilities.GetRandomLong(lowDivisor, highDivisor, divisorDistribution, divisorRanges)
                ' A drawn zero becomes 1 in both operands, so the divisor can never be zero. For a
                ' range of 0 to 9, a draw of 0 is stored as 1. This happens before the duplicate
                ' check, so the check sees the substituted value.
                If num0.GeneratedValue = 0 Then num0.GeneratedValue = 1
                If num1.GeneratedValue = 0 Then num1.GeneratedValue = 1
                If NumberSet.CheckForDuplicates(currentNumber, currentGroup) = False Then
                    Exit Do
                Else
                    ' tries equals 1000 only on the final pass. After the increment it becomes
                    ' 1001 and the Loop Until ends, so each group adds at most one to
                    ' DuplicateCount.
                    If tries = 1000 Then
                        DuplicateCount += 1

                    End If
                End If
                tries += 1
            Loop Until tries > 1000
            currentNumber += 1
        Next
        If Me.DuplicateCount > 0 Then Me.ShowDuplicates = True
    End Sub

    ''' <summary>
    ''' Rebuilds Items from scratch, one exercise per group and in group order. ExerciseIndex is set
    ''' to the group's position, which EditItem later uses as the answer bank slot.
    ''' </summary>
    Public Overrides Sub CreateExercises()
        Dim index As Int32
        Dim newExercise As AdvancedDivisionRemaindersExercise
        Me.Items.Clear()
        For index = 0 To NumberSet.Groups.Count - 1
            newExercise = New AdvancedDivisionRemaindersExercise(NumberSet.Groups.Item(index))
            newExercise.CalculateSolution()
            newExercise.ExerciseIndex = index
            Me.Items.Add(newExercise)
        Next
    End Sub

    Public Overrides Sub SetDecimalPlaces()
        'pass
    End Sub

    ''' <summary>
    ''' ModifiedValue is set on both branches, either rounded or copied from GeneratedValue, so
    ''' later steps can read it whatever the Round setting. Rounded records which branch was taken.
    ''' </summary>
    Public Overrides Sub SetRounding()
        Dim group As NumberGroup
        For Each group In NumberSet.Groups
            If Dividend.Round Then
                group.Numbers(0).ModifiedValue = Utilities.RoundToHighestValue(group.Numbers(0).GeneratedValue)
                group.Numbers(0).Rounded = True
            Else
                group.Numbers(0).ModifiedValue = group.Numbers(0).GeneratedValue
                group.Numbers(0).Rounded = False
            End If

            If Divisor.Round Then
                group.Numbers(1).ModifiedValue = Utilities.RoundToHighestValue(group.Numbers(1).GeneratedValue)
                group.Numbers(1).Rounded = True
            Else
                group.Numbers(1).ModifiedValue = group.Numbers(1).GeneratedValue
                group.Numbers(1).Rounded = False
            End If
        Next
    End Sub

    ''' <summary>
    ''' Both operands are formatted without currency symbols and with decimal padding on, and each
    ''' flag is set before SetDecimalFormatting is called on that number.
    ''' </summary>
    Public Overrides Sub SetFormatting()
        Dim group As NumberGroup
        For Each group In NumberSet.Groups
            group.Numbers(0).DecimalPadding = True
            group.Numbers(0).Currency = False
            group.Numbers(0).SetDecimalFormatting()
            group.Numbers(1).DecimalPadding = True
            group.Numbers(1).Currency = False
            group.Numbers(1).SetDecimalFormatting()
        Next
    End Sub

    Public Overrides Function WriteElement(ByVal writer As XmlTextWriter) As XmlTextWriter
        If writer Is Nothing Then Throw New ArgumentNullException("writer")
        Dim exercise As AdvancedDivisionRemaindersExercise

        ' The two WriteEndElement calls at the end close Exercises first and then this outer
        ' element, giving the nesting that ReadElement walks.
        writer.WriteStartElement(ElementName, "http://www.zallalor.com")
        writer = XmlUtilities.WriteProperties(writer, Me, "General")
        XmlUtilities.WriteProperties(writer, Dividend, "Dividend")
        XmlUtilities.WriteProperties(writer, Divisor, "Divisor")
        writer = MyBase.WriteElement(writer)
        writer.WriteStartElement("Exercises", "http://www.zallalor.com")
        For Each exercise In Items
            writer = exercise.WriteXml(writer)
        Next
        writer.WriteEndElement()
        writer.WriteEndElement()

        Return writer
    End Function

    Public Overrides Function WriteOptions(ByVal writer As XmlTextWriter) As XmlTextWriter
        If writer Is Nothing Then Throw New ArgumentNullException("writer")
        writer = XmlUtilities.WriteProperties(writer, Me, "General")
        XmlUtilities.WriteProperties(writer, Dividend, "Dividend")
        XmlUtilities.WriteProperties(writer, Divisor, "Divisor")
        writer = MyBase.WriteOptions(writer)

        Return writer
    End Function

    ''' <summary>
    ''' A null iterator is ignored. The settings are read back in the same order WriteElement wrote
    ''' them, and then the stored exercises are rebuilt as groups appended to NumberSet.Groups.
    ''' </summary>
    Public Overrides Sub ReadElement(ByVal iterator As XPathNodeIterator)
        If iterator Is Nothing Then Exit Sub

        Dim group As NumberGroup
        Dim newNumber As Number
        Dim properties As XPathNodeIterator
        Dim exercisesIterator As XPathNodeIterator


        XmlUtilities.ReadProperties(iterator, Me, "General", "MyProperties")
        XmlUtilities.ReadProperties(iterator, Dividend, "Dividend", "DividendProperties")
        XmlUtilities.ReadProperties(iterator, Divisor, "Divisor", "DivisorProperties")
        MyBase.ReadElement(iterator)


        ' Only the first Exercises descendant is used. Each of its child elements becomes one
        ' group, and each grandchild element becomes one Number.
        exercisesIterator = iterator.Current.SelectDescendants("Exercises", "http://www.zallalor.com", True)
        exercisesIterator.MoveNext()
        exercisesIterator = exercisesIterator.Current.SelectChildren(XPathNodeType.Element)
        If exercisesIterator.Count > 0 Then
            Do While exercisesIterator.MoveNext
                group = New NumberGroup
                properties = exercisesIterator.Current.SelectChildren(XPathNodeType.Element)
                Do While properties.MoveNext
                    newNumber = New Number
                    ' Attribute order matters here. The first attribute is parsed as the Long
                    ' GeneratedValue and the next as the Int32 DecimalPlaces, both with invariant
                    ' culture. For example, attributes "17" then "0" give 17 with 0 decimal
                    ' places. MoveToParent returns the navigator from the attribute to its
                    ' element.
                    properties.Current.MoveToFirstAttribute()
                    newNumber.GeneratedValue = Long.Parse(properties.Current.Value, System.Globalization.CultureInfo.InvariantCulture)
                    properties.Current.MoveToNextAttribute()
                    newNumber.DecimalPlaces = Int32.Parse(properties.Current.Value, System.Globalization.CultureInfo.InvariantCulture)
                    group.Numbers.Add(newNumber)
                    properties.Current.MoveToParent()
                Loop
                NumberSet.Groups.Add(group)
            Loop
        End If
    End Sub

    ''' <summary>
    ''' Reads only the settings sections, the same ones WriteOptions writes; stored exercises are
    ''' not touched.
    ''' </summary>
    Public Overrides Sub ReadOptions(ByVal iterator As XPathNodeIterator)
        If iterator Is Nothing Then Exit Sub

        XmlUtilities.ReadProperties(iterator, Me, "General", "MyProperties")
        XmlUtilities.ReadProperties(iterator, Dividend, "Dividend", "DividendProperties")
        XmlUtilities.ReadProperties(iterator, Divisor, "Divisor", "DivisorProperties")
        MyBase.ReadOptions(iterator)
    End Sub

    ''' <summary>
    ''' Returns the default False when the item is null, is not an exercise, is not this exercise
    ''' type, or its Edit returns False. Only on success is the answer bank entry at ExerciseIndex
    ''' replaced with the new formatted solution.
    ''' </summary>
    Public Overrides Function EditItem(ByVal item As Item) As Boolean
        If item Is Nothing OrElse item.ItemType <> ItemTypeEnumeration.Exercise Then Exit Function

        Dim exercise As AdvancedDivisionRemaindersExercise
        exercise = TryCast(item, AdvancedDivisionRemaindersExercise)
        If exercise IsNot Nothing AndAlso exercise.Edit Then
            AnswerBank.ChangeAnswerBank(exercise.ExerciseIndex, exercise.NumberGroup.Solution.FormattedValue)
            Return True
        End If

    End Function

    Public Overrides Function Clone() As Object
        Dim clonedObject As AdvancedDivisionRemainders

        ' MemberwiseClone copies field references. NumberSet, Dividend and Divisor are then
        ' replaced with the results of their own Clone calls, so the clone does not hold the
        ' original references for these three.
        clonedObject = DirectCast(MemberwiseClone(), AdvancedDivisionRemainders)
        clonedObject = DirectCast(MyBase.Clone(clonedObject), AdvancedDivisionRemainders)
        clonedObject.NumberSet = DirectCast(NumberSet.Clone, NumberSet)
        clonedObject.Dividend = DirectCast(Dividend.Clone, RemaindersDividendProperties)
        clonedObject.Divisor = DirectCast(Divisor.Clone, RemaindersDivisorProperties)

        Return clonedObject
    End Function

#End Region

End Class
