Imports System.Drawing
Imports System.Globalization
Imports ZallaLor.MathResourceStudio5.MyMath
Imports ZallaLor.MathResourceStudio5.Components
Imports ZallaLor.MathResourceStudio5.Items

''' <summary>
''' One measure conversion row: question, equals sign, answer and the symbol of the unit converted
''' to, with one answer line. The derived exercise gives the text from its value set.
''' </summary>
Public MustInherit Class MeasureConversionExercise
    Inherits Exercise

#Region "PRIVATE FIELDS"
    Private _labels As New XLabelCollection
    Private _lines As New XLineCollection
#End Region

#Region "VALUE SET"
    ''' <summary>
    ''' The question, for example "25 mm".
    ''' </summary>
    Protected MustOverride Function AcquireQuestion() As String

    ''' <summary>
    ''' The symbol of the unit converted to.
    ''' </summary>
    Protected MustOverride Function AcquireSymbol() As String

    ''' <summary>
    ''' The amount to convert.
    ''' </summary>
    Protected MustOverride Function AcquireAmount() As Decimal

    ''' <summary>
    ''' Sets the amount to convert and works the question and solution out again.
    ''' </summary>
    Protected MustOverride Sub ChangeAmount(ByVal amount As Decimal)
#End Region

#Region "METHODS"
    Public Overrides Sub CreateStructure()
        ' Clearing first lets repeated calls rebuild the row instead of adding duplicate keys.
        _labels.Clear()
        _lines.Clear()

        ' Add order is the left-to-right order used by SetLocationLeft and the width sum.
        Dim l As New XLabel
        l.Alignment = StringAlignment.Far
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

        Dim ln As New XLine
        _lines.Add(ln, "answerLine")
    End Sub

    Public Sub RefreshStructureFormat(ByVal font As Drawing.Font, _
                                      ByVal color As Drawing.Color, _
                                      ByVal keyColor As Drawing.Color)
        ' A null font falls back to a 12-point sans-serif font.
        If font Is Nothing Then font = FontUtilities.GetFullStyleSansSerifFont(12)

        Me.Color = color

        For Each l As XLabel In _labels
            Select Case l.Key
                Case "question"
                    l.Text = AcquireQuestion()
                    l.Color = color
                Case "equals"
                    l.Text = My.Resources.SymbolEquivalent
                    l.Color = color
                Case "symbol"
                    l.Text = AcquireSymbol()
                    l.Color = color
                Case "answer"
                    l.Text = AcquireFormattedSolution()
                    ' Only the answer takes the key colour.
                    l.Color = keyColor
            End Select
            l.Font = font
            l.CalculateDimensions()
        Next

        For Each ln As XLine In _lines
            ln.Color = color
        Next
    End Sub

    Public Overrides Sub CalculateDimensions()
        ' Each label adds its width plus a 2 px gap, then 2 px more.
        Dim w As Integer = 0
        For i As Integer = 0 To _labels.Count - 1
            w += _labels(i).Width
            w += 2
        Next
        w += 2

        InnerWidth = w
        OuterWidth = w + ExerciseNumberingAreaWidth
        ' All labels share one top, so the question label's height stands for the row.
        InnerHeight = _labels("question").Height
    End Sub

    Public Overrides Function AcquireAnswerLabelWidth() As Integer
        Return _labels("answer").Width + _labels("symbol").Width
    End Function

    Public Overrides Sub SetLocationLeft(ByVal left As Integer, _
                                         ByVal columnWidth As Integer)
        MyBase.SetLocationLeft(left, columnWidth)

        Dim x As Integer = left + ExerciseNumberingAreaWidth
        For Each label As XLabel In _labels
            label.Left = x
            x += label.Width + 2
        Next

        ' The symbol sits at the column's right edge, and the answer line runs under it from the
        ' answer's left edge.
        _labels("symbol").Left = left + columnWidth - _labels("symbol").Width

        _lines("answerLine").X1 = _labels("answer").Left
        _lines("answerLine").X2 = left + columnWidth
    End Sub

    Public Overrides Sub SetLocationTop(ByVal top As Integer)
        MyBase.SetLocationTop(top)

        For Each label As XLabel In _labels
            label.Top = Me.Top
        Next

        _lines("answerLine").Y1 = _labels("answer").Top + _labels("answer").Height
        _lines("answerLine").Y2 = _labels("answer").Top + _labels("answer").Height
    End Sub

    Public Overrides Sub ApplyKeyColorChange(ByVal keyColor As Drawing.Color)
        _labels("answer").Color = keyColor
    End Sub

    ''' <summary>
    ''' Changes the amount to convert; the units (and a US measure's remainder option) stay.
    ''' Returns True only for OK with a value.
    ''' </summary>
    Public Overrides Function Edit() As Boolean
        Using editor As New MetricConversion.USMeasureEditor

        editor.GroupBox1.Text = Me.ExerciseNumber.Text
        editor.TextBox1.Text = AcquireAmount().ToString(CultureInfo.CurrentCulture)

        If editor.ShowDialog() = DialogResult.OK AndAlso editor.TextBox1.Text.Trim <> String.Empty Then
            ChangeAmount(Decimal.Parse(editor.TextBox1.Text.Trim, CultureInfo.CurrentCulture))
            Return True
        End If
        End Using
        Return False
    End Function

    Public Overrides Sub SetAnswerLineVisibility(ByVal visible As Boolean)
        For Each line As XLine In _lines
            line.Visible = visible
        Next
    End Sub

    Public Overrides Sub ApplyFontColorChange(ByVal newColor As System.Drawing.Color)
        ' The answer keeps its key colour.
        For Each label As XLabel In _labels
            If label.Key <> "answer" Then label.Color = newColor
        Next
        For Each line As XLine In _lines
            line.Color = newColor
        Next
    End Sub

    Public Overrides Sub AdjustLocationLeft(ByVal leftAdjustment As Integer)
        MyBase.AdjustLocationLeft(leftAdjustment)

        For Each label As XLabel In _labels
            label.Left += leftAdjustment
        Next
        For Each line As XLine In _lines
            line.X1 += leftAdjustment
            line.X2 += leftAdjustment
        Next
    End Sub

    Public Overrides Sub AdjustLocationTop(ByVal topAdjustment As Integer)
        MyBase.AdjustLocationTop(topAdjustment)

        For Each label As XLabel In _labels
            label.Top += topAdjustment
        Next
        For Each line As XLine In _lines
            line.Y1 += topAdjustment
            line.Y2 += topAdjustment
        Next
    End Sub

    Public Overrides Function Clone() As Object
        ' MemberwiseClone shares reference fields, so these are replaced with clones; the derived
        ' exercise replaces its value set.
        Dim copy As MeasureConversionExercise = CType(Me.MemberwiseClone(), MeasureConversionExercise)

        copy._labels = CType(_labels.Clone, XLabelCollection)
        copy._lines = CType(_lines.Clone, XLineCollection)
        copy.ExerciseNumber = CType(Me.ExerciseNumber.Clone, XLabel)

        Return copy
    End Function

    Public Overrides Sub Draw(ByVal graphics As System.Drawing.Graphics, ByVal offsetLeft As Integer, ByVal offsetTop As Integer, ByVal zoom As Single, ByVal myStringFormat As System.Drawing.StringFormat, ByVal drawKey As Boolean)
        Me.ExerciseNumber.Draw(graphics, offsetLeft, offsetTop, zoom, myStringFormat, drawKey)

        For Each label As XLabel In _labels
            If IsDrawn(label.Key, drawKey) Then
                label.Draw(graphics, offsetLeft, offsetTop, zoom, myStringFormat, drawKey)
            End If
        Next

        For Each line As XLine In _lines
            If line.Visible Then
                line.Draw(graphics, offsetLeft, offsetTop, zoom)
            End If
        Next
    End Sub

    ''' <summary>
    ''' Whether the label with this key is drawn on the key (drawKey) or on the student sheet. The
    ''' answer appears only on the key.
    ''' </summary>
    Protected Overridable Function IsDrawn(ByVal key As String, ByVal drawKey As Boolean) As Boolean
        Return key <> "answer" OrElse drawKey
    End Function
#End Region

End Class
