' Holds the two numbers of a comparing-numbers exercise and the symbol that relates them, and
' saves or restores them as attributes of a valueSet XML element. CompareValues derives the symbol
' from the Decimal values only; the Integer values are just carried through XML and cloning.
Imports System.Globalization
Imports System.Math
Imports System.Xml
Imports System.Xml.XPath

Public Class ComparingNumbersValueSet
	Implements ICloneable

#Region " Properties "

	Private _iValue1 As Integer
	Public Property IValue1() As Integer
		Get
			Return Me._iValue1
		End Get
		Set(ByVal Value As Integer)
			Me._iValue1 = Value
		End Set
	End Property

	Private _dValue1 As Decimal
	Public Property DValue1() As Decimal
		Get
			Return Me._dValue1
		End Get
		Set(ByVal Value As Decimal)
			Me._dValue1 = Value
		End Set
	End Property

	Private _iValue2 As Integer
	Public Property IValue2() As Integer
		Get
			Return Me._iValue2
		End Get
		Set(ByVal Value As Integer)
			Me._iValue2 = Value
		End Set
	End Property

	Private _dValue2 As Decimal
	Public Property DValue2() As Decimal
		Get
			Return Me._dValue2
		End Get
		Set(ByVal Value As Decimal)
			Me._dValue2 = Value
		End Set
	End Property


	Private _comparison As String
	Public Property Comparison() As String
		Get
			Return Me._comparison
		End Get
		Set(ByVal Value As String)
			Me._comparison = Value
		End Set
	End Property

#End Region

#Region " Methods "

	''' <summary>
	''' Compares the Decimal values: 3.5 and 2 give "&gt;", 2 and 3.5 give "&lt;", and 2.0 and 2
	''' give "=" because Decimal comparison is by numeric value.
	''' </summary>
	Public Sub CompareValues()

		If Me.DValue1 > Me.DValue2 Then
			Comparison = ">"
		ElseIf Me.DValue1 < Me.DValue2 Then
			Comparison = "<"
		Else
			Comparison = "="
		End If

	End Sub

#End Region

#Region " XML "

	''' <summary>
	''' Numbers are written with invariant culture so the saved text does not depend on the user's
	''' decimal separator. With a null writer nothing is written and Nothing is returned.
	''' </summary>
	Public Function WriteXml(ByVal writer As XmlTextWriter) As XmlTextWriter

		If Not writer Is Nothing Then
			writer.WriteStartElement("valueSet")
			writer.WriteAttributeString("integerValue1", Me.IValue1.ToString(CultureInfo.InvariantCulture))
			writer.WriteAttributeString("decimalValue1", Me.DValue1.ToString(CultureInfo.InvariantCulture))
			writer.WriteAttributeString("integerValue2", Me.IValue2.ToString(CultureInfo.InvariantCulture))
			writer.WriteAttributeString("decimalValue2", Me.DValue2.ToString(CultureInfo.InvariantCulture))
			writer.WriteAttributeString("comparison", Me.Comparison)
			writer.WriteEndElement()
		End If

		Return writer

	End Function

	''' <summary>
	''' Reads attributes by position, not by name, so it depends on the order WriteXml uses: integer
	''' 1, decimal 1, integer 2, decimal 2, comparison. An empty attribute leaves its property's
	''' current value unchanged.
	''' </summary>
	Public Sub ReadXml(ByVal iterator As XPathNodeIterator)

		If Not iterator Is Nothing Then

			iterator.Current.MoveToFirstAttribute()
			If Not iterator.Current.Value = String.Empty Then
				Me.IValue1 = MyMath.Utilities.IntegerStringToInvariantInteger(iterator.Current.Value)
			End If

			iterator.Current.MoveToNextAttribute()
			If Not iterator.Current.Value = String.Empty Then
				Me.DValue1 = MyMath.Utilities.DecimalStringToInvariantDecimal(iterator.Current.Value)
			End If

			iterator.Current.MoveToNextAttribute()
			If Not iterator.Current.Value = String.Empty Then
				Me.IValue2 = MyMath.Utilities.IntegerStringToInvariantInteger(iterator.Current.Value)
			End If

			iterator.Current.MoveToNextAttribute()
			If Not iterator.Current.Value = String.Empty Then
				Me.DValue2 = MyMath.Utilities.DecimalStringToInvariantDecimal(iterator.Current.Value)
			End If

			iterator.Current.MoveToNextAttribute()
			If Not iterator.Current.Value = String.Empty Then
				Me.Comparison = iterator.Current.Value
			End If

		End If

	End Sub

#End Region

#Region " Clone "

	Public Function Clone() As Object Implements System.ICloneable.Clone

		Dim copy As ComparingNumbersValueSet
		' A shallow copy is enough because every field is a value type or an immutable String.
		copy = CType(Me.MemberwiseClone(), ComparingNumbersValueSet)

		Return copy

	End Function

#End Region

End Class
