' Holds one multiplicand's generation settings (value range, distribution, decimal places and
' rounding) and shows them as editable rows in a property grid. GetProperties binds each row by
' name to this object's own properties, so grid edits go straight into the fields. Every row is
' tagged ExerciseSetGenerate except Round, which is tagged ExerciseSetUpdate.
Imports System.Resources
Imports System.Globalization
Imports System.ComponentModel

Imports VisualHint.SmartPropertyGrid

Public Class MyMultiplicandProperties
    Implements ICloneable

    ''' <summary>
    ''' A shallow copy is enough because every field is a Long, enum, String or Boolean, so the
    ''' clone shares no mutable state with the original.
    ''' </summary>
    Public Function Clone() As Object Implements ICloneable.Clone
        Return Me.MemberwiseClone()
    End Function

#Region "Declarations"
    ''' <summary>
    ''' The defaults give a range of 10 to 99, with normal distribution, no decimals and no
    ''' rounding.
    ''' </summary>
    Private _rangeHigh As Long = 99
    Private _rangeLow As Long = 10
    Private _distribution As Enumerations.DistributionEnumeration = Enumerations.DistributionEnumeration.Normal
    ''' <summary>
    ''' CType(0, String) yields "0", so decimal places are held as text for the grid's decimals
    ''' editor.
    ''' </summary>
    Private _decimals As String = CType(0, String)
    Private _round As Boolean
#End Region

#Region "Properties"
    ''' <summary>
    ''' The setter stores any Long; the plus or minus 9999999999999 limits appear only in the
    ''' validator attribute used by the grid.
    ''' </summary>
    <PropertyValidator(GetType(PropertyValidatorMinMax), CLng(-9999999999999), CLng(9999999999999)) _
    , Browsable(True) _
    > Public Property RangeHigh() As Long
        Get
            Return _rangeHigh
        End Get
        Set(ByVal Value As Long)
            _rangeHigh = Value
        End Set
    End Property

    <PropertyValidator(GetType(PropertyValidatorMinMax), CLng(-9999999999999), CLng(9999999999999)) _
    , Browsable(True) _
    > Public Property RangeLow() As Long
        Get
            Return _rangeLow
        End Get
        Set(ByVal Value As Long)
            _rangeLow = Value
        End Set
    End Property

    <PropertyValueDisplayedAs(New String() {"Normal", "Balanced"}) _
    , Browsable(True) _
    > Public Property Distribution() As Enumerations.DistributionEnumeration
        Get
            Return _distribution
        End Get
        Set(ByVal Value As Enumerations.DistributionEnumeration)
            _distribution = Value
        End Set
    End Property

    <Browsable(True) _
    , TypeConverter(GetType(Properties.TypeConverters.ConverterGeneric)) _
    , Editor(GetType(Properties.Editors.EditorDecimals), GetType(System.Drawing.Design.UITypeEditor))> _
    Public Property Decimals() As String
        Get
            Return _decimals
        End Get
        Set(ByVal Value As String)
            _decimals = Value
        End Set
    End Property

    <Browsable(True) _
    , PropertyValueDisplayedAs(New String() {"", ""}) _
    > Public Property Round() As Boolean
        Get
            Return _round
        End Get
        Set(ByVal Value As Boolean)
            _round = Value
        End Set
    End Property
#End Region

    ''' <summary>
    ''' A missing grid throws ArgumentNullException before anything is appended; all rows go under
    ''' one new subcategory of categoryEnum.
    ''' </summary>
    Public Sub GetProperties(ByVal propGrid As VisualHint.SmartPropertyGrid.PropertyGrid, ByVal categoryEnum As PropertyEnumerator, ByVal subcategoryName As String, ByVal isCurrency As Boolean)
        If propGrid Is Nothing Then Throw New ArgumentNullException("propGrid")

        'Declare main the sub and root property enumerators
        Dim enumMain As PropertyEnumerator = Nothing
        Dim enumX As PropertyEnumerator = Nothing

        'Add main sub category
        enumMain = propGrid.AppendSubCategory(categoryEnum, 1, subcategoryName)

        Dim range As String
        ' The limits are formatted with group separators in the user's culture, for example
        ' "-9,999,999,999,999 to 9,999,999,999,999" under en-US.
        range = CLng(-9999999999999).ToString("N0", CultureInfo.CurrentCulture) & " to " & CLng(9999999999999).ToString("N0", CultureInfo.CurrentCulture)

        'Range High
        enumX = propGrid.AppendProperty(enumMain, 1, "Range High", Me, "RangeHigh", "")
        enumX.Property.Comment = "Sets the high end of the value range. Valid values: " & range
        enumX.Property.Tag = Enumerations.PropertyTagEnumeration.ExerciseSetGenerate

        'Range Low
        enumX = propGrid.AppendProperty(enumMain, 1, "Range Low", Me, "RangeLow", "")
        enumX.Property.Comment = "Sets the low end of the value range. Valid values: " & range
        enumX.Property.Tag = Enumerations.PropertyTagEnumeration.ExerciseSetGenerate

        'Distribution
        enumX = propGrid.AppendProperty(enumMain, 3, "Distribution", Me, "Distribution", "")
        enumX.Property.Feel = propGrid.GetRegisteredFeel("radiobutton")
        enumX.Property.Value.Look = New PropertyRadioButtonLook
        ' The row height multiplier equals the count of displayed values, two from the attribute,
        ' so each radio button gets its own line.
        enumX.Property.HeightMultiplier = enumX.Property.Value.GetDisplayedValues.Length
        enumX.Property.Comment = "Determines whether numbers have a normal or balanced distribution of values across the selected range."
        enumX.Property.Tag = Enumerations.PropertyTagEnumeration.ExerciseSetGenerate


        'Decimals
        enumX = propGrid.AppendProperty(enumMain, 8001, "Decimals", Me, "Decimals", "")
        enumX.Property.Tag = Enumerations.PropertyTagEnumeration.ExerciseSetGenerate
        enumX.Property.Comment = "Sets the number of decimal places in each number."
        ' For currency the row is disabled rather than left out, so it still shows but can't be
        ' changed.
        If isCurrency Then propGrid.EnableProperty(enumX, False)

        'Round
        enumX = propGrid.AppendProperty(enumMain, 2, "Round", Me, "Round", "")
        enumX.Property.Feel = propGrid.GetRegisteredFeel("checkbox")
        enumX.Property.Value.Look = New PropertyCheckboxLook
        enumX.Property.Comment = "Determines whether numbers are rounded down to highest value. Example: 289 becomes 200."
        ' Round is the only row tagged ExerciseSetUpdate rather than ExerciseSetGenerate.
        enumX.Property.Tag = Enumerations.PropertyTagEnumeration.ExerciseSetUpdate
    End Sub
End Class
