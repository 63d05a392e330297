' Builds multiplication exercises in which a random multiplicand, scaled to a number of decimal
' places, is multiplied by one of the checked powers of ten, optionally times a digit from 1 to 9.
' The options are shown on a SmartPropertyGrid, and generation then fills NumberSet.Groups with
' two-number groups: Numbers(0) is the multiplicand and Numbers(1) is the multiplier. Rounding and
' formatting passes adjust those groups in place, and CreateExercises wraps each group in an
' exercise whose position becomes its ExerciseIndex. Options and groups are saved to XML and read
' back in the same order, and edits push the new solution into the answer bank slot at that index.
Imports ZallaLor.MathResourceStudio5.MyMath
Imports ZallaLor.MathResourceStudio5.Items
Imports VisualHint.SmartPropertyGrid
Imports System.ComponentModel


Public Class AdvancedMultiplicationPowers
    Inherits AdvancedOperations

    ''' <summary>
    ''' Only the Ten flag is set by default, so a new activity multiplies by 10 until the user
    ''' checks other boxes.
    ''' </summary>
    Private _multipliers As MultiplierEnumerations = MultiplierEnumerations.Ten
    Private _includeMultiples As Boolean = True
    Private _currency As Boolean
    Private _multiplicand As New MyMultiplicandProperties

#Region " Properties "

    ''' <summary>
    ''' The six display labels map in order to the checkbox rows. The value is treated as a bit set,
    ''' and GetSelectedMultipliers tests each flag with And.
    ''' </summary>
    <PropertyValueDisplayedAs("1000", "100", "10", ".1", ".01", ".001"), Browsable(True)> Public Property Multipliers() As MultiplierEnumerations
        Get
            Return _multipliers
        End Get
        Set(ByVal Value As MultiplierEnumerations)
            _multipliers = Value
        End Set
    End Property

    <PropertyValueDisplayedAs("", ""), Browsable(True)> Public Property IncludeMultiples() As Boolean
        Get
            Return _includeMultiples
        End Get
        Set(ByVal Value As Boolean)
            _includeMultiples = Value
        End Set
    End Property

    <PropertyValueDisplayedAs("", ""), Browsable(True)> Public Property Currency() As Boolean
        Get
            Return _currency
        End Get
        Set(ByVal Value As Boolean)
            _currency = Value
        End Set
    End Property

    'Multiplicand
    Public Property Multiplicand() As MyMultiplicandProperties
        Get
            Return _multiplicand
        End Get
        Set(ByVal Value As MyMultiplicandProperties)
            _multiplicand = Value
        End Set
    End Property

#End Region

#Region " Methods "

#Region " General"

    Public Overrides Sub GetProperties(ByVal propGrid As PropertyGrid)
        If propGrid Is Nothing Then Throw New ArgumentNullException("propGrid")

        'Call base class
        Dim pe As PropertyEnumerator = Nothing
        Dim pe2 As PropertyEnumerator = Nothing
        ' The base class supplies the parent row pe, and every option below is appended under it.
        ' GetFinalProperties must run last so the base class's closing rows come after these.
        pe = GetSecondaryProperties(propGrid)

        'Multipliers
        pe2 = propGrid.AppendProperty(pe, 2, "Multipliers", Me, "Multipliers", "")
        pe2.Property.Feel = propGrid.GetRegisteredFeel("checkbox")
        pe2.Property.Value.Look = New PropertyCheckboxLook
        ' Makes the row as tall as the number of labels (six), so each checkbox gets its own line.
        pe2.Property.HeightMultiplier = pe2.Property.Value.GetDisplayedValues.Length
        pe2.Property.Tag = Enumerations.PropertyTagEnumeration.ExerciseSetGenerate
        ' The fallback described here is the one GetSelectedMultipliers applies when no flag is
        ' set.
        pe2.Property.Comment = "Sets the multipliers for the exercise set. NOTE: If no multiplier is selected, the activity will use 10 as the multiplier."

        'Include Multiples
        pe2 = propGrid.AppendProperty(pe, 2, "Include Multiples", Me, "IncludeMultiples", "")
        pe2.Property.Feel = propGrid.GetRegisteredFeel("checkbox")
        pe2.Property.Value.Look = New PropertyCheckboxLook
        pe2.Property.Tag = Enumerations.PropertyTagEnumeration.ExerciseSetGenerate
        pe2.Property.Comment = "Determines whether multiples of the selected multipliers are included."

        'Currency
        pe2 = propGrid.AppendProperty(pe, 6, "Currency", Me, "Currency", "")
        pe2.Property.Feel = propGrid.GetRegisteredFeel("checkbox")
        pe2.Property.Value.Look = New PropertyCheckboxLook
        pe2.Property.Tag = Enumerations.PropertyTagEnumeration.ExerciseSetUpdate
        pe2.Property.Comment = "Determines whether exercises are formatted as currency."

        'Multiplicand
        Multiplicand.GetProperties(propGrid, pe, "Multiplicand", Currency)

        'Call base class
        GetFinalProperties(propGrid)
    End Sub

#End Region

#Region "Data"

    Sub New()
        'Set defaults
        ElementName = "AdvancedMultiplicationPowers"
        Name = "Advanced Multiplication - Powers of Ten"
        Instructions.Text = My.Resources.InstructionsMultiplication
        HasAnswerBank = True
    End Sub

    Public Overrides Sub GenerateNewData()
        'Set range
        Dim low As Long = Multiplicand.RangeLow
        Dim high As Long = Multiplicand.RangeHigh
        Dim distribution As Enumerations.DistributionEnumeration = Multiplicand.Distribution

        'Set the duplicate count
        DuplicateCount = 0

        'Make certain that range is not too small for the requested number of exercises
        low = NumberSet.CheckMinValue(low, high)

        'Get the possible digit range
        Dim possibleRange As MyCollections.TCollection(Of DigitRange) = Utilities.SetRanges(low, high)

        'Get selected multipliers
        Dim randomMultiplier As Decimal
        Dim selectedMultipliers As New ArrayList
        selectedMultipliers = GetSelectedMultipliers()
        If selectedMultipliers.Count = 0 Then Exit Sub

        'Get the various decimal places
        Dim decimals() As Integer = Utilities.GetDecimalPlaces(Multiplicand.Decimals, 100)

        'Variables
        Dim counter As Integer
        Dim duplicateCounter As Integer

        'Create an exercise for each requested exercise
        NumberSet.Groups.Clear()
        DuplicateCount = 0
        For i As Integer = 0 To NumberOfExercises - 1

            'Keep track of duplicate count
            duplicateCounter = 0

            'Create groups so that there are no duplicates
            Do

                'Create new groups
                Dim ng As New NumberGroup
                Dim firstNumber As New Number
                ng.Numbers.Add(firstNumber)
                Dim secondNumber As New Number
                ng.Numbers.Add(secondNumber)

                'Set number
                firstNumber.GeneratedValue = Utilities.GetRandomLong(low, high, distribution, possibleRange)
                ' Currency forces two decimal places (cents). Otherwise the place count is taken
                ' from the decimals array at the index given by GetDecimalCounter.
                If Not Currency = True Then
                    firstNumber.DecimalPlaces = decimals(Utilities.GetDecimalCounter)
                Else
                    firstNumber.DecimalPlaces = 2
                End If

                'Scale the number by its decimal places
                Dim multiplier As Decimal = CDec(0.1 ^ firstNumber.DecimalPlaces)

                'Set general properties
                firstNumber.ModifiedValue = CDec(firstNumber.GeneratedValue) * multiplier
                ' Both fields hold the scaled value here. SetRounding later replaces
                ' ModifiedValue, while DecimalValue keeps this scaled value for IsDuplicate.
                firstNumber.DecimalValue = CDec(firstNumber.GeneratedValue) * multiplier

                'Set multiplier
                Dim randomIndex As Integer = MyRandom.Next(0, selectedMultipliers.Count)
                ' The list holds boxed Integers (1000, 100, 10) and boxed Doubles (0.1, 0.01,
                ' 0.001), and CType converts either to Decimal.
                randomMultiplier = CType(selectedMultipliers.Item(randomIndex), Decimal)
                ' Next(1, 10) yields 1 to 9, so 0.01 can become 0.07 and 1000 can become 9000.
                If Me.IncludeMultiples Then randomMultiplier *= MyRandom.Next(1, 10)
                secondNumber.ModifiedValue = randomMultiplier
                secondNumber.DecimalValue = randomMultiplier
                secondNumber.DecimalPlaces = Utilities.GetNumberOfDecimalPlaces(randomMultiplier)

                'Determine whether the number is a duplicate
                If Not IsDuplicate(ng) Then
                    NumberSet.Groups.Add(ng)
                    Exit Do
                End If

                'Increment the duplicate counter
                If duplicateCounter = 1000 Then
                    NumberSet.Groups.Add(ng)
                    DuplicateCount += 1
                End If
                duplicateCounter += 1

            Loop While duplicateCounter <= 1000

            counter += 1
        Next

        'Show duplicates?
        If DuplicateCount > 0 Then Me.ShowDuplicates = True

    End Sub

    ''' <summary>
    ''' Linear scan over every group already kept, so generation does work proportional to the
    ''' square of the exercise count. Two groups match only when both the multiplicand and the
    ''' multiplier DecimalValues are equal. For example, 12.34 × 10 and 1.234 × 100 do not match.
    ''' </summary>
    Private Function IsDuplicate(ByVal currentGroup As NumberGroup) As Boolean
        For i As Integer = 0 To NumberSet.Groups.Count - 1
            If NumberSet.Groups(i).Numbers(0).DecimalValue = currentGroup.Numbers(0).DecimalValue And NumberSet.Groups(i).Numbers(1).DecimalValue = currentGroup.Numbers(1).DecimalValue Then Return True
        Next
        Return False
    End Function

    ''' <summary>
    ''' Multipliers are collected from largest to smallest, which fixes the index order that the
    ''' random pick in GenerateNewData draws from.
    ''' </summary>
    Private Function GetSelectedMultipliers() As ArrayList
        Dim selected As New ArrayList
        If (Me.Multipliers And MultiplierEnumerations.OneThousand) = MultiplierEnumerations.OneThousand Then selected.Add(1000)
        If (Me.Multipliers And MultiplierEnumerations.OneHundred) = MultiplierEnumerations.OneHundred Then selected.Add(100)
        If (Me.Multipliers And MultiplierEnumerations.Ten) = MultiplierEnumerations.Ten Then selected.Add(10)
        If (Me.Multipliers And MultiplierEnumerations.OneTenth) = MultiplierEnumerations.OneTenth Then selected.Add(0.1)
        If (Me.Multipliers And MultiplierEnumerations.OneHundredth) = MultiplierEnumerations.OneHundredth Then selected.Add(0.01)
        If (Me.Multipliers And MultiplierEnumerations.OneThousandth) = MultiplierEnumerations.OneThousandth Then selected.Add(0.001)
        ' With no flag set, 10 is used, which keeps the list non-empty.
        If selected.Count = 0 Then selected.Add(10)
        Return selected
    End Function

#End Region

#Region " Exercises"

    ''' <summary>
    ''' The loop index becomes ExerciseIndex, linking each exercise to its group position and to its
    ''' answer bank slot used by EditItem.
    ''' </summary>
    Public Overrides Sub CreateExercises()
        'Clear any existing exercises and add current exercises
        Me.Items.Clear()

        'Add new exercise
        Dim ex As AdvancedMultiplicationPowersExercise
        For i As Integer = 0 To NumberSet.Groups.Count - 1
            ex = New AdvancedMultiplicationPowersExercise(NumberSet.Groups(i))
            ex.CalculateSolution()
            ex.ExerciseIndex = i
            Me.Items.Add(ex)
        Next
    End Sub

#End Region

#Region " Formatting"

    'Decimal places
    Public Overrides Sub SetDecimalPlaces()
    End Sub

    'Solution
    Public Overrides Sub SetRounding()
        Dim firstNumber As Number
        For Each ng As NumberGroup In NumberSet.Groups

            'Get first number of the multiplication problem
            firstNumber = ng.Numbers(0)

            'Set rounding
            If Me.Multiplicand.Round Then
                ' Rounding works from the unscaled GeneratedValue, and Rounded records which
                ' branch was taken.
                firstNumber.ModifiedValue = Utilities.RoundToHighestValue(firstNumber.GeneratedValue)
                firstNumber.Rounded = True
            Else
                firstNumber.ModifiedValue = firstNumber.GeneratedValue
                firstNumber.Rounded = False
            End If
        Next
    End Sub

    'Formatting
    Public Overrides Sub SetFormatting()
        ' Both branches turn on decimal padding for the multiplicand; they differ only in the
        ' Currency flag.
        For Each ng As NumberGroup In NumberSet.Groups
            If Currency = False Then
                'Get first number
                ng.Numbers(0).DecimalPadding = True
                ng.Numbers(0).Currency = False
                ng.Numbers(0).SetDecimalFormatting()
            Else
                'Get first number
                ng.Numbers(0).DecimalPadding = True
                ng.Numbers(0).Currency = True
                ng.Numbers(0).SetDecimalFormatting()
            End If

            'Set multiplier
            ng.Numbers(1).DecimalValue = ng.Numbers(1).ModifiedValue
            ng.Numbers(1).DecimalPadding = True
            ng.Numbers(1).Currency = False
            ng.Numbers(1).SetFormatting()
        Next
    End Sub

#End Region

#Region " Exporting"

    ''' <summary>
    ''' The order written here is element start, General properties, Multiplicand properties, base
    ''' content, then the Exercises block. ReadElement reads in the same order.
    ''' </summary>
    Public Overloads Overrides Function WriteElement(ByVal writer As System.Xml.XmlTextWriter) As System.Xml.XmlTextWriter
        If writer Is Nothing Then Throw New ArgumentNullException("writer")

        'Write general options
        writer.WriteStartElement(Me.ElementName, "http://www.zallalor.com")

        'Write component properties
        writer = XmlUtilities.WriteProperties(writer, Me, "General")
        ' The return value is not reassigned, so writing continues on the same writer instance.
        XmlUtilities.WriteProperties(writer, Me.Multiplicand, "Multiplicand")

        'Call the base
        writer = MyBase.WriteElement(writer)

        'Write exercises
        writer.WriteStartElement("Exercises", "http://www.zallalor.com")
        Dim ex As AdvancedMultiplicationPowersExercise
        ' Each item is cast to AdvancedMultiplicationPowersExercise as it is enumerated;
        ' CreateExercises fills Items with only that type.
        For Each ex In Me.Items
            writer = ex.WriteXml(writer)
        Next
        writer.WriteEndElement()

        'End general options
        writer.WriteEndElement()
        Return writer
    End Function

    ''' <summary>
    ''' Writes the same property sections as WriteElement but without the wrapping element or the
    ''' exercises.
    ''' </summary>
    Public Overloads Overrides Function WriteOptions(ByVal writer As System.Xml.XmlTextWriter) As System.Xml.XmlTextWriter
        If writer Is Nothing Then Throw New ArgumentNullException("writer")

        'Write component properties
        writer = XmlUtilities.WriteProperties(writer, Me, "General")
        XmlUtilities.WriteProperties(writer, Me.Multiplicand, "Multiplicand")

        'Call the base
        writer = MyBase.WriteOptions(writer)
        Return writer
    End Function

#End Region

#Region " Importing"

    Public Overloads Overrides Sub ReadElement(ByVal iterator As System.Xml.XPath.XPathNodeIterator)

        ' A Nothing iterator leaves the object unchanged instead of throwing.
        If Not iterator Is Nothing Then
            'Set component properties
            XmlUtilities.ReadProperties(iterator, Me, "General", "MyProperties")
            XmlUtilities.ReadProperties(iterator, Me.Multiplicand, "Multiplicand", "MultiplicandProperties")

            'Call the base
            MyBase.ReadElement(iterator)

            'Read exercises
            Dim iteratorExercises As System.Xml.XPath.XPathNodeIterator = iterator.Current.SelectDescendants("Exercises", "http://www.zallalor.com", True)
            iteratorExercises.MoveNext()
            iteratorExercises = iteratorExercises.Current.SelectChildren(System.Xml.XPath.XPathNodeType.Element)
            If iteratorExercises.Count > 0 Then
                While iteratorExercises.MoveNext
                    Dim ng As New NumberGroup
                    Dim iteratorNumberGroup As System.Xml.XPath.XPathNodeIterator = iteratorExercises.Current.SelectChildren(System.Xml.XPath.XPathNodeType.Element)
                    iteratorNumberGroup.MoveNext()
                    Dim firstNumber As New Number
                    iteratorNumberGroup.Current.MoveToFirstAttribute()
                    ' Values are read by attribute position, not by name. The multiplicand's first
                    ' attribute must be its generated value and the second its decimal places, in
                    ' the order the exercise XML was written. InvariantCulture keeps "12.5"
                    ' parsing the same in every locale.
                    firstNumber.GeneratedValue = Long.Parse(iteratorNumberGroup.Current.Value, Globalization.CultureInfo.InvariantCulture)
                    iteratorNumberGroup.Current.MoveToNextAttribute()
                    firstNumber.DecimalPlaces = Integer.Parse(iteratorNumberGroup.Current.Value, Globalization.CultureInfo.InvariantCulture)
                    ng.Numbers.Add(firstNumber)
                    ' Returns the navigator from the attribute to its element so the iterator's
                    ' next MoveNext steps to the following sibling element.
                    iteratorNumberGroup.Current.MoveToParent()
                    iteratorNumberGroup.MoveNext()
                    Dim secondNumber As New Number
                    iteratorNumberGroup.Current.MoveToFirstAttribute()
                    ' Only ModifiedValue and DecimalPlaces are restored for the multiplier;
                    ' SetFormatting later derives its DecimalValue from ModifiedValue.
                    secondNumber.ModifiedValue = Decimal.Parse(iteratorNumberGroup.Current.Value, Globalization.CultureInfo.InvariantCulture)
                    iteratorNumberGroup.Current.MoveToNextAttribute()
                    secondNumber.DecimalPlaces = Integer.Parse(iteratorNumberGroup.Current.Value, Globalization.CultureInfo.InvariantCulture)
                    ng.Numbers.Add(secondNumber)
                    iteratorNumberGroup.Current.MoveToParent()
                    ' Groups are appended to whatever NumberSet.Groups already holds; this method
                    ' does not clear it.
                    NumberSet.Groups.Add(ng)
                End While
            End If
        End If
    End Sub

    Public Overloads Overrides Sub ReadOptions(ByVal iterator As System.Xml.XPath.XPathNodeIterator)
        If Not iterator Is Nothing Then
            'Set component properties
            XmlUtilities.ReadProperties(iterator, Me, "General", "MyProperties")
            XmlUtilities.ReadProperties(iterator, Me.Multiplicand, "Multiplicand", "MultiplicandProperties")

            'Call the base
            MyBase.ReadOptions(iterator)
        End If
    End Sub

#End Region

#Region "Edit"

    ''' <summary>
    ''' Returns True only when the item is an AdvancedMultiplicationPowersExercise and its Edit call
    ''' returns True. In every other case the Boolean default of False is returned and the answer
    ''' bank is left untouched.
    ''' </summary>
    Public Overrides Function EditItem(ByVal item As Items.Item) As Boolean
        If Not item Is Nothing Then
            'Make certain it is an Exercise
            If item.ItemType = Enumerations.ItemTypeEnumeration.Exercise Then
                Dim ex As AdvancedMultiplicationPowersExercise = TryCast(item, AdvancedMultiplicationPowersExercise)
                If Not ex Is Nothing Then
                    If ex.Edit Then
                        ' The answer bank slot is chosen by ExerciseIndex, so it must still match
                        ' the exercise's position from CreateExercises.
                        Me.AnswerBank.ChangeAnswerBank(ex.ExerciseIndex, ex.NumberGroup.Solution.FormattedValue)
                        Return True
                    End If
                End If
            End If
        End If
    End Function

#End Region

#Region " Clone"
    Public Overrides Function Clone() As Object
        ' MemberwiseClone copies field references. NumberSet and Multiplicand are then replaced
        ' with the objects returned by their own Clone methods, so the result does not point at
        ' the original's instances of either.
        Dim result As AdvancedMultiplicationPowers = MemberwiseClone()
        result = Clone(result)
        result.NumberSet = NumberSet.Clone
        result.Multiplicand = Multiplicand.Clone

        'Return
        Return result
    End Function
#End Region

#End Region

End Class
