' Lays out and draws one worksheet exercise in which an amount of money appears either as a figure
' or in words, with blank lines left for the other form. Two keyed labels hold the figure
' ("number") and the words ("expanded"). A keyed underline sits below the figure, and a list of
' unkeyed writing lines runs beside the words. SolutionIsNumber on the value set decides which
' label is the hidden answer and which lines apply. The calls must run in order: CreateStructure,
' RefreshStructureFormat, dimension calculation, CreateExpandedLines, then SetLocationLeft and
' SetLocationTop, because each step reads keys, sizes or lines that an earlier one produced.
Imports ZallaLor.MathResourceStudio5.Components
Imports ZallaLor.MathResourceStudio5.Items

Namespace Money
''' <summary>
''' Represents Exercise to write money in words.
''' </summary>
Public Class MoneyInWordsExercise
    Inherits Exercise

#Region "Fields"
    ''' <summary>
    ''' Keyed label collection: "number" holds the figure and "expanded" holds the words;
    ''' CreateStructure creates both keys, and every other method looks the labels up by these
    ''' names.
    ''' </summary>
    Private m_labels As New XLabelCollection
    Private m_lines As New XLineCollection
    ''' <summary>
    ''' Unkeyed writing lines beside the words, rebuilt by CreateExpandedLines; CreateStructure does
    ''' not clear this list.
    ''' </summary>
    Private m_expandedLines As New XLineCollection
#End Region

#Region "Properties"
    ''' <summary>
    ''' The default instance is replaced by the constructor argument.
    ''' </summary>
    Friend Property ValueSet() As MoneyInWordsValueSet = New MoneyInWordsValueSet

    ''' <summary>
    ''' Set by the caller rather than derived here; SetLocationLeft uses it both to offset the words
    ''' label and as the length of the figure's underline.
    ''' </summary>
    Public Property NumberLabelWidth() As Int32
#End Region

#Region "Constructors"
    Public Sub New(ByVal valueSet As MoneyInWordsValueSet)
        Me.ValueSet = valueSet
    End Sub
#End Region

#Region "Methods"

    ''' <summary>
    ''' Must run before RefreshStructureFormat and the layout methods, which index the labels and
    ''' the line by these keys.
    ''' </summary>
    Public Overrides Sub CreateStructure()
        m_labels.Clear()
        m_lines.Clear()

        Dim label As New XLabel
        label.Alignment = StringAlignment.Near
        m_labels.Add(label, "number")

        label = New XLabel
        label.Alignment = StringAlignment.Near
        m_labels.Add(label, "expanded")

        Dim line As New XLine
        m_lines.Add(line, "numberLine")
    End Sub


    Public Sub RefreshStructureFormat(ByVal font As Font, ByVal color As Color, ByVal keyColor As Color)
        If font Is Nothing Then
            font = FontUtilities.GetFullStyleSansSerifFont(12)
        End If

        Me.Color = color

        Me.m_labels("number").Text = Me.ValueSet.Standard
        Me.m_labels("expanded").Text = Me.ValueSet.Words

        ' The font is set before CalculateDimensions so that sizes match it; every label first
        ' gets the base color, and the answer label is then given keyColor below.
        For Each label In Me.m_labels
            label.Font = font
            label.CalculateDimensions()
            label.Color = color
        Next

        ' The figure underline is active only when the figure is the answer; when the words are
        ' the answer, the lines from CreateExpandedLines are used instead.
        If Me.ValueSet.SolutionIsNumber Then
            Me.m_labels("number").Color = keyColor
            m_lines("numberLine").Active = True
        Else
            Me.m_labels("expanded").Color = keyColor
            m_lines("numberLine").Active = False
        End If

        For Each line In Me.m_lines
            line.Color = color
        Next
    End Sub


    Public Overrides Sub CalculateDimensions()

        CalculateInnerWidthHorizontal()
        CalculateInnerHeightHorizontal()

    End Sub

    ''' <summary>
    ''' The words label is narrowed to the column minus the numbering area and its height is
    ''' recomputed, then the inner size is rebuilt; for example, a column of 400 with a numbering
    ''' area of 40 gives a words label 360 wide.
    ''' </summary>
    Public Overrides Sub ReCalculateDimensions(ByVal columnWidth As Integer)
        Me.m_labels("expanded").Width = columnWidth - ExerciseNumberingAreaWidth
        m_labels("expanded").CalculateHeight()
        CalculateInnerWidthHorizontal()
        CalculateInnerHeightHorizontal()
    End Sub

    Public Sub CreateExpandedLines()
        Me.m_expandedLines.Clear()
        If Me.ValueSet.SolutionIsNumber = False Then
            ' One writing line per figure-height step covering the words label, plus one spare: a
            ' figure height of 19 gives a step of 20, and a words height of 65 gives 65 \ 20 = 3,
            ' so the loop from 0 to 3 adds four lines.
            Dim labelHeight As Int32 = Me.m_labels("number").Height + 1
            Dim labelCount As Int32 = Me.m_labels("expanded").Height \ labelHeight
            Dim line As XLine
            For count As Int32 = 0 To labelCount
                line = New XLine
                line.Color = Me.Color
                Me.m_expandedLines.Add(line)
            Next
        End If


    End Sub


    ''' <summary>
    ''' Calculates the width of the exercise.
    ''' </summary>
    Private Sub CalculateInnerWidthHorizontal()
        ' reset width
        Dim width As Int32 = 0

        ' sum up the component widths
        For Each label In Me.m_labels
            ' Each label adds its width plus a gap of 2; widths of 80 and 300 give an inner width
            ' of 384, and the outer width then adds the numbering area.
            width += label.Width
            width += 2
        Next

        Me.InnerWidth = width
        Me.OuterWidth = width + ExerciseNumberingAreaWidth
    End Sub


    Private Sub CalculateInnerHeightHorizontal()
        ' Height comes from the words label alone; the figure label's height is not considered.
        Me.InnerHeight = Me.m_labels("expanded").Height
    End Sub

    ''' <summary>
    ''' Returns the width of whichever label is the answer, following the same SolutionIsNumber
    ''' choice as Draw.
    ''' </summary>
    Public Overrides Function AcquireAnswerLabelWidth() As Integer
        If Me.ValueSet.SolutionIsNumber Then
            Return Me.m_labels("number").Width
        Else
            Return Me.m_labels("expanded").Width
        End If
    End Function

    Public Function AcquireNumberLabelWidth() As Integer
        Return Me.m_labels("number").Width
    End Function

    Public Overrides Sub SetLocationLeft(ByVal left As Int32, ByVal columnWidth As Integer)
        MyBase.SetLocationLeft(left, columnWidth)

        ' assign left to each label and line
        Dim currentLeft As Int32
        currentLeft = left + Me.ExerciseNumberingAreaWidth


        Me.m_labels("number").Left = currentLeft
        ' The words start NumberLabelWidth plus 4 past the figure, not at the figure label's own
        ' measured width.
        currentLeft += Me.NumberLabelWidth + 4

        Me.m_labels("expanded").Left = currentLeft


        Me.m_lines("numberLine").X1 = Me.m_labels("number").Left
        Me.m_lines("numberLine").X2 = Me.m_labels("number").Left + Me.NumberLabelWidth

        For Each line In Me.m_expandedLines
            line.X1 = Me.m_labels("expanded").Left
            ' Writing lines run from the words' left edge to the right edge of the column, which
            ' is measured from left rather than from the numbering offset.
            line.X2 = left + columnWidth
        Next
    End Sub

    Public Overrides Sub SetLocationTop(ByVal top As Int32)
        MyBase.SetLocationTop(top)

        ' assign top to all components
        For Each label In Me.m_labels
            label.Top = Me.Top
        Next

        ' The underline sits on the bottom edge of the figure label.
        Me.m_lines("numberLine").Y1 = Me.m_labels("number").Top + Me.m_labels("number").Height
        Me.m_lines("numberLine").Y2 = Me.m_labels("number").Top + Me.m_labels("number").Height

        ' Writing lines are spaced at 95% of the figure label height, with the first one a full
        ' space below top; a height of 20 gives a space of 19, so lines sit at top+19, top+38 and
        ' so on.
        Dim space As Int32 = CInt(Me.m_labels("number").Height * 0.95)
        Dim currentTop As Int32 = top + space
        For Each line In Me.m_expandedLines
            line.Y1 = currentTop
            line.Y2 = currentTop
            currentTop += space
        Next
    End Sub

    Public Overrides Sub ApplyKeyColorChange(ByVal keyColor As Color)
        If Me.ValueSet.SolutionIsNumber Then
            Me.m_labels("number").Color = keyColor
        Else
            Me.m_labels("expanded").Color = keyColor
        End If
    End Sub

    Public Overrides Function Edit() As Boolean
        Using editor As New MoneyInWordsEditor
        editor.GroupBox1.Text = Me.ExerciseNumber.Text
        editor.TextBox1.Text = CStr(Me.ValueSet.Number)
        Dim result As DialogResult = editor.ShowDialog

        ' OK alone is not enough, because empty text leaves the value set unchanged. On success
        ' the number is stored and the solution is recomputed; any other outcome leaves the Using
        ' block, and the function returns False, the Boolean default.
        If result = System.Windows.Forms.DialogResult.OK AndAlso editor.TextBox1.Text <> String.Empty Then
            Me.ValueSet.Number = CDec(editor.TextBox1.Text)
            Me.ValueSet.CalculateSolution()
            Return True
        End If
        End Using
    End Function

    Public Overrides Function AcquireFormattedSolution() As String
        If Me.ValueSet.SolutionIsNumber Then
            Return Me.ValueSet.Standard
        Else
            Return Me.ValueSet.Words
        End If
    End Function

    Public Overrides Sub SetAnswerLineVisibility(ByVal visible As Boolean)
        ' Affects both line lists but leaves Active untouched, so an inactive underline stays
        ' hidden in Draw even when visible.
        For Each line In Me.m_lines
            line.Visible = visible
        Next
        For Each line In Me.m_expandedLines
            line.Visible = visible
        Next

    End Sub

    Public Overrides Sub ApplyFontColorChange(ByVal newColor As Color)
        For Each label In Me.m_labels
            label.Color = newColor
        Next
        For Each line In Me.m_lines
            line.Color = newColor
        Next
        For Each line In Me.m_expandedLines
            line.Color = newColor
        Next
    End Sub

    Public Overrides Sub AdjustLocationLeft(ByVal leftAdjustment As Int32)
        ' The base class shifts its own position first; then every label and both ends of every
        ' line move by the same amount, keeping the layout intact.
        MyBase.AdjustLocationLeft(leftAdjustment)

        For Each label In Me.m_labels
            label.Left = label.Left + leftAdjustment
        Next

        For Each line In Me.m_lines
            line.X1 = line.X1 + leftAdjustment
            line.X2 = line.X2 + leftAdjustment
        Next
        For Each line In Me.m_expandedLines
            line.X1 = line.X1 + leftAdjustment
            line.X2 = line.X2 + leftAdjustment
        Next
    End Sub

    Public Overrides Sub AdjustLocationTop(ByVal topAdjustment As Int32)
        MyBase.AdjustLocationTop(topAdjustment)

        For Each label In Me.m_labels
            label.Top = label.Top + topAdjustment
        Next

        For Each line In Me.m_lines
            line.Y1 = line.Y1 + topAdjustment
            line.Y2 = line.Y2 + topAdjustment
        Next
        For Each line In Me.m_expandedLines
            line.Y1 = line.Y1 + topAdjustment
            line.Y2 = line.Y2 + topAdjustment
        Next
    End Sub

    ''' <summary>
    ''' MemberwiseClone copies only references, so the value set, the three collections and the
    ''' number label are each replaced by their own Clone result instead of being shared with the
    ''' original.
    ''' </summary>
    Public Overrides Function Clone() As Object

        ' copy the parent class
        Dim exercise As MoneyInWordsExercise = CType(Me.MemberwiseClone, MoneyInWordsExercise)

        ' recreate objects
        exercise.ValueSet = CType(Me.ValueSet.Clone, MoneyInWordsValueSet)
        exercise.m_labels = CType(Me.m_labels.Clone, XLabelCollection)
        exercise.m_lines = CType(Me.m_lines.Clone, XLineCollection)
        exercise.m_expandedLines = CType(Me.m_expandedLines.Clone, XLineCollection)
        exercise.ExerciseNumber = CType(Me.ExerciseNumber.Clone, XLabel)

        ' return exercise
        Return exercise
    End Function

    Public Overrides Sub Draw(ByVal graphics As System.Drawing.Graphics, ByVal offsetLeft As Integer, ByVal offsetTop As Integer, ByVal zoom As Single, ByVal myStringFormat As System.Drawing.StringFormat, ByVal drawKey As Boolean)
        Me.ExerciseNumber.Draw(graphics, offsetLeft, offsetTop, zoom, myStringFormat, drawKey)

        ' draw the components except for the answer label, only draw it when drawing the key.
        Dim foreignKey As String = String.Empty
        ' The answer label is chosen the same way as in RefreshStructureFormat and
        ' ApplyKeyColorChange, and it is drawn only when drawKey is True, so the plain sheet shows
        ' a blank there.
        If Me.ValueSet.SolutionIsNumber Then
            foreignKey = "number"
        Else
            foreignKey = "expanded"
        End If

        For Each label In Me.m_labels
            If label.Key = foreignKey Then
                If drawKey Then
                    label.Draw(graphics, offsetLeft, offsetTop, zoom, myStringFormat, drawKey)
                End If
            Else
                label.Draw(graphics, offsetLeft, offsetTop, zoom, myStringFormat, drawKey)
            End If
        Next

        For Each line In Me.m_lines
            ' The underline needs both Visible (set by SetAnswerLineVisibility) and Active (set by
            ' RefreshStructureFormat), while the writing lines need only Visible.
            If line.Visible And line.Active Then
                line.Draw(graphics, offsetLeft, offsetTop, zoom)
            End If
        Next

        For Each line In Me.m_expandedLines
            If line.Visible Then
                line.Draw(graphics, offsetLeft, offsetTop, zoom)
            End If
        Next

    End Sub

    Public Overrides Function WriteXml(ByVal writer As System.Xml.XmlTextWriter) As System.Xml.XmlTextWriter
        Return Nothing
    End Function
#End Region
End Class
End Namespace
