' Holds the settings for the row header values, or multipliers, of a table-drill multiplication
' activity. These are an inclusive range and an order, which TableDrillMultiplication passes to
' SetRowValues for every values table. The row range is held to -99 through 99, ten times narrower
' than the column range. A low end above the high end is replaced by the high end during
' generation. GetProperties adds the three settings to a property grid under the name the activity
' supplies.
Imports System.ComponentModel
Imports VisualHint.SmartPropertyGrid
Imports System.Globalization
Imports ZallaLor.MathResourceStudio5.Enumerations

Public Class TableDrillMultiplicationMultiplier
    Implements ICloneable


    ''' <summary>
    ''' Rows default to 1 through 9, drawn in random order.
    ''' </summary>
    Public Sub New()
        ' Set some defaults.
        _rangeHigh = 9
        _rangeLow = 1
        _order = OrderEnumeration.Random
    End Sub
    ''' <summary>
    ''' The fields are all value types, so the shallow copy from MemberwiseClone shares nothing with
    ''' the source.
    ''' </summary>
    Public Function Clone() As Object Implements System.ICloneable.Clone
        ' First create a new object.
        Return MemberwiseClone()
    End Function

    Private _rangeHigh As Integer
    ''' <summary>
    ''' The grid accepts -99 to 99 here. With low 20 and high 3, the generator uses 3 for both ends.
    ''' </summary>
    <PropertyValidator(GetType(PropertyValidatorMinMax), -99, 99), Browsable(True)> _
    Public Property RangeHigh() As Integer
        Get
            Return _rangeHigh
        End Get
        Set(ByVal value As Integer)
            _rangeHigh = value
        End Set
    End Property

    Private _rangeLow As Integer
    <PropertyValidator(GetType(PropertyValidatorMinMax), -99, 99), Browsable(True)> _
    Public Property RangeLow() As Integer
        Get
            Return _rangeLow
        End Get
        Set(ByVal value As Integer)
            _rangeLow = value
        End Set
    End Property

    Private _order As OrderEnumeration
    <PropertyValueDisplayedAs("Random", "Ascending", "Descending"), Browsable(True)> _
    Public Property Order() As OrderEnumeration
        Get
            Return _order
        End Get
        Set(ByVal value As OrderEnumeration)
            _order = value
        End Set
    End Property

    ''' <summary>
    ''' Builds a subcategory under categoryEnum and binds a row to each property through its string
    ''' name. Renaming a property breaks its row unless the string changes too.
    ''' </summary>
    Public Sub GetProperties(ByVal propGrid As PropertyGrid, ByVal categoryEnum As PropertyEnumerator, ByVal subcategoryName As String)
        If propGrid Is Nothing Then Throw New ArgumentNullException("propGrid")

        Dim SubcategoryEnum As PropertyEnumerator = Nothing
        Dim NewProperty As PropertyEnumerator = Nothing
        Dim PropText As String
        Dim RangeText As String

        ' The subcategory.
        SubcategoryEnum = propGrid.AppendSubCategory(categoryEnum, 1, subcategoryName)

        ' Set the range text that is used for multiple values.
        RangeText = (-99).ToString("N0", CultureInfo.CurrentCulture) & " to " & 99.ToString("N0", CultureInfo.CurrentCulture)

        ' The properties.
        PropText = "Sets the high end of the value range. Valid values: " & RangeText
        ' The help text repeats the validator's -99 to 99 limits, with separators formatted for
        ' the current culture.
        NewProperty = propGrid.AppendProperty(SubcategoryEnum, 1, "Range High", Me, "RangeHigh", "")
        NewProperty.Property.Comment = PropText
        NewProperty.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate
        PropText = "Sets the low end of the value range. Valid values: " & RangeText
        NewProperty = propGrid.AppendProperty(SubcategoryEnum, 1, "Range Low", Me, "RangeLow", "")
        NewProperty.Property.Comment = PropText
        NewProperty.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate
        PropText = "Sets the order of the generated numbers."
        NewProperty = propGrid.AppendProperty(SubcategoryEnum, 1, "Order", Me, "Order", "")
        ' The registered list feel shows the three PropertyValueDisplayedAs names as choices for
        ' Order.
        NewProperty.Property.Feel = propGrid.GetRegisteredFeel("list")
        NewProperty.Property.Comment = PropText
        NewProperty.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate
    End Sub
End Class
