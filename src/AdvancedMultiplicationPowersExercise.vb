' Lays out and solves a two-number multiplication exercise as a set of keyed labels and lines,
' stacked in a column or set in a single row. CalculateSolution and Edit set the numbers and their
' product. CreateStructure builds the labels and lines for the chosen orientation,
' RefreshStructureFormat fills in their text and measures them, CalculateDimensions sums those
' sizes, and SetLocationLeft and SetLocationTop place them. Each layout step reads what the one
' before it set: labels need measured sizes before dimensions are summed, and InnerWidth must be
' known before left positions are set. Label keys tie the steps together, and the order in which
' labels were added drives both number matching and left-to-right placement.
Imports System.Globalization
Imports System.Xml

Public Class AdvancedMultiplicationPowersExercise
    Inherits LabelLineExercise

    Public Sub New(ByVal numberGroup As MyMath.NumberGroup)
        MyBase.New(numberGroup)
    End Sub

    ''' <summary>
    ''' Uses only the first two numbers. The product takes the currency flag of the first number,
    ''' and GetNumberOfDecimalPlaces counts its places from the product itself; for example, 1.5
    ''' times 2.4 gives the Decimal 3.60.
    ''' </summary>
    Public Overrides Sub CalculateSolution()
        Dim multiplicand1 As MyMath.Number = NumberGroup.Numbers(0)
        Dim multiplicand2 As MyMath.Number = NumberGroup.Numbers(1)

        NumberGroup.Solution.DecimalValue = multiplicand1.DecimalValue * multiplicand2.DecimalValue
        NumberGroup.Solution.Currency = NumberGroup.Numbers(0).Currency
        NumberGroup.Solution.DecimalPadding = False
        NumberGroup.Solution.DecimalPlaces = MyMath.Utilities.GetNumberOfDecimalPlaces(NumberGroup.Solution.DecimalValue)

        ' SetFormatting runs last so it sees the final value, currency flag and place count.
        NumberGroup.Solution.SetFormatting()
    End Sub

    Public Overrides Sub CreateStructure(ByVal orientation As ZallaLor.MathResourceStudio5.Enumerations.OrientationEnumeration)
        Me.Orientation = orientation
        ' Both collections are cleared first so the structure can be rebuilt, for example after an
        ' orientation change, without keeping the old labels and lines.
        Labels.Clear()
        Lines.Clear()

        If Me.Orientation = Enumerations.OrientationEnumeration.Vertical Then
            CreateNewStructureVertical()
        Else
            CreateNewStructureHorizontal()
        End If
    End Sub

#Region "CreateStructureVertical/Horizontal"
    ''' <summary>
    ''' Labels are added as each number, then the answer, then the operand; SetLocationTopVertical
    ''' relies on the operand coming after the numbers. The divider and answerLine are the two
    ''' lines.
    ''' </summary>
    Private Sub CreateNewStructureVertical()
        'Create template objects for values which may or may not have a value
        Dim numberLabel As Components.XLabel
        Dim answerLabel As Components.XLabel
        Dim operandLabel As Components.XLabel
        Dim dividerLine As Components.XLine
        Dim answerLine As Components.XLine

        For i As Integer = 0 To NumberGroup.Numbers.Count - 1
            numberLabel = New Components.XLabel()
            numberLabel.Alignment = StringAlignment.Far
            Labels.Add(numberLabel, "number")
        Next

        answerLabel = New Components.XLabel()
        answerLabel.Alignment = StringAlignment.Far
        Labels.Add(answerLabel, "answer")

        operandLabel = New Components.XLabel()
        Labels.Add(operandLabel, "operand")

        dividerLine = New Components.XLine()
        Lines.Add(dividerLine, "divider")

        answerLine = New Components.XLine()
        Lines.Add(answerLine, "answerLine")
    End Sub
    ''' <summary>
    ''' In a row, number labels alternate with operand labels, and the last number is followed by
    ''' the equals label and then the answer, so two numbers give number, operand, number, equals,
    ''' answer. No divider is created, so only vertical code may look up "divider".
    ''' </summary>
    Private Sub CreateNewStructureHorizontal()
        'Create template objects for values which may or may not have a value
        Dim numberLabel As Components.XLabel
        Dim answerLabel As Components.XLabel
        Dim answerLine As Components.XLine

        For i As Integer = 0 To NumberGroup.Numbers.Count - 1
            numberLabel = New Components.XLabel()
            numberLabel.Alignment = StringAlignment.Far
            Labels.Add(numberLabel, "number")

            If i = NumberGroup.Numbers.Count - 1 Then
                numberLabel = New Components.XLabel()
                numberLabel.Alignment = StringAlignment.Far
                Labels.Add(numberLabel, "equals")
            Else
                numberLabel = New Components.XLabel()
                numberLabel.Alignment = StringAlignment.Far
                Labels.Add(numberLabel, "operand")
            End If
        Next

        answerLabel = New Components.XLabel()
        answerLabel.Alignment = StringAlignment.Far
        Labels.Add(answerLabel, "answer")

        answerLine = New Components.XLine()
        Lines.Add(answerLine, "answerLine")
    End Sub
#End Region

    ''' <summary>
    ''' Walks the labels in insertion order and gives the nth "number" label the nth number's text,
    ''' so labels must have been created in the same order as NumberGroup.Numbers. Each label is
    ''' measured here with the new font, and the dimension methods later read those sizes.
    ''' </summary>
    Public Overrides Sub RefreshStructureFormat(ByVal font As System.Drawing.Font, ByVal color As System.Drawing.Color, ByVal keyColor As System.Drawing.Color)
        'Update format for number depending on placement of value
        Dim index As Integer
        For Each item As Components.XLabel In Labels
            Select Case item.Key
                Case "number"
                    item.Text = NumberGroup.Numbers(index).FormattedValue
                    index += 1
                    item.Font = font
                    item.CalculateDimensions()
                    item.Color = color

                Case "operand"
                    item.Text = My.Resources.SymbolMultiplication
                    item.Font = font
                    item.Color = color
                    item.CalculateDimensions()

                Case "equals"
                    item.Text = My.Resources.SymbolEquivalent
                    item.Font = font
                    item.Color = color
                    item.CalculateDimensions()

                ' Only the answer uses keyColor, which keeps it in step with ApplyKeyColorChange.
                Case "answer"
                    item.Text = NumberGroup.Solution.FormattedValue
                    item.Font = font
                    item.Color = keyColor
                    item.CalculateDimensions()
            End Select
        Next

        ' Lines have no text to measure, so only their color changes.
        For Each item As Components.XLine In Lines
            item.Color = color
        Next
    End Sub

    Public Overrides Sub ApplyKeyColorChange(ByVal keyColor As System.Drawing.Color)
        'The answer value should be the only thing to change if keyColor property is updated
        Labels("answer").Color = keyColor
    End Sub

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
    ''' The first number sets the base width. Each later number wider than that base minus
    ''' CurrencyAlignmentFactor sets the width to its own width plus the factor, which leaves room
    ''' for the leftward shift in SetLocationLeftVertical. Example: widths 40 and 50 with a factor
    ''' of 5 start at 40; 50 exceeds 35, so the width becomes 55.
    ''' </summary>
    Private Sub CalculateInnerWidthVertical()
        'Determine width by most wide value + space for the math operand
        Dim numbersIndex As Integer = 0
        Dim numbers As Integer = 0

        For Each item As Components.XLabel In Labels
            If item.Key = "number" Then
                If numbersIndex = 0 Then
                    numbers = item.Width
                ElseIf item.Width > numbers - CurrencyAlignmentFactor Then
                    numbers = item.Width + CurrencyAlignmentFactor
                End If
                numbersIndex += 1
            End If
        Next

        ' This second pass makes sure the width is never narrower than any single number label; in
        ' the 40/50 example, 55 stands.
        For i As Integer = 0 To Labels.Count - 1
            If Labels(i).Key = "number" Then
                If Labels(i).Width > numbers Then numbers = Labels(i).Width
            End If
        Next

        ' Numbers are right-aligned and the operand sits at the left edge, so the operand's width
        ' is added on top; an operand 10 wide gives an InnerWidth of 65 in the example.
        numbers += Labels("operand").Width

        InnerWidth = numbers
        ' OuterWidth adds the numbering area that sits before the exercise.
        OuterWidth = numbers + ExerciseNumberingAreaWidth
    End Sub
    ''' <summary>
    ''' Sums every label width plus a 2-pixel gap each, the same gap SetLocationLeftHorizontal
    ''' leaves, so the five labels of two numbers add 10 pixels.
    ''' </summary>
    Private Sub CalculateInnerWidthHorizontal()
        Dim width As Integer

        For i As Integer = 0 To Labels.Count - 1
            width += Labels(i).Width
            width += 2
        Next

        InnerWidth = width
        OuterWidth = width + ExerciseNumberingAreaWidth
    End Sub

    ''' <summary>
    ''' Stacked numbers add their heights. The answer adds its height plus the 2-pixel gap
    ''' SetLocationTopVertical leaves above it, and answerLine's Width is added for the line under
    ''' the answer.
    ''' </summary>
    Private Sub CalculateInnerHeightVertical()
        'Max height + divider height + answer height + space before divider + space before answer
        Dim height As Integer

        For i As Integer = 0 To Labels.Count - 1
            If Labels(i).Key = "number" Then height += Labels(i).Height
        Next

        height += Labels("answer").Height + 2
        height += Lines("answerLine").Width

        InnerHeight = height
    End Sub
    Private Sub CalculateInnerHeightHorizontal()
        'Every text element starts and ends at the same vertical coordinate. No need to loop through
        'Simply taking the height of any interior element(label, line, etc) and setting that as the inner height of the structure.
        Dim index As Integer

        index = Labels("answer").Height

        InnerHeight = index
    End Sub

    ''' <summary>
    ''' The base class runs first, then orientation-specific placement. Vertical placement reads
    ''' InnerWidth, so CalculateDimensions must already have run.
    ''' </summary>
    Public Overrides Sub SetLocationLeft(ByVal left As Integer, ByVal columnWidth As Integer)
        'Loop through elements and set xy coordinates
        MyBase.SetLocationLeft(left, columnWidth)

        If Orientation = Enumerations.OrientationEnumeration.Vertical Then
            SetLocationLeftVertical(left)
        Else
            SetLocationLeftHorizontal(left, columnWidth)
        End If
    End Sub
    ''' <summary>
    ''' Positions are measured from left plus the numbering area. The operand is at the left edge,
    ''' the answer is right-aligned to InnerWidth, and both lines span the full inner width.
    ''' </summary>
    Private Sub SetLocationLeftVertical(ByVal left As Integer)
        Labels("operand").Left = left + ExerciseNumberingAreaWidth
        Labels("answer").Left = left + ExerciseNumberingAreaWidth + InnerWidth - Labels("answer").Width

        Dim index As Integer
        For Each item As Components.XLabel In Labels
            If item.Key = "number" Then
                ' The first number ends at the right edge, and each later number ends
                ' CurrencyAlignmentFactor short of it; with InnerWidth 65, a factor of 5 and width
                ' 50, a second number starts 10 pixels into the exercise area.
                If index = 0 Then
                    item.Left = left + ExerciseNumberingAreaWidth + InnerWidth - item.Width
                Else
                    item.Left = left + ExerciseNumberingAreaWidth + InnerWidth - item.Width - CurrencyAlignmentFactor
                End If
                index += 1
            End If
        Next

        Lines("divider").X1 = left + ExerciseNumberingAreaWidth
        Lines("divider").X2 = left + ExerciseNumberingAreaWidth + InnerWidth

        Lines("answerLine").X1 = left + ExerciseNumberingAreaWidth
        Lines("answerLine").X2 = left + ExerciseNumberingAreaWidth + InnerWidth
    End Sub
    ''' <summary>
    ''' Labels are placed in insertion order with 2-pixel gaps, as CalculateInnerWidthHorizontal
    ''' assumes. answerLine starts under the answer and runs to the right edge of the column, so it
    ''' uses columnwidth rather than InnerWidth.
    ''' </summary>
    Private Sub SetLocationLeftHorizontal(ByVal left As Integer, ByVal columnwidth As Integer)
        'Numbers aren't rightaligned. Starts from left point and working to the right.
        Dim currentLeft As Integer
        currentLeft = left + ExerciseNumberingAreaWidth

        For Each item As Components.XLabel In Labels
            item.Left = currentLeft
            currentLeft += item.Width + 2
        Next

        Lines("answerLine").X1 = Labels("answer").Left
        Lines("answerLine").X2 = left + columnwidth

    End Sub

    ''' <summary>
    ''' The base SetLocationTop runs first because both helpers read Top rather than the parameter.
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
    ''' Numbers take successive tops, the answer goes 2 pixels below the last number, and the
    ''' operand takes the last number's top. Example: with Top 100 and two numbers 20 high, the
    ''' numbers sit at 100 and 120, the answer at 142 and the operand at 120.
    ''' </summary>
    Private Sub SetLocationTopVertical()
        'Loop through elements and set xy coordinates
        Dim currentTop As Integer
        currentTop = Top
        Dim numberTop As Integer = 0

        For Each item As Components.XLabel In Labels
            Select Case item.Key
                Case "number"
                    item.Top = currentTop
                    numberTop = currentTop
                    currentTop += item.Height
                Case "operand"
                    item.Top = numberTop
                Case "answer"
                    item.Top = currentTop + 2
            End Select
        Next

        ' The divider goes one pixel above the answer, inside the 2-pixel gap; answerLine runs
        ' along the answer's bottom edge.
        Lines("divider").Y1 = Labels("answer").Top - 1
        Lines("divider").Y2 = Labels("answer").Top - 1

        Lines("answerLine").Y1 = Labels("answer").Top + Labels("answer").Height
        Lines("answerLine").Y2 = Labels("answer").Top + Labels("answer").Height
    End Sub
    ''' <summary>
    ''' Every label shares Top, and answerLine sits under the answer.
    ''' </summary>
    Private Sub SetLocationTopHorizontal()
        For Each item As Components.XLabel In Labels
            item.Top = Top
        Next

        Lines("answerLine").Y1 = Labels("answer").Top + Labels("answer").Height
        Lines("answerLine").Y2 = Labels("answer").Top + Labels("answer").Height
    End Sub

#Region "Write Xml"
    ''' <summary>
    ''' Writes an exercise element with a number child for each of the first two numbers: the first
    ''' number's GeneratedValue and the second number's ModifiedValue, each with its decimal places.
    ''' Invariant culture keeps the decimal separator a period on any locale. A Nothing writer
    ''' writes nothing and is returned as is.
    ''' </summary>
    Public Overrides Function WriteXml(ByVal writer As XmlTextWriter) As XmlTextWriter
        If writer Is Nothing = False Then
            Dim valueString As String = String.Empty
            Dim placesString As String = String.Empty

            writer.WriteStartElement("exercise")

            writer.WriteStartElement("number")

            valueString = NumberGroup.Numbers(0).GeneratedValue.ToString(CultureInfo.InvariantCulture)
            placesString = NumberGroup.Numbers(0).DecimalPlaces.ToString(CultureInfo.InvariantCulture)

            writer.WriteAttributeString("value", valueString)
            writer.WriteAttributeString("decimalPlaces", placesString)

            writer.WriteEndElement()

            writer.WriteStartElement("number")

            valueString = NumberGroup.Numbers(1).ModifiedValue.ToString(CultureInfo.InvariantCulture)
            placesString = NumberGroup.Numbers(1).DecimalPlaces.ToString(CultureInfo.InvariantCulture)

            writer.WriteAttributeString("value", valueString)
            writer.WriteAttributeString("decimalPlaces", placesString)

            writer.WriteEndElement()
            writer.WriteEndElement()
        End If

        Return writer
    End Function

    ''' <summary>
    ''' Fills one editor text box for each number from DecimalValue. Values are written back and the
    ''' solution recomputed only when the dialog returns OK, giving True; any other result gives
    ''' False. Using disposes the dialog on either return.
    ''' </summary>
    Public Overrides Function Edit() As Boolean
        Using dialog As New AdvancedMultiplicationEditor
        dialog.GroupBox1.Text = ExerciseNumber.Text
        Dim index As Integer

        'Load existing values
        For Each item As MyMath.Number In NumberGroup.Numbers
            ' CStr here and CDec below both use the current culture, so values round-trip in the
            ' user's format.
            dialog.TextBoxArray(index).Text = CStr(item.DecimalValue)
            dialog.TextBoxArray(index).Enabled = True
            index += 1
        Next

        Dim result As System.Windows.Forms.DialogResult
        result = dialog.ShowDialog()


        If result = System.Windows.Forms.DialogResult.OK Then
            index = 0

            For Each item As MyMath.Number In NumberGroup.Numbers
                Dim value As Decimal

                ' An empty box sets the number to zero; any other text is converted with CDec.
                If dialog.TextBoxArray(index).Text <> String.Empty Then
                    value = CDec(dialog.TextBoxArray(index).Text)
                    item.DecimalPlaces = MyMath.Utilities.GetNumberOfDecimalPlaces(value)

                    ' Currency numbers always end up with two decimal places. Whole amounts are
                    ' multiplied by 100, and so are one-place amounts, so 3 becomes 300 and 3.5
                    ' becomes 350.0 before RemoveDecimals.
                    If item.Currency Then
                        ' Math.Round defaults to rounding half to even, so 2.345 becomes 2.34 and
                        ' 2.355 becomes 2.36. Places are counted again because the rounded value
                        ' may have fewer.
                        If item.DecimalPlaces > 2 Then
                            value = Math.Round(value, 2)
                            item.DecimalPlaces = MyMath.Utilities.GetNumberOfDecimalPlaces(value)
                        End If
                        If item.DecimalPlaces = 1 Then value = Decimal.Multiply(value, 100)
                        If item.DecimalPlaces = 0 Then value = Decimal.Multiply(value, 100)
                        ' Two-place values such as 3.25 pass through unscaled, and every currency
                        ' number then records 2 places.
                        item.DecimalPlaces = 2
                    End If
                    item.GeneratedValue = MyMath.Utilities.RemoveDecimals(value)
                Else
                    item.GeneratedValue = 0
                End If

                ' ModifiedValue is reset to match, dropping any earlier modification, before the
                ' decimal formatting is rebuilt.
                item.ModifiedValue = item.GeneratedValue
                item.SetDecimalFormatting()
                index += 1
            Next

            ' Recalculated so the product reflects the edited numbers.
            CalculateSolution()
            Return True
        End If

        Return False
        End Using
    End Function
#End Region

    ''' <summary>
    ''' MemberwiseClone makes a shallow copy, which is passed to the base Clone overload; that
    ''' call's result is returned.
    ''' </summary>
    Public Overrides Function Clone() As Object
        Dim x As AdvancedMultiplicationPowersExercise = DirectCast(MyBase.MemberwiseClone(), AdvancedMultiplicationPowersExercise)

        x = CType(MyBase.Clone(x), AdvancedMultiplicationPowersExercise)

        Return x
    End Function
End Class
