Imports System.Globalization
Imports System.Xml
Imports System.Xml.XPath
Imports VisualHint.SmartPropertyGrid
Imports ZallaLor.MathResourceStudio5.Enumerations
Imports ZallaLor.MathResourceStudio5.MyCollections

''' <summary>
''' Number generation, property rows and saved data shared by the basic operation sets (BasicAddition,
''' BasicSubtraction, BasicMultiplication, BasicDivision and their variants). Every group of the
''' number set holds two numbers: index 0 is the first value and index 1 the second.
''' </summary>
Friend NotInheritable Class BasicOperationsSupport

    Private Sub New()
    End Sub

    ''' <summary>
    ''' Gives target exactly count groups of two new numbers, dropping the old ones.
    ''' </summary>
    Public Shared Sub CreateGroups(ByVal target As NumberSet, ByVal count As Integer)
        target.Groups.Clear()
        For i As Integer = 0 To count - 1
            Dim group As New NumberGroup
            group.Numbers.Add(New Number)
            group.Numbers.Add(New Number)
            target.Groups.Add(group)
        Next
    End Sub

    ''' <summary>
    ''' Draws both numbers of every group from their ranges until the pair passes isValid and
    ''' matches no earlier group, with up to 1001 draws per group. A group that finds only valid
    ''' duplicates keeps the last valid pair and is counted in the result; a group that finds no
    ''' valid pair at all keeps its last draw, which the caller may correct.
    ''' </summary>
    ''' <returns>The number of groups left as duplicates.</returns>
    Public Shared Function GeneratePairs(ByVal target As NumberSet, _
        ByVal low1 As Long, ByVal high1 As Long, ByVal distribution1 As DistributionEnumeration, _
        ByVal low2 As Long, ByVal high2 As Long, ByVal distribution2 As DistributionEnumeration, _
        ByVal isValid As Func(Of Long, Long, Boolean)) As Integer

        Dim duplicates As Integer
        Dim groupIndex As Integer

        low1 = NumberSet.CheckMinValue(low1, high1)
        low2 = NumberSet.CheckMinValue(low2, high2)
        Dim ranges1 As TCollection(Of DigitRange) = Utilities.SetRanges(low1, high1)
        Dim ranges2 As TCollection(Of DigitRange) = Utilities.SetRanges(low2, high2)

        For Each group As NumberGroup In target.Groups
            Dim first As Number = group.Numbers(0)
            Dim second As Number = group.Numbers(1)
            Dim done As Boolean = False
            Dim validFound As Boolean = False
            Dim valid1, valid2 As Long

            For attempt As Integer = 0 To 1000
                first.GeneratedValue = Utilities.GetRandomLong(low1, high1, distribution1, ranges1)
                second.GeneratedValue = Utilities.GetRandomLong(low2, high2, distribution2, ranges2)
                If isValid(first.GeneratedValue, second.GeneratedValue) Then
                    If Not target.CheckForDuplicates(groupIndex, group) Then
                        done = True
                        Exit For
                    End If
                    validFound = True
                    valid1 = first.GeneratedValue
                    valid2 = second.GeneratedValue
                End If
            Next

            If Not done AndAlso validFound Then
                first.GeneratedValue = valid1
                second.GeneratedValue = valid2
                duplicates += 1
            End If
            groupIndex += 1
        Next

        Return duplicates
    End Function

    ''' <summary>
    ''' Draws one value n per group and stores it as both numbers (n + n), with up to 1001 draws
    ''' to avoid an earlier group's value.
    ''' </summary>
    ''' <returns>The number of groups left as duplicates.</returns>
    Public Shared Function GenerateDoubles(ByVal target As NumberSet, ByVal low As Long, ByVal high As Long, ByVal distribution As DistributionEnumeration) As Integer
        Dim duplicates As Integer
        Dim groupIndex As Integer

        low = NumberSet.CheckMinValue(low, high)
        Dim ranges As TCollection(Of DigitRange) = Utilities.SetRanges(low, high)

        For Each group As NumberGroup In target.Groups
            Dim done As Boolean = False
            For attempt As Integer = 0 To 1000
                group.Numbers(0).GeneratedValue = Utilities.GetRandomLong(low, high, distribution, ranges)
                group.Numbers(1).GeneratedValue = group.Numbers(0).GeneratedValue
                If Not target.CheckForDuplicates(groupIndex, group) Then
                    done = True
                    Exit For
                End If
            Next
            If Not done Then duplicates += 1
            groupIndex += 1
        Next

        Return duplicates
    End Function

    ''' <summary>
    ''' True when adding the two non-negative numbers carries in some column, e.g. 38 + 45 (8 + 5
    ''' is 13). The first carry always comes from a column whose own digits reach 10.
    ''' </summary>
    Public Shared Function NeedsCarrying(ByVal addend1 As Long, ByVal addend2 As Long) As Boolean
        If addend1 < 0 OrElse addend2 < 0 Then Return False
        Do While addend1 > 0 AndAlso addend2 > 0
            If (addend1 Mod 10) + (addend2 Mod 10) >= 10 Then Return True
            addend1 \= 10
            addend2 \= 10
        Loop
        Return False
    End Function

    ''' <summary>
    ''' True when subtracting needs a borrow in some column and the difference is not negative,
    ''' e.g. 52 - 17 (2 is less than 7). The first borrow always comes from a column whose minuend
    ''' digit is the smaller.
    ''' </summary>
    Public Shared Function NeedsBorrowing(ByVal minuend As Long, ByVal subtrahend As Long) As Boolean
        If subtrahend < 0 OrElse minuend < subtrahend Then Return False
        Do While subtrahend > 0
            If (minuend Mod 10) < (subtrahend Mod 10) Then Return True
            minuend \= 10
            subtrahend \= 10
        Loop
        Return False
    End Function

    ''' <summary>
    ''' Adds the Range High, Range Low and Distribution rows of one operand's settings. The operand
    ''' must have RangeHigh, RangeLow and Distribution properties; limit is the bound of its range
    ''' validators, quoted in the comments.
    ''' </summary>
    Public Shared Sub AppendOperandProperties(ByVal propGrid As PropertyGrid, ByVal categoryEnum As PropertyEnumerator, ByVal subcategoryName As String, ByVal operand As Object, ByVal limit As Long)
        If propGrid Is Nothing Then Throw New ArgumentNullException("propGrid")

        Dim subcategory As PropertyEnumerator = Nothing
        Dim prop As PropertyEnumerator = Nothing
        Dim validValues As String = (-limit).ToString("N0", Globalization.CultureInfo.CurrentCulture) & " to " & _
                                    limit.ToString("N0", Globalization.CultureInfo.CurrentCulture)

        subcategory = propGrid.AppendSubCategory(categoryEnum, 1, subcategoryName)

        prop = propGrid.AppendProperty(subcategory, 1, "Range High", operand, "RangeHigh", "")
        prop.Property.Comment = "Sets the high end of the value range. Valid values: " & validValues
        prop.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate

        prop = propGrid.AppendProperty(subcategory, 1, "Range Low", operand, "RangeLow", "")
        prop.Property.Comment = "Sets the low end of the value range. Valid values: " & validValues
        prop.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate

        prop = propGrid.AppendProperty(subcategory, 3, "Distribution", operand, "Distribution", "")
        prop.Property.Feel = propGrid.GetRegisteredFeel("radiobutton")
        prop.Property.Value.Look = New PropertyRadioButtonLook
        prop.Property.HeightMultiplier = prop.Property.Value.GetDisplayedValues.Length
        prop.Property.Comment = "Determines whether numbers have a normal or balanced distribution of values across the selected range."
        prop.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate
    End Sub

    ''' <summary>
    ''' Writes an Exercises element with one exercise element per item (its numbers), then a
    ''' HiddenValues element with the value each exercise hides, in item order. ReadExercises
    ''' reads both back.
    ''' </summary>
    Public Shared Function WriteExercises(ByVal writer As XmlTextWriter, ByVal exerciseSet As BasicOperations) As XmlTextWriter
        writer.WriteStartElement("Exercises", "http://www.zallalor.com")
        For Each exercise As BasicOperationsExercise In exerciseSet.Items
            writer = exercise.WriteXml(writer)
        Next
        writer.WriteEndElement()

        ' Taken from the exercises rather than from HiddenValues, which a cloned set shares with
        ' its original.
        writer.WriteStartElement("HiddenValues", "http://www.zallalor.com")
        For Each exercise As BasicOperationsExercise In exerciseSet.Items
            writer.WriteStartElement("hiddenValue")
            writer.WriteAttributeString("value", exercise.HiddenValue.ToString(CultureInfo.InvariantCulture))
            writer.WriteEndElement()
        Next
        writer.WriteEndElement()

        Return writer
    End Function

    ''' <summary>
    ''' Adds one number group per saved exercise to NumberSet and fills HiddenValues, so that
    ''' SetupAfterOpen rebuilds the exercises as they were saved.
    ''' </summary>
    Public Shared Sub ReadExercises(ByVal iterator As XPathNodeIterator, ByVal exerciseSet As BasicOperations)
        Dim exercisesIterator As XPathNodeIterator = iterator.Current.SelectDescendants("Exercises", "http://www.zallalor.com", True)
        If exercisesIterator.MoveNext() Then
            Dim exerciseIterator As XPathNodeIterator = exercisesIterator.Current.SelectChildren(XPathNodeType.Element)
            Do While exerciseIterator.MoveNext()
                Dim group As New NumberGroup
                Dim numberIterator As XPathNodeIterator = exerciseIterator.Current.SelectChildren(XPathNodeType.Element)
                Do While numberIterator.MoveNext()
                    Dim number As New Number
                    number.GeneratedValue = Long.Parse(numberIterator.Current.GetAttribute("value", String.Empty), CultureInfo.InvariantCulture)
                    number.DecimalPlaces = Integer.Parse(numberIterator.Current.GetAttribute("decimalPlaces", String.Empty), CultureInfo.InvariantCulture)
                    group.Numbers.Add(number)
                Loop
                exerciseSet.NumberSet.Groups.Add(group)
            Loop
        End If

        exerciseSet.HiddenValues.Clear()
        Dim hiddenValuesIterator As XPathNodeIterator = iterator.Current.SelectDescendants("HiddenValues", "http://www.zallalor.com", True)
        If hiddenValuesIterator.MoveNext() Then
            Dim hiddenValueIterator As XPathNodeIterator = hiddenValuesIterator.Current.SelectChildren(XPathNodeType.Element)
            Do While hiddenValueIterator.MoveNext()
                exerciseSet.HiddenValues.Add(Integer.Parse(hiddenValueIterator.Current.GetAttribute("value", String.Empty), CultureInfo.InvariantCulture))
            Loop
        End If
    End Sub

    ''' <summary>
    ''' Makes exerciseSet's NumberSet hold the number groups of its own exercises. A cloned set
    ''' calls this, so its exercises and NumberSet share groups (as after CreateExercises) and
    ''' share none with the original set.
    ''' </summary>
    Public Shared Sub TakeNumberSetFromItems(ByVal exerciseSet As BasicOperations)
        Dim numbers As New NumberSet
        For Each exercise As BasicOperationsExercise In exerciseSet.Items
            numbers.Groups.Add(exercise.NumberGroup)
        Next
        exerciseSet.NumberSet = numbers
    End Sub

    ''' <summary>
    ''' Shows BasicAdditionEditor with the exercise's two numbers under the given captions. On OK
    ''' the numbers take the typed values (an empty box stores zero) and the solution is worked
    ''' out again. A zero second number is refused when secondMayBeZero is False (a divisor).
    ''' </summary>
    ''' <returns>True only when the numbers were changed.</returns>
    Public Shared Function EditNumbers(ByVal exercise As BasicOperationsExercise, ByVal caption1 As String, ByVal caption2 As String, ByVal secondMayBeZero As Boolean) As Boolean
        Dim values(1) As Decimal

        Using editor As New BasicAdditionEditor
            editor.GroupBox1.Text = exercise.ExerciseNumber.Text
            editor.Label1.Text = caption1
            editor.Label2.Text = caption2
            For i As Integer = 0 To 1
                editor.TextBoxArray(i).Text = exercise.NumberGroup.Numbers(i).DecimalValue.ToString(CultureInfo.CurrentCulture)
                editor.TextBoxArray(i).Enabled = True
            Next

            If editor.ShowDialog() <> DialogResult.OK Then Return False

            For i As Integer = 0 To 1
                If editor.TextBoxArray(i).Text <> String.Empty Then
                    values(i) = Decimal.Parse(editor.TextBoxArray(i).Text, CultureInfo.CurrentCulture)
                End If
            Next
        End Using

        If Not secondMayBeZero AndAlso values(1) = 0 Then
            Utilities.ShowWarningMessage("The divisor cannot be zero.")
            Return False
        End If

        For i As Integer = 0 To 1
            Dim number As Number = exercise.NumberGroup.Numbers(i)
            number.DecimalPlaces = Utilities.GetNumberOfDecimalPlaces(values(i))
            number.GeneratedValue = Utilities.RemoveDecimals(values(i))
            number.ModifiedValue = number.GeneratedValue
            number.SetDecimalFormatting()
        Next
        exercise.CalculateSolution()

        Return True
    End Function

End Class
