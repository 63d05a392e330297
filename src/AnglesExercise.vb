' Lays out and draws a worksheet exercise made of an angle figure, an answer label under it and an
' answer line under the label, with the angle values and answer text held in an AnglesValueSet.
' CreateStructure must run first: it builds the Angle and adds the keyed "answer" label and
' "answerLine" line that every later method looks up. RefreshStructureFormat then sets sizes, text
' and colours, CalculateDimensions derives the exercise size from them, and the SetLocation and
' AdjustLocation methods place and shift all parts together. Edit changes the sweep through a
' dialog, and Clone gives the copy its own parts so either can change alone.
Imports System.Windows.Forms

Public Class AnglesExercise
	Inherits Items.Exercise

    ''' <summary>
    ''' Keyed collections; the keys "answer" and "answerLine" added in CreateStructure are the only
    ''' names the rest of the class looks up.
    ''' </summary>
    Private _labels As Components.XLabelCollection = New Components.XLabelCollection()
    Private _lines As Components.XLineCollection = New Components.XLineCollection()
    Private Angle As Angle
    ''' <summary>
    ''' Starts as an empty value set; the second constructor replaces it with the caller's.
    ''' </summary>
    Private ValueSet As AnglesValueSet = New AnglesValueSet()

    Sub New()
        'creating a blank Angle exercise
    End Sub

    Sub New(ByVal valueSet As AnglesValueSet)
        Me.ValueSet = valueSet
    End Sub

    Public Overrides Sub CreateStructure()

        ' Clearing first keeps a repeated CreateStructure call from leaving the old label and line
        ' in the collections.
        _labels.Clear()
        _lines.Clear()

        ' The angle is rebuilt from the value set on each call, so a changed base or sweep is
        ' picked up here.
        Angle = New Angle(ValueSet.AngleBase, ValueSet.AngleSweep)


        Dim lblAnswer As Components.XLabel = New Components.XLabel()
        lblAnswer.Alignment = System.Drawing.StringAlignment.Near
        _labels.Add(lblAnswer, "answer")


        Dim lineAnswer As Components.XLine = New Components.XLine()
        _lines.Add(lineAnswer, "answerLine")

    End Sub

    ''' <summary>
    ''' Needs CreateStructure first, since it writes to Angle and the keyed label and line. It must
    ''' also come before CalculateDimensions, which reads the sizes set here.
    ''' </summary>
    Public Sub RefreshStructureFormat(ByVal font As System.Drawing.Font, ByVal color As System.Drawing.Color, ByVal keyColor As System.Drawing.Color, ByVal angleSize As Integer)

        If font Is Nothing Then
            font = FontUtilities.GetSafeWorksheetFont("Arial", 12.0F, System.Drawing.FontStyle.Regular)
        End If

        ' The angle is kept square: both sides take angleSize.
        Angle.Height = angleSize
        Angle.Width = angleSize

        _labels("answer").Text = ValueSet.Solution
        _labels("answer").Font = font
        _labels("answer").Color = keyColor
        ' Measured after text and font are set so its Width and Height, used by layout and
        ' AcquireAnswerLabelWidth, match the new content.
        _labels("answer").CalculateDimensions()

        ' The answer label takes keyColor while the figure and line take color, matching the split
        ' between ApplyKeyColorChange and ApplyFontColorChange.
        Angle.Color = color
        _lines("answerLine").Color = color

    End Sub

    Public Overrides Sub CalculateDimensions()

        'recalculate the width of the whole exercise
        Me.CalculateInnerWidthHorizontal()

        'recalculate the height of the whole exercise
        Me.CalculateInnerHeightHorizontal()
    End Sub

    ''' <summary>
    ''' Only the angle's width counts; for example an angle of 80 with a numbering area of 30 gives
    ''' InnerWidth 80 and OuterWidth 110.
    ''' </summary>
    Private Sub CalculateInnerWidthHorizontal()
        'when a worksheet is set to horizontal orientation
        Dim width As Integer

        width += Angle.Width

        Me.InnerWidth = width
        Me.OuterWidth = width + Me.ExerciseNumberingAreaWidth
    End Sub

    ''' <summary>
    ''' Stacks the angle, a 2-unit gap, the answer label and the answer line's Width, matching the
    ''' offsets used in SetLocationTop.
    ''' </summary>
    Private Sub CalculateInnerHeightHorizontal()
        'when a worksheet is set to horizontal orientation
        InnerHeight = Angle.Height + 2 + _labels("answer").Height + _lines("answerLine").Width
    End Sub

    Public Overrides Function AcquireAnswerLabelWidth() As Integer
        Return _labels("answer").Width
    End Function

    Public Overrides Sub SetLocationLeft(ByVal left As Integer, ByVal columnWidth As Integer)

        MyBase.SetLocationLeft(left, columnWidth)

        ' The angle and label share a left edge just past the numbering area, and the answer line
        ' runs from that edge for exactly the angle's width.
        Angle.Left = left + ExerciseNumberingAreaWidth

        _labels("answer").Left = left + ExerciseNumberingAreaWidth
        _lines("answerLine").X1 = _labels("answer").Left
        _lines("answerLine").X2 = _labels("answer").Left + Angle.Width

    End Sub

    Public Overrides Sub SetLocationTop(ByVal top As Integer)

        MyBase.SetLocationTop(top)

        Angle.Top = top

        ' Same 2-unit gap as the height calculation; e.g. top 100, angle height 80 and label
        ' height 20 put the label at 182 and the horizontal answer line at 202.
        _labels("answer").Top = top + Angle.Height + 2
        _lines("answerLine").Y1 = _labels("answer").Top + _labels("answer").Height
        _lines("answerLine").Y2 = _labels("answer").Top + _labels("answer").Height

    End Sub

    Public Overrides Sub ApplyKeyColorChange(ByVal keyColor As System.Drawing.Color)
        _labels("answer").Color = keyColor
    End Sub

    ''' <summary>
    ''' Returns True only when the user pressed OK with non-empty text; then the sweep, solution and
    ''' angle figure are updated, while the base stays as it was.
    ''' </summary>
    Public Overrides Function Edit() As Boolean
        Dim exerciseModified As Boolean
        'make a new editor
        Using editor As AnglesEditor = New AnglesEditor()
        'populate with current data
        editor.GroupBox1.Text = Me.ExerciseNumber.Text
        editor.TextBox1.Text = ValueSet.AngleSweep
        'let the user do input
        Dim result As DialogResult = editor.ShowDialog()
        If result = Windows.Forms.DialogResult.OK AndAlso editor.TextBox1.Text <> String.Empty Then
            'pull their input into the valueSet
            ValueSet.AngleSweep = CType(editor.TextBox1.Text, Integer)
            ValueSet.CalculateSolution()
            Angle.Update(ValueSet.AngleSweep)
            exerciseModified = True
        End If
        End Using
        Return exerciseModified
    End Function

    Public Overrides Function AcquireFormattedSolution() As String
        Return ValueSet.Solution
    End Function

    Public Overrides Sub SetAnswerLineVisibility(ByVal visible As Boolean)
        _lines("answerLine").Visible = visible
    End Sub

    ''' <summary>
    ''' Only the lines and the angle change here; the answer label keeps the key colour set by
    ''' ApplyKeyColorChange.
    ''' </summary>
    Public Overrides Sub ApplyFontColorChange(ByVal newColor As System.Drawing.Color)

        For Each line As Components.XLine In _lines
            line.Color = newColor
        Next

        Angle.Color = newColor

    End Sub

    ''' <summary>
    ''' Shifts every label, both ends of every line and the angle by the same amount, so their
    ''' relative layout is kept.
    ''' </summary>
    Public Overrides Sub AdjustLocationLeft(ByVal leftAdjustment As Integer)

        MyBase.AdjustLocationLeft(leftAdjustment)
        For Each l As Components.XLabel In _labels
            l.Left += leftAdjustment
        Next
        For Each l As Components.XLine In _lines
            l.X1 += leftAdjustment
            l.X2 += leftAdjustment
        Next

        Angle.Left += leftAdjustment

    End Sub

    ''' <summary>
    ''' Vertical counterpart of AdjustLocationLeft, moving both line ends and all labels by the same
    ''' amount.
    ''' </summary>
    Public Overrides Sub AdjustLocationTop(ByVal topAdjustment As Integer)

        MyBase.AdjustLocationTop(topAdjustment)
        For Each l As Components.XLabel In _labels
            l.Top += topAdjustment
        Next
        For Each l As Components.XLine In _lines
            l.Y1 += topAdjustment
            l.Y2 += topAdjustment
        Next

        Angle.Top += topAdjustment

    End Sub

    ''' <summary>
    ''' MemberwiseClone alone would leave the clone sharing these reference fields with the
    ''' original, so each is replaced by its own Clone.
    ''' </summary>
    Public Overrides Function Clone() As Object

        Dim myClone As AnglesExercise = CType(Me.MemberwiseClone, AnglesExercise)

        myClone.ValueSet = CType(ValueSet.Clone, AnglesValueSet)

        myClone.Angle = CType(Angle.Clone, Angle)

        'getting the labels and lines to do a deep copy instead of a shallow copy
        myClone._labels = CType(_labels.Clone, Components.XLabelCollection)
        myClone._lines = CType(_lines.Clone, Components.XLineCollection)

        'we also need to deep copy the exercise number
        myClone.ExerciseNumber = CType(Me.ExerciseNumber.Clone, Components.XLabel)

        Return myClone

    End Function

    ''' <summary>
    ''' The answer label is drawn only when drawKey is set, other labels always; lines are drawn
    ''' only while Visible, which SetAnswerLineVisibility controls.
    ''' </summary>
    Public Overloads Overrides Sub Draw(ByVal graphics As System.Drawing.Graphics, ByVal offsetLeft As Integer, ByVal offsetTop As Integer, ByVal zoom As Single, ByVal myStringFormat As System.Drawing.StringFormat, ByVal drawKey As Boolean)

        ExerciseNumber.Draw(graphics, offsetLeft, offsetTop, zoom, myStringFormat, drawKey)

        Angle.Draw(graphics, zoom, offsetLeft, offsetTop)

        For Each l As Components.XLabel In _labels
            If l.Key = "answer" Then
                If drawKey Then
                    l.Draw(graphics, offsetLeft, offsetTop, zoom, myStringFormat, drawKey)
                End If
            Else
                l.Draw(graphics, offsetLeft, offsetTop, zoom, myStringFormat, drawKey)
            End If
        Next

        For Each l As Components.XLine In _lines
            If l.Visible Then
                l.Draw(graphics, offsetLeft, offsetTop, zoom)
            End If
        Next

    End Sub

    Public Overloads Overrides Function WriteXml(ByVal writer As System.Xml.XmlTextWriter) As System.Xml.XmlTextWriter

    End Function

End Class
