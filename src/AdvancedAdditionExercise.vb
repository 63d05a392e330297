Imports ZallaLor.MathResourceStudio5.MyMath
Imports ZallaLor.MathResourceStudio5.Components
Imports ZallaLor.MathResourceStudio5.Enumerations


''' <summary>
''' Two-addend addition exercise. Labels are keyed "number", "operand", "equals" and "answer"; lines
''' are keyed "divider" and "answerLine". Several labels can share the "number" key.
''' </summary>
Public Class AdvancedAdditionExercise
    Inherits LabelLineExercise

    Public Sub New(ByVal numberGroup As NumberGroup)
        MyBase.New(numberGroup)
    End Sub

#Region "Calculations"

    ''' <summary>
    ''' Sets the correct answer(s) for the exercise.
    ''' </summary>
    Public Overrides Sub CalculateSolution()
        ' Define the local variables.
        Dim num1 As Number
        Dim num2 As Number

        ' Set default values for the local variables.
        num1 = NumberGroup.Numbers(0)
        ' Only the first two numbers are summed, so the group must hold at least two.
        num2 = NumberGroup.Numbers(1)

        ' Calculate the sum of the two addends.
        NumberGroup.Solution.DecimalValue = num1.DecimalValue + num2.DecimalValue
        ' The solution takes its currency setting from the first addend only.
        NumberGroup.Solution.Currency = NumberGroup.Numbers(0).Currency
        NumberGroup.Solution.DecimalPlaces = Utilities.GetNumberOfDecimalPlaces(NumberGroup.Solution.DecimalValue)
        ' Padding is on only in vertical layout, where the answer is stacked under the addends.
        If NumberGroup.VerticalOrientation = True Then
            NumberGroup.Solution.DecimalPadding = True
        Else
            NumberGroup.Solution.DecimalPadding = False
        End If
        NumberGroup.Solution.SetFormatting()
    End Sub

#End Region

#Region "Create Structure"
    ''' <summary>
    ''' Organizes the individual math elements into data structures.
    ''' </summary>
    ''' <param name="orientation">Enumeration value that determines the general placement of the numbers and math symbols.</param>
    Public Overrides Sub CreateStructure(ByVal orientation As Enumerations.OrientationEnumeration)
        ' Set the orientation to be used for creating a new structure.
        Me.Orientation = orientation

        ' Remove the current elements.
        Labels.Clear()
        ' Both collections are rebuilt, so labels from the previous orientation never get laid out
        ' with the new ones.
        Lines.Clear()

        ' Orientation is set before building because every later layout pass branches on it. A
        ' mismatch would look up keys that only one layout creates, such as "divider".
        If Me.Orientation = OrientationEnumeration.Vertical Then
            CreateNewStructureVertical()
        Else
            CreateNewStructureHorizontal()
        End If
    End Sub

    ''' <summary>
    ''' Creates the new structure when the Orientation is Vertical.
    ''' </summary>
    Private Sub CreateNewStructureVertical()
        ' Define the local variables.
        Dim spaceIter As Integer
        Dim tempLabel As XLabel
        Dim tempLine As XLine

        ' Set default values for the local variables.
        spaceIter = 0

        ' CREATE A DATA STRUCTURE FOR THE NUMBERS.
        For spaceIter = 0 To NumberGroup.Numbers.Count - 1
            ' Create a new label for each number.
            tempLabel = New XLabel
            ' Far alignment right-aligns the digits so place values line up in the column.
            tempLabel.Alignment = StringAlignment.Far

            ' Store the label in a data structure.
            Labels.Add(tempLabel, "number")
        Next

        ' Create a new label for the answer to the exercise.
        tempLabel = New XLabel
        tempLabel.Alignment = StringAlignment.Far

        ' Store the label in a data structure.
        Labels.Add(tempLabel, "answer")

        ' Create a new label for the addition symbol.
        tempLabel = New XLabel

        ' Store the label in a data structure.
        Labels.Add(tempLabel, "operand")

        ' CREATE A DATA STRUCTURE FOR THE LINES.
        ' Create a new line for the divider to separate the numbers from the answer.
        tempLine = New XLine

        ' Store the line in a data structure. Use the key = "divider"
        Lines.Add(tempLine, "divider")

        ' Create a new line for the line that the student writes the answer on.
        tempLine = New XLine

        ' Store the line in a data structure. Use the key = "answerLine"
        Lines.Add(tempLine, "answerLine")
    End Sub

    ''' <summary>
    ''' Creates the new structure when the Orientation is Horizontal.
    ''' </summary>
    Private Sub CreateNewStructureHorizontal()
        ' Define the local variables.
        Dim spaceIter As Integer
        Dim tempLabel As XLabel
        Dim tempLine As XLine

        ' Set default values for the local variables.
        spaceIter = 0

        ' CREATE A DATA STRUCTURE FOR THE NUMBERS.
        For spaceIter = 0 To NumberGroup.Numbers.Count - 1
            ' Create a new label for each number.
            tempLabel = New XLabel
            tempLabel.Alignment = StringAlignment.Far

            ' Store the label in a data structure.
            Labels.Add(tempLabel, "number")

            ' Only the last number is followed by the equals sign; every other number is followed
            ' by a plus sign.
            If spaceIter = NumberGroup.Numbers.Count - 1 Then
                ' Create a new label for the equals sign.
                tempLabel = New XLabel
                tempLabel.Alignment = StringAlignment.Far

                ' Store the label in a data structure.
                Labels.Add(tempLabel, "equals")
            Else
                ' Create a new label for the addition symbol.
                tempLabel = New XLabel
                tempLabel.Alignment = StringAlignment.Far

                ' Store the label in a data structure.
                Labels.Add(tempLabel, "operand")
            End If
        Next

        ' Create a new label for the answer to the exercise.
        tempLabel = New XLabel
        tempLabel.Alignment = StringAlignment.Far

        ' Store the label in a data structure.
        Labels.Add(tempLabel, "answer")

        ' CREATE A DATA STRUCTURE FOR THE LINES.
        ' Create a new line for the line that the student writes the answer on.
        tempLine = New XLine

        ' Store the line in a data structure. Use the key = "answerLine"
        Lines.Add(tempLine, "answerLine")
    End Sub
#End Region

#Region "Refresh Structure Format"
    ''' <summary>
    ''' Applies the current formatting to each of the visual objects.
    ''' </summary>
    ''' <param name="font">Determines the default font for labels.</param>
    ''' <param name="color">Determines the default color for labels.</param>
    ''' <param name="keyColor">Determines the color to use for certain elements (i.e. the answer) when displaying the answer key.</param>
    Public Overrides Sub RefreshStructureFormat(ByVal font As Font, ByVal color As Color, ByVal keyColor As Color)
        ' Define the local variables.
        Dim singleLabel As XLabel
        Dim singleLine As XLine
        Dim numIterator As Integer

        ' Set default values for the local variables.
        numIterator = 0

        ' Apply the current formatting to all the labels.
        For Each singleLabel In Labels
            ' numIterator advances only on "number" labels, so the i-th number label shows
            ' Numbers(i). This relies on labels being created in the same order as the numbers.
            Select Case singleLabel.Key
                Case "number"
                    singleLabel.Text = NumberGroup.Numbers(numIterator).FormattedValue
                    numIterator += 1
                    singleLabel.Font = font
                    ' CalculateDimensions runs after Text and Font are set, so it measures the
                    ' current values.
                    singleLabel.CalculateDimensions()
                    singleLabel.Color = color
                Case "operand"
                    singleLabel.Text = My.Resources.SymbolAddition
                    singleLabel.Font = font
                    singleLabel.Color = color
                    singleLabel.CalculateDimensions()
                Case "equals"
                    singleLabel.Text = My.Resources.SymbolEquivalent
                    singleLabel.Font = font
                    singleLabel.Color = color
                    singleLabel.CalculateDimensions()
                Case "answer"
                    singleLabel.Text = NumberGroup.Solution.FormattedValue
                    singleLabel.Font = font
                    ' Only the answer uses the key color, so it alone changes when the answer key
                    ' is shown.
                    singleLabel.Color = keyColor
                    singleLabel.CalculateDimensions()
            End Select
        Next

        ' Apply the current formatting to all the lines.
        For Each singleLine In Lines
            singleLine.Color = color
        Next
    End Sub

    Public Overrides Sub ApplyKeyColorChange(ByVal keyColor As System.Drawing.Color)
        ' Recolors the answer without re-measuring, since only its color changes.
        Labels.Item("answer").Color = keyColor
    End Sub
#End Region

#Region "Calculate Dimensions"
    ''' <summary>
    ''' Determines what the height and width of the element should be based on state of the label visual object.
    ''' </summary>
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
    ''' Determines what the inner width of the exercise should be when the orientation is Vertical.
    ''' </summary>
    Private Sub CalculateInnerWidthVertical()
        ' Define the local variables.
        Dim iter As Integer
        Dim tempNumberLabel As XLabel
        Dim mostNumberWidth As Integer

        ' Set default values for the local variables.
        iter = 0
        mostNumberWidth = 0

        ' Find the widest number.
        For Each tempNumberLabel In Labels
            If tempNumberLabel.Key = "number" Then
                If iter = 0 Then
                    mostNumberWidth = tempNumberLabel.Width
                Else
                    ' The first number keeps its width. A later number that comes within
                    ' CurrencyAlignmentFactor of the widest gets that factor added. With a factor
                    ' of 5 and widths 40 then 38: 38 > 35, so the widest becomes 43.
                    ' SetLocationLeftVertical shifts later numbers left by the same factor.
                    If tempNumberLabel.Width > (mostNumberWidth - CurrencyAlignmentFactor) Then
                        mostNumberWidth = tempNumberLabel.Width + CurrencyAlignmentFactor
                    End If
                End If
                iter += 1
            End If
        Next

        ' Add the width of the addition sign to the widest number width.
        mostNumberWidth += Labels.Item("operand").Width

        ' Update the inner width of the exercise.
        InnerWidth = mostNumberWidth

        ' Update the outer width of the exercise.
        OuterWidth = mostNumberWidth + ExerciseNumberingAreaWidth
    End Sub

    ''' <summary>
    ''' Determines what the inner width of the exercise should be when the orientation is Horizontal.
    ''' </summary>
    Private Sub CalculateInnerWidthHorizontal()
        ' Define the local variables.
        Dim iter As Integer
        Dim totalWidth As Integer

        ' Set default values for the local variables.
        iter = 0
        totalWidth = 0

        ' Add up the width of all the numbers and add-ons
        For iter = 0 To Labels.Count - 1
            ' Each label gets a 2-pixel gap after it, the same step SetLocationLeftHorizontal
            ' uses. Five labels add 10 pixels.
            totalWidth += Labels.Item(iter).Width

            ' Add the Addons width
            totalWidth += 2
        Next

        ' Update the inner dimensions of the exercise.
        InnerWidth = totalWidth

        ' Update the outer dimensions of the exercise.
        OuterWidth = totalWidth + ExerciseNumberingAreaWidth
    End Sub

    ''' <summary>
    ''' Determines what the inner height of the exercise should be when the orientation is Vertical.
    ''' </summary>
    Private Sub CalculateInnerHeightVertical()
        ' Define the local variables.
        Dim iter As Integer
        Dim totalHeight As Integer

        ' Set default values for the local variables.
        iter = 0
        totalHeight = 0

        For iter = 0 To Labels.Count - 1

            ' Number.
            If Labels.Item(iter).Key = "number" Then
                ' Height is the stacked numbers, then the answer plus the same 2-pixel gap used in
                ' SetLocationTopVertical, then the answer line's Width.
                totalHeight = totalHeight + Labels.Item(iter).Height
            End If
        Next

        ' Answer.
        totalHeight = totalHeight + Labels.Item("answer").Height + 2

        ' Answer Line.
        totalHeight = totalHeight + Lines.Item("answerLine").Width

        ' Update the inner dimensions of the exercise.
        InnerHeight = totalHeight
    End Sub

    ''' <summary>
    ''' Determines what the inner height of the exercise should be when the orientation is Horizontal.
    ''' </summary>
    Private Sub CalculateInnerHeightHorizontal()
        ' Define the local variables.
        Dim tempInnerHeight As Integer

        ' Set default values for the local variables.
        tempInnerHeight = 0

        ' Number.
        tempInnerHeight = Labels.Item("answer").Height

        ' Update the inner dimensions of the exercise.
        InnerHeight = tempInnerHeight
    End Sub
#End Region

#Region "Set Location"
    ''' <summary>
    ''' Updates the leftmost position of all embedded visual objects.
    ''' </summary>
    ''' <param name="left">The leftmost position of the exercise.</param>
    ''' <param name="columnWidth">The width of the available column.</param>
    Public Overrides Sub SetLocationLeft(ByVal left As Integer, ByVal columnWidth As Integer)
        ' The base class positions first; the child elements are then placed from the same left.
        MyBase.SetLocationLeft(left, columnWidth)

        If Orientation = OrientationEnumeration.Vertical Then
            SetLocationLeftVertical(left)
        Else
            SetLocationLeftHorizontal(left, columnWidth)
        End If
    End Sub

    ''' <summary>
    ''' Updates the leftmost position of all embedded visual objects when the Orientation = Vertical.
    ''' </summary>
    ''' <param name="left">The leftmost position of the exercise.</param>
    Private Sub SetLocationLeftVertical(ByVal left As Integer)
        ' Define the local variables.
        Dim temp1 As Integer
        Dim iter As Integer
        Dim tempLabel As XLabel

        ' Set default values for the local variables.
        iter = Nothing
        ' Nothing assigns 0 to an Integer, so the first number label is matched by iter = 0.
        temp1 = ExerciseNumberingAreaWidth

        ' Addition sign.
        Labels.Item("operand").Left = left + temp1

        ' Answer.
        Labels.Item("answer").Left = left + temp1 + InnerWidth - Labels.Item("answer").Width

        ' Numbers.
        For Each tempLabel In Labels
            If tempLabel.Key = "number" Then
                If iter = 0 Then
                    ' The first number sits flush right. Later numbers are shifted left by
                    ' CurrencyAlignmentFactor, the room reserved for them in
                    ' CalculateInnerWidthVertical.
                    tempLabel.Left = left + temp1 + InnerWidth - tempLabel.Width
                Else
                    tempLabel.Left = left + temp1 + InnerWidth - tempLabel.Width - CurrencyAlignmentFactor
                End If

                iter += 1
            End If
        Next

        ' Divider.
        Lines.Item("divider").X1 = left + temp1
        ' Divider and answer line both span the full inner width.
        Lines.Item("divider").X2 = left + temp1 + InnerWidth

        ' Answer line.
        Lines.Item("answerLine").X1 = left + temp1
        Lines.Item("answerLine").X2 = left + temp1 + InnerWidth
    End Sub

    ''' <summary>
    ''' Updates the leftmost position of all embedded visual objects when the Orientation = Horizontal.
    ''' </summary>
    ''' <param name="left">The leftmost position of the exercise.</param>
    ''' <param name="columnWidth">The width of the available column.</param>
    Private Sub SetLocationLeftHorizontal(ByVal left As Integer, ByVal columnWidth As Integer)
        ' Define the local variables.
        Dim tempWidth As Integer
        Dim singleLabel As XLabel

        ' Set default values for the local variables.
        tempWidth = left + ExerciseNumberingAreaWidth

        ' Numbers and spaces.
        For Each singleLabel In Labels
            ' Labels are placed in collection order with a 2-pixel gap, matching
            ' CalculateInnerWidthHorizontal.
            singleLabel.Left = tempWidth
            tempWidth += singleLabel.Width + 2
        Next

        ' Answer line.
        Lines.Item("answerLine").X1 = Labels.Item("answer").Left
        Lines.Item("answerLine").X2 = left + columnWidth
    End Sub

    ''' <summary>
    ''' Updates the topmost position of all embedded visual objects.
    ''' </summary>
    ''' <param name="top">The topmost position of the exercise.</param>
    Public Overrides Sub SetLocationTop(ByVal top As Integer)
        MyBase.SetLocationTop(top)

        If Me.Orientation = OrientationEnumeration.Vertical Then
            SetLocationTopVertical(top)
        Else
            SetLocationTopHorizontal(top)
        End If
    End Sub

    ''' <summary>
    ''' Updates the topmost position of all embedded visual objects when the Orientation = Vertical.
    ''' </summary>
    ''' <param name="top">The topmost position of the exercise.</param>
    Private Sub SetLocationTopVertical(ByVal top As Integer)
        ' Define the local variables.
        Dim tempTotalHeight As Integer
        Dim tempNumberHeight As Integer
        Dim singleLabel As XLabel

        ' Set default values for the local variables.
        tempTotalHeight = top
        tempNumberHeight = 0

        ' Numbers
        For Each singleLabel In Labels
            Select Case singleLabel.Key
                Case "number"
                    ' tempNumberHeight ends at the top of the last number. The plus sign is
                    ' therefore placed beside the last addend, because "operand" comes after the
                    ' numbers.
                    singleLabel.Top = tempTotalHeight
                    tempNumberHeight = tempTotalHeight
                    tempTotalHeight += singleLabel.Height
                Case "operand"
                    singleLabel.Top = tempNumberHeight
                Case "answer"
                    ' The answer sits 2 pixels below the last number; this works only because
                    ' "answer" follows all the numbers.
                    singleLabel.Top = tempTotalHeight + 2
            End Select
        Next

        ' Divider Line.
        Lines.Item("divider").Y1 = Labels.Item("answer").Top - 1
        Lines.Item("divider").Y2 = Labels.Item("answer").Top - 1

        ' Answer Line.
        Lines.Item("answerLine").Y1 = Labels.Item("answer").Top + Labels.Item("answer").Height
        Lines.Item("answerLine").Y2 = Labels.Item("answer").Top + Labels.Item("answer").Height
    End Sub

    ''' <summary>
    ''' Updates the topmost position of all embedded visual objects when the Orientation = Horizontal.
    ''' </summary>
    ''' <param name="top">The topmost position of the exercise.</param>
    Private Sub SetLocationTopHorizontal(ByVal top As Integer)
        ' Define the local variables.
        Dim singleLabel As XLabel

        ' Apply the top position to all of the numbers.
        For Each singleLabel In Labels
            singleLabel.Top = top
        Next

        ' Answer Line.
        Lines.Item("answerLine").Y1 = Labels.Item("answer").Top + Labels.Item("answer").Height
        Lines.Item("answerLine").Y2 = Labels.Item("answer").Top + Labels.Item("answer").Height
    End Sub
#End Region

#Region "XML"
    ''' <summary>
    ''' Writes the exercise structure to xml.
    ''' </summary>
    ''' <param name="writer">The XmlTextWriter that writes the xml to the file system.</param>
    ''' <returns>Returns the current XmlTextWriter with additional xml values.</returns>
    Public Overrides Function WriteXml(ByVal writer As System.Xml.XmlTextWriter) As System.Xml.XmlTextWriter
        ' With no writer, nothing is written and Nothing is returned.
        If Not writer Is Nothing Then
            ' Start the exercise element.
            writer.WriteStartElement("exercise")

            ' Write each number in the math group to xml.
            Dim intIterator As Integer
            For intIterator = 0 To NumberGroup.Numbers.Count - 1
                ' Start the number element.
                writer.WriteStartElement("number")

                ' Write the value to xml.
                writer.WriteAttributeString("value", NumberGroup.Numbers(intIterator).GeneratedValue.ToString(Globalization.CultureInfo.InvariantCulture))

                ' Write the decimal places to xml.
                writer.WriteAttributeString("decimalPlaces", NumberGroup.Numbers(intIterator).DecimalPlaces.ToString(Globalization.CultureInfo.InvariantCulture))

                ' End the number element.
                writer.WriteEndElement()
            Next

            ' End the exercise element.
            writer.WriteEndElement()
        End If

        Return writer
    End Function
#End Region

#Region "Edit Methods"
    ''' <summary>
    ''' Returns True only when the dialog closes with OK; on Cancel the numbers are left untouched.
    ''' </summary>
    Public Overrides Function Edit() As Boolean
        ' Definitions
        Dim intIterator As Integer
        Dim decTempNumber As Decimal
        Dim boolResult As Boolean
        Dim objEditor As AdvancedAdditionEditor
        Dim singleNumber As Number
        Dim result As DialogResult

        ' Initialize local objects.
        objEditor = New AdvancedAdditionEditor

        ' Sets the title of the form to the name of the exercise
        objEditor.GroupBox1.Text = ExerciseNumber.Text

        ' Load the numbers into the editor
        For Each singleNumber In NumberGroup.Numbers
            ' CStr uses the current culture, as do the editor's TryParse and the CDec below, so
            ' values round-trip with the user's decimal separator.
            objEditor.TextBoxArray(intIterator).Text = CStr(singleNumber.DecimalValue)
            objEditor.TextBoxArray(intIterator).Enabled = True
            intIterator += 1
        Next

        ' Display the edit form
        result = objEditor.ShowDialog()

        If result = Windows.Forms.DialogResult.OK Then
            intIterator = 0

            For Each singleNumber In NumberGroup.Numbers
                If objEditor.TextBoxArray(intIterator).Text <> String.Empty Then
                    decTempNumber = CDec(objEditor.TextBoxArray(intIterator).Text)

                    ' Stores the decimal value in the number.
                    singleNumber.DecimalPlaces = Utilities.GetNumberOfDecimalPlaces(decTempNumber)
                    If singleNumber.Currency = True Then
                        If singleNumber.DecimalPlaces > 2 Then
                            decTempNumber = Math.Round(decTempNumber, 2)
                            singleNumber.DecimalPlaces = Utilities.GetNumberOfDecimalPlaces(decTempNumber)
                        End If
                        If singleNumber.DecimalPlaces = 1 Then
                            decTempNumber = decTempNumber * 100
                        End If
                        If singleNumber.DecimalPlaces = 0 Then
                            decTempNumber = decTempNumber * 100
                        End If
                        singleNumber.DecimalPlaces = 2
                    End If
                    singleNumber.GeneratedValue = Utilities.RemoveDecimals(decTempNumber)
                Else
                    singleNumber.GeneratedValue = 0
                End If
                ' ModifiedValue is reset to the edited value so it matches what is shown.
                singleNumber.ModifiedValue = singleNumber.GeneratedValue
                singleNumber.SetDecimalFormatting()

                intIterator += 1
            Next

            'Recalculates the math value to match what is displayed in the exercise
            CalculateSolution()

            boolResult = True
        End If

        objEditor.Dispose()

        Return boolResult
    End Function
#End Region

#Region "Cloning"

    Public Overrides Function Clone() As Object
        Dim objCopy As AdvancedAdditionExercise

        ' Shallow copy first; the base Clone then receives it and returns the copy that is cast
        ' back.
        objCopy = MemberwiseClone()

        ' cast Object to specific type
        objCopy = DirectCast(MyBase.Clone(objCopy), AdvancedAdditionExercise)

        Return objCopy
    End Function

#End Region

End Class
