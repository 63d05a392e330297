' Lays out and draws one exercise that pairs a percent, shown as a fraction followed by a percent
' sign, with its decimal equivalent. The exercise reads either "fraction % = decimal" or "decimal
' = fraction %". ValueSet.PercentToDecimal picks the direction and so which side is the answer:
' that side takes the key color and is drawn only when a key is requested. The expected call order
' is CreateStructure, which builds the keyed labels and answer line, then RefreshStructureFormat
' for text, fonts and colors, then CalculateDimensions, and then SetLocationLeft and
' SetLocationTop. The Adjust methods shift everything already placed, and Edit rewrites the value
' set and refreshes the fraction display.
Imports System.Xml
Imports System.Xml.XPath
Imports ZallaLor.MathResourceStudio5.Fractions
Imports ZallaLor.MathResourceStudio5.Components
Imports ZallaLor.MathResourceStudio5.Items
Imports ZallaLor.MathResourceStudio5.MyMath.Utilities

Public Class PercentDecimalsExercise
    Inherits Exercise

#Region "Declarations"
    ''' <summary>
    ''' Keyed by "decimal", "equals" and "percent"; CreateStructure fills it, and the other methods
    ''' index these keys, so CreateStructure has to run before them.
    ''' </summary>
    Private m_labels As New XLabelCollection
    ''' <summary>
    ''' Holds the single "answerLine", which runs along the bottom of the fraction display under the
    ''' answer side.
    ''' </summary>
    Private m_lines As New XLineCollection
    ''' <summary>
    ''' Shows ValueSet.Percent as a fraction; its numbers come from UpdateValues and its fonts and
    ''' colors from RefreshStructureFormat.
    ''' </summary>
    Private m_fractionDisplay As New XFractionLabel

    Friend Property ValueSet() As PercentDecimalsValueSet = New PercentDecimalsValueSet
#End Region

#Region "Constructors"
    ''' <summary>
    ''' Copies the value set's Percent into the fraction display at once, so a value set whose
    ''' Percent is Nothing makes UpdateValues throw ArgumentNullException.
    ''' </summary>
    Sub New(ByVal valueSet As PercentDecimalsValueSet)
        Me.ValueSet = valueSet
        UpdateValues(valueSet.Percent)
    End Sub
#End Region

#Region "Create Structure"
    ''' <summary>
    ''' Both collections are cleared first, so repeated calls rebuild from empty collections instead
    ''' of adding to the old entries.
    ''' </summary>
    Public Overrides Sub CreateStructure()
        m_lines.Clear()
        m_labels.Clear()

        ' Labels
        Dim label As XLabel

        label = New XLabel
        m_labels.Add(label, "decimal")

        label = New XLabel
        m_labels.Add(label, "equals")

        label = New XLabel
        m_labels.Add(label, "percent")

        ' Lines
        Dim line As XLine

        line = New XLine
        m_lines.Add(line, "answerLine")
    End Sub

    ''' <summary>
    ''' The decimal label's text is taken from the value set only here, so after the value set
    ''' changes this must run again before the new decimal appears. The equals sign always uses the
    ''' plain color.
    ''' </summary>
    Public Sub RefreshStructureFormat(ByVal font As Drawing.Font, ByVal reducedFont As Drawing.Font, ByVal color As Drawing.Color, ByVal keyColor As Drawing.Color)
        m_labels("decimal").Text = ValueSet.AcquireDecimalSolution()
        m_labels("decimal").Font = font
        m_labels("decimal").Alignment = Drawing.StringAlignment.Near

        m_labels("equals").Text = My.Resources.SymbolEquivalent
        m_labels("equals").Font = font
        m_labels("equals").Alignment = Drawing.StringAlignment.Center
        m_labels("equals").Color = color

        m_labels("percent").Text = "%"
        m_labels("percent").Font = font
        m_labels("percent").Alignment = Drawing.StringAlignment.Near

        ' The answer side takes keyColor: the decimal in percent-to-decimal mode, otherwise the
        ' fraction and the percent sign together.
        If ValueSet.PercentToDecimal Then
            m_fractionDisplay.Update(font, reducedFont, color, keyColor)
            m_labels("percent").Color = color
            m_labels("decimal").Color = keyColor
        Else
            m_fractionDisplay.Update(font, reducedFont, keyColor, keyColor)
            m_labels("percent").Color = keyColor
            m_labels("decimal").Color = color
        End If

        ' Lines
        For Each line As XLine In m_lines
            line.Color = color
        Next
    End Sub
#End Region

#Region "Update Values"
    ''' <summary>
    ''' Passes numerator, denominator and cardinal number to the fraction display; the decimal label
    ''' text is left unchanged.
    ''' </summary>
    Public Sub UpdateValues(ByVal fraction As Fraction)
        If fraction Is Nothing Then
            Throw New ArgumentNullException("fraction")
        End If
        Dim num As Integer = fraction.Numerator
        Dim dem As Integer = fraction.Denominator
        Dim card As Integer = fraction.CardinalNumber
        m_fractionDisplay.SetValues(num, dem, card)
    End Sub
#End Region

#Region "Calculate Dimensions"
    ''' <summary>
    ''' Every child is measured first, because the width and height sums below read their Width and
    ''' Height.
    ''' </summary>
    Public Overrides Sub CalculateDimensions()
        m_fractionDisplay.CalculateDimensions()
        For Each label As XLabel In m_labels
            label.CalculateDimensions()
        Next
        CalculateInnerWidthHorizontal()
        CalculateInnerHeightHorizontal()
    End Sub

    ''' <summary>
    ''' Sums the parts with 2-pixel gaps. For example, fraction 40, percent 12, equals 10 and
    ''' decimal 30 give 2+40+2+12+10+2+30 = 98 for InnerWidth, and OuterWidth adds the numbering
    ''' area to that.
    ''' </summary>
    Private Sub CalculateInnerWidthHorizontal()
        Dim width As Integer
        width += 2
        width += m_fractionDisplay.Width
        width += 2
        width += m_labels("percent").Width
        width += m_labels("equals").Width
        width += 2
        width += m_labels("decimal").Width

        InnerWidth = width
        OuterWidth = width + ExerciseNumberingAreaWidth
    End Sub

    Private Sub CalculateInnerHeightHorizontal()
        ' Height follows the fraction alone; SetLocationTop centers the single-line labels on it.
        InnerHeight = m_fractionDisplay.Height
    End Sub
#End Region

#Region "Coordinates"
    ''' <summary>
    ''' Content starts past the numbering area plus 2 pixels, so left 10 with a numbering width of
    ''' 20 puts the first element at 32. The direction flag then chooses the left-to-right order of
    ''' the elements.
    ''' </summary>
    Public Overrides Sub SetLocationLeft(ByVal left As Integer, ByVal columnWidth As Integer)
        MyBase.SetLocationLeft(left, columnWidth)

        Dim incrementedLeft As Integer = left
        incrementedLeft += ExerciseNumberingAreaWidth
        incrementedLeft += 2

        If ValueSet.PercentToDecimal Then
            SetLocationLeftFractionToDecimal(incrementedLeft, columnWidth)
        Else
            SetLocationLeftDecimalToFraction(incrementedLeft, columnWidth)
        End If
    End Sub

    Private Sub SetLocationLeftFractionToDecimal(ByVal incrementedLeft As Integer, ByVal columnWidth As Integer)
        m_fractionDisplay.SetHorizontalLeft(incrementedLeft)
        ' Placing the percent sign at the fraction's width minus 2 tucks it 2 pixels into the
        ' fraction's box.
        incrementedLeft += m_fractionDisplay.Width - 2
        m_labels("percent").Left = incrementedLeft

        incrementedLeft += m_labels("percent").Width + 2
        m_labels("equals").Left = incrementedLeft

        incrementedLeft += m_labels("equals").Width + 2
        m_labels("decimal").Left = incrementedLeft

        ' The answer line starts at the decimal's left edge and runs to the column's right edge,
        ' which is the exercise Left plus columnWidth.
        m_lines("answerLine").X1 = incrementedLeft
        m_lines("answerLine").X2 = Left + columnWidth
    End Sub

    Private Sub SetLocationLeftDecimalToFraction(ByVal incrementedLeft As Integer, ByVal columnWidth As Integer)
        m_labels("decimal").Left = incrementedLeft

        incrementedLeft += m_labels("decimal").Width + 2
        m_labels("equals").Left = incrementedLeft

        incrementedLeft += m_labels("equals").Width + 2
        m_fractionDisplay.SetHorizontalLeft(incrementedLeft)

        ' In this direction the fraction is the answer, so the line starts under the fraction
        ' instead.
        m_lines("answerLine").X1 = incrementedLeft
        m_lines("answerLine").X2 = Left + columnWidth

        incrementedLeft += m_fractionDisplay.Width - 2
        m_labels("percent").Left = incrementedLeft
    End Sub

    Public Overrides Sub SetLocationTop(ByVal top As Integer)
        MyBase.SetLocationTop(top)
        m_fractionDisplay.SetLocationTop(top)

        ' Centers the equals sign on the fraction using integer division. Top 100, fraction height
        ' 40 and equals height 16 give 100 + 20 - 8 = 112, and the percent and decimal labels
        ' reuse this top.
        Dim equalsSignTop = top + m_fractionDisplay.Height \ 2 - m_labels("equals").Height \ 2
        m_labels("equals").Top = equalsSignTop

        m_labels("percent").Top = equalsSignTop
        m_labels("decimal").Top = equalsSignTop

        ' Both ends sit on the fraction's bottom edge, which keeps the line horizontal.
        m_lines("answerLine").Y1 = m_fractionDisplay.Top + m_fractionDisplay.Height
        m_lines("answerLine").Y2 = m_fractionDisplay.Top + m_fractionDisplay.Height
    End Sub

    ''' <summary>
    ''' Moves every child by the same amount, including both line ends, so the relative layout from
    ''' SetLocationLeft is kept.
    ''' </summary>
    Public Overrides Sub AdjustLocationLeft(ByVal leftAdjustment As Integer)
        MyBase.AdjustLocationLeft(leftAdjustment)

        ' FractionDisplay
        m_fractionDisplay.AdjustLocationLeft(leftAdjustment)

        ' Labels
        For Each label As XLabel In m_labels
            label.Left += leftAdjustment
        Next

        ' Lines
        For Each line As XLine In m_lines
            line.X1 += leftAdjustment
            line.X2 += leftAdjustment
        Next
    End Sub

    ''' <summary>
    ''' Applies the vertical shift the same way, moving both Y ends of each line.
    ''' </summary>
    Public Overrides Sub AdjustLocationTop(ByVal topAdjustment As Integer)
        MyBase.AdjustLocationTop(topAdjustment)

        ' FractionDisplay
        m_fractionDisplay.AdjustLocationTop(topAdjustment)

        ' Labels
        For Each label As XLabel In m_labels
            label.Top += topAdjustment
        Next

        ' Lines
        For Each line As XLine In m_lines
            line.Y1 += topAdjustment
            line.Y2 += topAdjustment
        Next
    End Sub
#End Region

#Region "Apply Changes"
    ''' <summary>
    ''' Recolors only the non-answer side, the equals sign and the lines; the answer side keeps its
    ''' key color, which ApplyKeyColorChange handles.
    ''' </summary>
    Public Overrides Sub ApplyFontColorChange(ByVal newColor As Drawing.Color)
        If ValueSet.PercentToDecimal Then
            m_fractionDisplay.SetColor(newColor)
            m_labels("percent").Color = newColor
        Else
            m_labels("decimal").Color = newColor
        End If
        m_labels("equals").Color = newColor

        ' Lines
        For Each line As XLine In m_lines
            line.Color = newColor
        Next
    End Sub

    Public Overrides Sub SetAnswerLineVisibility(ByVal visible As Boolean)
        m_lines("answerLine").Visible = visible
    End Sub

    ''' <summary>
    ''' Counterpart of ApplyFontColorChange: recolors only the answer side for the current
    ''' direction.
    ''' </summary>
    Public Overrides Sub ApplyKeyColorChange(ByVal keyColor As Color)
        If ValueSet.PercentToDecimal Then
            m_labels("decimal").Color = keyColor
        Else
            m_fractionDisplay.SetColor(keyColor)
            m_labels("percent").Color = keyColor

        End If
    End Sub
#End Region

#Region "Draw"
    ''' <summary>
    ''' In percent-to-decimal mode, the fraction and percent sign are always drawn and the decimal
    ''' only with drawKey. In the other mode, the decimal is always drawn and the fraction and
    ''' percent sign only with drawKey.
    ''' </summary>
    Public Overrides Sub Draw(ByVal graphics As Drawing.Graphics, ByVal offsetLeft As Integer, ByVal offsetTop As Integer, ByVal zoom As Single, ByVal myStringFormat As Drawing.StringFormat, ByVal drawKey As Boolean)
        ' Exercise Number
        ExerciseNumber.Draw(graphics, offsetLeft, offsetTop, zoom, myStringFormat, drawKey)

    If ValueSet.PercentToDecimal Then
      m_fractionDisplay.draw(graphics, offsetLeft, offsetTop, zoom, myStringFormat, drawKey)
      If drawKey Then m_labels("decimal").draw(graphics, offsetLeft, offsetTop, zoom, myStringFormat, drawKey)
    Else
      m_labels("decimal").draw(graphics, offsetLeft, offsetTop, zoom, myStringFormat, drawKey)
      If drawKey Then m_fractionDisplay.draw(graphics, offsetLeft, offsetTop, zoom, myStringFormat, drawKey)
    End If
    ' The equals sign is drawn in both directions, whether or not drawKey is set.
    m_labels("equals").draw(graphics, offsetLeft, offsetTop, zoom, myStringFormat, drawKey)
    If ValueSet.PercentToDecimal Then
      m_labels("percent").draw(graphics, offsetLeft, offsetTop, zoom, myStringFormat, drawKey)
    Else
      If drawKey Then m_labels("percent").draw(graphics, offsetLeft, offsetTop, zoom, myStringFormat, drawKey)
        End If

        ' Lines
        For Each line As XLine In m_lines
            line.Draw(graphics, offsetLeft, offsetTop, zoom)
        Next
    End Sub
#End Region

#Region "Formatted Solution"
    Public Overrides Function AcquireFormattedSolution() As String
        ' Delegates to the value set, so the returned text follows the current direction.
        Return ValueSet.AcquireFormattedSolution
    End Function
#End Region

#Region "Exercise Edit"
    ''' <summary>
    ''' Returns True only when the dialog is accepted. The decimal label text and the measured sizes
    ''' still reflect the old value until RefreshStructureFormat and the dimension and location
    ''' passes run again.
    ''' </summary>
    Public Overrides Function Edit() As Boolean
        Using editor As New PercentDecimalsEditor
        editor.GroupBox1.Text = ExerciseNumber.Text
        editor.Setup(ValueSet.Percent)

        Dim result As DialogResult = editor.ShowDialog
        If result = DialogResult.OK Then
            ' Apply changes to main exercise
            ValueSet.Percent = editor.AcquireEditedValues
            ' DecimalValue is recomputed from the new Percent before the fraction display is
            ' refreshed, so the two stay consistent.
            ValueSet.CalculateSolution()
            UpdateValues(ValueSet.Percent)
            Return True
        End If
        End Using
        Return False
    End Function
#End Region

#Region "Clone"
    Public Overrides Function Clone() As Object
        ' MemberwiseClone copies references, so the drawable parts are replaced with their own
        ' clones and moving or recoloring the copy leaves the original alone. The ValueSet
        ' reference is copied as is, so both exercises refer to the same value set.
        Dim clonedExercise As PercentDecimalsExercise = DirectCast(MyBase.MemberwiseClone(), PercentDecimalsExercise)

        clonedExercise.m_fractionDisplay = CType(m_fractionDisplay.Clone, XFractionLabel)
        clonedExercise.m_labels = CType(m_labels.Clone, XLabelCollection)
        clonedExercise.m_lines = CType(m_lines.Clone, XLineCollection)
        clonedExercise.ExerciseNumber = CType(ExerciseNumber.Clone, XLabel)

        Return clonedExercise
    End Function
#End Region

#Region "XML"
    Public Overrides Function WriteXml(ByVal writer As XmlTextWriter) As XmlTextWriter
        Return Nothing
    End Function
#End Region


End Class
