''' <summary>
''' Solves and lays out a subtraction exercise, first number minus second, drawn either as a
''' vertical stack with a divider and an answer line or as one horizontal row ending in an equals
''' sign and the answer. CreateStructure builds keyed labels and lines for the chosen orientation.
''' RefreshStructureFormat fills their text, font and colour and measures them. CalculateDimensions
''' sums those sizes into InnerWidth and InnerHeight, and SetLocationLeft and SetLocationTop then
''' place each piece from those totals, so the calls must run in that order. Edit rewrites the
''' numbers from a dialog and recomputes the solution, while WriteXml saves only the numbers.
''' </summary>
Public Class AdvancedSubtractionExercise
    Inherits LabelLineExercise

    Public Sub New(ByVal numberGroup As MyMath.NumberGroup)
        MyBase.New(numberGroup)
    End Sub

    '*** METHODS ***

    Public Overrides Sub CalculateSolution()
        ' Only the first two numbers are used, so NumberGroup must hold at least two; any further
        ' numbers still get labels but take no part in the result. Example: 12.5 minus 3.25 gives
        ' 9.25, whose two places become DecimalPlaces.
        Dim n1 As MyMath.Number = NumberGroup.Numbers(0)
        Dim n2 As MyMath.Number = NumberGroup.Numbers(1)
        NumberGroup.Solution.DecimalValue = n1.DecimalValue - n2.DecimalValue
        NumberGroup.Solution.Currency = NumberGroup.Numbers(0).Currency 'The answer will be a monetary amount if the first number is a monetary amount.
        NumberGroup.Solution.DecimalPlaces = MyMath.Utilities.GetNumberOfDecimalPlaces(NumberGroup.Solution.DecimalValue)
        ' Decimal padding is switched on only for the vertical layout; the horizontal row leaves
        ' it off.
        If NumberGroup.VerticalOrientation = True Then
            NumberGroup.Solution.DecimalPadding = True
        Else
            NumberGroup.Solution.DecimalPadding = False
        End If
        ' SetFormatting runs last so it sees the value, currency, place count and padding set
        ' above.
        NumberGroup.Solution.SetFormatting()
    End Sub

    ''' <summary>
    ''' Clearing both collections first lets the structure be rebuilt after an orientation change
    ''' without keeping labels from the previous layout.
    ''' </summary>
    Public Overrides Sub CreateStructure(ByVal newOrientation As Enumerations.OrientationEnumeration)
        Orientation = newOrientation
        Labels.Clear()
        Lines.Clear()

        If Orientation = Enumerations.OrientationEnumeration.Vertical Then
            CreateNewStructureVertical()
        Else
            CreateNewStructureHorizontal()
        End If
    End Sub

    ''' <summary>
    ''' Order in Labels is number labels, answer, then a single minus sign; the layout and
    ''' text-filling methods walk Labels in sequence and depend on it.
    ''' </summary>
    Private Sub CreateNewStructureVertical()
        Dim lbl As Components.XLabel
        Dim ln As Components.XLine

        Dim i As Integer
        For i = 0 To NumberGroup.Numbers.Count - 1
            lbl = New Components.XLabel
            lbl.Alignment = StringAlignment.Far
            Labels.Add(lbl, "number")
        Next

        lbl = New Components.XLabel
        lbl.Alignment = StringAlignment.Far
        Labels.Add(lbl, "answer")

        lbl = New Components.XLabel
        Labels.Add(lbl, "operand")

        ln = New Components.XLine
        Lines.Add(ln, "divider")

        ln = New Components.XLine
        Lines.Add(ln, "answerLine")
    End Sub

    ''' <summary>
    ''' Builds the row in reading order, each number followed by a minus sign except the last, which
    ''' gets the equals sign; with two numbers the keys run number, operand, number, equals, answer.
    ''' Several labels can share the operand key here, so horizontal code never looks operand up by
    ''' key.
    ''' </summary>
    Private Sub CreateNewStructureHorizontal()
        Dim lbl As Components.XLabel
        Dim ln As Components.XLine

        Dim i As Integer
        For i = 0 To NumberGroup.Numbers.Count - 1
            lbl = New Components.XLabel()
            lbl.Alignment = StringAlignment.Far
            Labels.Add(lbl, "number")
            If i = NumberGroup.Numbers.Count - 1 Then
                lbl = New Components.XLabel()
                lbl.Alignment = StringAlignment.Far
                Labels.Add(lbl, "equals")
            Else
                lbl = New Components.XLabel()
                lbl.Alignment = StringAlignment.Far
                Labels.Add(lbl, "operand")
            End If
        Next

        lbl = New Components.XLabel
        lbl.Alignment = StringAlignment.Far
        Labels.Add(lbl, "answer")

        ln = New Components.XLine()
        Lines.Add(ln, "answerLine")
    End Sub

    ''' <summary>
    ''' The counter i pairs the k-th number label with Numbers(k), which holds because both builders
    ''' add number labels in Numbers order. Label sizes are measured here, so they are only current
    ''' after this call.
    ''' </summary>
    Public Overrides Sub RefreshStructureFormat(ByVal font As System.Drawing.Font, ByVal color As System.Drawing.Color, ByVal keyColor As System.Drawing.Color)
        Dim lbl As Components.XLabel
        Dim ln As Components.XLine

        Dim i As Integer
        For Each lbl In Labels
            Select Case lbl.Key
                Case "number"
                    lbl.Text = NumberGroup.Numbers(i).FormattedValue
                    i += 1
                    lbl.Font = font
                    lbl.CalculateDimensions()
                    lbl.Color = color

                Case "operand"
                    lbl.Text = My.Resources.SymbolSubtraction
                    lbl.Font = font
                    lbl.Color = color
                    lbl.CalculateDimensions()

                Case "equals"
                    lbl.Text = My.Resources.SymbolEquivalent
                    lbl.Font = font
                    lbl.Color = color
                    lbl.CalculateDimensions()

                ' Only the answer takes keyColor, which ApplyKeyColorChange can later change alone
                ' without reformatting.
                Case "answer"
                    lbl.Text = NumberGroup.Solution.FormattedValue
                    lbl.Font = font
                    lbl.Color = keyColor
                    lbl.CalculateDimensions()

            End Select
        Next

        For Each ln In Lines
            ln.Color = color
        Next
    End Sub

    Public Overrides Sub ApplyKeyColorChange(ByVal keyColor As System.Drawing.Color)
        Labels("answer").Color = keyColor
    End Sub

    ''' <summary>
    ''' Relies on label sizes measured by RefreshStructureFormat; the width helpers also set
    ''' OuterWidth by adding the numbering area.
    ''' </summary>
    Public Overrides Sub CalculateDimensions()
        If Orientation = Enumerations.OrientationEnumeration.Vertical Then
            CalculateInnerWidthVertical()
            CalculateInnerHeightVertical()
        Else
            CalculateInnerWidthHorizontal()
            CalculateInnerHeightHorizontal()
        End If
    End Sub

    ''' <summary>
    ''' The first number's width is the base; a later number wider than the base less
    ''' CurrencyAlignmentFactor widens the stack to its width plus the factor, leaving room for the
    ''' leftward shift later numbers get. Example with a factor of 4: widths 40 then 38 give 40,
    ''' then 38 &gt; 36 so 42.
    ''' </summary>
    Private Sub CalculateInnerWidthVertical()
        Dim i As Integer
        Dim lbl As Components.XLabel
        Dim w As Integer
        For Each lbl In Labels
            'find width of longest label in the stack
            If lbl.Key = "number" Then
                If i = 0 Then
                    w = lbl.Width
                Else
                    If lbl.Width > w - CurrencyAlignmentFactor Then
                        w = lbl.Width + CurrencyAlignmentFactor 'adjust width of widest number to align decimal places in stack
                    End If
                End If
                i = i + 1
            End If
        Next
        ' The minus sign sits at the left edge of the same block, so its width is added once.
        w += Labels("operand").Width

        InnerWidth = w
        OuterWidth = w + ExerciseNumberingAreaWidth
    End Sub

    ''' <summary>
    ''' Adds each label's width plus a 2-unit gap, the same step SetLocationLeftHorizontal uses, so
    ''' the last label ends 2 short of InnerWidth.
    ''' </summary>
    Private Sub CalculateInnerWidthHorizontal()
        Dim i As Integer
        Dim w As Integer = 0
        For i = 0 To Labels.Count - 1
            w += Labels(i).Width
            w += 2
        Next

        InnerWidth = w
        OuterWidth = w + ExerciseNumberingAreaWidth
    End Sub

    ''' <summary>
    ''' Stacks the number heights, then the answer height with the 2-unit gap left above it, then
    ''' the answer line's Width; the operand is not counted because it shares the last number's row.
    ''' </summary>
    Private Sub CalculateInnerHeightVertical()
        Dim i As Integer
        Dim h As Integer = 0

        For i = 0 To Labels.Count - 1
            If Labels(i).Key = "number" Then
                h += Labels(i).Height
            End If
        Next

        h += Labels("answer").Height + 2
        h += Lines("answerLine").Width

        InnerHeight = h
    End Sub

    ''' <summary>
    ''' All labels share one top in this layout, so the answer's height stands for the whole row.
    ''' </summary>
    Private Sub CalculateInnerHeightHorizontal()
        Dim h As Integer
        h = Labels("answer").Height
        InnerHeight = h
    End Sub

    ''' <summary>
    ''' The vertical helper reads InnerWidth, so CalculateDimensions must have run first.
    ''' </summary>
    Public Overrides Sub SetLocationLeft(ByVal left As Integer, ByVal columnWidth As Integer)
        MyBase.SetLocationLeft(left, columnWidth)
        If Orientation = Enumerations.OrientationEnumeration.Vertical Then
            SetLocationLeftVertical(left)
        Else
            SetLocationLeftHorizontal(left, columnWidth)
        End If
    End Sub

    ''' <summary>
    ''' Right-aligns to the inner area's right edge: the first number and the answer sit flush,
    ''' later numbers sit CurrencyAlignmentFactor further left, and the minus sign sits at the left
    ''' edge; both lines span the full inner width.
    ''' </summary>
    Private Sub SetLocationLeftVertical(ByVal left As Integer)
        Labels("operand").Left = left + ExerciseNumberingAreaWidth
        Labels("answer").Left = left + ExerciseNumberingAreaWidth + InnerWidth - Labels("answer").Width

        Dim i As Integer
        Dim lbl As Components.XLabel
        For Each lbl In Labels
            If lbl.Key = "number" Then
                If i = 0 Then
                    lbl.Left = left + ExerciseNumberingAreaWidth + InnerWidth - lbl.Width
                Else
                    lbl.Left = left + ExerciseNumberingAreaWidth + InnerWidth - lbl.Width - CurrencyAlignmentFactor
                End If
                i = i + 1
            End If
        Next

        Lines("divider").X1 = left + ExerciseNumberingAreaWidth
        Lines("divider").X2 = left + ExerciseNumberingAreaWidth + InnerWidth
        Lines("answerLine").X1 = left + ExerciseNumberingAreaWidth
        Lines("answerLine").X2 = left + ExerciseNumberingAreaWidth + InnerWidth
    End Sub

    ''' <summary>
    ''' The answer line runs from the answer's left edge to left plus columnWidth, the column's
    ''' right side rather than the end of the answer.
    ''' </summary>
    Private Sub SetLocationLeftHorizontal(ByVal left As Integer, ByVal columnWidth As Integer)
        Dim currentX As Integer = left + ExerciseNumberingAreaWidth
        Dim lbl As Components.XLabel
        For Each lbl In Labels
            lbl.Left = currentX
            currentX += lbl.Width + 2
        Next

        Lines("answerLine").X1 = Labels("answer").Left
        Lines("answerLine").X2 = left + columnWidth
    End Sub

    ''' <summary>
    ''' Both helpers read the Top property, not the argument, after the base call has run.
    ''' </summary>
    Public Overrides Sub SetLocationTop(ByVal top As Integer)
        MyBase.SetLocationTop(top)
        If Orientation = Enumerations.OrientationEnumeration.Vertical Then
            SetLocationTopVertical()
        Else
            SetLocationTopHorizontal()
        End If
    End Sub

    ''' <summary>
    ''' Numbers stack downward from Top; because operand follows answer in Labels, lastNumberTop
    ''' already holds the last number's top when it is reached, putting the minus sign on that row.
    ''' The answer sits 2 below the stack, the divider 1 above the answer, the answer line along its
    ''' bottom.
    ''' </summary>
    Private Sub SetLocationTopVertical()
        Dim currentY As Integer = Top
        Dim lastNumberTop As Integer = 0 'keeps track of Top property of last number in the list so that "operand" can be set to equal the Top of the last "number" in the list
        Dim lbl As Components.XLabel
        For Each lbl In Labels
            Select Case lbl.Key
                Case "number"
                    lbl.Top = currentY
                    lastNumberTop = currentY
                    currentY += lbl.Height

                Case "operand"
                    lbl.Top = lastNumberTop

                Case "answer"
                    lbl.Top = currentY + 2

            End Select
        Next
        Lines("divider").Y1 = Labels("answer").Top - 1
        Lines("divider").Y2 = Labels("answer").Top - 1
        Lines("answerLine").Y1 = Labels("answer").Top + Labels("answer").Height
        Lines("answerLine").Y2 = Labels("answer").Top + Labels("answer").Height
    End Sub

    Private Sub SetLocationTopHorizontal()
        Dim lbl As Components.XLabel
        For Each lbl In Labels
            lbl.Top = Top
        Next
        Lines("answerLine").Y1 = Labels("answer").Top + Labels("answer").Height
        Lines("answerLine").Y2 = Labels("answer").Top + Labels("answer").Height
    End Sub

    ''' <summary>
    ''' Values are written in the invariant culture so the file reads the same under any locale; a
    ''' Nothing writer is returned untouched.
    ''' </summary>
    Public Overrides Function WriteXml(ByVal writer As System.Xml.XmlTextWriter) As System.Xml.XmlTextWriter
        If Not writer Is Nothing Then
            writer.WriteStartElement("exercise")

            Dim i As Integer
            For i = 0 To NumberGroup.Numbers.Count - 1
                writer.WriteStartElement("number")
                writer.WriteAttributeString("value", NumberGroup.Numbers(i).GeneratedValue.ToString(System.Globalization.CultureInfo.InvariantCulture))
                writer.WriteAttributeString("decimalPlaces", NumberGroup.Numbers(i).DecimalPlaces.ToString(System.Globalization.CultureInfo.InvariantCulture))
                writer.WriteEndElement()
            Next

            writer.WriteEndElement()
        End If
        Return writer
    End Function

    ''' <summary>
    ''' Returns True after OK with every number rewritten; on any other result the editor is
    ''' disposed and the function returns Visual Basic's default False. TextBoxArray needs at least
    ''' as many boxes as there are numbers.
    ''' </summary>
    Public Overrides Function Edit() As Boolean
        Dim i As Integer
        Dim n As MyMath.Number
        Dim panelText As String
        Dim tempValue As Decimal

        Dim editor As New AdvancedSubtractionEditor

        editor.GroupBox1.Text = ExerciseNumber.Text
        For Each n In NumberGroup.Numbers
            editor.TextBoxArray(i).Text = n.DecimalValue
            editor.TextBoxArray(i).Enabled = True
            i += 1
        Next

        Dim myDialogResult As DialogResult = editor.ShowDialog()

        If myDialogResult = DialogResult.OK Then
            i = 0
            For Each n In NumberGroup.Numbers
                'Set object property from modified input: DecimalPlaces, GeneratedValue, ModifiedValue, SolutionValue
                panelText = editor.TextBoxArray(i).Text
                ' An empty box sets the number to 0; other text goes through CDec, which uses the
                ' current culture and throws on text it cannot parse.
                If panelText <> String.Empty Then
                    tempValue = CDec(editor.TextBoxArray(i).Text)
                    n.DecimalPlaces = MyMath.Utilities.GetNumberOfDecimalPlaces(tempValue)
                    ' Currency values keep two places. One place or none multiplies by 100,
                    ' so 4.5 becomes 450.0 and 4 becomes 400 before RemoveDecimals.
                    If n.Currency = True Then
                        If n.DecimalPlaces > 2 Then
                            ' Math.Round on a Decimal rounds midpoints to even, so 2.125 becomes
                            ' 2.12 and 2.135 becomes 2.14.
                            tempValue = Math.Round(tempValue, 2)
                            n.DecimalPlaces = MyMath.Utilities.GetNumberOfDecimalPlaces(tempValue)
                        End If
                        If n.DecimalPlaces = 1 Then
                            tempValue = tempValue * 100
                        End If
                        If n.DecimalPlaces = 0 Then
                            tempValue = tempValue * 100
                        End If
                        n.DecimalPlaces = 2
                    End If

                    n.GeneratedValue = MyMath.Utilities.RemoveDecimals(tempValue)
                Else
                    n.GeneratedValue = 0
                End If
                ' ModifiedValue is reset to the new GeneratedValue, so earlier modifications do
                ' not survive an edit.
                n.ModifiedValue = n.GeneratedValue
                n.SetDecimalFormatting()
                i += 1
            Next
            ' The solution is recomputed only after every number is updated, since it reads the
            ' first two.
            CalculateSolution()
            editor.Dispose()
            Return True
        End If
        editor.Dispose()
    End Function

    Public Overrides Function Clone() As Object
        ' The shallow copy is passed to the Clone overload taking an exercise, and that overload's
        ' result is returned.
        Dim newExercise As AdvancedSubtractionExercise = MemberwiseClone()
        newExercise = Clone(newExercise)
        Return newExercise
    End Function

End Class
