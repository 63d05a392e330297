' Holds a value range, a distribution choice and a rounding flag, and shows them as editable rows
' in a SmartPropertyGrid. GetProperties adds a subcategory under the given category and binds each
' of the four rows to a property of this instance by name. Range and distribution rows are tagged
' ExerciseSetGenerate, the rounding row ExerciseSetUpdate.
Imports System.ComponentModel
Imports VisualHint.SmartPropertyGrid

Public Class MinuendProperties
    Implements ICloneable

    '**** PROPERTIES ****

    <Browsable(True), PropertyValidatorAttribute(GetType(PropertyValidatorMinMax), -9999999999999999, 9999999999999999)> _
    Public Property RangeHigh() As Long
        Get
            Return _rangeHigh
        End Get
        Set(ByVal value As Long)
            _rangeHigh = value
        End Set
    End Property


    ''' <summary>
    ''' The setters store any Long; the limits of plus or minus 9,999,999,999,999,999 come only from
    ''' the validator attribute.
    ''' </summary>
    <Browsable(True), PropertyValidatorAttribute(GetType(PropertyValidatorMinMax), -9999999999999999, 9999999999999999)> _
    Public Property RangeLow() As Long
        Get
            Return _rangeLow
        End Get
        Set(ByVal value As Long)
            _rangeLow = value
        End Set
    End Property

    ''' <summary>
    ''' The two strings label the enumeration's values in the grid, and their count later sets the
    ''' row height.
    ''' </summary>
    <Browsable(True), _
    PropertyValueDisplayedAsAttribute(New String() {"Normal", "Balanced"})> _
    Public Property Distribution() As Enumerations.DistributionEnumeration
        Get
            Return _distribution
        End Get
        Set(ByVal value As Enumerations.DistributionEnumeration)
            _distribution = value
        End Set
    End Property

    <Browsable(True), PropertyValueDisplayedAsAttribute(New String() {"", ""})> _
    Public Property Round() As Boolean
        Get
            Return _round
        End Get
        Set(ByVal value As Boolean)
            _round = value
        End Set
    End Property

    '*** MEMBER VARIABLES ***

    Private _rangeHigh As Long = 99
    ''' <summary>
    ''' New instances start with a range of 10 to 99, Normal distribution, and _round at its default
    ''' False.
    ''' </summary>
    Private _rangeLow As Long = 10
    Private _distribution As Enumerations.DistributionEnumeration = Enumerations.DistributionEnumeration.Normal
    Private _round As Boolean

    '*** METHODS ***

    Public Function Clone() As Object Implements System.ICloneable.Clone
        ' Every field is a value type, so this shallow copy is independent of the original.
        Dim newProperties As MinuendProperties = MemberwiseClone()
        Return newProperties
    End Function

    Public Sub GetProperties(ByVal propGrid As PropertyGrid, ByVal categoryEnum As PropertyEnumerator, ByVal subcategoryName As String)
        ' Fails before anything is added to the grid.
        If propGrid Is Nothing Then
            Throw New ArgumentNullException("propGrid")
        End If

        Dim subCategoryEnum As PropertyEnumerator = Nothing
        Dim propEnum As PropertyEnumerator = Nothing

        subCategoryEnum = propGrid.AppendSubCategory(categoryEnum, 1, subcategoryName)

        ' The range text uses the same limits as the validator attributes, grouped in the user's
        ' culture, e.g. -9,999,999,999,999,999 to 9,999,999,999,999,999 under an English culture.
        Dim rangeLowString As String = (-9999999999999999).ToString("N0", System.Globalization.CultureInfo.CurrentCulture)
        Dim rangeString As String = " to "
        Dim rangeHighString As String = (9999999999999999).ToString("N0", System.Globalization.CultureInfo.CurrentCulture)
        Dim RangeDescriptionString As String = rangeLowString & rangeString & rangeHighString

        propEnum = propGrid.AppendProperty(subCategoryEnum, 1, "Range High", Me, "RangeHigh", "")
        propEnum.Property.Comment = "Sets the high end of the value range. Valid values: " & RangeDescriptionString
        propEnum.Property.Tag = Enumerations.PropertyTagEnumeration.ExerciseSetGenerate

        propEnum = propGrid.AppendProperty(subCategoryEnum, 1, "Range Low", Me, "RangeLow", "")
        propEnum.Property.Comment = "Sets the low end of the value range. Valid values: " & RangeDescriptionString
        propEnum.Property.Tag = Enumerations.PropertyTagEnumeration.ExerciseSetGenerate

        propEnum = propGrid.AppendProperty(subCategoryEnum, 3, "Distribution", Me, "Distribution", "")
        propEnum.Property.Feel = propGrid.GetRegisteredFeel("radiobutton")
        propEnum.Property.Value.Look = New PropertyRadioButtonLook
        ' One row per displayed value, two from the Normal and Balanced strings, so both radio
        ' buttons are visible.
        propEnum.Property.HeightMultiplier = propEnum.Property.Value.GetDisplayedValues.Length
        propEnum.Property.Comment = "Determines whether numbers have a normal or balanced distribution of values across the selected range."
        propEnum.Property.Tag = Enumerations.PropertyTagEnumeration.ExerciseSetGenerate

        propEnum = propGrid.AppendProperty(subCategoryEnum, 2, "Round", Me, "Round", "")
        propEnum.Property.Feel = propGrid.GetRegisteredFeel("checkbox")
        propEnum.Property.Value.Look = New PropertyCheckboxLook
        propEnum.Property.Comment = "Determines whether numbers are rounded down to highest value. Example: 289 becomes 200."
        ' Round alone takes ExerciseSetUpdate, so code reading the tag can treat a rounding change
        ' apart from a range or distribution change.
        propEnum.Property.Tag = Enumerations.PropertyTagEnumeration.ExerciseSetUpdate

    End Sub

End Class
