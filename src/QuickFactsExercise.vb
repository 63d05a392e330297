' Models one quick-facts arithmetic exercise (two values, an operator and a solution) and lays it
' out on a worksheet as keyed labels and lines, either stacked vertically or in a single row. The
' caller is expected to run CreateStructure, then RefreshStructureFormat to fill text and measure
' labels, then CalculateDimensions, and finally SetLocationLeft and SetLocationTop, because each
' step reads sizes or positions produced by the one before. Every layout method looks labels and
' lines up by string key, so the keys created in the structure methods must match those used
' later. The value set is the shared source of the numbers, and Edit rewrites it in place.
Imports ZallaLor.MathResourceStudio5.MyMath
Imports System.Drawing
Imports System.Xml
Imports ZallaLor.MathResourceStudio5.Components
Imports ZallaLor.MathResourceStudio5.Items
Imports ZallaLor.MathResourceStudio5.Enumerations
Public Class QuickFactsExercise
    Inherits Exercise

    ''' <summary>
    ''' Labels are stored under the keys "value1", "value2", "operand", "equals" and "answer"; which
    ''' keys exist depends on orientation and operation when CreateStructure ran.
    ''' </summary>
    Private _labels As New XLabelCollection
    Private _lines As New XLineCollection
    ''' <summary>
    ''' The constructor replaces this default instance with the caller's value set, so the exercise
    ''' and the caller hold the same object.
    ''' </summary>
    Private _valueSet As New QuickFactsValueSet

    'Constructors ***************************************************************************
    Public Sub New(ByVal valueSet As QuickFactsValueSet)
        _valueSet = valueSet
    End Sub

    'Methods ********************************************************************************

    'structure altering methods
    Public Overrides Sub CreateStructure(ByVal orientation As OrientationEnumeration)
        'orientation
        Me.Orientation = orientation

        'remove existing structure and prepare the necessary labels and lines
        _labels.Clear()
        ' Both collections are emptied first so that switching orientation or operation rebuilds
        ' from nothing rather than adding duplicate keys.
        _lines.Clear()

        'create a new structure
        If Me.Orientation = OrientationEnumeration.Vertical Then
            CreateNewStructureVertical()
        Else
            CreateNewStructureHorizontal()
        End If
    End Sub
    Private Sub CreateNewStructureVertical()
        'create labels
        Dim label As XLabel

        'first value
        label = New XLabel
        label.Alignment = StringAlignment.Far
        _labels.Add(label, "value1")

        'second value
        label = New XLabel
        label.Alignment = StringAlignment.Far
        _labels.Add(label, "value2")

        ' The vertical division layout has no operand label at all, so any later lookup of
        ' "operand" must be guarded by the same Division check.
        If _valueSet.Operation <> QuickFactsOperationEnumeration.Division Then
            'operand
            label = New XLabel
            label.Alignment = StringAlignment.Near
            _labels.Add(label, "operand")
        End If

        'answer
        label = New XLabel
        label.Alignment = StringAlignment.Far
        _labels.Add(label, "answer")

        'create lines
        Dim line As XLine

        ' Division gets one "division"-styled divider and no answer line; every other operation
        ' gets a divider line above the answer plus an answer line below it.
        If _valueSet.Operation = QuickFactsOperationEnumeration.Division Then
            '"division" line
            line = New XLine
            line.Style = "division"
            _lines.Add(line, "dividerLine")

        Else
            'divider line
            line = New XLine
            _lines.Add(line, "dividerLine")

            'answer line
            line = New XLine
            _lines.Add(line, "answerLine")
        End If

    End Sub
    ''' <summary>
    ''' The horizontal row always has all five labels and one answer line, regardless of operation.
    ''' </summary>
    Private Sub CreateNewStructureHorizontal()
        'create labels
        Dim label As XLabel

        'first value
        label = New XLabel
        label.Alignment = StringAlignment.Near
        _labels.Add(label, "value1")

        'second value
        label = New XLabel
        label.Alignment = StringAlignment.Near
        _labels.Add(label, "value2")

        'operand
        label = New XLabel
        label.Alignment = StringAlignment.Near
        _labels.Add(label, "operand")

        'equals
        label = New XLabel
        label.Alignment = StringAlignment.Near
        _labels.Add(label, "equals")

        'answer
        label = New XLabel
        label.Alignment = StringAlignment.Near
        _labels.Add(label, "answer")

        'create lines
        Dim line As XLine

        'answer line
        line = New XLine
        _lines.Add(line, "answerLine")
    End Sub

    'structure refresh format method
    Public Sub RefreshStructureFormat(ByVal font As Font, ByVal color As Color, ByVal keyColor As Color)
        'labels
        Dim label As XLabel
        ' Text must be set before label.CalculateDimensions so the measured width and height match
        ' what will be drawn; the dimension methods below depend on these measurements.
        For Each label In Me._labels
            Select Case label.Key
                Case "value1"
                    label.Text = _valueSet.FirstValue

                Case "value2"
                    label.Text = _valueSet.SecondValue

                Case "operand"
                    ' In a vertical division layout no operand label was created, so this branch
                    ' only matters if the operand key exists anyway.
                    If _valueSet.Operation = QuickFactsOperationEnumeration.Division And Me.Orientation = OrientationEnumeration.Vertical Then
                        'nothing
                    Else
                        label.Text = Utilities.GetOperand(_valueSet.Operation)
                    End If
                Case "equals"
                    If Me.Orientation = OrientationEnumeration.Horizontal Then
                        label.Text = My.Resources.SymbolEquivalent
                    End If
                Case "answer"
                    label.Text = _valueSet.Solution
            End Select

            'font
            label.Font = font

            'color
            label.Color = color

            'calculate dimensions
            label.CalculateDimensions()
        Next
        'answer color
        _labels.Item("answer").Color = keyColor

        'lines
        Dim line As XLine
        For Each line In Me._lines
            line.Color = color
        Next

    End Sub

    'dimension calculating methods
    Public Overrides Sub CalculateDimensions()
        ' Chooses the width and height rules from the same orientation and operation tests used
        ' when the structure was built, so the labels they read are present.
        If Me.Orientation = OrientationEnumeration.Vertical Then
            If _valueSet.Operation = QuickFactsOperationEnumeration.Division Then
                CalculateInnerWidthVerticalDivision()
                CalculateInnerHeightVerticalDivision()
            Else
                CalculateInnerWidthVertical()
                CalculateInnerHeightVertical()
            End If
        Else
            CalculateInnerWidthHorizontal()
            CalculateInnerHeightHorizontal()
        End If
    End Sub
    ''' <summary>
    ''' Width is the wider of the two stacked values plus the operand column to their left, e.g.
    ''' widths 20 and 14 with operand 8 give 28.
    ''' </summary>
    Private Sub CalculateInnerWidthVertical()
        Dim width As Integer

        'use the wider of the two values
        If _labels.Item("value1").Width > _labels.Item("value2").Width Then
            width = _labels.Item("value1").Width
        Else
            width = _labels.Item("value2").Width
        End If

        'add operand
        width += _labels.Item("operand").Width

        Me.InnerWidth = width
        'outer width
        Me.OuterWidth = width + Me.ExerciseNumberingAreaWidth
    End Sub
    ''' <summary>
    ''' Example: value2 width 10, answer 14 and value1 20 give 14 + 20 + 4 = 38; the 4 pixels leave
    ''' room for the division bracket.
    ''' </summary>
    Private Sub CalculateInnerWidthVerticalDivision()
        'for a vertical quick fact division question, the total width must accommodate the wider
        'of either the answer or value 2, plus value 1
        Dim width As Integer = 0

        If _labels.Item("value2").Width >= _labels.Item("answer").Width Then
            width = _labels.Item("value2").Width
        Else
            width = _labels.Item("answer").Width
        End If

        'add value 1 and room for the divider line
        width += _labels.Item("value1").Width + 4

        Me.InnerWidth = width
        'outer width
        Me.OuterWidth = width + Me.ExerciseNumberingAreaWidth
    End Sub
    ''' <summary>
    ''' Stacks value1, value2 and answer, adds the 2-pixel gap above the answer and the answer
    ''' line's Width below it.
    ''' </summary>
    Private Sub CalculateInnerHeightVertical()
        Dim height As Integer

        'value 1
        height += _labels.Item("value1").Height

        'value 2
        height += _labels.Item("value2").Height

        'answer, plus 2 margin
        height += _labels.Item("answer").Height + 2

        'answer line
        height += _lines.Item("answerLine").Width

        Me.InnerHeight = height
    End Sub
    Private Sub CalculateInnerHeightVerticalDivision()
        ' Only the answer row and the value row are counted, plus a 2-pixel margin, since value1
        ' and value2 sit side by side on one row.
        Dim height As Integer = _labels.Item("answer").Height + _labels.Item("value2").Height + 2
        Me.InnerHeight = height
    End Sub
    ''' <summary>
    ''' Each label adds its width plus 2 pixels, matching the 2-pixel gaps SetLocationLeftHorizontal
    ''' leaves; widths 10, 8, 10, 8, 12 give 48 + 10 = 58.
    ''' </summary>
    Private Sub CalculateInnerWidthHorizontal()
        Dim width As Integer

        Dim label As XLabel
        For Each label In Me._labels
            width += label.Width

            '2 pixels between
            width += 2
        Next
        Me.InnerWidth = width
        'outer width
        Me.OuterWidth = width + Me.ExerciseNumberingAreaWidth
    End Sub
    Private Sub CalculateInnerHeightHorizontal()
        ' All labels in the row share one top, so value1's height stands for the whole row.
        Me.InnerHeight = _labels.Item("value1").Height
    End Sub

    'answer width
    Public Overrides Function AcquireAnswerLabelWidth() As Integer
        Return _labels.Item("answer").Width
    End Function

    'position methods
    Public Overrides Sub SetLocationLeft(ByVal left As Integer, ByVal columnWidth As Integer)
        ' VerticalDivisionFormat 0 selects the bracket layout with the answer above the dividend;
        ' any other value selects the layout with value1 and value2 side by side and the answer
        ' below value2.
        MyBase.SetLocationLeft(left, columnWidth)

        'labels
        If Me.Orientation = OrientationEnumeration.Vertical Then
            If _valueSet.Operation = QuickFactsOperationEnumeration.Division Then
                If FormWorkspace.AppSettings.VerticalDivisionFormat = 0 Then
                    SetLocationLeftVerticalDivision(left)
                Else
                    SetLocationLeftVerticalDivisionNonStandard(left)
                End If
            Else
                SetLocationLeftVertical(left)
            End If
        Else
            SetLocationLeftHorizontal(left, columnWidth)
        End If
    End Sub
    ''' <summary>
    ''' All value labels and the answer are right-aligned to valueRight, so their digits line up in
    ''' columns; the operand and both lines start at the left edge after the numbering area.
    ''' </summary>
    Private Sub SetLocationLeftVertical(ByVal left As Integer)
        Dim valueRight As Integer = left + Me.ExerciseNumberingAreaWidth + Me.InnerWidth
        Dim leftEdge As Integer = left + Me.ExerciseNumberingAreaWidth

        _labels.Item("value1").Left = valueRight - _labels.Item("value1").Width

        _labels.Item("value2").Left = valueRight - _labels.Item("value2").Width

        _labels.Item("answer").Left = valueRight - _labels.Item("answer").Width

        _labels.Item("operand").Left = leftEdge

        'lines
        _lines.Item("dividerLine").X1 = leftEdge
        _lines.Item("dividerLine").X2 = valueRight

        _lines.Item("answerLine").X1 = leftEdge
        _lines.Item("answerLine").X2 = valueRight
    End Sub
    ''' <summary>
    ''' Whichever of value1 and answer is wider is placed against the right edge and the other is
    ''' aligned with it, so the answer stays over value1 either way.
    ''' </summary>
    Private Sub SetLocationLeftVerticalDivision(ByVal left As Integer)
        Dim label As XLabel
        Dim valueRight As Integer = left + Me.ExerciseNumberingAreaWidth + Me.InnerWidth

        If _labels.Item("value1").Width >= _labels.Item("answer").Width Then
            'answer is right-justified with value1
            label = _labels.Item("value1")
            label.Left = valueRight - label.Width

            label = _labels.Item("answer")
            label.Left = _labels.Item("value1").Left + _labels.Item("value1").Width - _labels.Item("answer").Width

        Else
            'value1 is left-justified with the answer
            label = _labels.Item("answer")
            label.Left = valueRight - label.Width

            label = _labels.Item("value1")
            label.Left = _labels.Item("answer").Left
        End If

        'value2 is left of the answer and value1 by 4 pixels
        label = _labels.Item("value2")
        ' value2 sits 4 pixels left of value1, and the divider starts 2 pixels before value1 so
        ' the bracket falls in that gap.
        label.Left = _labels.Item("value1").Left - label.Width - 4

        _lines.Item("dividerLine").X1 = _labels.Item("value1").Left - 2
        _lines.Item("dividerLine").X2 = _labels.Item("value1").Left + _labels.Item("value1").Width
    End Sub
    ''' <summary>
    ''' Example: left 0, numbering width 20, value1 width 10 puts value1 at 20 and value2 and answer
    ''' at 32; the divider spans from 32 over the wider of answer and value2.
    ''' </summary>
    Private Sub SetLocationLeftVerticalDivisionNonStandard(ByVal left As Integer)
        'value1
        _labels.Item("value1").Left = left + Me.ExerciseNumberingAreaWidth

        'value2 is right of value1 by 2 pixels
        _labels.Item("value2").Left = _labels.Item("value1").Left + _labels.Item("value1").Width + 2

        'answer is left-justified with value2
        _labels.Item("answer").Left = _labels.Item("value2").Left

        'divider line
        Dim width As Integer
        If _labels.Item("answer").Width > _labels.Item("value2").Width Then
            width = _labels.Item("answer").Width
        Else
            width = _labels.Item("value2").Width
        End If

        _lines.Item("dividerLine").X1 = _labels.Item("value2").Left
        _lines.Item("dividerLine").X2 = _labels.Item("value2").Left + width
    End Sub
    ''' <summary>
    ''' Walks left to right, advancing by each label's width plus 2 pixels, the same spacing that
    ''' CalculateInnerWidthHorizontal counted.
    ''' </summary>
    Private Sub SetLocationLeftHorizontal(ByVal left As Integer, ByVal columnWidth As Integer)
        Dim valueLeft As Integer = left + Me.ExerciseNumberingAreaWidth

        _labels.Item("value1").Left = valueLeft
        valueLeft += _labels.Item("value1").Width + 2

        _labels.Item("operand").Left = valueLeft
        valueLeft += _labels.Item("operand").Width + 2

        _labels.Item("value2").Left = valueLeft
        valueLeft += _labels.Item("value2").Width + 2

        _labels.Item("equals").Left = valueLeft
        valueLeft += _labels.Item("equals").Width + 2

        _labels.Item("answer").Left = valueLeft

        'lines
        _lines.Item("answerLine").X1 = _labels.Item("answer").Left
        ' The answer line runs from the answer to the right edge of the column rather than to the
        ' end of the answer text.
        _lines.Item("answerLine").X2 = left + columnWidth
    End Sub
    Public Overrides Sub SetLocationTop(ByVal top As Integer)
        MyBase.SetLocationTop(top)

        'labels
        If Me.Orientation = OrientationEnumeration.Vertical Then
            If _valueSet.Operation = QuickFactsOperationEnumeration.Division Then
                If FormWorkspace.AppSettings.VerticalDivisionFormat = 0 Then
                    SetLocationTopVerticalDivision(top)
                Else
                    SetLocationTopVerticalDivisionNonStandard(top)
                End If
            Else
                SetLocationTopVertical(top)
            End If
        Else
            SetLocationTopHorizontal(top)
        End If
    End Sub
    Private Sub SetLocationTopVertical(ByVal top As Integer)
        Dim valueTop As Integer = top

        Dim oneCenter As Integer
        Dim label As XLabel
        ' Relies on the collection returning labels in creation order (value1, value2, operand,
        ' answer): oneCenter then holds value2's top, so the operand lines up with the second
        ' value.
        For Each label In Me._labels
            Select Case label.Key
                Case "value1", "value2"
                    label.Top = valueTop
                    oneCenter = valueTop
                    valueTop += label.Height
                Case "operand"
                    label.Top = oneCenter

                Case "answer"
                    ' With top 100 and every height 12 this gives value1 100, value2 112, operand
                    ' 112, answer 126; the divider sits at 125 and the answer line at 138.
                    label.Top = valueTop + 2
            End Select
        Next

        'lines
        _lines.Item("dividerLine").Y1 = _labels.Item("answer").Top - 1
        _lines.Item("dividerLine").Y2 = _labels.Item("answer").Top - 1

        _lines.Item("answerLine").Y1 = _labels.Item("answer").Top + _labels.Item("answer").Height
        _lines.Item("answerLine").Y2 = _labels.Item("answer").Top + _labels.Item("answer").Height
    End Sub
    Private Sub SetLocationTopVerticalDivision(ByVal top As Integer)
        Dim valueTop As Integer = top

        'answer is on top
        Dim label As XLabel = _labels.Item("answer")
        ' The answer row comes first and the value row is pushed down by the answer's height, so
        ' the bracket line at value1.Top - 1 separates them.
        label.Top = Me.Top
        valueTop += label.Height

        'value 2 and value1 share the same top
        label = _labels.Item("value2")
        label.Top = valueTop

        label = _labels.Item("value1")
        label.Top = valueTop

        'lines
        _lines.Item("dividerLine").Y1 = _labels.Item("value1").Top - 1
        _lines.Item("dividerLine").Y2 = _labels.Item("value1").Top - 1

        ' The bracket arms scale with the dividend's height; a height of 20 gives an arm height of
        ' 16 and an arm depth of 2.
        _lines.Item("dividerLine").ArmHeight = _labels.Item("value1").Height * 0.8
        _lines.Item("dividerLine").ArmDepth = _labels.Item("value1").Height * 0.1
    End Sub
    Private Sub SetLocationTopVerticalDivisionNonStandard(ByVal top As Integer)
        'value 1 and value 2 share the same top
        _labels.Item("value1").Top = top
        _labels.Item("value2").Top = top

        'answer is directly below value 2
        _labels.Item("answer").Top = top + _labels.Item("value2").Height

        'lines
        _lines.Item("dividerLine").Y1 = _labels.Item("answer").Top - 1
        _lines.Item("dividerLine").Y2 = _labels.Item("answer").Top - 1

        ' The divider sits just above the answer, under value2, with arm height scaled from
        ' value2's height.
        _lines.Item("dividerLine").ArmHeight = _labels.Item("value2").Height * 0.8
    End Sub
    Private Sub SetLocationTopHorizontal(ByVal top As Integer)
        Dim label As XLabel
        ' Every label gets the same top; the answer line is placed just below the answer label.
        For Each label In Me._labels
            label.Top = top
        Next
        'answer line
        _lines.Item("answerLine").Y1 = _labels.Item("answer").Top + _labels.Item("answer").Height
        _lines.Item("answerLine").Y2 = _labels.Item("answer").Top + _labels.Item("answer").Height
    End Sub

    'design change methods
    Public Overrides Sub ApplyKeyColorChange(ByVal keyColor As Color)
        Dim label As XLabel
        ' Only the answer label takes the key color, leaving the rest of the exercise in the font
        ' color.
        For Each label In _labels
            If label.Key = "answer" Then
                label.Color = keyColor
            End If
        Next
    End Sub
    Public Overrides Function Edit() As Boolean
        Using myEditor As New QuickFactsEditor

        myEditor.GroupBox1.Text = Me.ExerciseNumber.Text
        myEditor.TextBox1.Text = _valueSet.FirstValue.ToString
        myEditor.TextBox2.Text = _valueSet.SecondValue.ToString

        Dim result As Windows.Forms.DialogResult = myEditor.ShowDialog()

        ' Values are stored only when the dialog returns OK and the first box is not empty; the
        ' solution is then recomputed so it matches the new values.
        If result = Windows.Forms.DialogResult.OK AndAlso myEditor.TextBox1.Text <> String.Empty Then
            _valueSet.FirstValue = myEditor.TextBox1.Text.Trim
            _valueSet.SecondValue = myEditor.TextBox2.Text.Trim
            _valueSet.CalculateSolution()

            ' True tells the caller the values changed, so the text and layout need refreshing.
            Return True
        Else
            'answer was cancelled
            Return False
        End If
        End Using
    End Function

    'non-essential methods
    Public Overrides Function AcquireFormattedSolution() As String
        Return _valueSet.Solution
    End Function
    Public Overrides Sub SetAnswerLineVisibility(ByVal visible As Boolean)
        ' The vertical division structure has no "answerLine" entry, so the lookup below is
        ' skipped for it.
        If _valueSet.Operation = QuickFactsOperationEnumeration.Division And Me.Orientation = OrientationEnumeration.Vertical Then
            'quick fact division questions do not have answer lines
            Exit Sub
        End If
        _lines.Item("answerLine").Visible = visible
    End Sub
    Public Overrides Sub ApplyFontColorChange(ByVal newColor As System.Drawing.Color)
        'labels
        Dim label As XLabel
        For Each label In _labels
            ' The answer keeps its key color; all other labels and every line take the new font
            ' color.
            If label.Key <> "answer" Then label.Color = newColor
        Next
        'lines
        Dim line As XLine
        For Each line In _lines
            line.Color = newColor
        Next
    End Sub

    'adjust location methods
    Public Overrides Sub AdjustLocationLeft(ByVal leftAdjustment As Integer)
        ' Shifts every label and line by the same amount, keeping the existing layout without
        ' recomputing it.
        MyBase.AdjustLocationLeft(leftAdjustment)

        Dim label As XLabel
        For Each label In Me._labels
            label.Left += leftAdjustment
        Next
        Dim line As XLine
        For Each line In Me._lines
            line.X1 += leftAdjustment
            line.X2 += leftAdjustment
        Next
    End Sub
    Public Overrides Sub AdjustLocationTop(ByVal topAdjustment As Integer)
        MyBase.AdjustLocationTop(topAdjustment)

        Dim label As XLabel
        For Each label In Me._labels
            label.Top += topAdjustment
        Next
        Dim line As XLine
        For Each line In Me._lines
            line.Y1 += topAdjustment
            line.Y2 += topAdjustment
        Next
    End Sub

    'non-essential methods
    Public Overrides Function Clone() As Object
        ' MemberwiseClone would leave the copy sharing the value set, collections and number label
        ' with this instance, so each is replaced with its own clone.
        Dim newObject As QuickFactsExercise = MyBase.MemberwiseClone

        newObject._valueSet = CType(_valueSet.Clone, QuickFactsValueSet)

        newObject._labels = CType(_labels.Clone, XLabelCollection)
        newObject._lines = CType(_lines.Clone, XLineCollection)

        newObject.ExerciseNumber = CType(Me.ExerciseNumber.Clone, XLabel)

        Return newObject
    End Function
    Public Overrides Sub Draw(ByVal graphics As Graphics, ByVal offsetLeft As Integer, ByVal offsetTop As Integer, ByVal zoom As Single, ByVal myStringFormat As StringFormat, ByVal drawKey As Boolean)
        'exercise number
        ExerciseNumber.Draw(graphics, offsetLeft, offsetTop, zoom, myStringFormat, drawKey)

        'labels
        Dim label As XLabel
        ' The answer label is skipped unless drawKey is true, which lets the same exercise render
        ' both the worksheet and its answer key.
        For Each label In _labels
            If label.Key = "answer" Then
                'the answer is drawn only when drawKey is true
                If drawKey = True Then label.Draw(graphics, offsetLeft, offsetTop, zoom, myStringFormat, drawKey)
            Else
                label.Draw(graphics, offsetLeft, offsetTop, zoom, myStringFormat, drawKey)
            End If
        Next
        'lines
        Dim line As XLine
        For Each line In _lines
            'only draw the line if it is set to be visible
            If line.Visible = True Then line.Draw(graphics, offsetLeft, offsetTop, zoom)
        Next
    End Sub
    Public Overrides Function WriteXml(ByVal writer As XmlTextWriter) As XmlTextWriter
        Return Nothing
    End Function
End Class
