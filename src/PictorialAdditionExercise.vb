Imports System.Drawing
Imports System.Drawing.Drawing2D
Imports System.Windows.Forms
Imports System.Xml
Imports System.Xml.XPath
Imports System.ComponentModel.Design.Serialization
Imports ZallaLor.MathResourceStudio5.Components
Imports ZallaLor.MathResourceStudio5.Items

''' <summary>
''' PictorialAdditionValueSet items are used by PictorialAdditionExercise exercises to create the structure and calculate values
''' </summary>
Public Class PictorialAdditionExercise
	Inherits Exercise

#Region " Class Data Members "
	Private m_Table1 As New PictorialAdditionTable
	Private m_Table2 As New PictorialAdditionTable
	Private m_ValueSet As New PictorialAdditionValueSet
	Private m_Labels As New XLabelCollection ' collection of labels
	Private m_box As New XRectangle ' Answer box
#End Region

#Region " Constructors / Destructors "
	''' <summary>
	''' Constructor
	''' </summary>
	Public Sub New(ByVal valueSet As PictorialAdditionValueSet)
		MyBase.New()
		' Stores the reference passed in, replacing the default value set. CreateExercises
		' passes the set's own ValueSets entries.
		m_ValueSet = valueSet
	End Sub
#End Region

#Region " Class Methods "

	''' <summary>
	''' Builds or rebuilds the Structure of the exercise from the values
	''' </summary>
	Public Overrides Sub CreateStructure()
		' build the table
		Me.m_Table1.Build(Me.m_ValueSet.Value1, Me.m_ValueSet.MyImage)
		Me.m_Table2.Build(Me.m_ValueSet.Value2, Me.m_ValueSet.MyImage)

		' create general labels
		Me.m_Labels.Clear()

		Dim xLabel As New XLabel()
		xLabel.Alignment = StringAlignment.Center
		' Every other method looks up labels by these keys, and Draw checks the "answer" key.
		' CreateStructure must run before RefreshStructureFormat.
		Me.m_Labels.Add(xLabel, "operand")

		xLabel = New XLabel()
		xLabel.Alignment = StringAlignment.Center
		Me.m_Labels.Add(xLabel, "equals")

		xLabel = New XLabel()
		xLabel.Alignment = StringAlignment.Near
		Me.m_Labels.Add(xLabel, "answer")
	End Sub

	''' <summary>
	''' Refreshes the Structure by applying the appropriate Font and Color to all of the labels
	''' </summary>
	Public Sub RefreshStructureFormat(ByVal font As Font, ByVal color As Color, ByVal keyColor As Color, ByVal imageSize As Integer)
		' default to a solid font
		If font Is Nothing Then font = FontUtilities.GetFullStyleSansSerifFont(12)

		' refresh tables
		Me.m_Table1.Refresh(imageSize)
		Me.m_Table2.Refresh(imageSize)

		' refresh labels
		Me.m_Labels("operand").Text = My.Resources.SymbolAddition
		Me.m_Labels("operand").Font = font
		Me.m_Labels("operand").Color = color
		Me.m_Labels("operand").CalculateDimensions()

		Me.m_Labels("equals").Text = My.Resources.SymbolEquivalent
		Me.m_Labels("equals").Font = font
		Me.m_Labels("equals").Color = color
		Me.m_Labels("equals").CalculateDimensions()

		' The answer text comes from Solution and uses the key color, since it is shown only
		' with the key.
		Me.m_Labels("answer").Text = CStr(Me.m_ValueSet.Solution)
		Me.m_Labels("answer").Font = font
		Me.m_Labels("answer").Color = keyColor
		Me.m_Labels("answer").CalculateDimensions()

		' rectangle area
		Me.m_box.Color = color
		' The box is 4 larger than its content, which leaves the offset of 2 used for the
		' answer label on each side. The width is measured on "100" so a three-digit answer
		' fits.
		Me.m_box.Height = Me.m_Labels("answer").Height + 4
		Me.m_box.Width = StringUtilities.GetBufferedStringWidth("100", font) + 4
	End Sub

	''' <summary>
	''' Calculates the dimensions of the item
	''' </summary>
	Public Overrides Sub CalculateDimensions()
		' set inner and outer dimensions
		If Me.m_Table1.Height > Me.m_Table2.Height Then
			Me.InnerHeight = Me.m_Table1.Height
		Else
			Me.InnerHeight = Me.m_Table2.Height
		End If

		' Four gaps of 4 separate the five elements placed in a row.
		Me.InnerWidth = Me.m_Table1.Width + 4 + Me.m_Labels("operand").Width + 4 + _
		Me.m_Table2.Width + 4 + Me.m_Labels("equals").Width + 4 + Me.m_box.Width

		Me.OuterWidth = Me.InnerWidth + ExerciseNumberingAreaWidth
	End Sub

	''' <summary>
	''' Sets the left position of the exercise on the page
	''' </summary>
	Public Overrides Sub SetLocationLeft(ByVal left As Integer, ByVal columnWidth As Integer)
		MyBase.SetLocationLeft(left, columnWidth)

		' set left position of table elements
		Me.m_Table1.SetLocationLeft(left + ExerciseNumberingAreaWidth)

		' set left position of all the labels
		Me.m_Labels("operand").Left = Me.m_Table1.Left + Me.m_Table1.Width + 4
		' Each element is placed from the Left and Width of the one before it, so widths must
		' be set first and these steps must run in this order.
		Me.m_Table2.SetLocationLeft(Me.m_Labels("operand").Left + Me.m_Labels("operand").Width + 4)
		Me.m_Labels("equals").Left = Me.m_Table2.Left + Me.m_Table2.Width + 4
		Me.m_box.Left = Me.m_Labels("equals").Left + Me.m_Labels("equals").Width + 4

		Me.m_Labels("answer").Left = Me.m_box.Left + 2
	End Sub

	''' <summary>
	''' Sets the top position of the exercise on the page
	''' </summary>
	Public Overrides Sub SetLocationTop(ByVal top As Integer)
		MyBase.SetLocationTop(top)

		' set top position of all elements
		Me.m_Table1.SetLocationTop(Me.Top)
		Me.m_Table2.SetLocationTop(Me.Top)
		Me.m_box.Top = Me.Top
		Me.m_Labels("operand").Top = Me.Top
		Me.m_Labels("equals").Top = Me.Top
		' Matches the padding of 2 built into the box height.
		Me.m_Labels("answer").Top = Me.m_box.Top + 2
	End Sub

	''' <summary>
	''' Applies the key color change to the exercise
	''' </summary>
	Public Overrides Sub ApplyKeyColorChange(ByVal keyColor As Color)
		' Only the answer label uses the key color. ApplyFontColorChange handles the other
		' labels.
		Me.m_Labels("answer").Color = keyColor
	End Sub

	''' <summary>
	''' Edits
	''' </summary>
	Public Overrides Function Edit() As Boolean
		Utilities.ShowInfoMessage(My.Resources.MessageNoEditor)
		'No interface is provided for this editing
	End Function

	''' <summary>
	''' Applies the font color change to the structure to draw the exercise on the screen
	''' </summary>
	Public Overrides Sub ApplyFontColorChange(ByVal newColor As Color)
		Me.m_Labels("operand").Color = newColor
		Me.m_Labels("equals").Color = newColor
	End Sub

	''' <summary>
	''' Adjusts the exercise left to a new position when exercises are formatted in new locations
	''' </summary>
	Public Overrides Sub AdjustLocationLeft(ByVal leftAdjustment As Integer)
		MyBase.AdjustLocationLeft(leftAdjustment)

		Me.m_Table1.AdjustLocationLeft(leftAdjustment)
		Me.m_Table2.AdjustLocationLeft(leftAdjustment)

		Me.m_box.Left += leftAdjustment
		Dim xLabel As XLabel
		For Each xLabel In Me.m_Labels
			xLabel.Left += leftAdjustment
		Next
	End Sub

	''' <summary>
	''' Adjusts the exercise top to a new position when exercises are formatted in new locations
	''' </summary>
	Public Overrides Sub AdjustLocationTop(ByVal topAdjustment As Integer)
		MyBase.AdjustLocationTop(topAdjustment)

		Me.m_Table1.AdjustLocationTop(topAdjustment)
		Me.m_Table2.AdjustLocationTop(topAdjustment)

		Me.m_box.Top += topAdjustment
		Dim xLabel As XLabel
		For Each xLabel In Me.m_Labels
			xLabel.Top += topAdjustment
		Next
	End Sub

	''' <summary>
	''' Gets the solution string(s) for equation answer bank
	''' </summary>
	Public Overrides Function AcquireFormattedSolution() As String
		Return Me.m_ValueSet.AcquireFormattedSolution
	End Function

	''' <summary>
	''' Clones the object
	''' </summary>
	Public Overrides Function Clone() As Object
		Dim newObj As PictorialAdditionExercise = CType(Me.MemberwiseClone, PictorialAdditionExercise)
		' Every reference field is replaced with a clone, so moving or reformatting the copy
		' works on its own objects.
		newObj.m_ValueSet = CType(Me.m_ValueSet.Clone, PictorialAdditionValueSet)
		newObj.m_Table1 = CType(Me.m_Table1.Clone, PictorialAdditionTable)
		newObj.m_Table2 = CType(Me.m_Table2.Clone, PictorialAdditionTable)
		newObj.m_Labels = CType(Me.m_Labels.Clone, XLabelCollection)
		newObj.m_box = CType(Me.m_box.Clone, XRectangle)
		newObj.ExerciseNumber = CType(Me.ExerciseNumber.Clone, XLabel)

		Return newObj
	End Function

	''' <summary>
	''' Draws this exercise item to the Graphics.
	''' </summary>
	''' <param name="graphics">Graphics</param>
	Public Overrides Sub Draw(ByVal graphics As Graphics, ByVal offsetLeft As Integer, ByVal offsetTop As Integer, ByVal zoom As Single, ByVal myStringFormat As StringFormat, ByVal drawKey As Boolean)
		Me.ExerciseNumber.Draw(graphics, offsetLeft, offsetTop, zoom, myStringFormat, drawKey)
		Me.m_Table1.Draw(graphics, offsetLeft, offsetTop, zoom, myStringFormat, drawKey)
		Me.m_Table2.Draw(graphics, offsetLeft, offsetTop, zoom, myStringFormat, drawKey)
		' The box is always drawn, so a sheet without the key shows an empty box. Only the
		' answer label depends on drawKey.
		Me.m_box.Draw(graphics, offsetLeft, offsetTop, zoom)

		Dim lbl As XLabel
		For Each lbl In Me.m_Labels
			If lbl.Key = "answer" Then
				If drawKey Then
					lbl.Draw(graphics, offsetLeft, offsetTop, zoom, myStringFormat, drawKey)
				End If
			Else
				lbl.Draw(graphics, offsetLeft, offsetTop, zoom, myStringFormat, drawKey)
			End If
		Next
	End Sub

	''' <summary>
	''' Writes Xml format data. Returns null always.
	''' </summary>
	Public Overrides Function WriteXml(ByVal writer As XmlTextWriter) As XmlTextWriter
		' Exercises are rebuilt from the saved value sets when a document is opened, so
		' nothing is written for them.
		Return Nothing
	End Function

#End Region

End Class
