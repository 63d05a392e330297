' Lays out, draws, edits, copies and saves one exercise: a fraction, an equals sign, and the
' reduced fraction sitting on an answer line. CreateStructure must run before the other members,
' because formatting, layout and drawing look up the equals label and the answer line by the keys
' it adds. CalculateSolution fills Solution from a normalized copy of Fraction.
' CalculateDimensions measures every part before SetLocationLeft and SetLocationTop place them in
' one row, and the Adjust methods later shift them all together. Solution is drawn only when
' drawKey is true; the other parts are drawn either way.
Imports System.Xml

Namespace Fractions
    Public Class SimplifyingFractionsExercise
        Inherits Items.Exercise

#Region " Structure Components "

        ''' <summary>
        ''' These collections are keyed by "equals" and "answerLine"; any lookup by those keys needs
        ''' CreateStructure to have run.
        ''' </summary>
        Dim _labels As New Components.XLabelCollection() ' equals
        Dim _lines As New Components.XLineCollection() 'answer line

        ''' <summary>
        ''' FractionDisplay shows the fraction as given, and Solution shows its reduced form.
        ''' </summary>
        Public Property FractionDisplay As New Components.XFractionLabel()

        Public Property Solution As New Components.XFractionLabel()

#End Region

#Region " Exercise Components "

        Public Property Fraction As Fraction

#End Region

#Region " Constructor "

        ''' <summary>
        ''' Fraction stays Nothing here and must be assigned before CalculateSolution, WriteXml,
        ''' Edit or Clone use it.
        ''' </summary>
        Public Sub New()
        End Sub

        Public Sub New(fraction As Fraction)
            Me.Fraction = fraction
            ' Only the display is filled here; Solution stays empty until CalculateSolution is
            ' called.
            UpdateValues(fraction)
        End Sub

#End Region

#Region " Component Construction "

        Public Overrides Sub CreateStructure()
            ' The collections are cleared first, so calling this again rebuilds the parts instead
            ' of adding duplicate keys.
            _lines.Clear()
            _labels.Clear()

            'EQUALS
            Dim label As New Components.XLabel
            _labels.Add(label, "equals")

            'ANSWER LINE
            Dim line As New Components.XLine
            _lines.Add(line, "answerLine")
        End Sub

        Public Sub RefreshStructureFormat(font As Font, reducedFont As Font, color As Color, keyColor As Color)
            FractionDisplay.Update(font, reducedFont, color, keyColor)
            ' Solution receives keyColor for both colour arguments, so the whole answer is drawn
            ' in the key colour.
            Solution.Update(font, reducedFont, keyColor, keyColor)

            _labels("equals").Text = My.Resources.SymbolEquivalent
            _labels("equals").Font = font
            _labels("equals").Color = color
            _labels("equals").Alignment = StringAlignment.Center

            ' Lines take the ordinary colour, not the key colour.
            For Each ln As Components.XLine In _lines
                ln.Color = color
            Next
        End Sub

        Public Overrides Sub CalculateSolution()
            ' Normalizing a clone leaves Fraction, and the display built from it, unreduced.
            Dim reduced As Fraction = CType(Fraction.Clone, Fraction)
            reduced.Normalize(True)
            Solution.SetValues(reduced.Numerator, reduced.Denominator, reduced.CardinalNumber)
        End Sub

        Public Sub UpdateValues(fraction As Fraction)
            If fraction Is Nothing Then Throw New ArgumentNullException("fraction")

            Dim numerator As Integer = fraction.Numerator
            Dim denominator As Integer = fraction.Denominator
            Dim cardinalNumber As Integer = fraction.CardinalNumber

            FractionDisplay.SetValues(numerator, denominator, cardinalNumber)
        End Sub

#End Region

#Region " Dimension Calculation "

        ''' <summary>
        ''' Each part is measured before the sums below, because those sums read the measured widths
        ''' and heights.
        ''' </summary>
        Public Overrides Sub CalculateDimensions()
            FractionDisplay.CalculateDimensions()
            Solution.CalculateDimensions()

            For Each label As Components.XLabel In _labels
                label.CalculateDimensions()
            Next

            CalculateInnerWidthHorizontal()
            CalculateInnerHeightHorizontal()
        End Sub

        ''' <summary>
        ''' With a display width of 40, an equals width of 10 and a solution width of 30, InnerWidth
        ''' is 40 + 2 + 10 + 2 + 30 = 84. OuterWidth then adds the numbering area.
        ''' </summary>
        Private Sub CalculateInnerWidthHorizontal()
            'NUMBERS
            Dim _innerWidth As Integer = Nothing
            _innerWidth = _innerWidth + FractionDisplay.Width
            _innerWidth = _innerWidth + 2

            'EQUALS
            _innerWidth = _innerWidth + _labels("equals").Width
            _innerWidth = _innerWidth + 2

            'SOLUTION
            _innerWidth = _innerWidth + Solution.Width

            'ASSIGN
            InnerWidth = _innerWidth
            OuterWidth = _innerWidth + ExerciseNumberingAreaWidth
        End Sub

        Private Sub CalculateInnerHeightHorizontal()
            ' The row height follows FractionDisplay alone; Solution's height is not included.
            InnerHeight = FractionDisplay.Height
        End Sub

#End Region

#Region " Location Assignment "

        ''' <summary>
        ''' Using the widths 40 and 10 with left 100 and a numbering area of 20: the display starts
        ''' at 120, the equals sign at 162 and the solution at 174, which is also where the answer
        ''' line starts.
        ''' </summary>
        Public Overrides Sub SetLocationLeft(left As Integer, columnWidth As Integer)
            MyBase.SetLocationLeft(left, columnWidth)

            Dim position As Integer
            'NUMBERS
            position = left
            position = position + ExerciseNumberingAreaWidth
            FractionDisplay.SetHorizontalLeft(position)

            'EQUALS
            position = position + FractionDisplay.Width + 2
            _labels("equals").Left = position

            'SOLUTION
            position = position + _labels("equals").Width + 2
            Solution.SetHorizontalLeft(position)

            'ANSWERLINE
            _lines("answerLine").X1 = position
            ' The answer line runs to the right edge of the column, so columnWidth sets its
            ' length.
            _lines("answerLine").X2 = left + columnWidth
        End Sub

        ''' <summary>
        ''' The display and the solution share one top, and the equals sign is centred on the
        ''' display; with top 50, display height 40 and label height 12, the label's top is 70 - 6 =
        ''' 64.
        ''' </summary>
        Public Overrides Sub SetLocationTop(top As Integer)
            MyBase.SetLocationTop(top)

            'NUMBERS
            FractionDisplay.SetLocationTop(top)
            Solution.SetLocationTop(top)

            'EQUALS
            Dim fractionMiddleY As Integer = top + (FractionDisplay.Height \ 2)
            Dim equalsY As Integer = fractionMiddleY - (_labels("equals").Height \ 2)
            _labels("equals").Top = equalsY

            'ANSWERLINE
            _lines("answerLine").Y1 = Solution.Top + Solution.Height + 1
            _lines("answerLine").Y2 = Solution.Top + Solution.Height + 1
        End Sub

#End Region

#Region " Location Adjustment "

        ''' <summary>
        ''' Every part moves by the same amount, and both line endpoints move, so the relative
        ''' layout is kept.
        ''' </summary>
        Public Overrides Sub AdjustLocationLeft(leftAdjustment As Integer)
            MyBase.AdjustLocationLeft(leftAdjustment)

            'NUMBERS
            FractionDisplay.AdjustLocationLeft(leftAdjustment)
            Solution.AdjustLocationLeft(leftAdjustment)

            'LABELS AND LINES
            For Each label As Components.XLabel In _labels
                label.Left = label.Left + leftAdjustment
            Next

            For Each line As Components.XLine In _lines
                line.X1 = line.X1 + leftAdjustment
                line.X2 = line.X2 + leftAdjustment
            Next
        End Sub

        Public Overrides Sub AdjustLocationTop(topAdjustment As Integer)
            MyBase.AdjustLocationTop(topAdjustment)

            'NUMBERS
            FractionDisplay.AdjustLocationTop(topAdjustment)
            Solution.AdjustLocationTop(topAdjustment)

            'LABELS AND LINES
            For Each label As Components.XLabel In _labels
                label.Top = label.Top + topAdjustment
            Next

            For Each line As Components.XLine In _lines
                line.Y1 = line.Y1 + topAdjustment
                line.Y2 = line.Y2 + topAdjustment
            Next
        End Sub

#End Region

#Region " Format Assignment "

        ''' <summary>
        ''' Solution is left out here, so it keeps the key colour set through ApplyKeyColorChange.
        ''' </summary>
        Public Overrides Sub ApplyFontColorChange(newColor As Color)
            FractionDisplay.SetColor(newColor)

            For Each label As Components.XLabel In _labels
                label.Color = newColor
            Next

            For Each line As Components.XLine In _lines
                line.Color = newColor
            Next
        End Sub

        Public Overrides Sub ApplyKeyColorChange(keyColor As Color)
            Solution.SetColor(keyColor)
        End Sub

#End Region

#Region " Format Query "

        ''' <summary>
        ''' Returns the larger of the two whole-number widths; when they are equal, either value is
        ''' the same.
        ''' </summary>
        Public Function AcquireMaxWholeNumberWidth() As Integer
            Dim problem As Integer = FractionDisplay.CardinalNumber.Width
            Dim solutionWidth As Integer = Me.Solution.CardinalNumber.Width

            If problem > solutionWidth Then
                Return problem
            Else
                Return solutionWidth
            End If
        End Function

        Public Function AcquireMaxFractionWidth() As Integer
            Dim problem As Integer = FractionDisplay.MaxFractionWidth()
            Dim solutionWidth As Integer = Me.Solution.MaxFractionWidth()

            If problem >= solutionWidth Then
                Return problem
            Else
                Return solutionWidth
            End If
        End Function

        ''' <summary>
        ''' Always returns 0, the default Integer value.
        ''' </summary>
        Public Overrides Function AcquireAnswerLabelWidth() As Integer
            Dim _answerLabelWidth As Integer = Nothing
            Return _answerLabelWidth
        End Function

#End Region

#Region " Theme Assignment "

        Public Overrides Sub SetAnswerLineVisibility(visible As Boolean)
            _lines("answerLine").Visible = visible
        End Sub

#End Region

#Region " Drawing "

        ''' <summary>
        ''' The exercise number, display, equals sign and answer line are drawn every time; drawKey
        ''' only decides whether Solution is drawn.
        ''' </summary>
        Public Overrides Sub Draw(graphics As System.Drawing.Graphics, offsetLeft As Integer, offsetTop As Integer, zoom As Single, myStringFormat As System.Drawing.StringFormat, drawKey As Boolean)
            ExerciseNumber.Draw(graphics, offsetLeft, offsetTop, zoom, myStringFormat, drawKey)

            FractionDisplay.Draw(graphics, offsetLeft, offsetTop, zoom, myStringFormat, drawKey)
            If drawKey = True Then
                Solution.Draw(graphics, offsetLeft, offsetTop, zoom, myStringFormat, drawKey)
            End If

            For Each label As Components.XLabel In _labels
                label.Draw(graphics, offsetLeft, offsetTop, zoom, myStringFormat, drawKey)
            Next

            For Each line As Components.XLine In _lines
                line.Draw(graphics, offsetLeft, offsetTop, zoom)
            Next
        End Sub

#End Region

#Region " Solutions "

        Public Overrides Function AcquireFormattedSolution() As String
            Return Solution.ToString()
        End Function

#End Region

#Region " XML Serialization "

        ''' <summary>
        ''' A Nothing writer returns Nothing without writing. Otherwise the Fraction's XML is
        ''' wrapped in an exercise element, and the writer it returns is used from then on.
        ''' </summary>
        Public Overrides Function WriteXml(writer As XmlTextWriter) As XmlTextWriter
            If writer Is Nothing Then Return Nothing

            writer.WriteStartElement("exercise")

            writer = Fraction.WriteXml(writer)

            writer.WriteEndElement()
            Return writer
        End Function

#End Region

#Region " Editing "

        ''' <summary>
        ''' The dialog opens with the exercise number and the current Fraction. On OK, Fraction is
        ''' replaced, the display is refilled and the solution is recalculated. Dimensions and
        ''' locations are not recalculated here.
        ''' </summary>
        Public Overrides Function Edit() As Boolean
            Using editor As New SimplifyingFractionsEditor

            editor.GroupBox1.Text = ExerciseNumber.Text
            editor.Setup(Fraction)

            Dim result As DialogResult = editor.ShowDialog()

            If result = Windows.Forms.DialogResult.OK Then
                Fraction = editor.AcquireEditedValues()
                UpdateValues(Fraction)
                CalculateSolution()

                Return True
            Else
                Return False
            End If
            End Using
        End Function

#End Region

#Region " Duplication "

        ''' <summary>
        ''' MemberwiseClone copies references only, so each mutable part, including the keyed
        ''' collections and the exercise number, is replaced with its own clone; otherwise, editing
        ''' or moving the copy would change the original.
        ''' </summary>
        Public Overrides Function Clone() As Object
            Dim copy As SimplifyingFractionsExercise = CType(MemberwiseClone(), SimplifyingFractionsExercise)

            copy.Fraction = CType(Fraction.Clone, Fraction)
            copy.FractionDisplay = CType(FractionDisplay.Clone(), Components.XFractionLabel)
            copy.Solution = CType(Solution.Clone(), Components.XFractionLabel)

            copy._labels = CType(_labels.Clone(), Components.XLabelCollection)
            copy._lines = CType(_lines.Clone, Components.XLineCollection)

            copy.ExerciseNumber = CType(ExerciseNumber.Clone(), Components.XLabel)

            Return copy
        End Function

#End Region

    End Class
End Namespace
