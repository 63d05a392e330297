Imports System.Xml
Imports System.Xml.XPath
Imports ZallaLor.MathResourceStudio5.Components
Imports ZallaLor.MathResourceStudio5.MyMath


''' <summary>
''' Defines an exercise whose purpose is to help students 
''' identify multiples of a given number.
''' </summary>
Public Class MultiplesExercise

    Inherits Items.Exercise


    ' fields:
    Private _labels As New XLabelCollection
    Private _lines As New XLineCollection
    Private _valueSet As New MultiplesValueSet


    ' constructor:
    Public Sub New(ByVal valueSet As MultiplesValueSet)
        ' The value set passed in is kept by reference, not copied, so changes made by Edit
        ' are visible to anyone else holding it.
        _valueSet = valueSet
    End Sub


    ' base implementations:

    ' create the basic structure
    Public Overrides Sub CreateStructure()
        ' clear the label collection
        _labels.Clear()
        ' clear the line collection
        _lines.Clear()
        ' Labels are looked up by the keys "number" and "answer", and the line by
        ' "answerLine", throughout this class, so renaming a key breaks those lookups.
        Dim aLabel As XLabel
        ' create the labels for display
        aLabel = New XLabel
        ' The number label is right-aligned and the answer label is left-aligned.
        aLabel.Alignment = StringAlignment.Far
        _labels.Add(aLabel, "number")
        aLabel = New XLabel
        aLabel.Alignment = StringAlignment.Near
        _labels.Add(aLabel, "answer")

        ' create the lines for display
        Dim aLine As New XLine
        _lines.Add(aLine, "answerLine")
    End Sub


    ''' <summary>
    ''' Labels are re-measured after their text and font are set, so call this before
    ''' CalculateDimensions. For example, 1234 shows as "1,234" under a culture that groups
    ''' thousands with commas.
    ''' </summary>
    Public Sub RefreshStructureFormat(ByVal font As Font, ByVal color As Color, ByVal keyColor As Color)
        ' refresh the formatting of all components
        Dim aLabel As XLabel
        For Each aLabel In _labels
            Select Case aLabel.Key
                Case "number"
                    aLabel.Text = _valueSet.NumericValue.ToString("n0", Globalization.CultureInfo.CurrentCulture)
                    aLabel.Font = font
                    aLabel.Color = color
                Case "answer"
                    aLabel.Text = _valueSet.Solution
                    aLabel.Font = font
                    ' The answer label takes the key colour, while the number label and the
                    ' line take the regular colour.
                    aLabel.Color = keyColor
            End Select
            aLabel.CalculateDimensions()
        Next
        Dim aLine As XLine
        For Each aLine In _lines
            aLine.Color = color
        Next
    End Sub


    Public Overrides Sub CalculateDimensions()
        ' regenerates all of the label locations
        CalculateInnerWidthHorizontal()
        CalculateInnerHeightHorizontal()
    End Sub


    Private Sub CalculateInnerWidthHorizontal()
        Dim i As Integer = 0
        Dim width As Integer = 0

        ' Each label adds its width plus 2, then 8 more is added. With labels 40 and 120 wide:
        ' (40+2)+(120+2)+8 = 172 inner width.
        For i = 0 To _labels.Count - 1
            width += _labels(i).Width
            width += 2
        Next
        ' increase width for spacing
        ' -for some reason, the solution labels get wider with each iteration
        width += 8


        ' set inner width
        InnerWidth = width
        ' add in the numbering area width
        OuterWidth = width + ExerciseNumberingAreaWidth
    End Sub


    ''' <summary>
    ''' Height comes from the answer label alone; the number label's height is not consulted.
    ''' </summary>
    Private Sub CalculateInnerHeightHorizontal()
        ' sets inner height based on tallest label
        '---requires exercise key to have at least as much height as its exercise number
        InnerHeight = _labels("answer").Height
    End Sub


    Public Overrides Function AcquireAnswerLabelWidth() As Integer
        ' used to calculate the max answer width in a page
        Return _labels("answer").Width
    End Function


    ' repositioning methods
    Public Overrides Sub SetLocationLeft(ByVal left As Integer, ByVal columnWidth As Integer)
        ' sets absolute left location for the exercise
        MyBase.SetLocationLeft(left, columnWidth)

        ' move each component to the proper top and left positions
        Dim myLeft As Integer = left + ExerciseNumberingAreaWidth + 4
        ' Labels are placed left to right in the order the collection enumerates them. With
        ' left 100 and a numbering area of 30, the number sits at 134. If it is 40 wide, the
        ' answer sits at 134+40+8 = 182.
        Dim aLabel As XLabel
        For Each aLabel In _labels
            If aLabel.Key = "number" Then
                aLabel.Left = myLeft
                myLeft += aLabel.Width + 8
            Else
                aLabel.Left = myLeft
                myLeft += aLabel.Width
            End If
        Next
        ' This runs after the labels are placed. The line spans from the answer's left edge to
        ' the column's right edge, whatever the answer's width.
        _lines("answerLine").X1 = _labels("answer").Left
        _lines("answerLine").X2 = left + columnWidth
    End Sub


    Public Overrides Sub SetLocationTop(ByVal top As Integer)
        ' sets the absolute top location for the exercise
        MyBase.SetLocationTop(top)

        ' move each component to the proper top and left positions
        Dim aLabel As XLabel
        For Each aLabel In _labels
            aLabel.Top = Me.Top
        Next
        ' The line sits along the bottom of the answer label. Equal Y values keep it
        ' horizontal.
        _lines("answerLine").Y1 = _labels("answer").Top + _labels("answer").Height
        _lines("answerLine").Y2 = _labels("answer").Top + _labels("answer").Height
    End Sub


    ''' <summary>
    ''' Only the answer label changes; the line keeps the regular colour.
    ''' </summary>
    Public Overrides Sub ApplyKeyColorChange(ByVal keyColor As Color)
        ' sets the color for the key-only labels
        _labels("answer").Color = keyColor
    End Sub


    ''' <summary>
    ''' Returns True only when OK was clicked and the box is non-empty; every other path falls
    ''' through and returns False. Labels keep their old text until RefreshStructureFormat runs.
    ''' </summary>
    Public Overrides Function Edit() As Boolean
        ' cue the editor
        Using editor As New MultiplesEditor

        ' use the exercise number
        editor.GroupBox1.Text = ExerciseNumber.Text

        ' fill in the controls with our current values
        editor.TextBox1.Text = CStr(_valueSet.NumericValue)

        ' show the editor
        Dim dr As DialogResult = editor.ShowDialog()

        ' check for ok click
        If dr = DialogResult.OK Then
            ' is everything ok?
            If editor.TextBox1.Text <> String.Empty Then
                ' copy values to our interior variables
                _valueSet.NumericValue = CInt(editor.TextBox1.Text)
                ' The solution is recomputed with the value set's existing NumberOfMultiples,
                ' which the editor does not change.
                _valueSet.CalculateSolution()
                Return True
            End If
        End If
        End Using
    End Function


    Public Overrides Function AcquireFormattedSolution() As String
        Return _valueSet.Solution
    End Function


    Public Overrides Sub SetAnswerLineVisibility(ByVal visible As Boolean)
        _lines("answerLine").Visible = visible
    End Sub


    ''' <summary>
    ''' This also recolours the answer label with newColor, replacing the key colour until
    ''' ApplyKeyColorChange runs.
    ''' </summary>
    Public Overrides Sub ApplyFontColorChange(ByVal newColor As Color)
        ' set the color for all labels
        Dim aLabel As XLabel
        For Each aLabel In _labels
            aLabel.Color = newColor
        Next
        ' set the color for all lines

        Dim aLine As XLine
        For Each aLine In _lines
            aLine.Color = newColor
        Next
    End Sub


#Region "Repositioning Methods"

    Public Overrides Sub AdjustLocationLeft(ByVal leftAdjustment As Integer)
        ' adjusts the exercise's left position by the proscribed amount
        MyBase.AdjustLocationLeft(leftAdjustment)

        ' move each component to the proper top and left positions
        Dim aLabel As XLabel
        For Each aLabel In _labels
            aLabel.Left += leftAdjustment
        Next
        Dim aLine As XLine
        For Each aLine In _lines
            ' Line endpoints move with the labels so the answer line stays under the answer.
            aLine.X1 += leftAdjustment
            aLine.X2 += leftAdjustment
        Next

    End Sub


    Public Overrides Sub AdjustLocationTop(ByVal topAdjustment As Integer)
        ' adjusts the exercise's top position by the proscribed amount
        MyBase.AdjustLocationTop(topAdjustment)

        ' move each component to the proper top and left positions
        Dim aLabel As XLabel
        For Each aLabel In _labels
            aLabel.Top += topAdjustment
        Next
        Dim aLine As XLine
        For Each aLine In _lines
            aLine.Y1 += topAdjustment
            aLine.Y2 += topAdjustment
        Next
    End Sub


#End Region

    ''' <summary>
    ''' Copies the values and formatting information into a new exercise.
    ''' </summary>
    Public Overrides Function Clone() As Object
        ' copy this one
        Dim copy As MultiplesExercise = CType(MemberwiseClone(), MultiplesExercise)
        ' but don't forget the objects...they need to be cloned
        copy._valueSet = CType(_valueSet.Clone, MultiplesValueSet)
        ' The collections are cloned so the copy does not share collection objects with this
        ' exercise.
        copy._labels = CType(_labels.Clone, XLabelCollection)
        copy._lines = CType(_lines.Clone, XLineCollection)
        ' Without this, MemberwiseClone would leave both exercises sharing one numbering
        ' label.
        copy.ExerciseNumber = CType(ExerciseNumber.Clone, XLabel)
        Return copy
    End Function


    ''' <summary>
    ''' Draws the exercise based on the current values and formatting.
    ''' </summary>
    ''' <param name="graphics">The device context.</param>
    ''' <param name="zoom">The zoom level to draw at.</param>
    Public Overrides Sub Draw(ByVal graphics As Graphics, ByVal offsetLeft As Integer, ByVal offsetTop As Integer, ByVal zoom As Single, ByVal myStringFormat As StringFormat, ByVal drawKey As Boolean)
        ' draw the exercise number
        ExerciseNumber.Draw(graphics, offsetLeft, offsetTop, zoom, myStringFormat, drawKey)

        ' draw all the non-key labels
        Dim aLabel As XLabel
        For Each aLabel In _labels
            ' The number label is always drawn, but the answer label only when drawing the
            ' key.
            If aLabel.Key = "answer" Then   'answer
                ' only draw the answer if we're drawing the key
                If drawKey Then aLabel.Draw(graphics, offsetLeft, offsetTop, zoom, myStringFormat, drawKey)
            Else    ' physical items
                aLabel.Draw(graphics, offsetLeft, offsetTop, zoom, myStringFormat, drawKey)
            End If
        Next

        ' draw all the non-key lines
        Dim aLine As XLine
        For Each aLine In _lines
            ' The answer line follows its own visibility flag, not drawKey.
            If aLine.Visible Then aLine.Draw(graphics, offsetLeft, offsetTop, zoom)
        Next
    End Sub


    ''' <summary>
    ''' Writes the current exercise parameters to a document template file.
    ''' </summary>
    ''' <returns>Always returns Nothing.</returns>
    Public Overrides Function WriteXml(ByVal writer As XmlTextWriter) As XmlTextWriter
        Return Nothing
    End Function



End Class
