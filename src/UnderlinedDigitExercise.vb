Imports ZallaLor.MathResourceStudio5.Components
Imports ZallaLor.MathResourceStudio5.MyMath
Imports System.Drawing
Imports System.Globalization

''' <summary>
''' One printed exercise on a digit of a number: the number with one digit underlined, then the
''' answer on an answer line. The derived exercise gives the number, its digits and the answer
''' from its value set.
''' </summary>
Public MustInherit Class UnderlinedDigitExercise
    Inherits GeneralExercise

#Region " Value set "

    ''' <summary>
    ''' The number as printed, for example "4,372.5".
    ''' </summary>
    Protected MustOverride Function AcquireFormattedValue() As String

    ''' <summary>
    ''' The digits of the number; the selected one is underlined.
    ''' </summary>
    Protected MustOverride Function AcquireDigitizedNumber() As DigitizedNumber

    Protected MustOverride Function AcquireDecimalValue() As Decimal

    ''' <summary>
    ''' Replaces the number with value and works the underlined digit and the answer out again.
    ''' </summary>
    Protected MustOverride Sub ChangeValue(ByVal value As Decimal)

#End Region

#Region " Properties "

    ''' <summary>
    ''' Widths of the number text before the underlined digit and of the digit itself, without
    ''' the padding GDI+ adds around a string. Each number label is placed this far right of the
    ''' one before, so the three pieces read as one number.
    ''' </summary>
    Private _beforeWidth As Integer
    Private _digitWidth As Integer
    Private _numberWidth As Integer
    Private _gap As Integer

#End Region

#Region " Overrides "

    Public Overrides Sub CreateStructure()

        Labels.Clear()
        Lines.Clear()

        ' The number is split into the text before the underlined digit, the digit and the text
        ' after it.
        Dim label As New XLabel
        label.Alignment = StringAlignment.Near
        Labels.Add(label, "before")

        label = New XLabel
        label.Alignment = StringAlignment.Near
        Labels.Add(label, "digit")

        label = New XLabel
        label.Alignment = StringAlignment.Near
        Labels.Add(label, "after")

        label = New XLabel
        label.Alignment = StringAlignment.Near
        Labels.Add(label, "answer")

        Dim line As New XLine
        Lines.Add(line, "answerLine")

    End Sub

    Public Overrides Sub RefreshStructureFormat(ByVal font As Font, ByVal color As Color, ByVal keyColor As Color)

        If font Is Nothing Then font = FontUtilities.GetFullStyleSansSerifFont(12)

        Dim before As String = String.Empty
        Dim digit As String = String.Empty
        Dim after As String = String.Empty
        SplitNumber(before, digit, after)

        For Each label As XLabel In Labels
            label.Font = font
            label.Color = color
            Select Case label.Key
                Case "before"
                    label.Text = before
                Case "digit"
                    label.Text = digit
                    If Not font.Underline Then label.ChangeFontToUnderlineStyle()
                Case "after"
                    label.Text = after
                Case "answer"
                    label.Text = AcquireFormattedSolution()
                    ' Only the answer uses the key colour.
                    label.Color = keyColor
            End Select
            label.CalculateDimensions()
        Next

        _beforeWidth = Utilities.GetStringWidthExact(before, font)
        _digitWidth = Utilities.GetStringWidthExact(digit, Labels("digit").Font)
        ' The number ends where the last piece's measured box ends.
        _numberWidth = Math.Max(Labels("before").Width, Math.Max(_beforeWidth + Labels("digit").Width, _beforeWidth + _digitWidth + Labels("after").Width))
        ' The answer starts one character height after the number.
        _gap = Labels("answer").Height

        For Each line As XLine In Lines
            line.Color = color
        Next

    End Sub

    Public Overrides Sub CalculateDimensions()
        InnerWidth = _numberWidth + _gap + Labels("answer").Width + 2
        OuterWidth = InnerWidth + ExerciseNumberingAreaWidth
        InnerHeight = Math.Max(Labels("answer").Height, Labels("before").Height)
    End Sub

    Public Overrides Sub SetLocationLeft(ByVal left As Integer, ByVal columnWidth As Integer)

        MyBase.SetLocationLeft(left, columnWidth)

        Dim numberLeft As Integer = left + ExerciseNumberingAreaWidth
        Labels("before").Left = numberLeft
        Labels("digit").Left = numberLeft + _beforeWidth
        Labels("after").Left = numberLeft + _beforeWidth + _digitWidth
        Labels("answer").Left = numberLeft + _numberWidth + _gap

        'Answer line
        Lines("answerLine").X1 = Labels("answer").Left
        Lines("answerLine").X2 = left + columnWidth

    End Sub

    Public Overrides Sub SetLocationTop(ByVal top As Integer)

        MyBase.SetLocationTop(top)

        For Each label As XLabel In Labels
            label.Top = Me.Top
        Next

        'Answer line
        Lines("answerLine").Y1 = Labels("answer").Top + Labels("answer").Height
        Lines("answerLine").Y2 = Labels("answer").Top + Labels("answer").Height

    End Sub

    Public Overrides Sub ApplyKeyColorChange(ByVal keyColor As Color)
        Labels("answer").Color = keyColor
    End Sub

    ''' <summary>
    ''' Replaces the number with the one typed (see ChangeValue).
    ''' </summary>
    Public Overrides Function Edit() As Boolean

        Using editor As New DecimalValueEditor
        editor.GroupBox1.Text = ExerciseNumber.Text
        editor.TextBox1.Text = AcquireDecimalValue().ToString(CultureInfo.CurrentCulture)

        If editor.ShowDialog() = DialogResult.OK AndAlso editor.TextBox1.Text.Trim <> String.Empty Then
            ChangeValue(Decimal.Parse(editor.TextBox1.Text.Trim, CultureInfo.CurrentCulture))
            Return True
        End If
        End Using
        Return False

    End Function

#End Region

#Region " Methods - Private "

    ''' <summary>
    ''' Splits the digitized number at its selected digit. With no digit selected the whole
    ''' number goes before and nothing is underlined.
    ''' </summary>
    Private Sub SplitNumber(ByRef before As String, ByRef digit As String, ByRef after As String)
        Dim digits = AcquireDigitizedNumber().Digits
        Dim selected As Integer = -1
        For i As Integer = 0 To digits.Count - 1
            If digits(i).Selected Then
                selected = i
                Exit For
            End If
        Next

        If selected < 0 Then
            before = AcquireFormattedValue()
            Exit Sub
        End If

        For i As Integer = 0 To digits.Count - 1
            If i < selected Then
                before &= digits(i).StringValue
            ElseIf i = selected Then
                digit = digits(i).StringValue
            Else
                after &= digits(i).StringValue
            End If
        Next
    End Sub

#End Region

End Class
