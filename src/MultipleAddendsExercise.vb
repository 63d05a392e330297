' Models an addition exercise with several addends and builds its picture from keyed labels and
' lines. It lays these out either as a right-aligned column or as one row reading "a + b + … =
' answer". Layout depends on call order: CreateStructure builds the parts, and
' RefreshStructureFormat sets their text and measures them. CalculateDimensions then derives
' InnerWidth and InnerHeight from those measurements, and SetLocationLeft and SetLocationTop place
' each part using them. Edit opens MultipleAddendsEditor, writes the entered values back into the
' numbers and recomputes the sum.
Imports System.Xml
Imports System.Windows.Forms
Imports ZallaLor.MathResourceStudio5.MyMath
Imports ZallaLor.MathResourceStudio5.Components
Imports ZallaLor.MathResourceStudio5.Enumerations
Imports System.Globalization
Imports System.Drawing

Public Class MultipleAddendsExercise

    Inherits LabelLineExercise

    Public Sub New(ByVal numberGroup As NumberGroup)
        MyBase.New(numberGroup)
    End Sub

    ''' <summary>
    ''' The solution is the plain sum of the addends, for example 1.5 + 2.25 = 3.75. It takes its
    ''' currency flag from the first number, and decimal padding is turned on only for the vertical
    ''' layout.
    ''' </summary>
    Public Overrides Sub CalculateSolution()
        NumberGroup.Solution.DecimalValue = 0
        For Each number As Number In NumberGroup.Numbers
            NumberGroup.Solution.DecimalValue += number.DecimalValue
        Next
        NumberGroup.Solution.Currency = NumberGroup.Numbers(0).Currency
        NumberGroup.Solution.DecimalPlaces = Utilities.GetNumberOfDecimalPlaces(NumberGroup.Solution.DecimalValue)
        If NumberGroup.VerticalOrientation = True Then
            NumberGroup.Solution.DecimalPadding = True
        Else
            NumberGroup.Solution.DecimalPadding = False
        End If
        NumberGroup.Solution.SetFormatting()
    End Sub
    ''' <summary>
    ''' Clears any earlier labels and lines first, so calling this again for a different orientation
    ''' rebuilds the layout from scratch.
    ''' </summary>
    Public Overrides Sub CreateStructure(ByVal orientation As OrientationEnumeration)
        Me.Orientation = orientation
        Me.Labels.Clear()
        Me.Lines.Clear()
        If Me.Orientation = OrientationEnumeration.Vertical Then
            CreateNewStructureVertical()
        Else
            CreateNewStructureHorizontal()
        End If
    End Sub
    ''' <summary>
    ''' Builds one "addend" label per number, then "answer", then a single "operand" label for the
    ''' plus sign. It also adds a "divider" line and an "answerLine" line. The later layout steps
    ''' find these parts by key.
    ''' </summary>
    Private Sub CreateNewStructureVertical()
        Dim I As Integer = 0
        Dim Label As XLabel
        Dim Line As XLine
        For I = 0 To NumberGroup.Numbers.Count - 1
            Label = New XLabel()
            Label.Alignment = StringAlignment.Far
            Me.Labels.Add(Label, "addend")
        Next
        Label = New XLabel()
        Label.Alignment = StringAlignment.Far
        Me.Labels.Add(Label, "answer")

        ' operand
        Label = New XLabel()
        Me.Labels.Add(Label, "operand")

        ' bottom
        Line = New XLine()
        Me.Lines.Add(Line, "divider")
        Line = New XLine()
        Me.Lines.Add(Line, "answerLine")
    End Sub
    ''' <summary>
    ''' Interleaves the symbols between addends. Three numbers give addend, operand, addend,
    ''' operand, addend, equals, answer. Only an answer line is added.
    ''' </summary>
    Private Sub CreateNewStructureHorizontal()
        Dim I As Integer = 0
        Dim Label As XLabel
        Dim Line As XLine
        For I = 0 To NumberGroup.Numbers.Count - 1
            Label = New XLabel()
            Label.Alignment = StringAlignment.Far
            Me.Labels.Add(Label, "addend")

            If I = NumberGroup.Numbers.Count - 1 Then
                Label = New XLabel()
                Label.Alignment = StringAlignment.Far
                Me.Labels.Add(Label, "equals")
            Else
                Label = New XLabel()
                Label.Alignment = StringAlignment.Far
                Me.Labels.Add(Label, "operand")
            End If
        Next
        ' answer
        Label = New XLabel()
        Label.Alignment = StringAlignment.Far
        Me.Labels.Add(Label, "answer")
        ' line
        Line = New XLine()
        Me.Lines.Add(Line, "answerLine")
    End Sub
    Public Overrides Sub RefreshStructureFormat(ByVal font As Font, ByVal color As Color, ByVal keyColor As Color)
        Dim I As Integer
        For Each Label As XLabel In Labels
            Select Case Label.Key
                Case "addend"
                    Label.Text = NumberGroup.Numbers(I).FormattedValue
                    I += 1
                    Label.Font = font
                    Label.CalculateDimensions()
                    Label.Color = color
                Case "operand"
                    Label.Text = My.Resources.SymbolAddition
                    Label.Font = font
                    Label.Color = color
                    Label.CalculateDimensions()
                Case "equals"
                    Label.Text = My.Resources.SymbolEquivalent
                    Label.Font = font
                    Label.Color = color
                    Label.CalculateDimensions()
                Case "answer"
                    Label.Text = NumberGroup.Solution.FormattedValue
                    Label.Font = font
                    Label.Color = keyColor
                    Label.CalculateDimensions()
            End Select
        Next
        Dim Line As XLine
        For Each Line In Lines
            Line.Color = color
        Next
    End Sub
    ''' <summary>
    ''' Only the answer label carries the key color, so only it changes.
    ''' </summary>
    Public Overrides Sub ApplyKeyColorChange(ByVal keyColor As Color)
        Me.Labels("answer").Color = keyColor
    End Sub
    Public Overrides Sub CalculateDimensions()
        If Me.Orientation = OrientationEnumeration.Vertical Then
            CalculateInnerWidthVertical()
            CalculateInnerHeightVertical()
        Else
            CalculateInnerWidthHorizontal()
            CalculateInnerHeightHorizontal()
        End If
    End Sub
    ''' <summary>
    ''' The first addend sets the width. Every later addend is drawn CurrencyAlignmentFactor further
    ''' left (see SetLocationLeftVertical), so the width grows only when a later label plus that
    ''' factor overflows it. With a first width of 40, a second width of 38 and a factor of 6, 38
    ''' &gt; 34 gives 44. Adding an operand width of 10 then gives 54.
    ''' </summary>
    Private Sub CalculateInnerWidthVertical()

        Dim I As Integer = 0
        Dim maxWidth As Integer = 0
        For Each Label As XLabel In Labels
            If Label.Key = "addend" Then
                If I = 0 Then
                    ' first addend
                    maxWidth = Label.Width
                Else
                    ' additional addends; must take into account currency symbol
                    If Label.Width > maxWidth - CurrencyAlignmentFactor Then
                        maxWidth = Label.Width + CurrencyAlignmentFactor
                    End If
                End If
                I += 1
            End If
        Next
        'operand
        maxWidth += Labels("operand").Width
        Me.InnerWidth = maxWidth
        Me.OuterWidth = maxWidth + ExerciseNumberingAreaWidth
    End Sub
    ''' <summary>
    ''' Each label adds its width plus a 2-pixel gap, which matches the step used in
    ''' SetLocationLeftHorizontal.
    ''' </summary>
    Private Sub CalculateInnerWidthHorizontal()
        Dim I As Integer = 0
        Dim tempWidth As Integer = 0
        For I = 0 To Me.Labels.Count - 1
            tempWidth += Labels.Item(I).Width
            tempWidth += 2
        Next
        Me.InnerWidth = tempWidth
        Me.OuterWidth = tempWidth + ExerciseNumberingAreaWidth
    End Sub
    ''' <summary>
    ''' Adds the stacked addend heights, then the answer's height plus the 2-pixel gap used in
    ''' SetLocationTopVertical, then the answer line's stroke width.
    ''' </summary>
    Private Sub CalculateInnerHeightVertical()
        Dim I As Integer = 0
        Dim tempHeight As Integer = 0
        For I = 0 To Me.Labels.Count - 1
            If Me.Labels.Item(I).Key = "addend" Then
                tempHeight += Labels.Item(I).Height
            End If
        Next

        'add 2 for top margin of answer
        tempHeight += Labels("answer").Height + 2
        'add stroke width for line
        tempHeight += Lines("answerLine").Width
        Me.InnerHeight = tempHeight
    End Sub
    ''' <summary>
    ''' All parts share one row, so the answer label's height alone gives the exercise height.
    ''' </summary>
    Private Sub CalculateInnerHeightHorizontal()
        Dim tempHeight As Integer = Me.Labels.Item("answer").Height
        Me.InnerHeight = tempHeight
    End Sub
    ''' <summary>
    ''' The base class is called first, and then the parts are placed for the current orientation.
    ''' The vertical helper uses InnerWidth, so CalculateDimensions must already have run.
    ''' </summary>
    Public Overrides Sub SetLocationLeft(ByVal left As Integer, ByVal columnWidth As Integer)
        MyBase.SetLocationLeft(left, columnWidth)
        If Me.Orientation = OrientationEnumeration.Vertical Then
            SetLocationLeftVertical(left)
        Else
            SetLocationLeftHorizontal(left, columnWidth)
        End If
    End Sub
    ''' <summary>
    ''' Everything is right-aligned to the edge at left + ExerciseNumberingAreaWidth + InnerWidth,
    ''' except the plus sign, which sits at the left edge. Addends after the first end
    ''' CurrencyAlignmentFactor short of that edge, which mirrors CalculateInnerWidthVertical. Both
    ''' lines span the full inner width.
    ''' </summary>
    Private Sub SetLocationLeftVertical(ByVal left As Integer)
        Labels("operand").Left = left + ExerciseNumberingAreaWidth
        Labels("answer").Left = left + ExerciseNumberingAreaWidth + InnerWidth - Labels("answer").Width
        Dim I As Integer
        For Each Label As XLabel In Labels
            If Label.Key = "addend" Then
                If I = 0 Then
                    Label.Left = left + ExerciseNumberingAreaWidth + Me.InnerWidth - Label.Width
                Else
                    Label.Left = left + ExerciseNumberingAreaWidth + Me.InnerWidth - (Label.Width + CurrencyAlignmentFactor)
                End If
                I += 1
            End If
        Next
        Lines("divider").X1 = left + ExerciseNumberingAreaWidth
        Lines("divider").X2 = left + ExerciseNumberingAreaWidth + Me.InnerWidth
        Lines("answerLine").X1 = left + ExerciseNumberingAreaWidth
        Lines("answerLine").X2 = left + ExerciseNumberingAreaWidth + Me.InnerWidth
    End Sub
    ''' <summary>
    ''' Labels run left to right with 2-pixel gaps. The answer line starts under the answer and
    ''' extends to the column's right edge, so it can be wider than InnerWidth.
    ''' </summary>
    Private Sub SetLocationLeftHorizontal(ByVal left As Integer, ByVal columnWidth As Integer)
        Dim labelLeft As Integer = left + ExerciseNumberingAreaWidth
        For Each Label As XLabel In Labels
            Label.Left = labelLeft
            labelLeft += Label.Width + 2
        Next
        Lines("answerLine").X1 = Labels("answer").Left
        Lines("answerLine").X2 = left + columnWidth
    End Sub
    ''' <summary>
    ''' The helpers read the Top property rather than the top argument, so they depend on the state
    ''' left by the base call.
    ''' </summary>
    Public Overrides Sub SetLocationTop(ByVal top As Integer)
        MyBase.SetLocationTop(top)
        If Me.Orientation = OrientationEnumeration.Vertical Then
            SetLocationTopVertical()
        Else
            SetLocationTopHorizontal()
        End If
    End Sub
    ''' <summary>
    ''' FirstNumberTop is overwritten at every addend. The operand label is reached after all the
    ''' addends, so the plus sign ends up level with the last, bottom addend. With two addends of
    ''' height 20 starting at 100, the addends sit at 100 and 120 and the answer at 142. The divider
    ''' is then at 141, and with an answer height of 20 the answer line is at 162.
    ''' </summary>
    Private Sub SetLocationTopVertical()
        Dim Top As Integer = Me.Top
        Dim FirstNumberTop As Integer = 0
        For Each Label As XLabel In Labels
            Select Case Label.Key
                Case "addend"
                    Label.Top = Top
                    FirstNumberTop = Top
                    Top += Label.Height
                Case "operand"
                    Label.Top = FirstNumberTop
                Case "answer"
                    Label.Top = Top + 2
            End Select
        Next
        Lines("divider").Y1 = Labels("answer").Top - 1
        Lines("divider").Y2 = Labels("answer").Top - 1
        Lines("answerLine").Y1 = Labels("answer").Top + Labels("answer").Height
        Lines("answerLine").Y2 = Labels("answer").Top + Labels("answer").Height
    End Sub
    ''' <summary>
    ''' Every label shares the exercise's top, and the answer line runs along the answer's bottom
    ''' edge.
    ''' </summary>
    Private Sub SetLocationTopHorizontal()
        For Each Label As XLabel In Labels
            Label.Top = Top
        Next
        Lines("answerLine").Y1 = Labels("answer").Top + Labels("answer").Height
        Lines("answerLine").Y2 = Labels("answer").Top + Labels("answer").Height
    End Sub
    ''' <summary>
    ''' Only the addends are written, each with its value and decimal places in invariant culture so
    ''' the output does not depend on the user's locale. The solution is not stored. A Nothing
    ''' writer is returned unchanged.
    ''' </summary>
    Public Overrides Function WriteXml(ByVal writer As XmlTextWriter) As XmlTextWriter
        If Not writer Is Nothing Then
            Dim I As Integer
            writer.WriteStartElement("exercise")
            For I = 0 To NumberGroup.Numbers.Count - 1
                writer.WriteStartElement("number")
                writer.WriteAttributeString("value", NumberGroup.Numbers(I).GeneratedValue.ToString(CultureInfo.InvariantCulture))
                writer.WriteAttributeString("decimalPlaces", NumberGroup.Numbers(I).DecimalPlaces.ToString(CultureInfo.InvariantCulture))
                writer.WriteEndElement()
            Next
            writer.WriteEndElement()
        End If
        Return writer
    End Function
    ''' <summary>
    ''' The Using block disposes the dialog on every path. Only boxes with a matching number are
    ''' enabled, and IsValidEdit checks only those. When the dialog is not closed with OK, the
    ''' function ends without a Return and yields False.
    ''' </summary>
    Public Overrides Function Edit() As Boolean
        Dim I As Integer
        Using editor As MultipleAddendsEditor = New MultipleAddendsEditor()
        editor.GroupBox1.Text = Me.ExerciseNumber.Text
        For Each number As Number In NumberGroup.Numbers
            editor.TextBoxArray(I).Text = number.DecimalValue
            editor.TextBoxArray(I).Enabled = True
            I += 1
        Next
        Dim R As DialogResult = editor.ShowDialog()
        Dim D As Decimal
        If R = DialogResult.OK Then
            I = 0
            For Each number As Number In NumberGroup.Numbers
                If editor.TextBoxArray(I).Text <> String.Empty Then
                    ' CDec parses with the current culture, as the dialog's TryParse check does.
                    D = CDec(editor.TextBoxArray(I).Text)
                    number.DecimalPlaces = Utilities.GetNumberOfDecimalPlaces(D)
                    ' Currency values always end with two decimal places: 3 becomes 300 and 2.5
                    ' becomes 250.0 before DecimalPlaces is set to 2.
                    If number.Currency Then
                        If number.DecimalPlaces > 2 Then
                            ' Currency is limited to two places, so 3.456 rounds to 3.46 before
                            ' its decimal places are counted again.
                            D = Math.Round(D, 2)
                            number.DecimalPlaces = Utilities.GetNumberOfDecimalPlaces(D)
                        End If
                        If number.DecimalPlaces = 1 Then D = D * 100
                        If number.DecimalPlaces = 0 Then D = D * 100
                        number.DecimalPlaces = 2
                    End If
                    number.GeneratedValue = Utilities.RemoveDecimals(D)
                Else
                    number.GeneratedValue = 0
                End If
                ' The modified value is reset to the newly generated one, and the solution is then
                ' recomputed from the updated numbers.
                number.ModifiedValue = number.GeneratedValue
                number.SetDecimalFormatting()
                I += 1
            Next
            CalculateSolution()
            Return True
        End If
        End Using
    End Function
    ''' <summary>
    ''' MemberwiseClone makes a shallow copy, which is passed to the base Clone overload; whatever
    ''' that returns is the result.
    ''' </summary>
    Public Overrides Function Clone() As System.Object
        Dim clone1 As MultipleAddendsExercise
        clone1 = CType(Me.MemberwiseClone(), MultipleAddendsExercise)
        clone1 = CType(MyBase.Clone(clone1), MultipleAddendsExercise)
        Return clone1
    End Function
End Class
