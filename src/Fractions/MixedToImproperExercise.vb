' Builds one worksheet exercise that converts a mixed number to an improper fraction or, when the
' value set's MixedToImproper flag is False, the other way round. The constructor copies the value
' set's fraction and fills the mixed display, and CalculateSolution then derives the improper
' display from that copy. Layout runs in steps: CreateStructure makes the equals label and answer
' line, CalculateDimensions measures every part, and SetLocationLeft and SetLocationTop place
' them, after which the Adjust methods shift all parts by one offset. The flag picks which side is
' the question and which is the key for colouring, drawing and the formatted solution.
Namespace Fractions
Public Class MixedToImproperExercise
    Inherits ZallaLor.MathResourceStudio5.Items.Exercise

    ''' <summary>
    ''' Read for its MixedToImproper flag, which every direction-dependent method checks; Clone
    ''' keeps this same reference in the copy.
    ''' </summary>
    Private _valueSet As New MixedToImproperValueSet

    Private _labels As New Components.XLabelCollection 'just 1 label required ("equals")
    Private _lines As New Components.XLineCollection 'just 1 line required ("answer line")
    Private _mixedNumberDisplay As New Components.XFractionLabel
    Private _improperFractionDisplay As New Components.XFractionLabel
    ''' <summary>
    ''' The exercise's own fraction, separate from the value set's, so Edit can replace it without
    ''' touching the set.
    ''' </summary>
    Private _mixedNumber As Fraction

#Region "Properties"

    Public Property MixedNumberDisplay() As Components.XFractionLabel
        Get
            Return _mixedNumberDisplay
        End Get
        Set(ByVal value As Components.XFractionLabel)
            _mixedNumberDisplay = value
        End Set
    End Property

    Public Property ImproperFractionDisplay() As Components.XFractionLabel
        Get
            Return _improperFractionDisplay
        End Get
        Set(ByVal value As Components.XFractionLabel)
            _improperFractionDisplay = value
        End Set
    End Property

    Public Property MixedNumber() As Fraction
        Get
            Return _mixedNumber
        End Get
        Set(ByVal value As Fraction)
            _mixedNumber = value
        End Set
    End Property

    ''' <summary>
    ''' Lets the set point a shuffled copy back at its value set. MixedNumber is left as it is.
    ''' </summary>
    Friend Property ValueSet() As MixedToImproperValueSet
        Get
            Return _valueSet
        End Get
        Set(ByVal value As MixedToImproperValueSet)
            _valueSet = value
        End Set
    End Property

#End Region

    Public Sub New()

    End Sub 'end sub - New

    ''' <summary>
    ''' Rejects a null set, then fills only the mixed display; the improper display stays empty
    ''' until CalculateSolution runs.
    ''' </summary>
    Public Sub New(ByVal valueSet As MixedToImproperValueSet)
        MyBase.New()
        If valueSet Is Nothing Then Throw New ArgumentNullException("valueSet")
        _valueSet = valueSet
        Dim mixedNumerator, mixedDenominator, mixedCardinal As Integer
        mixedNumerator = valueSet.MixedNumber.Numerator
        mixedDenominator = valueSet.MixedNumber.Denominator
        mixedCardinal = valueSet.MixedNumber.CardinalNumber
        Me.MixedNumberDisplay.SetValues(mixedNumerator, mixedDenominator, mixedCardinal)
        ' A clone is stored so later edits to MixedNumber do not reach valueSet.MixedNumber.
        Me.MixedNumber = CType(valueSet.MixedNumber.Clone, Fraction)
    End Sub 'end sub - New

    ''' <summary>
    ''' Clearing first means repeated calls still leave exactly one label and one line, under the
    ''' keys "equals" and "answerLine" that the other methods look up.
    ''' </summary>
    Public Overrides Sub CreateStructure()
        Me._lines.Clear()
        Me._labels.Clear()

        Dim label As New Components.XLabel
        Me._labels.Add(label, "equals")

        Dim line As New Components.XLine
        Me._lines.Add(line, "answerLine")
    End Sub 'end sub - CreateStructure

    ''' <summary>
    ''' The answer side gets keyColor for both of its colour arguments, while the question side gets
    ''' the normal colour with keyColor as its second colour; the flag decides which display is
    ''' which.
    ''' </summary>
    Public Sub RefreshStructureFormat(ByVal font As Font, ByVal reducedFont As Font, ByVal color As Color, ByVal keyColor As Color)
        If _valueSet.MixedToImproper Then
            Me.MixedNumberDisplay.Update(font, reducedFont, color, keyColor)
            Me.ImproperFractionDisplay.Update(font, reducedFont, keyColor, keyColor)
        Else
            Me.MixedNumberDisplay.Update(font, reducedFont, keyColor, keyColor)
            Me.ImproperFractionDisplay.Update(font, reducedFont, color, keyColor)
        End If

        ' Fails with a missing key if CreateStructure has not run, since the label is found by
        ' name.
        Me._labels("equals").Text = My.Resources.SymbolEquivalent
        Me._labels("equals").Font = font
        Me._labels("equals").Color = color
        Me._labels("equals").Alignment = StringAlignment.Center

        For Each line As Components.XLine In Me._lines
            line.Color = color
        Next

    End Sub 'end sub - RefreshStructureFormat

    ''' <summary>
    ''' Folds the whole number into the numerator over the same denominator; for example 2 3/4 gives
    ''' 2 * 4 + 3 = 11, so the improper display shows 11/4 with a whole number of 0.
    ''' </summary>
    Public Overrides Sub CalculateSolution()
        Dim improperNumerator, denominator, cardinalNumber As Integer
        improperNumerator = Me.MixedNumber.Numerator
        denominator = Me.MixedNumber.Denominator
        cardinalNumber = Me.MixedNumber.CardinalNumber
        improperNumerator = (cardinalNumber * denominator) + improperNumerator
        denominator = denominator
        cardinalNumber = 0
        Me.ImproperFractionDisplay.SetValues(improperNumerator, denominator, cardinalNumber)
    End Sub 'end sub - CalculateSolution

    ''' <summary>
    ''' Refreshes only the mixed display; callers must run CalculateSolution afterwards for the
    ''' improper display to match, as Edit does.
    ''' </summary>
    Public Sub UpdateValues(ByVal mixedNumber As Fraction)
        If mixedNumber Is Nothing Then Throw New ArgumentNullException("mixed number")
        Me.MixedNumberDisplay.SetValues(mixedNumber.Numerator, mixedNumber.Denominator, mixedNumber.CardinalNumber)
    End Sub 'end sub - UpdateValues

    ''' <summary>
    ''' Every part is measured before the widths are summed, because the inner width and height read
    ''' the parts' Width and Height.
    ''' </summary>
    Public Overrides Sub CalculateDimensions()
        Me.MixedNumberDisplay.CalculateDimensions()
        Me.ImproperFractionDisplay.CalculateDimensions()
        For Each label As Components.XLabel In Me._labels
            label.CalculateDimensions()
        Next
        Me.CalculateInnerWidthHorizontal()
        Me.CalculateInnerHeightHorizontal()
    End Sub 'end sub - CalculateDimensions

    ''' <summary>
    ''' Sums both displays and the label with a 2-unit gap on each side of the label; for widths 30,
    ''' 10 and 25 this gives 30 + 2 + 10 + 2 + 25 = 69, and the outer width adds the numbering area
    ''' plus another 2.
    ''' </summary>
    Private Sub CalculateInnerWidthHorizontal()
        Dim width As Integer
        width = width + Me.MixedNumberDisplay.Width
        width = width + 2
        width = width + _labels("equals").Width
        width = width + 2
        width = width + Me.ImproperFractionDisplay.Width
        Me.InnerWidth = width
        Me.OuterWidth = width + Me.ExerciseNumberingAreaWidth + 2
    End Sub 'end sub - CalculateInnerWidthHorizontal

    Private Sub CalculateInnerHeightHorizontal()
        ' Only the mixed display's height is used, as both displays share the same top.
        Me.InnerHeight = Me.MixedNumberDisplay.Height
    End Sub

    ''' <summary>
    ''' The base call comes first, and the helpers then read Me.Left to end the answer line at the
    ''' column's right edge.
    ''' </summary>
    Public Overrides Sub SetLocationLeft(ByVal left As Integer, ByVal columnWidth As Integer)
        MyBase.SetLocationLeft(left, columnWidth)
        Dim incrementedLeft As Integer
        incrementedLeft = left
        incrementedLeft = incrementedLeft + Me.ExerciseNumberingAreaWidth
        ' Parts start after the numbering area plus a 2-unit gap, the same gap
        ' CalculateInnerWidthHorizontal adds to the outer width.
        incrementedLeft = incrementedLeft + 2
        If _valueSet.MixedToImproper Then
            SetLocationLeftMixedToImproper(incrementedLeft, columnWidth)
        Else
            SetLocationLeftImproperToMixed(incrementedLeft, columnWidth)
        End If

    End Sub 'end sub - SetLocationLeft

    ''' <summary>
    ''' Lays out mixed number, then equals, then improper fraction, left to right, and starts the
    ''' answer line under the improper fraction, which is the key in this direction.
    ''' </summary>
    Private Sub SetLocationLeftMixedToImproper(ByVal incrementedLeft As Integer, ByVal columnWidth As Integer)
        Me.MixedNumberDisplay.SetHorizontalLeft(incrementedLeft)
        incrementedLeft = incrementedLeft + Me.MixedNumberDisplay.Width
        incrementedLeft = incrementedLeft + 2
        Me._labels("equals").Left = incrementedLeft
        incrementedLeft = incrementedLeft + _labels("equals").Width
        incrementedLeft = incrementedLeft + 2
        Me.ImproperFractionDisplay.SetHorizontalLeft(incrementedLeft)
        'set answer line dimension
        Me._lines("answerLine").X1 = incrementedLeft
        Me._lines("answerLine").X2 = Me.Left + columnWidth
    End Sub

    ''' <summary>
    ''' Mirror of the mixed-to-improper layout: the improper fraction comes first and the answer
    ''' line starts under the mixed number.
    ''' </summary>
    Private Sub SetLocationLeftImproperToMixed(ByVal incrementedLeft As Integer, ByVal columnWidth As Integer)
        Me.ImproperFractionDisplay.SetHorizontalLeft(incrementedLeft)
        incrementedLeft = incrementedLeft + Me.ImproperFractionDisplay.Width
        incrementedLeft = incrementedLeft + 2
        Me._labels("equals").Left = incrementedLeft
        incrementedLeft = incrementedLeft + _labels("equals").Width
        incrementedLeft = incrementedLeft + 2
        Me.MixedNumberDisplay.SetHorizontalLeft(incrementedLeft)
        'set answer line dimension
        Me._lines("answerLine").X1 = incrementedLeft
        Me._lines("answerLine").X2 = Me.Left + columnWidth
    End Sub

    Public Overrides Sub SetLocationTop(ByVal top As Integer)
        MyBase.SetLocationTop(top)
        MixedNumberDisplay.SetLocationTop(top)
        ImproperFractionDisplay.SetLocationTop(top)
        Dim equalTop As Integer
        ' Centres the label on the mixed display; with top 100, display height 40 and label height
        ' 14 it gives 100 + 20 - 7 = 113, using integer division.
        equalTop = top + MixedNumberDisplay.Height \ 2 - _labels("equals").Height \ 2
        _labels("equals").Top = equalTop
        ' The answer line sits 1 unit below the bottom of the improper display; both displays
        ' share the same top.
        _lines("answerLine").Y1 = ImproperFractionDisplay.Top + ImproperFractionDisplay.Height + 1
        _lines("answerLine").Y2 = ImproperFractionDisplay.Top + ImproperFractionDisplay.Height + 1
    End Sub 'end sub - SetLocationTop

    ''' <summary>
    ''' Shifts every part by the same amount, so the spacing set by SetLocationLeft is kept.
    ''' </summary>
    Public Overrides Sub AdjustLocationLeft(ByVal leftAdjustment As Integer)
        MyBase.AdjustLocationLeft(leftAdjustment)
        MixedNumberDisplay.AdjustLocationLeft(leftAdjustment)
        ImproperFractionDisplay.AdjustLocationLeft(leftAdjustment)
        For Each label As Components.XLabel In _labels
            label.Left += leftAdjustment
        Next
        For Each line As Components.XLine In _lines
            line.X1 += leftAdjustment
            line.X2 += leftAdjustment
        Next
    End Sub

    ''' <summary>
    ''' The vertical counterpart of AdjustLocationLeft: all parts, including both line ends, move
    ''' together.
    ''' </summary>
    Public Overrides Sub AdjustLocationTop(ByVal topAdjustment As Integer)
        MyBase.AdjustLocationTop(topAdjustment)
        MixedNumberDisplay.AdjustLocationTop(topAdjustment)
        ImproperFractionDisplay.AdjustLocationTop(topAdjustment)

        For Each label As Components.XLabel In _labels
            label.Top += topAdjustment
        Next
        For Each line As Components.XLine In _lines
            line.Y1 += topAdjustment
            line.Y2 += topAdjustment
        Next
    End Sub

    ''' <summary>
    ''' Recolours only the question side plus the label and lines; the answer side keeps its key
    ''' colour, which ApplyKeyColorChange handles.
    ''' </summary>
    Public Overrides Sub ApplyFontColorChange(ByVal newColor As Color)
        If _valueSet.MixedToImproper Then
            MixedNumberDisplay.SetColor(newColor)
        Else
            ImproperFractionDisplay.SetColor(newColor)
        End If
        For Each label As Components.XLabel In _labels
            label.Color = newColor
        Next
        For Each line As Components.XLine In _lines
            line.Color = newColor
        Next
    End Sub

    ''' <summary>
    ''' Returns the wider whole-number part of the two displays; on a tie the improper width is
    ''' returned, which is the same value.
    ''' </summary>
    Public Function AcquireMaxWholeNumberWidth() As Integer
        Dim mixedWidth As Integer = MixedNumberDisplay.CardinalNumber.Width
        Dim improperWidth As Integer = ImproperFractionDisplay.CardinalNumber.Width
        If mixedWidth > improperWidth Then
            Return mixedWidth
        Else
            Return improperWidth
        End If
    End Function

    ''' <summary>
    ''' Returns the wider fraction part of the two displays, taking the mixed width on a tie.
    ''' </summary>
    Public Function AcquireMaxFractionWidth() As Integer
        Dim mixedWidth As Integer = MixedNumberDisplay.MaxFractionWidth()
        Dim improperWidth As Integer = ImproperFractionDisplay.MaxFractionWidth()
        If mixedWidth >= improperWidth Then
            Return mixedWidth
        Else
            Return improperWidth
        End If

    End Function

    Public Overrides Function AcquireAnswerLabelWidth() As Integer
        Dim answerWidth As Integer
        Return answerWidth

    End Function

    ''' <summary>
    ''' Looks the line up by name, so CreateStructure must have run.
    ''' </summary>
    Public Overrides Sub SetAnswerLineVisibility(ByVal visible As Boolean)
        Me._lines("answerLine").Visible = visible
    End Sub

    Public Overrides Sub ApplyKeyColorChange(ByVal keyColor As System.Drawing.Color)
        If _valueSet.MixedToImproper Then
            ImproperFractionDisplay.SetColor(keyColor)
        Else
            MixedNumberDisplay.SetColor(keyColor)
        End If
    End Sub

    ''' <summary>
    ''' The exercise number and the question side are always drawn, but the answer side only when
    ''' drawKey is True; the label and answer line are drawn in both cases.
    ''' </summary>
    Public Overrides Sub Draw(ByVal graphics As System.Drawing.Graphics, ByVal offsetLeft As Integer, ByVal offsetTop As Integer, ByVal zoom As Single, ByVal myStringFormat As System.Drawing.StringFormat, ByVal drawKey As Boolean)
        Me.ExerciseNumber.Draw(graphics, offsetLeft, offsetTop, zoom, myStringFormat, drawKey)
        If _valueSet.MixedToImproper Then
            Me.MixedNumberDisplay.Draw(graphics, offsetLeft, offsetTop, zoom, myStringFormat, drawKey)
            If drawKey Then Me.ImproperFractionDisplay.Draw(graphics, offsetLeft, offsetTop, zoom, myStringFormat, drawKey)
        Else
            Me.ImproperFractionDisplay.Draw(graphics, offsetLeft, offsetTop, zoom, myStringFormat, drawKey)
            If drawKey Then Me.MixedNumberDisplay.Draw(graphics, offsetLeft, offsetTop, zoom, myStringFormat, drawKey)
        End If
        For Each label As Components.XLabel In Me._labels
            label.Draw(graphics, offsetLeft, offsetTop, zoom, myStringFormat, drawKey)
        Next
        For Each line As Components.XLine In Me._lines
            line.Draw(graphics, offsetLeft, offsetTop, zoom)
        Next
    End Sub 'end sub - Draw

    ''' <summary>
    ''' Returns the text of whichever display is the answer in the current direction.
    ''' </summary>
    Public Overrides Function AcquireFormattedSolution() As String
        If Me._valueSet.MixedToImproper Then
            Return ImproperFractionDisplay.ToString
        End If
        Return MixedNumberDisplay.ToString
    End Function

    ''' <summary>
    ''' Only MixedNumber is written inside the "exercise" element; the MixedToImproper flag is not
    ''' part of it. A null writer is passed back unchanged.
    ''' </summary>
    Public Overrides Function WriteXml(ByVal writer As System.Xml.XmlTextWriter) As System.Xml.XmlTextWriter
        If Not writer Is Nothing Then
            writer.WriteStartElement("exercise")
            writer = MixedNumber.WriteXml(writer)
            writer.WriteEndElement()
        End If
        Return writer
    End Function

    ''' <summary>
    ''' Returns True only when the dialog ends with OK; in that case the edited fraction replaces
    ''' MixedNumber, the mixed display is refreshed and the improper display is recomputed. The
    ''' editor is disposed on both paths.
    ''' </summary>
    Public Overrides Function Edit() As Boolean
        Dim noCancel As Boolean
        Dim editor As New MixedToImproperEditor
        editor.GroupBox1.Text = Me.ExerciseNumber.Text
        editor.Setup(Me.MixedNumber)
        Dim result As DialogResult = editor.ShowDialog()
        If result = DialogResult.OK Then
            Me.MixedNumber = editor.AcquireEditedValues()
            Me.UpdateValues(Me.MixedNumber)
            Me.CalculateSolution()
            noCancel = True
        End If
        editor.Dispose()
        Return noCancel
    End Function


    ''' <returns>returns a clone of this MixedToImproperExercise</returns>
    Public Overrides Function Clone() As Object
        ' MemberwiseClone shares every reference, so each mutable part is replaced by its own
        ' clone below; _valueSet is not replaced and stays shared with the original.
        Dim mixed As MixedToImproperExercise = CType(Me.MemberwiseClone, MixedToImproperExercise)
        mixed.MixedNumber = CType(MixedNumber.Clone, Fraction)
        mixed.MixedNumberDisplay = CType(MixedNumberDisplay.Clone, Components.XFractionLabel)
        mixed.ImproperFractionDisplay = CType(ImproperFractionDisplay.Clone, Components.XFractionLabel)
        mixed._labels = CType(_labels.Clone, Components.XLabelCollection)
        mixed._lines = CType(_lines.Clone, Components.XLineCollection)
        mixed.ExerciseNumber = CType(ExerciseNumber.Clone, Components.XLabel)
        Return mixed
    End Function

End Class 'end class - MixedToImproperExercise
End Namespace
