Imports ZallaLor.MathResourceStudio5.Components
Imports ZallaLor.MathResourceStudio5.MyMath
Imports System.Drawing
Imports System.Xml

''' <summary>
''' One printed exercise, laid out by its activity type: "Before" shows __, Value2; "After" shows
''' Value2, __; "Between" shows Value1, __, Value3. The answer (Value1, Value3 or Value2) sits
''' above an answer line in the gap and is drawn only in the answer key.
''' </summary>
Public Class BeforeAfterBetweenExercise
    Inherits GeneralExercise

#Region " Constructors "

    Public Sub New(ByVal valueSet As BeforeAfterBetweenValueSet)
        Me.ValueSet = valueSet
    End Sub

#End Region

#Region " Properties "

    Private _valueSet As BeforeAfterBetweenValueSet = New BeforeAfterBetweenValueSet
    Friend Property ValueSet() As BeforeAfterBetweenValueSet
        Get
            Return _valueSet
        End Get
        Set(ByVal value As BeforeAfterBetweenValueSet)
            _valueSet = value
        End Set
    End Property

#End Region

#Region " Overrides "

    ''' <summary>
    ''' Sets the answer from the activity type: Value1 before, Value3 after, Value2 between.
    ''' </summary>
    Public Overrides Sub CalculateSolution()
        Select Case ValueSet.ActivityType
            Case "Before"
                ValueSet.Answer = Utilities.NumberToCurrentCultureFormat(ValueSet.Value1)
            Case "After"
                ValueSet.Answer = Utilities.NumberToCurrentCultureFormat(ValueSet.Value3)
            Case Else
                ValueSet.Answer = Utilities.NumberToCurrentCultureFormat(ValueSet.Value2)
        End Select
    End Sub
    ''' <summary>
    ''' Labels are laid out in the order they are added here.
    ''' </summary>
    Public Overrides Sub CreateStructure()

        Labels.Clear()
        Lines.Clear()

        Select Case ValueSet.ActivityType
            Case "Before"
                AddLabel("answer")
                AddLabel("comma1")
                AddLabel("value2")
            Case "After"
                AddLabel("value2")
                AddLabel("comma1")
                AddLabel("answer")
            Case Else
                AddLabel("value1")
                AddLabel("comma1")
                AddLabel("answer")
                AddLabel("comma2")
                AddLabel("value3")
        End Select

        Dim line As XLine
        line = New XLine
        Lines.Add(line, "answerLine")

    End Sub
    Public Overrides Sub RefreshStructureFormat(ByVal font As Font, ByVal color As Color, ByVal keyColor As Color)

        For Each label As XLabel In Labels
            label.Font = font
            label.Color = color
            Select Case label.Key
                Case "value1"
                    label.Text = Utilities.NumberToCurrentCultureFormat(ValueSet.Value1)
                Case "value2"
                    label.Text = Utilities.NumberToCurrentCultureFormat(ValueSet.Value2)
                Case "value3"
                    label.Text = Utilities.NumberToCurrentCultureFormat(ValueSet.Value3)
                Case "comma1", "comma2"
                    label.Text = ","
                Case "answer"
                    label.Text = ValueSet.Answer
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
        ' The same steps as SetLocationLeft.
        For Each label As XLabel In Labels
            totalWidth += LabelStep(label)
        Next
        InnerWidth = totalWidth
        OuterWidth = totalWidth + ExerciseNumberingAreaWidth
        InnerHeight = Labels("answer").Height
    End Sub
    ''' <summary>
    ''' The answer line spans the gap left for the answer only, since a number can follow it.
    ''' </summary>
    Public Overrides Sub SetLocationLeft(ByVal left As Integer, ByVal columnWidth As Integer)

        MyBase.SetLocationLeft(left, columnWidth)

        Dim propertyLeft As Integer = left + ExerciseNumberingAreaWidth
        For Each label As XLabel In Labels
            label.Left = propertyLeft
            propertyLeft += LabelStep(label)
        Next

        Lines("answerLine").X1 = Labels("answer").Left
        Lines("answerLine").X2 = Labels("answer").Left + AnswerGapWidth()

    End Sub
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
    End Sub
    ''' <summary>
    ''' The given number (Value2) is edited; the numbers before and after it and the answer follow,
    ''' and the activity type stays.
    ''' </summary>
    Public Overrides Function Edit() As Boolean

        Dim value As Integer
        Using editor As New DecimalValueEditor
            editor.GroupBox1.Text = ExerciseNumber.Text
            editor.TextBox1.Text = CStr(ValueSet.Value2)
            editor.TextBox1.MaxLength = 9
            editor.KeyAllowed = Function(c) Char.IsNumber(c) OrElse Char.IsControl(c)
            ' OK is accepted only for a whole number from 1 up to one below the largest Integer, so
            ' the number before it is never negative and the number after it still fits.
            editor.IsValid = Function(text) Integer.TryParse(text, value) AndAlso value >= 1 AndAlso value < Integer.MaxValue

            If editor.ShowDialog() = DialogResult.OK AndAlso editor.TextBox1.Text <> String.Empty Then
                ValueSet.Value2 = CInt(editor.TextBox1.Text)
                ValueSet.Value1 = ValueSet.Value2 - 1
                ValueSet.Value3 = ValueSet.Value2 + 1
                CalculateSolution()
                Return True
            End If
        End Using

        Return False

    End Function
    Public Overrides Function AcquireFormattedSolution() As String
        Return ValueSet.Answer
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
        Dim item As BeforeAfterBetweenExercise = CType(MemberwiseClone(), BeforeAfterBetweenExercise)
        item.ValueSet = CType(ValueSet.Clone, BeforeAfterBetweenValueSet)
        Return MyBase.Clone(item)
    End Function

#End Region

#Region " Methods - Private "

    Private Sub AddLabel(ByVal key As String)
        Dim label As New XLabel
        label.Alignment = StringAlignment.Near
        Labels.Add(label, key)
    End Sub

    ''' <summary>
    ''' The answer gap is as wide as the widest answer of the set (AnswerLineWidth), or its own
    ''' answer if wider, plus the answer's height, which leaves room to write.
    ''' </summary>
    Private Function AnswerGapWidth() As Integer
        Return Math.Max(AnswerLineWidth, Labels("answer").Width) + Labels("answer").Height
    End Function

    ''' <summary>
    ''' How far the next label starts after this one: its width (the answer gap for the answer)
    ''' plus 2, and half the label height more after a comma, for the space that follows it.
    ''' </summary>
    Private Function LabelStep(ByVal label As XLabel) As Integer
        Dim width As Integer
        If label.Key = "answer" Then
            width = AnswerGapWidth() + 2
        Else
            width = label.Width + 2
        End If
        If label.Key = "comma1" OrElse label.Key = "comma2" Then width += label.Height \ 2
        Return width
    End Function

#End Region

End Class
