' Builds, lays out, draws and edits a worksheet exercise that asks for a root of a whole number,
' with the answer shown only on the key. RootsExercise owns four labels looked up by key, one
' answer line and a RootSymbol, and it fills them from a RootsValueSet that holds the operand, the
' index, the rounding setting and the solution text. The calls need this order: CreateStructure
' builds the parts, RefreshStructureFormat sets text and fonts and measures them,
' CalculateDimensions sums the measured widths, and SetLocationLeft and SetLocationTop place every
' part before Draw. RootSymbol sizes the radical from the font and takes its overline length from
' the measured number label. RootsValueSet computes the solution and saves or reloads its values
' as XML attributes.
Option Explicit On
Option Strict On

Imports System
Imports ZallaLor.MathResourceStudio5.MyMath
Imports System.Xml
Imports System.Xml.XPath
Imports System.Drawing
Imports ZallaLor.MathResourceStudio5.Components
Public Class RootsExercise
    Inherits Items.Exercise
#Region "Fields"
    ''' <summary>
    ''' Labels are fetched by the keys given in CreateStructure ("root", "number", "equals",
    ''' "answer"), so those key strings must match exactly everywhere they are used.
    ''' </summary>
    Private _labels As New XLabelCollection
    Private _lines As New XLineCollection
    Private _rootSymbol As New RootSymbol
    Private _valueSet As New RootsValueSet
#End Region

#Region "Constructors"
    Public Sub New()
    End Sub

    ''' <summary>
    ''' Stores the caller's object itself, not a copy, so later edits made through Edit also change
    ''' the caller's value set.
    ''' </summary>
    Public Sub New(ByVal valueSet As RootsValueSet)
        _valueSet = valueSet
    End Sub
#End Region

#Region "Methods"
    ''' <summary>
    ''' Clearing first lets this method run again without adding a second set of keyed parts; the
    ''' new labels have no text or font until RefreshStructureFormat runs.
    ''' </summary>
    Public Overrides Sub CreateStructure()
        _labels.Clear()
        _lines.Clear()

        ' Create the structural components of this type of exercise.
        Dim label As XLabel

        label = New XLabel
        label.Alignment = StringAlignment.Near
        _labels.Add(label, "root")

        label = New XLabel
        label.Alignment = StringAlignment.Near
        _labels.Add(label, "number")

        label = New XLabel
        label.Alignment = StringAlignment.Near
        _labels.Add(label, "equals")

        label = New XLabel
        label.Alignment = StringAlignment.Near
        _labels.Add(label, "answer")

        Dim line As New XLine
        _lines.Add(line, "answerLine")
    End Sub

    Public Sub RefreshStructureFormat(ByVal font As Font, ByVal color As Color, ByVal keyColor As Color)

        ' A missing font falls back to a 12-point regular worksheet font, so the size arithmetic
        ' below always has a font to work from.
        If font Is Nothing Then font = FontUtilities.GetSafeWorksheetFont("Arial", 12, FontStyle.Regular)

        Dim line As XLine
        Dim smallerFont As Font
        Dim smallerFontSize As Single

        ' The index is drawn at 60 percent of the main size; a 12-point font gives a 7.2-point
        ' index.
        smallerFontSize = CSng(font.Size * 0.6#)
        smallerFont = New Font(font.FontFamily, smallerFontSize, font.Style)

        For Each label As XLabel In _labels
            Select Case label.Key
                Case "number"
                    label.Text = _valueSet.NumericValue.ToString("n0", Globalization.CultureInfo.CurrentCulture)
                    label.Font = font
                    label.Color = color
                Case "root"
                    ' Index 2 is shown as a blank, the usual way of writing a square root; any
                    ' other index is printed above the radical.
                    If _valueSet.Root = 2 Then
                        label.Text = " "
                    Else
                        label.Text = CStr(_valueSet.Root)
                    End If
                    label.Font = smallerFont
                    label.Color = color
                Case "equals"
                    label.Text = My.Resources.SymbolEquivalent
                    label.Font = font
                    label.Color = color
                Case "answer"
                    label.Text = _valueSet.Solution
                    label.Font = font
                    label.Color = keyColor
            End Select
            ' Each label is measured only after its text and font are set, so the widths later
            ' read by CalculateInnerWidthHorizontal and SetLocationLeft are up to date.
            label.CalculateDimensions()
        Next

        smallerFont.Dispose()

        _rootSymbol.Color = color
        ' The symbol is measured with the full-size font, and its overline is made as long as the
        ' measured operand label so the bar covers the number.
        _rootSymbol.CalculateDimensions(font)
        _rootSymbol.TailLength = _labels("number").Width
        For Each line In _lines
            line.Color = color
        Next
    End Sub

    Public Overrides Sub CalculateDimensions()
        CalculateInnerWidthHorizontal()
        CalculateInnerHeightHorizontal()
    End Sub

    ''' <summary>
    ''' Adds each part's width plus 2 pixels after each part; with symbol 10, number 30, equals 12
    ''' and answer 40, InnerWidth is 10+2+30+2+12+2+40+2 = 100, and OuterWidth adds the numbering
    ''' area.
    ''' </summary>
    Private Sub CalculateInnerWidthHorizontal() ' Called by CalculateDimensions.
        Dim width As Integer

        ' Define the spacing between the operand, the sign and the answers.
        Const hSpacing As Integer = 2

        ' Calculate the total inner width of the exercise.
        ' ....Start with the width of the root symbol and the operand.
        width += _rootSymbol.CheckBoxWidth
        width += hSpacing

        width += _labels("number").Width
        width += hSpacing

        width += _labels("equals").Width
        width += hSpacing

        width += _labels("answer").Width
        width += hSpacing

        ' Record the total inner width.
        InnerWidth = width

        ' Record the total outer width.
        OuterWidth = width + ExerciseNumberingAreaWidth
    End Sub

    ''' <summary>
    ''' Only the answer label's height is used; the root symbol and the other labels do not enter
    ''' this value.
    ''' </summary>
    Private Sub CalculateInnerHeightHorizontal() ' Called by CalculateDimensions.
        Dim height As Integer
        height = 0

        ' The height of the area of a horizontal format exercise is the height of the answer.
        height = _labels("answer").Height

        ' Record the total height.
        InnerHeight = height
    End Sub

    Public Overrides Function AcquireAnswerLabelWidth() As Integer
        Return _labels("answer").Width
    End Function

    Public Overrides Sub SetLocationLeft(ByVal left As Integer, ByVal columnWidth As Integer)
        MyBase.SetLocationLeft(left, columnWidth)
        ' The symbol starts 4 pixels past the numbering area, the same two 2-pixel gaps counted in
        ' the width sum.
        _rootSymbol.Left = left + ExerciseNumberingAreaWidth + 2 + 2
        ' Integer division sets the index over the symbol's hook; with symbol left 50, symbol
        ' width 10 and index width 9, the index left is 50+5-3 = 52.
        _labels("root").Left = _rootSymbol.Left + _rootSymbol.CheckBoxWidth \ 2 - _labels("root").Width \ 3
        _labels("number").Left = _rootSymbol.Left + _rootSymbol.CheckBoxWidth
        _labels("equals").Left = _labels("number").Left + _labels("number").Width + 2
        _labels("answer").Left = _labels("equals").Left + _labels("equals").Width + 2
        _lines("answerLine").X1 = _labels("answer").Left
        ' The line's right end is set by the column edge, not by the answer width, so it runs from
        ' the answer's left edge to the end of the column.
        _lines("answerLine").X2 = left + columnWidth ' Allows for the answer line to be a customized length
    End Sub

    Public Overrides Sub SetLocationTop(ByVal top As Integer)
        ' The labels take Me.Top as it stands after the base call, while the symbol uses the top
        ' argument directly.
        MyBase.SetLocationTop(top)
        _rootSymbol.Top = top
        For Each label As XLabel In _labels
            label.Top = Me.Top
        Next
        ' Both ends sit on the bottom edge of the answer label, so the line is horizontal and runs
        ' under the answer.
        _lines("answerLine").Y1 = _labels("answer").Top + _labels("answer").Height
        _lines("answerLine").Y2 = _labels("answer").Top + _labels("answer").Height
    End Sub

    ''' <summary>
    ''' Only the answer label takes the key colour; ApplyFontColorChange leaves that label alone so
    ''' the two colours stay apart.
    ''' </summary>
    Public Overrides Sub ApplyKeyColorChange(ByVal keyColor As Color)
        _labels("answer").Color = keyColor
    End Sub

    ''' <summary>
    ''' Returns True only when the dialog ends with OK and the entered values pass the check below;
    ''' otherwise the value set is left as it was.
    ''' </summary>
    Public Overrides Function Edit() As Boolean
        Dim hasChanges As Boolean
        Dim form As New RootsEditor
        Dim result As DialogResult
        With form
            .GroupBox1.Text = Me.ExerciseNumber.Text
            .TextBox1.Text = CStr(_valueSet.Root)
            .TextBox2.Text = CStr(_valueSet.NumericValue)
            result = .ShowDialog()
        End With
        If result = Windows.Forms.DialogResult.OK Then
            ' The editor lets OK through only when both boxes parse. A pasted root below 1 or
            ' negative number would make CalculateSolution throw, so the value set is then kept.
            If form.TextBox1.Text <> String.Empty AndAlso CInt(form.TextBox1.Text) > 0 AndAlso CInt(form.TextBox2.Text) >= 0 Then
                _valueSet.Root = CInt(form.TextBox1.Text)
                _valueSet.NumericValue = CInt(form.TextBox2.Text)
                ' Only the value set changes here; the labels still hold the old text until
                ' RefreshStructureFormat and CalculateDimensions run again.
                _valueSet.CalculateSolution()
                hasChanges = True
            End If
        End If
        form.Dispose()
        Return hasChanges
    End Function

    Public Overrides Function AcquireFormattedSolution() As String
        Return _valueSet.Solution
    End Function

    Public Overrides Sub SetAnswerLineVisibility(ByVal visible As Boolean)
        _lines("answerLine").Visible = visible
    End Sub

    Public Overrides Sub ApplyFontColorChange(ByVal newColor As Color)

        For Each label As XLabel In _labels
            ' The answer keeps its key colour, so a change of font colour never overwrites it.
            If label.Key <> "answer" Then
                label.Color = newColor
            End If
        Next

        Dim line As XLine

        For Each line In _lines
            line.Color = newColor
        Next

        _rootSymbol.Color = newColor
    End Sub

    ''' <summary>
    ''' Every part moves by the same amount, which keeps the relative spacing set by
    ''' SetLocationLeft.
    ''' </summary>
    Public Overrides Sub AdjustLocationLeft(ByVal leftAdjustment As Integer)
        MyBase.AdjustLocationLeft(leftAdjustment)

        For Each label As XLabel In _labels
            label.Left += leftAdjustment
        Next

        For Each line As XLine In _lines
            line.X1 += leftAdjustment
            line.X2 += leftAdjustment
        Next

        _rootSymbol.Left += leftAdjustment
    End Sub
    ''' <summary>
    ''' Vertical version of AdjustLocationLeft; both line ends move together, so the answer line
    ''' stays horizontal.
    ''' </summary>
    Public Overrides Sub AdjustLocationTop(ByVal topAdjustment As Integer)
        MyBase.AdjustLocationTop(topAdjustment)

        For Each label As XLabel In _labels
            label.Top += topAdjustment
        Next

        For Each line As XLine In _lines
            line.Y1 += topAdjustment
            line.Y2 += topAdjustment
        Next

        _rootSymbol.Top += topAdjustment
    End Sub

    ''' <summary>
    ''' MemberwiseClone copies only references, so each mutable part is replaced by the result of
    ''' its own Clone; otherwise moving or editing the copy would change this exercise.
    ''' </summary>
    Public Overrides Function Clone() As Object

        ' Clone this object.
        Dim copy As RootsExercise = CType(MemberwiseClone(), RootsExercise)

        ' Clone the mutable properties as required.
        copy._valueSet = CType(Me._valueSet.Clone, RootsValueSet)
        copy._rootSymbol = CType(Me._rootSymbol.Clone, RootSymbol)
        copy._labels = CType(Me._labels.Clone, XLabelCollection)
        copy._lines = CType(Me._lines.Clone, XLineCollection)
        copy.ExerciseNumber = CType(Me.ExerciseNumber.Clone(), XLabel)
        Return copy
    End Function

    ' Draw the exercise.
    Public Overrides Sub Draw(ByVal graphics As Graphics, ByVal offsetLeft As Integer, ByVal offsetTop As Integer, ByVal zoom As Single, ByVal myStringFormat As StringFormat, ByVal drawKey As Boolean)

        ' Draw the exercise number.
        ExerciseNumber.Draw(graphics, offsetLeft, offsetTop, zoom, myStringFormat, drawKey)

        ' Draw the root symbol.
        _rootSymbol.Draw(graphics, offsetLeft, offsetTop, zoom)

        ' Draw the labels.
        For Each label As XLabel In _labels
            ' The answer label is drawn only when drawKey is True, which gives the student sheet
            ' and the answer key from one layout.
            If label.Key = "answer" Then
                If drawKey = True Then
                    label.Draw(graphics, offsetLeft, offsetTop, zoom, myStringFormat, drawKey)
                End If
            Else
                label.Draw(graphics, offsetLeft, offsetTop, zoom, myStringFormat, drawKey)
            End If
        Next

        ' Draw the lines.
        For Each _line As XLine In _lines
            ' SetAnswerLineVisibility sets this flag, so a hidden answer line is skipped here.
            If _line.Visible = True Then
                _line.Draw(graphics, offsetLeft, offsetTop, zoom)
            End If
        Next
    End Sub

    Public Overrides Function WriteXml(ByVal writer As XmlTextWriter) As XmlTextWriter
        Return Nothing
    End Function

#End Region

End Class

''' <summary>
''' Holds the operand, the root index, the rounding setting and the solution as text.
''' </summary>
Public Class RootsValueSet
    Implements ICloneable

    Private _numericValue As Integer
    Private _solution As String
    Private _root As Integer
    Private _roundSolutionTo As Integer

    Public Property NumericValue() As Integer
        Get
            Return _numericValue
        End Get
        Set(ByVal value As Integer)
            _numericValue = value
        End Set
    End Property

    Public Property Solution() As String
        Get
            Return _solution
        End Get
        Set(ByVal value As String)
            _solution = value
        End Set
    End Property

    Public Property Root() As Integer
        Get
            Return _root
        End Get
        Set(ByVal value As Integer)
            _root = value
        End Set
    End Property

    Public Property RoundSolutionTo() As Integer
        Get
            Return _roundSolutionTo
        End Get
        Set(ByVal value As Integer)
            _roundSolutionTo = value
        End Set
    End Property

    ''' <summary>
    ''' Uses Math.Pow with the exponent 1/Root as a Double; 16 with root 2 gives Pow(16, 0.5) = 4,
    ''' which is stored as "4". A RoundSolutionTo of 0 or less skips rounding, and CStr formats the
    ''' Decimal in the current culture.
    ''' </summary>
    Public Sub CalculateSolution()
        Dim ans As Decimal
        ' A root of 0 makes the exponent infinite, and a negative operand gives NaN for most
        ' roots; CDec throws on NaN and on infinite results.
        ans = CDec(Math.Pow(NumericValue, 1 / Root))
        If RoundSolutionTo > 0 Then
            ans = MyMath.Utilities.RoundMidPointAwayFromZero(ans, RoundSolutionTo)
        End If
        Solution = CStr(ans)
    End Sub


    ''' <summary>
    ''' Writes the attributes in a fixed order (numericValue, solution, root, roundSolutionTo);
    ''' ReadXml reads them by position, so the two orders must match.
    ''' </summary>
    Public Function WriteXml(ByVal writer As XmlTextWriter) As XmlTextWriter
        If writer IsNot Nothing Then
            writer.WriteStartElement("valueSet")
            writer.WriteAttributeString("numericValue", NumericValue.ToString(System.Globalization.CultureInfo.InvariantCulture))
            ' The solution is saved as the text CalculateSolution produced, in the culture used
            ' then, while the integers use the invariant culture.
            writer.WriteAttributeString("solution", Solution)
            writer.WriteAttributeString("root", Root.ToString(System.Globalization.CultureInfo.InvariantCulture))
            writer.WriteAttributeString("roundSolutionTo", RoundSolutionTo.ToString(System.Globalization.CultureInfo.InvariantCulture))
            writer.WriteEndElement()
        End If
        Return writer
    End Function

    ''' <summary>
    ''' Reads attributes by position, not by name, so the iterator must already rest on a valueSet
    ''' element written by WriteXml.
    ''' </summary>
    Public Sub ReadXml(ByVal iterator As XPathNodeIterator)
        If iterator IsNot Nothing Then
            iterator.Current.MoveToFirstAttribute()

            Me.NumericValue = MyMath.Utilities.IntegerStringToInvariantInteger(iterator.Current.Value)

            iterator.Current.MoveToNextAttribute()
            Me.Solution = iterator.Current.Value

            iterator.Current.MoveToNextAttribute()
            Me.Root = MyMath.Utilities.IntegerStringToInvariantInteger(iterator.Current.Value)

            iterator.Current.MoveToNextAttribute()
            Me.RoundSolutionTo = MyMath.Utilities.IntegerStringToInvariantInteger(iterator.Current.Value)
        End If
    End Sub

    ''' <summary>
    ''' A shallow copy is enough because every field is an Integer or an immutable String.
    ''' </summary>
    Public Function Clone() As Object Implements System.ICloneable.Clone
        Dim copy As RootsValueSet
        copy = CType(MemberwiseClone(), RootsValueSet)
        Return copy
    End Function
End Class

''' <summary>
''' Draws the radical sign; its box size comes from the digit "2" in the exercise font, so the
''' symbol scales with the text.
''' </summary>
Public Class RootSymbol
    Implements ICloneable

#Region "Fields"
    Private _color As Color = Color.Black
    Private _checkBoxWidth, _checkBoxHeight As Integer
    Private _top, _left As Integer
    Private _tailLength As Integer
#End Region

#Region "Properties"
    Public Property Color() As Color
        Get
            Return _color
        End Get
        Set(ByVal value As Color)
            _color = value
        End Set
    End Property

    Public Property CheckBoxWidth() As Integer
        Get
            Return _checkBoxWidth
        End Get
        Set(ByVal value As Integer)
            _checkBoxWidth = value
        End Set
    End Property

    Public Property CheckBoxHeight() As Integer
        Get
            Return _checkBoxHeight
        End Get
        Set(ByVal value As Integer)
            _checkBoxHeight = value
        End Set
    End Property

    Public Property Top() As Integer
        Get
            Return _top
        End Get
        Set(ByVal value As Integer)
            _top = value
        End Set
    End Property

    Public Property Left() As Integer
        Get
            Return _left
        End Get
        Set(ByVal value As Integer)
            _left = value
        End Set
    End Property

    Public Property TailLength() As Integer
        Get
            Return _tailLength
        End Get
        Set(ByVal value As Integer)
            _tailLength = value
        End Set
    End Property
#End Region

#Region "Methods"
    Public Sub CalculateDimensions(ByVal font As Font)
        Dim symbol As String = CStr(2)
        ' CheckBoxWidth and CheckBoxHeight serve as the radical's box, in unzoomed worksheet
        ' units.
        CheckBoxWidth = Utilities.GetStringWidth(symbol, font)
        CheckBoxHeight = Utilities.GetSingleLineStringHeight(symbol, font)
    End Sub

    ''' <summary>
    ''' Builds one path of four joined segments, each point scaled by zoom and shifted by the
    ''' offsets. With Left 100, Top 50, width 10, height 20, zoom 1 and no offset, the points are
    ''' (100,62), (101,60), (105,70), (110,50), then along the overline to 110 + 0.9 × TailLength.
    ''' </summary>
    Public Sub Draw(ByVal graphics As Graphics, ByVal offsetLeft As Integer, ByVal offsetTop As Integer, ByVal zoom As Single)

        If graphics Is Nothing Then
            Throw New ArgumentNullException("graphics")
        End If

        Dim pen As New Pen(Color)
        Dim x1, y1, x2, y2 As Integer

        Using path As New Drawing2D.GraphicsPath

            ' The first line on the path.
            x1 = CInt(Left * zoom) - offsetLeft
            y1 = CInt((Top + CheckBoxHeight * 0.6) * zoom) - offsetTop
            x2 = CInt((Left + CheckBoxWidth * 0.1) * zoom) - offsetLeft
            y2 = CInt((Top + CheckBoxHeight * 0.5) * zoom) - offsetTop
            path.AddLine(x1, y1, x2, y2)

            ' The second line on the path.
            x1 = x2
            y1 = y2
            x2 = CInt((Left + CheckBoxWidth * 0.5) * zoom) - offsetLeft
            y2 = CInt((Top + CheckBoxHeight) * zoom) - offsetTop
            path.AddLine(x1, y1, x2, y2)

            ' The third line on the path.
            x1 = x2
            y1 = y2
            x2 = CInt((Left + CheckBoxWidth) * zoom) - offsetLeft
            y2 = CInt(Top * zoom) - offsetTop
            path.AddLine(x1, y1, x2, y2)

            ' The fourth line on the path.
            x1 = x2
            y1 = y2
            ' Only 90 percent of TailLength is drawn, so the bar ends a little before the right
            ' edge of the number label.
            x2 = CInt((Left + CheckBoxWidth + TailLength * 0.9) * zoom) - offsetLeft
            y2 = CInt(Top * zoom) - offsetTop
            path.AddLine(x1, y1, x2, y2)

            graphics.DrawPath(pen, path)

        End Using

        pen.Dispose()

    End Sub

    Public Function Clone() As Object Implements System.ICloneable.Clone
        Dim copy As RootSymbol
        copy = CType(MemberwiseClone(), RootSymbol)
        Return copy
    End Function

#End Region


End Class
