' Lays out and draws one number-pattern exercise: a pattern label, a solution label that is drawn
' only with the key, and a line under the solution. CreateStructure must run first to build the
' keyed parts. RefreshStructureFormat then fills in text, font and colour from ValueSet and
' measures each label. After that, CalculateDimensions or ReCalculateDimensions sizes the
' exercise, and SetLocationLeft followed by SetLocationTop places the parts. SetLocationTop
' depends on SetLocationLeft having run, because it detects the stacked layout from the label
' positions. Edit opens the editor dialog and writes the trimmed text back into ValueSet.
Imports System.Windows.Forms
Imports System.Drawing

Public Class NumberPatternsExercise
    Inherits Items.Exercise
    ''' <summary>
    ''' Labels are read back below by the keys given in CreateStructure, so every keyed lookup
    ''' assumes CreateStructure has already run.
    ''' </summary>
    Private _labels As Components.XLabelCollection = New Components.XLabelCollection()
    Private _lines As Components.XLineCollection = New Components.XLineCollection()
    ''' <summary>
    ''' The constructor replaces this default, and Edit changes the set's text in place rather than
    ''' replacing it.
    ''' </summary>
    Private _valueSet As NumberPatternsValueSet = New NumberPatternsValueSet()

    Friend Property ValueSet() As NumberPatternsValueSet
        Get
            Return _valueSet
        End Get
        Set(ByVal value As NumberPatternsValueSet)
            _valueSet = value
        End Set
    End Property

    Public Sub New(ByVal valueSet As NumberPatternsValueSet)
        Me.ValueSet = valueSet
    End Sub

    Public Overrides Sub CreateStructure()
        ' Clearing first means a repeated call rebuilds the parts instead of adding a second
        ' pattern, solution and line.
        _labels.Clear()
        _lines.Clear()

        Dim label = New Components.XLabel()
        label.Alignment = StringAlignment.Near
        _labels.Add(label, "pattern")

        label = New Components.XLabel()
        label.Alignment = StringAlignment.Near
        _labels.Add(label, "solution")

        Dim line = New Components.XLine()
        _lines.Add(line, "solutionLine")
    End Sub

    ''' <summary>
    ''' Each label is measured here after its text and font are set, so this must run before the
    ''' dimension and location methods read label widths and heights. The solution is coloured with
    ''' keyColor, while the line uses the normal colour.
    ''' </summary>
    Public Sub RefreshStructureFormat(ByVal font As Font, ByVal color As Color, ByVal keyColor As Color)
        For Each label As Components.XLabel In _labels
            Select Case label.Key
                Case "pattern"
                    label.Text = ValueSet.Pattern
                    label.Font = font
                    label.CalculateDimensions()
                    label.Color = color
                Case "solution"
                    label.Text = ValueSet.Solution
                    label.Font = font
                    label.Color = keyColor
                    label.CalculateDimensions()
                Case Else
            End Select
        Next
        For Each line As Components.XLine In _lines
            line.Color = color
        Next
    End Sub

    ''' <summary>
    ''' The width assumes side-by-side labels, and the height counts only the pattern.
    ''' </summary>
    Public Overrides Sub CalculateDimensions()
        CalculateInnerWidthHorizontal()
        CalculateInnerHeightHorizontal()
    End Sub

    ''' <summary>
    ''' newWidth is the columnWidth SetLocationLeft will get. When the pattern and solution don't fit
    ''' in it side by side, the solution is stacked below the pattern, so its height is added.
    ''' </summary>
    Public Overrides Sub ReCalculateDimensions(ByVal newWidth As Integer)
        ' Uses the same test as SetLocationLeft so that the height agrees with the layout. For
        ' example, a pattern 80 wide and a solution 50 wide give 130, which is more than a
        ' newWidth of 120, so the height becomes the pattern height plus the solution height.
        CalculateInnerHeightHorizontal()
        If _labels("pattern").Width + _labels("solution").Width > newWidth Then
            Me.InnerHeight += _labels("solution").Height
        End If
    End Sub

    Private Sub CalculateInnerWidthHorizontal()
        ' Each label adds its width plus a 2-pixel gap, so widths of 80 and 50 give an InnerWidth
        ' of 134. The outer width then adds the numbering area.
        Dim runningWidth As Integer = 0
        For Each label As Components.XLabel In _labels
            runningWidth += label.Width
            runningWidth += 2
        Next
        Me.InnerWidth = runningWidth
        Me.OuterWidth = runningWidth + ExerciseNumberingAreaWidth
    End Sub

    Private Sub CalculateInnerHeightHorizontal()
        ' Only the pattern height counts here. ReCalculateDimensions adds the stacked solution.
        Me.InnerHeight = _labels("pattern").Height
    End Sub

    ''' <summary>
    ''' The answer width is the measured width of the solution label.
    ''' </summary>
    Public Overrides Function AcquireAnswerLabelWidth() As Integer
        Return _labels("solution").Width
    End Function

    Public Function AcquireNumberLabelWidth() As Integer
        Return _labels("pattern").Width
    End Function

    Public Overrides Sub SetLocationLeft(ByVal left As Integer, ByVal columnWidth As Integer)
        'call base class for minimal handling
        MyBase.SetLocationLeft(left, columnWidth)

        ' Both labels start to the right of the exercise numbering area.
        Dim offsetLeft As Integer = left + ExerciseNumberingAreaWidth
        Dim labelGroupOuterWidth = (_labels("pattern").Width + _labels("solution").Width)
        ' The gap is not counted in this test, so it matches ReCalculateDimensions.
        If labelGroupOuterWidth > columnWidth Then
            'pattern and solution don't fit side by side
            _labels("pattern").Left = offsetLeft
            _labels("solution").Left = offsetLeft
        Else
            _labels("pattern").Left = offsetLeft
            ' This 2-pixel gap is the same one that CalculateInnerWidthHorizontal adds per label.
            _labels("solution").Left = _labels("pattern").Left + _labels("pattern").Width + 2
        End If

        'set underscore line left and right positions
        _lines("solutionLine").X1 = _labels("solution").Left
        ' The line runs from the solution's left edge to the right edge of the column, so it can
        ' be longer than the solution text.
        _lines("solutionLine").X2 = left + columnWidth
    End Sub

    Public Overrides Sub SetLocationTop(ByVal top As Integer)
        MyBase.SetLocationTop(top)

        ' Equal left positions mean SetLocationLeft chose the stacked layout, so SetLocationLeft
        ' must be called before this method.
        If _labels("pattern").Left = _labels("solution").Left Then
            _labels("pattern").Top = Me.Top
            ' A stacked solution starts at the bottom of the pattern.
            _labels("solution").Top = Me.Top + _labels("pattern").Height
        Else
            _labels("pattern").Top = Me.Top
            _labels("solution").Top = Me.Top
        End If

        ' Y1 and Y2 are both set to the solution's bottom, so the line is horizontal and sits
        ' directly under the solution.
        _lines("solutionLine").Y1 = _labels("solution").Top + _labels("solution").Height
        _lines("solutionLine").Y2 = _labels("solution").Top + _labels("solution").Height
    End Sub


    ''' <summary>
    ''' Only the solution label is recoloured, and the line keeps the font colour.
    ''' </summary>
    Public Overrides Sub ApplyKeyColorChange(ByVal keyColor As Color)
        _labels("solution").Color = keyColor
    End Sub

    ''' <summary>
    ''' Returns True only when the dialog closes with OK and the trimmed pattern is not blank. A
    ''' blank pattern discards the edited solution as well, while a blank solution is accepted. The
    ''' Using block disposes the editor on both return paths.
    ''' </summary>
    Public Overrides Function Edit() As Boolean
        Using editor = New NumberPatternsEditor()

        'fill editor with current model values
        editor.GroupBox1.Text = ExerciseNumber.Text
        editor.TextBox1.Text = ValueSet.Pattern
        editor.TextBox2.Text = ValueSet.Solution

        Dim result As DialogResult = editor.ShowDialog()
        If result = Windows.Forms.DialogResult.OK Then
            If editor.TextBox1.Text.Trim() <> String.Empty Then
                ValueSet.Pattern = editor.TextBox1.Text.Trim()
                ValueSet.Solution = editor.TextBox2.Text.Trim()
                Return True
            End If
        End If
        End Using
        ' Reached on Cancel, on any other non-OK result, or when the pattern is blank.
        Return False
    End Function

    Public Overrides Function AcquireFormattedSolution() As String
        Return ValueSet.Solution
    End Function

    ''' <summary>
    ''' Visibility applies only to the line, and Draw skips hidden lines.
    ''' </summary>
    Public Overrides Sub SetAnswerLineVisibility(ByVal visible As Boolean)
        For Each line As Components.XLine In _lines
            line.Visible = visible
        Next
    End Sub

    ''' <summary>
    ''' Unlike ApplyKeyColorChange, this also gives the solution label the font colour, until
    ''' ApplyKeyColorChange or RefreshStructureFormat sets the key colour again.
    ''' </summary>
    Public Overrides Sub ApplyFontColorChange(ByVal newColor As System.Drawing.Color)
        For Each label As Components.XLabel In _labels
            label.Color = newColor
        Next

        For Each line As Components.XLine In _lines
            line.Color = newColor
        Next
    End Sub

    Public Overrides Sub AdjustLocationLeft(ByVal leftAdjustment As Integer)
        'base hanles the outer
        MyBase.AdjustLocationLeft(leftAdjustment)

        ' Every label and line endpoint moves by the same amount, so the layout keeps its shape
        ' without being recomputed.
        For Each label As Components.XLabel In _labels
            label.Left += leftAdjustment
        Next
        For Each line As Components.XLine In _lines
            line.X1 += leftAdjustment
            line.X2 += leftAdjustment
        Next
    End Sub


    Public Overrides Sub AdjustLocationTop(ByVal topAdjustment As Integer)
        'base hanles the outer
        MyBase.AdjustLocationTop(topAdjustment)
        For Each label As Components.XLabel In _labels
            label.Top += topAdjustment
        Next
        For Each line As Components.XLine In _lines
            line.Y1 += topAdjustment
            line.Y2 += topAdjustment
        Next
    End Sub


    Public Overrides Function Clone() As Object
        ' MemberwiseClone leaves reference fields shared with the original, so each one below is
        ' replaced by the result of its own Clone.
        Dim copy As NumberPatternsExercise = MyClass.MemberwiseClone()
        copy.ValueSet = ValueSet.Clone()
        copy._labels = Me._labels.Clone()
        copy._lines = Me._lines.Clone()
        copy.ExerciseNumber = ExerciseNumber.Clone()
        Return copy
    End Function

    Public Overrides Sub Draw(ByVal graphics As System.Drawing.Graphics, ByVal offsetLeft As Integer, ByVal offsetTop As Integer, ByVal zoom As Single, ByVal myStringFormat As System.Drawing.StringFormat, ByVal drawKey As Boolean)
        'labels and lines
        ExerciseNumber.Draw(graphics, offsetLeft, offsetTop, zoom, myStringFormat, drawKey)
        ' The pattern label is always drawn, and the solution label only when drawKey is True.
        ' Lines are drawn whenever they are visible, regardless of drawKey.
        For Each label As Components.XLabel In _labels
            If label.Key = "solution" Then
                If drawKey Then
                    label.Draw(graphics, offsetLeft, offsetTop, zoom, myStringFormat, drawKey)
                End If
            Else
                label.Draw(graphics, offsetLeft, offsetTop, zoom, myStringFormat, drawKey)
            End If
        Next
        For Each line As Components.XLine In _lines
            If line.Visible Then
                line.Draw(graphics, offsetLeft, offsetTop, zoom)
            End If
        Next
    End Sub


    Public Overrides Function WriteXml(ByVal writer As System.Xml.XmlTextWriter) As System.Xml.XmlTextWriter
        Return Nothing
    End Function
End Class
