' Lays out and draws one number-problem exercise: a key label holding the solution and a problem
' label sit side by side, with an answer line under the solution. CreateStructure must run before
' RefreshStructureFormat. RefreshStructureFormat fills both label texts from the value set,
' applies the font and colors, and measures the labels. CalculateDimensions or
' ReCalculateDimensions then derive the exercise's inner and outer sizes, and SetLocationLeft and
' SetLocationTop position every child. The solution label carries the key color and is drawn only
' when the key is requested.
Option Explicit On
Imports ZallaLor.MathResourceStudio5.Items
Imports ZallaLor.MathResourceStudio5.Components


Namespace Algebra
Public Class NumberProblemsExercise
    Inherits Exercise
#Region "Initialization Code"
    Private m_labels As New XLabelCollection
    Private m_answerLine As New XLine
    Private m_valueSet As New NumberProblemsValueSet

    ''' <summary>
    ''' The value set supplies both label texts and the formatted solution, and Clone gives each
    ''' copy its own value set.
    ''' </summary>
    Public Sub New(ByVal valueSet As NumberProblemsValueSet)
        m_valueSet = valueSet
    End Sub
    Public Overrides Sub CreateStructure()
        ' Clearing first means a repeated call starts from an empty collection instead of adding a
        ' second pair under the same keys.
        m_labels.Clear()
        Dim lbl As XLabel
        lbl = New XLabel
        lbl.Alignment = StringAlignment.Near
        ' The keys "solution" and "problem" are looked up by name in every other method, so they
        ' must stay exactly as written here.
        m_labels.Add(lbl, "solution")
        lbl = New XLabel
        lbl.Alignment = StringAlignment.Near
        m_labels.Add(lbl, "problem")
    End Sub
    Public Sub RefreshStructureFormat(ByVal font As Font, ByVal color As Color, ByVal keyColor As Color)
        ' A missing font falls back to a 12-point sans serif font.
        If font Is Nothing Then font = FontUtilities.GetFullStyleSansSerifFont(12)
        Me.Color = color
        m_labels("solution").Text = m_valueSet.ProblemSolution
        m_labels("problem").Text = m_valueSet.ProblemText
        For Each lbl As XLabel In m_labels
            lbl.Font = font
            ' Measuring happens after the text and font are set, because the label size depends on
            ' both.
            lbl.CalculateDimensions()
            lbl.Color = color
        Next
        ' The loop gave every label the font color, so the solution is recolored afterwards to
        ' show the key color.
        m_labels("solution").Color = keyColor
        m_answerLine.Color = color
    End Sub
#End Region
#Region "Measuring and Placement"
    ''' <summary>
    ''' Calculates InnerHeight and InnerWidth. 
    ''' Requires that the constituent components have calculated dimensions.
    ''' </summary>
    ''' <remarks>
    ''' This method is invoked after any change in the relationship of components within the Exercise.
    ''' </remarks>
    Public Overrides Sub CalculateDimensions()
        CalculateInnerWidthHorizontal()
        CalculateInnerHeightHorizontal()
    End Sub
    Public Overrides Sub ReCalculateDimensions(ByVal newWidth As Integer)
        ' The problem label gets whatever width remains after the numbering area, for example 400
        ' minus 30 gives 370.
        m_labels("problem").Width = newWidth - ExerciseNumberingAreaWidth
        '16-Nov-06: Problem labels width set exactly, not to fit, so need to force height recalc
        m_labels("problem").CalculateHeight()
        CalculateInnerWidthHorizontal()
        CalculateInnerHeightHorizontal()
    End Sub
    ''' <summary>
    ''' For example, a solution of 50, a problem of 200 and a numbering area of 30 give an inner
    ''' width of 254 and an outer width of 284. The gap of 4 matches the spacing used in
    ''' SetLocationLeft.
    ''' </summary>
    Private Sub CalculateInnerWidthHorizontal()
        Dim myWidth As Integer
        myWidth += m_labels("solution").Width
        myWidth += 4
        myWidth += m_labels("problem").Width
        InnerWidth = myWidth
        OuterWidth = myWidth + ExerciseNumberingAreaWidth
    End Sub
    Private Sub CalculateInnerHeightHorizontal()
        ' inner height is height of the problem label
        InnerHeight = m_labels("problem").Height
    End Sub
    Public Overrides Function AcquireAnswerLabelWidth() As Integer
        Return m_labels("solution").Width
    End Function

    Public Overrides Sub SetLocationLeft(ByVal left As Integer, ByVal columnWidth As Integer)
        MyBase.SetLocationLeft(left, columnWidth)
        Dim childLeft As Integer

        ' Example: with left 10, a numbering width of 30 and an AnswerLineWidth of 60, the
        ' solution starts at 40 and the problem at 104. The problem's offset comes from the answer
        ' line width, not from the solution label's width.
        childLeft = left + ExerciseNumberingAreaWidth

        m_labels("solution").Left = childLeft
        childLeft += +AnswerLineWidth + 4
        m_labels("problem").Left = childLeft


        m_answerLine.X1 = m_labels("solution").Left
        m_answerLine.X2 = m_labels("solution").Left + AnswerLineWidth
    End Sub
    Public Overrides Sub SetLocationTop(ByVal top As Integer)
        MyBase.SetLocationTop(top)
        Dim lbl As XLabel
        For Each lbl In m_labels
            lbl.Top = Me.Top
        Next
        ' The line sits at the solution label's bottom edge, so label heights must already be
        ' calculated before this runs.
        m_answerLine.Y1 = m_labels("solution").Top + m_labels("solution").Height
        m_answerLine.Y2 = m_labels("solution").Top + m_labels("solution").Height
    End Sub


#End Region
#Region "Attribute/Color Changes"

    Public Overrides Sub ApplyKeyColorChange(ByVal keyColor As System.Drawing.Color)
        ' Only the solution label changes here, and ApplyFontColorChange skips this label so the
        ' two colors stay separate.
        m_labels("solution").Color = keyColor
    End Sub

#End Region
#Region "Editing and Text Code"
    Public Overrides Function Edit() As Boolean
        ' Nothing is edited, and the function returns the default value False.
        MessageBox.Show(My.Resources.MessageNoEditor, My.Application.Info.ProductName, MessageBoxButtons.OK, MessageBoxIcon.Information, MessageBoxDefaultButton.Button1, Utilities.GetMessageBoxOptions)
    End Function

    Public Overrides Function AcquireFormattedSolution() As String
        Return m_valueSet.ProblemSolution
    End Function

#End Region
#Region "Updating"
    Public Overrides Sub SetAnswerLineVisibility(ByVal visible As Boolean)
        m_answerLine.Visible = visible
    End Sub
    Public Overrides Sub ApplyFontColorChange(ByVal newColor As Color)
        Dim lbl As XLabel
        For Each lbl In m_labels
            If lbl.Key <> "solution" Then lbl.Color = newColor
        Next
        m_answerLine.Color = newColor
    End Sub
#End Region
#Region "Moving And Copying"
    ''' <summary>
    ''' Every child moves by the same amount, so the relative layout set by SetLocationLeft is kept
    ''' without recomputing it.
    ''' </summary>
    Public Overrides Sub AdjustLocationLeft(ByVal leftAdjustment As Integer)
        MyBase.AdjustLocationLeft(leftAdjustment)
        Dim lbl As XLabel
        For Each lbl In m_labels
            lbl.Left += leftAdjustment
        Next
        m_answerLine.X1 += leftAdjustment
        m_answerLine.X2 += leftAdjustment
    End Sub
    Public Overrides Sub AdjustLocationTop(ByVal topAdjustment As Integer)
        MyBase.AdjustLocationTop(topAdjustment)
        Dim lbl As XLabel
        For Each lbl In m_labels
            lbl.Top += topAdjustment
        Next
        m_answerLine.Y1 += topAdjustment
        m_answerLine.Y2 += topAdjustment
    End Sub
#End Region
#Region "Miscellaneous Code"
    ''' <summary>
    ''' Aquires deep copy of current object
    ''' </summary>
    ''' <returns>Object</returns>
    Public Overrides Function Clone() As Object
        Dim o As NumberProblemsExercise
        ' MemberwiseClone shares reference fields, so each one is replaced by its own clone below.
        ' Any new reference field added later needs the same treatment here.
        o = CType(Me.MemberwiseClone, NumberProblemsExercise)
        o.m_valueSet = CType(m_valueSet.Clone, NumberProblemsValueSet)
        o.m_labels = CType(m_labels.Clone, XLabelCollection)
        o.m_answerLine = CType(m_answerLine.Clone, XLine)
        o.ExerciseNumber = CType(Me.ExerciseNumber.Clone, XLabel)

        Return o
    End Function
#End Region
#Region "Drawing Code"
    ''' <summary>
    ''' Invokes the child components' Draw() calls
    ''' </summary>
    ''' <param name="graphics">Graphics to which the exercise will be printed</param>
    ''' <param name="offsetLeft">Left coordinate of the page margin</param>
    ''' <param name="offsetTop">Top coordinate of the page margin</param>
    ''' <remarks>
    ''' Called during all printing and screen drawing operations
    ''' </remarks>
    Public Overrides Sub Draw(ByVal graphics As Graphics, ByVal offsetLeft As Integer, ByVal offsetTop As Integer, ByVal zoom As Single, ByVal myStringFormat As StringFormat, ByVal drawKey As Boolean)
        ExerciseNumber.Draw(graphics, offsetLeft, offsetTop, zoom, myStringFormat, drawKey)
        Dim lbl As XLabel
        For Each lbl In m_labels
            ' The solution is printed only for the key, while the answer line depends on its own
            ' visibility and not on drawKey.
            If lbl.Key = "solution" Then
                If drawKey Then
                    lbl.Draw(graphics, offsetLeft, offsetTop, zoom, myStringFormat, drawKey)
                End If
            Else
                lbl.Draw(graphics, offsetLeft, offsetTop, zoom, myStringFormat, drawKey)
            End If
        Next
        '----------- Draw answer line
        If m_answerLine.Visible Then
            m_answerLine.Draw(graphics, offsetLeft, offsetTop, zoom)
        End If
    End Sub

#End Region
#Region "Xml Code"
    Public Overrides Function WriteXml(ByVal writer As System.Xml.XmlTextWriter) As System.Xml.XmlTextWriter
        Return Nothing
    End Function

#End Region
End Class
End Namespace
