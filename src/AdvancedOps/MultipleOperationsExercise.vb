Imports ZallaLor.MathResourceStudio5.Components
Imports ZallaLor.MathResourceStudio5.Items
Imports ZallaLor.MathResourceStudio5.MyMath

Namespace AdvancedOps
	''' <summary>
	''' Exercise made of one MultipleOperationsExpression plus a single answer line stored under the
	''' key "answerLine", which the layout methods look up by that name.
	''' </summary>
	Public Class MultipleOperationsExercise
		Inherits Exercise

#Region "Private Members"

		Private _lines As XLineCollection = New XLineCollection

		Private _expression As MultipleOperationsExpression

#End Region

#Region "Properties"

		Public Property Expression() As MultipleOperationsExpression
			Get
				Return _expression
			End Get
			Set(ByVal value As MultipleOperationsExpression)
				_expression = value
			End Set
		End Property

#End Region

#Region "Constructor"

		Public Sub New(ByVal expression As MultipleOperationsExpression)
			_expression = expression
			_lines.Clear()

			Dim answerLine As New XLine
			' SetLocationLeft, SetLocationTop and SetAnswerLineVisibility all look this line up by
			' the key "answerLine", so the key must stay the same in all of them.
			_lines.Add(answerLine, "answerLine")
		End Sub

#End Region

#Region "Methods"

		''' <summary>
		''' Create the data structure for the exercise.
		'''	Current Structure:
		'''	-	Expression
		''' </summary>
		''' <remarks></remarks>
		Public Overrides Sub CreateStructure()
		End Sub

		''' <summary>
		''' Set the width for the answer label.
		''' </summary>
		''' <returns></returns>
		''' <remarks></remarks>
		Public Overrides Function AcquireAnswerLabelWidth() As Integer
			' Requires SetDisplayValue to have run; with no Solution component the call finds
			' nothing and returns 0.
			Return Expression.AcquireSolutionWidth()
		End Function

		''' <summary>
		''' Sets the on/off state of the answer line to true or false.
		''' </summary>
		''' <param name="visible">Determines if the answer line should be drawn or hidden</param>
		''' <remarks></remarks>
		Public Overrides Sub SetAnswerLineVisibility(ByVal visible As Boolean)
			Try
				' Only NullReferenceException is ignored, so the call then does nothing; other
				' exceptions still propagate. Hiding the line keeps its coordinates and only skips
				' it in Draw.
				_lines("answerLine").Visible = visible
			Catch ex As NullReferenceException
				' Eat this.
			End Try
		End Sub

		''' <summary>
		''' Applies a new font color to every part of the expression except the solution.
		''' </summary>
		''' <param name="newColor">The new color of the text.</param>
		''' <remarks></remarks>
		Public Overrides Sub ApplyFontColorChange(ByVal newColor As System.Drawing.Color)
			Expression.ApplyFontColorChange(newColor)
		End Sub

		''' <summary>
		''' Called after a change has been made to the font of the exercise.  Each individual component within the
		'''	exercise rescales.
		''' </summary>
		''' <remarks>This should only be used for changes in fonts and font size. Change to margins, answer display,
		'''	and show numbers can be adjusted with their respective method calls so there should be no need to
		'''	recreate the structure when changes are made to these.</remarks>
		Public Sub RefreshStructureFormat(ByVal font As Font, ByVal color As Color, ByVal keyColor As Color)
			' Refresh the font.
			Expression.Refresh(font, color, keyColor)

			' Refresh the color of the lines.
			For Each oneLine As XLine In _lines
				oneLine.Color = color
			Next
		End Sub

		''' <summary>
		''' Toggles the key on/off by modifying the color of the text and the visibility of the answer.
		''' </summary>
		''' <param name="keyColor">If the color is black then the key will be visible.  If
		'''	the the color is white then the key will be hidden.</param>
		''' <remarks></remarks>
		Public Overrides Sub ApplyKeyColorChange(ByVal keyColor As System.Drawing.Color)
			Expression.RefreshKeyColor(keyColor)
		End Sub

		''' <summary>
		''' Calculate the inner and outer widths and inner height of the structure.  This routine should be
		'''	called every time a change is made to any of the following:
		'''	-	Font
		'''	-	Font Size
		'''	-	Exercise Margins
		'''	-	Exercise Number Margins
		''' </summary>
		''' <remarks></remarks>
		Public Overrides Sub CalculateDimensions()
			' Calculate the inner width and outer width.
			InnerWidth = Expression.CalculateWidth()
			' The outer width includes the numbering area to the left of the expression, while the
			' inner width covers the expression alone.
			OuterWidth = InnerWidth + ExerciseNumberingAreaWidth

			' Calculate the inner height of the structure.
			InnerHeight = Expression.CalculateHeight()
		End Sub

		''' <summary>
		''' Set all of the horizontal (left) coordinates for the exercise structure and the answer line.
		''' </summary>
		''' <param name="left">The horizontal location for the exercise structure.</param>
		''' <param name="columnWidth">The width of the column where the exercise is being placed.</param>
		''' <remarks></remarks>
		Public Overrides Sub SetLocationLeft(ByVal left As Integer, ByVal columnWidth As Integer)
			' Set the left coordinate for the exercise.
			MyBase.SetLocationLeft(left, columnWidth)

			' Set the left coordinate for the expression.  Add 3 pixels for some space between the numbering area and
			'  the expression.
			Expression.SetLocationLeft(left + ExerciseNumberingAreaWidth + 3)

			' Set the left coordinate for the answer line.
			Dim solutionLeft As Integer = Expression.AcquireSolutionLeft()
			' Must run after Expression.SetLocationLeft, because the solution's left edge is only
			' known once the components are placed. The line runs from the answer to the right
			' edge of the column.
			_lines("answerLine").X1 = solutionLeft
			_lines("answerLine").X2 = left + columnWidth
		End Sub

		''' <summary>
		''' Set all of the vertical (top) coordinates for the exercise structure and the answer line.
		''' </summary>
		''' <param name="top">The vertical location for the exercise structure.</param>
		''' <remarks></remarks>
		Public Overrides Sub SetLocationTop(ByVal top As Integer)
			' Set the top coordinate for the exercise.
			MyBase.SetLocationTop(top)

			' Set the top coordinate for the expression.
			Expression.SetLocationTop(top)

			' Set the top coordinates for the answer line.
			Dim answerBottom As Integer = Expression.AcquireSolutionBottom()
			' Must run after Expression.SetLocationTop; equal Y values make the line horizontal,
			' sitting under the bottom of the answer.
			_lines("answerLine").Y1 = answerBottom
			_lines("answerLine").Y2 = answerBottom
		End Sub

		''' <summary>
		''' Adjust the horizontal (left) coordinates of the overall layout.  This routine gets called
		'''	when the margins are increased or decreased in size.
		''' </summary>
		''' <param name="leftAdjustment"></param>
		''' <remarks></remarks>
		Public Overrides Sub AdjustLocationLeft(ByVal leftAdjustment As Integer)
			' Adjust the left coordinate for the base class.
			MyBase.AdjustLocationLeft(leftAdjustment)

			' Adjust the left coordinate for the expression.
			Expression.AdjustLocationLeft(leftAdjustment)

			' Adjust the left and right coordinates for the answer line.
			For Each oneLine As XLine In _lines
				' Both ends move by the same amount, so the line's length is kept.
				oneLine.X1 += leftAdjustment
				oneLine.X2 += leftAdjustment
			Next
		End Sub

		''' <summary>
		''' Adjust the vertical (top) coordinates of the overall layout.  This routine gets called
		'''	when the margins are increased or decreased in size.
		''' </summary>
		''' <param name="topAdjustment"></param>
		''' <remarks></remarks>
		Public Overrides Sub AdjustLocationTop(ByVal topAdjustment As Integer)
			' Adjust the top coordinate for the base class.
			MyBase.AdjustLocationTop(topAdjustment)

			' Adjust the top coordinate for the expression.
			Expression.AdjustLocationTop(topAdjustment)

			' Adjust the top and lower coordinates for the answer line.
			For Each oneLine As XLine In _lines
				oneLine.Y1 += topAdjustment
				oneLine.Y2 += topAdjustment
			Next
		End Sub

		''' <summary>
		''' Calculate the answer to the expression.
		''' </summary>
		''' <remarks></remarks>
		Public Overrides Sub CalculateSolution()
			Expression.CalculateSolution()
		End Sub

		''' <summary>
		''' Draws the exercise onto the graphics object.
		''' </summary>
		''' <param name="graphics">An object used to draw lines, curves, and text.</param>
		''' <param name="offsetLeft">The horizontal offset from the left of the controlling container to begin
		'''	drawing the items</param>
		''' <param name="offsetTop">The vertical offset from the top of the controlling container to begin
		'''	drawing the items</param>
		''' <param name="zoom">The zoom level use for exports into html.  Normally a value of 1.0 is
		'''	used for displaying in the balcWorksheet control.</param>
		''' <param name="myStringFormat">Choices such as left to right reading order, or vertical text.</param>
		''' <param name="drawKey">Determines if the exercise is being drawn in regular mode or key mode.
		''' In key mode the answer is drawn.</param>
		''' <remarks></remarks>
		Public Overrides Sub Draw(ByVal graphics As System.Drawing.Graphics, ByVal offsetLeft As Integer, ByVal offsetTop As Integer, ByVal zoom As System.Single, ByVal myStringFormat As System.Drawing.StringFormat, ByVal drawKey As Boolean)
			' Draw the exercise number and period for the exercise.
			ExerciseNumber.Draw(graphics, offsetLeft, offsetTop, zoom, myStringFormat, drawKey)

			' Draw the expression for the exercise.
			Expression.Draw(graphics, offsetLeft, offsetTop, zoom, myStringFormat, drawKey)

			' Draw the lines for the exercise.
			For Each oneLine As XLine In _lines
				' Hidden lines are skipped entirely rather than drawn in the background color.
				If oneLine.Visible Then
					oneLine.Draw(graphics, offsetLeft, offsetTop, zoom)
				End If
			Next
		End Sub

		''' <summary>
		''' Save the structure of the exercise.
		''' </summary>
		''' <param name="writer">An xmlTextWriter that is used to save the data.</param>
		''' <remarks>Refer to Microsoft's documentation for the XMLTextWriter.</remarks>
		Public Overrides Function WriteXml(ByVal writer As System.Xml.XmlTextWriter) As System.Xml.XmlTextWriter
			' A Nothing writer makes the function return Nothing and write nothing.
			If writer Is Nothing Then
				Exit Function
			End If

			' Expression.
			writer.WriteStartElement("Exercise")
			' The Expression element is nested inside the Exercise element; the returned writer is
			' used from here on.
			writer = Expression.WriteXml(writer)
			writer.WriteEndElement()

			Return writer
		End Function

		''' <summary>
		''' Acquire the answer to the problem.
		''' </summary>
		''' <returns>A string containing the answer to the problem in the expected format.</returns>
		''' <remarks></remarks>
		Public Overrides Function AcquireFormattedSolution() As String
			' This can be the text "Invalid Expression" when parsing or conversion failed.
			Return Expression.Solution
		End Function

		''' <summary>
		''' Lets the user edit the expression of the exercise and applies the changes when OK is clicked.
		''' </summary>
		Public Overloads Overrides Function Edit() As Boolean
			Dim answer As Boolean
			Dim newForm As New MultipleOperationsEditor

			' Set the form to the current values.
			newForm.GroupBox1.Text = ExerciseNumber.Text
			' Rebuilds the editor text from the components. Exponent values are stored without a
			' caret, so one is added back; no implied "*" appears because those are only added in
			' ParseValue.
			For Each compartment As ParseComponent In Expression.ParseComponents
				Select Case compartment.ParseType
					Case AdvancedOpsComponentTypeEnumeration.Exponent
						newForm.TextBox1.Text = newForm.TextBox1.Text & "^"
						newForm.TextBox1.Text = newForm.TextBox1.Text & compartment.Value
					Case Else
						newForm.TextBox1.Text = newForm.TextBox1.Text & compartment.Value
				End Select
			Next

			' Show the form.
			Dim result As DialogResult = newForm.ShowDialog()

			' Set the new values if we clicked OK.
			If result = System.Windows.Forms.DialogResult.OK Then
				' The editor's collection replaces the current one by reference. Process must come
				' before SetDisplayValue, which captures the solution computed by Process.
				Expression.AddParseComponents(newForm.ParseComponents)
				Expression.Process()
				Expression.SetDisplayValue()
				answer = True
			End If

			newForm.Dispose()

			' Stays False when the dialog is closed any way other than OK.
			Return answer
		End Function

		''' <summary>
		''' Creates exact duplicate of a the exercise including its child objects.
		''' </summary>
		''' <returns></returns>
		''' <remarks></remarks>
		Public Overrides Function Clone() As Object
			' MemberwiseClone shares references, so the expression, lines and number label are
			' cloned separately to keep the copy's layout and edits from moving the original.
			Dim newExercise As MultipleOperationsExercise = CType(MemberwiseClone(), MultipleOperationsExercise)
			newExercise._expression = CType(_expression.Clone(), MultipleOperationsExpression)
			newExercise._lines = CType(_lines.Clone(), XLineCollection)
			newExercise.ExerciseNumber = CType(ExerciseNumber.Clone(), XLabel)
			Return newExercise
		End Function
#End Region

	End Class
End Namespace
