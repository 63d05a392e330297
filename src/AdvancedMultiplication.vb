' Holds the settings for an advanced multiplication worksheet element and turns them into
' exercises. GenerateNewData builds one two-number group per exercise. Index 0 of each group is
' the multiplicand and index 1 is the multiplier. SetDecimalPlaces, SetRounding and SetFormatting
' then adjust those numbers, and CreateExercises wraps each group in an
' AdvancedMultiplicationExercise. WriteElement and ReadElement save and restore the settings and
' number groups in matching order, and EditItem keeps the answer bank in step with exercises
' changed afterwards.
Imports System.Xml
Imports System.Xml.XPath
Imports VisualHint.SmartPropertyGrid
Imports ZallaLor.MathResourceStudio5.Enumerations


Public Class AdvancedMultiplication
    Inherits AdvancedOperations

#Region "Properties"
    ''' <summary>
    ''' Range, distribution, decimal and rounding settings for the first number of every exercise
    ''' group (index 0).
    ''' </summary>
    Private _multiplicand As MultiplicandProperties = New MultiplicandProperties

    Public Property Multiplicand() As MultiplicandProperties
        Get
            Return _multiplicand
        End Get
        Set(ByVal Value As MultiplicandProperties)
            _multiplicand = Value
        End Set
    End Property

    ''' <summary>
    ''' Settings for the second number of every exercise group (index 1).
    ''' </summary>
    Private _multiplier As MultiplierProperties = New MultiplierProperties

    Public Property Multiplier() As MultiplierProperties
        Get
            Return _multiplier
        End Get
        Set(ByVal Value As MultiplierProperties)
            _multiplier = Value
        End Set
    End Property

    ''' <summary>
    ''' When True, the multiplicand is forced to two decimal places and currency formatting, but the
    ''' multiplier never is.
    ''' </summary>
    Private _currency As Boolean
    <System.ComponentModel.Browsable(True), PropertyValueDisplayedAs("", "")> _
    Public Property Currency() As Boolean
        Get
            Return _currency
        End Get
        Set(ByVal Value As Boolean)
            _currency = Value
        End Set
    End Property

    Public Overrides Sub GetProperties(ByVal propGrid As PropertyGrid)
        If propGrid Is Nothing Then Throw New System.ArgumentNullException("propGrid")

        Dim catGeneral As PropertyEnumerator
        Dim lookElement As PropertyEnumerator

        ' The shared category from the base class is the parent under which the Currency checkbox
        ' and the two number-setting blocks are appended.
        catGeneral = GetSecondaryProperties(propGrid)

        'Add some of my own properties
        lookElement = propGrid.AppendProperty(catGeneral, 6, "Currency", Me, "Currency", "")
        lookElement.Property.Feel = propGrid.GetRegisteredFeel("checkbox")
        lookElement.Property.Value.Look = New PropertyCheckboxLook
        ' The ExerciseSetUpdate tag marks this property as one whose change affects the exercise
        ' set.
        lookElement.Property.Tag = PropertyTagEnumeration.ExerciseSetUpdate
        lookElement.Property.Comment = "Determines whether exercises are formatted as currency."

        ' Only the multiplicand block receives the Currency flag, matching the fact that only
        ' number 0 is ever given currency formatting.
        Multiplicand.GetProperties(propGrid, catGeneral, "Multiplicand", Currency)
        Multiplier.GetProperties(propGrid, catGeneral, "Multiplier")

        ' Base-class properties are appended last, after this element's own entries.
        GetFinalProperties(propGrid)
    End Sub
#End Region

#Region "Sub New and Clone"

    Public Sub New()
        ' ElementName also becomes the XML element name written by WriteElement.
        ElementName = "AdvancedMultiplication"
        Name = "Advanced Multiplication"
        Instructions.Text = My.Resources.InstructionsMultiplication
        HasAnswerBank = True
    End Sub

    Public Overrides Function Clone() As Object
        Dim clonedElement As AdvancedMultiplication

        ' MemberwiseClone is shallow, so reference members would still be shared with the original
        ' until they are replaced below.
        clonedElement = CType(MemberwiseClone(), AdvancedMultiplication)
        clonedElement = CType(Me.Clone(clonedElement), AdvancedMultiplication)

        ' NumberSet, Multiplicand and Multiplier are cloned so that editing the copy's numbers or
        ' settings leaves the original untouched.
        clonedElement.NumberSet = CType(NumberSet.Clone, MyMath.NumberSet)

        clonedElement.Multiplicand = CType(Multiplicand.Clone, MultiplicandProperties)
        clonedElement.Multiplier = CType(Multiplier.Clone, MultiplierProperties)

        Return clonedElement
    End Function
#End Region

#Region "Generate New Data"

    ''' <summary>
    ''' Any previous groups are discarded, so existing exercises are lost on regeneration.
    ''' </summary>
    Public Overrides Sub GenerateNewData()
        'First clear all the groups
        NumberSet.Groups.Clear()

        'Now add the appropriate number of groups with the appropriate number of digits
        Dim exercise As Integer
        ' Each group gets two empty numbers that are filled in afterwards, for example 10
        ' exercises give 10 groups of 2 numbers. A count of 0 leaves the set empty.
        For exercise = 0 To NumberOfExercises - 1
            Dim group As New MyMath.NumberGroup
            Dim number As New MyMath.Number
            group.Numbers.Add(number)

            number = New MyMath.Number
            group.Numbers.Add(number)

            NumberSet.Groups.Add(group)
        Next

        ' Fills every group's pair from the two ranges and distributions and returns how many
        ' generated pairs were duplicates.
        DuplicateCount = NumberSet.GenerateNumberPairs2(Multiplicand.RangeLow, Multiplicand.RangeHigh, Multiplicand.Distribution, Multiplier.RangeLow, Multiplier.RangeHigh, Multiplier.Distribution)

        ' ShowDuplicates is only ever raised here, never reset to False, so a clean regeneration
        ' does not hide an earlier warning.
        If DuplicateCount > 0 Then ShowDuplicates = True
    End Sub

#End Region

#Region "Set Properties"

    'Add a number to the number collection for each exercise
    Public Overrides Sub CreateExercises()
        ' Items is rebuilt from scratch so its positions match the group indices stored in
        ' ExerciseIndex.
        Items.Clear()

        Dim exerciseCount As Integer
        For exerciseCount = 0 To NumberSet.Groups.Count - 1
            Dim exercise As New AdvancedMultiplicationExercise(NumberSet.Groups(exerciseCount))
            ' The solution is computed when the exercise is created, so the number values must be
            ' final before this runs.
            exercise.CalculateSolution()
            ' EditItem later uses this index to find the matching answer bank entry.
            exercise.ExerciseIndex = exerciseCount
            Items.Add(exercise)
        Next

    End Sub

    ''' <summary>
    ''' Both decimal-count arrays are produced once and then indexed per group through
    ''' GetDecimalCounter.
    ''' </summary>
    Public Overrides Sub SetDecimalPlaces()
        'Get decimal place counts
        Dim multiplicandDecimalCount() As Integer = MyMath.Utilities.GetDecimalPlaces(Multiplicand.Decimals, 100)
        Dim multiplierDecimalCount() As Integer = MyMath.Utilities.GetDecimalPlaces(Multiplier.Decimals, 100)

        Dim group As MyMath.NumberGroup
        For Each group In Me.NumberSet.Groups
            If Currency = False Then
                'Not currency, set the decimal places
                group.Numbers(0).DecimalPlaces = multiplicandDecimalCount(MyMath.Utilities.GetDecimalCounter)
            Else
                'Currency so decimal places is 2
                group.Numbers(0).DecimalPlaces = 2
            End If

            ' The multiplier always takes its own decimal setting, whatever the Currency flag is.
            group.Numbers(1).DecimalPlaces = multiplierDecimalCount(MyMath.Utilities.GetDecimalCounter)
        Next

    End Sub

    Public Overrides Sub SetRounding()
        Dim group As MyMath.NumberGroup
        ' ModifiedValue is always recomputed from GeneratedValue, so repeated calls never compound
        ' rounding.
        For Each group In NumberSet.Groups
            'Multiplicand
            If Multiplicand.Round = True Then
                'We're rounding so set the modifed value to the rounded value
                group.Numbers(0).ModifiedValue = MyMath.Utilities.RoundToHighestValue(group.Numbers(0).GeneratedValue)
                group.Numbers(0).Rounded = True
            Else
                group.Numbers(0).ModifiedValue = group.Numbers(0).GeneratedValue
                group.Numbers(0).Rounded = False
            End If

            'Multiplier
            If Multiplier.Round = True Then
                'We're rounding so set the modifed value to the rounded value
                group.Numbers(1).ModifiedValue = MyMath.Utilities.RoundToHighestValue(group.Numbers(1).GeneratedValue)
                group.Numbers(1).Rounded = True
            Else
                group.Numbers(1).ModifiedValue = group.Numbers(1).GeneratedValue
                group.Numbers(1).Rounded = False
            End If
        Next
    End Sub

    ''' <summary>
    ''' Both branches pad decimals and differ only in the Currency flag given to number 0.
    ''' </summary>
    Public Overrides Sub SetFormatting()
        Dim group As MyMath.NumberGroup

        For Each group In Me.NumberSet.Groups
            If Currency = False Then
                'If not currency then both numbers have decimal padding
                group.Numbers(0).DecimalPadding = True
                group.Numbers(0).Currency = False
                group.Numbers(0).SetDecimalFormatting()
            Else
                group.Numbers(0).DecimalPadding = True
                group.Numbers(0).Currency = True
                group.Numbers(0).SetDecimalFormatting()
            End If

            ' The multiplier is never formatted as currency.
            group.Numbers(1).DecimalPadding = True
            group.Numbers(1).Currency = False
            group.Numbers(1).SetDecimalFormatting()
        Next
    End Sub
#End Region

#Region "XML"
    ''' <summary>
    ''' Writes General, Multiplicand, Multiplier, then base properties, then an Exercises element.
    ''' ReadElement expects this same layout.
    ''' </summary>
    Public Overrides Function WriteElement(ByVal writer As System.Xml.XmlTextWriter) As XmlTextWriter
        If writer Is Nothing Then Throw New System.ArgumentNullException("writer")

        writer.WriteStartElement(ElementName, "http://www.zallalor.com")

        'Write my own properties
        writer = XmlUtilities.WriteProperties(writer, Me, "General")

        'Write the Keys
        XmlUtilities.WriteProperties(writer, Multiplicand, "Multiplicand")
        ' The return values are not reassigned here, unlike the General call, so these calls rely
        ' on writing into the same writer instance.
        XmlUtilities.WriteProperties(writer, Multiplier, "Multiplier")

        'Call base class to write its own properties
        writer = MyBase.WriteElement(writer)

        'Create the exercise collection. I'm not using a DictionaryItem here since the nodes content
        'isn't  a key-value pair, instead the value is contained in the node itself.
        writer.WriteStartElement("Exercises", "http://www.zallalor.com")

        'Local variables
        Dim exercise As AdvancedMultiplicationExercise

        'Write the exercises
        Dim myItem As Items.Item
        ' Every item is cast to AdvancedMultiplicationExercise, so Items must contain only that
        ' type at this point.
        For Each myItem In Items
            exercise = CType(myItem, AdvancedMultiplicationExercise)
            writer = exercise.WriteXml(writer)
        Next

        ' The two end calls close Exercises and then the element opened at the top, keeping the
        ' XML nesting balanced.
        writer.WriteEndElement() 'Exercises

        writer.WriteEndElement() 'ElementName

        Return writer
    End Function

    ''' <summary>
    ''' Same settings as WriteElement but without the Exercises block, so only options are saved.
    ''' </summary>
    Public Overrides Function WriteOptions(ByVal writer As System.Xml.XmlTextWriter) As XmlTextWriter
        If writer Is Nothing Then Throw New System.ArgumentNullException("writer")

        'Write my own properties
        writer = XmlUtilities.WriteProperties(writer, Me, "General")

        'Write the Keys
        XmlUtilities.WriteProperties(writer, Multiplicand, "Multiplicand")
        XmlUtilities.WriteProperties(writer, Multiplier, "Multiplier")

        'Call base class to write its own properties
        writer = MyBase.WriteOptions(writer)

        Return writer
    End Function

    ''' <summary>
    ''' A missing iterator leaves the element unchanged instead of raising an error, unlike the
    ''' Write methods.
    ''' </summary>
    Public Overrides Sub ReadElement(ByVal iterator As XPathNodeIterator)
        If iterator Is Nothing Then Exit Sub

        'Read in my properties
        XmlUtilities.ReadProperties(iterator, Me, "General", "MyProperties")

        'Read in the Keys
        XmlUtilities.ReadProperties(iterator, Multiplicand, "Multiplicand", "MultiplicandProperties")
        XmlUtilities.ReadProperties(iterator, Multiplier, "Multiplier", "MultiplierProperties")

        ' Base properties are read after this element's own, mirroring the write order.
        MyBase.ReadElement(iterator)

        'Read in the exercises
        'Move to the element and then select the exercises. Note that SelectChildren won't work
        'with the SelectDescendants method.
        Dim exercisesIterator As XPathNodeIterator
        ' Finds the first Exercises element anywhere below the current node. Its element children
        ' each describe one number group.
        exercisesIterator = iterator.Current.SelectDescendants("Exercises", "http://www.zallalor.com", True)
        exercisesIterator.MoveNext()
        exercisesIterator = exercisesIterator.Current.SelectChildren(XPathNodeType.Element)
        If exercisesIterator.Count > 0 Then
            Do While exercisesIterator.MoveNext
                Dim group As New MyMath.NumberGroup
                Dim number As MyMath.Number
                Dim valueIterator As XPathNodeIterator
                ' Each child element of an exercise node becomes one MyMath.Number, so an exercise
                ' with two value elements rebuilds a multiplicand and a multiplier.
                valueIterator = exercisesIterator.Current.SelectChildren(XPathNodeType.Element)
                Do While valueIterator.MoveNext
                    number = New MyMath.Number

                    ' Attribute order matters: the first attribute is read as the generated value
                    ' and the second as the decimal places, both parsed with invariant culture.
                    valueIterator.Current.MoveToFirstAttribute()
                    number.GeneratedValue = Long.Parse(valueIterator.Current.Value, Globalization.CultureInfo.InvariantCulture)

                    valueIterator.Current.MoveToNextAttribute()
                    number.DecimalPlaces = Integer.Parse(valueIterator.Current.Value, Globalization.CultureInfo.InvariantCulture)

                    'Add it to the group
                    group.Numbers.Add(number)

                    ' Moves the navigator back from the attribute to its element so that the
                    ' iterator's next MoveNext steps to the following sibling.
                    valueIterator.Current.MoveToParent()
                Loop

                ' Groups are appended to whatever NumberSet already holds.
                NumberSet.Groups.Add(group)
            Loop
        End If

    End Sub

    ''' <summary>
    ''' Reads the same blocks that WriteOptions writes, in the same order.
    ''' </summary>
    Public Overrides Sub ReadOptions(ByVal iterator As XPathNodeIterator)
        If iterator Is Nothing Then Exit Sub

        'Read in my properties ("MyProperties tells XmlUtilities to apply the properteis to ME." *see XmlUtilities*)
        XmlUtilities.ReadProperties(iterator, Me, "General", "MyProperties")

        'Read in the Keys
        XmlUtilities.ReadProperties(iterator, Multiplicand, "Multiplicand", "MultiplicandProperties")
        XmlUtilities.ReadProperties(iterator, Multiplier, "Multiplier", "MultiplierProperties")

        MyBase.ReadOptions(iterator)

    End Sub


#End Region

#Region "EditItem"
    ''' <summary>
    ''' Returns True only when the item is an AdvancedMultiplicationExercise whose Edit reports a
    ''' change. Any other item, or Nothing, gives False.
    ''' </summary>
    Public Overrides Function EditItem(ByVal item As Items.Item) As Boolean
        Dim retVal As Boolean

        If item Is Nothing Then Return False

        'Check the type of exercise
        If item.ItemType = Enumerations.ItemTypeEnumeration.Exercise Then
            Dim exercise As AdvancedMultiplicationExercise = TryCast(item, AdvancedMultiplicationExercise)
            If exercise Is Nothing Then Return False
            If exercise.Edit Then
                'Exercise was edited, change the answer bank
                AnswerBank.ChangeAnswerBank(exercise.ExerciseIndex, exercise.NumberGroup.Solution.FormattedValue)
                retVal = True
            End If
        End If

        Return retVal
    End Function
#End Region


End Class
