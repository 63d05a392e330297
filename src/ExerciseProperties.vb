' Two parallel classes hold number-generation settings and show them in a SmartPropertyGrid. Each
' keeps a value range, a distribution, a decimals setting and a round flag, defaulting to 10 to
' 99, Normal, "0" and False. GetProperties appends a subcategory under the given category and
' binds one row per property to this instance by property name. Each row gets help text, an editor
' look, and a tag that separates range and distribution from decimals and round. The classes
' differ in their range limits, in the identifier given to the Decimals row, and in the currency
' flag that can disable Decimals.
Imports ZallaLor.MathResourceStudio5.MyMath
Imports ZallaLor.MathResourceStudio5.Properties.TypeConverters
Imports ZallaLor.MathResourceStudio5.Properties.Editors

''' <summary>
''' Grid rows are bound to these properties by name strings in GetProperties, so renaming a property
''' means changing the matching string there.
''' </summary>
Public Class MultiplicandProperties
    Implements ICloneable

#Region "Private Variable Declarations"

    ''' <summary>
    ''' The defaults give two-digit values from 10 to 99, with Normal distribution and no rounding.
    ''' </summary>
    Private _rangeHigh As Long = 99
    Private _rangeLow As Long = 10
    Private _distribution As Enumerations.DistributionEnumeration = Enumerations.DistributionEnumeration.Normal
    ''' <summary>
    ''' Decimals is held as text, edited through EditorDecimals and converted by ConverterGeneric,
    ''' and its default is "0".
    ''' </summary>
    Private _decimals As String = CStr(0)
    Private _round As Boolean

#End Region

#Region "Public Methods"

    ''' <summary>
    ''' A shallow copy is enough because every field is a Long, an enum, a Boolean or an immutable
    ''' String, so the copy shares nothing that can change.
    ''' </summary>
    Public Function Clone() As Object Implements System.ICloneable.Clone
        Return MemberwiseClone()
    End Function

#End Region

#Region "Public Properties"

    ''' <summary>
    ''' The validator attribute limits grid entries to plus or minus 9,999,999,999,999. The setter
    ''' itself stores any Long, and neither setter compares the two ends of the range.
    ''' </summary>
    <VisualHint.SmartPropertyGrid.PropertyValidator(GetType(VisualHint.SmartPropertyGrid.PropertyValidatorMinMax), _
    -9999999999999L, 9999999999999L), _
    System.ComponentModel.Browsable(True)> _
    Public Property RangeHigh() As Long
        Get
            Return _rangeHigh
        End Get
        Set(ByVal Value As Long)
            _rangeHigh = Value
        End Set
    End Property

    <VisualHint.SmartPropertyGrid.PropertyValidator(GetType(VisualHint.SmartPropertyGrid.PropertyValidatorMinMax), _
    -9999999999999L, 9999999999999L), _
    System.ComponentModel.Browsable(True)> _
    Public Property RangeLow() As Long
        Get
            Return _rangeLow
        End Get
        Set(ByVal Value As Long)
            _rangeLow = Value
        End Set
    End Property

    ''' <summary>
    ''' Normal and Balanced are the texts shown for the enum's values. Their count also sets the
    ''' Distribution row's height in GetProperties.
    ''' </summary>
    <VisualHint.SmartPropertyGrid.PropertyValueDisplayedAs("Normal", "Balanced"), _
    System.ComponentModel.Browsable(True)> _
    Public Property Distribution() As Enumerations.DistributionEnumeration
        Get
            Return _distribution
        End Get
        Set(ByVal value As Enumerations.DistributionEnumeration)
            _distribution = value
        End Set
    End Property

    <System.ComponentModel.Editor(GetType(EditorDecimals), GetType(System.Drawing.Design.UITypeEditor)), _
    System.ComponentModel.TypeConverter(GetType(ConverterGeneric)), _
    System.ComponentModel.Browsable(True)> _
    Public Property Decimals() As String
        Get
            Return _decimals
        End Get
        Set(ByVal value As String)
            _decimals = value
        End Set
    End Property

    <System.ComponentModel.Browsable(True), _
    VisualHint.SmartPropertyGrid.PropertyValueDisplayedAs(MyMath.Constants.SSmartPropertyGridEmptyString, MyMath.Constants.SSmartPropertyGridEmptyString)> _
    Public Property Round() As Boolean
        Get
            Return _round
        End Get
        Set(ByVal Value As Boolean)
            _round = Value
        End Set
    End Property

#End Region

#Region "Internal Methods"

    ''' <summary>
    ''' Method that determines which properties appear in the PropertyGrid.
    ''' </summary>
    ''' <param name="propGrid">A reference to the containing grid.</param>
    ''' <param name="categoryEnum">The enumerator used to create categories.</param>
    ''' <param name="subcategoryName">The text that will display as the name of the subcategory that contains the properties.</param>
    ''' <exception cref="ArgumentNullException">An ArgumentNullException is thrown if PropGrid is passed in as Nothing.</exception>
    Public Sub GetProperties(ByVal propGrid As VisualHint.SmartPropertyGrid.PropertyGrid, ByVal categoryEnum As VisualHint.SmartPropertyGrid.PropertyEnumerator, _
                                                 ByVal subcategoryName As String, ByVal isCurrency As Boolean)

        'make sure the grid is OK
        If propGrid Is Nothing Then
            ' This check comes first because every step below calls into propGrid.
            Throw New ArgumentNullException("propGrid")
        End If

        ' All rows are appended under one subcategory made from categoryEnum and subcategoryName.
        Dim subcategoryEnum As VisualHint.SmartPropertyGrid.PropertyEnumerator = Nothing
        Dim prop As VisualHint.SmartPropertyGrid.PropertyEnumerator = Nothing
        'add subcategory
        subcategoryEnum = propGrid.AppendSubCategory(categoryEnum, 1, subcategoryName)

        '***Add Properties (Select Page of Categories, Subcategories, & Properties)
        Dim ValidValueMinMin As String
        Dim ValidValueMinMax As String
        Dim ValidValues As String

        ' The help text repeats the validator limits, formatted with the current culture's group
        ' separators, e.g. "-9,999,999,999,999 to 9,999,999,999,999" under en-US. A changed limit
        ' must be changed both here and in the attributes.
        ValidValueMinMin = (-9999999999999L).ToString("N0", System.Globalization.CultureInfo.CurrentCulture)
        ValidValueMinMax = " to "
        ValidValueMinMax = ValidValueMinMin & ValidValueMinMax & (9999999999999L).ToString("N0", System.Globalization.CultureInfo.CurrentCulture)
        ValidValues = ValidValueMinMax

        ' Range rows, like Distribution, are tagged ExerciseSetGenerate, while Decimals and Round
        ' carry ExerciseSetUpdate.
        prop = propGrid.AppendProperty(subcategoryEnum, 1, "Range High", Me, "RangeHigh", MyMath.Constants.SSmartPropertyGridEmptyString)
        prop.Property.Comment = "Sets the high end of the value range. Valid values: " & ValidValues
        prop.Property.Tag = Enumerations.PropertyTagEnumeration.ExerciseSetGenerate

        prop = propGrid.AppendProperty(subcategoryEnum, 1, "Range Low", Me, "RangeLow", MyMath.Constants.SSmartPropertyGridEmptyString)
        prop.Property.Comment = "Sets the low end of the value range. Valid values: " & ValidValues
        prop.Property.Tag = Enumerations.PropertyTagEnumeration.ExerciseSetGenerate

        prop = propGrid.AppendProperty(subcategoryEnum, 3, "Distribution", Me, "Distribution", MyMath.Constants.SSmartPropertyGridEmptyString)
        ' A radio-button feel and look replace the default editor. HeightMultiplier sizes the row
        ' by the number of displayed values, two here, so each choice gets its own line.
        prop.Property.Feel = propGrid.GetRegisteredFeel("radiobutton")
        prop.Property.Value.Look = New VisualHint.SmartPropertyGrid.PropertyRadioButtonLook()
        prop.Property.HeightMultiplier = prop.Property.Value.GetDisplayedValues().Length
        prop.Property.Comment = "Determines whether numbers have a normal or balanced distribution of values across the selected range."
        prop.Property.Tag = Enumerations.PropertyTagEnumeration.ExerciseSetGenerate

        ' When the currency flag is set, the Decimals row is still added but disabled, so its
        ' value is shown but cannot be edited in the grid.
        prop = propGrid.AppendProperty(subcategoryEnum, 8001, "Decimals", Me, "Decimals", MyMath.Constants.SSmartPropertyGridEmptyString)
        prop.Property.Tag = Enumerations.PropertyTagEnumeration.ExerciseSetUpdate
        prop.Property.Comment = "Sets the number of decimal places in each number."
        If isCurrency = True Then
            propGrid.EnableProperty(prop, False)
        End If

        prop = propGrid.AppendProperty(subcategoryEnum, 2, "Round", Me, "Round", MyMath.Constants.SSmartPropertyGridEmptyString)
        ' The checkbox feel and look let Round be toggled in place, and its row is tagged like
        ' Decimals.
        prop.Property.Feel = propGrid.GetRegisteredFeel("checkbox")
        prop.Property.Value.Look = New VisualHint.SmartPropertyGrid.PropertyCheckboxLook()
        prop.Property.Comment = "Determines whether numbers are rounded down to highest value. Example: 289 becomes 200."
        prop.Property.Tag = Enumerations.PropertyTagEnumeration.ExerciseSetUpdate

    End Sub

#End Region

End Class

''' <summary>
''' Mirrors MultiplicandProperties with the same settings and defaults, but with range limits of
''' plus or minus 99,999 and no currency handling.
''' </summary>
Public Class MultiplierProperties
    Implements ICloneable

#Region "Private Variable Declarations"

    ''' <summary>
    ''' The defaults match MultiplicandProperties: 10 to 99, Normal, "0" decimals and no rounding.
    ''' </summary>
    Private _rangeHigh As Long = 99
    Private _rangeLow As Long = 10
    Private _distribution As Enumerations.DistributionEnumeration = Enumerations.DistributionEnumeration.Normal
    Private _decimals As String = CStr(0)
    Private _round As Boolean

#End Region

#Region "Public Methods"

    ''' <summary>
    ''' As in MultiplicandProperties, every field is a value type or a String, so MemberwiseClone
    ''' yields an independent copy.
    ''' </summary>
    Public Function Clone() As Object Implements System.ICloneable.Clone
        Return MemberwiseClone()
    End Function

#End Region

#Region "Public Properties"

    ''' <summary>
    ''' Both range ends are limited to plus or minus 99,999 in the grid, and these figures must
    ''' match the help text built in GetProperties.
    ''' </summary>
    <VisualHint.SmartPropertyGrid.PropertyValidator(GetType(VisualHint.SmartPropertyGrid.PropertyValidatorMinMax), _
    -99999L, 99999L), _
    System.ComponentModel.Browsable(True)> _
    Public Property RangeHigh() As Long
        Get
            Return _rangeHigh
        End Get
        Set(ByVal Value As Long)
            _rangeHigh = Value
        End Set
    End Property

    <VisualHint.SmartPropertyGrid.PropertyValidator(GetType(VisualHint.SmartPropertyGrid.PropertyValidatorMinMax), _
    -99999L, 99999L), _
    System.ComponentModel.Browsable(True)> _
    Public Property RangeLow() As Long
        Get
            Return _rangeLow
        End Get
        Set(ByVal Value As Long)
            _rangeLow = Value
        End Set
    End Property

    <VisualHint.SmartPropertyGrid.PropertyValueDisplayedAs("Normal", "Balanced"), _
    System.ComponentModel.Browsable(True)> _
    Public Property Distribution() As Enumerations.DistributionEnumeration
        Get
            Return _distribution
        End Get
        Set(ByVal value As Enumerations.DistributionEnumeration)
            _distribution = value
        End Set
    End Property

    <System.ComponentModel.Browsable(True), _
    System.ComponentModel.Editor(GetType(EditorDecimals), GetType(System.Drawing.Design.UITypeEditor)), _
    System.ComponentModel.TypeConverter(GetType(ConverterGeneric))> _
    Public Property Decimals() As String
        Get
            Return _decimals
        End Get
        Set(ByVal value As String)
            _decimals = value
        End Set
    End Property

    ''' <summary>
    ''' Round is shown through the checkbox feel and look set up in GetProperties.
    ''' </summary>
    <System.ComponentModel.Browsable(True), _
    VisualHint.SmartPropertyGrid.PropertyValueDisplayedAs(MyMath.Constants.SSmartPropertyGridEmptyString, MyMath.Constants.SSmartPropertyGridEmptyString)> _
    Public Property Round() As Boolean
        Get
            Return _round
        End Get
        Set(ByVal Value As Boolean)
            _round = Value
        End Set
    End Property

#End Region

#Region "Internal Methods"

    ''' <summary>
    ''' Method that determines which properties appear in the PropertyGrid.
    ''' </summary>
    ''' <param name="propGrid">A reference to the containing grid.</param>
    ''' <param name="categoryEnum">The enumerator used to create categories.</param>
    ''' <param name="subcategoryName">The text that will display as the name of the subcategory that contains the properties.</param>
    ''' <exception cref="ArgumentNullException">An ArgumentNullException is thrown if PropGrid is passed in as Nothing.</exception>
    Public Sub GetProperties(ByVal propGrid As VisualHint.SmartPropertyGrid.PropertyGrid, _
        ByVal categoryEnum As VisualHint.SmartPropertyGrid.PropertyEnumerator, _
        ByVal subcategoryName As String)

        'make sure the grid is OK
        If propGrid Is Nothing Then
            ' This check fails before any grid call when no grid is given.
            Throw New ArgumentNullException("propGrid")
        End If

        Dim subcategoryEnum As VisualHint.SmartPropertyGrid.PropertyEnumerator = Nothing
        Dim prop As VisualHint.SmartPropertyGrid.PropertyEnumerator = Nothing
        'add subcategory
        subcategoryEnum = propGrid.AppendSubCategory(categoryEnum, 1, subcategoryName)

        '***Add Properties (Select Page of Categories, Subcategories, & Properties)
        Dim ValidValueMinMin As String
        Dim ValidValueMinMax As String
        Dim ValidValues As String

        ' The Integer literals format like the validator's Long limits and give "-99,999 to
        ' 99,999" under en-US.
        ValidValueMinMin = (-99999).ToString("N0", System.Globalization.CultureInfo.CurrentCulture)
        ValidValueMinMax = " to "
        ValidValueMinMax = ValidValueMinMin & ValidValueMinMax & (99999).ToString("N0", System.Globalization.CultureInfo.CurrentCulture)
        ValidValues = ValidValueMinMax

        ' Rows bind by property name and carry the same tags as the other class: generate for
        ' range and distribution, update for decimals and round.
        prop = propGrid.AppendProperty(subcategoryEnum, 1, "Range High", Me, "RangeHigh", MyMath.Constants.SSmartPropertyGridEmptyString)
        prop.Property.Comment = "Sets the high end of the value range. Valid values: " & ValidValues
        prop.Property.Tag = Enumerations.PropertyTagEnumeration.ExerciseSetGenerate

        prop = propGrid.AppendProperty(subcategoryEnum, 1, "Range Low", Me, "RangeLow", MyMath.Constants.SSmartPropertyGridEmptyString)
        prop.Property.Comment = "Sets the low end of the value range. Valid values: " & ValidValues
        prop.Property.Tag = Enumerations.PropertyTagEnumeration.ExerciseSetGenerate

        prop = propGrid.AppendProperty(subcategoryEnum, 3, "Distribution", Me, "Distribution", MyMath.Constants.SSmartPropertyGridEmptyString)
        ' The radio rows are sized from the displayed-value count, as in MultiplicandProperties.
        prop.Property.Feel = propGrid.GetRegisteredFeel("radiobutton")
        prop.Property.Value.Look = New VisualHint.SmartPropertyGrid.PropertyRadioButtonLook()
        prop.Property.HeightMultiplier = prop.Property.Value.GetDisplayedValues().Length
        prop.Property.Comment = "Determines whether numbers have a normal or balanced distribution of values across the selected range."
        prop.Property.Tag = Enumerations.PropertyTagEnumeration.ExerciseSetGenerate

        ' This method takes no currency parameter, so the Decimals row here is always editable.
        prop = propGrid.AppendProperty(subcategoryEnum, 8002, "Decimals", Me, "Decimals", MyMath.Constants.SSmartPropertyGridEmptyString)
        prop.Property.Tag = Enumerations.PropertyTagEnumeration.ExerciseSetUpdate
        prop.Property.Comment = "Sets the number of decimal places in each number."

        prop = propGrid.AppendProperty(subcategoryEnum, 2, "Round", Me, "Round", MyMath.Constants.SSmartPropertyGridEmptyString)
        ' Round uses the same checkbox feel and look and the same update tag as in
        ' MultiplicandProperties.
        prop.Property.Feel = propGrid.GetRegisteredFeel("checkbox")
        prop.Property.Value.Look = New VisualHint.SmartPropertyGrid.PropertyCheckboxLook()
        prop.Property.Comment = "Determines whether numbers are rounded down to highest value. Example: 289 becomes 200."
        prop.Property.Tag = Enumerations.PropertyTagEnumeration.ExerciseSetUpdate

    End Sub

#End Region

End Class
