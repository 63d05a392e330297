' Lays out and draws one powers exercise: a base, a smaller exponent and an equals sign in a row,
' followed by the computed result in a fraction-style label that appears only when the answer key
' is drawn, with an answer line under it. The shared value set holds the base, the exponent and
' the solution strings, and SetSolutionValues copies those strings into the solution label. The
' expected order is CreateStructure, then RefreshStructureFormat to set text and fonts and measure
' the labels, then CalculateDimensions, then SetLocationLeft and SetLocationTop, then Draw. Edit
' changes the value set in place, and Clone gives the copy its own value set, labels and lines.
Imports system.Drawing
Imports system.Xml
Imports system.Xml.XPath
Imports ZallaLor.MathResourceStudio5.MyMath
Imports ZallaLor.MathResourceStudio5.Components

Public Class ExponentsExercise
    Inherits Items.Exercise

    ''' <summary>
    ''' The layout loops place labels in the order the collection enumerates them, so
    ''' CreateStructure adds them from left to right: number, exponent, equals.
    ''' </summary>
    Private _labels As New XLabelCollection
    Private _lines As New XLineCollection
    ''' <summary>
    ''' The constructor replaces this with the caller's object by reference, so values changed in
    ''' Edit are also seen by whoever passed the value set in.
    ''' </summary>
    Private _valueSet As New ExponentsValueSet
    ''' <summary>
    ''' The solution gets its values only through SetSolutionValues and is shown only when the key
    ''' is drawn.
    ''' </summary>
    Private _solution As New XFractionLabel

    '----------------------------------------------------------------------------
    '   New
    '----------------------------------------------------------------------------
    Public Sub New(ByVal valueSet As ExponentsValueSet)
        ' CreateStructure must run before the layout methods, because they look up the "number"
        ' label and "answerLine" by key.
        _valueSet = valueSet
    End Sub

    '----------------------------------------------------------------------------
    '   CreateStructure
    '----------------------------------------------------------------------------
    Public Overrides Sub CreateStructure()

        'clear the collections
        _labels.Clear()
        ' Clearing first lets CreateStructure run again without adding the keyed entries twice.
        _lines.Clear()

        'update the solution values
        SetSolutionValues()

        'numbers
        Dim label As New XLabel
        ' Far alignment right-aligns each label's text within its box.
        label.Alignment = StringAlignment.Far
        _labels.Add(label, "number")

        'add the exponent
        label = New XLabel
        label.Alignment = StringAlignment.Far
        _labels.Add(label, "exponent")

        'add the "=" sign
        label = New XLabel
        label.Alignment = StringAlignment.Far
        _labels.Add(label, "equals")

        'answer line
        Dim answerLine As New XLine
        ' The answer line gets its coordinates only from SetLocationLeft and SetLocationTop.
        _lines.Add(answerLine, "answerLine")

    End Sub

    '----------------------------------------------------------------------------
    '   SetSolutionValues
    '----------------------------------------------------------------------------
    Private Sub SetSolutionValues()
        ' CDec parses with the current culture, which is the same culture whose "n0" group
        ' separators CalculateSolution put into the whole number, so "1,024" reads back as 1024.
        _solution.SetValues( _
            CDec(_valueSet.Numerator), _
            CDec(_valueSet.Denominator), _
            CDec(_valueSet.WholeNumber))
    End Sub

    '----------------------------------------------------------------------------
    '   RefreshStructureFormat
    '----------------------------------------------------------------------------
    Public Sub RefreshStructureFormat(ByVal font As font, _
                                      ByVal color As color, _
                                      ByVal keyColor As color)

        ' The exponent uses 60% of the main size so it looks raised, and the 70% font goes to the
        ' solution label; a 20pt font gives 12pt and 14pt.
        Dim smallerFont As New Font(font.FontFamily, font.Size * 0.6F, font.Style)
        Dim smallestFont As New Font(font.FontFamily, font.Size * 0.7F, font.Style)

        'labels
        For Each label As ZallaLor.MathResourceStudio5.Components.XLabel In _labels
            Select Case label.Key
                Case "number"
                    ' "n0" adds the current culture's group separators and no decimals, so 12345
                    ' shows as "12,345" under en-US.
                    label.Text = _valueSet.Base.ToString("n0", Globalization.CultureInfo.CurrentCulture)
                    label.Font = font

                Case "exponent"
                    ' The Integer is converted to text without grouping, so a negative exponent
                    ' shows its minus sign.
                    label.Text = _valueSet.Exponent
                    label.Font = smallerFont

                Case "equals"
                    label.Text = My.Resources.SymbolEquivalent
                    label.Font = font

            End Select

            label.Color = color
            ' Measuring right after the text and font change gives CalculateInnerWidthHorizontal
            ' the current widths.
            label.CalculateDimensions()
        Next

        'solution
        _solution.Update(font, smallestFont, keyColor, keyColor)

        'lines
        For Each line As ZallaLor.MathResourceStudio5.Components.XLine In _lines
            line.Color = color
        Next
    End Sub

    '----------------------------------------------------------------------------
    '   CalculateDimensions
    '----------------------------------------------------------------------------
    Public Overrides Sub CalculateDimensions()
        ' The solution is measured first because both totals read its size; the labels were
        ' already measured in RefreshStructureFormat.
        _solution.CalculateDimensions()
        Me.CalculateInnerWidthHorizontal()
        Me.CalculateInnerHeightHorizontal()
    End Sub

    '----------------------------------------------------------------------------
    '   CalculateInnerWidthHorizontal
    '----------------------------------------------------------------------------
    Private Sub CalculateInnerWidthHorizontal()
        Dim innerWidth As Integer = 0
        For Each label As ZallaLor.MathResourceStudio5.Components.XLabel In _labels
            ' The number counts 2 pixels narrower and every other label 2 wider, so the exponent
            ' sits close to the base while the equals sign gets gaps. SetLocationLeft uses the
            ' same rule, so both must change together. Widths 30, 10 and 12 plus a solution of 40
            ' give 28 + 12 + 14 + 40 = 94.
            If label.Key = "number" Then
                innerWidth += label.Width
                innerWidth -= 2
            Else
                innerWidth += label.Width
                innerWidth += 2
            End If
        Next
        innerWidth += _solution.Width
        Me.InnerWidth = innerWidth
        ' The outer width adds the numbering column to the left of the exercise.
        Me.OuterWidth = innerWidth + Me.ExerciseNumberingAreaWidth
    End Sub

    '----------------------------------------------------------------------------
    '   CalculateInnerHeightHorizontal
    '----------------------------------------------------------------------------
    Private Sub CalculateInnerHeightHorizontal()
        ' Only the solution's height is used as the row height, and the label heights are not
        ' compared with it.
        Me.InnerHeight = _solution.Height
    End Sub

    '----------------------------------------------------------------------------
    '   SetLocationLeft
    '----------------------------------------------------------------------------
    Public Overrides Sub SetLocationLeft(ByVal left As Integer, _
                                         ByVal columnWidth As Integer)

        ' The base call places the exercise box, and the parts here start after the numbering
        ' area.
        MyBase.SetLocationLeft(left, columnWidth)

        Dim myLeft As Integer = left + Me.ExerciseNumberingAreaWidth
        For Each label As XLabel In _labels
            label.Left = myLeft

            ' This uses the same ±2 rule as the width total. With left 100, a numbering width of
            ' 20 and widths 30, 10 and 12, the number sits at 120, the exponent at 148, the equals
            ' sign at 160 and the solution at 174.
            If label.Key = "number" Then
                myLeft += label.Width
                myLeft -= 2
            Else
                myLeft += label.Width + 2
            End If
        Next

        'solution
        _solution.SetHorizontalLeft(myLeft)

        'answer line
        _lines("answerLine").X1 = myLeft
        ' The line runs from the solution's left edge to the column's right edge, so its length
        ' depends on the column and not on the solution's width.
        _lines("answerLine").X2 = left + columnWidth

    End Sub

    '----------------------------------------------------------------------------
    '   SetLocationTop
    '----------------------------------------------------------------------------
    Public Overrides Sub SetLocationTop(ByVal top As Integer)

        MyBase.SetLocationTop(top)

        'labels
        For Each label As XLabel In _labels
            ' All labels share one top, so the smaller exponent font alone makes the exponent look
            ' raised.
            label.Top = MyBase.Top
        Next

        'solution
        Dim topSolution As Integer = top + (_labels("number").Height \ 2) - (_solution.Height \ 2)
        _solution.SetLocationTop(topSolution)

        'answer line
        _lines("answerLine").Y1 = _solution.Top + _solution.Height
        _lines("answerLine").Y2 = _solution.Top + _solution.Height
    End Sub

    '----------------------------------------------------------------------------
    '   ApplyKeyColorChange
    '----------------------------------------------------------------------------
    Public Overrides Sub ApplyKeyColorChange(ByVal keyColor As System.Drawing.Color)
        ' Only the solution uses the key color, so only the solution is recolored.
        _solution.SetColor(keyColor)
    End Sub

    '----------------------------------------------------------------------------
    '   Edit
    '----------------------------------------------------------------------------
    Public Overrides Function Edit() As Boolean

        Using editor As New ZallaLor.MathResourceStudio5.ExponentsEditor

        editor.GroupBox1.Text = Me.ExerciseNumber.Text
        ' The Integer values are shown as plain text with no grouping, so they can be typed back
        ' unchanged.
        editor.TextBox1.Text = _valueSet.Base
        editor.TextBox2.Text = _valueSet.Exponent

        ' ShowDialog blocks until the editor closes, and the Using block disposes it on every
        ' return path.
        Dim result As DialogResult = editor.ShowDialog()

        ' OK with either box empty counts as a cancel. Any other text is converted to Integer by
        ' the assignments below, and those conversions throw on text that can't be converted.
        If (result = Windows.Forms.DialogResult.OK) AndAlso _
            ((editor.TextBox1.Text <> String.Empty) And _
            (editor.TextBox2.Text <> String.Empty)) Then

            _valueSet.Base = editor.TextBox1.Text
            _valueSet.Exponent = editor.TextBox2.Text
            ' The solution must be recomputed before SetSolutionValues copies its strings. The
            ' labels keep their old text until RefreshStructureFormat and layout run again.
            _valueSet.CalculateSolution()
            SetSolutionValues()

            ' True tells the caller that the exercise changed and needs reformatting.
            Return True
        Else
            Return False
        End If
        End Using

    End Function

    '----------------------------------------------------------------------------
    '   AcquireFormattedSolution
    '----------------------------------------------------------------------------
    Public Overloads Overrides Function AcquireFormattedSolution() As String
        ' The answer-key text is whatever the solution label's ToString produces.
        Return _solution.ToString
    End Function

    '----------------------------------------------------------------------------
    '   SetAnswerLineVisibility
    '----------------------------------------------------------------------------
    Public Overrides Sub SetAnswerLineVisibility(ByVal visible As Boolean)
        ' Draw skips invisible lines, so this shows or hides the answer line without changing its
        ' position.
        _lines("answerLine").Visible = visible
    End Sub

    '----------------------------------------------------------------------------
    '   ApplyFontColorChange
    '----------------------------------------------------------------------------
    Public Overrides Sub ApplyFontColorChange(ByVal newColor As System.Drawing.Color)

        ' The font color covers the labels and lines but not the solution, which keeps the key
        ' color.
        For Each label As XLabel In _labels
            label.Color = newColor
        Next

        For Each line As XLine In _lines
            line.Color = newColor
        Next

    End Sub

    '----------------------------------------------------------------------------
    '   AdjustLocationLeft
    '----------------------------------------------------------------------------
    Public Overrides Sub AdjustLocationLeft(ByVal leftAdjustment As Integer)
        ' Every part moves by the same offset, which keeps the relative layout without measuring
        ' again.
        MyBase.AdjustLocationLeft(leftAdjustment)

        'XLabels
        For Each label As XLabel In _labels
            label.Left += leftAdjustment
        Next

        _solution.AdjustLocationLeft(leftAdjustment)

        For Each line As XLine In _lines
            line.X1 += leftAdjustment
            line.X2 += leftAdjustment
        Next

    End Sub

    '----------------------------------------------------------------------------
    '   AdjustLocationTop
    '----------------------------------------------------------------------------
    Public Overrides Sub AdjustLocationTop(ByVal topAdjustment As Integer)
        MyBase.AdjustLocationTop(topAdjustment)

        'XLabels
        For Each label As XLabel In _labels
            label.Top += topAdjustment
        Next

        _solution.AdjustLocationTop(topAdjustment)

        For Each line As XLine In _lines
            line.Y1 += topAdjustment
            line.Y2 += topAdjustment
        Next

    End Sub

    '----------------------------------------------------------------------------
    '   Clone
    '----------------------------------------------------------------------------
    Public Overrides Function Clone() As Object
        ' MemberwiseClone copies only references, so each reference field below is replaced with
        ' its own clone. Without this, the copy would share the value set, labels and number with
        ' the original.
        Dim clonedExercise As ExponentsExercise = Me.MemberwiseClone

        clonedExercise._valueSet = Me._valueSet.Clone
        clonedExercise._solution = Me._solution.Clone
        clonedExercise._labels = Me._labels.Clone
        clonedExercise._lines = Me._lines.Clone
        clonedExercise.ExerciseNumber = Me.ExerciseNumber.Clone

        Return clonedExercise
    End Function

    '----------------------------------------------------------------------------
    '   Draw
    '----------------------------------------------------------------------------
    Public Overrides Sub Draw(ByVal graphics As System.Drawing.Graphics, _
                              ByVal offsetLeft As Integer, _
                              ByVal offsetTop As Integer, _
                              ByVal zoom As Single, _
                              ByVal myStringFormat As System.Drawing.StringFormat, _
                              ByVal drawKey As Boolean)

        ' The exercise number and the labels are drawn in every mode.
        Me.ExerciseNumber.Draw(graphics, offsetLeft, offsetTop, zoom, myStringFormat, drawKey)

        'labels
        For Each label As XLabel In _labels
            label.Draw(graphics, offsetLeft, offsetTop, zoom, myStringFormat, drawKey)
        Next

        'solution
        If drawKey Then
            ' The solution appears only in the answer-key rendering, while visible lines are drawn
            ' in both modes.
            _solution.Draw(graphics, offsetLeft, offsetTop, zoom, myStringFormat, drawKey)
        End If

        'lines
        For Each line As XLine In _lines
            ' SetAnswerLineVisibility controls this flag.
            If line.Visible Then
                line.Draw(graphics, offsetLeft, offsetTop, zoom)
            End If
        Next

    End Sub

    '----------------------------------------------------------------------------
    '   WriteXml
    '----------------------------------------------------------------------------
    Public Overrides Function WriteXml(ByVal writer As System.Xml.XmlTextWriter) As System.Xml.XmlTextWriter
        Return Nothing
    End Function

End Class
