''' <summary>
''' Shows one percent exercise as a single horizontal row of five labels: percent, operator symbol,
''' number, equals sign and solution. CreateStructure builds the keyed labels.
''' RefreshStructureFormat fills their text from the value set and measures them.
''' CalculateDimensions sums those widths, and the SetLocation and Adjust methods place each label
''' after the numbering area. The value set's HiddenValue picks which numeric label is drawn as the
''' answer gap, and Edit changes the value set through a modal dialog.
''' </summary>
Public Class PercentAdvancedExercise

    Inherits Items.Exercise

    ''' <summary>
    ''' The labels use the keys "percent", "operand", "number", "equals" and "solution", and the
    ''' order they are added in is the left-to-right order used by the width sum and by
    ''' SetLocationLeft.
    ''' </summary>
    Private _labels As New Components.XLabelCollection
    Private _valueSet As New PercentAdvancedValueSet
    ''' <summary>
    ''' This line color is passed to DrawHiddenValue for the hidden label, and
    ''' RefreshStructureFormat and ApplyFontColorChange keep it in step with the font color.
    ''' </summary>
    Private m_lineColor As Color

    Public Sub New(ByVal valueSet As PercentAdvancedValueSet)
        _valueSet = valueSet
    End Sub

    Public Function AcquireHiddenValue() As Integer
        Return _valueSet.HiddenValue
    End Function

    Public Overrides Sub CreateStructure()

        _labels.Clear()

        Dim l As Components.XLabel

        l = New Components.XLabel
        l.Alignment = StringAlignment.Far
        _labels.Add(l, "percent")

        l = New Components.XLabel
        l.Alignment = StringAlignment.Far
        _labels.Add(l, "operand")

        l = New Components.XLabel
        l.Alignment = StringAlignment.Far
        _labels.Add(l, "number")

        l = New Components.XLabel
        l.Alignment = StringAlignment.Far
        _labels.Add(l, "equals")

        l = New Components.XLabel
        l.Alignment = StringAlignment.Far
        _labels.Add(l, "solution")

    End Sub

    Public Sub RefreshStructureFormat(ByVal font As Font, ByVal color As Color, ByVal keyColor As Color)

        m_lineColor = color

        ' Each label's text must be set before its CalculateDimensions call, so that its measured
        ' size matches the new font and content.
        For Each l As Components.XLabel In _labels

            Select Case l.Key
                Case "percent"
                    l.Text = _valueSet.AcquireFormattedPercent()
                Case "operand"
                    ' A setting that holds only spaces counts as empty and falls back to the
                    ' resource symbol.
                    If Not FormWorkspace.AppSettings.MultiplicationOfFormat.Trim = String.Empty Then
                        l.Text = FormWorkspace.AppSettings.MultiplicationOfFormat
                    Else
                        l.Text = My.Resources.SymbolOf
                    End If
                Case "number"
                    l.Text = _valueSet.AcquireFormattedNumericValue()
                Case "equals"
                    l.Text = My.Resources.SymbolEquivalent
                Case "solution"
                    l.Text = _valueSet.AcquireFormattedSolution()
            End Select

            l.Font = font
            l.Color = color
            l.KeyColor = keyColor
            l.CalculateDimensions()

        Next

    End Sub

    Public Overrides Sub CalculateDimensions()
        CalculateInnerWidthHorizontal()
        CalculateInnerHeightHorizontal()
    End Sub

    Private Sub CalculateInnerWidthHorizontal()

        Dim idx As Integer = 0
        Dim accumulator As Integer = 0

        ' Each label adds its width plus a 2-pixel gap, the same step SetLocationLeft uses; widths
        ' of 30, 10, 40, 10 and 35 give 125 + 5 × 2 = 135.
        For idx = 0 To _labels.Count - 1
            accumulator += _labels.Item(idx).Width
            accumulator += 2
        Next

        InnerWidth = accumulator
        OuterWidth = accumulator + ExerciseNumberingAreaWidth

    End Sub

    Private Sub CalculateInnerHeightHorizontal()
        ' All labels sit on one row, so the solution label's height stands for the row height.
        InnerHeight = _labels("solution").Height
    End Sub

    Public Overrides Function AcquireAnswerLabelWidth() As Integer
        Return _labels("solution").Width
    End Function

    Public Function AcquirePercentLabelWidth() As Integer
        Return _labels("percent").Width
    End Function

    Public Function AcquireNumberLabelWidth() As Integer
        Return _labels("number").Width
    End Function

    Public Sub SetAnswerLabelWidth(ByVal width As Integer)
        _labels("solution").Width = width
    End Sub

    Public Sub SetPercentLabelWidth(ByVal width As Integer)
        _labels("percent").Width = width
    End Sub

    Public Sub SetNumberLabelWidth(ByVal width As Integer)
        _labels("number").Width = width
    End Sub

    Public Overrides Sub SetLocationLeft(ByVal left As Integer, ByVal columnWidth As Integer)
        MyBase.SetLocationLeft(left, columnWidth)
        ' Labels start after the numbering area, and each one moves the cursor on by its width
        ' plus the same 2-pixel gap counted in CalculateInnerWidthHorizontal.
        Dim idxleft As Integer = left + ExerciseNumberingAreaWidth
        For Each l As Components.XLabel In _labels
            l.Left = idxleft
            idxleft += l.Width + 2
        Next
    End Sub

    Public Overrides Sub SetLocationTop(ByVal top As Integer)
        MyBase.SetLocationTop(top)
        For Each label As Components.XLabel In _labels
            label.Top = Me.Top
        Next
    End Sub

    Public Overrides Sub ApplyKeyColorChange(ByVal keyColor As System.Drawing.Color)
        For Each label As Components.XLabel In _labels
            label.KeyColor = keyColor
        Next
    End Sub

    Public Overrides Function Edit() As Boolean

        Dim ok As Boolean

        Dim ae As New PercentAdvancedEditor
        ae.GroupBox1.Text = Me.ExerciseNumber.Text
        ' CStr formats with the current culture, which is the same culture Decimal.TryParse uses
        ' when the editor validates the boxes.
        ae.TextBox1.Text = CStr(_valueSet.Percent)
        ae.TextBox2.Text = CStr(_valueSet.Number)

        ' The editor's FormClosing handler cancels an OK close until both boxes parse as Decimal,
        ' so CDec below gets parseable text when the result is OK.
        Select Case ae.ShowDialog()
            Case DialogResult.OK
                If Not ae.TextBox1.Text = String.Empty Then
                    _valueSet.Percent = CDec(ae.TextBox1.Text)
                    _valueSet.Number = CDec(ae.TextBox2.Text)
                    ' Solution is stored rather than worked out on read, so it is recalculated
                    ' here after the inputs change, and only this path returns True.
                    _valueSet.CalculateSolution()
                    ok = True
                End If
            Case DialogResult.Cancel
        End Select

        ' A form shown with ShowDialog is not disposed when it closes, so it is disposed here
        ' after its text has been read.
        ae.Dispose()

        Return ok

    End Function

    Public Overrides Function AcquireFormattedSolution() As String

        ' This returns the text of the hidden value: 0 is the percent, 1 is the number and 2 is
        ' the solution, and any other index gives an empty string.
        Select Case _valueSet.HiddenValue
            Case 0 : Return _valueSet.AcquireFormattedPercent()
            Case 1 : Return _valueSet.AcquireFormattedNumericValue()
            Case 2 : Return _valueSet.AcquireFormattedSolution()
            Case Else : Return String.Empty
        End Select

    End Function

    Public Overrides Sub ApplyFontColorChange(ByVal newColor As Color)
        m_lineColor = newColor
        For Each l As Components.XLabel In _labels
            l.Color = newColor
        Next
    End Sub

    Public Overrides Sub AdjustLocationLeft(ByVal leftAdjustment As Integer)

        MyBase.AdjustLocationLeft(leftAdjustment)

        For Each label As Components.XLabel In _labels
            label.Left += leftAdjustment
        Next

    End Sub

    Public Overrides Sub AdjustLocationTop(ByVal topAdjustment As Integer)

        MyBase.AdjustLocationTop(topAdjustment)

        For Each label As Components.XLabel In _labels
            label.Top += topAdjustment
        Next

    End Sub

    Public Overrides Function Clone() As Object
        ' MemberwiseClone copies reference fields as shared references, so the value set, the
        ' label collection and the number label are each replaced with their own clones.
        Dim myClone As PercentAdvancedExercise = CType(MemberwiseClone(), PercentAdvancedExercise)
        myClone._valueSet = CType(_valueSet.Clone(), PercentAdvancedValueSet)
        myClone._labels = CType(_labels.Clone(), Components.XLabelCollection)
        myClone.ExerciseNumber = CType(ExerciseNumber.Clone(), Components.XLabel)
        Return myClone
    End Function

    Public Overrides Sub Draw(ByVal graphics As System.Drawing.Graphics, ByVal offsetLeft As Integer, ByVal offsetTop As Integer, ByVal zoom As Single, ByVal myStringFormat As System.Drawing.StringFormat, ByVal drawKey As Boolean)

        Me.ExerciseNumber.Draw(graphics, offsetLeft, offsetTop, zoom, myStringFormat, drawKey)

        ' Temporary Legacy Horizontal scheme:
        Dim hiddenLabel As String = String.Empty
        ' If HiddenValue is not 0, 1 or 2, the key stays empty, no label matches it, and every
        ' label is drawn normally.
        Select Case _valueSet.HiddenValue
            Case 0 : hiddenLabel = "percent"
            Case 1 : hiddenLabel = "number"
            Case 2 : hiddenLabel = "solution"
        End Select

        For Each l As Components.XLabel In _labels
            If l.Key = hiddenLabel Then
                l.DrawHiddenValue(graphics, offsetLeft, offsetTop, zoom, myStringFormat, _valueSet.HiddenValueStyle, drawKey, m_lineColor)
            Else
                l.Draw(graphics, offsetLeft, offsetTop, zoom, myStringFormat, drawKey)
            End If
        Next

    End Sub

    Public Overrides Function WriteXml(ByVal writer As System.Xml.XmlTextWriter) As System.Xml.XmlTextWriter

        Return Nothing

    End Function

End Class
