' Builds an advanced division worksheet in which each exercise is a dividend and divisor pair held
' as a NumberGroup in NumberSet. GenerateNewData creates empty pairs and fills them with random
' values from the Dividend and Divisor settings. SetRounding and SetFormatting then derive display
' values from the stored generated values, and CreateExercises wraps each group in an exercise
' object whose index matches its group position. WriteElement and ReadElement save and restore the
' settings and the generated numbers in the same section order. EditItem pushes a hand-edited
' solution back into the answer bank.
Imports ZallaLor.MathResourceStudio5.Enumerations
Imports System.Xml.XPath
Imports ZallaLor.MathResourceStudio5.Items
Imports VisualHint.SmartPropertyGrid
Imports ZallaLor.MathResourceStudio5.MyMath
Imports ZallaLor.MathResourceStudio5.MyCollections

Public Class AdvancedDivisionNoRemainders
  Inherits AdvancedOperations

  Private _dividend As New NoRemaindersDividendProperties
  Private _divisor As New NoRemaindersDivisorProperties

  Public Property Dividend() As NoRemaindersDividendProperties
    Get
      Return _dividend
    End Get
    Set(ByVal value As NoRemaindersDividendProperties)
      _dividend = value
    End Set
  End Property

  Public Property Divisor() As NoRemaindersDivisorProperties
    Get
      Return _divisor
    End Get
    Set(ByVal value As NoRemaindersDivisorProperties)
      _divisor = value
    End Set
  End Property

  ''' <summary>
  ''' Builds the grid from the base class's secondary category, then the Dividend and Divisor
  ''' subcategories, then the base class's final rows. That call order sets the order of rows shown.
  ''' </summary>
  Public Overrides Sub GetProperties(ByVal propGrid As PropertyGrid)
    If propGrid Is Nothing Then Throw New ArgumentNullException("propGrid")
    Dim categoryEnum As PropertyEnumerator = Nothing

    categoryEnum = MyBase.GetSecondaryProperties(propGrid)
    Me.Dividend.GetProperties(propGrid, categoryEnum, "Dividend")
    Me.Divisor.GetProperties(propGrid, categoryEnum, "Divisor")
    MyBase.GetFinalProperties(propGrid)
  End Sub

  Public Sub New()
    ElementName = "AdvancedDivisionNoRemainders"
    Name = "Advanced Division - No Remainders"
    Instructions.Text = My.Resources.InstructionsDivision
    HasAnswerBank = True
  End Sub

  Public Overrides Sub GenerateNewData()
    'Forces ShowDuplicates to True if DuplicateCount > 0
    'Has to be coded for specific exercise type.
    NumberSet.Groups.Clear()
    ' Each group gets exactly two Numbers. Index 0 is the dividend and index 1 is the divisor,
    ' which every later method relies on.
    For i As Integer = 0 To NumberOfExercises - 1
      Dim pair As New NumberGroup
      Dim number As New Number
      pair.Numbers.Add(number)
      number = New Number
      pair.Numbers.Add(number)
      NumberSet.Groups.Add(pair)
    Next
    'Ensure that a divisor is always at least 1, otherwise an attempt to divide by 0 will crash the method.
    'However, if a divisor is set to 1 it will give the dividend as the answer.
    GenerateNumberPairs()
    If Me.DuplicateCount > 0 Then Me.ShowDuplicates = True
  End Sub

  ''' <summary>
  ''' Resets DuplicateCount, then fills every existing group in place. If the low bound is ever
  ''' zero, a generated zero is replaced by 1 on either side.
  ''' </summary>
  Private Sub GenerateNumberPairs()
    Dim dividendRanges As TCollection(Of DigitRange)
    Dim divisorRanges As TCollection(Of DigitRange)
    Dim dividendLow As Int64 = Me.Dividend.RangeLow
    Dim divisorLow As Int64 = Me.Divisor.RangeLow
    Dim dividendHigh As Int64 = Me.Dividend.RangeHigh
    Dim divisorHigh As Int64 = (Me.Divisor.RangeHigh)
    Dim dividendDistribution As Enumerations.DistributionEnumeration = Me.Dividend.Distribution
    Dim divisorDistribution As Enumerations.DistributionEnumeration = Me.Divisor.Distribution
    Me.DuplicateCount = 0

    ' CheckMinValue runs before SetRanges, so the digit ranges are built from the adjusted low
    ' bounds.
    dividendLow = NumberSet.CheckMinValue(dividendLow, dividendHigh)
    divisorLow = NumberSet.CheckMinValue(divisorLow, divisorHigh)
    dividendRanges = Utilities.SetRanges(dividendLow, dividendHigh)
    divisorRanges = Utilities.SetRanges(divisorLow, divisorHigh)
    ' exerciseCount starts at 0 and counts the groups already filled, which is passed so the
    ' duplicate check can compare the current pair against them.
    Dim exerciseCount As Integer
    For Each item As NumberGroup In NumberSet.Groups
      Dim dividend As Number = item.Numbers(0)
      Dim divisor As Number = item.Numbers(1)
      Dim attemptCount As Integer = 0
      ' Draws new pairs until CheckForDuplicates returns False, for at most 1001 attempts with
      ' attemptCount 0 to 1000. If the attempt at count 1000 still fails, DuplicateCount rises by
      ' one, the count becomes 1001, the loop ends and that last pair is kept.
      Do
        dividend.GeneratedValue = Utilities.GetRandomLong(dividendLow, dividendHigh, dividendDistribution, dividendRanges)
        divisor.GeneratedValue = Utilities.GetRandomLong(divisorLow, divisorHigh, divisorDistribution, divisorRanges)
        If dividend.GeneratedValue = 0 Then dividend.GeneratedValue = 1
        If divisor.GeneratedValue = 0 Then divisor.GeneratedValue = 1
        If NumberSet.CheckForDuplicates(exerciseCount, item) = False Then
          Exit Do
        End If
        If attemptCount = 1000 Then DuplicateCount += 1
        attemptCount += 1
      Loop Until attemptCount > 1000
      exerciseCount += 1
    Next
    If Me.DuplicateCount > 0 Then Me.ShowDuplicates = True
  End Sub


  ''' <summary>
  ''' Rebuilds Items from NumberSet.Groups. The ExerciseIndex set here is the position EditItem
  ''' later uses to update the answer bank.
  ''' </summary>
  Public Overrides Sub CreateExercises()
    'Creates a single exercise object for each group.
    'Has to be coded for specific exercise type.
    Items.Clear()
    For i As Integer = 0 To NumberSet.Groups.Count - 1
      Dim item As New AdvancedDivisionNoRemaindersExercise(NumberSet.Groups(i))
      item.CalculateSolution()
      item.ExerciseIndex = i
      Items.Add(item)
    Next
  End Sub

  Public Overrides Sub SetDecimalPlaces()

  End Sub

  ''' <summary>
  ''' ModifiedValue is always recomputed from GeneratedValue, so toggling Round on and off restores
  ''' the generated number without regenerating.
  ''' </summary>
  Public Overrides Sub SetRounding()
    'Rounds each number down to its highest value when rounding is selected.
    For Each pair As NumberGroup In NumberSet.Groups

      'Handle dividend.
      If Me.Dividend.Round Then
        pair.Numbers(0).ModifiedValue = Utilities.RoundToHighestValue(pair.Numbers(0).GeneratedValue)
        pair.Numbers(0).Rounded = True
      Else
        pair.Numbers(0).ModifiedValue = pair.Numbers(0).GeneratedValue
        pair.Numbers(0).Rounded = False
      End If

      'Handle divisor.
      If Me.Divisor.Round Then
        pair.Numbers(1).ModifiedValue = Utilities.RoundToHighestValue(pair.Numbers(1).GeneratedValue)
        pair.Numbers(1).Rounded = True
      Else
        pair.Numbers(1).ModifiedValue = pair.Numbers(1).GeneratedValue
        pair.Numbers(1).Rounded = False
      End If

    Next
  End Sub

  Public Overrides Sub SetFormatting()
    For Each pair As NumberGroup In NumberSet.Groups
      Dim number1 As Number = pair.Numbers(0)
      Dim number2 As Number = pair.Numbers(1)

      ' DecimalPadding and Currency are set before SetDecimalFormatting so that the call formats
      ' with these settings.
      number1.DecimalPadding = True
      number1.Currency = False
      number1.SetDecimalFormatting()

      number2.DecimalPadding = True
      number2.Currency = False
      number2.SetDecimalFormatting()
    Next
  End Sub

  ''' <summary>
  ''' Writes an element named by ElementName holding the General, Dividend and Divisor property
  ''' sections, then the base content, then an Exercises wrapper with one child per item. The two
  ''' final WriteEndElement calls close Exercises and then the outer element.
  ''' </summary>
  Public Overrides Function WriteElement(ByVal writer As System.Xml.XmlTextWriter) As System.Xml.XmlTextWriter
    If writer Is Nothing Then Throw New ArgumentNullException("writer")
    Dim xmlWriter As System.Xml.XmlTextWriter

    xmlWriter = writer

    xmlWriter.WriteStartElement(Me.ElementName, XmlUtilities.XmlSchemaURI)

    xmlWriter = XmlUtilities.WriteProperties(xmlWriter, Me, "General")
    XmlUtilities.WriteProperties(xmlWriter, Me.Dividend, "Dividend")
    XmlUtilities.WriteProperties(xmlWriter, Me.Divisor, "Divisor")

    xmlWriter = MyBase.WriteElement(xmlWriter)

    xmlWriter.WriteStartElement("Exercises", XmlUtilities.XmlSchemaURI)

    Dim exercise As AdvancedDivisionNoRemaindersExercise

    For Each exercise In Me.Items
      xmlWriter = exercise.WriteXml(xmlWriter)
    Next

    xmlWriter.WriteEndElement()
    xmlWriter.WriteEndElement()

    Return xmlWriter
  End Function

  Public Overrides Function WriteOptions(ByVal writer As System.Xml.XmlTextWriter) As System.Xml.XmlTextWriter
    If writer Is Nothing Then Throw New ArgumentNullException("writer")
    Dim xmlWriter As System.Xml.XmlTextWriter

    xmlWriter = writer
    xmlWriter = XmlUtilities.WriteProperties(xmlWriter, Me, "General")
    XmlUtilities.WriteProperties(xmlWriter, Me.Dividend, "Dividend")
    XmlUtilities.WriteProperties(xmlWriter, Me.Divisor, "Divisor")

    xmlWriter = MyBase.WriteOptions(xmlWriter)

    Return xmlWriter
  End Function

  ''' <summary>
  ''' Reads the property sections under the same names WriteElement uses, then takes the first
  ''' Exercises descendant. Each child element of Exercises becomes a NumberGroup that is appended
  ''' to the groups already in NumberSet.
  ''' </summary>
  Public Overrides Sub ReadElement(ByVal iterator As XPathNodeIterator)
    If iterator Is Nothing Then Exit Sub


    XmlUtilities.ReadProperties(iterator, Me, "General", "MyProperties")
    XmlUtilities.ReadProperties(iterator, Me.Dividend, "Dividend", "DividendProperties")
    XmlUtilities.ReadProperties(iterator, Me.Divisor, "Divisor", "DivisorProperties")

    'Call the ancestor method.
    MyBase.ReadElement(iterator)

    Dim childIter As XPathNodeIterator

    'Load the exercises into the exercise iterator.
    childIter = iterator.Current.SelectDescendants("Exercises", XmlUtilities.XmlSchemaURI, True)
    childIter.MoveNext()
    childIter = childIter.Current.SelectChildren(XPathNodeType.Element)

    If childIter.Count > 0 Then
      Do While childIter.MoveNext
        Dim numbers As XPathNodeIterator
        Dim numberGroup As New NumberGroup
        numbers = childIter.Current.SelectChildren(XPathNodeType.Element)
        Do While numbers.MoveNext
          Dim number As New Number
          ' Attributes are read by position. The first attribute is parsed as the generated Int64
          ' value and the second as the decimal places, both with the invariant culture, and a
          ' non-numeric attribute makes Parse throw.
          numbers.Current.MoveToFirstAttribute()
          number.GeneratedValue = Int64.Parse(numbers.Current.Value, System.Globalization.CultureInfo.InvariantCulture)

          numbers.Current.MoveToNextAttribute()
          number.DecimalPlaces = Integer.Parse(numbers.Current.Value, System.Globalization.CultureInfo.InvariantCulture)

          numberGroup.Numbers.Add(number)
          ' Moving back from the attribute to its element lets the next MoveNext continue with the
          ' next sibling number.
          numbers.Current.MoveToParent()
        Loop
        Me.NumberSet.Groups.Add(numberGroup)
      Loop
    End If

  End Sub

  Public Overrides Sub ReadOptions(ByVal iterator As XPathNodeIterator)
    If iterator Is Nothing Then Exit Sub
    XmlUtilities.ReadProperties(iterator, Me, "General", "MyProperties")
    XmlUtilities.ReadProperties(iterator, Me.Dividend, "Dividend", "DividendProperties")
    XmlUtilities.ReadProperties(iterator, Me.Divisor, "Divisor", "DivisorProperties")

    MyBase.ReadOptions(iterator)
  End Sub

  ''' <summary>
  ''' Returns True only when the item is an exercise of this type and its Edit call returns True. In
  ''' that case the answer-bank entry at the exercise's index takes the new formatted solution.
  ''' </summary>
  Public Overrides Function EditItem(ByVal item As Items.Item) As Boolean
    If Not item Is Nothing AndAlso item.ItemType = ItemTypeEnumeration.Exercise Then
      Dim exercise As AdvancedDivisionNoRemaindersExercise = TryCast(item, AdvancedDivisionNoRemaindersExercise)
      If Not exercise Is Nothing AndAlso exercise.Edit Then
        AnswerBank.ChangeAnswerBank(exercise.ExerciseIndex, exercise.NumberGroup.Solution.FormattedValue)
        Return True
      End If
    End If
    Return False
  End Function

  ''' <summary>
  ''' MemberwiseClone shares references, so NumberSet, Dividend and Divisor are replaced with their
  ''' own clones to keep edits to the copy off the original.
  ''' </summary>
  Public Overrides Function Clone() As Object
    Dim copy As AdvancedDivisionNoRemainders = CType(Me.MemberwiseClone(), AdvancedDivisionNoRemainders)
    copy = CType(MyBase.Clone(copy), AdvancedDivisionNoRemainders)
    copy.NumberSet = CType(Me.NumberSet.Clone, MyMath.NumberSet)
    copy.Dividend = CType(Me.Dividend.Clone, NoRemaindersDividendProperties)
    copy.Divisor = CType(Me.Divisor.Clone, NoRemaindersDivisorProperties)

    Return copy
  End Function


End Class
