' Lays out and draws one conversion exercise as a single row: the question, an equivalence sign,
' the answer and the target unit symbol, with a line under the answer. CreateStructure builds the
' keyed labels and the line. RefreshStructureFormat fills in their text, font and colour from the
' value set. CalculateDimensions then measures the row from the label sizes, and SetLocationLeft
' and SetLocationTop place each part, so these steps must run in that order. The value set is the
' shared state: Edit changes it and recomputes its solution, but the labels keep their old text
' until formatting is refreshed again.
Imports System.Drawing
Imports ZallaLor.MathResourceStudio5.MyMath
Imports ZallaLor.MathResourceStudio5.Components
Imports ZallaLor.MathResourceStudio5.Items

Namespace MetricConversion
Public Class MetricConversionExercise
    Inherits Exercise

#Region "PRIVATE FIELDS"
    Private _labels As New XLabelCollection
    Private _lines As New XLineCollection
    Private _valueSet As New MetricConversionValueSet
#End Region

#Region "PROPERTIES"
    Friend Property ValueSet() As MetricConversionValueSet
        Get
            Return _valueSet
        End Get
        Set(ByVal value As MetricConversionValueSet)
            _valueSet = value
        End Set
    End Property
#End Region

#Region "CONSTRUCTORS"
    Public Sub New(ByVal valueSet As MetricConversionValueSet)
        Me.ValueSet = valueSet
    End Sub
#End Region

#Region "METHODS"
    Public Overrides Sub CreateStructure()
        ' Clearing first means a repeated call rebuilds the structure instead of adding a second
        ' set of keyed labels.
        _labels.Clear()
        _lines.Clear()

        'NOTE: KEY AND NON-KEY LABELS MUST BE SPECIFIED FOR EXERCISE CLONING TO WORK PROPERLY.
        'CLONING WILL NOT CREATE Key=answer, NUMBER VARIABLE TEXT, etc. FOR NON-KEY
        'LABELS OR LINES.
        Dim l As New XLabel
        l.Alignment = StringAlignment.Far
        ' The order labels are added (question, equals, answer, symbol) is the left-to-right order
        ' that SetLocationLeft places them in and that the width sum walks through.
        _labels.Add(l, "question")

        l = New XLabel
        l.Alignment = StringAlignment.Far
        _labels.Add(l, "equals")

        l = New XLabel
        l.Alignment = StringAlignment.Far
        _labels.Add(l, "answer")

        l = New XLabel
        l.Alignment = StringAlignment.Far
        _labels.Add(l, "symbol")

        ' This line underlines the answer; its end points are set only in SetLocationLeft and
        ' SetLocationTop.
        Dim ln As New XLine
        _lines.Add(ln, "answerLine")
    End Sub

    Public Sub RefreshStructureFormat(ByVal font As Drawing.Font, _
                                      ByVal color As Drawing.Color, _
                                      ByVal keyColor As Drawing.Color)
        ' A missing font falls back to a 12-point sans serif font so every label can still be
        ' measured.
        If font Is Nothing Then font = FontUtilities.GetFullStyleSansSerifFont(12)

        Me.Color = color

        For Each l As XLabel In _labels
            Select Case l.Key
                Case "question"
                    l.Text = Me.ValueSet.FormattedQuestion
                    l.Font = font
                    l.CalculateDimensions()
                    l.Color = color
                Case "equals"
                    l.Text = My.Resources.SymbolEquivalent
                    l.Font = font
                    l.Color = color
                    l.CalculateDimensions()
                Case "symbol"
                    ' The symbol shows the unit being converted to: the US unit for MetricToUS,
                    ' and the metric unit for any other direction.
                    If Me.ValueSet.ConversionDirection = MetricConversionValueSet.ConversionDirectionEnum.MetricToUS Then
                        l.Text = Me.ValueSet.UnitUS
                    Else
                        l.Text = Me.ValueSet.UnitMetric
                    End If
                    l.Font = font
                    l.Color = color
                    l.CalculateDimensions()
                Case "answer"
                    l.Text = Me.ValueSet.FormattedSolution
                    l.Font = font
                    ' Only the answer uses keyColor, which is what lets ApplyKeyColorChange
                    ' recolour it on its own.
                    l.Color = keyColor
                    l.CalculateDimensions()
            End Select
        Next

        For Each ln As XLine In _lines
            ln.Color = color
        Next
    End Sub

    Public Overrides Sub CalculateDimensions()
        CalculateInnerWidthHorizontal()
        CalculateInnerHeightHorizontal()
    End Sub

    ''' <summary>
    ''' Each label adds its width plus a 2-pixel gap, and 2 more pixels close the row; for example,
    ''' widths 40, 10, 30 and 20 give 100 + 8 + 2 = 110, and OuterWidth adds the numbering area on
    ''' top.
    ''' </summary>
    Private Sub CalculateInnerWidthHorizontal()
        Dim w As Integer = 0

        For i As Integer = 0 To _labels.Count - 1
            w += _labels(i).Width
            w += 2
        Next
        w += 2

        InnerWidth = w
        OuterWidth = w + ExerciseNumberingAreaWidth
    End Sub

    Private Sub CalculateInnerHeightHorizontal()
        ' Only the question label sets the height, so a taller answer or symbol label does not
        ' enlarge the row.
        InnerHeight = _labels("question").Height
    End Sub

    Public Overrides Function AcquireAnswerLabelWidth() As Integer
        ' Returns the combined width of the answer and the unit symbol, the part that sits on the
        ' answer line.
        Return _labels("answer").Width + _labels("symbol").Width
    End Function

    Public Overrides Sub SetLocationLeft(ByVal left As Integer, _
                                         ByVal columnWidth As Integer)
        MyBase.SetLocationLeft(left, columnWidth)

        ' Labels flow left to right after the numbering area, each followed by a 2-pixel gap,
        ' matching the width calculation.
        Dim x As Integer = left + ExerciseNumberingAreaWidth
        For Each label As XLabel In _labels
            label.Left = x
            x += label.Width + 2
        Next

        ' Moves the symbol out of its flow position to the column's right edge; for example, left
        ' 100, columnWidth 300 and symbol width 20 place it at 380.
        _labels("symbol").Left = left + columnWidth - _labels("symbol").Width

        ' The underline runs from the answer's left edge to the column's right edge, so it passes
        ' under both the answer and the right-aligned symbol.
        _lines("answerLine").X1 = _labels("answer").Left
        _lines("answerLine").X2 = left + columnWidth
    End Sub

    Public Overrides Sub SetLocationTop(ByVal top As Integer)
        MyBase.SetLocationTop(top)

        For Each label As XLabel In _labels
            label.Top = Me.Top
        Next

        ' Both ends use the same Y, the bottom of the answer label, which keeps the line
        ' horizontal.
        _lines("answerLine").Y1 = _labels("answer").Top + _labels("answer").Height
        _lines("answerLine").Y2 = _labels("answer").Top + _labels("answer").Height
    End Sub

    Public Overrides Sub ApplyKeyColorChange(ByVal keyColor As Drawing.Color)
        _labels("answer").Color = keyColor
    End Sub

    Public Overrides Function Edit() As Boolean
        ' Returns True only when OK is pressed with non-empty text; any other path leaves the
        ' Using block and returns the default False.
        Using val As New USMeasureEditor

        'INITIALIZE EDITOR CONTROLS
        val.GroupBox1.Text = Me.ExerciseNumber.Text
        ' CStr and CDec both use the current culture, which matches the locale decimal separator
        ' the editor accepts.
        val.TextBox1.Text = CStr(Me.ValueSet.ValueConvert)

        'DETERMINE IF NEW VALUES WERE SELECTED IN EDITOR
        Dim r As DialogResult = val.ShowDialog()
        If r = Windows.Forms.DialogResult.OK Then
            If Not (val.TextBox1.Text = String.Empty) Then

                'ASSIGN NEW VALUES
                Me.ValueSet.ValueConvert = CDec(val.TextBox1.Text)
                Me.ValueSet.CalculateSolution()
                Return True
            End If
        End If
        End Using
    End Function

    Public Overrides Function AcquireFormattedSolution() As String
        Return Me.ValueSet.FormattedSolution
    End Function

    Public Overrides Sub SetAnswerLineVisibility(ByVal visible As Boolean)

        ' Draw skips invisible lines, so hiding them leaves the answer area blank with no
        ' underline.
        For Each Line As XLine In _lines
            Line.Visible = visible
        Next

    End Sub
    Public Overrides Sub ApplyFontColorChange(ByVal newColor As System.Drawing.Color)
        'SET COLOR OF ALL LABELS
        For Each label As XLabel In _labels
            label.Color = newColor
        Next

        'SET COLOR OF ALL LINES
        For Each line As XLine In _lines
            line.Color = newColor
        Next
    End Sub
    Public Overrides Sub AdjustLocationLeft(ByVal leftAdjustment As Integer)
        MyBase.AdjustLocationLeft(leftAdjustment)

        'ADJUST ALL LABELS
        For Each label As XLabel In _labels
            With label
                .Left += leftAdjustment
            End With
        Next

        'ADJUST ALL LINES
        For Each line As XLine In _lines
            With line
                .X1 += leftAdjustment
                .X2 += leftAdjustment
            End With
        Next
    End Sub
    Public Overrides Sub AdjustLocationTop(ByVal topAdjustment As Integer)
        MyBase.AdjustLocationTop(topAdjustment)

        'ADJUST ALL LABELS
        For Each label As XLabel In _labels
            With label
                .Top += topAdjustment
            End With
        Next

        'ADJUST ALL LINES
        For Each line As XLine In _lines
            With line
                .Y1 += topAdjustment
                .Y2 += topAdjustment
            End With
        Next
    End Sub
    Public Overrides Function Clone() As Object
        ' MemberwiseClone alone would leave the copy sharing the value set, collections and number
        ' label, so each of these is replaced with its own clone.
        Dim mri As MetricConversionExercise = CType(Me.MemberwiseClone(), MetricConversionExercise)

        mri.ValueSet = CType(Me.ValueSet.Clone, MetricConversionValueSet)
        mri._labels = CType(_labels.Clone, XLabelCollection)
        mri._lines = CType(_lines.Clone, XLineCollection)
        mri.ExerciseNumber = CType(Me.ExerciseNumber.Clone, XLabel)

        Return mri
    End Function
    Public Overrides Sub Draw(ByVal graphics As System.Drawing.Graphics, ByVal offsetLeft As Integer, ByVal offsetTop As Integer, ByVal zoom As Single, ByVal myStringFormat As System.Drawing.StringFormat, ByVal drawKey As Boolean)

        'DRAW EXERCISE NUMBER
        Me.ExerciseNumber.Draw(graphics, offsetLeft, offsetTop, zoom, myStringFormat, drawKey)

        'DRAW ALL LABELS
        For Each label As XLabel In _labels
            ' The answer is drawn only when drawKey is set, so a sheet without the key still shows
            ' the question, the sign, the symbol and the empty answer line.
            If label.Key = "answer" Then
                If drawKey = True Then
                    label.Draw(graphics, offsetLeft, offsetTop, zoom, myStringFormat, drawKey)
                End If
            Else
                label.Draw(graphics, offsetLeft, offsetTop, zoom, myStringFormat, drawKey)
            End If
        Next

        'DRAW ALL LINES
        For Each line As XLine In _lines
            If line.Visible = True Then
                line.Draw(graphics, offsetLeft, offsetTop, zoom)
            End If
        Next
    End Sub
    Public Overrides Function WriteXml(ByVal writer As System.Xml.XmlTextWriter) As System.Xml.XmlTextWriter
        'THIS METHOD IS DEPRECATED AND SHOULD NOT BE CALLED.
        Return Nothing
    End Function
#End Region

End Class
End Namespace
