Option Explicit On
Option Strict On
Imports System.Xml
Imports ZallaLor.MathResourceStudio5.Components
Imports ZallaLor.MathResourceStudio5.Utilities

Namespace WordProblems
   ''' <summary>
   ''' A word problem exercise.
   ''' </summary>
   ''' <remarks>
   ''' Because the layout of this ExerciseType is as
   ''' flexible as the labels go, it's pretty difficult
   ''' to layout in either horizontal or vertical layouts
   ''' in a general sense.  As such, strategy to strategy,
   ''' I will need to decide on which label arrangement to put
   ''' the answer line (the last?  the first?), and HOW to
   ''' draw the answer line, given the labels in the layout.
   '''
   ''' If this proves to be more difficult down the way,
   ''' I can add a variable to this class to track whether
   ''' the strategy that created it was using a horizontal or
   ''' vertical layout and doing the decision at a higher level.
   ''' </remarks>
   Public Class ProblemsAdditionExercise
      Inherits ZallaLor.MathResourceStudio5.Items.Exercise

      ' Styling.
      Private m_labels As New XLabelCollection
      Private m_answerLine As New XLine

      ' Values.
      Private m_valueSet As New ProblemsAdditionValueSet

      Public Sub New(ByVal valueSet As ProblemsAdditionValueSet)
         m_valueSet = valueSet
      End Sub

      Public Overrides Sub CreateStructure()
         ' Clearing first stops repeated calls from adding the keys twice. RefreshStructureFormat
         ' and Draw look the labels up by these keys.
         m_labels.Clear()
         Dim myLabel As New XLabel
         myLabel.Alignment = StringAlignment.Near
         ' The keyName is solution
         m_labels.Add(myLabel, "solution")
         myLabel = New XLabel
         myLabel.Alignment = StringAlignment.Near
         ' The keyName is problem
         m_labels.Add(myLabel, "problem")
      End Sub

      Public Sub RefreshStructureFormat(ByVal font As System.Drawing.Font, ByVal color As System.Drawing.Color, ByVal keyColor As System.Drawing.Color)
         If font Is Nothing Then
            ' A missing font falls back to a size 12 sans serif.
            font = FontUtilities.GetFullStyleSansSerifFont(12)
         End If
         Me.Color = color
         ' Texts are assigned before the loop below, because CalculateDimensions sizes each label
         ' from its current text.
         m_labels("solution").Text = m_valueSet.Solution
         m_labels("problem").Text = m_valueSet.ProblemText
         For Each myLabel As XLabel In m_labels
            myLabel.Font = font
            myLabel.CalculateDimensions()
            myLabel.Color = color
         Next
         ' This must follow the loop, which gives every label the font color first.
         m_labels("solution").Color = keyColor
         m_answerLine.Color = color
      End Sub

      Public Overrides Sub CalculateDimensions()
         CalculateInnerWidthHorizontal()
         CalculateInnerHeightHorizontal()
      End Sub

      Public Overrides Sub ReCalculateDimensions(ByVal newWidth As Integer)
         ' The problem label fills the width left after the numbering area. Its height is then
         ' recalculated for the new wrapping, and the inner sizes are taken from the result.
         m_labels("problem").Width = newWidth - ExerciseNumberingAreaWidth
         m_labels("problem").CalculateHeight()
         CalculateInnerWidthHorizontal()
         CalculateInnerHeightHorizontal()
      End Sub

      Private Sub CalculateInnerWidthHorizontal()
         Dim width As Integer
         width += m_labels("solution").Width
         width += 4 ' Whatever the gap is between the solution and the word problem.
         width += m_labels("problem").Width
         InnerWidth = width
         OuterWidth = width + ExerciseNumberingAreaWidth
      End Sub

      Private Sub CalculateInnerHeightHorizontal()
         ' Only the problem label sets the height.
         InnerHeight = m_labels("problem").Height
      End Sub

      Public Overrides Function AcquireAnswerLabelWidth() As Integer
         Return m_labels("solution").Width
      End Function

      Public Overrides Sub SetLocationLeft(ByVal left As Integer, ByVal columnWidth As Integer)
         MyBase.SetLocationLeft(left, columnWidth)
         Dim currentLeft As Integer = left + ExerciseNumberingAreaWidth
         m_labels("solution").Left = currentLeft
         ' For example, left 100, numbering area 30 and AnswerLineWidth 60 put the solution at 130
         ' and the problem at 194. The 4 matches the gap used in CalculateInnerWidthHorizontal.
         currentLeft += AnswerLineWidth + 4 ' Whatever the spacing.
         m_labels("problem").Left = currentLeft
         'NOTE: the problem above is that the answer line width
         ' relates to the first label, which is automatically drawn
         ' on the answer line.  As such, "except" for the version that's
         ' being prepared for export, the answer and problem labels
         ' are laid out with respect to show, respectively the answer
         ' and the original problem.
         m_answerLine.X1 = m_labels("solution").Left
         ' The line starts at the solution and runs AnswerLineWidth to the right.
         m_answerLine.X2 = m_labels("solution").Left + AnswerLineWidth
      End Sub

      Public Overrides Sub SetLocationTop(ByVal top As Integer)
         MyBase.SetLocationTop(top)
         For Each myLabel As XLabel In m_labels
            ' Every label shares the exercise's top edge.
            myLabel.Top = Me.Top
         Next
         ' Answer line gets ajusted so it falls directly beneath
         ' the solution.
         m_answerLine.Y1 = m_labels("solution").Top + m_labels("solution").Height
         ' Y1 equals Y2, so the line is horizontal along the solution's bottom edge. It must be
         ' set after the label tops above.
         m_answerLine.Y2 = m_labels("solution").Top + m_labels("solution").Height
      End Sub

      Public Overrides Sub ApplyKeyColorChange(ByVal keyColor As System.Drawing.Color)
         ' Only the answer uses the key color.
         m_labels("solution").Color = keyColor
      End Sub

      Public Overrides Function Edit() As Boolean
         MessageBox.Show(My.Resources.MessageNoEditor, My.Application.Info.ProductName, MessageBoxButtons.OK, MessageBoxIcon.Information, MessageBoxDefaultButton.Button1, Utilities.GetMessageBoxOptions())
      End Function

      Public Overrides Function AcquireFormattedSolution() As String
         Return m_valueSet.Solution
      End Function

      Public Overrides Sub SetAnswerLineVisibility(ByVal visible As Boolean)
         m_answerLine.Visible = visible
      End Sub

      Public Overrides Sub ApplyFontColorChange(ByVal newColor As System.Drawing.Color)
         For Each myLabel As XLabel In m_labels
            If myLabel.Key <> "solution" Then myLabel.Color = newColor
         Next
         m_answerLine.Color = newColor
      End Sub

      Public Overrides Sub AdjustLocationLeft(ByVal leftAdjustment As Integer)
         MyBase.AdjustLocationLeft(leftAdjustment)
         For Each myLabel As XLabel In m_labels
            myLabel.Left += leftAdjustment
         Next
         ' Both ends move with the labels so the line stays under the solution.
         m_answerLine.X1 += leftAdjustment
         m_answerLine.X2 += leftAdjustment
      End Sub

      Public Overrides Sub AdjustLocationTop(ByVal topAdjustment As Integer)
         MyBase.AdjustLocationTop(topAdjustment)
         For Each myLabel As XLabel In m_labels
            myLabel.Top += topAdjustment
         Next
         m_answerLine.Y1 += topAdjustment
         m_answerLine.Y2 += topAdjustment
      End Sub

      Public Overrides Function Clone() As Object
         Dim myClone As ProblemsAdditionExercise = CType(MyBase.MemberwiseClone(), ProblemsAdditionExercise)
         myClone.m_valueSet = CType(m_valueSet.Clone(), ProblemsAdditionValueSet)
         myClone.m_labels = CType(m_labels.Clone(), XLabelCollection)
         myClone.m_answerLine = CType(m_answerLine.Clone(), XLine)
         ' MemberwiseClone shares every reference field with the original. Each one is replaced
         ' with its own clone so that moving or recolouring the copy leaves the original
         ' untouched.
         myClone.ExerciseNumber = CType(Me.ExerciseNumber.Clone(), XLabel)
         Return myClone
      End Function

      Public Overrides Sub Draw(ByVal graphics As System.Drawing.Graphics, ByVal offsetLeft As Integer, ByVal offsetTop As Integer, ByVal zoom As Single, ByVal myStringFormat As System.Drawing.StringFormat, ByVal drawKey As Boolean)
         ' The number.
         ExerciseNumber.Draw(graphics, offsetLeft, offsetTop, zoom, myStringFormat, drawKey)
         For Each myLabel As XLabel In m_labels
            ' The solution label holds the answer, so it is drawn only when drawKey is set. The
            ' problem text and the number are drawn on every copy.
            If myLabel.Key = "solution" Then
               If drawKey = True Then
                  myLabel.Draw(graphics, offsetLeft, offsetTop, zoom, myStringFormat, drawKey)
               End If
            Else
               myLabel.Draw(graphics, offsetLeft, offsetTop, zoom, myStringFormat, drawKey)
            End If
         Next
         ' The answer line ignores drawKey, so students see a blank line where the key shows the
         ' answer.
         If m_answerLine.Visible = True Then
            m_answerLine.Draw(graphics, offsetLeft, offsetTop, zoom)
         End If
      End Sub

      Public Overrides Function WriteXml(ByVal writer As System.Xml.XmlTextWriter) As System.Xml.XmlTextWriter
         'NOTE: very temporary representation of the BC item.
         Return Nothing
      End Function

   End Class
End Namespace
