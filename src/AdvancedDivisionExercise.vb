''' <summary>
''' Models one division exercise on a worksheet. It divides the first number by the second and
''' rounds the result. It lays the parts out either stacked, with a bracket-style divider line, or
''' in a single row with an operator and an equals sign. The layout steps depend on call order:
''' CreateStructure creates the keyed labels and lines, RefreshStructureFormat fills and measures
''' them, CalculateDimensions derives InnerWidth and InnerHeight from those sizes, and
''' SetLocationLeft and SetLocationTop use them to place everything. Edit lets the user retype the
''' numbers in a dialog and recomputes the solution. WriteXml saves each number's generated value
''' and decimal places.
''' </summary>
Public Class AdvancedDivisionExercise
    Inherits LabelLineExercise

    ''' <summary>
    ''' Rounding choice for the answer; CalculateSolution uses the enumeration's underlying value
    ''' plus one as the number of decimal places.
    ''' </summary>
    Private _roundAnswer As Enumerations.DecimalRoundingEnumeration
    Public Property RoundAnswer() As Enumerations.DecimalRoundingEnumeration
        Get
            Return _roundAnswer
        End Get
        Set(ByVal value As Enumerations.DecimalRoundingEnumeration)
            _roundAnswer = value
        End Set
    End Property

    Public Sub New(ByVal numberGroup As MyMath.NumberGroup)
        MyBase.New(numberGroup)
        ' New exercises start with RoundTo2 until a caller sets RoundAnswer.
        Me._roundAnswer = Enumerations.DecimalRoundingEnumeration.RoundTo2
    End Sub

    Public Overrides Sub CalculateSolution()
        ' Item(0) is the dividend and Item(1) the divisor, matching the labels filled in
        ' RefreshStructureFormat.
        Dim num1 As MyMath.Number = Me.NumberGroup.Numbers.Item(0)
        Dim num2 As MyMath.Number = Me.NumberGroup.Numbers.Item(1)
        ' The enumeration value is offset by one to give the decimal places passed to
        ' Decimal.Round and stored on the solution.
        Dim decPlaces As Integer = Me.RoundAnswer + 1
        ' A zero divisor yields a solution of 0 instead of letting the Decimal division throw
        ' DivideByZeroException.
        If (num2.DecimalValue = 0) Then
            Me.NumberGroup.Solution.DecimalValue = 0
        Else
            Me.NumberGroup.Solution.DecimalValue = num1.DecimalValue / num2.DecimalValue
            ' AwayFromZero rounds midpoints outward: with decPlaces of 2, 1 / 8 = 0.125 becomes
            ' 0.13 and -0.125 becomes -0.13, where banker's rounding would give 0.12.
            Me.NumberGroup.Solution.DecimalValue = System.Decimal.Round(Me.NumberGroup.Solution.DecimalValue, decPlaces, MidpointRounding.AwayFromZero)
        End If
        ' These settings run on both branches, so a zero answer gets the same decimal places; the
        ' currency flag comes from the dividend only, and SetFormatting is called after all of
        ' them are set.
        Me.NumberGroup.Solution.DecimalPlaces = decPlaces
        Me.NumberGroup.Solution.Currency = Me.NumberGroup.Numbers(0).Currency
        Me.NumberGroup.Solution.DecimalPadding = False
        Me.NumberGroup.Solution.SetFormatting()
    End Sub

    Public Overrides Sub CreateStructure(ByVal orientation As Enumerations.OrientationEnumeration)
        Me.Orientation = orientation
        ' Clearing first makes a rebuild replace the old labels and lines rather than add to them.
        Me.Labels.Clear()
        Me.Lines.Clear()
        If (Me.Orientation = Enumerations.OrientationEnumeration.Vertical) Then
            Me.CreateNewStructureVertical()
        Else
            Me.CreateNewStructureHorizontal()
        End If
    End Sub

    ''' <summary>
    ''' Creates only divisor, dividend, answer and the divider line, so shared code must not look up
    ''' operand, equals or answerLine in vertical mode.
    ''' </summary>
    Private Sub CreateNewStructureVertical()
        'labels
        Dim label As Components.XLabel

        'divisor
        label = New Components.XLabel
        label.Alignment = StringAlignment.Far
        Me.Labels.Add(label, "divisor", "number")

        'dividend
        label = New Components.XLabel
        label.Alignment = StringAlignment.Far
        Me.Labels.Add(label, "dividend", "number")

        'answer
        label = New Components.XLabel
        label.Alignment = StringAlignment.Far
        Me.Labels.Add(label, "answer")

        'lines
        Dim line As Components.XLine

        'line
        line = New Components.XLine
        line.Style = "division"
        Me.Lines.Add(line, "divider")
    End Sub

    ''' <summary>
    ''' CalculateInnerWidthHorizontal sums every label in this collection, so each label added here
    ''' adds its width plus 2 to InnerWidth.
    ''' </summary>
    Private Sub CreateNewStructureHorizontal()
        'labels
        Dim label As Components.XLabel

        'dividend
        label = New Components.XLabel
        label.Alignment = StringAlignment.Far
        Me.Labels.Add(label, "dividend", "number")

        'operand
        label = New Components.XLabel
        label.Alignment = StringAlignment.Far
        Me.Labels.Add(label, "operand")

        'divisor
        label = New Components.XLabel
        label.Alignment = StringAlignment.Far
        Me.Labels.Add(label, "divisor", "number")

        'equals
        label = New Components.XLabel
        label.Alignment = StringAlignment.Far
        Me.Labels.Add(label, "equals")

        'answer
        label = New Components.XLabel
        label.Alignment = StringAlignment.Far
        Me.Labels.Add(label, "answer")

        'lines
        Dim line As Components.XLine

        'answer
        line = New Components.XLine
        ' Underline for the answer; SetLocationLeftHorizontal and SetLocationTopHorizontal set its
        ' ends.
        Me.Lines.Add(line, "answerLine")
    End Sub

    ''' <summary>
    ''' Sets each label's text, font and colour, then measures it. CalculateDimensions reads the
    ''' resulting Width and Height, so this must run before it. It must also run after
    ''' CalculateSolution, so that the answer text is current.
    ''' </summary>
    Public Overrides Sub RefreshStructureFormat(ByVal font As System.Drawing.Font, ByVal color As System.Drawing.Color, ByVal keyColor As System.Drawing.Color)

        'labels
        Dim label As Components.XLabel

        'lines
        Dim line As Components.XLine

        'set widths
        Dim count As Integer = 0

        'divisor
        label = Me.Labels("divisor")
        label.Text = Me.NumberGroup.Numbers(1).FormattedValue
        count += 1
        label.Font = font
        label.Color = color
        label.CalculateDimensions()

        'dividend
        label = Me.Labels("dividend")
        label.Text = Me.NumberGroup.Numbers(0).FormattedValue
        count += 1
        label.Font = font
        label.Color = color
        label.CalculateDimensions()

        ' The operand and equals labels are created only in the horizontal structure.
        If (Me.Orientation = Enumerations.OrientationEnumeration.Horizontal) Then
            'operand
            label = Me.Labels("operand")
            label.Text = MyMath.Utilities.GetHorizontalDivisionFormat()
            label.Font = font
            label.Color = color
            label.CalculateDimensions()

            'equals
            label = Me.Labels("equals")
            label.Text = My.Resources.SymbolEquivalent
            label.Font = font
            label.Color = color
            label.CalculateDimensions()
        End If

        'answer
        label = Me.Labels("answer")
        label.Text = Me.NumberGroup.Solution.FormattedValue
        label.Font = font
        ' Only the answer uses keyColor, so ApplyKeyColorChange can recolour it later without a
        ' full refresh.
        label.Color = keyColor
        label.CalculateDimensions()

        'line
        For Each line In Me.Lines
            ' All lines take the plain text colour, not the key colour.
            line.Color = color
        Next
    End Sub

    Public Overrides Sub ApplyKeyColorChange(ByVal keyColor As System.Drawing.Color)
        Me.Labels.Item("answer").Color = keyColor
    End Sub

    Public Overrides Sub CalculateDimensions()
        If (Me.Orientation = Enumerations.OrientationEnumeration.Vertical) Then
            Me.CalculateInnerWidthVertical()
            Me.CalculateInnerHeightVertical()
        Else
            Me.CalculateInnerWidthHorizontal()
            Me.CalculateInnerHeightHorizontal()
        End If
    End Sub

    Private Sub CalculateInnerWidthVertical()
        'declarations
        Dim tallestWidth As Integer = 0

        ' Dividend and answer share a column, so the wider one sets its width. The divisor sits to
        ' the left with the same 4-pixel gap that SetLocationLeftVertical uses. Example: dividend
        ' 40, answer 50 and divisor 20 give 50 + 20 + 4 = 74.
        If (Me.Labels.Item("dividend").Width >= Me.Labels.Item("answer").Width) Then
            'get the largest width
            tallestWidth = Me.Labels.Item("dividend").Width
        Else
            tallestWidth = Me.Labels.Item("answer").Width
        End If

        'add in spacing
        tallestWidth += Me.Labels.Item("divisor").Width + 4

        'assign
        Me.InnerWidth = tallestWidth
        ' Outer width adds the numbering area that sits to the left of the inner area.
        Me.OuterWidth = tallestWidth + Me.ExerciseNumberingAreaWidth
    End Sub

    Private Sub CalculateInnerWidthHorizontal()
        'declarations
        Dim tallestWidth As Integer = 0
        Dim thisWidth As Integer = 0
        Dim highIndex As Integer = 0
        Dim lowIndex As Integer = 0

        lowIndex = highIndex
        ' Each label adds its width plus a 2-pixel gap, the same step SetLocationLeftHorizontal
        ' advances by. Example: widths 20, 10, 15, 10 and 30 give 85 + 5 × 2 = 95.
        For lowIndex = lowIndex To Me.Labels.Count - 1
            thisWidth += Me.Labels(lowIndex).Width
            thisWidth += 2
        Next

        'add in spacing
        'none required

        'assign
        Me.InnerWidth = thisWidth
        Me.OuterWidth = thisWidth + Me.ExerciseNumberingAreaWidth
    End Sub

    Private Sub CalculateInnerHeightVertical()
        'calculate
        Dim innerHeight As Integer = 0
        ' Answer row above the dividend row, plus 2 pixels; the divisor shares the dividend row
        ' and adds no height.
        innerHeight = Me.Labels.Item("answer").Height + Me.Labels.Item("dividend").Height + 2
        Me.InnerHeight = innerHeight
    End Sub

    Private Sub CalculateInnerHeightHorizontal()
        'calculate
        Dim innerHeight As Integer = 0
        ' All horizontal labels share one row, so the answer's height alone sets the inner height.
        innerHeight = Me.Labels.Item("answer").Height
        Me.InnerHeight = innerHeight
    End Sub

    Public Overrides Sub SetLocationLeft(ByVal left As Integer, ByVal columnWidth As Integer)
        'pass through
        MyBase.SetLocationLeft(left, columnWidth)
        If (Me.Orientation = Enumerations.OrientationEnumeration.Vertical) Then
            ' VerticalDivisionFormat is read from the application settings; 0 selects the standard
            ' layout and any other value the alternate one. SetLocationTop checks the same
            ' setting, so both place parts in the same layout.
            If (My.Forms.FormWorkspace.AppSettings.VerticalDivisionFormat = 0) Then
                Me.SetLocationLeftVertical(left)
            Else
                Me.SetLocationLeftVerticalNonStandard(left)
            End If
        Else
            Me.SetLocationLeftHorizontal(left, columnWidth)
        End If

    End Sub

    Private Sub SetLocationLeftVertical(ByVal left As Integer)
        'labels
        Dim label As Components.XLabel

        ' The wider of dividend and answer is right-aligned to the inner area's right edge, and
        ' the other takes the same Left. Example: left 0, numbering width 30, InnerWidth 74 and
        ' answer 50 give answer.Left = 30 + 74 − 50 = 54 and dividend.Left = 54.
        If (Me.Labels.Item("dividend").Width >= Me.Labels.Item("answer").Width) Then
            label = Me.Labels.Item("dividend")
            label.Left = left + Me.ExerciseNumberingAreaWidth + Me.InnerWidth - label.Width

            label = Me.Labels.Item("answer")
            label.Left = Me.Labels.Item("dividend").Left

        Else
            label = Me.Labels.Item("answer")
            label.Left = left + Me.ExerciseNumberingAreaWidth + Me.InnerWidth - label.Width

            label = Me.Labels.Item("dividend")
            label.Left = Me.Labels.Item("answer").Left
        End If

        label = Me.Labels.Item("divisor")
        ' Continuing the example with divisor width 20: 54 − 20 − 4 = 30, so the divisor starts at
        ' the numbering area's edge.
        label.Left = Me.Labels.Item("dividend").Left - label.Width - 4

        'lines
        Dim line As Components.XLine

        'divider
        line = Me.Lines.Item("divider")
        ' The divider starts 2 pixels into the gap left of the dividend and ends at the dividend's
        ' right edge: 52 to 94 in the example.
        line.X1 = Me.Labels.Item("dividend").Left - 2
        line.X2 = Me.Labels.Item("dividend").Left + Me.Labels.Item("dividend").Width
    End Sub

    ''' <summary>
    ''' Alternate vertical layout. The dividend starts the inner area, the divisor sits 2 pixels to
    ''' its right, and the answer goes under the divisor. The divider runs under the divisor and
    ''' spans the wider of divisor and answer.
    ''' </summary>
    Private Sub SetLocationLeftVerticalNonStandard(ByVal left As Integer)
        'labels
        Dim label As Components.XLabel

        'lines
        Dim line As Components.XLine
        Dim widthAdd As Integer = 0

        label = Me.Labels.Item("dividend")
        label.Left = left + Me.ExerciseNumberingAreaWidth

        label = Me.Labels.Item("divisor")
        label.Left = Me.Labels.Item("dividend").Left + Me.Labels.Item("dividend").Width + 2

        label = Me.Labels.Item("answer")
        label.Left = Me.Labels.Item("divisor").Left

        If (Me.Labels.Item("answer").Width > Me.Labels.Item("divisor").Width) Then
            widthAdd = Me.Labels.Item("answer").Width
        Else
            widthAdd = Me.Labels.Item("divisor").Width
        End If

        line = Me.Lines.Item("divider")
        line.X1 = Me.Labels.Item("divisor").Left
        line.X2 = Me.Labels.Item("divisor").Left + widthAdd
    End Sub

    Private Sub SetLocationLeftHorizontal(ByVal left As Integer, ByVal columnWidth As Integer)
        'labels
        Dim label As Components.XLabel

        'lines
        Dim line As Components.XLine
        ' Running left edge, advanced by each label's width plus 2 in reading order.
        Dim proposedLeft As Integer = left + Me.ExerciseNumberingAreaWidth

        label = Me.Labels.Item("dividend")
        label.Left = proposedLeft
        proposedLeft += label.Width + 2

        label = Me.Labels.Item("operand")
        label.Left = proposedLeft
        proposedLeft += label.Width + 2

        label = Me.Labels.Item("divisor")
        label.Left = proposedLeft
        proposedLeft += label.Width + 2

        label = Me.Labels.Item("equals")
        label.Left = proposedLeft
        proposedLeft += label.Width + 2

        label = Me.Labels.Item("answer")
        label.Left = proposedLeft
        proposedLeft += label.Width + 2

        line = Me.Lines.Item("answerLine")
        line.X1 = Me.Labels.Item("answer").Left
        ' The underline runs from the answer's left edge to the column's right edge, so its length
        ' follows columnWidth, not the answer's width.
        line.X2 = left + columnWidth
    End Sub

    Public Overrides Sub SetLocationTop(ByVal top As Integer)
        'pass through
        MyBase.SetLocationTop(top)
        If (Me.Orientation = Enumerations.OrientationEnumeration.Vertical) Then
            If (My.Forms.FormWorkspace.AppSettings.VerticalDivisionFormat = 0) Then
                Me.SetLocationTopVertical(top)
            Else
                Me.SetLocationTopVerticalNonStandard(top)
            End If
        Else
            Me.SetLocationTopHorizontal(top)
        End If
    End Sub

    ''' <summary>
    ''' Answer on the first row; divisor and dividend share the next row, which starts at top plus
    ''' the answer's height.
    ''' </summary>
    Private Sub SetLocationTopVertical(ByVal top As Integer)
        'declarations
        Dim proposedTop As Integer = top

        'labels
        Dim label As Components.XLabel
        label = Me.Labels.Item("answer")
        ' Uses the base Top, which MyBase.SetLocationTop has just set, rather than the top
        ' argument.
        label.Top = MyBase.Top
        proposedTop += label.Height

        label = Me.Labels.Item("divisor")
        label.Top = proposedTop

        label = Me.Labels.Item("dividend")
        label.Top = proposedTop

        'lines
        Dim line As Components.XLine

        line = Me.Lines.Item("divider")
        ' The divider sits 1 pixel above the dividend, and its arms scale with the dividend's
        ' height; CInt rounds to nearest, so a height of 20 gives ArmHeight 16 and ArmDepth 2.
        line.Y1 = Me.Labels.Item("dividend").Top - 1
        line.Y2 = Me.Labels.Item("dividend").Top - 1
        line.ArmHeight = CInt(Me.Labels.Item("dividend").Height * 0.8)
        line.ArmDepth = CInt(Me.Labels.Item("dividend").Height * 0.1)
    End Sub

    Private Sub SetLocationTopVerticalNonStandard(ByVal top As Integer)
        'labels
        Dim label As Components.XLabel

        'lines
        Dim line As Components.XLine

        Me.Labels.Item("dividend").Top = top
        Me.Labels.Item("divisor").Top = top
        ' Dividend and divisor share the top row, and the answer goes under the divisor.
        Me.Labels.Item("answer").Top = top + Me.Labels.Item("divisor").Height

        line = Me.Lines.Item("divider")
        line.Y1 = Me.Labels.Item("answer").Top - 1
        line.Y2 = Me.Labels.Item("answer").Top - 1
        ' The divider sits 1 pixel above the answer, and only ArmHeight is set here, scaled from
        ' the divisor's height.
        line.ArmHeight = CInt(Me.Labels.Item("divisor").Height * 0.8)
    End Sub

    Private Sub SetLocationTopHorizontal(ByVal top As Integer)
        'assign
        Me.Top = top

        'labels
        Dim label As Components.XLabel
        For Each label In Me.Labels
            label.Top = top
        Next

        'lines
        Dim line As Components.XLine

        line = Me.Lines.Item("answerLine")
        ' Both ends sit at the answer's bottom edge, giving a flat underline.
        line.Y1 = Me.Labels.Item("answer").Top + Me.Labels.Item("answer").Height
        line.Y2 = Me.Labels.Item("answer").Top + Me.Labels.Item("answer").Height
    End Sub

    ''' <summary>
    ''' Writes one exercise element with a number child per number, giving GeneratedValue and
    ''' DecimalPlaces. It formats them in invariant culture, so the decimal separator does not
    ''' follow the user's locale. The solution is not written. A Nothing writer is returned with
    ''' nothing written.
    ''' </summary>
    Public Overrides Function WriteXml(ByVal writer As System.Xml.XmlTextWriter) As System.Xml.XmlTextWriter
        If (Not (writer Is Nothing)) Then
            writer.WriteStartElement("exercise")

            Dim i As Integer = 0
            For i = 0 To Me.NumberGroup.Numbers.Count - 1
                writer.WriteStartElement("number")
                writer.WriteAttributeString("value", Me.NumberGroup.Numbers(i).GeneratedValue.ToString(System.Globalization.CultureInfo.InvariantCulture))
                writer.WriteAttributeString("decimalPlaces", Me.NumberGroup.Numbers(i).DecimalPlaces.ToString(System.Globalization.CultureInfo.InvariantCulture))
                writer.WriteEndElement()
            Next

            writer.WriteEndElement()
        End If

        Return writer
    End Function

    Public Overrides Function [Edit]() As Boolean
        'declarations
        Dim i As Integer

        ' Using disposes the dialog on every exit, including the Return True inside the block.
        Using editor As New AdvancedDivisionEditor()
        editor.GroupBox1.Text = Me.ExerciseNumber.Text

        'set values
        For Each num As MyMath.Number In Me.NumberGroup.Numbers
            ' i starts at the Integer default of 0. Each number fills the next text box in list
            ' order, so TextBoxArray needs at least as many boxes as there are numbers.
            editor.TextBoxArray(i).Text = num.DecimalValue
            editor.TextBoxArray(i).Enabled = True
            i += 1
        Next

        Dim result As Windows.Forms.DialogResult = editor.ShowDialog
        If (result = Windows.Forms.DialogResult.OK) Then
            Dim temp As Decimal
            i = 0
            For Each num As MyMath.Number In Me.NumberGroup.Numbers
                If (editor.TextBoxArray(i).Text <> String.Empty) Then
                    ' The text is converted to Decimal implicitly, and its decimal places are
                    ' counted before any currency adjustment.
                    temp = editor.TextBoxArray(i).Text
                    num.DecimalPlaces = MyMath.Utilities.GetNumberOfDecimalPlaces(temp)
                    ' Currency is fixed at 2 decimal places. Input with 1 or 0 places is first
                    ' scaled by 10 or 100, so 7 becomes 700 and 3.5 becomes 350 before RemoveDecimals.
                    If (num.Currency = True) Then
                        If (num.DecimalPlaces > 2) Then
                            ' Math.Round with two arguments uses banker's rounding: 3.125 becomes
                            ' 3.12 and 3.135 becomes 3.14. The places are then recounted from the
                            ' rounded value before the scaling checks.
                            temp = Math.Round(temp, 2)
                            num.DecimalPlaces = MyMath.Utilities.GetNumberOfDecimalPlaces(temp)
                        End If
                        If (num.DecimalPlaces = 1) Then
                            temp *= 100
                        End If
                        If (num.DecimalPlaces = 0) Then
                            temp *= 100
                        End If
                        num.DecimalPlaces = 2
                    End If
                    num.GeneratedValue = MyMath.Utilities.RemoveDecimals(temp)
                Else
                    ' An empty box stores 0 rather than keeping the old value.
                    num.GeneratedValue = 0
                End If

                ' ModifiedValue is overwritten to equal the new GeneratedValue, then decimal
                ' formatting is refreshed from the updated DecimalPlaces.
                num.ModifiedValue = num.GeneratedValue
                num.SetDecimalFormatting()

                i += 1
            Next
            ' The solution is recomputed only on OK; a cancelled dialog returns False and leaves
            ' every number untouched.
            Me.CalculateSolution()
            Return True
        End If

        End Using

        Return False
    End Function

    Public Overrides Function Clone() As Object
        ' MemberwiseClone makes a shallow copy, which is passed to the base class's Clone
        ' overload; its result is cast back to this type.
        Dim exercise As AdvancedDivisionExercise = CType(Me.MemberwiseClone(), AdvancedDivisionExercise)
        exercise = CType(Me.Clone(exercise), AdvancedDivisionExercise)
        Return exercise
    End Function
End Class
