Imports ZallaLor.MathResourceStudio5.Components
Imports System.Drawing.Drawing2D
Imports System.Xml
Imports System.Xml.XPath
Imports ZallaLor.MathResourceStudio5.Items

Public Class PercentBasicExercise
    Inherits Exercise

    Private _labels As New XLabelCollection

    Private _valueSet As New PercentBasicValueSet
    Private m_lineColor As Color

    ''' <summary>
    ''' Keeps the caller's value set itself, not a copy, so Edit changes that same object.
    ''' </summary>
    Sub New(ByVal valueSet As PercentBasicValueSet)
        MyBase.New()
        Me._valueSet = valueSet
    End Sub


    'Build the edit components for the exercise.
    Public Overrides Sub CreateStructure()

        'Clear the labels.
        Me._labels.Clear()

        Dim label As XLabel

        'Percent label
        label = New XLabel
        label.Alignment = StringAlignment.Far
        Me._labels.Add(label, "percent")

        'First operand
        label = New XLabel
        label.Alignment = StringAlignment.Far
        Me._labels.Add(label, "operand")

        'First number
        label = New XLabel
        label.Alignment = StringAlignment.Far
        Me._labels.Add(label, "number")

        'Equals label
        label = New XLabel
        label.Alignment = StringAlignment.Far
        Me._labels.Add(label, "equals")

        'Solution label
        label = New XLabel
        label.Alignment = StringAlignment.Far
        Me._labels.Add(label, "solution")

    End Sub


    ''' <summary>
    ''' Apply changes to exercies to edit components.
    ''' </summary>
    ''' <remarks>This function sets display values.</remarks>
    Public Sub RefreshStructureFormat(ByVal font As Font, ByVal color As Color, ByVal keyColor As Color)

        ' Kept for drawing the hidden value in Draw.
        Me.m_lineColor = color

        For Each label As XLabel In Me._labels
            'Apply formats and display text.
            Select Case label.Key
                Case "percent"
                    label.Text = Me._valueSet.FormattedPercent
                Case "operand"
                    'Pull from settings.
                    If FormWorkspace.AppSettings().MultiplicationOfFormat.Trim() <> String.Empty Then
                        label.Text = FormWorkspace.AppSettings.MultiplicationOfFormat
                    Else
                        label.Text = My.Resources.SymbolOf
                    End If
                Case "number"
                    label.Text = Me._valueSet.FormattedNumericValue
                Case "equals"
                    label.Text = My.Resources.SymbolEquivalent
                Case "solution"
                    label.Text = Me._valueSet.FormattedSolution
            End Select

            'Set display settings.
            label.Font = font
            label.Color = color
            label.KeyColor = keyColor
            label.CalculateDimensions()
        Next

    End Sub


    'Determine which value should be hidden.
    Public Function AcquireHiddenValue() As Integer
        Return Me._valueSet.HiddenValue
    End Function


    'Calculate the dimensions of this exercise.
    Public Overrides Sub CalculateDimensions()

        Me.CalculateInnerWidthHorizontal()

        Me.CalculateInnerHeightHorizontal()
    End Sub


    'Calculate the width of this horizontal exercise.
    Private Sub CalculateInnerWidthHorizontal()

        Dim i As Integer = 0
        Dim labelsWidth As Integer = 0

        'Determine the width of all the labels.
        For i = 0 To Me._labels.Count - 1
            labelsWidth += Me._labels(i).Width
            labelsWidth += 2
        Next

        'Set the width of everything.
        Me.InnerWidth = labelsWidth
        Me.OuterWidth = labelsWidth + ExerciseNumberingAreaWidth
    End Sub


    'Calculate the height of this horizontal exercise.
    Private Sub CalculateInnerHeightHorizontal()
        ' The height comes from the solution label alone, since all labels share one font.
        Me.InnerHeight = Me._labels("solution").Height
    End Sub


    'Return the width of the solution label.
    Public Overrides Function AcquireAnswerLabelWidth() As Integer
        Return Me._labels("solution").Width
    End Function


    'Return the width of the percent field.
    Public Function PercentLabelWidth() As Integer
        Return Me._labels("percent").Width()
    End Function


    'Return the width of the number field.
    Public Function NumberLabelWidth() As Integer
        Return Me._labels("number").Width
    End Function


    'Set the width of the solution label (if widest).
    Public Sub SetAnswerLabelWidth(ByVal width As Integer)
        Me._labels("solution").Width = width
    End Sub


    'Set the width of the percent label.
    Public Sub SetPercentLabelWidth(ByVal width As Integer)
        Me._labels("percent").Width = width
    End Sub


    'Set the width of the number label.
    Public Sub SetNumberLabelWidth(ByVal width As Integer)
        Me._labels("number").Width = width
    End Sub


    'Set the location of the left-hand side of this exercise.
    Public Overrides Sub SetLocationLeft(ByVal left As Integer, ByVal columnWidth As Integer)

        'Set the exercise properties.
        MyBase.SetLocationLeft(left, columnWidth)

        'Set the exercise column properties.
        Dim x As Integer
        ' Labels start after the numbering area, with the same 2-pixel gap used in
        ' CalculateInnerWidthHorizontal.
        x = left + ExerciseNumberingAreaWidth

        Dim numericLabel As XLabel

        For Each numericLabel In Me._labels
            numericLabel.Left = x
            x += numericLabel.Width + 2
        Next

    End Sub


    'Set the location of the top of this exercise.
    Public Overrides Sub SetLocationTop(ByVal top As Integer)

        'Set the exercise properties.
        MyBase.SetLocationTop(top)

        For Each label As XLabel In Me._labels
            ' Uses Me.Top only after the base call has set it.
            label.Top = Me.Top
        Next

    End Sub

    'Apply the key color change.
    Public Overrides Sub ApplyKeyColorChange(ByVal keyColor As System.Drawing.Color)

        For Each numericLabel As XLabel In Me._labels
            numericLabel.KeyColor = keyColor
        Next

    End Sub


    'Edit the exercise.
    Public Overrides Function Edit() As Boolean

        Dim success As Boolean
        Dim pbe As New PercentBasicEditor
        Dim result As DialogResult

        pbe.GroupBox1.Text = Me.ExerciseNumber.Text
        ' TextBox1 holds the percent and TextBox2 holds the number.
        pbe.TextBox1.Text = CStr(Me._valueSet.Percent)
        pbe.TextBox2.Text = CStr(Me._valueSet.NumericValue)

        result = pbe.ShowDialog()

        If result = System.Windows.Forms.DialogResult.OK Then
            If Not pbe.TextBox1.Text = String.Empty Then
                'Apply changes to value set.
                Me._valueSet.Percent = CInt(pbe.TextBox1.Text)
                Me._valueSet.NumericValue = CInt(pbe.TextBox2.Text)

                'Recalculate solution.
                Me._valueSet.CalculateSolution()
                success = True
            End If
        End If

        pbe.Dispose()

        Return success
    End Function


    'Creates the solution.
    Public Overrides Function AcquireFormattedSolution() As String

        'Determine which value was hidden and return the value on the worksheet.
        Select Case Me._valueSet.HiddenValue
            Case 0
                Return Me._valueSet.FormattedPercent()
            Case 1
                Return Me._valueSet.FormattedNumericValue
            Case 2
                Return Me._valueSet.FormattedSolution
        End Select

        Return String.Empty
    End Function


    'Apply the line color change.
    Public Overrides Sub ApplyFontColorChange(ByVal newColor As System.Drawing.Color)

        Me.m_lineColor = newColor

        For Each numericLabel As XLabel In Me._labels
            numericLabel.Color = newColor
        Next

    End Sub


    'Adjust the location of the left-hand side of this exercise.
    Public Overrides Sub AdjustLocationLeft(ByVal leftAdjustment As Integer)
        MyBase.AdjustLocationLeft(leftAdjustment)

        Dim numericLabel As XLabel

        For Each numericLabel In Me._labels
            numericLabel.Left += leftAdjustment
        Next
    End Sub


    'Adjust the location of the top of this exercise.
    Public Overrides Sub AdjustLocationTop(ByVal topAdjustment As Integer)
        MyBase.AdjustLocationTop(topAdjustment)

        Dim numericLabel As XLabel

        For Each numericLabel In Me._labels
            numericLabel.Top += topAdjustment
        Next
    End Sub


    'Clone this exercise.
    Public Overrides Function Clone() As Object

        Dim clonedExercise As PercentBasicExercise

        ' MemberwiseClone shares reference fields. The value set, labels and exercise number are
        ' replaced below so the copy can be edited and moved without touching this exercise.
        clonedExercise = CType(Me.MemberwiseClone(), PercentBasicExercise)

        'Clone the label collection.
        clonedExercise._valueSet = CType(Me._valueSet.Clone(), PercentBasicValueSet)
        clonedExercise._labels = CType(Me._labels.Clone(), XLabelCollection)

        'Clone the exercise number.
        clonedExercise.ExerciseNumber = CType(Me.ExerciseNumber.Clone, XLabel)

        Return clonedExercise
    End Function


    'Draw the exercise.
    Public Overrides Sub Draw(ByVal graphics As System.Drawing.Graphics, _
                              ByVal offsetLeft As Integer, _
                              ByVal offsetTop As Integer, _
                              ByVal zoom As Single, _
                              ByVal myStringFormat As StringFormat, _
                              ByVal drawKey As Boolean)

        '1. Draw the exercise number.
        Me.ExerciseNumber.Draw(graphics, offsetLeft, offsetTop, zoom, myStringFormat, drawKey)

        '2. Determine what value is hidden.
        Dim hidden As String = String.Empty
        ' If HiddenValue is not 0, 1 or 2, hidden stays empty, no key matches, and every label is
        ' drawn normally.
        Select Case Me._valueSet.HiddenValue
            Case 0
                hidden = "percent"
            Case 1
                hidden = "number"
            Case 2
                hidden = "solution"
        End Select

        '3. Draw values.
        For Each label As XLabel In Me._labels
            If label.Key = hidden Then
                'Draw the hidden value.
                label.DrawHiddenValue(graphics, offsetLeft, offsetTop, zoom, myStringFormat, Me._valueSet.HiddenValueStyle, drawKey, Me.m_lineColor)
            Else
                'Draw the regular value.
                label.Draw(graphics, offsetLeft, offsetTop, zoom, myStringFormat, drawKey)
            End If
        Next

    End Sub


    Public Overrides Function WriteXml(ByVal writer As XmlTextWriter) As XmlTextWriter

        Return Nothing
    End Function


End Class
