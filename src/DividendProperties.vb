''' <summary>
''' Holds the settings for generating dividends, which are the value range, distribution, decimal
''' places and rounding, and shows them as rows of a SmartPropertyGrid. GetProperties binds each row
''' to a property of this object by name, so edits in the grid write to these fields. Range and
''' distribution rows are tagged ExerciseSetGenerate, and decimals and round rows ExerciseSetUpdate.
''' Clone returns a shallow copy; every field is a Long, enum, String or Boolean, so the copy shares
''' no mutable state with the original.
''' </summary>
Public Class DividendProperties
    Implements ICloneable

    ''' <summary>
    ''' Defaults give a range of 100 to 999; the validator limits each end to -9999999999999 through
    ''' 9999999999999, the bounds also quoted in the grid comments.
    ''' </summary>
    Private _rangeHigh As Long = 999
    <VisualHint.SmartPropertyGrid.PropertyValidator(GetType(VisualHint.SmartPropertyGrid.PropertyValidatorMinMax), -9999999999999L, 9999999999999L), System.ComponentModel.Browsable(True)> _
    Public Property RangeHigh() As Long
        Get
            Return Me._rangeHigh
        End Get
        Set(ByVal value As Long)
            Me._rangeHigh = value
        End Set
    End Property

    Private _rangeLow As Long = 100
    <System.ComponentModel.Browsable(True), VisualHint.SmartPropertyGrid.PropertyValidator(GetType(VisualHint.SmartPropertyGrid.PropertyValidatorMinMax), -9999999999999L, 9999999999999L)> _
    Public Property RangeLow() As Long
        Get
            Return Me._rangeLow
        End Get
        Set(ByVal value As Long)
            Me._rangeLow = value
        End Set
    End Property

    Private _distribution As Enumerations.DistributionEnumeration = Enumerations.DistributionEnumeration.Normal
    ''' <summary>
    ''' The two strings label the enumeration's values, in order, on the grid's radio buttons.
    ''' </summary>
    <VisualHint.SmartPropertyGrid.PropertyValueDisplayedAs(New String() {"Normal", "Balanced"}), System.ComponentModel.Browsable(True)> _
    Public Property Distribution() As Enumerations.DistributionEnumeration
        Get
            Return Me._distribution
        End Get
        Set(ByVal value As Enumerations.DistributionEnumeration)
            Me._distribution = value
        End Set
    End Property

    ''' <summary>
    ''' Kept as text and edited through the custom decimals editor and converter; it starts as the
    ''' text of 0.
    ''' </summary>
    Private _decimals As String = CStr(0)
    <System.ComponentModel.TypeConverter(GetType(Properties.TypeConverters.ConverterGeneric)), System.ComponentModel.Editor(GetType(Properties.Editors.EditorDecimals), GetType(System.Drawing.Design.UITypeEditor)), System.ComponentModel.Browsable(True)> _
    Public Property Decimals() As String
        Get
            Return Me._decimals
        End Get
        Set(ByVal value As String)
            Me._decimals = value
        End Set
    End Property

    Private _round As Boolean
    ''' <summary>
    ''' Empty display strings leave the checkbox with no caption for either state.
    ''' </summary>
    <VisualHint.SmartPropertyGrid.PropertyValueDisplayedAs(New String() {"", ""}), System.ComponentModel.Browsable(True)> _
    Public Property Round() As Boolean
        Get
            Return Me._round
        End Get
        Set(ByVal value As Boolean)
            Me._round = value
        End Set
    End Property

    Public Sub GetProperties(ByVal propGrid As VisualHint.SmartPropertyGrid.PropertyGrid, _
       ByVal categoryEnum As VisualHint.SmartPropertyGrid.PropertyEnumerator, _
       ByVal subcategoryName As String, _
       ByVal isCurrency As Boolean)

        ' Only propGrid is checked; categoryEnum goes straight to AppendSubCategory.
        If (propGrid Is Nothing) Then
            Throw New ArgumentNullException("propGrid")
        End If

        Dim subcategoryEnum As VisualHint.SmartPropertyGrid.PropertyEnumerator = Nothing
        Dim propEnum As VisualHint.SmartPropertyGrid.PropertyEnumerator = Nothing

        'range
        subcategoryEnum = propGrid.AppendSubCategory(categoryEnum, 1, subcategoryName)
        ' N0 in the current culture shows the validator bounds with the user's group separators
        ' and no decimals.
        Dim validValues As String = (-9999999999999L).ToString("N0", System.Globalization.CultureInfo.CurrentCulture) & " to " & (9999999999999L).ToString("N0", System.Globalization.CultureInfo.CurrentCulture)
        propEnum = propGrid.AppendProperty(subcategoryEnum, 1, "Range High", Me, "RangeHigh", "")
        propEnum.Property.Comment = "Sets the high end of the value range. Valid values: " & validValues
        ' Range and distribution rows carry the generate tag; decimals and round rows below carry
        ' the update tag.
        propEnum.Property.Tag = Enumerations.PropertyTagEnumeration.ExerciseSetGenerate

        propEnum = propGrid.AppendProperty(subcategoryEnum, 1, "Range Low", Me, "RangeLow", "")
        propEnum.Property.Comment = "Sets the low end of the value range. Valid values: " & validValues
        propEnum.Property.Tag = Enumerations.PropertyTagEnumeration.ExerciseSetGenerate

        'distribution
        propEnum = propGrid.AppendProperty(subcategoryEnum, 3, "Distribution", Me, "Distribution", "")
        propEnum.Property.Feel = propGrid.GetRegisteredFeel("radiobutton")
        propEnum.Property.Value.Look = New VisualHint.SmartPropertyGrid.PropertyRadioButtonLook()
        ' One row height per displayed value, two here, so each radio button is visible.
        propEnum.Property.HeightMultiplier = propEnum.Property.Value.GetDisplayedValues().Length
        propEnum.Property.Comment = "Determines whether numbers have a normal or balanced distribution of values across the selected range."
        propEnum.Property.Tag = Enumerations.PropertyTagEnumeration.ExerciseSetGenerate

        'decimals
        propEnum = propGrid.AppendProperty(subcategoryEnum, 8001, "Decimals", Me, "Decimals", "")
        propEnum.Property.Tag = Enumerations.PropertyTagEnumeration.ExerciseSetUpdate
        propEnum.Property.Comment = "Sets the number of decimal places in each number."
        ' For currency exercises the Decimals row stays visible but cannot be edited.
        If (isCurrency = True) Then
            propGrid.EnableProperty(propEnum, False)
        End If

        'round
        propEnum = propGrid.AppendProperty(subcategoryEnum, 2, "Round", Me, "Round", "")
        propEnum.Property.Feel = propGrid.GetRegisteredFeel("checkbox")
        propEnum.Property.Value.Look = New VisualHint.SmartPropertyGrid.PropertyCheckboxLook()
        propEnum.Property.Comment = "Determines whether numbers are rounded down to highest value. Example: 289 becomes 200."
        propEnum.Property.Tag = Enumerations.PropertyTagEnumeration.ExerciseSetUpdate

    End Sub

    Public Function Clone() As Object Implements System.ICloneable.Clone
        ' A field-by-field copy is enough, since the fields are value types or immutable strings.
        Return Me.MemberwiseClone()
    End Function
End Class
