' Lays out and draws a fraction exercise made of two fraction labels, an operand label and a
' solution. It stacks them in one vertical column over a divider line, or sets them in a single
' row with an equals label. CreateStructure builds the keyed labels and lines for the current
' orientation. CalculateDimensions then sizes every part and sets InnerWidth, InnerHeight and
' OuterWidth. SetLocationLeft and SetLocationTop place the parts from those sizes, so that order
' has to be kept. The Adjust methods shift parts already placed, and Draw paints them, showing the
' solution only when drawing the key.
Imports ZallaLor.MathResourceStudio5.Components
Imports ZallaLor.MathResourceStudio5.Enumerations
Imports ZallaLor.MathResourceStudio5.Items

Imports System.Drawing
Imports ZallaLor.MathResourceStudio5.Fractions

Public MustInherit Class FractionExercise
    Inherits Exercise

    ''' <summary>
    ''' Keyed labels and lines; the keys used are "operand", "equals", "divider" and "answerLine",
    ''' and which ones exist depends on the orientation passed to CreateStructure.
    ''' </summary>
    Private _lines As XLineCollection = New XLineCollection()
    Private _labels As XLabelCollection = New XLabelCollection()
    Private _fraction1 As XFractionLabel = New XFractionLabel()
    Private _fraction2 As XFractionLabel = New XFractionLabel()
    Private _solution As XFractionLabel = New XFractionLabel()
    ''' <summary>
    ''' Holds the fraction values this exercise was built from; WriteXml and Clone both read it, so
    ''' it must be set before either is called.
    ''' </summary>
    Private _fractionValueGroup As FractionGroup
    ''' <summary>
    ''' Both answer-format flags start True and are overwritten from the exercise set's settings
    ''' before each solution calculation.
    ''' </summary>
    Private _answerInLowestTerms As Boolean = True
    Private _answerAsMixedNumber As Boolean = True

    ''' <summary>
    ''' Subclasses apply the normal font, a reduced font, the text color and the key color to their
    ''' parts here.
    ''' </summary>
    Public MustOverride Overloads Sub RefreshStructureFormat(ByVal font As Font, ByVal reducedFont As Font, ByVal color As Color, ByVal keyColor As Color)

    Public ReadOnly Property Lines() As XLineCollection
        Get
            Return _lines
        End Get
    End Property

    Public ReadOnly Property Labels() As XLabelCollection
        Get
            Return _labels
        End Get
    End Property

    Public Property Fraction1() As XFractionLabel
        Get
            Return _fraction1
        End Get
        Set(ByVal Value As XFractionLabel)
            _fraction1 = Value
        End Set
    End Property

    Public Property Fraction2() As XFractionLabel
        Get
            Return _fraction2
        End Get
        Set(ByVal Value As XFractionLabel)
            _fraction2 = Value
        End Set
    End Property

    Public Property Solution() As XFractionLabel
        Get
            Return _solution
        End Get
        Set(ByVal Value As XFractionLabel)
            _solution = Value
        End Set
    End Property

    Public Property FractionValueGroup() As FractionGroup
        Get
            Return _fractionValueGroup
        End Get
        Set(ByVal Value As FractionGroup)
            _fractionValueGroup = Value
        End Set
    End Property

    Public Property AnswerInLowestTerms() As Boolean
        Get
            Return _answerInLowestTerms
        End Get
        Set(ByVal Value As Boolean)
            _answerInLowestTerms = Value
        End Set
    End Property

    Public Property AnswerAsMixedNumber() As Boolean
        Get
            Return _answerAsMixedNumber
        End Get
        Set(ByVal Value As Boolean)
            _answerAsMixedNumber = Value
        End Set
    End Property

    ''' <summary>
    ''' Copies the first two fractions of the group into the two operand labels, so the group needs
    ''' at least two fractions; FractionValueGroup itself is not changed here.
    ''' </summary>
    Public Sub UpdateValues(ByVal fractionValueGroup As FractionGroup)
        Fraction1.SetValues(fractionValueGroup.Fractions(0))
        Fraction2.SetValues(fractionValueGroup.Fractions(1))
    End Sub

    'Begin Create Structure
    Public Overrides Sub CreateStructure(ByVal orientation As OrientationEnumeration)
        ' The orientation is stored first because every later layout method branches on
        ' Me.Orientation rather than on a parameter.
        Me.Orientation = orientation

        ' Both collections are emptied before rebuilding, so calling this again, for example after
        ' an orientation change, never leaves duplicate or stale keyed parts.
        Me.Labels.Clear()
        Me.Lines.Clear()

        If Me.Orientation = OrientationEnumeration.Vertical Then
            CreateNewStructureVertical()
        Else
            CreateNewStructureHorizontal()
        End If
    End Sub

    ''' <summary>
    ''' The vertical form has an operand label, a divider under the second fraction and an answer
    ''' line under the solution, but no equals label.
    ''' </summary>
    Private Sub CreateNewStructureVertical()
        'Create an operand label
        Dim operandLabel As XLabel = New XLabel()
        Me.Labels.Add(operandLabel, "operand")

        'Make a line below the fraction to show that it is divided
        Dim line As XLine = New XLine()
        Me.Lines.Add(line, "divider")

        'Add a line for the solution
        line = New XLine()
        Me.Lines.Add(line, "answerLine")
    End Sub

    ''' <summary>
    ''' The horizontal form has operand and equals labels and an answer line, but no divider, so
    ''' vertical-only code must not run with this structure.
    ''' </summary>
    Private Sub CreateNewStructureHorizontal()
        'Create an operand label
        Dim operandLabel As XLabel = New XLabel()
        Me.Labels.Add(operandLabel, "operand")

        'Create an equals label
        Dim equalsLabel As XLabel = New XLabel()
        Me.Labels.Add(equalsLabel, "equals")

        'Add a line for the solution
        Dim line As XLine = New XLine()
        Me.Lines.Add(line, "answerLine")
    End Sub

    'End Create Structure

    'Begin Changes to Structure
    'Calculate Width & Height
    Public Overrides Sub CalculateDimensions()
        ' The parts are sized first because the inner width and height below are sums of these
        ' sizes.
        Me.Fraction1.CalculateDimensions()
        Me.Fraction2.CalculateDimensions()
        Me.Solution.CalculateDimensions()

        For Each aLabel As XLabel In Me.Labels
            aLabel.CalculateDimensions()
        Next

        If Me.Orientation = OrientationEnumeration.Vertical Then
            CalculateInnerWidthVertical()
            CalculateInnerHeightVertical()
        Else
            CalculateInnerWidthHorizontal()
            CalculateInnerHeightHorizontal()
        End If
    End Sub

    'Begin Calculate Dimensions
    Private Sub CalculateInnerWidthVertical()
        'Begin calculating width
        Dim vwidth As Integer = 0

        'Maximum Width of Whole Number
        vwidth += AcquireMaxWholeNumberWidth()
        ' All three fractions share one column when stacked, so the widest whole-number part and
        ' the widest fraction part each set the column width.
        vwidth += AcquireMaxFractionWidth()

        'Label width
        vwidth += Me.Labels("operand").Width

        'Operand Spacer
        vwidth += OperandSpacer

        ' OuterWidth adds the numbering area on the left, which the location methods skip over in
        ' the same way.
        Me.InnerWidth = vwidth
        Me.OuterWidth = vwidth + Me.ExerciseNumberingAreaWidth
    End Sub

    Private Sub CalculateInnerWidthHorizontal()
        'Begin calculating width
        Dim hwidth As Integer

        'Fraction width
        hwidth += Fraction1.Width
        ' A fixed 2-unit gap separates each part in the row; with widths 30, 10, 30, 10 and 40 the
        ' total is 30+2+10+2+30+2+10+2+40 = 128.
        hwidth += 2
        hwidth += Labels("operand").Width
        hwidth += 2
        hwidth += Fraction2.Width
        hwidth += 2
        hwidth += Labels("equals").Width
        hwidth += 2
        hwidth += Solution.Width

        Me.InnerWidth = hwidth
        Me.OuterWidth = hwidth + Me.ExerciseNumberingAreaWidth
    End Sub

    Private Sub CalculateInnerHeightVertical()
        'Begin calculating height
        Dim vheight As Integer = 0

        vheight += Fraction1.Height
        vheight += Fraction2.Height
        vheight += Solution.Height

        Me.InnerHeight = vheight
    End Sub

    ''' <summary>
    ''' In a row the height is taken from the solution alone, and SetLocationTopHorizontal centres
    ''' the labels on that same height.
    ''' </summary>
    Private Sub CalculateInnerHeightHorizontal()
        Me.InnerHeight = Me.Solution.Height
    End Sub

    'End Calculate Dimensions

    'Begin Change Location
    'Change Location:  Start with Left
    Public Overrides Sub SetLocationLeft(ByVal left As Integer, ByVal columnWidth As Integer)
        ' The base class places its own parts first; the branch must match the structure
        ' CreateStructure built, because each path looks parts up by key.
        MyBase.SetLocationLeft(left, columnWidth)

        If Me.Orientation = OrientationEnumeration.Vertical Then
            SetLocationLeftVertical(left)
        Else
            SetLocationLeftHorizontal(left, columnWidth)
        End If
    End Sub

    ''' <summary>
    ''' Depends on InnerWidth from CalculateDimensions, since both lines span from the start of the
    ''' exercise area to InnerWidth past it.
    ''' </summary>
    Private Sub SetLocationLeftVertical(ByVal left As Integer)
        Dim localLeft As Integer = left
        Dim totWidth As Integer
        Dim fracLeft As Integer

        'Begin Set Locations
        localLeft += Me.ExerciseNumberingAreaWidth

        'Operand label
        Me.Labels("operand").Left = localLeft

        'Add in operand width and spacer width
        fracLeft = localLeft + Me.Labels("operand").Width + Me.OperandSpacer

        'Add in Whole number width for left of fraction
        fracLeft += AcquireMaxWholeNumberWidth()

        'Add half the fraction width for the centerpoint.
        totWidth = (fracLeft + (AcquireMaxFractionWidth() \ 2))
        ' Each fraction gets the shared left edge and the column centre point. For left 100,
        ' numbering 20, operand 10, spacer 5 and whole part 12, fracLeft is 147; with a widest
        ' fraction of 30 the centre is 147 + 30 \ 2 = 162.
        Me.Fraction1.SetVerticalLeft(fracLeft, totWidth)
        Me.Fraction2.SetVerticalLeft(fracLeft, totWidth)
        Me.Solution.SetVerticalLeft(fracLeft, totWidth)

        'Reset divider line
        Me.Lines("divider").X1 = localLeft
        Me.Lines("divider").X2 = localLeft + Me.InnerWidth

        'Reset answerline
        Me.Lines("answerLine").X1 = localLeft
        Me.Lines("answerLine").X2 = localLeft + Me.InnerWidth
    End Sub

    ''' <summary>
    ''' Walks localLeft across the row, placing each part and then advancing by its width plus the
    ''' 2-unit gap, in the same order as CalculateInnerWidthHorizontal.
    ''' </summary>
    Private Sub SetLocationLeftHorizontal(ByVal left As Integer, ByVal columnWidth As Integer)
        Dim localLeft As Integer = left

        'Add numbering width to left to start.
        localLeft += Me.ExerciseNumberingAreaWidth

        Me.Fraction1.SetHorizontalLeft(localLeft)
        localLeft += Me.Fraction1.Width
        localLeft += 2

        'Operand label
        Labels("operand").Left = localLeft
        localLeft += Labels("operand").Width
        localLeft += 2

        Me.Fraction2.SetHorizontalLeft(localLeft)
        localLeft += Me.Fraction2.Width
        localLeft += 2

        'Equals label
        Labels("equals").Left = localLeft
        localLeft += Labels("equals").Width
        localLeft += 2

        Me.Solution.SetHorizontalLeft(localLeft)

        'Reset answerline
        Me.Lines("answerLine").X1 = localLeft
        ' The answer line starts at the solution's left but runs to the right edge of the column,
        ' not to the end of the solution.
        Me.Lines("answerLine").X2 = left + columnWidth
    End Sub

    'Change Location:  Change Top
    Public Overrides Sub SetLocationTop(ByVal top As Integer)
        MyBase.SetLocationTop(top)

        If Me.Orientation = OrientationEnumeration.Vertical Then
            SetLocationTopVertical(top)
        Else
            SetLocationTopHorizontal(top)
        End If
    End Sub

    ''' <summary>
    ''' Each part is placed below the previous one, so Fraction1 must be placed before Fraction2 and
    ''' Fraction2 before the solution.
    ''' </summary>
    Private Sub SetLocationTopVertical(ByVal top As Integer)
        Me.Fraction1.SetLocationTop(top)
        Me.Fraction2.SetLocationTop(Me.Fraction1.Top + Me.Fraction1.Height)

        'divider line
        Me.Lines("divider").Y1 = Me.Fraction2.Top + Me.Fraction2.Height
        Me.Lines("divider").Y2 = Me.Fraction2.Top + Me.Fraction2.Height

        'Solution
        Me.Solution.SetLocationTop(Me.Fraction2.Top + Me.Fraction2.Height)

        'Answerline
        Me.Lines("answerLine").Y1 = Me.Solution.Top + Me.Solution.Height
        Me.Lines("answerLine").Y2 = Me.Solution.Top + Me.Solution.Height

        ' Centres the operand label vertically on Fraction2's own divider line, which
        ' SetLocationTop on Fraction2 has just positioned.
        Me.Labels("operand").Top = Me.Fraction2.DividerLine.Y1 - (Me.Labels("operand").Height \ 2)
    End Sub

    Private Sub SetLocationTopHorizontal(ByVal top As Integer)
        Me.Fraction1.SetLocationTop(top)
        Me.Fraction2.SetLocationTop(top)
        Me.Solution.SetLocationTop(top)

        'Find appropriate top for labels -- all labels should have same height
        Dim labelTop As Integer = top + (Me.Solution.Height \ 2) - (Labels("operand").Height \ 2)

        'operand
        Labels("operand").Top = labelTop
        'equals
        Labels("equals").Top = labelTop

        'answerline
        Me.Lines("answerLine").Y1 = Me.Solution.Top + Me.Solution.Height
        Me.Lines("answerLine").Y2 = Me.Solution.Top + Me.Solution.Height
    End Sub

    'End Change Location

    'Begin Moving
    Public Overrides Sub AdjustLocationLeft(ByVal leftAdjustment As Integer)
        ' Shifts parts that were already placed by the same amount, without redoing the layout;
        ' lines move at both endpoints so their length is kept.
        MyBase.AdjustLocationLeft(leftAdjustment)

        'Adjust all locations left
        Me.Fraction1.AdjustLocationLeft(leftAdjustment)
        Me.Fraction2.AdjustLocationLeft(leftAdjustment)
        Me.Solution.AdjustLocationLeft(leftAdjustment)

        For Each aLabel As XLabel In Labels
            aLabel.Left += leftAdjustment
        Next

        For Each aLine As XLine In Lines
            aLine.X1 += leftAdjustment
            aLine.X2 += leftAdjustment
        Next
    End Sub

    Public Overrides Sub AdjustLocationTop(ByVal topAdjustment As Integer)
        MyBase.AdjustLocationTop(topAdjustment)

        'Adjust all locations top
        Me.Fraction1.AdjustLocationTop(topAdjustment)
        Me.Fraction2.AdjustLocationTop(topAdjustment)
        Me.Solution.AdjustLocationTop(topAdjustment)

        For Each aLabel As XLabel In Labels
            aLabel.Top += topAdjustment
        Next

        For Each aLine As XLine In Lines
            aLine.Y1 += topAdjustment
            aLine.Y2 += topAdjustment
        Next
    End Sub

    'End Moving

    'Begin Change Appearance (color only)
    Public Overrides Sub ApplyFontColorChange(ByVal newColor As Color)
        ' The solution is not recolored here; its color comes only from ApplyKeyColorChange, so
        ' the key can keep a separate color.
        For Each aLabel As XLabel In Labels
            aLabel.Color = newColor
        Next

        Me.Fraction1.SetColor(newColor)
        Me.Fraction2.SetColor(newColor)

        For Each aLine As XLine In Lines
            aLine.Color = newColor
        Next
    End Sub

    ''' <summary>
    ''' Returns the largest of the three whole-number widths. With 10, 10 and 5, the first test
    ''' fails on the tie and the second branch returns 10.
    ''' </summary>
    Public Function AcquireMaxWholeNumberWidth() As Integer
        Dim width1 As Integer = Me.Fraction1.CardinalNumber.Width
        Dim width2 As Integer = Me.Fraction2.CardinalNumber.Width
        Dim sol As Integer = Me.Solution.CardinalNumber.Width

        If width1 > width2 And width1 > sol Then
            Return width1
        ElseIf width2 >= sol Then
            Return width2
        Else
            Return sol
        End If
    End Function

    ''' <summary>
    ''' Returns the largest of the three fraction widths, with ties going to Fraction1 and then
    ''' Fraction2.
    ''' </summary>
    Public Function AcquireMaxFractionWidth() As Integer
        Dim width1 As Integer = Me.Fraction1.MaxFractionWidth()
        Dim width2 As Integer = Me.Fraction2.MaxFractionWidth()
        Dim sol As Integer = Me.Solution.MaxFractionWidth()

        If width1 >= width2 AndAlso width1 >= sol Then
            Return width1
        ElseIf width2 >= width1 AndAlso width2 >= sol Then
            Return width2
        Else
            Return sol
        End If
    End Function

    Public Overrides Function AcquireAnswerLabelWidth() As Integer
        'Placeholder for inheritors.
    End Function

    ''' <summary>
    ''' Only the answer line is toggled; the divider in the vertical layout stays visible.
    ''' </summary>
    Public Overrides Sub SetAnswerLineVisibility(ByVal visible As Boolean)
        Me.Lines("answerLine").Visible = visible
    End Sub

    'End Change Appearance

    'Begin Change Key Appearance

    Public Overrides Sub ApplyKeyColorChange(ByVal keyColor As Color)
        Me.Solution.SetColor(keyColor)
    End Sub

    'End Change Key Appearance

    'Begin Draw
    Public Overrides Sub Draw(ByVal graphics As Graphics, ByVal offsetLeft As Integer, ByVal offsetTop As Integer, ByVal zoom As Single, ByVal myStringFormat As StringFormat, ByVal drawKey As Boolean)
        'Always draw numbers
        Me.ExerciseNumber.Draw(graphics, offsetLeft, offsetTop, zoom, myStringFormat, drawKey)

        'Draw Structure
        Me.Fraction1.Draw(graphics, offsetLeft, offsetTop, zoom, myStringFormat, drawKey)
        Me.Fraction2.Draw(graphics, offsetLeft, offsetTop, zoom, myStringFormat, drawKey)

        ' The solution is drawn only for the answer key, while labels and lines, including the
        ' answer line, are drawn in both cases.
        If drawKey Then
            'Draw Solution
            Me.Solution.Draw(graphics, offsetLeft, offsetTop, zoom, myStringFormat, drawKey)
        End If

        For Each aLabel As XLabel In Labels
            aLabel.Draw(graphics, offsetLeft, offsetTop, zoom, myStringFormat, drawKey)
        Next

        For Each aLine As XLine In Lines
            aLine.Draw(graphics, offsetLeft, offsetTop, zoom)
        Next
    End Sub

    'End Draw

    Public Overrides Function AcquireFormattedSolution() As String
        Return Me.Solution.ToString
    End Function

    Public Overrides Function WriteXml(ByVal writer As System.Xml.XmlTextWriter) As System.Xml.XmlTextWriter
        ' With no writer nothing is written and Nothing is returned. Otherwise each fraction in
        ' the group writes itself inside one exercise element, and the writer each call returns is
        ' used for the next.
        If writer IsNot Nothing Then
            writer.WriteStartElement("exercise")

            For i As Integer = 0 To FractionValueGroup.Fractions.Count - 1
                writer = FractionValueGroup.Fractions(i).WriteXml(writer)
            Next

            writer.WriteEndElement()
        End If
        Return writer
    End Function

    ''' <summary>
    ''' The caller supplies the instance to fill, and the same instance is returned. Labels, lines,
    ''' value group, fractions and exercise number are each replaced by their own Clone, so the copy
    ''' does not share them with this exercise.
    ''' </summary>
    Public Overloads Function Clone(ByVal clonedExercise As FractionExercise) As FractionExercise
        If clonedExercise Is Nothing Then
            Throw New ArgumentNullException("clonedExercise")
        End If

        'Values
        clonedExercise._labels = DirectCast(_labels.Clone(), XLabelCollection)
        clonedExercise._lines = DirectCast(_lines.Clone(), XLineCollection)
        clonedExercise.FractionValueGroup = DirectCast(FractionValueGroup.Clone(), FractionGroup)
        clonedExercise.Fraction1 = DirectCast(Fraction1.Clone(), XFractionLabel)
        clonedExercise.Fraction2 = DirectCast(Fraction2.Clone(), XFractionLabel)
        clonedExercise.Solution = DirectCast(Solution.Clone(), XFractionLabel)

        clonedExercise.ExerciseNumber = DirectCast(ExerciseNumber.Clone(), XLabel)

        Return clonedExercise
    End Function

End Class
