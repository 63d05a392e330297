' Builds, lays out, edits and saves a multiplication exercise whose operands and result live in
' the shared NumberGroup. CalculateSolution multiplies the numbers into NumberGroup.Solution.
' CreateStructure builds keyed labels and lines for a stacked (vertical) or single-row
' (horizontal) layout and stores the Orientation that every later layout call branches on. Layout
' needs this order: CreateStructure, then RefreshStructureFormat to set texts and measure labels,
' then CalculateDimensions to turn those sizes into InnerWidth and InnerHeight, then
' SetLocationLeft and SetLocationTop. Edit rewrites the numbers from a dialog and recomputes the
' solution, while WriteXml saves the numbers only.
Option Explicit On
Option Strict On
Imports System.Drawing
Imports System.Xml
Imports ZallaLor.MathResourceStudio5.Components
Imports ZallaLor.MathResourceStudio5.Enumerations
Imports ZallaLor.MathResourceStudio5.MyMath

Public Class AdvancedMultiplicationExercise
    Inherits LabelLineExercise

#Region "Public Methods"

    'Constructor
    Public Sub New(ByVal numberGroup As NumberGroup)
        MyBase.New(numberGroup)
    End Sub

    ''' <summary>
    ''' Calculates the solution to the current exercise and formats the answer.
    ''' </summary>
    Public Overrides Sub CalculateSolution()
        ' Only Numbers(0) and Numbers(1) enter the product, so the group needs at least two
        ' numbers. The result takes the first number's currency flag, and its place count is
        ' measured from the product itself, e.g. 1.5 × 2.25 = 3.375, shown without padding.
        Dim Num1 As Number = NumberGroup.Numbers(0)
        Dim Num2 As Number = NumberGroup.Numbers(1)

        NumberGroup.Solution.DecimalValue = Num1.DecimalValue * Num2.DecimalValue
        NumberGroup.Solution.Currency = NumberGroup.Numbers(0).Currency
        NumberGroup.Solution.DecimalPadding = False
        NumberGroup.Solution.DecimalPlaces = Utilities.GetNumberOfDecimalPlaces(NumberGroup.Solution.DecimalValue)
        NumberGroup.Solution.SetFormatting()
    End Sub

    Public Overrides Sub CreateStructure(ByVal orientation As OrientationEnumeration)
        ' Orientation is stored first because CalculateDimensions, SetLocationLeft and
        ' SetLocationTop branch on it later. Clearing means the labels are rebuilt for the current
        ' number count instead of being added to old ones.
        Me.Orientation = orientation
        Labels.Clear()
        Lines.Clear()

        If Me.Orientation = OrientationEnumeration.Vertical Then
            CreateNewStructureVertical()
        Else
            CreateNewStructureHorizontal()
        End If
    End Sub

    Public Overrides Sub RefreshStructureFormat(ByVal font As System.Drawing.Font, ByVal color As System.Drawing.Color, ByVal keyColor As Color)
        Dim i As Integer

        ' Labels are visited in creation order, so i hands Numbers(0) to the first "number" label,
        ' Numbers(1) to the next, and so on. Each label is measured after its text and font
        ' change, which gives CalculateDimensions current sizes.
        For Each Lab As XLabel In Labels
            Select Case Lab.Key
                Case "number"
                    Lab.Text = NumberGroup.Numbers(i).FormattedValue
                    i += 1
                    Lab.Font = font
                    Lab.CalculateDimensions()
                    Lab.Color = color
                Case "operand"
                    Lab.Text = My.Resources.SymbolMultiplication
                    Lab.Font = font
                    Lab.Color = color
                    Lab.CalculateDimensions()
                Case "equals"
                    Lab.Text = My.Resources.SymbolEquivalent
                    Lab.Font = font
                    Lab.Color = color
                    Lab.CalculateDimensions()
                Case "answer"
                    Lab.Text = NumberGroup.Solution.FormattedValue
                    Lab.Font = font
                    ' Only the answer takes keyColor, and it is the same label that
                    ' ApplyKeyColorChange later recolours without re-measuring.
                    Lab.Color = keyColor
                    Lab.CalculateDimensions()
            End Select
        Next

        For Each CLine As XLine In Lines
            CLine.Color = color
        Next

    End Sub

    Public Overrides Sub ApplyKeyColorChange(ByVal keyColor As Color)
        Labels("answer").Color = keyColor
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

    Private Sub CalculateInnerWidthVertical()
        Dim i As Integer = 0
        Dim L1 As XLabel
        Dim MaxW As Integer = 0

        ' Later numbers are drawn CurrencyAlignmentFactor further left than the first, so each
        ' needs its width plus that factor. Example with a factor of 5: the first width is 40 and
        ' the second is 38; since 38 > 40 - 5, MaxW becomes 43.
        For Each L1 In Labels
            If L1.Key = "number" Then
                If i = 0 Then
                    MaxW = L1.Width
                Else
                    If L1.Width > MaxW - CurrencyAlignmentFactor Then
                        MaxW = L1.Width + CurrencyAlignmentFactor
                    End If
                End If
                i += 1
            End If
        Next

        For i = 0 To Labels.Count - 1 '0 To 1
            If Labels(i).Key = "number" Then
                If Labels(i).Width > MaxW Then MaxW = Labels(i).Width
            End If
        Next

        ' The sign column is added on the left, so with a 10-wide operand 43 becomes 53.
        ' OuterWidth then adds the numbering area in front.
        MaxW = MaxW + Labels("operand").Width

        InnerWidth = MaxW
        OuterWidth = MaxW + ExerciseNumberingAreaWidth
    End Sub

    Private Sub CalculateInnerWidthHorizontal()
        Dim i As Integer = 0
        Dim TotalW As Integer = 0

        ' Each label, the last included, adds a 2-pixel gap, the same step
        ' SetLocationLeftHorizontal uses. Widths of 30, 10, 30, 10 and 40 give 120 + 10 = 130.
        For i = 0 To Labels.Count - 1 '0 To Labels.Count - 1 = "2 + 2 = 4"
            TotalW = TotalW + Labels(i).Width
            TotalW = TotalW + 2
        Next

        InnerWidth = TotalW
        OuterWidth = TotalW + ExerciseNumberingAreaWidth
    End Sub

    Private Sub CalculateInnerHeightVertical()
        Dim i As Integer = 0
        Dim TotalH As Integer = 0

        ' Height is the stacked numbers, plus the answer with the 2-pixel gap
        ' SetLocationTopVertical leaves above it, plus the answer line's Width. Two 20-high
        ' numbers, a 20-high answer and a line Width of 1 give 40 + 22 + 1 = 63.
        For i = 0 To Labels.Count - 1 '0 To 1
            If Labels(i).Key = "number" Then TotalH = TotalH + Labels(i).Height
        Next
        TotalH = TotalH + (Labels("answer").Height + 2)
        TotalH = TotalH + Lines("answerLine").Width

        InnerHeight = TotalH
    End Sub

    Private Sub CalculateInnerHeightHorizontal()
        Dim TotalH As Integer = 0

        TotalH = Labels("answer").Height

        InnerHeight = TotalH
    End Sub

    Public Overrides Sub SetLocationLeft(ByVal left As Integer, ByVal columnWidth As Integer)
        MyBase.SetLocationLeft(left, columnWidth)
        ' Both branches read InnerWidth, so CalculateDimensions must already have run for this
        ' orientation.
        If Orientation = OrientationEnumeration.Vertical Then
            SetLocationLeftVertical(left)
        Else
            SetLocationLeftHorizontal(left, columnWidth)
        End If
    End Sub

    Private Sub SetLocationLeftVertical(ByVal left As Integer)
        ' The operand starts at the inner left edge, while the answer and the numbers end at the
        ' inner right edge, left + ExerciseNumberingAreaWidth + InnerWidth.
        Labels("operand").Left = left + ExerciseNumberingAreaWidth
        Labels("answer").Left = left + ExerciseNumberingAreaWidth + InnerWidth - Labels("answer").Width

        Dim i As Integer
        ' The first number is right-aligned, and later ones sit CurrencyAlignmentFactor further
        ' left, the offset reserved in CalculateInnerWidthVertical. With left 0, a numbering width
        ' of 20, InnerWidth 53 and a factor of 5, widths of 40 and 38 start at 33 and 30.
        For Each L1 As XLabel In Labels
            If L1.Key = "number" Then
                If i = 0 Then
                    L1.Left = left + ExerciseNumberingAreaWidth + InnerWidth - L1.Width
                Else
                    L1.Left = left + ExerciseNumberingAreaWidth + InnerWidth - L1.Width - CurrencyAlignmentFactor
                End If
                i += 1
            End If
        Next

        Lines("divider").X1 = left + ExerciseNumberingAreaWidth
        Lines("divider").X2 = left + ExerciseNumberingAreaWidth + InnerWidth

        Lines("answerLine").X1 = left + ExerciseNumberingAreaWidth
        Lines("answerLine").X2 = left + ExerciseNumberingAreaWidth + InnerWidth
    End Sub

    Private Sub SetLocationLeftHorizontal(ByVal left As Integer, ByVal columnwidth As Integer)
        Dim w As Integer = 0

        w = left + ExerciseNumberingAreaWidth
        For Each L1 As XLabel In Labels
            ' Labels go left to right in creation order with the same 2-pixel gap that
            ' CalculateInnerWidthHorizontal counted.
            L1.Left = w
            w += L1.Width + 2
        Next

        ' The answer line runs from the answer's left edge to the column's right edge, left +
        ' columnwidth, rather than only under the answer text.
        Lines("answerLine").X1 = Labels("answer").Left
        Lines("answerLine").X2 = left + columnwidth
    End Sub

    Public Overrides Sub SetLocationTop(ByVal top As Integer)
        MyBase.SetLocationTop(top)
        If Orientation = OrientationEnumeration.Vertical Then
            SetLocationTopVertical(top)
        Else
            SetLocationTopHorizontal(top)
        End If
    End Sub

    Private Sub SetLocationTopVertical(ByVal top As Integer)
        ' nextTop moves down one number height at a time. A top of 100 with two 20-high numbers
        ' puts them at 100 and 120, leaves nextTop at 140, and places the answer at 142.
        Dim nextTop As Integer = top
        Dim lastNumberTop As Integer

        For Each L1 As XLabel In Labels
            Select Case L1.Key
                Case "number"
                    L1.Top = nextTop
                    lastNumberTop = nextTop
                    nextTop = nextTop + L1.Height
                Case "operand"
                    ' The operand label was added after all numbers, so lastNumberTop holds the
                    ' top of the last number and the sign lands on that row.
                    L1.Top = lastNumberTop
                Case "answer"
                    ' The loop reaches the answer only after every number, so nextTop is then
                    ' the bottom of the last number.
                    L1.Top = nextTop + 2
            End Select
        Next

        ' The divider is one pixel above the answer, inside the 2-pixel gap, and the answer line
        ' is at the answer's bottom. Y1 equals Y2, so both lines are horizontal.
        Lines("divider").Y1 = Labels("answer").Top - 1
        Lines("divider").Y2 = Labels("answer").Top - 1
        Lines("answerLine").Y1 = Labels("answer").Top + Labels("answer").Height
        Lines("answerLine").Y2 = Labels("answer").Top + Labels("answer").Height
    End Sub

    Private Sub SetLocationTopHorizontal(ByVal top As Integer)
        For Each L1 As XLabel In Labels
            L1.Top = top
        Next

        Lines("answerLine").Y1 = Labels("answer").Top + Labels("answer").Height
        Lines("answerLine").Y2 = Labels("answer").Top + Labels("answer").Height
    End Sub

    ''' <summary>
    ''' Writes the Multiplication Exercise to the specified XmlTextWriter.
    ''' </summary>
    ''' <param name="writer">The XmlTextWriter to write to.</param>
    Public Overrides Function WriteXml(ByVal writer As XmlTextWriter) As XmlTextWriter
        ' A missing writer writes nothing and is returned as it came. Each number is saved as its
        ' generated value and decimal place count in invariant culture, so the text reads the same
        ' in any locale. The solution is not stored; CalculateSolution derives it again.
        If Not writer Is Nothing Then
            writer.WriteStartElement("exercise")
            For i As Integer = 0 To NumberGroup.Numbers.Count - 1
                writer.WriteStartElement("number")
                writer.WriteAttributeString("value", NumberGroup.Numbers(i).GeneratedValue.ToString(System.Globalization.CultureInfo.InvariantCulture))
                writer.WriteAttributeString("decimalPlaces", NumberGroup.Numbers(i).DecimalPlaces.ToString(System.Globalization.CultureInfo.InvariantCulture))
                writer.WriteEndElement() 'number
            Next
            writer.WriteEndElement() 'exercise
        End If
        Return writer
    End Function

    Public Overrides Function Edit() As Boolean
        Dim i As Integer
        Dim decValue As Decimal
        Dim OK As Boolean

        Dim Editor As New AdvancedMultiplicationEditor
        Editor.GroupBox1.Text = ExerciseNumber.Text
        ' Text boxes are filled and read back in group order, so box i always belongs to
        ' Numbers(i).
        For Each Num As Number In NumberGroup.Numbers
            Editor.TextBoxArray(i).Text = CStr(Num.DecimalValue)
            Editor.TextBoxArray(i).Enabled = True
            i += 1
        Next
        Dim DialogReturn As DialogResult = Editor.ShowDialog()
        If DialogReturn = Windows.Forms.DialogResult.OK Then
            i = 0
            For Each Num As Number In NumberGroup.Numbers
                ' Blank text sets the number to zero. Other text is converted with CDec in the
                ' current culture, and its place count is taken before the currency step can
                ' change it.
                If Editor.TextBoxArray(i).Text <> String.Empty Then
                    decValue = CDec(Editor.TextBoxArray(i).Text)
                    Num.DecimalPlaces = Utilities.GetNumberOfDecimalPlaces(decValue)
                    ' Currency numbers are kept with two decimal places. Example: "3.5" has
                    ' one place and becomes 350, "3" has none and becomes 300.
                    If Num.Currency = True Then 'need to multiply the value
                        ' Rounding uses Math.Round's half-to-even rule for Decimal, so 2.345
                        ' becomes 2.34. The place count is then measured again for the checks
                        ' below.
                        If Num.DecimalPlaces > 2 Then
                            decValue = Math.Round(decValue, 2)
                            Num.DecimalPlaces = Utilities.GetNumberOfDecimalPlaces(decValue)
                        End If
                        If Num.DecimalPlaces = 1 Then
                            decValue = decValue * 100D
                        End If
                        If Num.DecimalPlaces = 0 Then
                            decValue = decValue * 100D
                        End If
                        Num.DecimalPlaces = 2
                    End If
                    Num.GeneratedValue = Utilities.RemoveDecimals(decValue)
                Else
                    Num.GeneratedValue = 0
                End If
                ' ModifiedValue is reset to the new GeneratedValue before formatting, which drops
                ' any earlier change to it.
                Num.ModifiedValue = CDec(Num.GeneratedValue)
                Num.SetDecimalFormatting()
                i += 1
            Next
            ' The solution is recomputed once, after all numbers are updated, so the product uses
            ' the edited values.
            CalculateSolution()

            OK = True
        End If

        Editor.Dispose()

        Return OK
    End Function

    Public Overrides Function Clone() As Object
        ' MemberwiseClone makes a shallow copy, which is then passed to the base Clone overload;
        ' that overload's result is returned.
        Dim copy As AdvancedMultiplicationExercise = DirectCast(MemberwiseClone(), AdvancedMultiplicationExercise)
        copy = DirectCast(MyBase.Clone(copy), AdvancedMultiplicationExercise)
        Return copy
    End Function

#End Region

#Region "Private Methods"


    Private Sub CreateNewStructureVertical()
        Dim i As Integer = 0
        Dim L1 As XLabel
        Dim CLine As XLine

        ' Order matters: all number labels come first, then the answer, then the operand, because
        ' RefreshStructureFormat's counter and SetLocationTopVertical's running top rely on it.
        ' The number labels all share the key "number".
        For i = 0 To NumberGroup.Numbers.Count - 1 '0 To 1
            L1 = New XLabel()
            L1.Alignment = StringAlignment.Far
            Labels.Add(L1, "number")
        Next

        L1 = New XLabel()
        L1.Alignment = StringAlignment.Far
        Labels.Add(L1, "answer")

        L1 = New XLabel()
        Labels.Add(L1, "operand")

        CLine = New XLine()
        Lines.Add(CLine, "divider")

        CLine = New XLine()
        Lines.Add(CLine, "answerLine")
    End Sub

    Private Sub CreateNewStructureHorizontal()
        Dim i As Integer = 0
        Dim L1 As XLabel
        Dim CLine As XLine

        ' Each number is followed by a sign: the multiplication sign between numbers and equals
        ' after the last. Two numbers therefore give number, operand, number, equals, answer.
        For i = 0 To NumberGroup.Numbers.Count - 1 'ex. 0 To 1 = "even + even = answer"
            L1 = New XLabel()
            L1.Alignment = StringAlignment.Far
            Labels.Add(L1, "number")

            If i = NumberGroup.Numbers.Count - 1 Then
                L1 = New XLabel()
                L1.Alignment = StringAlignment.Far
                Labels.Add(L1, "equals")
            Else
                L1 = New XLabel()
                L1.Alignment = StringAlignment.Far
                Labels.Add(L1, "operand")
            End If
        Next

        L1 = New XLabel()
        L1.Alignment = StringAlignment.Far
        Labels.Add(L1, "answer")

        ' This layout has an answer line but no divider, and no horizontal method uses a divider.
        CLine = New XLine()
        Lines.Add(CLine, "answerLine")
    End Sub

#End Region

End Class
