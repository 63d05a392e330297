' Builds addition exercises in which each exercise can have a different number of addends.
' GenerateNewData picks an addend count per exercise from the pipe-separated Addends text, creates
' empty NumberGroups of that size, and has NumberSet fill them with values between RangeLow and
' RangeHigh. CreateExercises then wraps each group in a MultipleAddendsExercise with its solution
' calculated. SetRounding, SetDecimalPlaces and SetFormatting rework the numbers in those same
' groups. The XML methods save the properties and each exercise's numbers, and read them back into
' NumberSet.Groups.
Imports System.ComponentModel
Imports System.Xml
Imports System.Xml.XPath
Imports VisualHint.SmartPropertyGrid
Imports ZallaLor.MathResourceStudio5.MyMath
Public Class MultipleAddends
    Inherits AdvancedOperations

#Region " Operation Properties "
    ''' <summary>
    ''' Holds addend counts separated by "|", such as "3|4". GetNumberOfAddends turns each entry
    ''' into an Integer with CInt, so every entry must be numeric.
    ''' </summary>
    Private _addends As String = CStr(3)
    <Editor(GetType(Properties.Editors.EditorAddends), GetType(Drawing.Design.UITypeEditor)), _
     Browsable(True), TypeConverter(GetType(Properties.TypeConverters.ConverterGeneric))> _
    Public Property Addends() As String
        Get
            Return _addends
        End Get
        Set(ByVal Value As String)
            _addends = Value
        End Set
    End Property

    ''' <summary>
    ''' Passed unchanged as the upper bound to NumberSet.GenerateNewValues. The validator limits it
    ''' to ±9999999999999999 on its own, without comparing it to RangeLow.
    ''' </summary>
    Private _rangeHigh As Long = 99
    <PropertyValidator(GetType(VisualHint.SmartPropertyGrid.PropertyValidatorMinMax), _
                       -9999999999999999, 9999999999999999), _
     Browsable(True)> _
    Public Property RangeHigh() As Long
        Get
            Return _rangeHigh
        End Get
        Set(ByVal Value As Long)
            _rangeHigh = Value
        End Set
    End Property

    ''' <summary>
    ''' Passed unchanged as the lower bound to NumberSet.GenerateNewValues. Like RangeHigh, it is
    ''' only limited to ±9999999999999999.
    ''' </summary>
    Private _rangeLow As Long = 10
    <PropertyValidator(GetType(VisualHint.SmartPropertyGrid.PropertyValidatorMinMax), _
                       -9999999999999999, 9999999999999999), _
     Browsable(True)> _
    Public Property RangeLow() As Long
        Get
            Return _rangeLow
        End Get
        Set(ByVal Value As Long)
            _rangeLow = Value
        End Set
    End Property

    ''' <summary>
    ''' Passed to GenerateNewValues along with the range. In the grid, the enumeration values appear
    ''' under the labels "Normal" and "Balanced".
    ''' </summary>
    Private _distribution As Enumerations.DistributionEnumeration = Enumerations.DistributionEnumeration.Normal
    <Browsable(True), PropertyValueDisplayedAs("Normal", "Balanced")> _
    Public Property Distribution() As Enumerations.DistributionEnumeration
        Get
            Return _distribution
        End Get
        Set(ByVal Value As Enumerations.DistributionEnumeration)
            _distribution = Value
        End Set
    End Property

    ''' <summary>
    ''' Read by SetRounding. When True, ModifiedValue comes from Utilities.RoundToHighestValue. When
    ''' False, ModifiedValue is GeneratedValue unchanged.
    ''' </summary>
    Private _round As Boolean
    <PropertyValueDisplayedAs("", ""), Browsable(True)> _
    Public Property Round() As Boolean
        Get
            Return _round
        End Get
        Set(ByVal Value As Boolean)
            _round = Value
        End Set
    End Property

    ''' <summary>
    ''' Text that SetDecimalPlaces passes to Utilities.GetDecimalPlaces with 100 to get an array of
    ''' place counts. It has no effect while Currency is True.
    ''' </summary>
    Private _decimals As String = CStr(0)
    <Editor(GetType(Properties.Editors.EditorDecimals), GetType(Drawing.Design.UITypeEditor)), _
     TypeConverter(GetType(Properties.TypeConverters.ConverterGeneric)), _
     Browsable(True)> _
    Public Property Decimals() As String
        Get
            Return _decimals
        End Get
        Set(ByVal Value As String)
            _decimals = Value
        End Set
    End Property

    ''' <summary>
    ''' When True, SetDecimalPlaces forces two places on every number and SetFormatting applies
    ''' currency formatting. When the grid is built, it also disables the Decimals row.
    ''' </summary>
    Private _currency As Boolean
    <Browsable(True), PropertyValueDisplayedAs("", "")> _
    Public Property Currency() As Boolean
        Get
            Return _currency
        End Get
        Set(ByVal Value As Boolean)
            _currency = Value
        End Set
    End Property
#End Region

#Region " SmartPropertyGrid "
    ''' <summary>
    ''' Adds this operation's rows under the host row that GetSecondaryProperties returns, then lets
    ''' the base add its final rows. Rows tagged ExerciseSetGenerate are the inputs that
    ''' GenerateNewData reads. Rows tagged ExerciseSetUpdate are the ones read by SetRounding,
    ''' SetDecimalPlaces and SetFormatting.
    ''' </summary>
    Public Overrides Sub GetProperties(ByVal propGrid As VisualHint.SmartPropertyGrid.PropertyGrid)
        If propGrid Is Nothing Then Throw New ArgumentNullException("propGrid")

        Dim secondaryHostProperty As PropertyEnumerator = Nothing
        Dim tmpProperty As PropertyEnumerator = Nothing

        secondaryHostProperty = MyBase.GetSecondaryProperties(propGrid)

        'Generate
        tmpProperty = propGrid.AppendProperty(secondaryHostProperty, 1, "Addends", Me, "Addends", "")
        tmpProperty.Property.Tag = Enumerations.PropertyTagEnumeration.ExerciseSetGenerate
        tmpProperty.Property.Comment = "Sets the number of addends in each exercise. Select multiple values to vary the number of addends. Example: 3|4 will produce a set of 3 and 4 addend exercises."

        ' Built once and used in the comments of both range rows. In an en-US culture, "N0" gives
        ' "-9,999,999,999,999,999 to 9,999,999,999,999,999".
        Dim propertyRangeDisplay As String = (-9999999999999999).ToString("N0", Globalization.CultureInfo.CurrentCulture) + " to " + (9999999999999999).ToString("N0", Globalization.CultureInfo.CurrentCulture)
        tmpProperty = propGrid.AppendProperty(secondaryHostProperty, 1, "Range High", Me, "RangeHigh", "")
        tmpProperty.Property.Comment = "Sets the high end of the value range. Valid values: " + propertyRangeDisplay
        tmpProperty.Property.Tag = Enumerations.PropertyTagEnumeration.ExerciseSetGenerate

        tmpProperty = propGrid.AppendProperty(secondaryHostProperty, 1, "Range Low", Me, "RangeLow", "")
        tmpProperty.Property.Comment = "Sets the low end of the value range. Valid values: " + propertyRangeDisplay
        tmpProperty.Property.Tag = Enumerations.PropertyTagEnumeration.ExerciseSetGenerate

        tmpProperty = propGrid.AppendProperty(secondaryHostProperty, 3, "Distribution", Me, "Distribution", "")
        tmpProperty.Property.Feel = propGrid.GetRegisteredFeel("radiobutton")
        tmpProperty.Property.Value.Look = New VisualHint.SmartPropertyGrid.PropertyRadioButtonLook
        ' Makes the row tall enough for one radio button per displayed value. With the two labels
        ' Normal and Balanced, the multiplier is 2.
        tmpProperty.Property.HeightMultiplier = tmpProperty.Property.Value.GetDisplayedValues().Length
        tmpProperty.Property.Comment = "Determines whether numbers have a normal or balanced distribution of values across the selected range."
        tmpProperty.Property.Tag = Enumerations.PropertyTagEnumeration.ExerciseSetGenerate

        'Update
        tmpProperty = propGrid.AppendProperty(secondaryHostProperty, 2, "Round", Me, "Round", "")
        tmpProperty.Property.Feel = propGrid.GetRegisteredFeel("checkbox")
        tmpProperty.Property.Value.Look = New PropertyCheckboxLook
        tmpProperty.Property.Comment = "Determines whether numbers are rounded down to highest value. Example: 289 becomes 200."
        tmpProperty.Property.Tag = Enumerations.PropertyTagEnumeration.ExerciseSetUpdate

        tmpProperty = propGrid.AppendProperty(secondaryHostProperty, 6, "Currency", Me, "Currency", "")
        tmpProperty.Property.Feel = propGrid.GetRegisteredFeel("checkbox")
        tmpProperty.Property.Value.Look = New PropertyCheckboxLook
        tmpProperty.Property.Tag = Enumerations.PropertyTagEnumeration.ExerciseSetUpdate
        tmpProperty.Property.Comment = "Determines whether exercises are formatted as currency."

        tmpProperty = propGrid.AppendProperty(secondaryHostProperty, 8001, "Decimals", Me, "Decimals", "")
        tmpProperty.Property.Tag = Enumerations.PropertyTagEnumeration.ExerciseSetUpdate
        tmpProperty.Property.Comment = "Sets the number of decimal places in each number."
        ' This is checked only while the grid is built, so changing Currency afterwards does not
        ' update the row's enabled state here.
        If Me.Currency Then propGrid.EnableProperty(tmpProperty, False)

        MyBase.GetFinalProperties(propGrid)

    End Sub
#End Region

#Region " Operations "
    ''' <summary>
    ''' Sets the identity that WriteElement uses as the XML element name, and marks the operation as
    ''' having an answer bank.
    ''' </summary>
    Public Sub New()
        ElementName = "MultipleAddends"
        Name = "Multiple Addends"
        Instructions.Text = My.Resources.InstructionsAddition
        HasAnswerBank = True
        OkToPrintForLimited = True
    End Sub

    ''' <summary>
    ''' Rebuilds every group from scratch. Any edited or loaded numbers are discarded before new
    ''' values are generated.
    ''' </summary>
    Public Overrides Sub GenerateNewData()
        Dim addendCounts() As Integer = GetNumberOfAddends()
        'Add needed groups and numbers to group.
        Me.NumberSet.Groups.Clear()
        Dim k As Integer
        Dim l As Integer
        Dim numGroup As Number
        Dim exerciseGroup As NumberGroup
        ' addendCounts has exactly NumberOfExercises entries, so group k gets addendCounts(k)
        ' empty Numbers. The counts 3 and 4, for example, give one group of three Numbers and one
        ' of four.
        For k = 0 To Me.NumberOfExercises - 1
            exerciseGroup = New NumberGroup
            For l = 0 To addendCounts(k) - 1
                numGroup = New Number
                exerciseGroup.Numbers.Add(numGroup)
            Next
            NumberSet.Groups.Add(exerciseGroup)
        Next

        'Populate the group with initial values
        Me.DuplicateCount = NumberSet.GenerateNewValues(Me.RangeLow, Me.RangeHigh, Me.Distribution)
        'Show duplicates if they are present
        If DuplicateCount > 0 Then Me.ShowDuplicates = True
    End Sub


    ''' <summary>
    ''' Creates one exercise per group, in group order. ExerciseIndex records the group's position,
    ''' and EditItem later uses it as the answer bank slot to update.
    ''' </summary>
    Public Overrides Sub CreateExercises()
        Dim i As Integer
        Dim addExercise As MultipleAddendsExercise
        Me.Items.Clear()
        For i = 0 To Me.NumberSet.Groups.Count - 1
            addExercise = New MultipleAddendsExercise(Me.NumberSet.Groups(i))
            addExercise.CalculateSolution()
            addExercise.ExerciseIndex = i
            Me.Items.Add(addExercise)
        Next
    End Sub

    ''' <summary>
    ''' For each exercise, takes an index from MyRandom.Next(0, length) and converts the entry at
    ''' that index. For "3|4" and three exercises, a possible result is {4, 3, 3}. Only
    ''' ArgumentOutOfRangeException is caught; that case is handled and returns Nothing, while a
    ''' non-numeric entry raises its cast exception from CInt to the caller.
    ''' </summary>
    Private Function GetNumberOfAddends() As Integer()
        Try
            Dim i As Integer
            Dim separator As Char = "|"c
            Dim splitAddends() As String = Addends.Split(separator)
            Dim length As Integer = splitAddends.Length
            ' VB array bounds are inclusive, so an upper bound of NumberOfExercises - 1 gives
            ' NumberOfExercises slots. Zero exercises gives an empty array.
            Dim addendCounts(NumberOfExercises - 1) As Integer
            Dim choice As Integer

            For i = 0 To addendCounts.Length - 1
                choice = MyRandom.Next(0, length)
                addendCounts(i) = CInt(splitAddends(choice))
            Next

            Return addendCounts
        Catch ex As ArgumentOutOfRangeException
            Exceptions.Handle(ex)
            Return Nothing
        End Try
    End Function

    ''' <summary>
    ''' Both branches recompute ModifiedValue from GeneratedValue, so switching Round off restores
    ''' the generated values rather than keeping the rounded ones.
    ''' </summary>
    Public Overrides Sub SetRounding()
        Dim ng As NumberGroup
        Dim num As Number
        If Me.Round Then
            For Each ng In NumberSet.Groups
                For Each num In ng.Numbers
                    num.ModifiedValue = CType(Utilities.RoundToHighestValue(num.GeneratedValue), Decimal)
                    num.Rounded = True
                Next
            Next
        Else
            For Each ng In NumberSet.Groups
                For Each num In ng.Numbers
                    num.ModifiedValue = CType(num.GeneratedValue, Decimal)
                    num.Rounded = False
                Next
            Next
        End If
    End Sub

    ''' <summary>
    ''' Vertical layout draws one entry from dec per group and gives it to every number in the
    ''' group. Horizontal layout draws a separate entry for each number. Utilities.GetDecimalCounter
    ''' supplies the index each time.
    ''' </summary>
    Public Overrides Sub SetDecimalPlaces()
        Dim dec() As Integer = Utilities.GetDecimalPlaces(Me.Decimals, 100)
        Dim ng As NumberGroup
        Dim num As Number
        Dim i As Integer
        If Me.Currency Then
            For Each ng In NumberSet.Groups
                For Each num In ng.Numbers
                    num.DecimalPlaces = 2
                Next
            Next
        Else
            If Me.Orientation = Enumerations.OrientationEnumeration.Vertical Then
                For Each ng In NumberSet.Groups
                    ng.VerticalOrientation = True
                    i = dec(Utilities.GetDecimalCounter())
                    For Each num In ng.Numbers
                        num.DecimalPlaces = i
                    Next
                Next
            Else
                For Each ng In NumberSet.Groups
                    ng.VerticalOrientation = False
                    For Each num In ng.Numbers
                        num.DecimalPlaces = dec(Utilities.GetDecimalCounter())
                    Next
                Next
            End If
        End If

    End Sub

    ''' <summary>
    ''' Without currency, every number is padded and formatted as plain decimal; both orientation
    ''' branches set padding to True. With currency in horizontal layout, every number is formatted
    ''' as currency. In vertical layout, only the first number of each group is.
    ''' </summary>
    Public Overrides Sub SetFormatting()
        Dim ng As NumberGroup
        Dim decimalPad As Boolean
        Dim num As Number
        If Not Me.Currency Then

            If Me.Orientation = Enumerations.OrientationEnumeration.Vertical Then
                decimalPad = True
            Else
                decimalPad = True
            End If

            For Each ng In NumberSet.Groups
                For Each num In ng.Numbers
                    num.DecimalPadding = decimalPad
                    num.Currency = False
                    num.SetDecimalFormatting()
                Next
            Next
        Else
            If Me.Orientation = Enumerations.OrientationEnumeration.Vertical Then
                For Each ng In NumberSet.Groups
                    For Each num In ng.Numbers
                        num.DecimalPadding = True
                        num.Currency = False
                        num.SetDecimalFormatting()
                    Next
                    ' Every number was first formatted as non-currency, so only the top addend
                    ' gets the currency format. This needs each group to have at least one number.
                    ng.Numbers(0).Currency = True
                    ng.Numbers(0).SetDecimalFormatting()
                Next
            Else
                For Each ng In NumberSet.Groups
                    For Each num In ng.Numbers
                        num.DecimalPadding = True
                        num.Currency = True
                        num.SetDecimalFormatting()
                    Next
                Next
            End If
        End If
    End Sub


#End Region

#Region " xml "
    ''' <summary>
    ''' Writes the operation element in the zallalor namespace with the "General" properties and
    ''' then the base content. It then writes an Exercises element holding each item's XML. The two
    ''' WriteEndElement calls close Exercises and then the operation, in that order.
    ''' </summary>
    Public Overrides Function WriteElement(ByVal writer As System.Xml.XmlTextWriter) As System.Xml.XmlTextWriter
        If writer Is Nothing Then Throw New ArgumentNullException("writer")
        writer.WriteStartElement(Me.ElementName, "http://www.zallalor.com")
        writer = XmlUtilities.WriteProperties(writer, Me, "General")
        writer = MyBase.WriteElement(writer)

        'Write exercises
        writer.WriteStartElement("Exercises", "http://www.zallalor.com")
        Dim addExercise As MultipleAddendsExercise
        For Each addExercise In Me.Items
            writer = addExercise.WriteXml(writer)
        Next
        writer.WriteEndElement() 'end exercises

        writer.WriteEndElement() 'end operation

        Return writer
    End Function

    ''' <summary>
    ''' Writes only the properties and the base options, with no exercises. ReadOptions is the
    ''' matching reader.
    ''' </summary>
    Public Overrides Function WriteOptions(ByVal writer As XmlTextWriter) As XmlTextWriter
        If writer Is Nothing Then Throw New ArgumentNullException("writer")
        writer = XmlUtilities.WriteProperties(writer, Me, "General")
        writer = MyBase.WriteOptions(writer)
        Return writer
    End Function

    ''' <summary>
    ''' Reads the properties and base data, then treats each child element of the first Exercises
    ''' descendant as one group and each child of that as one number. Groups are appended to
    ''' NumberSet.Groups as they are read.
    ''' </summary>
    Public Overrides Sub ReadElement(ByVal iterator As XPathNodeIterator)
        If iterator Is Nothing Then Exit Sub

        'Read current operation's properties
        XmlUtilities.ReadProperties(iterator, Me, "General", "MyProperties")
        MyBase.ReadElement(iterator)

        'Add number groups
        Dim numberGroups As XPathNodeIterator = iterator.Current.SelectDescendants("Exercises", "http://www.zallalor.com", True)
        numberGroups.MoveNext()
        numberGroups = numberGroups.Current.SelectChildren(XPathNodeType.Element)
        If numberGroups.Count > 0 Then
            Do While numberGroups.MoveNext()
                Dim numbers As XPathNodeIterator
                Dim num As Number
                Dim exerciseGroup As New NumberGroup
                numbers = numberGroups.Current.SelectChildren(XPathNodeType.Element)
                Do While numbers.MoveNext()
                    num = New Number
                    ' Depends on attribute order: the first attribute is parsed as GeneratedValue
                    ' and the second as DecimalPlaces, both with the invariant culture.
                    numbers.Current.MoveToFirstAttribute()
                    num.GeneratedValue = Long.Parse(numbers.Current.Value, System.Globalization.CultureInfo.InvariantCulture)
                    numbers.Current.MoveToNextAttribute()
                    num.DecimalPlaces = Integer.Parse(numbers.Current.Value, System.Globalization.CultureInfo.InvariantCulture)
                    exerciseGroup.Numbers.Add(num)
                    ' Returns the navigator from the attribute to the number element before the
                    ' next MoveNext.
                    numbers.Current.MoveToParent()
                Loop
                NumberSet.Groups.Add(exerciseGroup)
            Loop
        End If
    End Sub

    Public Overrides Sub ReadOptions(ByVal iterator As XPathNodeIterator)
        If iterator Is Nothing Then Exit Sub
        XmlUtilities.ReadProperties(iterator, Me, "General", "MyProperties")
        MyBase.ReadOptions(iterator)
    End Sub

    ''' <summary>
    ''' Returns True only when a MultipleAddendsExercise is edited successfully. That answer bank
    ''' entry, at the exercise's ExerciseIndex, then gets the new formatted solution. Every other
    ''' path ends with the function's default value, False.
    ''' </summary>
    Public Overrides Function EditItem(ByVal item As ZallaLor.MathResourceStudio5.Items.Item) As Boolean
        If item Is Nothing Then Return False
        If item.ItemType = Enumerations.ItemTypeEnumeration.Exercise Then
            Dim addExercise As MultipleAddendsExercise = TryCast(item, MultipleAddendsExercise)
            If addExercise Is Nothing Then Exit Function
            If addExercise.Edit() Then
                Me.AnswerBank.ChangeAnswerBank(addExercise.ExerciseIndex, addExercise.NumberGroup.Solution.FormattedValue)
                Return True
            End If
        End If
    End Function

#End Region

#Region " Cloning "
    'Note: Does not create a shallow copy, copy all dependent objects.
    Public Overrides Function Clone() As Object
        ' MemberwiseClone copies the fields, and NumberSet is then replaced with its own Clone so
        ' that the copy's groups are separate objects. The base Clone is then applied to the copy.
        Dim copy As MultipleAddends = CType(MemberwiseClone(), MultipleAddends)
        copy.NumberSet = CType(NumberSet.Clone(), ZallaLor.MathResourceStudio5.MyMath.NumberSet)
        copy = CType(MyBase.Clone(copy), MultipleAddends)
        Return copy
    End Function
#End Region


End Class
