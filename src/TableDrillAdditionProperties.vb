' Holds the settings for the two addends of the addition table drill: the range that values are
' drawn from and the order they appear in. It also exposes those settings in a SmartPropertyGrid.
' TableDrillAddition.GetProperties calls GetProperties on each class with its own subcategory
' name. GenerateNewValues reads RangeLow, RangeHigh and Order to fill the column values (Addend1)
' and the row values (Addend2). The two classes have the same members and differ only in name.
Imports ZallaLor.MathResourceStudio5.Enumerations
Imports VisualHint.SmartPropertyGrid

Public Class TableDrillAdditionAddend1
    Implements ICloneable

    ''' <summary>
    ''' The defaults give a range of 1 to 9. The setters accept a low above the high. In that case
    ''' GenerateNewValues raises the low to match the high, so low 12 with high 5 yields a range of
    ''' 5 to 5.
    ''' </summary>
    Private _rangeHigh As Integer = 9
    Private _rangeLow As Integer = 1
    Private _order As Enumerations.OrderEnumeration = OrderEnumeration.Random

    ''' <summary>
    ''' MemberwiseClone is enough here because every field is an Integer or an enum value type, so
    ''' the copy shares no state with the original. TableDrillAddition.Clone relies on this to give
    ''' its clone separate addend settings.
    ''' </summary>
    Public Function Clone() As Object Implements ICloneable.Clone
        Return Me.MemberwiseClone()
    End Function

    ''' <summary>
    ''' The validator bounds -999 and 999 must stay in step with rangeString in GetProperties, which
    ''' only repeats them as text for the grid comment.
    ''' </summary>
    <ComponentModel.Browsable(True)> _
    <PropertyValidatorAttribute(GetType(PropertyValidatorMinMax), New Object() {-999, 999})> _
    Public Property RangeHigh() As Integer
        Get
            Return _rangeHigh
        End Get
        Set(ByVal value As Integer)
            _rangeHigh = value
        End Set
    End Property

    <ComponentModel.Browsable(True)> _
    <PropertyValidatorAttribute(GetType(PropertyValidatorMinMax), New Object() {-999, 999})> _
    Public Property RangeLow() As Integer
        Get
            Return _rangeLow
        End Get
        Set(ByVal value As Integer)
            _rangeLow = value
        End Set
    End Property

    ''' <summary>
    ''' These display strings are what the "list" feel assigned in GetProperties shows for this
    ''' property.
    ''' </summary>
    <ComponentModel.Browsable(True)> _
    <PropertyValueDisplayedAsAttribute(New String() {"Random", "Ascending", "Descending"})> _
    Public Property Order() As Enumerations.OrderEnumeration
        Get
            Return _order
        End Get
        Set(ByVal value As Enumerations.OrderEnumeration)
            _order = value
        End Set
    End Property

    Public Sub GetProperties(ByVal propGrid As PropertyGrid, ByVal categoryEnum As PropertyEnumerator, ByVal subcategoryName As String)
        ' Validate method parameters.
        If propGrid Is Nothing Then Throw New System.ArgumentNullException("propGrid")

        ' Establish values needed to populate property grid.
        Dim loopPropertyEnumeratorObj As PropertyEnumerator = Nothing
        Dim currentPE As PropertyEnumerator = Nothing
        ' All three properties are appended beneath this subcategory, which sits under the
        ' caller's category, so they appear grouped under a name such as "Addend 1 (Column
        ' Values)".
        loopPropertyEnumeratorObj = propGrid.AppendSubCategory(categoryEnum, 1, subcategoryName)

        ' Get the range string.
        Dim rangeString As String = (-999).ToString("N0", System.Globalization.CultureInfo.CurrentCulture) & " to " & 999.ToString("N0", System.Globalization.CultureInfo.CurrentCulture)

        ' The grid row is bound to this instance through the property name given as a string, so
        ' that string must match the property's actual name.
        currentPE = propGrid.AppendProperty(loopPropertyEnumeratorObj, 1, "Range High", Me, "RangeHigh", "")
        currentPE.Property.Comment = "Sets the high end of the value range. Valid values: " & rangeString
        currentPE.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate

        currentPE = propGrid.AppendProperty(loopPropertyEnumeratorObj, 1, "Range Low", Me, "RangeLow", "")
        currentPE.Property.Comment = "Sets the low end of the value range. Valid values: " & rangeString
        currentPE.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate

        currentPE = propGrid.AppendProperty(loopPropertyEnumeratorObj, 1, "Order", Me, "Order", "")
        currentPE.Property.Feel = propGrid.GetRegisteredFeel("list")
        currentPE.Property.Comment = "Sets the order of the generated numbers."
        currentPE.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate
    End Sub
End Class

''' <summary>
''' Mirrors TableDrillAdditionAddend1 field for field but drives the row values. Changes to one
''' class need the same change in the other to keep the column and row settings alike.
''' </summary>
Public Class TableDrillAdditionAddend2
    Implements ICloneable

    Private _rangeHigh As Integer = 9
    Private _rangeLow As Integer = 1
    Private _order As OrderEnumeration = OrderEnumeration.Random

    ''' <summary>
    ''' The fields are all value types, so the shallow copy is independent of the original.
    ''' </summary>
    Public Function Clone() As Object Implements ICloneable.Clone
        Return Me.MemberwiseClone()
    End Function

    <ComponentModel.Browsable(True)> _
    <PropertyValidatorAttribute(GetType(PropertyValidatorMinMax), New Object() {-999, 999})> _
    Public Property RangeHigh() As Integer
        Get
            Return _rangeHigh
        End Get
        Set(ByVal value As Integer)
            _rangeHigh = value
        End Set
    End Property

    <ComponentModel.Browsable(True)> _
    <PropertyValidatorAttribute(GetType(PropertyValidatorMinMax), New Object() {-999, 999})> _
    Public Property RangeLow() As Integer
        Get
            Return _rangeLow
        End Get
        Set(ByVal value As Integer)
            _rangeLow = value
        End Set
    End Property

    <ComponentModel.Browsable(True)> _
    <PropertyValueDisplayedAsAttribute(New String() {"Random", "Ascending", "Descending"})> _
    Public Property Order() As Enumerations.OrderEnumeration
        Get
            Return _order
        End Get
        Set(ByVal value As Enumerations.OrderEnumeration)
            _order = value
        End Set
    End Property

    Public Sub GetProperties(ByVal propGrid As PropertyGrid, ByVal categoryEnum As PropertyEnumerator, ByVal subcategoryName As String)
        ' Validate method parameters.
        If propGrid Is Nothing Then Throw New System.ArgumentNullException("propGrid")

        ' Establish values needed to populate property grid.
        Dim loopPropertyEnumeratorObj As PropertyEnumerator = Nothing
        Dim currentPE As PropertyEnumerator = Nothing
        ' TableDrillAddition passes "Addend 2 (Row Values)" as the subcategory name, under the
        ' same category as Addend1.
        loopPropertyEnumeratorObj = propGrid.AppendSubCategory(categoryEnum, 1, subcategoryName)

        ' Get the range string.
        Dim rangeString As String = (-999).ToString("N0", System.Globalization.CultureInfo.CurrentCulture) & " to " & 999.ToString("N0", System.Globalization.CultureInfo.CurrentCulture)

        currentPE = propGrid.AppendProperty(loopPropertyEnumeratorObj, 1, "Range High", Me, "RangeHigh", "")
        currentPE.Property.Comment = "Sets the high end of the value range. Valid values: " & rangeString
        currentPE.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate

        currentPE = propGrid.AppendProperty(loopPropertyEnumeratorObj, 1, "Range Low", Me, "RangeLow", "")
        currentPE.Property.Comment = "Sets the low end of the value range. Valid values: " & rangeString
        currentPE.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate

        currentPE = propGrid.AppendProperty(loopPropertyEnumeratorObj, 1, "Order", Me, "Order", "")
        currentPE.Property.Feel = propGrid.GetRegisteredFeel("list")
        currentPE.Property.Comment = "Sets the order of the generated numbers."
        currentPE.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate
    End Sub
End Class
