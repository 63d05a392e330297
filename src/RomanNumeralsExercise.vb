' Lays out and edits one conversion exercise as a row of three right-aligned labels (the question,
' an equivalence symbol and the answer) with a line under the answer. CreateStructure builds the
' labels and line, RefreshStructureFormat fills their text and measures them, and
' CalculateDimensions and the SetLocation methods then size and place the row from those
' measurements. The exercise holds the same RomanNumeralsValueSet object as its owning set, so
' Edit changes that shared data directly. WriteXml writes that data in the attribute order the
' reader expects.
Imports ZallaLor.MathResourceStudio5.Components
Imports ZallaLor.MathResourceStudio5.MyMath
Imports System.Drawing
Imports System.Xml
Imports System.Globalization

Public Class RomanNumeralsExercise
    Inherits GeneralExercise

#Region " Constructors "

    ''' <summary>
    ''' Keeps a reference to the passed value set itself, not a copy.
    ''' </summary>
    Public Sub New(ByVal valueSet As RomanNumeralsValueSet)
        Me.ValueSet = valueSet
    End Sub

#End Region

#Region " Properties "

    Private _valueSet As RomanNumeralsValueSet = New RomanNumeralsValueSet
    Friend Property ValueSet() As RomanNumeralsValueSet
        Get
            Return _valueSet
        End Get
        Set(ByVal value As RomanNumeralsValueSet)
            _valueSet = value
        End Set
    End Property

#End Region

#Region " Overrides "

    ''' <summary>
    ''' Question and Answer are filled when values are generated or edited, so nothing needs
    ''' computing here.
    ''' </summary>
    Public Overrides Sub CalculateSolution()

        'No calculation needed for answer bank

    End Sub
    Public Overrides Sub CreateStructure()

        ' Clearing first lets the structure be rebuilt without leaving earlier labels or lines
        ' behind.
        Labels.Clear()
        Lines.Clear()

        'Question
        Dim label As XLabel
        label = New XLabel
        label.Alignment = StringAlignment.Far
        Labels.Add(label, "question")

        'Equals
        label = New XLabel
        label.Alignment = StringAlignment.Far
        Labels.Add(label, "equals")

        'Answer
        label = New XLabel
        label.Alignment = StringAlignment.Far
        Labels.Add(label, "answer")

        'Answer line
        Dim line As XLine
        line = New XLine
        Lines.Add(line, "answerLine")

    End Sub
    Public Overrides Sub RefreshStructureFormat(ByVal font As Font, ByVal color As Color, ByVal keyColor As Color)

        Dim labelCount As Integer

        ' Labels are matched by key, and only the answer label takes keyColor. Each label is
        ' measured after its text and font are set, so its width and height are current for the
        ' layout methods.
        For Each label As XLabel In Labels
            Select Case label.Key
                Case "question"
                    label.Text = ValueSet.Question
                    labelCount += 1
                    label.Font = font
                    label.CalculateDimensions()
                    label.Color = color
                Case "equals"
                    label.Text = My.Resources.SymbolEquivalent
                    label.Font = font
                    label.Color = color
                    label.CalculateDimensions()
                Case "answer"
                    label.Text = ValueSet.Answer
                    label.Font = font
                    label.Color = keyColor
                    label.CalculateDimensions()
            End Select
        Next

        For Each line As XLine In Lines
            line.Color = color
        Next

    End Sub
    Public Overrides Sub CalculateDimensions()
        CalculateInnerWidthHorizontal()
        CalculateInnerHeightHorizontal()
    End Sub
    Public Overrides Sub SetLocationLeft(ByVal left As Integer, ByVal columnWidth As Integer)

        MyBase.SetLocationLeft(left, columnWidth)

        'Labels
        Dim propertyLeft As Integer = left + ExerciseNumberingAreaWidth
        ' Places the labels left to right after the numbering area with a two-pixel gap, the same
        ' gap CalculateInnerWidthHorizontal adds.
        For Each label As XLabel In Labels
            label.Left = propertyLeft
            propertyLeft += label.Width + 2
        Next

        'Answer line
        Lines("answerLine").X1 = Labels("answer").Left
        ' The answer line runs from the answer label's left edge to the right edge of the column;
        ' for example, left 100 and column width 250 end it at 350.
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
    ''' Shows the editor seeded with the current number and a caption for the direction. On OK with
    ''' text present, the number is replaced and the question and answer are rebuilt in the same
    ''' direction, so ArabicToRoman never changes here. The Using block disposes the dialog on
    ''' either return.
    ''' </summary>
    Public Overrides Function Edit() As Boolean

        Using Editor As RomanNumeralsEditor = New RomanNumeralsEditor
        Editor.GroupBox1.Text = ExerciseNumber.Text
        Editor.TextBox1.Text = CStr(ValueSet.NumericValue)
        If ValueSet.ArabicToRoman Then
            Editor.Label1.Text = My.Resources.LabelValueArabic
        Else
            Editor.Label1.Text = My.Resources.LabelValueRoman
        End If
        Dim dr As DialogResult = Editor.ShowDialog()

        If dr = DialogResult.OK AndAlso Not Editor.TextBox1.Text = String.Empty Then
            ' CInt is reached only after the editor's closing check has accepted the text as an
            ' Integer.
            ValueSet.NumericValue = CInt(Editor.TextBox1.Text)
            If ValueSet.ArabicToRoman Then
                ValueSet.Question = CStr(ValueSet.NumericValue)
                ValueSet.Answer = Utilities.ConvertToRoman(ValueSet.NumericValue)
            Else
                ValueSet.Question = Utilities.ConvertToRoman(ValueSet.NumericValue)
                ValueSet.Answer = CStr(ValueSet.NumericValue)
            End If
            Return True
        Else
            Return False
        End If
        End Using

    End Function
    Public Overrides Function AcquireFormattedSolution() As String
        ' The answer bank receives the answer text as stored, whether Roman or Arabic.
        Return ValueSet.Answer
    End Function
    Public Overrides Function WriteXml(ByVal writer As XmlTextWriter) As XmlTextWriter

        ' A null writer returns Nothing rather than throwing.
        If writer Is Nothing Then
            Return Nothing
        Else
            writer.WriteStartElement("exercise")
            writer.WriteStartElement("valueSet")
            ' RomanNumerals.ReadElement reads these attributes by position in exactly this order;
            ' numericValue uses the invariant culture, and arabicToRoman is written as True or
            ' False.
            writer.WriteAttributeString("numericValue", ValueSet.NumericValue.ToString(CultureInfo.InvariantCulture))
            writer.WriteAttributeString("question", ValueSet.Question)
            writer.WriteAttributeString("answer", ValueSet.Answer)
            writer.WriteAttributeString("arabicToRoman", CStr(ValueSet.ArabicToRoman))
            writer.WriteEndElement()
            writer.WriteEndElement()
            Return writer
        End If

    End Function
    Public Overrides Function Clone() As Object
        Dim item As RomanNumeralsExercise = CType(MemberwiseClone(), RomanNumeralsExercise)
        ' Gives the copy its own value set, so editing a clone leaves the original's data alone.
        item.ValueSet = CType(ValueSet.Clone, RomanNumeralsValueSet)
        Return MyBase.Clone(item)
    End Function

#End Region

#Region " Methods - Private "

    ''' <summary>
    ''' Sums each label's width plus a two-pixel gap: with labels 30, 10 and 40 wide, the inner
    ''' width is 86, and the outer width adds the numbering area.
    ''' </summary>
    Private Sub CalculateInnerWidthHorizontal()
        Dim x As Integer = 0
        Dim totalWidth As Integer = 0
        For x = 0 To Labels.Count - 1
            totalWidth += Labels(x).Width
            totalWidth += 2
        Next
        InnerWidth = totalWidth
        OuterWidth = totalWidth + ExerciseNumberingAreaWidth
    End Sub
    ''' <summary>
    ''' The row's height is taken from the answer label alone.
    ''' </summary>
    Private Sub CalculateInnerHeightHorizontal()
        Dim answerHeight As Integer = 0
        answerHeight = Labels("answer").Height
        InnerHeight = answerHeight
    End Sub

#End Region

End Class
