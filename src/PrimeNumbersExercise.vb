' Lays out and draws one prime-factor exercise as a single row: the number, an equals symbol and
' the answer, with a line under the answer. CreateStructure builds the keyed labels and the line,
' and RefreshStructureFormat fills in their text, font and colour and measures each label.
' CalculateDimensions then sums those measurements, SetLocationLeft and SetLocationTop place the
' pieces, and the Adjust methods shift them afterwards. The value set holds the number and its
' formatted solution, and Edit rewrites both from the editor dialog. Draw leaves out the answer
' label unless the key is being drawn.
Imports ZallaLor.MathResourceStudio5.MyMath
Imports ZallaLor.MathResourceStudio5.Components
Imports System.Globalization
Imports System.Xml

Public Class PrimeNumbersExercise
    Inherits Items.Exercise

#Region "  Instance Variables  "

    ''' <summary>
    ''' Labels are looked up by the keys "number", "equals" and "answer", and SetLocationLeft places
    ''' them left to right in the collection's enumeration order.
    ''' </summary>
    Private _labels As New XLabelCollection
    Private _lines As New XLineCollection
    ''' <summary>
    ''' The constructor replaces this default with the caller's own object, not a copy, so edits
    ''' made here also change the caller's value set.
    ''' </summary>
    Private _valueSet As New PrimeNumbersValueSet

#End Region

#Region "  (Sub) New  "

    Public Sub New(ByVal valueSet As PrimeNumbersValueSet)
        _valueSet = valueSet
    End Sub

#End Region

#Region "  Private and Public Methods  "

    ''' <summary>
    ''' Clearing first lets this run again without adding duplicate keys.
    ''' </summary>
    Public Overrides Sub CreateStructure()
        _labels.Clear()
        _lines.Clear()

        Dim label As New XLabel
        label.Alignment = StringAlignment.Far
        _labels.Add(label, "number")

        label = New XLabel
        label.Alignment = StringAlignment.Far
        _labels.Add(label, "equals")

        label = New XLabel
        label.Alignment = StringAlignment.Far
        _labels.Add(label, "answer")

        Dim line As New XLine
        _lines.Add(line, "answerLine")
    End Sub

    ''' <summary>
    ''' Must run before CalculateDimensions, because the widths and heights summed there come from
    ''' each label's CalculateDimensions call here. Only the answer takes keyColor.
    ''' </summary>
    Public Sub RefreshStructureFormat(ByVal font As Font, _
    ByVal color As Color, ByVal keyColor As Color)

        For Each xLabel As XLabel In _labels

            Select Case xLabel.Key
                Case "number"
                    ' "n0" adds group separators and drops decimals for the current culture, so
                    ' 1234 shows as "1,234" under en-US.
                    xLabel.Text = _
                        _valueSet.NumericValue.ToString("n0", CultureInfo.CurrentCulture)
                    xLabel.Font = font
                    xLabel.Color = color
                Case "equals"
                    xLabel.Text = My.Resources.SymbolEquivalent
                    xLabel.Font = font
                    xLabel.Color = color
                Case "answer"
                    xLabel.Text = _valueSet.Solution
                    xLabel.Font = font
                    xLabel.Color = keyColor
            End Select

            xLabel.CalculateDimensions()
        Next

        For Each line As XLine In _lines
            line.Color = color
        Next
    End Sub

    Public Overrides Sub CalculateDimensions()
        CalculateInnerWidthHorizontal()
        CalculateInnerHeightHorizontal()
    End Sub

    Private Sub CalculateInnerWidthHorizontal()

        Dim columnWidth As Integer = 0

        ' Each label adds its width plus a 2-unit gap. Widths 30, 10 and 50 give 30+2+10+2+50+2 =
        ' 96, and the outer width then adds the numbering area.
        For index As Integer = 0 To _labels.Count - 1
            columnWidth += _labels(index).Width
            columnWidth += 2
        Next

        MyBase.InnerWidth = columnWidth

        MyBase.OuterWidth = columnWidth + Me.ExerciseNumberingAreaWidth
    End Sub

    Private Sub CalculateInnerHeightHorizontal()

        ' Only the answer label sets the row height, since every label gets the same top.
        MyBase.InnerHeight = _labels.Item("answer").Height
    End Sub

    Public Overrides Function AcquireAnswerLabelWidth() As Integer
        Return _labels.Item("answer").Width
    End Function

    Public Overrides Sub SetLocationLeft(ByVal left As Integer, ByVal columnWidth As Integer)
        MyBase.SetLocationLeft(left, columnWidth)

        ' Starts after the numbering area and uses the same 2-unit gap as
        ' CalculateInnerWidthHorizontal, so the placed row matches the measured width.
        Dim xLeft As Integer = left + MyBase.ExerciseNumberingAreaWidth

        For Each xLabel As XLabel In _labels
            xLabel.Left = xLeft
            xLeft += xLabel.Width + 2
        Next

        ' The line runs from the answer's left edge to the column's right edge (left +
        ' columnWidth), so in a wide column it extends past the answer text.
        _lines.Item("answerLine").X1 = _labels.Item("answer").Left
        _lines.Item("answerLine").X2 = left + columnWidth
    End Sub

    Public Overrides Sub SetLocationTop(ByVal top As Integer)
        MyBase.SetLocationTop(top)

        For Each xLabel As XLabel In _labels
            xLabel.Top = Me.Top
        Next

        ' Y1 and Y2 are equal, so the line is horizontal along the answer label's bottom edge.
        _lines.Item("answerLine").Y1 = _labels.Item("answer").Top + _labels.Item("answer").Height
        _lines.Item("answerLine").Y2 = _labels.Item("answer").Top + _labels.Item("answer").Height
    End Sub

    Public Overrides Sub ApplyKeyColorChange(ByVal keyColor As Color)
        _labels.Item("answer").Color = keyColor
    End Sub

    Public Overrides Function Edit() As Boolean
        Using myPrimeNumberEditor As New PrimeNumbersEditor

        'Set the interface with the existing values
        myPrimeNumberEditor.GroupBox1.Text = MyBase.ExerciseNumber.Text
        myPrimeNumberEditor.TextBox1.Text = _valueSet.NumericValue

        Dim diagResult As DialogResult = myPrimeNumberEditor.ShowDialog
        ' Only OK with non-empty text stores the value and recomputes the solution. Cancel or
        ' empty text returns False and leaves the value set as it was. The labels keep their old
        ' text until RefreshStructureFormat runs again.
        If diagResult = DialogResult.OK AndAlso myPrimeNumberEditor.TextBox1.Text <> String.Empty Then
            _valueSet.NumericValue = myPrimeNumberEditor.TextBox1.Text
            _valueSet.CalculateSolution()
            Return True
        Else
            Return False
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
        For Each xLabel As XLabel In _labels
            xLabel.Color = newColor
        Next

        For Each xLine As XLine In _lines
            xLine.Color = newColor
        Next
    End Sub

    ''' <summary>
    ''' Labels and both ends of every line move by the same amount, so the layout keeps its shape.
    ''' </summary>
    Public Overrides Sub AdjustLocationLeft(ByVal leftAdjustment As Integer)
        MyBase.AdjustLocationLeft(leftAdjustment)

        For Each xLabel As XLabel In _labels
            xLabel.Left += leftAdjustment
        Next

        For Each xLine As XLine In _lines
            xLine.X1 += leftAdjustment
            xLine.X2 += leftAdjustment
        Next
    End Sub

    Public Overrides Sub AdjustLocationTop(ByVal topAdjustment As Integer)
        MyBase.AdjustLocationTop(topAdjustment)

        For Each xLabel As XLabel In _labels
            xLabel.Top += topAdjustment
        Next

        For Each xLine As XLine In _lines
            xLine.Y1 += topAdjustment
            xLine.Y2 += topAdjustment
        Next
    End Sub

    ''' <summary>
    ''' MemberwiseClone copies references, so the value set, both collections and the exercise
    ''' number are replaced with their own Clone results instead of being reused from the original.
    ''' </summary>
    Public Overrides Function Clone() As Object
        Dim newExercise As PrimeNumbersExercise = MemberwiseClone()

        newExercise._valueSet = _valueSet.Clone
        newExercise._labels = _labels.Clone
        newExercise._lines = _lines.Clone
        newExercise.ExerciseNumber = MyBase.ExerciseNumber.Clone

        Return newExercise
    End Function

    Public Overloads Overrides Sub Draw(ByVal graphics As Graphics, ByVal offsetLeft As Integer, ByVal offsetTop As Integer, ByVal zoom As Single, ByVal myStringFormat As StringFormat, ByVal drawKey As Boolean)
        ExerciseNumber.Draw(graphics, offsetLeft, offsetTop, zoom, myStringFormat, drawKey)

        For Each xLabel As XLabel In _labels
            ' The answer label is drawn only when drawKey is True. Lines are drawn only while
            ' Visible, which SetAnswerLineVisibility controls.
            If drawKey = True OrElse xLabel.Key <> "answer" Then
                xLabel.Draw(graphics, offsetLeft, offsetTop, zoom, myStringFormat, drawKey)
            End If
        Next

        For Each xLine As XLine In _lines
            If xLine.Visible = True Then
                xLine.Draw(graphics, offsetLeft, offsetTop, zoom)
            End If
        Next
    End Sub

    Public Overrides Function WriteXml(ByVal writer As System.Xml.XmlTextWriter) As System.Xml.XmlTextWriter
        Return Nothing
    End Function

#End Region

End Class
