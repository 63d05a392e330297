' Builds a two-number division exercise whose answer is a whole number. CalculateSolution
' truncates the quotient, then rewrites the dividend's modified value as quotient times divisor,
' so the problem divides evenly. Rendering runs in a fixed order: CreateStructure builds keyed
' labels and one line for the chosen orientation, RefreshStructureFormat fills and measures them,
' CalculateDimensions sums their sizes, and SetLocationLeft/SetLocationTop place them. For
' vertical layout, both placement methods also read the workspace's VerticalDivisionFormat
' setting, so they agree only if that setting does not change between the two calls. Edit and
' WriteXml move the generated values in and out, and Edit recomputes the solution afterwards.
Imports ZallaLor.MathResourceStudio5.Components
Imports ZallaLor.MathResourceStudio5.Enumerations
Imports ZallaLor.MathResourceStudio5.MyMath

''' <summary>
''' Numbers(0) is the dividend and Numbers(1) the divisor throughout. Labels and lines are looked up
''' by string key, so the keys added in the structure builders must match those used by every
''' formatting and placement method.
''' </summary>
Public Class AdvancedDivisionNoRemaindersExercise
    Inherits LabelLineExercise

    Public Sub New(ByVal numberGroup As MyMath.NumberGroup)
        MyBase.New(numberGroup)

    End Sub

    ''' <summary>
    ''' Derives the whole-number quotient, then lowers the dividend to the divisor multiple that
    ''' quotient implies. Example: 250 ÷ 12 is 20.83…, truncated to 20, so the dividend's modified
    ''' value becomes 240 and the exercise reads 240 ÷ 12 = 20. Truncation goes toward zero, so -250
    ''' ÷ 12 gives -20 and -240.
    ''' </summary>
    Public Overrides Sub CalculateSolution()
        Dim numerator As Number = NumberGroup.Numbers(0)
        Dim denominator As Number = NumberGroup.Numbers(1)

        ' A zero divisor gives a solution of 0 with no division, and the step below then sets the
        ' dividend's modified value to 0 as well.
        If denominator.DecimalValue = 0 Then
            NumberGroup.Solution.DecimalValue = 0
        Else
            NumberGroup.Solution.DecimalValue = Decimal.Truncate(numerator.DecimalValue / denominator.DecimalValue)
        End If

        ' Only ModifiedValue changes, so the generated dividend is kept for WriteXml and Edit.
        NumberGroup.Numbers(0).ModifiedValue = _
            NumberGroup.Solution.DecimalValue * NumberGroup.Numbers(1).DecimalValue
        ' Formatting is reapplied after the value change, and the dividend is forced to
        ' non-currency here whatever it was before.
        NumberGroup.Numbers(0).DecimalPadding = True
        NumberGroup.Numbers(0).Currency = False
        NumberGroup.Numbers(0).SetDecimalFormatting()
        NumberGroup.Solution.SetFormatting()
    End Sub

    ''' <summary>
    ''' Stores the orientation that every later dispatch reads. It clears the old labels and lines
    ''' before rebuilding, so nothing from a previous orientation remains.
    ''' </summary>
    Public Overrides Sub CreateStructure(ByVal orientation As OrientationEnumeration)
        Me.Orientation = orientation

        Labels.Clear()
        Lines.Clear()

        'if the created exercise was a vertical exercise...
        If Me.Orientation = OrientationEnumeration.Vertical Then
            CreateNewStructureVertical()
        Else
            CreateNewStructureHorizontal()
        End If
    End Sub


    ''' <summary>
    ''' The vertical layout has three labels and a "division" styled line but no operand or equals
    ''' labels, which is why RefreshStructureFormat fills those only in the horizontal case.
    ''' </summary>
    Private Sub CreateNewStructureVertical()
        Dim defLbl As XLabel = New XLabel
        defLbl.Alignment = StringAlignment.Far
        Labels.Add(defLbl, "divisor", "number")

        defLbl = New XLabel
        defLbl.Alignment = StringAlignment.Far
        Labels.Add(defLbl, "dividend", "number")

        defLbl = New XLabel
        defLbl.Alignment = StringAlignment.Far
        Labels.Add(defLbl, "answer")

        '---division line---
        Dim defLine As New XLine
        defLine.Style = "division"
        Lines.Add(defLine, "divider")
    End Sub

    ''' <summary>
    ''' Labels go in reading order: dividend, operand, divisor, equals, answer.
    ''' CalculateInnerWidthHorizontal walks them by index, and answerLine underlines the answer.
    ''' </summary>
    Private Sub CreateNewStructureHorizontal()
        Dim defLbl As XLabel = New XLabel
        defLbl.Alignment = StringAlignment.Far
        Labels.Add(defLbl, "dividend", "number")

        defLbl = New XLabel
        defLbl.Alignment = StringAlignment.Far
        Labels.Add(defLbl, "operand")

        defLbl = New XLabel
        defLbl.Alignment = StringAlignment.Far
        Labels.Add(defLbl, "divisor", "number")

        defLbl = New XLabel
        defLbl.Alignment = StringAlignment.Far
        Labels.Add(defLbl, "equals")

        defLbl = New XLabel
        defLbl.Alignment = StringAlignment.Far
        Labels.Add(defLbl, "answer")

        '---answer line---
        Dim defLine As New XLine
        Lines.Add(defLine, "answerLine")
    End Sub

    ''' <summary>
    ''' Sets each label's text, font and colour, then measures it. This must run after
    ''' CreateStructure and before the exercise-level CalculateDimensions, which reads these label
    ''' widths and heights. Only the answer takes keyColor; all lines take the normal colour.
    ''' </summary>
    Public Overrides Sub RefreshStructureFormat(ByVal font As Font, ByVal color As System.Drawing.Color, ByVal keyColor As Color)
        Dim defLbl As XLabel
        Dim defLine As XLine

        Dim numberCount As Integer = 0

        '---divisor---
        defLbl = Labels.Item("divisor")
        defLbl.Text = NumberGroup.Numbers(1).FormattedValue
        numberCount += 1
        defLbl.Font = font
        defLbl.Color = color
        defLbl.CalculateDimensions()

        '---dividend---
        defLbl = Labels.Item("dividend")
        defLbl.Text = NumberGroup.Numbers(0).FormattedValue
        numberCount += 1
        defLbl.Font = font
        defLbl.Color = color
        defLbl.CalculateDimensions()

        '-----------------------------Horizontal-----------------------------------
        If Me.Orientation = OrientationEnumeration.Horizontal Then

            '---operator (if)---
            defLbl = Labels.Item("operand")
            defLbl.Text = MyMath.Utilities.GetHorizontalDivisionFormat
            defLbl.Font = font
            defLbl.Color = color
            defLbl.CalculateDimensions()

            '---equals---
            defLbl = Labels.Item("equals")
            defLbl.Text = My.Resources.SymbolEquivalent
            defLbl.Font = font
            defLbl.Color = color
            defLbl.CalculateDimensions()
        End If

        '---answer---
        defLbl = Labels.Item("answer")
        defLbl.Text = NumberGroup.Solution.FormattedValue
        defLbl.Font = font
        defLbl.Color = keyColor
        defLbl.CalculateDimensions()

        '---all lines---
        For Each defLine In Lines
            defLine.Color = color
        Next

    End Sub
    ''' <summary>
    ''' Recolours only the answer label. Text and size are untouched, so no remeasuring or relayout
    ''' is needed.
    ''' </summary>
    Public Overrides Sub ApplyKeyColorChange(ByVal keyColor As System.Drawing.Color)
        Dim defLbl As XLabel

        '---answer---
        defLbl = Labels.Item("answer")
        defLbl.Color = keyColor

    End Sub
    Public Overrides Sub CalculateDimensions()
        If Orientation = OrientationEnumeration.Vertical Then
            CalculateInnerWidthVertical()
            CalculateInnerHeightVertical()
        Else
            CalculateInnerWidthHorizontal()
            CalculateInnerHeightHorizontal()
        End If
    End Sub
    ''' <summary>
    ''' Dividend and answer share a column, so the width is the wider of the two, plus the divisor
    ''' to their left and a 4-pixel gap. Example: dividend 40, answer 30, divisor 20 gives 64, and
    ''' OuterWidth adds the numbering area.
    ''' </summary>
    Private Sub CalculateInnerWidthVertical()
        Dim iWidth As Integer = 0
        If Labels.Item("dividend").Width >= Labels.Item("answer").Width Then
            iWidth = Labels.Item("dividend").Width
        Else
            iWidth = Labels.Item("answer").Width
        End If
        iWidth += Labels.Item("divisor").Width + 4
        Me.InnerWidth = iWidth
        Me.OuterWidth = iWidth + Me.ExerciseNumberingAreaWidth
    End Sub
    ''' <summary>
    ''' Sums every label's width plus 2 pixels each, matching the 2-pixel steps in
    ''' SetLocationLeftHorizontal. Example: widths 30, 10, 20, 10 and 25 give 95 + 10 = 105.
    ''' </summary>
    Private Sub CalculateInnerWidthHorizontal()
        Dim defLbl As XLabel

        Dim i As Integer = 0
        Dim iControlCount As Integer = 0
        Dim iWidth As Integer = 0
        For i = 0 To Labels.Count - 1
            defLbl = Labels.Item(i)
            iWidth += defLbl.Width
            iWidth += 2
        Next
        Me.InnerWidth = iWidth
        Me.OuterWidth = iWidth + Me.ExerciseNumberingAreaWidth
    End Sub
    ''' <summary>
    ''' There are two rows, the answer above and divisor plus dividend below, with 2 extra pixels.
    ''' </summary>
    Private Sub CalculateInnerHeightVertical()
        Dim iHeight As Integer = 0
        iHeight = Labels.Item("answer").Height + Labels.Item("dividend").Height + 2
        InnerHeight = iHeight
    End Sub
    ''' <summary>
    ''' All labels sit on one row, so the answer's height alone sets the height.
    ''' </summary>
    Private Sub CalculateInnerHeightHorizontal()
        Dim iHeight As Integer = 0
        iHeight = Labels.Item("answer").Height
        InnerHeight = iHeight
    End Sub
    ''' <summary>
    ''' Runs the base placement first, then dispatches on orientation and, for vertical, on the
    ''' workspace setting, making the same choice as SetLocationTop.
    ''' </summary>
    Public Overrides Sub SetLocationLeft(ByVal left As Integer, ByVal columnWidth As Integer)
        MyBase.SetLocationLeft(left, columnWidth)
        If Orientation = OrientationEnumeration.Vertical Then

            If My.Forms.FormWorkspace.AppSettings.VerticalDivisionFormat = GeneralEnumeration.VerticalDivisionFormat.Standard Then
                SetLocationLeftVertical(left)
            Else
                SetLocationLeftVerticalNonStandard(left)
            End If
        Else
            SetLocationLeftHorizontal(left, columnWidth)
        End If
    End Sub
    ''' <summary>
    ''' Right-aligns the wider of dividend and answer to the inner area's right edge and gives the
    ''' other the same left. The divisor then goes 4 pixels further left, mirroring
    ''' CalculateInnerWidthVertical. Example: left 100, numbering 20, inner width 64 and dividend 40
    ''' put the dividend at 144 and a 20-wide divisor at 120, the start of the inner area.
    ''' </summary>
    Private Sub SetLocationLeftVertical(ByVal left As Integer)
        Dim defLbl As XLabel
        If Labels.Item("dividend").Width >= Labels.Item("answer").Width Then
            defLbl = Labels.Item("dividend")
            defLbl.Left = left + Me.ExerciseNumberingAreaWidth + Me.InnerWidth - defLbl.Width

            defLbl = Labels.Item("answer")
            defLbl.Left = Labels.Item("dividend").Left
        Else
            defLbl = Labels.Item("answer")
            defLbl.Left = left + Me.ExerciseNumberingAreaWidth + Me.InnerWidth - defLbl.Width

            defLbl = Labels.Item("dividend")
            defLbl.Left = Labels.Item("answer").Left
        End If

        defLbl = Labels.Item("divisor")
        defLbl.Left = Labels.Item("dividend").Left - defLbl.Width - 4

        ' The divider starts 2 pixels left of the dividend and ends at its right edge, covering
        ' the dividend only.
        Lines.Item("divider").X1 = Labels.Item("dividend").Left - 2
        Lines.Item("divider").X2 = Labels.Item("dividend").Left + Labels.Item("dividend").Width
    End Sub
    ''' <summary>
    ''' The non-standard layout puts the dividend first, the divisor 2 pixels to its right, and the
    ''' answer in the divisor's column. The line spans that column at the wider of divisor and
    ''' answer.
    ''' </summary>
    Private Sub SetLocationLeftVerticalNonStandard(ByVal left As Integer)
        Labels.Item("dividend").Left = left + Me.ExerciseNumberingAreaWidth

        Labels.Item("divisor").Left = Labels.Item("dividend").Left + Labels.Item("dividend").Width + 2

        Labels.Item("answer").Left = Labels.Item("divisor").Left

        Dim iWidth As Integer
        If Labels.Item("answer").Width > Labels.Item("divisor").Width Then
            iWidth = Labels.Item("answer").Width
        Else
            iWidth = Labels.Item("divisor").Width
        End If

        Lines.Item("divider").X1 = Labels.Item("divisor").Left
        Lines.Item("divider").X2 = Labels.Item("divisor").Left + iWidth

    End Sub
    ''' <summary>
    ''' Places the five labels left to right with 2-pixel gaps, the same spacing
    ''' CalculateInnerWidthHorizontal counts.
    ''' </summary>
    Private Sub SetLocationLeftHorizontal(ByVal left As Integer, _
                                   ByVal columnWidth As Integer)
        Dim defLbl As XLabel

        Dim newLeft As Integer = left + Me.ExerciseNumberingAreaWidth
        defLbl = Labels.Item("dividend")
        defLbl.Left = newLeft
        newLeft += defLbl.Width + 2

        defLbl = Labels.Item("operand")
        defLbl.Left = newLeft
        newLeft += defLbl.Width + 2

        defLbl = Labels.Item("divisor")
        defLbl.Left = newLeft
        newLeft += defLbl.Width + 2

        defLbl = Labels.Item("equals")
        defLbl.Left = newLeft
        newLeft += defLbl.Width + 2

        defLbl = Labels.Item("answer")
        defLbl.Left = newLeft
        newLeft += defLbl.Width + 2

        Lines.Item("answerLine").X1 = Labels.Item("answer").Left
        ' The answer line runs from the answer's left edge to the end of the column, not just to
        ' the end of the answer text.
        Lines.Item("answerLine").X2 = left + columnWidth
    End Sub
    Public Overrides Sub SetLocationTop(ByVal top As Integer)
        MyBase.SetLocationTop(top)
        If Orientation = OrientationEnumeration.Vertical Then
            If My.Forms.FormWorkspace.AppSettings.VerticalDivisionFormat = GeneralEnumeration.VerticalDivisionFormat.Standard Then
                SetLocationTopVertical(top)
            Else
                SetLocationTopVerticalNonStandard(top)
            End If

        Else
            SetLocationTopHorizontal(top)
        End If
    End Sub
    ''' <summary>
    ''' The answer takes the first row at Me.Top. Divisor and dividend share the next row, one
    ''' answer height lower.
    ''' </summary>
    Private Sub SetLocationTopVertical(ByVal top As Integer)
        Dim defLbl As XLabel
        Dim newTop As Integer = top

        '---answer---
        defLbl = Labels.Item("answer")
        defLbl.Top = Me.Top
        newTop += defLbl.Height

        '---divisor---
        defLbl = Labels.Item("divisor")
        defLbl.Top = newTop

        '---dividend---
        defLbl = Labels.Item("dividend")
        defLbl.Top = newTop

        '---divider---
        Lines.Item("divider").Y1 = Labels.Item("dividend").Top - 1
        Lines.Item("divider").Y2 = Labels.Item("dividend").Top - 1
        Lines.Item("divider").ArmHeight = CInt(Labels.Item("dividend").Height * 0.8)
        Lines.Item("divider").ArmDepth = CInt(Labels.Item("dividend").Height * 0.1)

    End Sub
    ''' <summary>
    ''' Dividend and divisor share the first row and the answer sits below the divisor, with the
    ''' divider 1 pixel above the answer. ArmDepth is not set on this path.
    ''' </summary>
    Private Sub SetLocationTopVerticalNonStandard(ByVal top As Integer)
        Labels.Item("dividend").Top = top

        Labels.Item("divisor").Top = top

        Labels.Item("answer").Top = top + Labels.Item("divisor").Height

        Lines.Item("divider").Y1 = Labels.Item("answer").Top - 1
        Lines.Item("divider").Y2 = Labels.Item("answer").Top - 1
        Lines.Item("divider").ArmHeight = CInt(Labels.Item("divisor").Height * 0.8)

    End Sub
    ''' <summary>
    ''' Every label shares one top, and the answer line sits at the answer's bottom edge as an
    ''' underline.
    ''' </summary>
    Private Sub SetLocationTopHorizontal(ByVal top As Integer)
        Me.Top = top

        Dim defLbl As XLabel
        For Each defLbl In Labels
            defLbl.Top = top
        Next

        '---answer line---
        Lines.Item("answerLine").Y1 = Labels.Item("answer").Top + Labels.Item("answer").Height
        Lines.Item("answerLine").Y2 = Labels.Item("answer").Top + Labels.Item("answer").Height
    End Sub


    ''' <summary>
    ''' Writes one exercise element with a number child per entry, holding GeneratedValue and
    ''' DecimalPlaces in invariant culture. The adjusted dividend and the solution are not written,
    ''' since CalculateSolution derives them. A null writer writes nothing and is returned as is.
    ''' </summary>
    Public Overrides Function WriteXml(ByVal writer As System.Xml.XmlTextWriter) As System.Xml.XmlTextWriter
        If Not writer Is Nothing Then
            '---Store exercise---
            writer.WriteStartElement("exercise")

            '---Store Number---
            Dim iCount As Integer
            For iCount = 0 To NumberGroup.Numbers.Count - 1
                writer.WriteStartElement("number")
                writer.WriteAttributeString("value", NumberGroup.Numbers(iCount).GeneratedValue.ToString(System.Globalization.CultureInfo.InvariantCulture))
                writer.WriteAttributeString("decimalPlaces", NumberGroup.Numbers(iCount).DecimalPlaces.ToString(System.Globalization.CultureInfo.InvariantCulture))
                writer.WriteEndElement()
            Next

            writer.WriteEndElement() 'closes exercise
        End If

        Return writer
    End Function

    ''' <summary>
    ''' Shows the editor seeded with each number's decimal value. On OK, every box is read back into
    ''' GeneratedValue, with an empty box giving 0, and CalculateSolution then re-adjusts the
    ''' dividend. Returns True on OK and False otherwise, disposing the editor on both paths.
    ''' </summary>
    Public Overrides Function Edit() As Boolean
        Dim defEditor As AdvancedDivisionEditor = New AdvancedDivisionEditor
        defEditor.GroupBox1.Text = MyBase.ExerciseNumber.Text

        ' iCount starts at 0 by default and pairs each number with its text box by position.
        Dim iCount As Integer
        For Each defNumber As Number In MyBase.NumberGroup.Numbers
            defEditor.TextBoxArray(iCount).Text = CStr(defNumber.DecimalValue)
            defEditor.TextBoxArray(iCount).Enabled = True
            iCount += 1
        Next

        Dim defResult As DialogResult = defEditor.ShowDialog
        If defResult = Windows.Forms.DialogResult.OK Then
            iCount = 0
            For Each defNumber As Number In MyBase.NumberGroup.Numbers
                Dim dblNumber As Decimal
                If defEditor.TextBoxArray(iCount).Text <> String.Empty Then

                    dblNumber = CDec(defEditor.TextBoxArray(iCount).Text)
                    defNumber.DecimalPlaces = MyMath.Utilities.GetNumberOfDecimalPlaces(dblNumber)
                    ' Currency values always leave with two decimal places: whole amounts are
                    ' first multiplied by 100, and so are one-place amounts.
                    If defNumber.Currency = True Then
                        If defNumber.DecimalPlaces = 1 Then
                            dblNumber = dblNumber * 100
                        End If
                        If defNumber.DecimalPlaces = 0 Then
                            dblNumber = dblNumber * 100
                        End If
                        defNumber.DecimalPlaces = 2
                    End If
                    defNumber.GeneratedValue = MyMath.Utilities.RemoveDecimals(dblNumber)
                Else
                    defNumber.GeneratedValue = 0
                End If
                ' Resetting ModifiedValue drops the earlier divisor-multiple adjustment, so
                ' CalculateSolution starts from the edited value.
                defNumber.ModifiedValue = defNumber.GeneratedValue
                defNumber.SetDecimalFormatting()
                iCount += 1
            Next
            defEditor.Dispose()
            Me.CalculateSolution()
            Return True
        Else
            defEditor.Dispose()
            Return False
        End If
    End Function

    ''' <summary>
    ''' A shallow MemberwiseClone is passed to the base Clone, and the base result is what gets
    ''' returned.
    ''' </summary>
    Public Overrides Function Clone() As Object
        Dim ex As AdvancedDivisionNoRemaindersExercise = CType(Me.MemberwiseClone(), AdvancedDivisionNoRemaindersExercise)
        ex = CType(MyBase.Clone(ex), AdvancedDivisionNoRemaindersExercise)

        Return ex
    End Function

End Class
