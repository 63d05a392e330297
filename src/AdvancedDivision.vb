' Holds the settings for a set of division exercises and turns them into exercise items,
' property-grid rows and XML. GenerateNewData fills NumberSet with one two-number group per
' exercise: dividend at index 0 and divisor at index 1. It then draws random values for each group
' while trying to keep groups distinct. The SetDecimalPlaces, SetRounding and SetFormatting
' overrides and CreateExercises all read those groups, and the Currency flag overrides dividend
' decimals, rounding and formatting. WriteElement and ReadElement, and WriteOptions and
' ReadOptions, use the same section names, "General", "Dividend" and "Divisor", so that saved data
' can be read back.
Option Explicit On
Option Strict On

Imports System.Linq
Imports ZallaLor.MathResourceStudio5.MyMath
Imports System.Xml
Imports System.Xml.XPath
Imports VisualHint.SmartPropertyGrid
Imports ZallaLor.MathResourceStudio5.Enumerations
Imports ZallaLor.MathResourceStudio5.MyCollections

Public Class AdvancedDivision
    Inherits AdvancedOperations

    ''' <summary>
    ''' Starts as a fresh properties object, so Dividend is not Nothing on a new instance; Clone
    ''' replaces it with a copy.
    ''' </summary>
    Private _dividend As New DividendProperties
    Public Property Dividend() As DividendProperties
        Get
           Return _dividend
        End Get
        Set(ByVal value As DividendProperties)
           _dividend = value
        End Set
    End Property

    Private _divisor As New DivisorProperties
    Public Property Divisor() As DivisorProperties
        Get
           Return _divisor
        End Get
        Set(ByVal value As DivisorProperties)
           _divisor = value
        End Set
    End Property

    ''' <summary>
    ''' Defaults to three decimal places. CreateExercises ignores this value while Currency is True.
    ''' </summary>
    Private _roundAnswers As DecimalRoundingEnumeration = DecimalRoundingEnumeration.RoundTo3
    <VisualHint.SmartPropertyGrid.PropertyValueDisplayedAs("1 Decimal", "2 Decimals", "3 Decimals", "4 Decimals", "5 Decimals", "6 Decimals"), _
      System.ComponentModel.Browsable(True)> _
    Public Property RoundAnswers() As Enumerations.DecimalRoundingEnumeration
       Get
          Return _roundAnswers
       End Get
       Set(ByVal value As Enumerations.DecimalRoundingEnumeration)
          _roundAnswers = value
       End Set
    End Property

    Private _currency As Boolean
    <VisualHint.SmartPropertyGrid.PropertyValueDisplayedAs("", ""), _
       System.ComponentModel.Browsable(True)> _
    Public Property Currency() As Boolean
       Get
          Return _currency
       End Get
       Set(ByVal value As Boolean)
          _currency = value
       End Set
    End Property

    ''' <summary>
    ''' Adds Currency at position 6 and Round Answers at position 1 under the secondary group. Both
    ''' carry the ExerciseSetUpdate tag. The dividend and divisor rows follow, and the base class's
    ''' final rows come last.
    ''' </summary>
    Public Overrides Sub GetProperties(ByVal propGrid As VisualHint.SmartPropertyGrid.PropertyGrid)
        If propGrid Is Nothing Then Throw New ArgumentNullException("propGrid")

        Dim secondaryprops As PropertyEnumerator = Nothing
        Dim parentprops As PropertyEnumerator = Nothing

        secondaryprops = MyBase.GetSecondaryProperties(propGrid)

        parentprops = propGrid.AppendProperty(secondaryprops, 6, "Currency", Me, "Currency", "")
        parentprops.Property.Feel = propGrid.GetRegisteredFeel("checkbox")
        parentprops.Property.Value.Look = New VisualHint.SmartPropertyGrid.PropertyCheckboxLook
        parentprops.Property.Tag = PropertyTagEnumeration.ExerciseSetUpdate
        parentprops.Property.Comment = "Determines whether exercises are formatted as currency."

        parentprops = propGrid.AppendProperty(secondaryprops, 1, "Round Answers", Me, "RoundAnswers", "")
        parentprops.Property.Feel = propGrid.GetRegisteredFeel("list")
        parentprops.Property.Tag = PropertyTagEnumeration.ExerciseSetUpdate
        parentprops.Property.Comment = "Determines how many decimal places the answers are rounded to."

        ' Only the dividend receives the Currency flag, matching the way the other methods treat
        ' the divisor as never being currency.
        Me.Dividend.GetProperties(propGrid, secondaryprops, "Dividend", Me.Currency)
        Me.Divisor.GetProperties(propGrid, secondaryprops, "Divisor")

        MyBase.GetFinalProperties(propGrid)
    End Sub


#Region "Public Sub New()"
    Sub New()
        ElementName = "AdvancedDivision"
        Name = "Advanced Division"
        Me.Instructions.Text = My.Resources.InstructionsDivision
        Me.HasAnswerBank = True
    End Sub
#End Region

#Region "GenerateNewData()"
    ''' <summary>
    ''' Discards any existing groups and builds NumberOfExercises new ones before filling them. With
    ''' 10 exercises, GenerateNumberPairs then sees exactly 10 empty two-number groups.
    ''' </summary>
    Public Overrides Sub GenerateNewData()
        Dim index As Integer
        Dim numberGroup As NumberGroup
        Dim number As Number

        Me.NumberSet.Groups.Clear()

        ' Add 'n' groups to the NumberSet
        For index = 0 To Me.NumberOfExercises - 1
            numberGroup = New NumberGroup
            number = New Number
            numberGroup.Numbers.Add(number)
            number = New Number
            numberGroup.Numbers.Add(number)
            Me.NumberSet.Groups.Add(numberGroup)
        Next

        Me.GenerateNumberPairs()

        ' DuplicateCount is reset and counted inside GenerateNumberPairs, so this flags the set
        ' when at least one group could not be made unique.
        If Me.DuplicateCount > 0 Then ' Are there duplicates
            Me.ShowDuplicates = True
        End If
    End Sub
#End Region

#Region "Private Sub GenerateNumberPairs()"
    ''' <summary>
    ''' Fills every group with a random dividend and divisor. The digit ranges are built once per
    ''' operand and reused for every draw.
    ''' </summary>
    Private Sub GenerateNumberPairs()
        Dim rangesDividend, rangesDivisor As TCollection(Of DigitRange)
        Dim distributionDividend, distributionDivisor As DistributionEnumeration
        Dim counter As Integer
        Dim current As Integer
        Dim group As NumberGroup
        Dim number1, number2 As Number
        Dim low1, low2, high1, high2 As Long

        low1 = Me.Dividend.RangeLow
        low2 = Me.Divisor.RangeLow
        high1 = Me.Dividend.RangeHigh
        high2 = Me.Divisor.RangeHigh
        distributionDividend = Me.Dividend.Distribution
        distributionDivisor = Me.Divisor.Distribution

        Me.DuplicateCount = 0 ' Reset duplicate count

        ' The low bounds pass through CheckMinValue against their highs before the ranges are
        ' built, so both the ranges and the draws use the adjusted values.
        low1 = MyMath.NumberSet.CheckMinValue(low1, high1)
        low2 = MyMath.NumberSet.CheckMinValue(low2, high2)

        rangesDividend = Utilities.SetRanges(low1, high1)
        rangesDivisor = Utilities.SetRanges(low2, high2)

        ' current tracks the position of the group being filled, starting at 0, and is passed to
        ' the duplicate check.
        For Each group In Me.NumberSet.Groups
            number1 = group.Numbers.Item(0) ' Dividend
            number2 = group.Numbers.Item(1) ' Divisor
            
            ' Makes up to 1001 attempts, with counter running from 0 to 1000. The loop stops at
            ' the first pair the duplicate check accepts.
            For counter = 0 To 1000
                number1.GeneratedValue = Utilities.GetRandomLong(low1, high1, distributionDividend, rangesDividend)
                number2.GeneratedValue = Utilities.GetRandomLong(low2, high2, distributionDivisor, rangesDivisor)
                ' A drawn 0 becomes 1 for both operands, so the divisor handed to
                ' CalculateSolution is never zero. For example, a divisor range of 0 to 0 always
                ' yields 1.
                If number1.GeneratedValue = 0 Then
                    number1.GeneratedValue = 1
                End If
                If number2.GeneratedValue = 0 Then
                    number2.GeneratedValue = 1
                End If
                If Not NumberSet.CheckForDuplicates(current, group) Then ' Is it unique
                    Exit For
                End If
                ' This runs only when the last attempt is still a duplicate. That pair is kept and
                ' counted instead of being redrawn.
                If counter = 1000 Then ' Have we tried to get a unique number 1,000 times
                    Me.DuplicateCount += 1
                End If
            Next
            current += 1 ' Move to the next number group
        Next

        If Me.DuplicateCount > 0 Then ' Are there duplicates
            Me.ShowDuplicates = True
        End If
    End Sub
#End Region

#Region "Public Overrides Sub CreateExercises()"
    ''' <summary>
    ''' Rebuilds Items from scratch, with one exercise per number group in group order.
    ''' </summary>
    Public Overrides Sub CreateExercises()
        Dim i As Integer
        Dim exercise As AdvancedDivisionExercise

        Me.Items.Clear()

        For i = 0 To Me.NumberSet.Groups.Count - 1
            exercise = New AdvancedDivisionExercise(Me.NumberSet.Groups.Item(i))
            ' Currency answers always use RoundTo2, whatever RoundAnswers says.
            If Me.Currency Then
                exercise.RoundAnswer = Enumerations.DecimalRoundingEnumeration.RoundTo2
            Else
                exercise.RoundAnswer = Me.RoundAnswers
            End If

            ' RoundAnswer is assigned before this call, so the rounding choice is already on the
            ' exercise when its solution is calculated.
            exercise.CalculateSolution()

            ' ExerciseIndex matches the group's position. EditItem uses it to find the answer-bank
            ' entry to replace.
            exercise.ExerciseIndex = i
            Items.Add(exercise)
        Next
    End Sub
#End Region

#Region "Public Sub SetDecimalPlaces()"
    ''' <summary>
    ''' Each operand's decimal-place table is built once from its Decimals setting. Each number then
    ''' takes the entry picked by GetDecimalCounter.
    ''' </summary>
    Public Overrides Sub SetDecimalPlaces()
        Dim dividendDecimals() As Integer = Utilities.GetDecimalPlaces(Me.Dividend.Decimals, 100)
        Dim divisorDecimals() As Integer = Utilities.GetDecimalPlaces(Me.Divisor.Decimals, 100)
        Dim group As NumberGroup

        For Each group In Me.NumberSet.Groups
            If Not Me.Currency Then
                group.Numbers.Item(0).DecimalPlaces = dividendDecimals(Utilities.GetDecimalCounter)
            Else
                group.Numbers.Item(0).DecimalPlaces = 2
            End If
            group.Numbers.Item(1).DecimalPlaces = divisorDecimals(Utilities.GetDecimalCounter)
        Next
    End Sub
#End Region

#Region "Public Sub SetRounding"
    ''' <summary>
    ''' Set the appropriate members of all the Numbers to specify whether to round their values.
    ''' </summary>
    ''' <remarks></remarks>
    Public Overrides Sub SetRounding()
        Dim group As NumberGroup
        For Each group In Me.NumberSet.Groups
            If Me.Dividend.Round And Not Me.Currency Then
                group.Numbers.Item(0).ModifiedValue = Utilities.RoundToHighestValue(group.Numbers.Item(0).GeneratedValue)
                group.Numbers.Item(0).Rounded = True
            Else
                ' Unrounded numbers still get ModifiedValue copied from GeneratedValue, so
                ' ModifiedValue is set on every number after this runs.
                group.Numbers.Item(0).ModifiedValue = group.Numbers.Item(0).GeneratedValue
                group.Numbers.Item(0).Rounded = False
            End If

            If Me.Divisor.Round Then
                group.Numbers.Item(1).ModifiedValue = Utilities.RoundToHighestValue(group.Numbers.Item(1).GeneratedValue)
                group.Numbers.Item(1).Rounded = True
            Else
                group.Numbers.Item(1).ModifiedValue = group.Numbers.Item(1).GeneratedValue
                group.Numbers.Item(1).Rounded = False
            End If
        Next
    End Sub
#End Region

#Region "Public Sub SetFormatting()"
    ''' <summary>
    ''' ' Set up the number formatting.
    ''' </summary>
    ''' <remarks></remarks>
    Public Overrides Sub SetFormatting()
        Dim group As NumberGroup

        For Each group In Me.NumberSet.Groups
            If Not Me.Currency Then
                group.Numbers.Item(0).DecimalPadding = True
                group.Numbers.Item(0).Currency = False
                group.Numbers.Item(0).SetDecimalFormatting()
            Else
                group.Numbers.Item(0).DecimalPadding = True
                group.Numbers.Item(0).Currency = True
                group.Numbers.Item(0).SetDecimalFormatting()
            End If
            group.Numbers.Item(1).DecimalPadding = True
            group.Numbers.Item(1).Currency = False
            group.Numbers.Item(1).SetDecimalFormatting()
        Next
    End Sub
#End Region

#Region "Public Overrides Function WriteElement(ByVal writer As XmlTextWriter) As XmlTextWriter"
    ''' <summary>
    ''' Writes the element's start tag, then the General, Dividend and Divisor sections and the base
    ''' class's content. Each exercise follows inside an Exercises element. ReadElement expects this
    ''' layout.
    ''' </summary>
    Public Overrides Function WriteElement(ByVal writer As XmlTextWriter) As XmlTextWriter
        If writer Is Nothing Then Throw New ArgumentNullException("writer")

        Dim e As AdvancedDivisionExercise

        writer.WriteStartElement(Me.ElementName, "http://www.mathworksheets.example")
        writer = XmlUtilities.WriteProperties(writer, Me, "General")
        XmlUtilities.WriteProperties(writer, Me.Dividend, "Dividend")
        XmlUtilities.WriteProperties(writer, Me.Divisor, "Divisor")
        ' The base writes its content here, before the Exercises element. ReadElement calls the
        ' base at the same point.
        writer = MyBase.WriteElement(writer)

        ' Write the individual exercises
        writer.WriteStartElement("Exercises", "http://www.mathworksheets.example")
        For Each e In Me.Items
            writer = e.WriteXml(writer)
        Next
        writer.WriteEndElement()

        ' Closes the element opened at the top, after the Exercises element has been closed.
        writer.WriteEndElement()

        Return writer
    End Function
#End Region

#Region "Public Overrides Function WriteOptions(ByVal writer As XmlTextWriter) As XmlTextWriter"
    ''' <summary>
    ''' Writes the same three sections as WriteElement but no exercises, so ReadOptions can restore
    ''' settings without any number data.
    ''' </summary>
    Public Overrides Function WriteOptions(ByVal writer As XmlTextWriter) As XmlTextWriter
        If writer Is Nothing Then Throw New ArgumentNullException("writer")

        writer = XmlUtilities.WriteProperties(writer, Me, "General")
        XmlUtilities.WriteProperties(writer, Me.Dividend, "Dividend")
        XmlUtilities.WriteProperties(writer, Me.Divisor, "Divisor")
        writer = MyBase.WriteOptions(writer)
        Return writer
    End Function
#End Region

#Region "Public Overrides Sub ReadElement(ByVal iterator As XPathNodeIterator)"
    ''' <summary>
    ''' Does nothing when iterator is Nothing. Otherwise it restores the three property sections,
    ''' then the base data. It then appends one NumberGroup for each child element of the first
    ''' Exercises element found.
    ''' </summary>
    Public Overrides Sub ReadElement(ByVal iterator As XPathNodeIterator)
        Dim exercises As XPathNodeIterator
        Dim children As XPathNodeIterator
        Dim number As Number
        Dim numbergroup As NumberGroup

        If Not iterator Is Nothing Then
            XmlUtilities.ReadProperties(iterator, Me, "General", "MyProperties")
            XmlUtilities.ReadProperties(iterator, Me.Dividend, "Dividend", "DividendProperties")
            XmlUtilities.ReadProperties(iterator, Me.Divisor, "Divisor", "DivisorProperties")
            MyBase.ReadElement(iterator)

            ' Read in the individual numbers and create the group.
            exercises = iterator.Current.SelectDescendants("Exercises", "http://www.mathworksheets.example", True)
            exercises.MoveNext()
            ' Each child element here is one exercise. Its own child elements are that exercise's
            ' numbers, in dividend-then-divisor order.
            exercises = exercises.Current.SelectChildren(XPathNodeType.Element)
            If exercises.Count > 0 Then
                Do While exercises.MoveNext
                    numbergroup = New NumberGroup
                    children = exercises.Current.SelectChildren(XPathNodeType.Element)
                    Do While children.MoveNext
                        number = New Number
                        ' The first attribute of each number element is read as GeneratedValue and
                        ' the next as DecimalPlaces, both with invariant culture. A value that
                        ' isn't an integer makes Parse throw a FormatException.
                        children.Current.MoveToFirstAttribute()
                        number.GeneratedValue = Int64.Parse(children.Current.Value, Globalization.CultureInfo.InvariantCulture)
                        children.Current.MoveToNextAttribute()
                        number.DecimalPlaces = Integer.Parse(children.Current.Value, Globalization.CultureInfo.InvariantCulture)
                        numbergroup.Numbers.Add(number)
                        ' Returns the navigator from the attribute to its element so that the next
                        ' MoveNext on children continues among the sibling elements.
                        children.Current.MoveToParent()
                    Loop
                    Me.NumberSet.Groups.Add(numbergroup)
                Loop
            End If
        End If
    End Sub
#End Region

#Region "Public Overrides Sub ReadOptions(ByVal iterator As XPathNodeIterator)"
    ''' <summary>
    ''' Mirrors WriteOptions by reading the same three sections and then the base options. A null
    ''' iterator leaves everything unchanged.
    ''' </summary>
    Public Overrides Sub ReadOptions(ByVal iterator As XPathNodeIterator)
        If Not iterator Is Nothing Then
        XmlUtilities.ReadProperties(iterator, Me, "General", "MyProperties")
        XmlUtilities.ReadProperties(iterator, Me.Dividend, "Dividend", "DividendProperties")
        XmlUtilities.ReadProperties(iterator, Me.Divisor, "Divisor", "DivisorProperties")
        MyBase.ReadOptions(iterator)
        End If
    End Sub
#End Region

#Region "Public Overrides Function EditItem(ByVal item As Items.Item) As Boolean"
    ''' <summary>
    ''' Returns True only for an exercise item that is an AdvancedDivisionExercise and whose Edit
    ''' call returns True. In that case the answer-bank entry at its ExerciseIndex is replaced with
    ''' the new formatted solution.
    ''' </summary>
    Public Overrides Function EditItem(ByVal item As Items.Item) As Boolean
        If Not item Is Nothing Then
            If item.ItemType = Enumerations.ItemTypeEnumeration.Exercise Then
                Dim exercise As AdvancedDivisionExercise = TryCast(item, AdvancedDivisionExercise)
                If Not exercise Is Nothing Then
                    If exercise.Edit Then
                        AnswerBank.ChangeAnswerBank(exercise.ExerciseIndex, exercise.NumberGroup.Solution.FormattedValue)
                        Return True
                    End If
                End If
            End If
        End If
        Return False
    End Function
#End Region

#Region "Public Overrides Function Clone() As Object"
    Public Overrides Function Clone() As Object
        Dim report As AdvancedDivision

        ' MemberwiseClone copies field references, so the copy would share NumberSet, Dividend and
        ' Divisor with this instance until they are replaced below.
        report = DirectCast(MyBase.MemberwiseClone(), AdvancedDivision)
        report = DirectCast(MyBase.Clone(report), AdvancedDivision)
        ' Deep copy
        report.NumberSet = DirectCast(Me.NumberSet.Clone(), NumberSet)
        report.Dividend = DirectCast(Me.Dividend.Clone(), DividendProperties)
        report.Divisor = DirectCast(Me.Divisor.Clone(), DivisorProperties)

        Return report
    End Function
#End Region

End Class
