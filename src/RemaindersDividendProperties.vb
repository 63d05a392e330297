' Holds the range, distribution and round settings used to generate one kind of number, and shows
' them in a SmartPropertyGrid. GetProperties adds a sub-category whose rows are bound to this
' instance by property name, so grid edits go through the property setters. Clone gives each owner
' its own copy of the settings.
Option Strict On
Option Explicit On

Imports VisualHint.SmartPropertyGrid
Imports ZallaLor.MathResourceStudio5.MyMath
Imports ZallaLor.MathResourceStudio5.Enumerations
Imports System.ComponentModel
Imports System.Globalization

Public Class RemaindersDividendProperties

  Implements ICloneable

  ''' <summary>
  ''' The defaults give three-digit values, 100 to 999, until the range is changed.
  ''' </summary>
  Private _rangeHigh As Long = 999
  Private _rangeLow As Long = 100
  Private _distribution As DistributionEnumeration = DistributionEnumeration.Normal
  Private _round As Boolean


  ''' <summary>
  ''' Every field is a Long, an enum or a Boolean, so MemberwiseClone yields a copy that shares
  ''' nothing with this instance.
  ''' </summary>
  Public Function Clone() As Object Implements System.ICloneable.Clone
    Dim clonedObject As RemaindersDividendProperties
    clonedObject = CType(Me.MemberwiseClone, RemaindersDividendProperties)
    Return clonedObject
  End Function

  ''' <summary>
  ''' The validator bounds are ±9,999,999,999,999, the same numbers GetProperties formats into the
  ''' help text, so the two must change together. The setter stores the value as given, with no
  ''' comparison against RangeLow.
  ''' </summary>
  <Browsable(True), PropertyValidator(GetType(PropertyValidatorMinMax), -9999999999999, 9999999999999)> _
  Public Property RangeHigh() As Long
    Get
      Return Me._rangeHigh
    End Get
    Set(ByVal value As Long)
      Me._rangeHigh = value
    End Set
  End Property

  <Browsable(True), PropertyValidator(GetType(PropertyValidatorMinMax), -9999999999999, 9999999999999)> _
  Public Property RangeLow() As Long
    Get
      Return Me._rangeLow
    End Get
    Set(ByVal value As Long)
      Me._rangeLow = value
    End Set
  End Property

  <Browsable(True), PropertyValueDisplayedAs({"Normal", "Balanced"})> _
  Public Property Distribution() As DistributionEnumeration
    Get
      Return Me._distribution
    End Get
    Set(ByVal value As DistributionEnumeration)
      Me._distribution = value
    End Set
  End Property

  ''' <summary>
  ''' Both Boolean states map to empty display text, leaving the checkbox look to show the state.
  ''' </summary>
  <Browsable(True), PropertyValueDisplayedAs({"", ""})> _
  Public Property Round() As Boolean
    Get
      Return Me._round
    End Get
    Set(ByVal value As Boolean)
      Me._round = value
    End Set
  End Property

  ''' <summary>
  ''' A Nothing grid throws ArgumentNullException before anything is added. Otherwise one
  ''' sub-category goes under categoryEnum, holding four rows bound by name to this object's
  ''' properties.
  ''' </summary>
  Sub GetProperties(ByVal propGrid As PropertyGrid, ByVal categoryEnum As PropertyEnumerator, ByVal subcategoryName As String)
    If propGrid Is Nothing Then Throw New ArgumentNullException("propGrid")

    'variables
    Dim subcategoryOwner As PropertyEnumerator = Nothing
    Dim propOwner As PropertyEnumerator = Nothing

    'add sub-category        
    subcategoryOwner = propGrid.AppendSubCategory(categoryEnum, 1, subcategoryName)

    'set limits
    Dim rangeText As String
    ' Formats the validator bounds with group separators in the current culture, for example
    ' -9,999,999,999,999 to 9,999,999,999,999 in an English locale.
    rangeText = (-9999999999999).ToString("N0", CultureInfo.CurrentCulture) & " to " & (9999999999999).ToString("N0", CultureInfo.CurrentCulture)

    'add property
    propOwner = propGrid.AppendProperty(subcategoryOwner, _
                                                        1, _
                                                        "Range High", _
                                                        Me, "RangeHigh", "")
    propOwner.Property.Comment = "Sets the high end of the value range. Valid values: " & rangeText
    propOwner.Property.Tag = ZallaLor.MathResourceStudio5.Enumerations.PropertyTagEnumeration.ExerciseSetGenerate

    'add property
    propOwner = propGrid.AppendProperty(subcategoryOwner, _
                                                  1, _
                                                  "Range Low", _
                                                  Me, "RangeLow", "")
    propOwner.Property.Comment = "Sets the low end of the value range. Valid values: " & rangeText
    propOwner.Property.Tag = ZallaLor.MathResourceStudio5.Enumerations.PropertyTagEnumeration.ExerciseSetGenerate


    'add property
    propOwner = propGrid.AppendProperty(subcategoryOwner, _
                                                3, _
                                                "Distribution", _
                                                Me, "Distribution", "")
    propOwner.Property.Feel = propGrid.GetRegisteredFeel("radiobutton")
    propOwner.Property.Value.Look = New PropertyRadioButtonLook
    ' The row is as tall as the number of displayed choices, two here (Normal and Balanced), so
    ' each radio button gets its own line.
    propOwner.Property.HeightMultiplier = propOwner.Property.Value.GetDisplayedValues().Length
    propOwner.Property.Comment = "Determines whether numbers have a normal or balanced distribution of values across the selected range."
    propOwner.Property.Tag = ZallaLor.MathResourceStudio5.Enumerations.PropertyTagEnumeration.ExerciseSetGenerate

    'add property
    propOwner = propGrid.AppendProperty(subcategoryOwner, _
                                                        2, _
                                                        "Round", _
                                                        Me, "Round", "")
    propOwner.Property.Feel = propGrid.GetRegisteredFeel("checkbox")
    propOwner.Property.Value.Look = New PropertyCheckboxLook
    propOwner.Property.Comment = "Determines whether numbers are rounded down to highest value. Example: 289 becomes 200."
    ' Round is the only row tagged ExerciseSetUpdate; the other three rows carry
    ' ExerciseSetGenerate.
    propOwner.Property.Tag = ZallaLor.MathResourceStudio5.Enumerations.PropertyTagEnumeration.ExerciseSetUpdate
  End Sub

End Class
