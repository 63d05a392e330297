Imports ZallaLor.MathResourceStudio5.Components

Namespace ConsumerMath

''' <summary>
''' A horizontal row made of the numbering area, then the solution label above the answer line, then
''' a 4-pixel gap, then the problem text. CreateStructure must run before any other member, because
''' they all look labels up by key.
''' </summary>
Public Class SimpleInterestExercise
    Inherits Items.Exercise


    ' member variables
    Private m_labels As XLabelCollection = New XLabelCollection()
    Private m_answerLine As XLine = New XLine()
    Private m_valueSet As SimpleInterestValueSet = New SimpleInterestValueSet()

    ''' <summary>
    ''' assuming value set is completely constructed: solutions must be able to be solved
    ''' </summary>
    ''' <param name="valueSet"></param>
    ''' <remarks></remarks>
    Sub New(ByVal valueSet As SimpleInterestValueSet)
        ' The value set is kept by reference in place of the field's default instance. Null is not
        ' checked here, and it fails later when text is read.
        MyBase.new()
        m_valueSet = valueSet
    End Sub

    Public Overrides Sub CreateStructure()
        Me.m_labels.Clear()
        Dim label As XLabel = New XLabel()
        label.Alignment = StringAlignment.Near
        Me.m_labels.Add(label, "solution")
        label = New XLabel()
        label.Alignment = StringAlignment.Near
        Me.m_labels.Add(label, "problem")
    End Sub

    ''' <summary>
    ''' (re)formats structure given formatting info
    ''' </summary>
    ''' <param name="font"></param>
    ''' <param name="color"></param>
    ''' <param name="keyColor"></param>
    ''' <remarks>assumes that the structure is already created, as it will change the attributes of the existing structure</remarks>
    Public Sub RefreshStructureFormat(ByVal font As Font, ByVal color As Color, ByVal keyColor As Color)
        ' formatting
        If (font Is Nothing) Then
            ' set a default font
            font = FontUtilities.GetFullStyleSansSerifFont(12)
        End If
        ' Each label's font is set before its CalculateDimensions call, because label sizes depend
        ' on the font.
        MyBase.Color = color

        ' text
        Me.m_labels("solution").Text = Me.m_valueSet.Solution
        Me.m_labels("problem").Text = Me.m_valueSet.ProblemText

        For Each itemlabel As XLabel In Me.m_labels
            itemlabel.Font = font
            itemlabel.CalculateDimensions()
            itemlabel.Color = color
        Next

        ' This must follow the loop, which just gave the solution label the normal color.
        Me.m_labels("solution").Color = keyColor ' key color

        ' answer line
        Me.m_answerLine.Color = color
    End Sub

    ''' <summary>
    ''' Calculates width and height of entire exercise ..  OuterWidth, OuterHeight, InnerWidth and InnerHeight
    ''' assume cell width for column = Me.NumberingAreaWidth
    ''' </summary>
    ''' <remarks></remarks>
    Public Overrides Sub CalculateDimensions()
        ' this method implementation *assumes* that the only the cells in the horizontal direction
        ' equals the ExerciseNumberingAreaWidth and that the cell height for the exercise number column is one row-height
        Me.CalculateInnerWidthHorizontal()
        Me.CalculateInnerHeightHorizontal()
    End Sub

    Public Overrides Sub ReCalculateDimensions(ByVal newWidth As Integer)
        ' The problem label's width is fixed first and its height recalculated from it, because
        ' CalculateInnerHeightHorizontal reads that height.
        Me.m_labels("problem").Width = newWidth - Me.ExerciseNumberingAreaWidth
        Me.m_labels("problem").CalculateHeight()

        ' this method implementation *assumes* that the only the cells in the horizontal direction
        ' equals the ExerciseNumberingAreaWidth and that the cell height for the exercise number column is one row-height
        Me.CalculateInnerWidthHorizontal()
        Me.CalculateInnerHeightHorizontal()
    End Sub

    Private Sub CalculateInnerWidthHorizontal()
        ' =================== calculate height and width of entire exercise ================== '
        ' calculate inner width
        Dim dim1 As Integer = 0

        ' For a solution 60 wide and a problem 300 wide, InnerWidth is 364 and OuterWidth is 364
        ' plus the numbering width.
        dim1 += Me.m_labels("solution").Width

        dim1 += 4
        dim1 += Me.m_labels("problem").Width

        ' set the full exercise dimensions
        Me.InnerWidth = dim1
        Me.OuterWidth = dim1 + Me.ExerciseNumberingAreaWidth
    End Sub

    Private Sub CalculateInnerHeightHorizontal()
        ' calculate inner height
        Me.InnerHeight = Me.m_labels("problem").Height
    End Sub

    Public Overrides Function AcquireAnswerLabelWidth() As Integer
        ' this is used only in columns to calculate the max answer label width of all the problems in the column
        Return Me.m_labels("solution").Width
    End Function

    Public Overrides Sub SetLocationLeft(ByVal left As Integer, ByVal columnWidth As Integer)
        ' * set positions of elements of this exercise formatted horizontally
        MyBase.SetLocationLeft(left, columnWidth)

        Dim dim1 As Integer = left
        dim1 += Me.ExerciseNumberingAreaWidth
        Me.m_labels("solution").Left = dim1
        ' The problem's left edge is placed from AnswerLineWidth, not from the solution label's
        ' measured width.
        dim1 += Me.AnswerLineWidth + 4
        Me.m_labels("problem").Left = dim1

        Me.m_answerLine.X1 = Me.m_labels("solution").Left
        Me.m_answerLine.X2 = Me.m_labels("solution").Left + Me.AnswerLineWidth
    End Sub

    Public Overrides Sub SetLocationTop(ByVal top As Integer)
        MyBase.SetLocationTop(top)

        For Each itemLabel As XLabel In Me.m_labels
            itemLabel.Top = Me.Top
        Next

        ' The line sits at the solution label's bottom edge, so label heights must be calculated
        ' before this runs.
        Me.m_answerLine.Y1 = Me.m_labels("solution").Top + Me.m_labels("solution").Height
        Me.m_answerLine.Y2 = Me.m_labels("solution").Top + Me.m_labels("solution").Height
    End Sub

    Public Overrides Sub ApplyKeyColorChange(ByVal keyColor As Color)
        Me.m_labels("solution").Color = keyColor
    End Sub

    ''' <summary>
    ''' This shows a notice and returns False, because no return value is assigned.
    ''' </summary>
    Public Overrides Function Edit() As Boolean
        MessageBox.Show(My.Resources.MessageNoEditor, My.Application.Info.ProductName, MessageBoxButtons.OK, MessageBoxIcon.Information, MessageBoxDefaultButton.Button1, Utilities.GetMessageBoxOptions())
    End Function

    Public Overrides Function AcquireFormattedSolution() As String
        Return Me.m_valueSet.Solution
    End Function

    Public Overrides Sub SetAnswerLineVisibility(ByVal visible As Boolean)
        Me.m_answerLine.Visible = visible
    End Sub

    Public Overrides Sub ApplyFontColorChange(ByVal newColor As System.Drawing.Color)
        For Each label As XLabel In Me.m_labels
            If label.Key <> "solution" Then label.Color = newColor
        Next
        Me.m_answerLine.Color = newColor

    End Sub

    Public Overrides Sub AdjustLocationLeft(ByVal leftAdjustment As Integer)
        MyBase.AdjustLocationLeft(leftAdjustment)
        ' we need to shift everything to the right of the AnswerBlank
        For Each label As XLabel In Me.m_labels
            ' Labels and the line shift by the same amount to keep their spacing.
            label.Left += leftAdjustment
        Next
        Me.m_answerLine.X1 += leftAdjustment
        Me.m_answerLine.X2 += leftAdjustment
    End Sub

    Public Overrides Sub AdjustLocationTop(ByVal topAdjustment As Integer)
        MyBase.AdjustLocationTop(topAdjustment)
        ' we need to shift everything below the AnswerBlank
        For Each label As XLabel In Me.m_labels
            label.Top = label.Top + topAdjustment
        Next
        Me.m_answerLine.Y1 += topAdjustment
        Me.m_answerLine.Y2 += topAdjustment
    End Sub

    Public Overrides Function Clone() As Object
        ' clone
        Dim se As SimpleInterestExercise = CType(Me.MemberwiseClone(), SimpleInterestExercise)

        ' clone elements
        se.m_valueSet = CType(Me.m_valueSet.Clone(), SimpleInterestValueSet)
        ' labels
        se.m_labels = CType(Me.m_labels.Clone(), XLabelCollection)
        ' answer line
        se.m_answerLine = CType(Me.m_answerLine.Clone(), XLine)

        ' exercise number
        se.ExerciseNumber = CType(Me.ExerciseNumber.Clone(), XLabel)

        Return se
    End Function

    Public Overrides Sub Draw(ByVal graphics As System.Drawing.Graphics, _
                              ByVal offsetLeft As Integer, _
                              ByVal offsetTop As Integer, _
                              ByVal zoom As Single, _
                              ByVal myStringFormat As StringFormat, _
                              ByVal drawKey As Boolean)
        ' draw exercise number
        Me.ExerciseNumber.Draw(graphics, offsetLeft, offsetTop, zoom, myStringFormat, drawKey)
        ' draw labels
        For Each labelItem As XLabel In Me.m_labels
            ' draw labels
            ' only draw the answer (if keyCheckbox is checked)
            If labelItem.Key = "solution" Then
                ' The solution text is drawn only on the key, while the answer line is drawn
                ' whenever it is visible.
                If (drawKey) Then
                    labelItem.Draw(graphics, offsetLeft, offsetTop, zoom, myStringFormat, drawKey)
                End If
            Else
                labelItem.Draw(graphics, offsetLeft, offsetTop, zoom, myStringFormat, drawKey)
            End If
        Next
        ' draw the answer lines
        If (Me.m_answerLine.Visible) Then
            Me.m_answerLine.Draw(graphics, offsetLeft, offsetTop, zoom)
        End If
    End Sub

    Public Overrides Function WriteXml(ByVal writer As System.Xml.XmlTextWriter) As System.Xml.XmlTextWriter
        Return Nothing
    End Function

End Class
End Namespace
