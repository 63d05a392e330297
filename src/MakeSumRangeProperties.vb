Imports VisualHint.SmartPropertyGrid
Imports ZallaLor.MathResourceStudio5.Enumerations
Imports System.ComponentModel

''' <summary>
''' Range and distribution settings for one number of a Make a Sum exercise (its first addend or
''' its sum), shown in the Smart PropertyGrid.
''' </summary>
Public MustInherit Class MakeSumRangeProperties
    Implements ICloneable

#Region "Members"
    ''' <summary>
    ''' The set draws these values as Integers, so the grid keeps them within 0 to 999,999,999.
    ''' </summary>
    Private _rangeHigh As Long
    Private _rangeLow As Long
    Private _distribution As DistributionEnumeration = DistributionEnumeration.Normal
#End Region

    ''' <summary>
    ''' Starts with the default range of the number.
    ''' </summary>
    Protected Sub New(ByVal rangeLow As Long, ByVal rangeHigh As Long)
        _rangeLow = rangeLow
        _rangeHigh = rangeHigh
    End Sub

    Public Function Clone() As Object Implements System.ICloneable.Clone
        ' A shallow copy is a full copy here because every field is a Long or an enum.
        Return MemberwiseClone()
    End Function

#Region "Range High"
    <PropertyValidator(GetType(PropertyValidatorMinMax), 0L, 999999999L), Browsable(True)> Public Property RangeHigh As Long
        Get
            Return _rangeHigh
        End Get
        Set(ByVal value As Long)
            _rangeHigh = value
        End Set
    End Property
#End Region

#Region "Range Low"
    <PropertyValidator(GetType(PropertyValidatorMinMax), 0L, 999999999L), Browsable(True)> Public Property RangeLow As Long
        Get
            Return _rangeLow
        End Get
        Set(ByVal value As Long)
            _rangeLow = value
        End Set
    End Property
#End Region

#Region "Value Distribution"
    <Browsable(True), PropertyValueDisplayedAs(New String() {"Normal", "Balanced"})> Public Property Distribution() As DistributionEnumeration
        Get
            Return _distribution
        End Get
        Set(ByVal value As DistributionEnumeration)
            _distribution = value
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

        Dim objSubcategory As PropertyEnumerator
        Dim objProperty As PropertyEnumerator

        objSubcategory = propGrid.AppendSubCategory(categoryEnum, 1, subcategoryName)

        ' The same text must match the validator bounds on RangeHigh and RangeLow.
        Dim range As String
        range = (0).ToString("N0", System.Globalization.CultureInfo.CurrentCulture) & " to " & (999999999).ToString("N0", System.Globalization.CultureInfo.CurrentCulture)

        ' Range High
        objProperty = propGrid.AppendProperty(objSubcategory, 1, "Range High", Me, "RangeHigh", "")
        objProperty.Property.Comment = "Sets the high end of the value range. Valid values: " & range
        objProperty.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate

        ' Range Low
        objProperty = propGrid.AppendProperty(objSubcategory, 1, "Range Low", Me, "RangeLow", "")
        objProperty.Property.Comment = "Sets the low end of the value range. Valid values: " & range
        objProperty.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate

        ' Distribution
        objProperty = propGrid.AppendProperty(objSubcategory, 3, "Distribution", Me, "Distribution", "")
        objProperty.Property.Feel = propGrid.GetRegisteredFeel("radiobutton")
        objProperty.Property.Value.Look = New PropertyRadioButtonLook
        objProperty.Property.HeightMultiplier = objProperty.Property.Value.GetDisplayedValues().Length
        objProperty.Property.Comment = "Determines whether numbers have a normal or balanced distribution of values across the selected range."
        objProperty.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate
    End Sub
#End Region

End Class
