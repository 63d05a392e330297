Imports System.Xml
Imports System.Xml.XPath
Imports ZallaLor.MathResourceStudio5.Components
Imports ZallaLor.MathResourceStudio5.Items
Imports ZallaLor.MathResourceStudio5.MyCollections
Imports ZallaLor.MathResourceStudio5.MyMath

Namespace AdvancedOps
	''' <summary>
	''' Holds the user's components, the parser string built from them with implied multiplication,
	''' the components laid out for drawing, and the formatted answer.
	''' </summary>
	Public Class MultipleOperationsExpression
		Implements ICloneable

#Region "Private Members"

		Private _pattern As String
		Private _parseValue As String
		Private _displayValue As String
		Private _parseComponents As New TCollection(Of ParseComponent)
		Private _displayComponents As New TCollection(Of DisplayComponent)
		Private _solution As String
		Private _maxDecimalPlaces As Integer

#End Region

#Region "Properties"

		Public Property Pattern() As String
			Get
				Return _pattern
			End Get
			Set(ByVal value As String)
				_pattern = value
			End Set
		End Property

		Public Property ParseValue() As String
			Get
				Return _parseValue
			End Get
			Set(ByVal value As String)
				_parseValue = value
			End Set
		End Property

		Public Property DisplayValue() As String
			Get
				Return _displayValue
			End Get
			Set(ByVal value As String)
				_displayValue = value
			End Set
		End Property

		Public ReadOnly Property ParseComponents() As TCollection(Of ParseComponent)
			Get
				Return _parseComponents
			End Get
		End Property

		Public ReadOnly Property DisplayComponents() As TCollection(Of DisplayComponent)
			Get
				Return _displayComponents
			End Get
		End Property

		Public ReadOnly Property [Solution]() As String
			Get
				Return _solution
			End Get
		End Property

		Public Property MaxDecimalPlaces() As Integer
			Get
				Return _maxDecimalPlaces
			End Get
			Set(ByVal value As Integer)
				_maxDecimalPlaces = value
			End Set
		End Property

#End Region

#Region "Methods"

		''' <summary>
		''' ParseValue must be rebuilt before CalculateSolution reads it. Display components are not
		''' rebuilt here.
		''' </summary>
		Public Sub Process()
			SetParseValue()
			CalculateSolution()
		End Sub

		Public Sub AddParseComponents(ByVal parseComponents As TCollection(Of ParseComponent))
			' Stores the caller's collection itself, not a copy.
			_parseComponents = parseComponents
		End Sub

		''' <summary>
		''' Builds the parser string and inserts "*" where multiplication is implied. For example, 2
		''' ( 3 + 4 ) ( 5 ) becomes "2*(3+4)*(5)". An opener gets a "*" only after a number or a
		''' closer of the same kind.
		''' </summary>
		Public Sub SetParseValue()
			ParseValue = String.Empty

			Dim isRightParenthesis As Boolean
			Dim isRightBracket As Boolean
			Dim isRightCurlyBrace As Boolean
			Dim isNumber As Boolean
			Dim decimalNumber As Decimal
			For Each oneParseComponent As ParseComponent In ParseComponents
				Select Case oneParseComponent.ParseType
					Case AdvancedOpsComponentTypeEnumeration.Exponent
						' Clearing the flags means an opener or number right after an exponent
						' gets no "*".
						ParseValue += "^"
						ParseValue += oneParseComponent.Value
						isNumber = False
						isRightParenthesis = False
						isRightBracket = False
						isRightCurlyBrace = False
					Case AdvancedOpsComponentTypeEnumeration.RightParenthesis
						isRightParenthesis = True
						isRightBracket = False
						isRightCurlyBrace = False
						ParseValue += oneParseComponent.Value
					Case AdvancedOpsComponentTypeEnumeration.RightBracket
						isRightBracket = True
						isRightParenthesis = False
						isRightCurlyBrace = False
						ParseValue += oneParseComponent.Value
					Case AdvancedOpsComponentTypeEnumeration.RightCurlyBrace
						isRightCurlyBrace = True
						isRightParenthesis = False
						isRightBracket = False
						ParseValue += oneParseComponent.Value
					Case AdvancedOpsComponentTypeEnumeration.LeftParenthesis
						If isRightParenthesis Or isNumber Then
							ParseValue += "*"
							ParseValue += oneParseComponent.Value
						Else
							ParseValue += oneParseComponent.Value
						End If
						isNumber = False
						isRightParenthesis = False
						isRightBracket = False
						isRightCurlyBrace = False
					Case AdvancedOpsComponentTypeEnumeration.LeftBracket
						If isRightBracket Or isNumber Then
							ParseValue += "*"
							ParseValue += oneParseComponent.Value
						Else
							ParseValue += oneParseComponent.Value
						End If
						isNumber = False
						isRightParenthesis = False
						isRightBracket = False
						isRightCurlyBrace = False
					Case AdvancedOpsComponentTypeEnumeration.LeftCurlyBrace
						If isRightCurlyBrace Or isNumber Then
							ParseValue += "*"
							ParseValue += oneParseComponent.Value
						Else
							ParseValue += oneParseComponent.Value
						End If
						isNumber = False
						isRightParenthesis = False
						isRightBracket = False
						isRightCurlyBrace = False
					Case AdvancedOpsComponentTypeEnumeration.NumberInteger, AdvancedOpsComponentTypeEnumeration.NumberDecimal
						' Negative numbers are wrapped in parentheses, so -4 after a closer
						' becomes "*(-4)" rather than "*-4".
						If isNumber Or isRightParenthesis Or isRightBracket Or isRightCurlyBrace Then
							ParseValue += "*"
							decimalNumber = CDec(oneParseComponent.Value)
							If decimalNumber < 0D Then
								ParseValue += "(" & oneParseComponent.Value & ")"
							Else
								ParseValue += oneParseComponent.Value
							End If
							isNumber = True
						Else
							decimalNumber = CDec(oneParseComponent.Value)
							If decimalNumber < 0D Then
								ParseValue += "(" & oneParseComponent.Value & ")"
							Else
								ParseValue += oneParseComponent.Value
							End If
							isNumber = True
						End If
						isRightParenthesis = False
						isRightBracket = False
						isRightCurlyBrace = False
					Case Else
						ParseValue += oneParseComponent.Value
						isNumber = False
						isRightParenthesis = False
						isRightBracket = False
						isRightCurlyBrace = False
				End Select
			Next
		End Sub

		Public Sub SetDisplayValue()
			DisplayComponents.Clear()
			Dim newDisplayComponent As DisplayComponent
			For Each oneParseComponent As ParseComponent In ParseComponents
				Select Case oneParseComponent.ParseType
					' The exponent is shown as a raised, smaller value, so the caret is not
					' displayed.
					Case AdvancedOpsComponentTypeEnumeration.ExpSymbol
						' Don't add the exponent symbol.
					Case AdvancedOpsComponentTypeEnumeration.SymbolAddition
						newDisplayComponent = New DisplayComponent(oneParseComponent.ParseType, "+")
						newDisplayComponent.Symbol = True
						DisplayComponents.Add(newDisplayComponent)
					Case AdvancedOpsComponentTypeEnumeration.SymbolSubtraction
						newDisplayComponent = New DisplayComponent(oneParseComponent.ParseType, "-")
						newDisplayComponent.Symbol = True
						DisplayComponents.Add(newDisplayComponent)
					Case AdvancedOpsComponentTypeEnumeration.SymbolDivision
						newDisplayComponent = New DisplayComponent(oneParseComponent.ParseType, Utilities.GetHorizontalDivisionFormat())
						newDisplayComponent.Symbol = True
						DisplayComponents.Add(newDisplayComponent)
					Case AdvancedOpsComponentTypeEnumeration.SymbolMultiply
						newDisplayComponent = New DisplayComponent(oneParseComponent.ParseType, "×")
						newDisplayComponent.Symbol = True
						DisplayComponents.Add(newDisplayComponent)
					Case Else
						newDisplayComponent = New DisplayComponent(oneParseComponent.ParseType, oneParseComponent.Value)
						DisplayComponents.Add(newDisplayComponent)
				End Select
			Next

			' Next add the equal sign.
			newDisplayComponent = New DisplayComponent(AdvancedOpsComponentTypeEnumeration.SymbolEquivalent, "=")
			newDisplayComponent.Symbol = True
			DisplayComponents.Add(newDisplayComponent)

			' Finally add the solution.
			newDisplayComponent = New DisplayComponent(AdvancedOpsComponentTypeEnumeration.Solution, Me.Solution)
			DisplayComponents.Add(newDisplayComponent)
		End Sub

		Public Sub CalculateSolution()
			Dim parser As New Bestcode.MathParser.MathParser
			Dim result As Decimal
			Try
				' Handle the case of a comma being used as the numeric separator. This code will catch the case
				'	in which English has loaded into the College and Beyond application running in French.
				If parser.CultureInfo.NumberFormat.NumberDecimalSeparator = "," Then
					' Allow the user to use either a comma or a decimal point.
					ParseValue = ParseValue.Replace(",", ".")
				End If
				parser.Expression = ParseValue
				' Any of the three caught exceptions leaves the text "Invalid Expression" as the
				' solution, which is then displayed and measured like a number. Other exceptions
				' propagate.
				result = CDec(parser.ValueAsString)
			Catch ex As Bestcode.MathParser.ParserException
				_solution = "Invalid Expression"
				Exit Sub
			Catch ex As OverflowException
				_solution = "Invalid Expression"
				Exit Sub
			Catch ex As InvalidCastException
				_solution = "Invalid Expression"
				Exit Sub
			End Try

			' Round the number.  The only way this happens is if the user sets the option somewhere between
			'	one and ten. This option corresponds to a drop down of choices ranging from 1 to 11 (0 - 10). 
			'	Anything larger than 10 is unrealistic on this kind of application.
			If Utilities.GetNumberOfDecimalPlaces(result) > MaxDecimalPlaces Then
				' MaxDecimalPlaces must be 0 to 28 for Math.Round. Decimal rounding defaults to
				' round-half-to-even: 2.345 with two places gives 2.34.
				result = Math.Round(result, MaxDecimalPlaces)
			End If

			If Utilities.GetNumberOfDecimalPlaces(result) > 0 Then
				' Adds group separators and shows one to ten decimals, so 1234.5 gives "1,234.5"
				' under en-US.
				_solution = result.ToString("###,##0.0#########", System.Globalization.CultureInfo.CurrentCulture)
			Else
				_solution = result.ToString("###,##0", System.Globalization.CultureInfo.CurrentCulture)
			End If
		End Sub

		Public Sub Refresh(ByVal font As Font, ByVal color As Color, ByVal keyColor As Color)
			' Create a font for the exponent or subscript.
			Dim exponentFontSize As Single = CSng(font.Size * 0.6)
			Dim scriptFont As Font = FontUtilities.GetSafeWorksheetFont(font.Name, exponentFontSize, font.Style)

			' Next, refresh the font.
			For Each myDisplayComponent As DisplayComponent In DisplayComponents
				If myDisplayComponent.DisplayType = AdvancedOpsComponentTypeEnumeration.Exponent Then
					myDisplayComponent.Refresh(scriptFont, color)
				ElseIf myDisplayComponent.DisplayType = AdvancedOpsComponentTypeEnumeration.Solution Then
					' The solution uses the key color so the answer key can be shown or hidden
					' separately.
					myDisplayComponent.Refresh(font, keyColor)
				Else
					myDisplayComponent.Refresh(font, color)
				End If
			Next
		End Sub

		''' <summary>
		''' Sets against the width value of the _expression.
		''' </summary>
		''' <returns>The width value of the _expression.</returns>
		''' <remarks></remarks>
		Public Function CalculateWidth() As Integer
			' Add the width of all exponents to the width of the problem.
			Dim width As Integer
			For Each oneDisplayComponent As DisplayComponent In DisplayComponents
				If Not oneDisplayComponent.Symbol Then
					' Symbols get an extra 10 pixels, matching the 5 pixels placed on each side of
					' them in SetLocationLeft.
					If oneDisplayComponent.DisplayType = AdvancedOpsComponentTypeEnumeration.Exponent Then
						width += oneDisplayComponent.Width + 2
					Else
						width += oneDisplayComponent.Width
					End If
				Else
					If oneDisplayComponent.DisplayType = AdvancedOpsComponentTypeEnumeration.Exponent Then
						width += oneDisplayComponent.Width + 2
					Else
						width += oneDisplayComponent.Width + 10
					End If
				End If
			Next
			Return width
		End Function

		''' <summary>
		''' Sets against the height value of the _expression.
		''' </summary>
		''' <returns>The height value of the _expression.</returns>
		''' <remarks></remarks>
		Public Function CalculateHeight() As Integer
			' Throws if there are no display components; after SetDisplayValue there are always at
			' least two.
			Return DisplayComponents(0).Height
		End Function

		''' <summary>
		''' Set the horizontal (left) coordinate for the expression.
		''' </summary>
		''' <param name="left">The left value.</param>
		''' <remarks></remarks>
		Public Sub SetLocationLeft(ByVal left As Integer)
			Dim myLeft As Integer = left
			For Each oneDisplayComponent As DisplayComponent In DisplayComponents
				If oneDisplayComponent.Symbol Then
					' Running x position. With left 100, a "2" 8 pixels wide and a "+" 6 wide, "2"
					' sits at 100, "+" at 113, and the next component at 124.
					myLeft += 5
					oneDisplayComponent.Left = myLeft
					myLeft += 5
				Else
					If oneDisplayComponent.DisplayType = AdvancedOpsComponentTypeEnumeration.Exponent Then
						myLeft += 2
						oneDisplayComponent.Left = myLeft
					Else
						oneDisplayComponent.Left = myLeft
					End If
				End If
				myLeft += oneDisplayComponent.Width
			Next
		End Sub

		Public Sub SetLocationTop(ByVal top As Integer)
			For Each oneDisplayComponent As DisplayComponent In DisplayComponents
				' Every component gets the same top, including exponents.
				oneDisplayComponent.Top = top
			Next
		End Sub

		Public Sub AdjustLocationLeft(ByVal leftAdjustment As Integer)
			For Each oneDisplayComponent As DisplayComponent In DisplayComponents
				oneDisplayComponent.Left += leftAdjustment
			Next
		End Sub

		Public Sub AdjustLocationTop(ByVal topAdjustment As Integer)
			For Each oneDisplayComponent As DisplayComponent In DisplayComponents
				oneDisplayComponent.Top += topAdjustment
			Next
		End Sub

		Public Sub ApplyFontColorChange(ByVal newColor As Color)
			For Each oneDisplayComponent As DisplayComponent In DisplayComponents
				' The solution is skipped so it keeps the key color.
				If oneDisplayComponent.DisplayType <> AdvancedOpsComponentTypeEnumeration.Solution Then
					oneDisplayComponent.Color = newColor
				End If
			Next
		End Sub

		Public Sub RefreshKeyColor(ByVal keyColor As Color)
			For Each oneDisplayComponent As DisplayComponent In DisplayComponents
				If oneDisplayComponent.DisplayType = AdvancedOpsComponentTypeEnumeration.Solution Then
					oneDisplayComponent.Color = keyColor
				End If
			Next
		End Sub

		''' <summary>
		''' Returns 0 when there is no Solution component.
		''' </summary>
		Public Function AcquireSolutionLeft() As Integer
			For Each oneDisplayComponent As DisplayComponent In DisplayComponents
				If oneDisplayComponent.DisplayType = AdvancedOpsComponentTypeEnumeration.Solution Then
					Return oneDisplayComponent.Left
				End If
			Next
		End Function

		Public Function AcquireSolutionBottom() As Integer
			For Each oneDisplayComponent As DisplayComponent In DisplayComponents
				If oneDisplayComponent.DisplayType = AdvancedOpsComponentTypeEnumeration.Solution Then
					Return oneDisplayComponent.Top + oneDisplayComponent.Height
				End If
			Next
		End Function

		Public Function AcquireSolutionWidth() As Integer
			For Each oneDisplayComponent As DisplayComponent In DisplayComponents
				If oneDisplayComponent.DisplayType = AdvancedOpsComponentTypeEnumeration.Solution Then
					Return oneDisplayComponent.Width
				End If
			Next
		End Function

		Public Function Clone() As Object Implements System.ICloneable.Clone
			Dim copy As MultipleOperationsExpression = CType(Me.MemberwiseClone(), MultipleOperationsExpression)
			copy._parseComponents = CType(ParseComponents.Clone, TCollection(Of ParseComponent))
			copy._displayComponents = CType(DisplayComponents.Clone, TCollection(Of DisplayComponent))
			Return copy
		End Function

		Public Sub Draw(ByVal graphics As System.Drawing.Graphics, ByVal offsetLeft As Integer, ByVal offsetTop As Integer, ByVal zoom As System.Single, ByVal myStringFormat As System.Drawing.StringFormat, ByVal drawKey As Boolean)
			For Each oneDisplayComponent As DisplayComponent In DisplayComponents
				' The solution is drawn only in key mode, whatever its color.
				If oneDisplayComponent.DisplayType <> AdvancedOpsComponentTypeEnumeration.Solution Then
					oneDisplayComponent.Draw(graphics, offsetLeft, offsetTop, zoom, myStringFormat, drawKey)
				Else
					If drawKey Then
						oneDisplayComponent.Draw(graphics, offsetLeft, offsetTop, zoom, myStringFormat, drawKey)
					End If
				End If
			Next
		End Sub

		''' <summary>
		''' Save the structure of the exercise.
		''' </summary>
		''' <param name="writer">An xmlTextWriter that is used to save the data.</param>
		''' <remarks>Refer to Microsoft's documentation for the XMLTextWriter.</remarks>
		Public Function WriteXml(ByVal writer As XmlTextWriter) As XmlTextWriter
			If writer Is Nothing Then
				Exit Function
			End If

			' Write out the header for the Expression.
			writer.WriteStartElement("Expression")

			' Write out the ParseComponents.
			For currentParseComponent As Integer = 0 To ParseComponents.Count - 1
				' Write out the header for the ParseComponent.
				writer.WriteStartElement("ParseComponent")
				' Numbers are written in the invariant culture so a file reads the same under any
				' locale.
				If ParseComponents(currentParseComponent).ParseType = AdvancedOpsComponentTypeEnumeration.NumberDecimal Then
					' Remember to set the invariant culture info so that periods are used as the decimal
					'	separator.  French tends to use commas. Other cultures use a period.
					writer.WriteAttributeString("value", CDec(ParseComponents(currentParseComponent).Value).ToString(System.Globalization.CultureInfo.InvariantCulture))
				ElseIf ParseComponents(currentParseComponent).ParseType = AdvancedOpsComponentTypeEnumeration.NumberInteger Then
					' Remember to set the invariant culture info so that periods are used as the decimal
					'	separator.  French tends to use commas. Other cultures use a period.
					writer.WriteAttributeString("value", CInt(ParseComponents(currentParseComponent).Value).ToString(System.Globalization.CultureInfo.InvariantCulture))
				Else
					' Save other values.
					writer.WriteAttributeString("value", ParseComponents(currentParseComponent).Value)
				End If
				' The type is saved as the numeric enum value and read back with CInt, so
				' renumbering the enum changes the meaning of saved files.
				writer.WriteAttributeString("type", CStr(ParseComponents(currentParseComponent).ParseType))
				writer.WriteEndElement()
			Next

			' Write out the footer for the Expression.
			writer.WriteEndElement()

			Return writer
		End Function

		''' <summary>
		''' Load in the exercise structure.
		''' </summary>
		''' <param name="iterator">An xPathNodeIterator positioned on a ParseComponent child element.</param>
		''' <remarks></remarks>
		Public Sub ReadXml(ByVal iterator As System.Xml.XPath.XPathNodeIterator)
			If iterator Is Nothing Then
				Exit Sub
			End If

			Dim componentNodes As XPathNodeIterator
			Dim parseComponentsIterator As XPathNodeIterator
			Dim newParseComponent As ParseComponent
			Dim value As String = String.Empty
			Dim type As String = String.Empty

			' Read the value and type for all ParseComponent children elements of this Expression.
			iterator.MoveNext()
			componentNodes = iterator.Current.SelectChildren(XPathNodeType.Element)
			If componentNodes.Count > 0 Then
				Do While componentNodes.MoveNext
					' Move into the value/type element and extract the values.
					parseComponentsIterator = componentNodes.Current.SelectChildren(XPathNodeType.Element)
					' Attributes are read by position, value first and then type, matching the
					' order WriteXml writes them.
					parseComponentsIterator.Current.MoveToFirstAttribute()
					value = parseComponentsIterator.Current.Value
					parseComponentsIterator.Current.MoveToNextAttribute()
					type = parseComponentsIterator.Current.Value

					' Add the newParseComponent to the collection of ParseComponents for THIS Expression.
					newParseComponent = New ParseComponent
					' Only type "1" goes through DecimalStringToInvariantDecimal; every other type
					' keeps the raw attribute text.
					If type = "1" Then
						newParseComponent.Value = CStr(Utilities.DecimalStringToInvariantDecimal(value))
					Else
						newParseComponent.Value = value
					End If
					newParseComponent.ParseType = CType(CInt(type), AdvancedOpsComponentTypeEnumeration)
					' New components are appended to any existing ones.
					ParseComponents.Add(newParseComponent)
				Loop

				' Rebuild the component picture.
				Me.Process()
			End If
		End Sub

#End Region

	End Class
End Namespace
