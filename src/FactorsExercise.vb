' Lays out and draws one factors exercise: a right-aligned label with the number, a left-aligned
' answer label with the solution text from the value set, and a line under the answer.
' CreateStructure builds the labels and line under the keys "number", "answer" and "answerLine",
' which later methods look up by key, so it must run first. RefreshStructureFormat then fills in
' text, font and color and measures each label, and CalculateDimensions and
' SetLocationLeft/SetLocationTop use those measurements. Edit changes the number through the value
' set and recomputes its solution.
Imports System.Xml
Imports System.Xml.Schema
Imports System.Drawing
Imports System.Globalization
Imports ZallaLor.MathResourceStudio5.Components

Public Class FactorsExercise
    Inherits ZallaLor.MathResourceStudio5.Items.Exercise


#Region " Constructors "
    ''' <summary>
    ''' Keeps the caller's value set object in place of the default one from the field initializer,
    ''' so both share the same instance.
    ''' </summary>
    Public Sub New(ByVal valueSet As FactorsValueSet)
        _valueSet = valueSet
    End Sub
#End Region

#Region " Properties "
    ''' <summary>
    ''' Holds the "number" and "answer" labels in the order CreateStructure adds them, which
    ''' SetLocationLeft relies on.
    ''' </summary>
    Private _labels As New XLabelCollection

    Private _lines As New XLineCollection

    Private _valueSet As New FactorsValueSet

#End Region

#Region " Methods "
    ''' <summary>
    ''' Assembles the elements of the exercise into their 'empty' format (i.e. TextBoxes with nothing inside).
    ''' </summary>
    Public Overrides Sub CreateStructure()
        ' KLUDGE!! needed to clear Labels and Lines when repeatedly clicking on item in toolbox!!!
        _labels.Clear()
        _lines.Clear()

        Dim tempLabel As New XLabel
        tempLabel.Alignment = StringAlignment.Far
        ' Far alignment right-aligns the number, so the answer placed after it reads as a
        ' continuation.
        _labels.Add(tempLabel, "number")

        tempLabel = New XLabel
        tempLabel.Alignment = StringAlignment.Near
        _labels.Add(tempLabel, "answer")
        Dim tempLine As New XLine
        ' The line's coordinates stay unset until SetLocationLeft and SetLocationTop position it.
        _lines.Add(tempLine, "answerLine")
    End Sub

    Public Sub RefreshStructureFormat(ByVal font As Font, ByVal color As Color, ByVal keyColor As Color)
        For Each tempLabel As XLabel In _labels
            With tempLabel
                Select Case .Key
                    Case "number"
                        ' "n0" adds group separators and no decimals, so 12345 shows as "12,345"
                        ' under an en-US culture.
                        .Text = _valueSet.NumericValue.ToString("n0", CultureInfo.CurrentCulture)
                        .Font = font
                        .Color = color
                    Case "answer"
                        .Text = _valueSet.Solution
                        .Font = font
                        ' The answer takes the key color, so key and font color changes can target
                        ' it separately.
                        .Color = keyColor
                End Select

                ' Measuring after text and font are set gives the widths and heights that
                ' CalculateDimensions and SetLocationLeft read.
                .CalculateDimensions()
            End With
        Next

        For Each tempLine As XLine In _lines
            tempLine.Color = color
        Next
    End Sub

    ''' <summary>
    ''' Calculates the original (i.e. default) size of the element-items in the exercise.
    ''' </summary>
    Public Overrides Sub CalculateDimensions()
        CalculateInnerWidthHorizontal()
        CalculateInnerHeightHorizontal()
    End Sub

    ''' <summary>
    ''' Calculates the original (i.e. default) width of the exercise.
    ''' </summary>
    ''' <remarks>Assumes left-to-right inline format.</remarks>
    Private Sub CalculateInnerWidthHorizontal()
        Dim labelsWidth As Integer = 0
        Dim coordsWidth As Integer = 0
        Dim spacing As Integer = 0

        ' Each label adds its width plus 2, and 8 more follows the loop; widths 30 and 50 give
        ' 30+2+50+2+8 = 92.
        For spacing = 0 To _labels.Count - 1
            coordsWidth += _labels.Item(spacing).Width
            coordsWidth += 2
        Next
        coordsWidth += 8

        InnerWidth = coordsWidth
        OuterWidth = coordsWidth + ExerciseNumberingAreaWidth
    End Sub

    ''' <summary>
    ''' Calculates the original (i.e. default) height of the exercise.
    ''' </summary>
    Private Sub CalculateInnerHeightHorizontal()
        ' Height comes from the answer label alone; after RefreshStructureFormat both labels use
        ' the same font.
        InnerHeight = _labels.Item("answer").Height
    End Sub

    Public Overrides Function AcquireAnswerLabelWidth() As Integer
        Return _labels.Item("answer").Width
    End Function

    ''' <summary>
    ''' Sets the exercise's X-coordinate that represents its left-most boundary.
    ''' </summary>
    Public Overrides Sub SetLocationLeft(ByVal left As Integer, ByVal columnWidth As Integer)
        ' redundant but what the heck
        MyBase.SetLocationLeft(left, columnWidth)

        ' With left 100 and a numbering area of 20, the number starts at 124; a 30-wide number
        ' puts the answer at 124+30+8 = 162.
        Dim coordTotal As Integer = left + ExerciseNumberingAreaWidth + 4
        For Each tempLabel As XLabel In _labels
            If tempLabel.Key = "number" Then
                tempLabel.Left = coordTotal
                coordTotal += tempLabel.Width + 8
            Else
                tempLabel.Left = coordTotal
                coordTotal += tempLabel.Width
            End If
        Next

        ' The line runs from the answer's left edge to the right edge of the column.
        _lines.Item("answerLine").X1 = _labels.Item("answer").Left
        _lines.Item("answerLine").X2 = left + columnWidth
    End Sub

    ''' <summary>
    ''' Sets the exercise's Y-coordinate that represents its top-most boundary.
    ''' </summary>
    Public Overrides Sub SetLocationTop(ByVal top As Integer)
        ' redundant but what the heck
        MyBase.SetLocationTop(top)

        For Each tempLabel As XLabel In _labels
            ' Every label shares the top set by the base call just above.
            tempLabel.Top = Me.Top
        Next

        ' Equal Y values keep the line horizontal, along the answer label's bottom edge.
        _lines.Item("answerLine").Y1 = _labels.Item("answer").Top + _labels.Item("answer").Height
        _lines.Item("answerLine").Y2 = _labels.Item("answer").Top + _labels.Item("answer").Height
    End Sub

    Public Overrides Sub ApplyKeyColorChange(ByVal keyColor As System.Drawing.Color)
        _labels.Item("answer").Color = keyColor
    End Sub

    Public Overrides Function Edit() As Boolean


        Using editor As New FactorsEditor
        editor.GroupBox1.Text = ExerciseNumber.Text
        editor.TextBox1.Text = CStr(_valueSet.NumericValue)
        Dim result As DialogResult = editor.ShowDialog

        ' Cancel or empty text leaves the value untouched and falls through to the default False;
        ' CInt throws on non-numeric text.
        If result = DialogResult.OK AndAlso editor.TextBox1.Text <> String.Empty Then

            _valueSet.NumericValue = CInt(editor.TextBox1.Text)
            ' Only the value set is updated here; label text changes after RefreshStructureFormat
            ' runs again.
            _valueSet.CalculateSolution()

            Return True
        End If
        End Using
    End Function

    Public Overrides Function AcquireFormattedSolution() As String
        Return _valueSet.Solution
    End Function

    Public Overrides Sub SetAnswerLineVisibility(ByVal visible As Boolean)
        _lines.Item("answerLine").Visible = visible
    End Sub

    Public Overrides Sub ApplyFontColorChange(ByVal newColor As Color)
        For Each tempLabel As XLabel In _labels
            ' The answer label is skipped so it keeps the key color.
            If tempLabel.Key <> "answer" Then
                tempLabel.Color = newColor
            End If
        Next

        For Each tempLine As XLine In _lines
            tempLine.Color = newColor
        Next
    End Sub

    Public Overrides Sub AdjustLocationLeft(ByVal leftAdjustment As Integer)
        MyBase.AdjustLocationLeft(leftAdjustment)
        For Each tempLabel As XLabel In _labels
            tempLabel.Left += leftAdjustment
        Next

        For Each tempLine As XLine In _lines
            ' Both ends move by the same amount, so the line keeps its length.
            tempLine.X1 += leftAdjustment
            tempLine.X2 += leftAdjustment
        Next
    End Sub

    Public Overrides Sub AdjustLocationTop(ByVal topAdjustment As Integer)
        MyBase.AdjustLocationTop(topAdjustment)
        For Each tempLabel As XLabel In _labels
            tempLabel.Top += topAdjustment
        Next

        For Each tempLine As XLine In _lines
            tempLine.Y1 += topAdjustment
            tempLine.Y2 += topAdjustment
        Next
    End Sub

    Public Overrides Function Clone() As Object
        ' MemberwiseClone shares the collections and value set; the lines below swap in separate
        ' copies so changing the clone leaves this exercise alone.
        Dim newExercise As FactorsExercise = CType(Me.MemberwiseClone, FactorsExercise)

        newExercise._valueSet = CType(Me._valueSet.Clone, FactorsValueSet)

        newExercise._labels = CType(Me._labels.Clone, XLabelCollection)
        newExercise._lines = CType(Me._lines.Clone, XLineCollection)
        newExercise.ExerciseNumber = CType(Me.ExerciseNumber.Clone, XLabel)

        Return newExercise
    End Function

    Public Overrides Sub Draw(ByVal graphics As Graphics, ByVal offsetLeft As Integer, ByVal offsetTop As Integer, ByVal zoom As Single, ByVal myStringFormat As System.Drawing.StringFormat, ByVal drawKey As Boolean)
        ' draw exercise number
        ExerciseNumber.Draw(graphics, offsetLeft, offsetTop, zoom, myStringFormat, drawKey)

        ' draw labels and line
        For Each tempLabel As XLabel In _labels

            ' The answer text appears only when drawing the key version.
            If tempLabel.Key = "answer" Then
                If drawKey Then
                    tempLabel.Draw(graphics, offsetLeft, offsetTop, zoom, myStringFormat, drawKey)
                End If
            Else
                tempLabel.Draw(graphics, offsetLeft, offsetTop, zoom, myStringFormat, drawKey)
            End If


        Next

        For Each tempLine As XLine In _lines
            ' only draw the (answer) line if instructed to do so
            If tempLine.Visible Then
                ' Visibility is set through SetAnswerLineVisibility.
                tempLine.Draw(graphics, offsetLeft, offsetTop, zoom)
            End If

        Next
    End Sub

    Public Overrides Function WriteXml(ByVal writer As System.Xml.XmlTextWriter) As XmlTextWriter
        Return Nothing
    End Function


#End Region


End Class
