' Holds the low and high bounds for one addend, each limited to 1 through 20 by its validator, and
' appends them to the property grid under a subcategory named by the caller. PictorialAddition
' reads RangeLow and RangeHigh when it draws values.
Imports System.ComponentModel
Imports System.Xml.XPath
Imports System.Globalization
Imports VisualHint.SmartPropertyGrid
Imports ZallaLor.MathResourceStudio5.Enumerations

Public Class PictorialAdditionAddend1
	Implements ICloneable

#Region " Class Data Members "
	''' <summary>
	''' The defaults give addends from 1 to 9.
	''' </summary>
	Private _rangeHigh As Integer = 9
	Private _rangeLow As Integer = 1
#End Region

#Region " Class Properties "
	<Browsable(True)> _
	<PropertyValidator(GetType(PropertyValidatorMinMax), 1, 20)> _
	Public Property RangeHigh() As Integer
		Get
			Return Me._rangeHigh
		End Get
		Set(ByVal value As Integer)
			Me._rangeHigh = value
		End Set
	End Property

	<Browsable(True)> _
	<PropertyValidator(GetType(PropertyValidatorMinMax), 1, 20)> _
	Public Property RangeLow() As Integer
		Get
			Return Me._rangeLow
		End Get
		Set(ByVal value As Integer)
			Me._rangeLow = value
		End Set
	End Property

#End Region

#Region " Class Methods "
	''' <summary>
	''' Appends object properties to the Smart Property Grid
	''' </summary>
	Public Overloads Sub GetProperties(ByVal propGrid As VisualHint.SmartPropertyGrid.PropertyGrid, ByVal categoryEnum As VisualHint.SmartPropertyGrid.PropertyEnumerator, ByVal subcategoryName As String)
		If propGrid Is Nothing Then Throw New ArgumentNullException("propGrid")

		' Initialize our property enumerators
		Dim subcategoryEnum As PropertyEnumerator = Nothing
		Dim propertyEnum As PropertyEnumerator = Nothing

		' ************* addend 1 ***************
		subcategoryEnum = propGrid.AppendSubCategory(categoryEnum, CategoriesEnum.ExerciseSetSpecific, subcategoryName)

		' Formats the allowed range for the current culture; the numbers repeat the validator
		' bounds of 1 and 20 and must be changed along with them.
		Dim rangeInfo As String = 1.ToString("N0", CultureInfo.CurrentCulture) + " to " + 20.ToString("N0", CultureInfo.CurrentCulture)

		propertyEnum = propGrid.AppendProperty(subcategoryEnum, CategoriesEnum.ExerciseSetSpecific, "Range High", _
			Me, "RangeHigh", "")
		propertyEnum.Property.Comment = "Sets the high end of the value range. Valid values: " + rangeInfo
		' Both range entries carry the ExerciseSetGenerate tag, unlike the Image Size entry in
		' PictorialAddition, which uses ExerciseSetUpdate.
		propertyEnum.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate

		propertyEnum = propGrid.AppendProperty(subcategoryEnum, CategoriesEnum.ExerciseSetSpecific, "Range Low", _
			Me, "RangeLow", "")
		propertyEnum.Property.Comment = "Sets the low end of the value range. Valid values: " + rangeInfo
		propertyEnum.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate
	End Sub

	''' <summary>
	''' Clone
	''' </summary>
	Public Function Clone() As Object Implements System.ICloneable.Clone
		' A member-wise copy is a full copy here, because both fields are integers.
		Return Me.MemberwiseClone()
	End Function
#End Region
End Class
