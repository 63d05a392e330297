' Lays out and draws one expanded-notation exercise. A "number" label and an "expanded" label sit
' side by side after the exercise numbering area, with an answer line under the number label and a
' stack of ruled lines beside the expanded label. ValueSet.SolutionIsNumber decides which label is
' the answer (key): that label gets the key colour and is drawn only when drawKey is true, and the
' same flag decides whether numberLine or the expanded lines are used. Callers work in order:
' CreateStructure, RefreshStructureFormat, CalculateDimensions or ReCalculateDimensions,
' CreateExpandedLines, then SetLocationLeft and SetLocationTop, because each step reads sizes or
' lines made by earlier ones.
Imports System.Drawing
Imports ZallaLor.MathResourceStudio5.Components
Imports ZallaLor.MathResourceStudio5.Items
''' <summary>
''' Represents an expanded notation exercise and its respective solution
''' </summary>
Public Class ExpandedNotationExercise
    Inherits Exercise

    ''' <summary>
    ''' Holds the two labels under the keys "number" and "expanded"; every lookup by those keys
    ''' assumes CreateStructure has already run.
    ''' </summary>
    Private m_labels As New XLabelCollection
    Private m_lines As New XLineCollection
    ''' <summary>
    ''' Ruled lines for writing the expanded form; only CreateExpandedLines fills it, and it stays
    ''' empty when the answer is the number.
    ''' </summary>
    Private m_expandedLines As New XLineCollection

    Friend Property ValueSet() As New ExpandedNotationValueSet

    ''' <summary>
    ''' SetLocationLeft uses this value rather than the number label's own width, so the expanded
    ''' label's position depends on whatever the caller assigned here.
    ''' </summary>
    Public Property NumberLabelWidth() As Integer

    Public Sub New(ByVal valueSet As ExpandedNotationValueSet)
        MyBase.New()

        Me.ValueSet = valueSet
    End Sub

    Public Overrides Sub CreateStructure()
        ' Clearing first makes repeated calls rebuild the two labels and the line instead of
        ' adding more; m_expandedLines is not touched here.
        m_labels.Clear()
        m_lines.Clear()

        Dim aLabel As New XLabel()
        aLabel.Alignment = StringAlignment.Near
        m_labels.Add(aLabel, "number")

        aLabel = New XLabel()
        aLabel.Alignment = StringAlignment.Near
        m_labels.Add(aLabel, "expanded")

        Dim aLine As New XLine()
        m_lines.Add(aLine, "numberLine")
    End Sub

    Public Sub RefreshStructureFormat(font As Font, _
                                      color As Color, keyColor As Color)

        ' A missing font falls back to a 12-point sans-serif font.
        If font Is Nothing Then font = FontUtilities.GetFullStyleSansSerifFont(12)

        Me.Color = color

        m_labels("number").Text = ValueSet.NumberSolution
        m_labels("expanded").Text = ValueSet.ExpandedSolution

        ' The font is set before CalculateDimensions so that label sizes reflect the new font.
        For Each aLabel As XLabel In m_labels
            aLabel.Font = font
            aLabel.CalculateDimensions()
            aLabel.Color = color
        Next

        ' The answer label is recoloured after the loop has given every label the plain colour, so
        ' this step must stay after it; numberLine is only active when the number is the answer.
        If ValueSet.SolutionIsNumber Then
            m_labels("number").Color = keyColor
            m_lines("numberLine").Active = True
        Else
            m_labels("expanded").Color = keyColor
            m_lines("numberLine").Active = False
        End If

        For Each aLine As XLine In m_lines
            aLine.Color = color
        Next

    End Sub

    Public Overrides Sub CalculateDimensions()
        ' Width comes from both labels plus a gap, and height comes from the expanded label alone.
        CalculateInnerWidthHorizontal()

        CalculateInnerHeightHorizontal()
    End Sub

    ''' <summary>
    ''' Fits the expanded label to newWidth minus the numbering area, so newWidth 300 with a
    ''' 40-pixel area gives 260, then remeasures its height before recomputing totals.
    ''' </summary>
    Public Overrides Sub ReCalculateDimensions(ByVal newWidth As Integer)
        'change the width of the expanded label
        m_labels("expanded").Width = newWidth - ExerciseNumberingAreaWidth
        m_labels("expanded").CalculateHeight()

        CalculateInnerWidthHorizontal()
        CalculateInnerHeightHorizontal()
    End Sub

    ''' <summary>
    ''' Makes (expanded height \ (number height + 1)) + 1 lines, because the loop runs from 0 to
    ''' count inclusive; an expanded height of 60 and a number height of 19 give 60 \ 20 = 3, which
    ''' means 4 lines. It needs sizes from CalculateDimensions and must run before SetLocationLeft
    ''' and SetLocationTop position these lines.
    ''' </summary>
    Public Sub CreateExpandedLines()
        m_expandedLines.Clear()

        If Not ValueSet.SolutionIsNumber Then
            Dim aLine As XLine

            Dim height As Integer = (m_labels("number").Height + 1)
            Dim count As Integer = m_labels("expanded").Height \ height

            For index As Integer = 0 To count
                aLine = New XLine()
                ' Color is the exercise colour set in RefreshStructureFormat.
                aLine.Color = Color
                m_expandedLines.Add(aLine)
            Next
        End If
    End Sub

    ''' <summary>
    ''' The 4-pixel gap matches the one in SetLocationLeft; a 50-pixel number label and a 200-pixel
    ''' expanded label give an inner width of 254.
    ''' </summary>
    Private Sub CalculateInnerWidthHorizontal()
        Dim totalWidth As Integer
        totalWidth += m_labels("number").Width
        totalWidth += 4
        totalWidth += m_labels("expanded").Width

        InnerWidth = totalWidth
        OuterWidth = totalWidth + ExerciseNumberingAreaWidth
    End Sub

    Private Sub CalculateInnerHeightHorizontal()
        InnerHeight = m_labels("expanded").Height
    End Sub

    ''' <summary>
    ''' Returns the width of whichever label holds the answer.
    ''' </summary>
    Public Overrides Function AcquireAnswerLabelWidth() As Integer
        If ValueSet.SolutionIsNumber Then Return m_labels("number").Width
        Return m_labels("expanded").Width
    End Function

    Public Function AcquireNumberLabelWidth() As Integer
        Return m_labels("number").Width
    End Function

    Public Overrides Sub SetLocationLeft(ByVal left As Integer, ByVal columnWidth As Integer)
        MyBase.SetLocationLeft(left, columnWidth)

        'calculate x locations & widths
        Dim curLeft As Integer = left + ExerciseNumberingAreaWidth

        m_labels("number").Left = curLeft
        ' With left 10, a 40-pixel numbering area and NumberLabelWidth 50, the number label starts
        ' at 50 and the expanded label at 104.
        curLeft += NumberLabelWidth + 4
        m_labels("expanded").Left = curLeft

        m_lines("numberLine").X1 = m_labels("number").Left
        m_lines("numberLine").X2 = m_labels("number").Left + NumberLabelWidth

        For Each expandedLine As XLine In m_expandedLines
            expandedLine.X1 = m_labels("expanded").Left()
            ' Each expanded line runs from the expanded label to the right edge of the column.
            expandedLine.X2 = left + columnWidth
        Next

    End Sub

    Public Overrides Sub SetLocationTop(ByVal top As Integer)
        MyBase.SetLocationTop(top)

        For Each aLabel As XLabel In m_labels
            ' Both labels share the exercise's top.
            aLabel.Top = Me.Top
        Next

        ' numberLine lies along the bottom edge of the number label.
        m_lines("numberLine").Y1 = m_labels("number").Top + m_labels("number").Height
        m_lines("numberLine").Y2 = m_labels("number").Top + m_labels("number").Height

        ' Spacing is 95% of the number label height, and the first line sits one gap below the
        ' top; a height of 20 gives a gap of 19 and lines at top+19, top+38 and so on.
        Dim lineGap As Integer = CType((m_labels("number").Height * 0.95), Integer)
        Dim curTop As Integer = top + lineGap

        For Each aLine As XLine In m_expandedLines
            aLine.Y1 = curTop
            aLine.Y2 = curTop
            curTop += lineGap
        Next

    End Sub

    ''' <summary>
    ''' Only the answer label is recoloured; other labels and lines keep their colour.
    ''' </summary>
    Public Overrides Sub ApplyKeyColorChange(ByVal keyColor As System.Drawing.Color)
        If ValueSet.SolutionIsNumber Then
            m_labels("number").Color = keyColor
        Else
            m_labels("expanded").Color = keyColor
        End If
    End Sub

    ''' <summary>
    ''' Returns True only when the dialog ends with OK and the text box is not empty; CDec throws on
    ''' text that is not numeric. Label text changes only when RefreshStructureFormat runs again.
    ''' </summary>
    Public Overrides Function Edit() As Boolean
        Using editor As New ExpandedNotationEditor()
        editor.GroupBox1.Text = Me.ExerciseNumber.Text
        editor.TextBox1.Text = CStr(ValueSet.Number)

        Dim dlgResult As System.Windows.Forms.DialogResult = editor.ShowDialog()
        If dlgResult = Windows.Forms.DialogResult.OK Then

            'if the content of the textbox is not empty, acquire and parse the new value
            If editor.TextBox1.Text <> String.Empty Then
                ValueSet.Number = CDec(editor.TextBox1.Text)

                'once the values have been parsed, the answer can be calculated
                ValueSet.CalculateSolution()
                Return True

            End If
        End If
        End Using

        Return False
    End Function

    Public Overrides Function AcquireFormattedSolution() As String
        Return ValueSet.Solution
    End Function

    ''' <summary>
    ''' numberLine is switched even when inactive, and Draw checks Active separately.
    ''' </summary>
    Public Overrides Sub SetAnswerLineVisibility(ByVal visible As Boolean)
        For Each aLine As XLine In m_lines
            aLine.Visible = visible
        Next
        For Each aLine As XLine In m_expandedLines
            aLine.Visible = visible
        Next
    End Sub

    Public Overrides Sub ApplyFontColorChange(ByVal newColor As System.Drawing.Color)
        For Each aLabel As XLabel In m_labels
            ' The answer label keeps the key colour.
            If aLabel.Key <> If(ValueSet.SolutionIsNumber, "number", "expanded") Then aLabel.Color = newColor
        Next
        ' Lines take the new colour whichever label is the answer.
        For Each aLine As XLine In m_lines
            aLine.Color = newColor
        Next
        For Each aLine As XLine In m_expandedLines
            aLine.Color = newColor
        Next
    End Sub

    ''' <summary>
    ''' The base class moves the exercise itself, and every label and both ends of every line shift
    ''' by the same amount.
    ''' </summary>
    Public Overrides Sub AdjustLocationLeft(ByVal leftAdjustment As Integer)
        MyBase.AdjustLocationLeft(leftAdjustment)

        Dim updateLabel As XLabel
        For Each aLabel As XLabel In m_labels
            updateLabel = aLabel
            updateLabel.Left = updateLabel.Left + leftAdjustment
        Next
        Dim updateLine As XLine
        For Each aLine As XLine In m_lines
            updateLine = aLine
            updateLine.X1 = updateLine.X1 + leftAdjustment
            updateLine = aLine
            updateLine.X2 = updateLine.X2 + leftAdjustment
        Next
        For Each aLine As XLine In m_expandedLines
            updateLine = aLine
            updateLine.X1 = updateLine.X1 + leftAdjustment
            updateLine = aLine
            updateLine.X2 = updateLine.X2 + leftAdjustment
        Next
    End Sub

    ''' <summary>
    ''' Mirrors AdjustLocationLeft on the vertical axis.
    ''' </summary>
    Public Overrides Sub AdjustLocationTop(ByVal topAdjustment As Integer)
        MyBase.AdjustLocationTop(topAdjustment)

        Dim updateLabel As XLabel
        For Each aLabel As XLabel In m_labels
            updateLabel = aLabel
            updateLabel.Top = updateLabel.Top + topAdjustment
        Next
        Dim updateLine As XLine
        For Each aLine As XLine In m_lines
            updateLine = aLine
            updateLine.Y1 = updateLine.Y1 + topAdjustment
            updateLine = aLine
            updateLine.Y2 = updateLine.Y2 + topAdjustment
        Next
        For Each aLine As XLine In m_expandedLines
            updateLine = aLine
            updateLine.Y1 = updateLine.Y1 + topAdjustment
            updateLine = aLine
            updateLine.Y2 = updateLine.Y2 + topAdjustment
        Next
    End Sub

    Public Overrides Function Clone() As Object
        ' MemberwiseClone copies field references, so each reference-type member is then replaced
        ' with the result of its own Clone.
        Dim cloneMe As ExpandedNotationExercise = CType(MemberwiseClone(), ExpandedNotationExercise)

        cloneMe.ValueSet = CType(ValueSet.Clone, ExpandedNotationValueSet)

        cloneMe.m_labels = CType(m_labels.Clone, XLabelCollection)
        cloneMe.m_lines = CType(m_lines.Clone, XLineCollection)
        cloneMe.m_expandedLines = CType(m_expandedLines.Clone, XLineCollection)

        cloneMe.ExerciseNumber = CType(ExerciseNumber.Clone, XLabel)

        Return cloneMe

    End Function

    Public Overrides Sub Draw(ByVal graphics As System.Drawing.Graphics, ByVal offsetLeft As Integer, ByVal offsetTop As Integer, ByVal zoom As Single, ByVal myStringFormat As System.Drawing.StringFormat, ByVal drawKey As Boolean)
        'draw the Exercise number label
        ExerciseNumber.Draw(graphics, offsetLeft, offsetTop, zoom, myStringFormat, drawKey)

        'determine whether the solution is "Number" or "Expanded" based
        Dim keyKeyName As String = String.Empty
        ' The answer label is picked by the same flag used for colouring.
        If ValueSet.SolutionIsNumber Then
            keyKeyName = "number"
        Else
            keyKeyName = "expanded"
        End If

        For Each aLabel As XLabel In m_labels
            If aLabel.Key = keyKeyName Then
                If drawKey Then aLabel.Draw(graphics, offsetLeft, offsetTop, zoom, myStringFormat, drawKey)
            Else
                aLabel.Draw(graphics, offsetLeft, offsetTop, zoom, myStringFormat, drawKey)
            End If
        Next
        For Each aLine As XLine In m_lines
            ' numberLine needs both Visible and Active; expanded lines only need Visible, since
            ' they exist only for an expanded answer.
            If aLine.Visible And aLine.Active Then aLine.Draw(graphics, offsetLeft, offsetTop, zoom)
        Next
        For Each aLine As XLine In m_expandedLines
            If aLine.Visible Then aLine.Draw(graphics, offsetLeft, offsetTop, zoom)
        Next
    End Sub

    Public Overrides Function WriteXml(ByVal writer As System.Xml.XmlTextWriter) As System.Xml.XmlTextWriter
        Return Nothing
    End Function

End Class
