' Configures and produces a set of two-number addition exercises. The property grid edits
' Currency, Decimals and the two addend option objects, and GenerateNewData fills NumberSet with
' one two-number group per exercise. SetRounding, SetDecimalPlaces and SetFormatting then adjust
' the numbers in those groups, and CreateExercises wraps each group in an AdvancedAdditionExercise
' whose index ties it to the answer bank. WriteElement and ReadElement persist the settings
' sections and the numbers as XML in matching order, while WriteOptions and ReadOptions carry only
' the settings.
Imports VisualHint.SmartPropertyGrid
Imports System.ComponentModel
Imports System.Globalization
Imports Core = System.Xml
Imports System.Xml.XPath

Public Class AdvancedAddition
    Inherits AdvancedOperations

    ''' <summary>
    ''' Options for the first addend: GenerateNewData reads its range and distribution, and
    ''' SetRounding applies its Round flag to Numbers(0) of each group; the second addend's options
    ''' map to Numbers(1).
    ''' </summary>
    Private _addend1 As New Addend1Properties
    Private _addend2 As New Addend2Properties
    ''' <summary>
    ''' Kept as a string and turned into an array of counts by MyMath.Utilities.GetDecimalPlaces;
    ''' ignored while Currency is True.
    ''' </summary>
    Private _decimals As String = CStr(0)
    ''' <summary>
    ''' When True, every number gets two decimal places and currency formatting, and the Decimals
    ''' grid row is disabled.
    ''' </summary>
    Private _currency As Boolean

    Public Property Addend1() As Addend1Properties
        Get
            Return _addend1
        End Get
        Set(ByVal value As Addend1Properties)
            _addend1 = value
        End Set
    End Property
    Public Property Addend2() As Addend2Properties
        Get
            Return _addend2
        End Get
        Set(ByVal value As Addend2Properties)
            _addend2 = value
        End Set
    End Property

    <Browsable(True), TypeConverterAttribute(GetType(Properties.TypeConverters.ConverterGeneric)), Editor(GetType(Properties.Editors.EditorDecimals), GetType(System.Drawing.Design.UITypeEditor))> _
    Public Property Decimals() As String
        Get
            Return _decimals
        End Get
        Set(ByVal value As String)
            _decimals = value
        End Set
    End Property

    <Browsable(True), PropertyValueDisplayedAs(New String() {"", ""})> _
    Public Property Currency() As Boolean
        Get
            Return _currency
        End Get
        Set(ByVal value As Boolean)
            _currency = value
        End Set
    End Property
    ''' <summary>
    ''' The base class supplies the category that Currency and Decimals join, each addend adds its
    ''' own rows under a caption, and GetFinalProperties completes the grid.
    ''' </summary>
    Public Overrides Sub GetProperties(ByVal propGrid As PropertyGrid)
        If propGrid Is Nothing Then Throw New ArgumentNullException("propGrid")

        'Primary Section
        Dim catGeneral As PropertyEnumerator = Nothing
        Dim prop As PropertyEnumerator = Nothing
        catGeneral = GetSecondaryProperties(propGrid)
        prop = propGrid.AppendProperty(catGeneral, 6, "Currency", Me, "Currency", "")
        prop.Property.Feel = propGrid.GetRegisteredFeel("checkbox")
        prop.Property.Value.Look = New PropertyCheckboxLook()
        prop.Property.Tag = Enumerations.PropertyTagEnumeration.ExerciseSetUpdate
        prop.Property.Comment = "Determines whether exercises are formatted as currency."


        prop = propGrid.AppendProperty(catGeneral, 8001, "Decimals", Me, "Decimals", "")
        prop.Property.Tag = Enumerations.PropertyTagEnumeration.ExerciseSetUpdate
        prop.Property.Comment = "Sets the number of decimal places in each number."
        ' SetDecimalPlaces forces two places in currency mode, so Decimals has no effect and its
        ' row is disabled to match; this state is set only while the grid is being built.
        If Currency = True Then
            propGrid.EnableProperty(prop, False)
        End If

        Addend1.GetProperties(propGrid, catGeneral, "Addend 1")
        Addend2.GetProperties(propGrid, catGeneral, "Addend 2")

        GetFinalProperties(propGrid)

    End Sub

    Public Sub New()

        ElementName = "AdvancedAddition"
        Name = "Advanced Addition"
        Instructions.Text = My.Resources.InstructionsAddition

        HasAnswerBank = True

    End Sub
    ''' <summary>
    ''' Rebuilds NumberSet from scratch: it creates NumberOfExercises groups of two empty numbers,
    ''' then GenerateNumberPairs2 fills addend 1 and addend 2 from their own ranges and
    ''' distributions. For example, 20 exercises give 20 groups and 40 numbers. A positive duplicate
    ''' count turns ShowDuplicates on; zero leaves the flag as it was.
    ''' </summary>
    Public Overrides Sub GenerateNewData()
        NumberSet.Groups.Clear()
        Dim cCounter As Integer
        Dim cNumber As MyMath.Number
        Dim cGroup As MyMath.NumberGroup
        For cCounter = 0 To Me.NumberOfExercises - 1
            cGroup = New MyMath.NumberGroup()
            cNumber = New MyMath.Number()
            cGroup.Numbers.Add(cNumber)
            cNumber = New MyMath.Number()
            cGroup.Numbers.Add(cNumber)
            NumberSet.Groups.Add(cGroup)
        Next
        DuplicateCount = NumberSet.GenerateNumberPairs2(Addend1.RangeLow, Addend1.RangeHigh, Addend1.Distribution, Addend2.RangeLow, Addend2.RangeHigh, Addend2.Distribution)
        If DuplicateCount > 0 Then
            Me.ShowDuplicates = True
        End If
    End Sub
    ''' <summary>
    ''' Replaces all items with one exercise per group, in group order, each with its solution
    ''' computed. ExerciseIndex equals the group's position, which EditItem uses as the answer-bank
    ''' slot.
    ''' </summary>
    Public Overrides Sub CreateExercises()
        Me.Items.Clear()
        Dim cCounter As Integer
        Dim cTemp As AdvancedAdditionExercise
        For cCounter = 0 To Me.NumberSet.Groups.Count - 1
            cTemp = New AdvancedAdditionExercise(NumberSet.Groups.Item(cCounter))
            cTemp.CalculateSolution()
            cTemp.ExerciseIndex = cCounter
            Me.Items.Add(cTemp)
        Next
    End Sub
    ''' <summary>
    ''' Currency mode gives every number 2 places regardless of Decimals and leaves
    ''' VerticalOrientation untouched. Otherwise the GetDecimalPlaces array is indexed by
    ''' GetDecimalCounter: vertical layout reads one value per group so both addends share it,
    ''' horizontal layout reads one for each number.
    ''' </summary>
    Public Overrides Sub SetDecimalPlaces()
        Dim dps() As Integer = MyMath.Utilities.GetDecimalPlaces(Decimals, 100)
        Dim cDecimalValue As Integer
        If Currency = True Then
            For Each cNumberGroup As MyMath.NumberGroup In Me.NumberSet.Groups
                For Each cNumber As MyMath.Number In cNumberGroup.Numbers
                    cNumber.DecimalPlaces = 2
                Next
            Next
        ElseIf Orientation = Enumerations.OrientationEnumeration.Vertical Then
            For Each cNumberGroup As MyMath.NumberGroup In Me.NumberSet.Groups
                cNumberGroup.VerticalOrientation = True
                cDecimalValue = dps(MyMath.Utilities.GetDecimalCounter)
                For Each cNumber As MyMath.Number In cNumberGroup.Numbers
                    cNumber.DecimalPlaces = cDecimalValue
                Next
            Next
        Else
            For Each cNumberGroup As MyMath.NumberGroup In Me.NumberSet.Groups
                cNumberGroup.VerticalOrientation = False
                For Each cNumber As MyMath.Number In cNumberGroup.Numbers
                    cNumber.DecimalPlaces = dps(MyMath.Utilities.GetDecimalCounter)
                Next
            Next
        End If
    End Sub
    ''' <summary>
    ''' Sets ModifiedValue for both numbers of each group from GeneratedValue, rounded via
    ''' RoundToHighestValue when that addend's Round flag is on. Because the other branch copies
    ''' GeneratedValue back, turning rounding off restores the original value. Each group needs at
    ''' least two numbers.
    ''' </summary>
    Public Overrides Sub SetRounding()
        For Each cNumberGroup As MyMath.NumberGroup In Me.NumberSet.Groups
            If Me.Addend1.Round = True Then
                cNumberGroup.Numbers(0).ModifiedValue = MyMath.Utilities.RoundToHighestValue(cNumberGroup.Numbers(0).GeneratedValue)
                cNumberGroup.Numbers(0).Rounded = True
            Else
                cNumberGroup.Numbers(0).ModifiedValue = cNumberGroup.Numbers(0).GeneratedValue
                cNumberGroup.Numbers(0).Rounded = False
            End If

            If Me.Addend2.Round = True Then
                cNumberGroup.Numbers(1).ModifiedValue = MyMath.Utilities.RoundToHighestValue(cNumberGroup.Numbers(1).GeneratedValue)
                cNumberGroup.Numbers(1).Rounded = True
            Else
                cNumberGroup.Numbers(1).ModifiedValue = cNumberGroup.Numbers(1).GeneratedValue
                cNumberGroup.Numbers(1).Rounded = False
            End If
        Next

    End Sub
    ''' <summary>
    ''' Both numbers get decimal padding before SetDecimalFormatting. Without currency neither is a
    ''' currency value; with currency the first addend always is, and the second only in horizontal
    ''' layout.
    ''' </summary>
    Public Overrides Sub SetFormatting()

        If Currency = False Then
            For Each cNumberGroup As MyMath.NumberGroup In Me.NumberSet.Groups
                cNumberGroup.Numbers(0).DecimalPadding = True
                cNumberGroup.Numbers(0).Currency = False
                cNumberGroup.Numbers(0).SetDecimalFormatting()
                cNumberGroup.Numbers(1).DecimalPadding = True
                cNumberGroup.Numbers(1).Currency = False
                cNumberGroup.Numbers(1).SetDecimalFormatting()
            Next
        Else
            For Each cNumberGroup As MyMath.NumberGroup In Me.NumberSet.Groups
                cNumberGroup.Numbers(0).DecimalPadding = True
                cNumberGroup.Numbers(0).Currency = True
                cNumberGroup.Numbers(0).SetDecimalFormatting()
                If Orientation = Enumerations.OrientationEnumeration.Vertical Then
                    cNumberGroup.Numbers(1).DecimalPadding = True
                    cNumberGroup.Numbers(1).Currency = False
                    cNumberGroup.Numbers(1).SetDecimalFormatting()
                Else
                    cNumberGroup.Numbers(1).DecimalPadding = True
                    cNumberGroup.Numbers(1).Currency = True
                    cNumberGroup.Numbers(1).SetDecimalFormatting()
                End If

            Next
        End If
    End Sub
    ''' <summary>
    ''' The outer element is named by ElementName and holds the General, Addend1 and Addend2
    ''' sections, the base content, and an Exercises element with each exercise's XML in item order;
    ''' ReadElement expects these names.
    ''' </summary>
    Public Overrides Function WriteElement(ByVal writer As System.Xml.XmlTextWriter) As System.Xml.XmlTextWriter
        If writer Is Nothing Then Throw New ArgumentNullException("writer")

        writer.WriteStartElement(Me.ElementName, "http://www.zallalor.com")

        'write general info
        writer = XmlUtilities.WriteProperties(writer, Me, "General")
        XmlUtilities.WriteProperties(writer, Me.Addend1, "Addend1")
        XmlUtilities.WriteProperties(writer, Me.Addend2, "Addend2")
        writer = MyBase.WriteElement(writer)

        writer.WriteStartElement("Exercises", "http://www.zallalor.com")
        Dim cTemp As AdvancedAdditionExercise
        For Each cTemp In Me.Items
            writer = cTemp.WriteXml(writer)
        Next
        writer.WriteEndElement()
        writer.WriteEndElement()
        Return writer
    End Function
    Public Overrides Function WriteOptions(ByVal writer As System.Xml.XmlTextWriter) As System.Xml.XmlTextWriter
        If writer Is Nothing Then Throw New ArgumentNullException("writer")

        writer = XmlUtilities.WriteProperties(writer, Me, "General")
        XmlUtilities.WriteProperties(writer, Me.Addend1, "Addend1")
        XmlUtilities.WriteProperties(writer, Me.Addend2, "Addend2")
        writer = MyBase.WriteOptions(writer)
        Return writer
    End Function
    ''' <summary>
    ''' Restores settings in the order WriteElement wrote them, then rebuilds groups from Exercises:
    ''' each child element becomes a group and each of its child elements a number. New groups are
    ''' appended to NumberSet.Groups; a null iterator changes nothing.
    ''' </summary>
    Public Overrides Sub ReadElement(ByVal iterator As System.Xml.XPath.XPathNodeIterator)
        If iterator IsNot Nothing Then
            XmlUtilities.ReadProperties(iterator, Me, "General", "MyProperties")
            XmlUtilities.ReadProperties(iterator, Me.Addend1, "Addend1", "Addend1Properties")
            XmlUtilities.ReadProperties(iterator, Me.Addend2, "Addend2", "Addend2Properties")

            MyBase.ReadElement(iterator)

            'read exercises
            Dim exercisesIterator As XPathNodeIterator = iterator.Current.SelectDescendants("Exercises", "http://www.zallalor.com", True)
            exercisesIterator.MoveNext()
            exercisesIterator = exercisesIterator.Current.SelectChildren(Core.XPath.XPathNodeType.Element)
            If exercisesIterator.Count > 0 Then
                Do While exercisesIterator.MoveNext()
                    Dim numbersIterator As XPathNodeIterator
                    Dim newNumber As MyMath.Number
                    Dim newGroup As New MyMath.NumberGroup()
                    numbersIterator = exercisesIterator.Current.SelectChildren(Core.XPath.XPathNodeType.Element)
                    Do While numbersIterator.MoveNext()
                        newNumber = New MyMath.Number()
                        ' Relies on attribute order: the first attribute is parsed as the
                        ' generated value and the second as decimal places, both with invariant
                        ' culture; non-numeric text makes Parse throw FormatException.
                        numbersIterator.Current.MoveToFirstAttribute()
                        newNumber.GeneratedValue = Long.Parse(numbersIterator.Current.Value, CultureInfo.InvariantCulture)
                        numbersIterator.Current.MoveToNextAttribute()
                        newNumber.DecimalPlaces = Integer.Parse(numbersIterator.Current.Value, CultureInfo.InvariantCulture)
                        newGroup.Numbers.Add(newNumber)
                        ' Moves the navigator from the attribute back to its element so the next
                        ' MoveNext continues among sibling elements.
                        numbersIterator.Current.MoveToParent()
                    Loop
                    Me.NumberSet.Groups.Add(newGroup)
                Loop
            End If
        End If
    End Sub
    Public Overrides Sub ReadOptions(ByVal iterator As System.Xml.XPath.XPathNodeIterator)
        If iterator IsNot Nothing Then
            XmlUtilities.ReadProperties(iterator, Me, "General", "MyProperties")
            XmlUtilities.ReadProperties(iterator, Me.Addend1, "Addend1", "Addend1Properties")
            XmlUtilities.ReadProperties(iterator, Me.Addend2, "Addend2", "Addend2Properties")
            MyBase.ReadOptions(iterator)
        End If
    End Sub
    ''' <summary>
    ''' Returns True only when the item is an addition exercise and its Edit returns True; the
    ''' answer-bank entry at its ExerciseIndex is then replaced with the new formatted solution.
    ''' </summary>
    Public Overrides Function EditItem(ByVal item As Items.Item) As Boolean

        If item IsNot Nothing Then
            If item.ItemType = Enumerations.ItemTypeEnumeration.Exercise Then
                Dim cExercise As AdvancedAdditionExercise = TryCast(item, AdvancedAdditionExercise)
                If cExercise IsNot Nothing Then
                    If cExercise.Edit Then
                        AnswerBank.ChangeAnswerBank(cExercise.ExerciseIndex, cExercise.NumberGroup.Solution.FormattedValue)
                        Return True
                    End If
                End If
            End If
        End If
        Return False
    End Function
    ''' <summary>
    ''' MemberwiseClone shares reference fields, so the number set and both addend option objects
    ''' are cloned and swapped in; the copy then goes through the object-taking Clone overload.
    ''' </summary>
    Public Overrides Function Clone() As Object
        Dim newExercise As AdvancedAddition = CType(Me.MemberwiseClone(), AdvancedAddition)
        newExercise.NumberSet = CType(Me.NumberSet.Clone(), MyMath.NumberSet)
        newExercise.Addend1 = CType(Me.Addend1.Clone(), Addend1Properties)
        newExercise.Addend2 = CType(Me.Addend2.Clone(), Addend2Properties)
        newExercise = CType(Clone(newExercise), AdvancedAddition)
        Return newExercise
    End Function


End Class
