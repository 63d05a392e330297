' Holds the range and ordering options for the minuend values, adds them to the property grid
' under a subcategory named by the caller, and copies itself for the activity's Clone. The
' defaults of 10 to 18 here, against 1 to 9 for the subtrahend, keep every answer positive: the
' smallest difference is 10 - 9 = 1 and the largest 18 - 1 = 17.
Imports System.ComponentModel
Imports VisualHint.SmartPropertyGrid

Public Class TableDrillSubtractionMinuend
    Implements System.ICloneable

#Region " Members "
    Private _rangeHigh As Integer = 18
    Private _rangeLow As Integer = 10
    Private _order As Enumerations.OrderEnumeration = Enumerations.OrderEnumeration.Random
#End Region

#Region " Public "
    ''' <summary>
    ''' MemberwiseClone yields an independent copy because every field is an Integer or an
    ''' enumeration value.
    ''' </summary>
    Public Function Clone() As Object Implements System.ICloneable.Clone
        Return CType(Me.MemberwiseClone, TableDrillSubtractionMinuend)
    End Function
    ''' <summary>
    ''' Each bound is checked only against -999 to 999. Nothing here keeps RangeLow at or below
    ''' RangeHigh; GenerateNewValues handles that by lowering the low bound.
    ''' </summary>
    <PropertyValidator(GetType(PropertyValidatorMinMax), -999, 999), _
     Browsable(True)> _
    Public Property RangeHigh() As Integer
        Get
            Return _rangeHigh
        End Get
        Set(ByVal Value As Integer)
            _rangeHigh = Value
        End Set
    End Property
    <Browsable(True), _
     PropertyValidator(GetType(PropertyValidatorMinMax), -999, 999)> _
    Public Property RangeLow() As Integer
        Get
            Return _rangeLow
        End Get
        Set(ByVal Value As Integer)
            _rangeLow = Value
        End Set
    End Property
    <Browsable(True), _
     PropertyValueDisplayedAs(New String() {"Random", "Ascending", "Descending"})> _
    Public Property Order() As Enumerations.OrderEnumeration
        Get
            Return _order
        End Get
        Set(ByVal Value As Enumerations.OrderEnumeration)
            _order = Value
        End Set
    End Property

    Public Sub GetProperties( _
     ByVal propGrid As VisualHint.SmartPropertyGrid.PropertyGrid, _
     ByVal categoryEnum As VisualHint.SmartPropertyGrid.PropertyEnumerator, _
     ByVal subcategoryName As String)
        If propGrid Is Nothing Then Throw New ArgumentNullException("propGrid")

        Dim subCatEnum As PropertyEnumerator = Nothing
        Dim propEnum As PropertyEnumerator = Nothing

        ' The subcategory goes beneath categoryEnum. The three properties are bound by name to
        ' this object, so edits in the grid set RangeHigh, RangeLow and Order directly.
        subCatEnum = propGrid.AppendSubCategory(categoryEnum, 1, subcategoryName)
        ' The hint text is built from the validator's limits, formatted for the current culture.
        Dim Range As String = (-999).ToString("N0", System.Globalization.CultureInfo.CurrentCulture) & " to " & _
         (999).ToString("N0", System.Globalization.CultureInfo.CurrentCulture)

        propEnum = propGrid.AppendProperty(subCatEnum, 1, "Range High", Me, "RangeHigh", "")
        propEnum.Property.Comment = "Sets the high end of the value range. Valid values: " & Range & ". To avoid negative answers, the range for the minuend must be higher than the range for the subtrahend."
        propEnum.Property.Tag = Enumerations.PropertyTagEnumeration.ExerciseSetGenerate

        propEnum = propGrid.AppendProperty(subCatEnum, 1, "Range Low", Me, "RangeLow", "")
        propEnum.Property.Comment = "Sets the low end of the value range. Valid values: " & Range & ". To avoid negative answers, the range for the minuend must be higher than the range for the subtrahend."
        propEnum.Property.Tag = Enumerations.PropertyTagEnumeration.ExerciseSetGenerate

        propEnum = propGrid.AppendProperty(subCatEnum, 1, "Order", Me, "Order", "")
        ' The list feel presents Order as a choice among the three display names declared on the
        ' property.
        propEnum.Property.Feel = propGrid.GetRegisteredFeel("list")
        propEnum.Property.Comment = "Sets the order of the generated numbers."
        propEnum.Property.Tag = Enumerations.PropertyTagEnumeration.ExerciseSetGenerate
    End Sub
#End Region

End Class
