' Shows one comparing-numbers exercise as a row of three labels: the first value, the comparison
' symbol and the second value, with an answer line under the symbol, all taken from a
' ComparingNumbersValueSet. CreateStructure builds the labels and the line. RefreshStructureFormat
' fills in text, font and colour and measures each label. CalculateDimensions then sums those
' measurements, and SetLocationLeft and SetLocationTop position everything, so the calls must run
' in that order. Edit changes the two values through a dialog and recomputes the symbol.
Imports System.Xml.XPath
Imports ZallaLor.MathResourceStudio5.Components
Imports ZallaLor.MathResourceStudio5.Items

Public Class ComparingNumbersExercise
	Inherits GeneralExercise

#Region " Properties "
	''' <summary>
	''' Starts as an empty value set; the constructor replaces it with the caller's set, which the
	''' exercise then reads and edits in place.
	''' </summary>
	Private _valueSet As ComparingNumbersValueSet = New ComparingNumbersValueSet()
	Friend Property ValueSet() As ComparingNumbersValueSet
		Get
			Return _valueSet
		End Get
		Set(ByVal Value As ComparingNumbersValueSet)
			_valueSet = Value
		End Set
	End Property
#End Region

#Region " New "

	Public Sub New(ByVal valueSet As ComparingNumbersValueSet)
		MyBase.New()

		Me.ValueSet = valueSet
	End Sub

#End Region

#Region " Create "

	Public Overrides Sub CalculateSolution()
	End Sub

	''' <summary>
	''' Clears both collections first so repeated calls do not pile up labels. Labels are added as
	''' first value, answer, second value, and SetLocationLeft lays them out in the collection's
	''' order, which puts the symbol between the two numbers.
	''' </summary>
	Public Overrides Sub CreateStructure()
		Dim label As XLabel

		Labels.Clear()
		Lines.Clear()

		label = New XLabel()
		label.Alignment = StringAlignment.Far
		Labels.Add(label, "firstValue")

		label = New XLabel()
		label.Alignment = StringAlignment.Far
		Labels.Add(label, "answer")

		label = New XLabel()
		label.Alignment = StringAlignment.Far
		Labels.Add(label, "secondValue")

		Dim line As XLine = New XLine()
		Lines.Add(line, "answerLine")

	End Sub

	''' <summary>
	''' Only the answer label gets keyColor, the same label ApplyKeyColorChange recolours. Each
	''' label is measured here after its text and font are set, and CalculateInnerWidthHorizontal
	''' depends on those measurements.
	''' </summary>
	Public Overrides Sub RefreshStructureFormat(ByVal font As Font, ByVal color As Color, ByVal keyColor As Color)
		Dim label As XLabel
		Dim line As XLine
		Dim index As Integer

		For Each label In Labels
			Select Case label.Key
				Case "firstValue"
					label.Text = MyMath.Utilities.NumberToCurrentCultureFormat(ValueSet.DValue1)
					index += 1
					label.Font = font
					label.CalculateDimensions()
					label.Color = color
				Case "secondValue"
					label.Text = MyMath.Utilities.NumberToCurrentCultureFormat(ValueSet.DValue2)
					label.Font = font
					label.Color = color
					label.CalculateDimensions()
				Case "answer"
					label.Text = ValueSet.Comparison
					label.Font = font
					label.Color = keyColor
					label.CalculateDimensions()
			End Select
		Next

		For Each line In Lines
			line.Color = color
		Next

	End Sub


#End Region

#Region " Calculate "

	Public Overrides Sub CalculateDimensions()

		Me.CalculateInnerWidthHorizontal()
		Me.CalculateInnerHeightHorizontal()

	End Sub

	''' <summary>
	''' Adds each label's width plus a 2-unit gap, the same gap SetLocationLeft uses; widths 20, 10
	''' and 30 give an inner width of 66, and the outer width adds the numbering area to that.
	''' </summary>
	Private Sub CalculateInnerWidthHorizontal()
		Dim index As Integer = 0
		Dim width As Integer = 0
		Dim createIndex As Integer = 0

		For createIndex = 0 To Labels.Count - 1
			width += Labels(createIndex).Width
			width += 2
		Next
		InnerWidth = width
		OuterWidth = width + MyBase.ExerciseNumberingAreaWidth
	End Sub

	''' <summary>
	''' The row's height comes from the answer label alone.
	''' </summary>
	Private Sub CalculateInnerHeightHorizontal()
		Dim height As Integer = 0

		height = Labels("answer").Height
		InnerHeight = height

	End Sub

	Public Overrides Sub SetLocationLeft(ByVal left As Integer, ByVal columnWidth As Integer)
		MyBase.SetLocationLeft(left, columnWidth)

		Dim workingLeft As Integer = left + MyBase.ExerciseNumberingAreaWidth 'set the value of workingLeft to the current left position
		Dim label As XLabel

		For Each label In Labels
			label.Left = workingLeft 'set the Left value of each label to the value of workingLeft
			workingLeft += label.Width + 2 'increment workingLeft by the width of the current label
		Next

		'add the answer line
		Lines("answerLine").X1 = Labels("answer").Left
		' The answer line starts at the symbol's left edge and runs for AnswerLineWidth, so its
		' length does not depend on the symbol's measured width.
		Lines("answerLine").X2 = Labels("answer").Left + Me.AnswerLineWidth

	End Sub

	Public Overrides Sub SetLocationTop(ByVal top As Integer)
		MyBase.SetLocationTop(top)

		Dim label As XLabel
		For Each label In Labels
			label.Top = Me.Top
		Next

		' Both ends sit at the answer label's bottom edge, so the line is horizontal and
		' underlines the symbol; the labels must already have their Top and Height.
		Lines("answerLine").Y1 = Labels("answer").Top + Labels("answer").Height
		Lines("answerLine").Y2 = Labels("answer").Top + Labels("answer").Height

	End Sub

	Public Overrides Sub ApplyKeyColorChange(ByVal keyColor As Color)

		'answer
		Labels("answer").Color = keyColor

	End Sub

#End Region

#Region " Edit "

	Public Overrides Function Edit() As Boolean

		Using editor As ComparingNumbersEditor = New ComparingNumbersEditor()

		editor.GroupBox1.Text = ExerciseNumber.Text
		editor.TextBox1.Text = Me.ValueSet.DValue1
		editor.TextBox2.Text = Me.ValueSet.DValue2

		Dim result As DialogResult = editor.ShowDialog()
		' Both text boxes must be non-empty after OK; the text is converted to Decimal on
		' assignment and the symbol recomputed, so the answer label shows the new result after the
		' next format refresh.
		If result = DialogResult.OK AndAlso Not editor.TextBox1.Text = String.Empty And Not editor.TextBox2.Text = String.Empty Then

			Me.ValueSet.DValue1 = editor.TextBox1.Text
			Me.ValueSet.DValue2 = editor.TextBox2.Text

			ValueSet.CompareValues()

			Return True 'changes were made
		Else
			Return False 'no changes were made
		End If
		End Using

	End Function

	''' <summary>
	''' Returns only the symbol, for example "&lt;" for the values 2 and 5.
	''' </summary>
	Public Overrides Function AcquireFormattedSolution() As String
		Return Me.ValueSet.Comparison
	End Function

#End Region

#Region " XML "

	Public Overrides Function WriteXml(ByVal writer As System.Xml.XmlTextWriter) As System.Xml.XmlTextWriter
		Return writer
	End Function

#End Region

#Region " Clone "

	Public Overrides Function Clone() As Object

		Dim copy As ComparingNumbersExercise
		copy = CType(Me.MemberwiseClone, ComparingNumbersExercise)
		' Gives the copy its own value set so that editing one exercise does not change the
		' other's numbers.
		copy.ValueSet = CType(Me.ValueSet.Clone, ComparingNumbersValueSet)

		'perform deep copy
		copy = CType(MyBase.Clone(copy), ComparingNumbersExercise)

		Return copy

	End Function

#End Region

End Class
