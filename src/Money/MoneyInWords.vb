' Holds the settings of the money-in-words exercise set and builds their property-grid rows.
' GenerateNewData draws numbers between RangeLow and RangeHigh using Distribution and stores them
' in ValueSets. SetSolutions then copies Task, Currency and both conjunction flags into every
' value set before solving it. GetProperties tags each row by what a change needs: wording
' settings get ExerciseSetUpdate, and settings that alter the numbers get ExerciseSetGenerate.
Imports VisualHint.SmartPropertyGrid

Namespace Money
Partial Public Class MoneyInWords

#Region " Properties "
    ''' <summary>
    ''' Created empty with the object, so it is never Nothing at first. GenerateNewData clears and
    ''' refills it, and ReadElement appends without clearing. Shuffle empties and refills this same
    ''' instance. Clone gives the copy its own cloned collection, so the two sets do not share one
    ''' list.
    ''' </summary>
    Private _valueSets As New MyCollections.TCollection(Of MoneyInWordsValueSet)
    Public ReadOnly Property ValueSets() As MyCollections.TCollection(Of MoneyInWordsValueSet)
        Get
            Return Me._valueSets
        End Get
    End Property

    Private _exercisesPerRow As String = "Auto"
    <System.ComponentModel.TypeConverter(GetType(Properties.TypeConverters.ConverterQuestionsPerRowLimited2))> _
    <System.ComponentModel.Browsable(True)> _
    Public Overrides Property ExercisesPerRow() As String
        Get
            Return Me._exercisesPerRow
        End Get
        Set(ByVal value As String)
            Me._exercisesPerRow = value
        End Set
    End Property

    ''' <summary>
    ''' Copied into each value set by SetSolutions, so a change takes effect through
    ''' ExerciseSetUpdate without drawing new numbers.
    ''' </summary>
    Private _task As MoneyInWordsTaskEnumeration = MoneyInWordsTaskEnumeration.StandardToWords
    <PropertyValueDisplayedAs(New String() {"Standard to Words", "Words to Standard"})> _
    <System.ComponentModel.Browsable(True)> _
    Public Property Task() As MoneyInWordsTaskEnumeration
        Get
            Return Me._task
        End Get
        Set(ByVal value As MoneyInWordsTaskEnumeration)
            Me._task = value
        End Set
    End Property

    ''' <summary>
    ''' Like Task, this reaches the solutions only through SetSolutions, so changing it keeps the
    ''' current numbers.
    ''' </summary>
    Private _currency As MoneyInWordsCurrencyEnumeration = MoneyInWordsCurrencyEnumeration.Dollar
    <PropertyValueDisplayedAs(New String() {"Dollar", "Pound", "Euro"})> _
    <System.ComponentModel.Browsable(True)> _
    Public Property Currency() As MoneyInWordsCurrencyEnumeration
        Get
            Return Me._currency
        End Get
        Set(ByVal value As MoneyInWordsCurrencyEnumeration)
            Me._currency = value
        End Set
    End Property

    ''' <summary>
    ''' Upper bound in hundredths of a currency unit, because GenerateNewData multiplies each drawn
    ''' whole number by 0.01; the default 9999 gives at most 99.99. The validator allows 1 to
    ''' 9999999999999, the same range GetProperties prints in the grid comment.
    ''' </summary>
    Private _rangeHigh As Long = 9999
    <PropertyValidator(GetType(PropertyValidatorMinMax), 1L, 9999999999999L)> _
    <System.ComponentModel.Browsable(True)> _
    Public Property RangeHigh() As Long
        Get
            Return Me._rangeHigh
        End Get
        Set(ByVal value As Long)
            Me._rangeHigh = value
        End Set
    End Property

    ''' <summary>
    ''' Lower bound, also in hundredths: the default 10 becomes 0.10. The setter accepts a value
    ''' above RangeHigh; GenerateNewData passes both bounds through Utilities.CheckMinValue before
    ''' drawing.
    ''' </summary>
    Private _rangeLow As Long = 10
    <PropertyValidator(GetType(PropertyValidatorMinMax), 1L, 9999999999999L)> _
    <System.ComponentModel.Browsable(True)> _
    Public Property RangeLow() As Long
        Get
            Return Me._rangeLow
        End Get
        Set(ByVal Value As Long)
            Me._rangeLow = Value
        End Set
    End Property

    ''' <summary>
    ''' Passed unchanged to Utilities.GetRandomLong, together with the digit ranges from
    ''' Utilities.SetRanges.
    ''' </summary>
    Private _distribution As Enumerations.DistributionEnumeration = Enumerations.DistributionEnumeration.Normal
    <System.ComponentModel.Browsable(True)> _
    <PropertyValueDisplayedAs(New String() {"Normal", "Balanced"})> _
    Public Property Distribution() As Enumerations.DistributionEnumeration
        Get
            Return Me._distribution
        End Get
        Set(ByVal value As Enumerations.DistributionEnumeration)
            Me._distribution = value
        End Set
    End Property


    ''' <summary>
    ''' Copied with ConjunctionDecimals into each value set by SetSolutions; neither flag changes
    ''' which numbers are drawn.
    ''' </summary>
    Private _conjunctionHundreds As Boolean
    <PropertyValueDisplayedAs(New String() {"", ""})> _
    <System.ComponentModel.Browsable(True)> _
    Public Property ConjunctionHundreds() As Boolean
        Get
            Return Me._conjunctionHundreds
        End Get
        Set(ByVal value As Boolean)
            Me._conjunctionHundreds = value
        End Set
    End Property

    Private _conjunctionDecimals As Boolean
    <PropertyValueDisplayedAs(New String() {"", ""})> _
    <System.ComponentModel.Browsable(True)> _
    Public Property ConjunctionDecimals() As Boolean
        Get
            Return Me._conjunctionDecimals
        End Get
        Set(ByVal value As Boolean)
            Me._conjunctionDecimals = value
        End Set
    End Property

#End Region

#Region " GetProperties Override "
    ''' <summary>
    ''' GetProperties override.
    ''' </summary>
    ''' <param name="propGrid">The property grid instance.</param>
    Public Overrides Sub GetProperties(ByVal propGrid As VisualHint.SmartPropertyGrid.PropertyGrid)
        ' Every following line uses the grid, so a missing grid fails here with the parameter
        ' name.
        If propGrid Is Nothing Then
            Throw New ArgumentNullException("propGrid")
        End If

        Dim StartingProp As PropertyEnumerator = Nothing
        Dim MyProp As PropertyEnumerator = Nothing

        ' Every row below is appended under the row the base class returns here.
        ' GetFinalProperties is called after the last append, so this set's rows sit between the
        ' two base calls.
        StartingProp = MyBase.GetInitialProperties(propGrid)

        ' *** ANSWER LINE *** '
        MyProp = propGrid.AppendProperty(StartingProp, 2, "Answer Lines", Me, "AnswerLine", "")
        MyProp.Property.Feel = propGrid.GetRegisteredFeel("checkbox")
        MyProp.Property.Value.Look = New PropertyCheckboxLook()
        ' Showing or hiding answer lines changes layout only; SetAnswerLines reads AnswerLine when
        ' the columns are fitted.
        MyProp.Property.Tag = Enumerations.PropertyTagEnumeration.DocumentRefresh
        MyProp.Property.Comment = "Determines whether an answer line is provided for each exercise."

        ' *** TASK *** '
        MyProp = propGrid.AppendProperty(StartingProp, 3, "Task", Me, "Task", "")
        MyProp.Property.Feel = propGrid.GetRegisteredFeel("radiobutton")
        MyProp.Property.Value.Look = New PropertyRadioButtonLook()
        ' VERY IMPORTANT LINE OF CODE 
        MyProp.Property.HeightMultiplier = MyProp.Property.Value.GetDisplayedValues().Length
        MyProp.Property.Comment = "Sets the task for this activity."
        ' The ExerciseSetUpdate override reruns SetSolutions, which is where Task takes effect,
        ' and it keeps the existing numbers.
        MyProp.Property.Tag = Enumerations.PropertyTagEnumeration.ExerciseSetUpdate

        ' *** CURRENCY *** '
        MyProp = propGrid.AppendProperty(StartingProp, 3, "Currency", Me, "Currency", "")
        MyProp.Property.Feel = propGrid.GetRegisteredFeel("radiobutton")
        MyProp.Property.Value.Look = New PropertyRadioButtonLook()
        ' VERY IMPORTANT LINE OF CODE 
        MyProp.Property.HeightMultiplier = MyProp.Property.Value.GetDisplayedValues().Length
        MyProp.Property.Comment = "Sets the currency type."
        MyProp.Property.Tag = Enumerations.PropertyTagEnumeration.ExerciseSetUpdate

        ' *** RANGE *** '
        Dim Low As String = 1.ToString("N0", System.Globalization.CultureInfo.CurrentCulture)
        Dim RangeSeparator As String = " to "
        Dim High As String = 9999999999999L.ToString("N0", System.Globalization.CultureInfo.CurrentCulture)
        Dim ValidRange As String = Low & RangeSeparator & High

        ' *** RANGE HIGH *** '
        MyProp = propGrid.AppendProperty(StartingProp, 1, "Range High", Me, "RangeHigh", "")
        MyProp.Property.Comment = "Sets the high end of the value range. Valid values: " & ValidRange
        ' Tagged ExerciseSetGenerate because GenerateNewData is the only method that reads the
        ' range.
        MyProp.Property.Tag = Enumerations.PropertyTagEnumeration.ExerciseSetGenerate

        ' *** RANGE LOW *** '
        MyProp = propGrid.AppendProperty(StartingProp, 1, "Range Low", Me, "RangeLow", "")
        MyProp.Property.Comment = "Sets the low end of the value range. Valid values: " & ValidRange
        MyProp.Property.Tag = Enumerations.PropertyTagEnumeration.ExerciseSetGenerate

        ' *** DISTRIBUTION *** '
        MyProp = propGrid.AppendProperty(StartingProp, 3, "Distribution", Me, "Distribution", "")
        MyProp.Property.Feel = propGrid.GetRegisteredFeel("radiobutton")
        MyProp.Property.Value.Look = New PropertyRadioButtonLook()
        ' VERY IMPORTANT LINE OF CODE 
        MyProp.Property.HeightMultiplier = MyProp.Property.Value.GetDisplayedValues().Length
        MyProp.Property.Comment = "Determines whether numbers have a normal or balanced distribution of values across the selected range."
        ' Distribution is also read only by GenerateNewData, so it shares the range's tag.
        MyProp.Property.Tag = Enumerations.PropertyTagEnumeration.ExerciseSetGenerate

        ' *** CONJUNCTION HUNDREDS AND TENS *** '
        MyProp = propGrid.AppendProperty(StartingProp, 2, "Conjunction - Hundreds and Tens", Me, "ConjunctionHundreds", "")
        MyProp.Property.Feel = propGrid.GetRegisteredFeel("checkbox")
        MyProp.Property.Value.Look = New PropertyCheckboxLook()
        ' Tagged like Task, since SetSolutions copies both conjunction flags into the value sets.
        MyProp.Property.Tag = Enumerations.PropertyTagEnumeration.ExerciseSetUpdate
        MyProp.Property.Comment = "Determines whether a conjunction is used between hundreds and tens."

        ' *** CONJUNCTION DECIMALS *** '
        MyProp = propGrid.AppendProperty(StartingProp, 2, "Conjunction - Integers and Decimals", Me, "ConjunctionDecimals", "")
        MyProp.Property.Feel = propGrid.GetRegisteredFeel("checkbox")
        MyProp.Property.Value.Look = New PropertyCheckboxLook()
        MyProp.Property.Tag = Enumerations.PropertyTagEnumeration.ExerciseSetUpdate
        MyProp.Property.Comment = "Determines whether a conjunction is used between integer values and decimal values."

        MyBase.GetFinalProperties(propGrid)
    End Sub  ' Sub: GetProperties
#End Region

End Class
End Namespace
