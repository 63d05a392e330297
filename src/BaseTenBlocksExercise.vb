Imports ZallaLor.MathResourceStudio5.Components
Imports System.Xml
Imports System.Drawing

''' <summary>
''' Represents an exercise that with a question and answer using roman numerals.
''' </summary>
''' <remarks></remarks>
Public Class BaseTenBlocksExercise
    Inherits GeneralExercise

    ''' <summary>
    ''' The constructor replaces this default, so ValueSet holds whatever instance the caller
    ''' passes.
    ''' </summary>
    Friend Property ValueSet As New BaseTenBlocksValueSet

    Sub New(ByVal valueSet As BaseTenBlocksValueSet)
        Me.ValueSet = valueSet
    End Sub

    ''' <summary>
    ''' Perform all calculations needed to populate fields for the solution.
    ''' </summary>
    ''' <remarks></remarks>
    Public Overrides Sub CalculateSolution()
    End Sub

    ''' <summary>
    ''' Create the basic labels and any other visual elements that may be on the exercise.
    ''' This is done during the construction of the exercise.  It does not set the value nor create the solution.
    ''' </summary>
    ''' <remarks></remarks>
    Public Overrides Sub CreateStructure()
        ' Clearing first lets CreateStructure run again without adding duplicate keys.
        Me.Labels.Clear()
        Me.Lines.Clear()

        'add addends
        Dim X As New XLabel
        X.Alignment = StringAlignment.Far
        ' Labels are laid out left to right in the order added: question, equals, answer.
        Me.Labels.Add(X, "question")

        'add '='
        X = New XLabel
        X.Alignment = StringAlignment.Far
        Me.Labels.Add(X, "equals")

        'add answers
        X = New XLabel
        X.Alignment = StringAlignment.Far
        Me.Labels.Add(X, "answer")

        'add answer line
        Dim XL As New XLine
        ' SetLocationLeft and SetLocationTop look up "answerLine" and "answer" by key, so renaming
        ' either breaks the layout.
        Me.Lines.Add(XL, "answerLine")
    End Sub

    ''' <summary>
    ''' Set the font and color of the components of the exercise.
    ''' Sets the text of the elements in the exercise.
    ''' </summary>
    ''' <param name="font"></param>
    ''' <param name="color"></param>
    ''' <param name="keyColor"></param>
    ''' <remarks></remarks>
    Public Overrides Sub RefreshStructureFormat(ByVal font As Font, ByVal color As Color, ByVal keyColor As Color)
        Dim cnt1 As Integer     'for operators and question marks, otherwise not used

        'set values, but do not calculate dimensions or horizontal placements in this phase
        'as this must wait until all other values have been entered
        For Each XL As XLabel In Me.Labels
            ' Labels with other keys are left untouched. Each label calls CalculateDimensions
            ' after its text and font are set, because the later width and height sums read the
            ' resulting sizes.
            Select Case XL.Key
                Case "question"
                    XL.Text = ValueSet.Question
                    cnt1 = cnt1 + 1
                    XL.Font = font
                    XL.CalculateDimensions()
                    XL.Color = color
                Case "equals"
                    XL.Text = My.Resources.SymbolEquivalent
                    XL.Font = font
                    XL.Color = color
                    XL.CalculateDimensions()
                Case "answer"
                    XL.Text = ValueSet.Answer
                    XL.Font = font
                    ' The answer alone uses keyColor, so it can be recoloured separately, as
                    ' ApplyKeyColorChange does.
                    XL.Color = keyColor
                    XL.CalculateDimensions()
            End Select
        Next

        ' The answer line takes the normal color, not keyColor.
        For Each Xl As XLine In Me.Lines
            Xl.Color = color
        Next
    End Sub

    ''' <summary>
    ''' Calculate all dimensions pertaining to this exercise.
    ''' </summary>
    ''' <remarks></remarks>
    Public Overrides Sub CalculateDimensions()
        Me.CalculateInnerWidthHorizontal()
        Me.CalculateInnerHeightHorizontal()
    End Sub

    ''' <summary>
    ''' Each label adds a 2-pixel gap after it, the last one included. For widths 30, 10 and 40,
    ''' InnerWidth = 80 + 3 * 2 = 86. OuterWidth adds the numbering area.
    ''' </summary>
    Private Sub CalculateInnerWidthHorizontal()
        Dim i As Integer = 0
        Dim pixelSum As Integer = 0
        For i = 0 To Me.Labels.Count - 1
            pixelSum = pixelSum + Me.Labels(i).Width
            pixelSum = pixelSum + 2
        Next
        Me.InnerWidth = pixelSum
        Me.OuterWidth = pixelSum + Me.ExerciseNumberingAreaWidth
    End Sub

    ''' <summary>
    ''' Calculates the height of the inner rectangle.
    ''' This includes all elements excluding exercise numbering, which is handled by the base class.
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub CalculateInnerHeightHorizontal()
        ' Height comes only from the answer label; taller question text is not considered. The
        ' "answer" key must exist, so CreateStructure has to run first.
        Dim i As Integer = 0
        i = Me.Labels("answer").Height
        Me.InnerHeight = i
    End Sub

    ''' <summary>
    ''' Set the location of the exercise object starting from the left and moving right.
    ''' </summary>
    ''' <param name="left">the left coordinate of the exercise area</param>
    ''' <param name="columnWidth">The column width of the exercise.  While the exercise is positioned moving left to right, we need to know the entire column
    ''' width to handle the placement of the dividing line as well as begin displaying the next exercise item.
    ''' </param>
    ''' <remarks></remarks>
    Public Overrides Sub SetLocationLeft(ByVal left As Integer, ByVal columnWidth As Integer)
        MyBase.SetLocationLeft(left, columnWidth)
        Dim pixelSum As Integer
        pixelSum = left + Me.ExerciseNumberingAreaWidth

        ' This uses the same 2-pixel gap as CalculateInnerWidthHorizontal. For left 100, numbering
        ' width 20 and widths 30, 10, 40, the lefts are 120, 152 and 164.
        For Each XL As XLabel In Me.Labels
            XL.Left = pixelSum
            pixelSum = pixelSum + XL.Width + 2
        Next

        ' The labels must be placed before this line is set. The line runs from the answer's left
        ' edge to the column's right edge, not to the end of the answer text.
        Me.Lines("answerLine").X1 = Me.Labels("answer").Left
        Me.Lines("answerLine").X2 = left + columnWidth
    End Sub

    ''' <summary>
    ''' Set the location of the exercise object starting from the top and moving down the page.
    ''' </summary>
    ''' <param name="top">the top coordinate of the exercise area</param>
    ''' <remarks></remarks>
    Public Overrides Sub SetLocationTop(ByVal top As Integer)
        MyBase.SetLocationTop(top)
        For Each XL As XLabel In Me.Labels
            ' All labels share the exercise's top edge.
            XL.Top = Me.Top
        Next
        'set the line
        Me.Lines("answerLine").Y1 = Me.Labels("answer").Top + Me.Labels("answer").Height
        Me.Lines("answerLine").Y2 = Me.Labels("answer").Top + Me.Labels("answer").Height
    End Sub

    ''' <summary>
    ''' Only the answer follows the key color; the question and equals sign keep the normal color.
    ''' </summary>
    Public Overrides Sub ApplyKeyColorChange(ByVal keyColor As Color)
        Me.Labels("answer").Color = keyColor
    End Sub

    ''' <summary>
    ''' Presents the user with an easy means of editing the exercise.
    ''' </summary>
    ''' <returns>True if the user made a change to the exercise, False otherwise.</returns>
    ''' <remarks></remarks>
    Public Overrides Function Edit() As Boolean
        Using MyEditor As New BaseTenBlocksEditor
        MyEditor.GroupBox1.Text = Me.ExerciseNumber.Text
        MyEditor.TextBox1.Text = Me.ValueSet.NumericValue

        Dim myDResult As System.Windows.Forms.DialogResult = MyEditor.ShowDialog()
        ' FormClosing already blocks OK with unparsable text. Question then stores the number as
        ' digits and Answer its Roman form. True is returned only on OK.
        If myDResult = Windows.Forms.DialogResult.OK AndAlso MyEditor.TextBox1.Text <> String.Empty Then
            Me.ValueSet.NumericValue = CInt(MyEditor.TextBox1.Text)
            Me.ValueSet.Question = Me.ValueSet.NumericValue
            Me.ValueSet.Answer = MyMath.Utilities.ConvertToRoman(Me.ValueSet.NumericValue)
            Return True
        End If
        End Using
        Return False
    End Function

    Public Overrides Function AcquireFormattedSolution() As String
        Return Me.ValueSet.Answer
    End Function

    ''' <summary>
    ''' Writes the exercise's value set to the xml stream.
    ''' </summary>
    ''' <param name="writer"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Overrides Function WriteXml(ByVal writer As XmlTextWriter) As XmlTextWriter
        ' A Nothing writer writes nothing and returns Nothing.
        If Not writer Is Nothing Then
            'write value set
            writer.WriteStartElement("exercise")
            writer.WriteStartElement("valueSet")
            ' NumericValue is written with the invariant culture. Question and Answer are written
            ' as stored.
            writer.WriteAttributeString("numericValue", Me.ValueSet.NumericValue.ToString(Globalization.CultureInfo.InvariantCulture))
            writer.WriteAttributeString("question", Me.ValueSet.Question)
            writer.WriteAttributeString("answer", Me.ValueSet.Answer)
            writer.WriteEndElement()
            writer.WriteEndElement()
        End If
        Return writer
    End Function

    ''' <summary>
    ''' MemberwiseClone shares the ValueSet reference. Replacing it before the base Clone gives the
    ''' copy its own value set, so editing the copy leaves the original unchanged.
    ''' </summary>
    Public Overrides Function Clone() As Object
        'note: order of statements can be significant as to the final outcome.
        Dim MyClone As BaseTenBlocksExercise = MyBase.MemberwiseClone
        MyClone.ValueSet = Me.ValueSet.Clone 'need to clone nested objects in the order they should be done
        MyClone = DirectCast(MyBase.Clone(MyClone), BaseTenBlocksExercise)
        Return MyClone
    End Function
End Class
