Imports ZallaLor.MathResourceStudio5.Enumerations
Imports VisualHint.SmartPropertyGrid
Imports System.ComponentModel
''' <summary>
''' Divisor settings for a division table drill. By default, row keys are drawn from 1 to 9 in
''' random order. All fields are value types, so the MemberwiseClone in Clone gives a fully
''' independent copy.
''' </summary>
Public Class TableDrillDivisionDivisor
    Implements ICloneable

#Region " Private properties"

    ''' <summary>
    ''' The default range of 1 to 9 leaves out 0. A RangeLow above RangeHigh is accepted here, and
    ''' GenerateNewValues then uses RangeHigh for both ends.
    ''' </summary>
    Private _rangeHigh As Integer = 9
    Private _rangeLow As Integer = 1
    Private _order As OrderEnumeration = OrderEnumeration.Random

#End Region

#Region " Cloning	"

    '''<summary>Return a cloned copy of this object</summary>
    Public Function Clone() As Object Implements System.ICloneable.Clone
        ' *************************************************************************
        ' *	Return a light copy of this object by simply copying the class		  *
        ' *  structure with no other properties or method calls                    *
        ' ************************************************************************
        Dim copy As TableDrillDivisionDivisor = CType(MemberwiseClone(), TableDrillDivisionDivisor)
        ' *************************************************************************
        ' *	If this is a deep object consider making this a 'protected method	  *
        ' *	or create a private routine called BuildClone() so that you can add   *
        ' *	strong typing on the cloned object and its properties, but still      *
        ' *	classify this method as 'public clone method.						  *
        ' *************************************************************************

        ' Return a reference to the cloned object
        Return copy
    End Function

#End Region

#Region " Accessors"

    ''' <summary>
    ''' The grid validator limits edits to -99 through 99. The setter itself does not check, so
    ''' values assigned in code are taken as given.
    ''' </summary>
    <Browsable(True)> _
    <PropertyValidatorAttribute(GetType(PropertyValidatorMinMax), -99, 99)> _
    Public Property RangeHigh() As Integer
        Get
            Return _rangeHigh
        End Get
        Set(ByVal value As Integer)
            _rangeHigh = value
        End Set
    End Property

    <Browsable(True)> _
    <PropertyValidatorAttribute(GetType(PropertyValidatorMinMax), -99, 99)> _
    Public Property RangeLow() As Integer
        Get
            Return _rangeLow
        End Get
        Set(ByVal value As Integer)
            _rangeLow = value
        End Set
    End Property

    <Browsable(True)> _
    <PropertyValueDisplayedAs("Random", "Ascending", "Descending")> _
    Public Property Order() As OrderEnumeration
        Get
            Return _order
        End Get
        Set(ByVal value As OrderEnumeration)
            _order = value
        End Set
    End Property

#End Region

#Region " Add math properties to property window"

    ''' <summary>
    ''' Add math property definitions to object
    ''' </summary>
    ''' <param name="propGrid"></param>
    ''' <remarks></remarks>
    Public Sub GetProperties(ByVal propGrid As PropertyGrid, ByVal categoryEnum As PropertyEnumerator, ByVal subcategoryName As String)
        ' categoryEnum is not checked here. The subcategory is appended under it as given.
        If propGrid Is Nothing Then
            Throw New ArgumentNullException("propGrid")
        End If
        Dim addendSubcategoryEnumerator As PropertyEnumerator = Nothing
        Dim propEnumerator As PropertyEnumerator = Nothing

        ' Add style subcategory - <UserControl.GUI.Options>
        addendSubcategoryEnumerator = propGrid.AppendSubCategory(categoryEnum, 1, subcategoryName)

        ' Create property range string
        Dim propertyRange As String
        ' These bounds must match the validator attributes above, since both are written out
        ' separately. With N0, these two-digit values read "-99 to 99" with no group separator.
        propertyRange = (-99).ToString("N0", System.Globalization.CultureInfo.CurrentCulture) & " to " & (99).ToString("N0", System.Globalization.CultureInfo.CurrentCulture)

        ' Set the property text 
        propEnumerator = propGrid.AppendProperty(addendSubcategoryEnumerator, 1, "Range High", Me, "RangeHigh", "")
        propEnumerator.Property.Comment = "Sets the high end of the value range. Valid values: " & propertyRange
        propEnumerator.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate

        ' Set the format tag
        propEnumerator = propGrid.AppendProperty(addendSubcategoryEnumerator, 1, "Range Low", Me, "RangeLow", "")
        propEnumerator.Property.Comment = "Sets the low end of the value range. Valid values: " & propertyRange
        propEnumerator.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate

        ' Set the format tag
        propEnumerator = propGrid.AppendProperty(addendSubcategoryEnumerator, 1, "Order", Me, "Order", "")
        ' The "list" feel shows Order as a drop-down. All three properties share the same tag.
        propEnumerator.Property.Feel = propGrid.GetRegisteredFeel("list")
        propEnumerator.Property.Comment = "Sets the order of the generated numbers."
        propEnumerator.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate
    End Sub

#End Region

End Class
