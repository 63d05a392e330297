' Holds the range, distribution and rounding settings for the second addend and exposes them as
' editable rows in a SmartPropertyGrid. The four properties keep their values in private fields,
' and GetProperties binds each grid row to those properties on this instance by name. Edits made
' in the grid therefore land directly in the fields. Clone gives an independent copy because every
' field is a value type.
Imports System.ComponentModel
Imports ZallaLor.MathResourceStudio5.Enumerations
Imports VisualHint.SmartPropertyGrid

Public Class Addend2Properties
  Implements ICloneable

  ''' <summary>
  ''' The default range is 10 to 99. The setters store any value, so nothing here keeps RangeLow at
  ''' or below RangeHigh.
  ''' </summary>
  Private _rangeHigh As Int64 = 99
  Private _rangeLow As Int64 = 10
  Private _distribution As DistributionEnumeration = DistributionEnumeration.Normal
  Private _round As Boolean

  ''' <summary>
  ''' A memberwise copy is enough because all four fields are Int64, an enum or Boolean, so the copy
  ''' shares no state with the original.
  ''' </summary>
  Public Function Clone() As Object Implements ICloneable.Clone
    Return Me.MemberwiseClone()
  End Function

  ''' <summary>
  ''' The validator limits grid input to plus or minus sixteen nines. GetProperties repeats the same
  ''' two bounds in the row's help text, so change them together.
  ''' </summary>
  <Browsable(True), PropertyValidator(GetType(PropertyValidatorMinMax), -9999999999999999L, 9999999999999999L)> _
  Public Property RangeHigh() As Int64
    Get
      Return _rangeHigh
    End Get
    Set(ByVal value As Int64)
      _rangeHigh = value
    End Set
  End Property

  <Browsable(True), PropertyValidator(GetType(PropertyValidatorMinMax), -9999999999999999L, 9999999999999999L)> _
  Public Property RangeLow() As Int64
    Get
      Return _rangeLow
    End Get
    Set(ByVal value As Int64)
      _rangeLow = value
    End Set
  End Property

  <Browsable(True), PropertyValueDisplayedAs("Normal", "Balanced")> _
  Public Property Distribution() As DistributionEnumeration
    Get
      Return _distribution
    End Get
    Set(ByVal value As DistributionEnumeration)
      _distribution = value
    End Set
  End Property

  ''' <summary>
  ''' The empty display names for Round leave the checkbox look set in GetProperties to show the
  ''' value.
  ''' </summary>
  <Browsable(True)> _
    <PropertyValueDisplayedAs("", "")> _
    Public Property Round() As Boolean
    Get
      Return _round
    End Get
    Set(ByVal value As Boolean)
      _round = value
    End Set
  End Property

  ''' <summary>
  ''' Adds a subcategory under categoryEnum and appends the four rows to it. Each row is bound to
  ''' this instance, so the caller must pass the object it later reads settings from.
  ''' </summary>
  Public Sub GetProperties(ByVal propGrid As PropertyGrid, ByVal categoryEnum As PropertyEnumerator, ByVal subcategoryName As String)
    If propGrid Is Nothing Then Throw New ArgumentNullException("propGrid")
    Dim subCategoryEnum As PropertyEnumerator = Nothing
    Dim propEnum As PropertyEnumerator = Nothing

    subCategoryEnum = propGrid.AppendSubCategory(categoryEnum, 1, subcategoryName)

    ' "N0" with the current culture adds group separators and no decimals, so in an en-US culture
    ' the help text reads "-9,999,999,999,999,999 to 9,999,999,999,999,999".
    Dim lowRange As String = (-9999999999999999L).ToString("N0", System.Globalization.CultureInfo.CurrentCulture)
    Dim rangeSeperator As String = " to "
    Dim highRange As String = (9999999999999999L).ToString("N0", System.Globalization.CultureInfo.CurrentCulture)
    Dim range As String = lowRange + rangeSeperator + highRange

    propEnum = propGrid.AppendProperty(subCategoryEnum, 1, "Range High", Me, "RangeHigh")
    propEnum.Property.Comment = "Sets the high end of the value range. Valid values: " + range
    propEnum.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate
    propEnum = propGrid.AppendProperty(subCategoryEnum, 1, "Range Low", Me, "RangeLow")
    propEnum.Property.Comment = "Sets the low end of the value range. Valid values: " + range
    propEnum.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate

    propEnum = propGrid.AppendProperty(subCategoryEnum, 3, "Distribution", Me, "Distribution")
    propEnum.Property.Feel = propGrid.GetRegisteredFeel("radiobutton")
    propEnum.Property.Value.Look = New PropertyRadioButtonLook
    ' Gives the radio-button row one line per displayed value, which is two for Normal and
    ' Balanced.
    propEnum.Property.HeightMultiplier = propEnum.Property.Value.GetDisplayedValues.Length
    propEnum.Property.Comment = "Determines whether numbers have a normal or balanced distribution of values across the selected range."
    propEnum.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate

    propEnum = propGrid.AppendProperty(subCategoryEnum, 2, "Round", Me, "Round")
    propEnum.Property.Feel = propGrid.GetRegisteredFeel("checkbox")
    propEnum.Property.Value.Look = New PropertyCheckboxLook
    propEnum.Property.Comment = "Determines whether numbers are rounded down to highest value. Example: 289 becomes 200."
    ' Round carries a different tag from the range and distribution rows, so the grid's owner can
    ' tell the two kinds of change apart.
    propEnum.Property.Tag = PropertyTagEnumeration.ExerciseSetUpdate
  End Sub
End Class
