' Holds the settings for generating the first addend of an exercise: a value range, a distribution
' choice and a rounding flag. GetProperties adds these settings to a SmartPropertyGrid
' subcategory, with each grid row bound to this instance by property name, so edits in the grid go
' straight into the fields. Clone returns a copy made by MemberwiseClone; every field is a value
' type, so the copy shares no state with the original.
Imports VisualHint.SmartPropertyGrid
Imports ZallaLor.MathResourceStudio5.Enumerations
Imports System.ComponentModel

Public Class Addend1Properties
    Implements ICloneable

#Region "Members"
    ''' <summary>
    ''' Together with _rangeLow, the default range is 10 to 99, the two-digit values. Neither setter
    ''' compares the two bounds.
    ''' </summary>
    Private _rangeHigh As Long = 99
    Private _rangeLow As Long = 10
    Private _distribution As DistributionEnumeration = DistributionEnumeration.Normal
    Private _round As Boolean
#End Region

    Public Function Clone() As Object Implements System.ICloneable.Clone
        Dim objCopy As Addend1Properties

        ' A memberwise copy is enough here because every field is a Long, an enum or a Boolean.
        objCopy = MemberwiseClone()

        Return objCopy
    End Function

#Region "Range High"
    ''' <summary>
    ''' The validator bounds are the same literals that GetProperties formats into the grid comment
    ''' text, so a change to one should be made to both.
    ''' </summary>
    <PropertyValidator(GetType(PropertyValidatorMinMax), -9999999999999999, 9999999999999999), Browsable(True)> Public Property RangeHigh As Long
        Get
            Return _rangeHigh
        End Get
        Set(ByVal value As Long)
            _rangeHigh = value
        End Set
    End Property
#End Region

#Region "Range Low"
    <PropertyValidator(GetType(PropertyValidatorMinMax), -9999999999999999, 9999999999999999), _
     Browsable(True)> Public Property RangeLow As Long
        Get
            Return _rangeLow
        End Get
        Set(ByVal value As Long)
            _rangeLow = value
        End Set
    End Property
#End Region

#Region "Value Distribution"
    ''' <summary>
    ''' The grid shows these two strings as the labels for the enum values.
    ''' </summary>
    <Browsable(True), PropertyValueDisplayedAs(New String() {"Normal", "Balanced"})> Public Property Distribution() As DistributionEnumeration
        Get
            Return _distribution
        End Get
        Set(ByVal value As DistributionEnumeration)
            _distribution = value
        End Set
    End Property
#End Region

#Region "Round"
    ''' <summary>
    ''' Both display strings are empty, so no text label is supplied for either Boolean state.
    ''' </summary>
    <Browsable(True), PropertyValueDisplayedAs(New String() {"", ""})> Public Property Round() As Boolean
        Get
            Return _round
        End Get
        Set(ByVal value As Boolean)
            _round = value
        End Set
    End Property
#End Region

#Region "Get Properties"
    ''' <summary>
    ''' Retrieves the available properties for the exercise.
    ''' </summary>
    ''' <param name="propGrid">Property Grid control that the object adds the property information to.</param>
    ''' <param name="categoryEnum">The current category.</param>
    ''' <param name="subcategoryName">String value that becomes the name of the sub category for the math group that the properties are being gathered for.</param>
    Public Sub GetProperties(ByVal propGrid As PropertyGrid, ByVal categoryEnum As VisualHint.SmartPropertyGrid.PropertyEnumerator, ByVal subcategoryName As String)
        If propGrid Is Nothing Then
            Throw New ArgumentNullException("propGrid")
        End If

        ' Define the local variables.
        Dim objSubcategory As PropertyEnumerator
        Dim objProperty As PropertyEnumerator

        objSubcategory = Nothing
        objProperty = Nothing

        ' Create the sub category for the math group if necessary.
        objSubcategory = propGrid.AppendSubCategory(categoryEnum, 1, subcategoryName)

        ' Range High
        Dim range As String
        ' The "N0" format uses current-culture grouping with no decimals; in en-US it gives
        ' "-9,999,999,999,999,999 to 9,999,999,999,999,999".
        range = (-9999999999999999).ToString("N0", System.Globalization.CultureInfo.CurrentCulture) & " to " & (9999999999999999).ToString("N0", System.Globalization.CultureInfo.CurrentCulture)
        ' The grid binds to the property through the string "RangeHigh", so renaming the property
        ' would break this row without a compile error.
        objProperty = propGrid.AppendProperty(objSubcategory, 1, "Range High", Me, "RangeHigh", "")
        objProperty.Property.Comment = "Sets the high end of the value range. Valid values: " & range
        objProperty.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate

        ' Range Low
        objProperty = propGrid.AppendProperty(objSubcategory, 1, "Range Low", Me, "RangeLow", "")
        objProperty.Property.Comment = "Sets the low end of the value range. Valid values: " & range
        objProperty.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate

        ' Distribution
        objProperty = propGrid.AppendProperty(objSubcategory, 3, "Distribution", Me, "Distribution", "")
        ' The registered "radiobutton" feel and the radio button look work together to show each
        ' enum value as its own option.
        objProperty.Property.Feel = propGrid.GetRegisteredFeel("radiobutton")
        objProperty.Property.Value.Look = New PropertyRadioButtonLook
        ' Sizing the row to the number of displayed values (two here) gives each radio button its
        ' own line.
        objProperty.Property.HeightMultiplier = objProperty.Property.Value.GetDisplayedValues().Length
        objProperty.Property.Comment = "Determines whether numbers have a normal or balanced distribution of values across the selected range."
        objProperty.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate

        ' Round 
        objProperty = propGrid.AppendProperty(objSubcategory, 2, "Round", Me, "Round", "")
        objProperty.Property.Feel = propGrid.GetRegisteredFeel("checkbox")
        objProperty.Property.Value.Look = New PropertyCheckboxLook
        objProperty.Property.Comment = "Determines whether numbers are rounded down to highest value. Example: 289 becomes 200."
        ' Round gets the ExerciseSetUpdate tag, while the range and distribution rows get
        ' ExerciseSetGenerate, so callers can tell the two kinds of change apart.
        objProperty.Property.Tag = PropertyTagEnumeration.ExerciseSetUpdate
    End Sub
#End Region

End Class
