' Holds the range, distribution and rounding settings for a divisor and exposes them in a
' SmartPropertyGrid, much like the dividend settings but with narrower limits. GetProperties
' appends one subcategory with four properties bound by name to this instance. Defaults are 10 to
' 99 with Normal distribution and no rounding.
Imports ZallaLor.MathResourceStudio5.Enumerations
Imports ZallaLor.MathResourceStudio5.MyMath

Public Class NoRemaindersDivisorProperties
    Implements System.ICloneable

    ''' <summary>
    ''' These defaults give two-digit divisors.
    ''' </summary>
    Private _rangeHigh As Long = 99
    Private _rangeLow As Long = 10
    Private _distribution As DistributionEnumeration = DistributionEnumeration.Normal
    Private _round As Boolean
    ''' <summary>
    ''' Every field is a value type, so the shallow copy is fully independent of the original.
    ''' </summary>
    Public Function Clone() As Object Implements System.ICloneable.Clone
        Return Me.MemberwiseClone()
    End Function


    ''' <summary>
    ''' The setter stores any Long. The ±99999 limits appear only in the validator attribute, and
    ''' nothing here keeps RangeLow at or below RangeHigh.
    ''' </summary>
    <VisualHint.SmartPropertyGrid.PropertyValidator( _
        GetType(VisualHint.SmartPropertyGrid.PropertyValidatorMinMax), _
        -99999L, 99999L)> _
    <System.ComponentModel.Browsable(True)> _
    Public Property RangeHigh() As Long
        Get
            Return _rangeHigh
        End Get
        Set(ByVal value As Long)
            _rangeHigh = value
        End Set
    End Property

    <VisualHint.SmartPropertyGrid.PropertyValidator( _
            GetType(VisualHint.SmartPropertyGrid.PropertyValidatorMinMax), _
            -99999L, 99999L)> _
    <System.ComponentModel.Browsable(True)> _
    Public Property RangeLow() As Long
        Get
            Return _rangeLow
        End Get
        Set(ByVal value As Long)
            _rangeLow = value
        End Set
    End Property

    <System.ComponentModel.Browsable(True)> _
    <VisualHint.SmartPropertyGrid.PropertyValueDisplayedAs("Normal", "Balanced")> _
    Public Property Distribution() As DistributionEnumeration
        Get
            Return _distribution
        End Get
        Set(ByVal value As DistributionEnumeration)
            _distribution = value
        End Set
    End Property

    <System.ComponentModel.Browsable(True)> _
    <VisualHint.SmartPropertyGrid.PropertyValueDisplayedAs("", "")> _
    Public Property Round() As Boolean
        Get
            Return _round
        End Get
        Set(ByVal value As Boolean)
            _round = value
        End Set
    End Property

    ''' <summary>
    ''' A null grid throws ArgumentNullException. Each row is bound to a property by its name
    ''' string, so renaming a property also requires changing the name passed here.
    ''' </summary>
    Public Sub GetProperties(ByVal propGrid As VisualHint.SmartPropertyGrid.PropertyGrid, ByVal categoryEnum As VisualHint.SmartPropertyGrid.PropertyEnumerator, _
                                    ByVal subcategoryName As String)
        If propGrid Is Nothing Then Throw New ArgumentNullException("propGrid")

        Dim subEnum As VisualHint.SmartPropertyGrid.PropertyEnumerator = Nothing
        Dim propEnum As VisualHint.SmartPropertyGrid.PropertyEnumerator = Nothing

        subEnum = propGrid.AppendSubCategory(categoryEnum, 1, subcategoryName)

        ' The range text repeats the ±99999 validator limits, formatted in the current culture, so
        ' both must change together.
        Dim strRange As String = (-99999).ToString("N0", System.Globalization.CultureInfo.CurrentCulture) & _
            " to " & _
            99999.ToString("N0", System.Globalization.CultureInfo.CurrentCulture)

        propEnum = propGrid.AppendProperty(subEnum, 1, "Range High", Me, "RangeHigh", "")
        propEnum.Property.Comment = "Sets the high end of the value range. Valid values: " & strRange
        propEnum.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate

        propEnum = propGrid.AppendProperty(subEnum, 1, "Range Low", Me, "RangeLow", "")
        propEnum.Property.Comment = "Sets the low end of the value range. Valid values: " & strRange
        propEnum.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate

        'generates the "radio button" used to select whether the distribution of numbers is "normal" or "balanced"
        propEnum = propGrid.AppendProperty(subEnum, 3, "Distribution", Me, "Distribution", "")
        propEnum.Property.Feel = propGrid.GetRegisteredFeel("radiobutton")
        'add the choices available for the radio button
        propEnum.Property.Value.Look = New VisualHint.SmartPropertyGrid.PropertyRadioButtonLook
        ' Row height scales with the two displayed choices, so both radio buttons fit.
        propEnum.Property.HeightMultiplier = propEnum.Property.Value.GetDisplayedValues.Length
        propEnum.Property.Comment = "Determines whether numbers have a normal or balanced distribution " & _
            "of values across the selected range."
        propEnum.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate

        propEnum = propGrid.AppendProperty(subEnum, 2, "Round", Me, "Round", "")
        propEnum.Property.Feel = propGrid.GetRegisteredFeel("checkbox")
        propEnum.Property.Value.Look = New VisualHint.SmartPropertyGrid.PropertyCheckboxLook
        propEnum.Property.Comment = "Determines whether numbers are rounded down to highest value. Example: 289 becomes 200."
        ' Round is tagged ExerciseSetUpdate here, while the other divisor settings and all
        ' dividend settings use ExerciseSetGenerate.
        propEnum.Property.Tag = PropertyTagEnumeration.ExerciseSetUpdate
    End Sub
End Class
