Imports ZallaLor.MathResourceStudio5.Components
Imports ZallaLor.MathResourceStudio5.MyMath
Imports System.Drawing
Imports System.Xml

''' <summary>
''' One printed exercise: the number, an equals sign and, in the answer key only, the coefficient
''' times ten with the exponent raised in a smaller font, above an answer line.
''' </summary>
Public Class ScientificNotationExercise
    Inherits GeneralExercise

#Region " Constructors "

    Public Sub New(ByVal valueSet As ScientificNotationValueSet)
        Me.ValueSet = valueSet
    End Sub

#End Region

#Region " Properties "

    Private _valueSet As ScientificNotationValueSet = New ScientificNotationValueSet
    Friend Property ValueSet() As ScientificNotationValueSet
        Get
            Return _valueSet
        End Get
        Set(ByVal value As ScientificNotationValueSet)
            _valueSet = value
        End Set
    End Property

#End Region

#Region " Overrides "

    ''' <summary>
    ''' Works out the number's text, coefficient and exponent again, for example after a change of
    ''' culture.
    ''' </summary>
    Public Overrides Sub CalculateSolution()
        ValueSet.CalculateSolution()
    End Sub
    Public Overrides Sub CreateStructure()

        ' Labels are laid out in the order they are added here.
        Labels.Clear()
        Lines.Clear()

        Dim label As XLabel
        label = New XLabel
        label.Alignment = StringAlignment.Far
        Labels.Add(label, "question")

        label = New XLabel
        label.Alignment = StringAlignment.Far
        Labels.Add(label, "equals")

        label = New XLabel
        label.Alignment = StringAlignment.Near
        Labels.Add(label, "answer")

        label = New XLabel
        label.Alignment = StringAlignment.Near
        Labels.Add(label, "answerExponent")

        Dim line As XLine
        line = New XLine
        Lines.Add(line, "answerLine")

    End Sub
    ''' <summary>
    ''' The exponent uses 60% of the font size, as in the exponents exercises.
    ''' </summary>
    Public Overrides Sub RefreshStructureFormat(ByVal font As Font, ByVal color As Color, ByVal keyColor As Color)

        Dim smallerFont As New Font(font.FontFamily, font.Size * 0.6F, font.Style)

        For Each label As XLabel In Labels
            Select Case label.Key
                Case "question"
                    label.Text = ValueSet.NumberFormatted
                    label.Font = font
                    label.Color = color
                Case "equals"
                    label.Text = My.Resources.SymbolEquivalent
                    label.Font = font
                    label.Color = color
                Case "answer"
                    label.Text = ValueSet.Coefficient & " " & My.Resources.SymbolMultiplication & " 10"
                    label.Font = font
                    label.Color = keyColor
                Case "answerExponent"
                    label.Text = ValueSet.Exponent
                    label.Font = smallerFont
                    label.Color = keyColor
            End Select
            label.CalculateDimensions()
        Next

        For Each line As XLine In Lines
            line.Color = color
        Next

    End Sub
    Public Overrides Sub CalculateDimensions()
        Dim totalWidth As Integer = 0
        ' Each label adds its width plus 2, except that the exponent follows the answer with no gap.
        For Each label As XLabel In Labels
            totalWidth += label.Width
            If label.Key <> "answer" Then totalWidth += 2
        Next
        InnerWidth = totalWidth
        OuterWidth = totalWidth + ExerciseNumberingAreaWidth
        InnerHeight = Labels("answer").Height
    End Sub
    ''' <summary>
    ''' The answer line is as wide as the answer and its exponent together.
    ''' </summary>
    Public Overrides Function AcquireAnswerLabelWidth() As Integer
        Return Labels("answer").Width + Labels("answerExponent").Width
    End Function
    Public Overrides Sub SetLocationLeft(ByVal left As Integer, ByVal columnWidth As Integer)

        MyBase.SetLocationLeft(left, columnWidth)

        Dim propertyLeft As Integer = left + ExerciseNumberingAreaWidth
        For Each label As XLabel In Labels
            label.Left = propertyLeft
            propertyLeft += label.Width
            If label.Key <> "answer" Then propertyLeft += 2
        Next

        Lines("answerLine").X1 = Labels("answer").Left
        Lines("answerLine").X2 = left + columnWidth

    End Sub
    ''' <summary>
    ''' Every label shares the exercise top, so the smaller exponent sits raised at the top of the
    ''' answer.
    ''' </summary>
    Public Overrides Sub SetLocationTop(ByVal top As Integer)

        MyBase.SetLocationTop(top)

        For Each label As XLabel In Labels
            label.Top = Me.Top
        Next

        Lines("answerLine").Y1 = Labels("answer").Top + Labels("answer").Height
        Lines("answerLine").Y2 = Labels("answer").Top + Labels("answer").Height

    End Sub
    Public Overrides Sub ApplyKeyColorChange(ByVal keyColor As Color)
        Labels("answer").Color = keyColor
        Labels("answerExponent").Color = keyColor
    End Sub
    ''' <summary>
    ''' Both parts of the answer keep the key colour.
    ''' </summary>
    Public Overrides Sub ApplyFontColorChange(ByVal newColor As System.Drawing.Color)
        For Each label As XLabel In Labels
            If label.Key <> "answer" AndAlso label.Key <> "answerExponent" Then
                label.Color = newColor
            End If
        Next
        For Each line As XLine In Lines
            line.Color = newColor
        Next
    End Sub
    ''' <summary>
    ''' Like the base Draw, but the exponent, as part of the answer, is drawn only on the key.
    ''' </summary>
    Public Overrides Sub Draw(ByVal graphics As Graphics, ByVal offsetLeft As Integer, ByVal offsetTop As Integer, ByVal zoom As Single, ByVal myStringFormat As StringFormat, ByVal drawKey As Boolean)

        ExerciseNumber.Draw(graphics, offsetLeft, offsetTop, zoom, myStringFormat, drawKey)

        For Each label As XLabel In Labels
            If drawKey OrElse (label.Key <> "answer" AndAlso label.Key <> "answerExponent") Then
                label.Draw(graphics, offsetLeft, offsetTop, zoom, myStringFormat, drawKey)
            End If
        Next

        For Each line As XLine In Lines
            If line.Visible Then
                line.Draw(graphics, offsetLeft, offsetTop, zoom)
            End If
        Next

    End Sub
    ''' <summary>
    ''' The number is edited in standard form; its coefficient and exponent are worked out again.
    ''' </summary>
    Public Overrides Function Edit() As Boolean

        Dim number As Decimal
        Using editor As New DecimalValueEditor
            editor.GroupBox1.Text = ExerciseNumber.Text
            editor.TextBox1.Text = ValueSet.Number.ToString(Globalization.CultureInfo.CurrentCulture)
            editor.TextBox1.MaxLength = 30
            editor.KeyAllowed = Function(c) Char.IsNumber(c) OrElse Char.IsControl(c) OrElse Utilities.IsDecimalSeparator(c)
            ' OK is accepted only for a number above zero that parses in the current culture.
            editor.IsValid = Function(text) Decimal.TryParse(text, Globalization.NumberStyles.Number, Globalization.CultureInfo.CurrentCulture, number) AndAlso number > 0

            If editor.ShowDialog() = DialogResult.OK AndAlso editor.TextBox1.Text <> String.Empty Then
                ValueSet.Number = Decimal.Parse(editor.TextBox1.Text, Globalization.CultureInfo.CurrentCulture)
                ValueSet.CalculateSolution()
                Return True
            End If
        End Using

        Return False

    End Function
    ''' <summary>
    ''' For the answer bank, which shows plain text, the exponent follows a caret: 4.52 × 10^4.
    ''' </summary>
    Public Overrides Function AcquireFormattedSolution() As String
        Return ValueSet.Coefficient & " " & My.Resources.SymbolMultiplication & " 10^" & ValueSet.Exponent
    End Function
    Public Overrides Function WriteXml(ByVal writer As XmlTextWriter) As XmlTextWriter

        If writer Is Nothing Then
            Return Nothing
        Else
            writer.WriteStartElement("exercise")
            writer = ValueSet.WriteXml(writer)
            writer.WriteEndElement()
            Return writer
        End If

    End Function
    Public Overrides Function Clone() As Object
        Dim item As ScientificNotationExercise = CType(MemberwiseClone(), ScientificNotationExercise)
        item.ValueSet = CType(ValueSet.Clone, ScientificNotationValueSet)
        Return MyBase.Clone(item)
    End Function

#End Region

End Class
