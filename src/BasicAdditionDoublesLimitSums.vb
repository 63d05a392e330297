' Holds the settings for limiting the sums of doubles addition exercises: an on/off switch plus a
' minimum and maximum sum, which default to 1 and 20. GetProperties shows these three values in a
' SmartPropertyGrid under a new subcategory and binds each grid row to the matching property by
' name. Every row is tagged ExerciseSetGenerate, so that other code can tell these settings apart.
' Clone gives a separate copy, because every field is a value type.
Imports System.ComponentModel
Imports VisualHint.SmartPropertyGrid

Public Class BasicAdditionDoublesLimitSums
    Implements ICloneable

    Private _limit As Boolean
    Private _sumMinimum As Integer = 1
    Private _sumMaximum As Integer = 20

    Public Function Clone() As Object Implements ICloneable.Clone
        Dim limits As BasicAdditionDoublesLimitSums
        limits = DirectCast(Me.MemberwiseClone, BasicAdditionDoublesLimitSums)
        Return limits
    End Function


    ''' <summary>
    ''' The attribute is given two empty strings as its display labels.
    ''' </summary>
    <PropertyValueDisplayedAs("", "")> _
    <Browsable(True)> _
    Public Property Limit() As Boolean
        Get
            Return _limit
        End Get
        Set(ByVal Value As Boolean)
            _limit = Value
        End Set
    End Property


    ''' <summary>
    ''' The grid validator keeps grid entries within 0 to 9999. Code that sets the property directly
    ''' is not range-checked.
    ''' </summary>
    <Browsable(True)> _
    <PropertyValidator(GetType(PropertyValidatorMinMax), 0, 9999)> _
    Public Property MinimumSum() As Integer
        Get
            Return _sumMinimum
        End Get
        Set(ByVal Value As Integer)
            _sumMinimum = Value
        End Set
    End Property

    <Browsable(True)> _
    <PropertyValidator(GetType(PropertyValidatorMinMax), 0, 9999)> _
    Public Property MaximumSum() As Integer
        Get
            Return _sumMaximum
        End Get
        Set(ByVal Value As Integer)
            _sumMaximum = Value
        End Set
    End Property

    Public Sub GetProperties(ByVal propGrid As PropertyGrid, ByVal categoryEnum As PropertyEnumerator, ByVal subcategoryName As String)

        Dim subcategory As PropertyEnumerator = Nothing
        Dim prop As PropertyEnumerator = Nothing


        ' The null check comes first, because every later step calls into the grid.
        If propGrid Is Nothing Then
            Throw New ArgumentNullException("propGrid")
        End If


        ' The new rows are added to this new subcategory, not to categoryEnum itself.
        subcategory = propGrid.AppendSubCategory(categoryEnum, 1, subcategoryName)

        ' The string "Limit" must match the property name exactly, since the grid binds to Me by
        ' name.
        prop = propGrid.AppendProperty(subcategory, 2, "Apply Limits", Me, "Limit", "")
        ' The registered checkbox feel and the checkbox look together make the Boolean show as a
        ' checkbox, not a text value.
        prop.Property.Feel = propGrid.GetRegisteredFeel("checkbox")
        prop.Property.Value.Look = New PropertyCheckboxLook
        prop.Property.Tag = Enumerations.PropertyTagEnumeration.ExerciseSetGenerate
        prop.Property.Comment = ("Specifies whether sums are limited based on the selected minimum and maximum. " & _
                                "May override settings for addends.")

        ' Minimum Sum and Maximum Sum keep the grid's default feel, so they are edited as plain
        ' integers.
        prop = propGrid.AppendProperty(subcategory, 1, "Minimum Sum", Me, "MinimumSum", "")
        prop.Property.Comment = "Limits sums to the selected minimum. May override settings for addends."
        prop.Property.Tag = Enumerations.PropertyTagEnumeration.ExerciseSetGenerate


        prop = propGrid.AppendProperty(subcategory, 1, "Maximum Sum", Me, "MaximumSum", "")
        prop.Property.Comment = "Limits sums to the selected maximum. May override settings for addends."
        prop.Property.Tag = Enumerations.PropertyTagEnumeration.ExerciseSetGenerate


    End Sub
End Class
