' Models a worksheet exercise that compares two fractions. It holds their values in a
' FractionGroup, copies them into two fraction labels, and computes ">", "<" or "=" as the key,
' shown on an answer line between the fractions. CreateStructure must run before anything that
' looks up the "answer" label or "answerLine" by key. Layout then runs CalculateDimensions for
' sizes and SetLocationLeft/SetLocationTop for positions, and the Adjust methods shift every part
' together. Edit replaces the values through the editor dialog, then refreshes the labels and the
' solution.
Namespace Fractions
Public Class ComparingFractionsExercise
    Inherits Items.Exercise

    ''' <summary>
    ''' Keyed collections filled by CreateStructure. Other members reach their entries as "answer"
    ''' and "answerLine".
    ''' </summary>
    Private _labels As New Components.XLabelCollection
    Private _lines As New Components.XLineCollection
    Private _fraction1 As New Components.XFractionLabel
    Private _fraction2 As New Components.XFractionLabel
    Private _solution As String = String.Empty
    ''' <summary>
    ''' Stays Nothing after the default constructor until it is assigned. CalculateSolution,
    ''' UpdateValues, WriteXml, Edit and Clone all read it.
    ''' </summary>
    Private _fractionValueGroup As FractionGroup

    Public Property Fraction1() As Components.XFractionLabel
        Get
            Return _fraction1
        End Get
        Set(ByVal value As Components.XFractionLabel)
            _fraction1 = value
        End Set
    End Property

    Public Property Fraction2() As Components.XFractionLabel
        Get
            Return _fraction2
        End Get
        Set(ByVal value As Components.XFractionLabel)
            _fraction2 = value
        End Set
    End Property

    Public Property Solution() As String
        Get
            Return _solution
        End Get
        Set(ByVal value As String)
            _solution = value
        End Set
    End Property

    Public Property FractionValueGroup() As FractionGroup
        Get
            Return _fractionValueGroup
        End Get
        Set(ByVal value As FractionGroup)
            _fractionValueGroup = value
        End Set
    End Property

    Public Sub New()
        'Default constructor.
    End Sub

    ''' <summary>
    ''' Copies the values into the fraction labels but does not compute Solution. CalculateSolution
    ''' has to be called separately.
    ''' </summary>
    Public Sub New(ByVal fractionValueGroup As FractionGroup)
        Me.FractionValueGroup = fractionValueGroup
        Me.UpdateValues(fractionValueGroup)
    End Sub

    ''' <summary>
    ''' Clearing first means that calling this again still leaves exactly one answer label and one
    ''' answer line.
    ''' </summary>
    Public Overrides Sub CreateStructure()
        'clear all components structures:
        Me._labels.Clear()
        Me._lines.Clear()

        'answer
        Dim labelProto As New Components.XLabel
        Me._labels.Add(labelProto, "answer")
        Dim lineProto As New Components.XLine
        Me._lines.Add(lineProto, "answerLine")
    End Sub

    ''' <summary>
    ''' The answer text is copied from Solution, so CalculateSolution should run before this call,
    ''' otherwise the label gets an empty string. The answer uses keyColor, while the lines use the
    ''' ordinary color.
    ''' </summary>
    Public Sub RefreshStructureFormat(ByVal font As Font, ByVal reducedFont As Font, ByVal color As Color, ByVal keyColor As Color)
        Me.Fraction1.Update(font, reducedFont, color, keyColor)
        Me.Fraction2.Update(font, reducedFont, color, keyColor)

        'answer label text
        Me._labels("answer").Text = Me.Solution
        Me._labels("answer").Font = font
        Me._labels("answer").Color = keyColor
        Me._labels("answer").Alignment = StringAlignment.Center
        'answer line color
        For Each line As Components.XLine In Me._lines
            line.Color = color
        Next
    End Sub

    ''' <summary>
    ''' Uses the comparison operators of Fraction, with the first fraction on the left. If the first
    ''' is greater, the key reads "first &gt; second". When neither &gt; nor &lt; holds, the answer
    ''' is "=".
    ''' </summary>
    Public Overrides Sub CalculateSolution()
        'comparing
        Dim fractionProto1 As Fraction = Me.FractionValueGroup.Fractions(0)
        Dim fractionProto2 As Fraction = Me.FractionValueGroup.Fractions(1)
        If fractionProto1 > fractionProto2 Then
            Me.Solution = ">"
        ElseIf fractionProto1 < fractionProto2 Then
            Me.Solution = "<"
        Else
            Me.Solution = "="
        End If
    End Sub

    ''' <summary>
    ''' Reads only indexes 0 and 1, so the group needs at least two fractions.
    ''' </summary>
    Public Sub UpdateValues(ByVal fractionValueGroup As FractionGroup)
        'get values from current fraction group
        'fraction1
        Dim numerator As Integer = fractionValueGroup.Fractions(0).Numerator
        Dim denominator As Integer = fractionValueGroup.Fractions(0).Denominator
        Dim cardinalNumber As Integer = fractionValueGroup.Fractions(0).CardinalNumber
        Me.Fraction1.SetValues(numerator, denominator, cardinalNumber)

        'fraction2
        numerator = fractionValueGroup.Fractions(1).Numerator
        denominator = fractionValueGroup.Fractions(1).Denominator
        cardinalNumber = fractionValueGroup.Fractions(1).CardinalNumber
        Me.Fraction2.SetValues(numerator, denominator, cardinalNumber)
    End Sub

    ''' <summary>
    ''' Child components are measured before the totals, because the width and height calculations
    ''' read their sizes.
    ''' </summary>
    Public Overrides Sub CalculateDimensions()
        Me.Fraction1.CalculateDimensions()
        Me.Fraction2.CalculateDimensions()
        For Each label As Components.XLabel In Me._labels
            label.CalculateDimensions()
        Next
        Me.CalculateInnerWidthHorizontal()
        Me.CalculateInnerHeightHorizontal()
    End Sub

    ''' <summary>
    ''' The layout is fraction, 4-unit gap, answer, 4-unit gap, fraction. For example, widths 30, 10
    ''' and 40 give an inner width of 30+4+10+4+40 = 88. The outer width adds the exercise-numbering
    ''' area.
    ''' </summary>
    Private Sub CalculateInnerWidthHorizontal()
        Dim totalWidth As Integer
        'fraction 1
        totalWidth += Me.Fraction1.Width
        'spacer
        totalWidth += 4
        'answer
        totalWidth += Me._labels("answer").Width
        'spacer
        totalWidth += 4
        'fraction 2
        totalWidth += Me.Fraction2.Width
        'total
        Me.InnerWidth = totalWidth
        Me.OuterWidth = totalWidth + Me.ExerciseNumberingAreaWidth
    End Sub

    ''' <summary>
    ''' The height comes from the first fraction alone.
    ''' </summary>
    Private Sub CalculateInnerHeightHorizontal()
        Me.InnerHeight = Me.Fraction1.Height
    End Sub

    ''' <summary>
    ''' Repeats the 4-unit gaps of CalculateInnerWidthHorizontal, so dimensions must be calculated
    ''' first. For example, left 100, numbering width 20, first fraction width 30 and answer width
    ''' 10 put the first fraction at 120, the answer at 154 and the second fraction at 168. The
    ''' answer line spans exactly the answer label's width.
    ''' </summary>
    Public Overrides Sub SetLocationLeft(ByVal left As Integer, ByVal columnWidth As Integer)
        MyBase.SetLocationLeft(left, columnWidth)

        'fractions
        Dim incrementedLeft As Integer = left
        incrementedLeft += Me.ExerciseNumberingAreaWidth
        Me.Fraction1.SetHorizontalLeft(incrementedLeft)
        incrementedLeft += Me.Fraction1.Width + 4
        Me._labels("answer").Left = incrementedLeft
        incrementedLeft += Me._labels("answer").Width + 4
        Me.Fraction2.SetHorizontalLeft(incrementedLeft)

        'answerLine
        Me._lines("answerLine").X1 = Me._labels("answer").Left
        Me._lines("answerLine").X2 = Me._labels("answer").Left + Me._labels("answer").Width
    End Sub

    Public Overrides Sub SetLocationTop(ByVal top As Integer)
        MyBase.SetLocationTop(top)

        'fractions
        Me.Fraction1.SetLocationTop(top)
        Me.Fraction2.SetLocationTop(top)

        'answer label
        Dim topAdjusted As Integer = top + Me.Fraction1.Height \ 2 - Me._labels("answer").Height \ 2
        Me._labels("answer").Top = topAdjusted

        'answerLine
        Me._lines("answerLine").Y1 = Me._labels("answer").Top + Me._labels("answer").Height
        Me._lines("answerLine").Y2 = Me._labels("answer").Top + Me._labels("answer").Height
    End Sub

    ''' <summary>
    ''' Every fraction, label and line moves by the same amount, so their relative layout is kept.
    ''' </summary>
    Public Overrides Sub AdjustLocationLeft(ByVal leftAdjustment As Integer)
        MyBase.AdjustLocationLeft(leftAdjustment)
        'fractions
        Me.Fraction1.AdjustLocationLeft(leftAdjustment)
        Me.Fraction2.AdjustLocationLeft(leftAdjustment)
        'labels
        For Each label As Components.XLabel In Me._labels
            label.Left += leftAdjustment
        Next
        'lines
        For Each line As Components.XLine In Me._lines
            line.X1 += leftAdjustment
            line.X2 += leftAdjustment
        Next
    End Sub

    Public Overrides Sub AdjustLocationTop(ByVal topAdjustment As Integer)
        MyBase.AdjustLocationTop(topAdjustment)
        'fractions
        Me.Fraction1.AdjustLocationTop(topAdjustment)
        Me.Fraction2.AdjustLocationTop(topAdjustment)
        'labels
        For Each label As Components.XLabel In Me._labels
            label.Top += topAdjustment
        Next
        'lines
        For Each line As Components.XLine In Me._lines
            line.Y1 += topAdjustment
            line.Y2 += topAdjustment
        Next
    End Sub

    ''' <summary>
    ''' The answer label keeps its key color here; ApplyKeyColorChange sets that color instead.
    ''' </summary>
    Public Overrides Sub ApplyFontColorChange(ByVal newColor As Color)
        Me.Fraction1.SetColor(newColor)
        Me.Fraction2.SetColor(newColor)
        For Each line As Components.XLine In Me._lines
            line.Color = newColor
        Next
    End Sub

    ''' <summary>
    ''' Returns the larger of the two whole-part label widths; on a tie both values are equal
    ''' anyway.
    ''' </summary>
    Public Function AcquireMaxWholeNumberWidth() As Integer
        Dim width1 As Integer = Me.Fraction1.CardinalNumber.Width
        Dim width2 As Integer = Me.Fraction2.CardinalNumber.Width
        If width1 > width2 Then
            Return width1
        Else
            Return width2
        End If
    End Function

    ''' <summary>
    ''' On a tie the first fraction's width is returned.
    ''' </summary>
    Public Function AcquireMaxFractionWidth() As Integer
        Dim width1 As Integer = Me.Fraction1.MaxFractionWidth()
        Dim width2 As Integer = Me.Fraction2.MaxFractionWidth()
        If width1 >= width2 Then
            Return width1
        Else
            Return width2
        End If
    End Function

    ''' <summary>
    ''' New Integer is 0, so this always returns zero.
    ''' </summary>
    Public Overrides Function AcquireAnswerLabelWidth() As Integer
        Dim width As New Integer
        Return width
    End Function

    Public Overrides Sub SetAnswerLineVisibility(ByVal visible As Boolean)
        Me._lines("answerLine").Visible = visible
    End Sub

    Public Overrides Sub ApplyKeyColorChange(ByVal keyColor As System.Drawing.Color)
        Me._labels("answer").Color = keyColor
    End Sub

    ''' <summary>
    ''' The answer label is drawn only when drawKey is True, so a worksheet without the key shows
    ''' just the lines. Lines are passed to Draw in either case.
    ''' </summary>
    Public Overrides Sub Draw(ByVal graphics As System.Drawing.Graphics, ByVal offsetLeft As Integer, ByVal offsetTop As Integer, ByVal zoom As Single, ByVal myStringFormat As System.Drawing.StringFormat, ByVal drawKey As Boolean)
        Me.ExerciseNumber.Draw(graphics, offsetLeft, offsetTop, zoom, myStringFormat, drawKey)
        Me.Fraction1.Draw(graphics, offsetLeft, offsetTop, zoom, myStringFormat, drawKey)
        Me.Fraction2.Draw(graphics, offsetLeft, offsetTop, zoom, myStringFormat, drawKey)
        For Each label As Components.XLabel In Me._labels
            If label.Key = "answer" Then
                If drawKey = True Then
                    label.Draw(graphics, offsetLeft, offsetTop, zoom, myStringFormat, drawKey)
                End If
            Else
                label.Draw(graphics, offsetLeft, offsetTop, zoom, myStringFormat, drawKey)
            End If
        Next
        For Each line As Components.XLine In Me._lines
            line.Draw(graphics, offsetLeft, offsetTop, zoom)
        Next
    End Sub

    Public Overrides Function AcquireFormattedSolution() As String
        Return Me.Solution
    End Function

    ''' <summary>
    ''' Writes one "exercise" element with each fraction's XML nested inside it, in list order,
    ''' keeping whatever writer each fraction returns. A Nothing writer writes nothing and returns
    ''' Nothing.
    ''' </summary>
    Public Overrides Function WriteXml(ByVal writer As System.Xml.XmlTextWriter) As System.Xml.XmlTextWriter

        If writer IsNot Nothing Then
            'begin exercise element.
            writer.WriteStartElement("exercise")

            'iterate items
            For index As Integer = 0 To Me.FractionValueGroup.Fractions.Count - 1
                writer = Me.FractionValueGroup.Fractions(index).WriteXml(writer)
            Next

            'end exercise element.
            writer.WriteEndElement()

            Return writer
        Else
            Return Nothing
        End If

    End Function

    Public Overrides Function Edit() As Boolean
        ' The dialog's group box caption shows this exercise's number text.
        Using editor As New ZallaLor.MathResourceStudio5.Fractions.ComparingFractionsEditor()
        editor.GroupBox1.Text = ExerciseNumber.Text
        editor.Setup(Me.FractionValueGroup)
        Dim editorResult As DialogResult = editor.ShowDialog()
        ' Returns True only on OK, after the new values are copied into the labels and the
        ' solution is recalculated. A cancelled dialog leaves everything unchanged.
        If editorResult = Windows.Forms.DialogResult.OK Then
            'cast out the new Values.
            Me.FractionValueGroup = editor.AcquireEditedValues()
            Me.UpdateValues(Me.FractionValueGroup)
            Me.CalculateSolution()
            Return True
        Else
            Return False
        End If
        End Using
    End Function

    Public Overrides Function Clone() As Object
        ' MemberwiseClone copies only references, so each reference-type member below is replaced
        ' with its own Clone. Without this the copy would share its value group, labels and lines
        ' with this exercise. _solution is an immutable String, so it can stay shared.
        Dim e As ComparingFractionsExercise = CType(Me.MemberwiseClone(), ComparingFractionsExercise)
        e.FractionValueGroup = CType(Me.FractionValueGroup.Clone(), FractionGroup)
        e.Fraction1 = CType(Me.Fraction1.Clone(), Components.XFractionLabel)
        e.Fraction2 = CType(Me.Fraction2.Clone(), Components.XFractionLabel)
        e._labels = CType(Me._labels.Clone(), Components.XLabelCollection)
        e._lines = CType(Me._lines.Clone(), Components.XLineCollection)
        e.ExerciseNumber = CType(Me.ExerciseNumber.Clone(), Components.XLabel)
        Return e
    End Function

End Class
End Namespace
