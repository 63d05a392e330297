' Lays out and draws one shopping word problem as a solution label, an answer line beneath it, and
' a problem label beside them, with text taken from a ShoppingProblemsValueSet. CreateStructure
' must run first, because it registers the "solution" and "problem" labels by key and every other
' method looks them up by those keys. RefreshStructureFormat then fills in text, fonts and colors.
' CalculateDimensions or ReCalculateDimensions sizes the exercise, SetLocationLeft and
' SetLocationTop place the labels and line, and the Adjust methods shift them. Draw renders the
' solution label only when drawKey is set.
Imports ZallaLor.MathResourceStudio5.Components
Imports System.Xml

Namespace Money


    Public Class ShoppingProblemsExercise
        Inherits Items.Exercise

#Region "Fields"

        Private m_labels As New XLabelCollection
        Private m_answerLine As New XLine
        ''' <summary>
        ''' The constructor replaces this default instance, so the label text and Clone work from
        ''' the value set passed in.
        ''' </summary>
        Private m_valueSet As New ShoppingProblemsValueSet

#End Region

#Region "Constructors"

        Public Sub New(ByVal valueSet As ShoppingProblemsValueSet)

            Me.m_valueSet = valueSet

        End Sub

#End Region

#Region "Methods"

        Public Overrides Sub CreateStructure()

            '
            ' SetUp XLabels
            '
            m_labels.Clear()

            ' Near alignment is set on both labels, so each text starts at its label's near edge.
            Dim solution As New XLabel
            solution.Alignment = StringAlignment.Near
            m_labels.Add(solution, "solution")

            Dim problem As New XLabel
            problem.Alignment = StringAlignment.Near
            m_labels.Add(problem, "problem")

        End Sub

        Public Sub RefreshStructureFormat(ByVal font As System.Drawing.Font, ByVal color As System.Drawing.Color, ByVal keyColor As System.Drawing.Color)

            ' A null font falls back to a 12-point sans serif font, so every label can still be
            ' measured.
            If font Is Nothing Then font = FontUtilities.GetFullStyleSansSerifFont(12)
            Me.Color = color

            'set strings...
            Me.m_labels.Item("solution").Text = m_valueSet.ProblemSolution
            Me.m_labels.Item("problem").Text = m_valueSet.ProblemText

            'set fonts...
            For Each label As XLabel In m_labels
                label.Font = font
                ' Dimensions are recalculated after the font is assigned because label width and
                ' height depend on it, and CalculateInnerWidthHorizontal later reads these widths.
                label.CalculateDimensions()
                ' Every label first gets the font color, and the solution label is then recolored
                ' with keyColor after the loop, so that order must stay.
                label.Color = color
            Next

            'set color of key label
            Me.m_labels.Item("solution").Color = keyColor

            'set color of lines
            m_answerLine.Color = color

        End Sub

        Public Overrides Sub CalculateDimensions()

            Me.CalculateInnerWidthHorizontal()
            Me.CalculateInnerHeightHorizontal()

        End Sub

        Public Overrides Sub ReCalculateDimensions(ByVal newWidth As Integer)

            ' The problem label gets the width left after the numbering area and then recomputes
            ' its height. For example, newWidth 400 and a numbering width of 30 give a 370-wide
            ' problem label. The inner width computed next still adds the solution width and a
            ' 4-unit gap on top of that.
            Me.m_labels.Item("problem").Width = newWidth - ExerciseNumberingAreaWidth
            Me.m_labels.Item("problem").CalculateHeight()
            Me.CalculateInnerWidthHorizontal()
            Me.CalculateInnerHeightHorizontal()

        End Sub

        Private Sub CalculateInnerWidthHorizontal()

            Dim width As Integer
            ' Inner width is the solution width, a 4-unit gap, and the problem width, so 50 + 4 +
            ' 300 = 354. Outer width then adds the numbering area.
            width = width + Me.m_labels.Item("solution").Width
            width = width + 4
            width = width + Me.m_labels.Item("problem").Width
            Me.InnerWidth = width
            Me.OuterWidth = width + Me.ExerciseNumberingAreaWidth

        End Sub

        Private Sub CalculateInnerHeightHorizontal()

            ' Only the problem label's height counts, since both labels share one top and the
            ' problem label's height is recomputed from its width.
            Me.InnerHeight = Me.m_labels.Item("problem").Height

        End Sub

        Public Overrides Function AcquireAnswerLabelWidth() As Integer
            ' This is the solution label width measured from its text and font, so
            ' RefreshStructureFormat must have run first.
            Return Me.m_labels.Item("solution").Width
        End Function

        Public Overrides Sub SetLocationLeft(ByVal left As Integer, ByVal columnWidth As Integer)

            MyBase.SetLocationLeft(left, columnWidth)

            Dim runningLeft As Integer

            'increment running left...
            runningLeft = runningLeft + left
            runningLeft = runningLeft + Me.ExerciseNumberingAreaWidth

            'now, set left for the answer field label 
            'and also set the left for the answer field
            Me.m_labels.Item("solution").Left = runningLeft
            ' The problem label starts after AnswerLineWidth plus 4, not after the solution
            ' label's measured width. For example, left 10, a numbering width of 30 and an answer
            ' line width of 60 put the solution at 40 and the problem at 104.
            runningLeft = runningLeft + Me.AnswerLineWidth + 4

            Me.m_labels.Item("problem").Left = runningLeft

            'answer line
            m_answerLine.X1 = m_labels("solution").Left
            m_answerLine.X2 = m_labels("solution").Left + Me.AnswerLineWidth


        End Sub

        Public Overrides Sub SetLocationTop(ByVal top As Integer)

            MyBase.SetLocationTop(top)

            For Each label As XLabel In Me.m_labels
                ' All labels take the exercise top that the base call has just set.
                label.Top = Me.Top
            Next

            ' The line sits on the solution label's bottom edge, so label heights must be
            ' calculated before this runs.
            m_answerLine.Y1 = Me.m_labels("solution").Top + Me.m_labels("solution").Height
            m_answerLine.Y2 = Me.m_labels("solution").Top + Me.m_labels("solution").Height

        End Sub

        Public Overrides Sub ApplyKeyColorChange(ByVal keyColor As Drawing.Color)

            Me.m_labels.Item("solution").Color = keyColor

        End Sub

        Public Overrides Function Edit() As Boolean

            ' Only an information message is shown here. No return value is assigned, so the
            ' function returns False.
            MessageBox.Show(My.Resources.MessageNoEditor, My.Application.Info.ProductName, MessageBoxButtons.OK, MessageBoxIcon.Information, MessageBoxDefaultButton.Button1, Utilities.GetMessageBoxOptions())

        End Function

        Public Overrides Function AcquireFormattedSolution() As String

            Return m_valueSet.ProblemSolution

        End Function

        Public Overrides Sub SetAnswerLineVisibility(ByVal visible As Boolean)

            m_answerLine.Visible = visible

        End Sub

        Public Overrides Sub ApplyFontColorChange(ByVal newColor As Drawing.Color)

            For Each label As XLabel In Me.m_labels

                ' The solution label is recolored too, which replaces any key color set earlier.
                label.Color = newColor

            Next

            'set color of lines
            Me.m_answerLine.Color = newColor

        End Sub

        Public Overrides Sub AdjustLocationLeft(ByVal leftAdjustment As Integer)

            MyBase.AdjustLocationLeft(leftAdjustment)

            For Each label As XLabel In Me.m_labels

                'adjust left for each label

                label.Left += leftAdjustment

            Next

            'adjust each sole line...
            m_answerLine.X1 += leftAdjustment
            ' Both ends move by the same amount, so the line keeps its length.
            m_answerLine.X2 += leftAdjustment

        End Sub

        Public Overrides Sub AdjustLocationTop(ByVal topAdjustment As Integer)

            MyBase.AdjustLocationTop(topAdjustment)

            For Each label As XLabel In Me.m_labels

                'adjust top for each label

                label.Top += topAdjustment

            Next

            'adjust each sole line...
            m_answerLine.Y1 += topAdjustment
            m_answerLine.Y2 += topAdjustment

        End Sub

        Public Overrides Function Clone() As Object

            Dim newShoppingProbExerc As ShoppingProblemsExercise

            'clone all shallow members...
            newShoppingProbExerc = MyBase.MemberwiseClone

            'clone all deep members...
            newShoppingProbExerc.m_valueSet = Me.m_valueSet.Clone
            ' MemberwiseClone shares references, so the value set, labels, answer line and
            ' numbering label are replaced with their own clones. This lets the copy be laid out
            ' without moving the original.
            newShoppingProbExerc.m_labels = Me.m_labels.Clone
            newShoppingProbExerc.m_answerLine = Me.m_answerLine.Clone
            newShoppingProbExerc.ExerciseNumber = DirectCast(Me.ExerciseNumber.Clone, XLabel)

            Return newShoppingProbExerc

        End Function

        Public Overloads Overrides Sub Draw(ByVal graphics As System.Drawing.Graphics, ByVal offsetLeft As Integer, ByVal offsetTop As Integer, ByVal zoom As Single, ByVal myStringFormat As System.Drawing.StringFormat, ByVal drawKey As Boolean)

            Me.ExerciseNumber.Draw(graphics, offsetLeft, offsetTop, zoom, myStringFormat, drawKey)

            For Each label As XLabel In Me.m_labels

                ' The solution label is drawn only when drawKey is true, so without the key the
                ' answer line stays empty.
                If label.Key = "solution" Then

                    If drawKey Then

                        label.Draw(graphics, offsetLeft, offsetTop, zoom, myStringFormat, drawKey)

                    End If

                Else

                    label.Draw(graphics, offsetLeft, offsetTop, zoom, myStringFormat, drawKey)

                End If

            Next

            ' The line's visibility comes from SetAnswerLineVisibility.
            If m_answerLine.Visible Then

                m_answerLine.Draw(graphics, offsetLeft, offsetTop, zoom)

            End If

        End Sub

        Public Overrides Function WriteXml(ByVal writer As System.Xml.XmlTextWriter) As System.Xml.XmlTextWriter

            ' Nothing is written to the writer, and Nothing is returned.
            Return Nothing

        End Function

#End Region

    End Class

End Namespace
