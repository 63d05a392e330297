''' <summary>
''' Lays out and draws a counting exercise: a grid of identical pictures, an equals sign, and a box
''' whose answer is the number of pictures. The value set given to the constructor supplies both the
''' picture count used to build the grid and the answer text. Calls must run in this order:
''' CreateStructure, RefreshStructureFormat, CalculateDimensions, then SetLocationLeft and
''' SetLocationTop, because each step reads the labels, sizes or positions that the previous one
''' produced. The Adjust methods later shift every part by the same amount, and Draw shows the
''' answer only when the key is requested.
''' </summary>
Public Class CountHowManyExercise
    Inherits Items.Exercise

    'Private data members
    Private m_Table As New CountHowManyTable
    Private m_ValueSet As New CountHowManyValueSet
    Private m_Labels As New Components.XLabelCollection
    Private m_box As New Components.XRectangle

    'Methods

    Public Sub New(ByVal valueSet As CountHowManyValueSet)
        ' The caller's value set replaces the one made by the field initializer and is shared by
        ' reference, not copied.
        Me.m_ValueSet = valueSet
    End Sub

    Public Overrides Sub CreateStructure()
        m_Table.Build(m_ValueSet.CountHowManyValue, m_ValueSet.MyImage)
        ' Clearing first means repeated calls rebuild exactly the two labels that every later
        ' method looks up by the keys equals and answer.
        m_Labels.Clear()
        Dim tempLabel As Components.XLabel
        tempLabel = New Components.XLabel
        tempLabel.Alignment = StringAlignment.Near
        Me.m_Labels.Add(tempLabel, "equals")
        tempLabel = New Components.XLabel
        tempLabel.Alignment = StringAlignment.Near
        Me.m_Labels.Add(tempLabel, "answer")
    End Sub

    Public Sub RefreshStructureFormat(ByVal font As Font, ByVal color As Color, ByVal keyColor As Color, ByVal imageSize As Integer)
        Const buffer As Integer = 2
        If font Is Nothing Then
            font = FontUtilities.GetFullStyleSansSerifFont(12)
        End If
        Me.m_Table.Refresh(imageSize)
        Me.m_Labels("equals").Text = My.Resources.SymbolEquivalent
        Me.m_Labels("equals").Font = font
        Me.m_Labels("equals").Color = color
        Me.m_Labels("equals").CalculateDimensions()
        Me.m_Labels("answer").Text = CStr(Me.m_ValueSet.CountHowManyValue)
        Me.m_Labels("answer").Font = font
        Me.m_Labels("answer").Color = keyColor
        Me.m_Labels("answer").CalculateDimensions()
        Me.m_box.Color = color
        ' The box leaves a 2-unit margin around the answer, so an answer label 14 high gives a box
        ' 18 high. The box width comes from a fixed three-character string rather than the actual
        ' answer, so the box is the same size whether or not the key is shown.
        Me.m_box.Height = Me.m_Labels("answer").Height + (buffer * 2)
        Me.m_box.Width = StringUtilities.GetBufferedStringWidth("100", font) + (buffer * 2)
    End Sub

    Public Overrides Sub CalculateDimensions()
        ' Only the grid sets the height, because the labels and box sit at the grid's top. The
        ' added 4 covers the two 2-unit gaps that SetLocationLeft places between the grid, the
        ' equals sign and the box.
        Me.InnerHeight = Me.m_Table.Height
        Me.InnerWidth = Me.m_Table.Width + Me.m_Labels("equals").Width + Me.m_box.Width + 4
        Me.OuterWidth = Me.InnerWidth + Me.ExerciseNumberingAreaWidth
    End Sub

    Public Overrides Sub SetLocationLeft(ByVal left As Integer, ByVal columnWidth As Integer)
        MyBase.SetLocationLeft(left, columnWidth)

        ' Parts run left to right after the numbering area: grid, 2-unit gap, equals sign, 2-unit
        ' gap, box, with the answer inset 2 inside the box. The table adds its own 4-unit offset
        ' to the left it receives.
        Me.m_Table.SetLocationLeft(left + Me.ExerciseNumberingAreaWidth)
        Me.m_Labels("equals").Left = Me.m_Table.Left + Me.m_Table.Width + 2
        Me.m_box.Left = Me.m_Labels("equals").Left + Me.m_Labels("equals").Width + 2
        Me.m_Labels("answer").Left = Me.m_box.Left + 2
    End Sub

    Public Overrides Sub SetLocationTop(ByVal top As Integer)
        MyBase.SetLocationTop(top)

        Me.m_Table.SetLocationTop(Me.Top)
        Me.m_box.Top = Me.Top
        Me.m_Labels("equals").Top = Me.Top
        ' The answer moves down 2 so that it sits inside the box's top margin, while the grid, box
        ' and equals sign share the exercise top.
        Me.m_Labels("answer").Top = Me.m_box.Top + 2
    End Sub

    Public Overrides Sub ApplyKeyColorChange(ByVal keyColor As Color)
        Me.m_Labels("answer").Color = keyColor
    End Sub

    Public Overrides Function Edit() As Boolean
        'This exercise does not require user-input editing
        MessageBox.Show(My.Resources.MessageNoEditor, My.Application.Info.ProductName, MessageBoxButtons.OK, MessageBoxIcon.Information, MessageBoxDefaultButton.Button1, Utilities.GetMessageBoxOptions)
        Return False
    End Function

    Public Overrides Sub ApplyFontColorChange(ByVal newColor As System.Drawing.Color)
        Me.m_Labels("equals").Color = newColor
    End Sub

    Public Overrides Sub AdjustLocationLeft(ByVal leftAdjustment As Integer)
        MyBase.AdjustLocationLeft(leftAdjustment)

        ' Shifting every part by the same amount keeps the spacing from SetLocationLeft without
        ' recomputing it.
        Me.m_Table.AdjustLocationLeft(leftAdjustment)
        Me.m_box.Left += leftAdjustment
        For Each label As Components.XLabel In Me.m_Labels
            label.Left += leftAdjustment
        Next
    End Sub

    Public Overrides Sub AdjustLocationTop(ByVal topAdjustment As Integer)
        MyBase.AdjustLocationTop(topAdjustment)

        Me.m_Table.AdjustLocationTop(topAdjustment)
        Me.m_box.Top += topAdjustment
        For Each label As Components.XLabel In Me.m_Labels
            label.Top += topAdjustment
        Next
    End Sub

    Public Overrides Function AcquireFormattedSolution() As String
        Return CStr(Me.m_ValueSet.CountHowManyValue)
    End Function

    Public Overrides Function Clone() As Object
        ' MemberwiseClone copies references, so each part holding layout or color state is
        ' replaced by its own clone. Without this, moving or recoloring the copy would change the
        ' original too. The value set clone is itself memberwise, so the image stays shared.
        Dim clonedExercise As CountHowManyExercise = CType(MemberwiseClone(), CountHowManyExercise)
        clonedExercise.m_ValueSet = CType(Me.m_ValueSet.Clone, CountHowManyValueSet)
        clonedExercise.m_Table = CType(Me.m_Table.Clone, CountHowManyTable)
        clonedExercise.m_Labels = CType(Me.m_Labels.Clone, Components.XLabelCollection)
        clonedExercise.m_box = CType(Me.m_box.Clone, Components.XRectangle)
        clonedExercise.ExerciseNumber = CType(Me.ExerciseNumber.Clone, Components.XLabel)

        Return clonedExercise
    End Function

    Public Overrides Sub Draw(ByVal graphics As System.Drawing.Graphics, ByVal offsetLeft As Integer, ByVal offsetTop As Integer, ByVal zoom As Single, ByVal myStringFormat As System.Drawing.StringFormat, ByVal drawKey As Boolean)
        Me.ExerciseNumber.Draw(graphics, offsetLeft, offsetTop, zoom, myStringFormat, drawKey)
        Me.m_Table.Draw(graphics, offsetLeft, offsetTop, zoom, myStringFormat, drawKey)
        ' The box is drawn even without the key, so a sheet without answers still shows where the
        ' answer goes.
        Me.m_box.Draw(graphics, offsetLeft, offsetTop, zoom)
        For Each label As Components.XLabel In Me.m_Labels
            If label.Key = "answer" Then
                If drawKey Then
                    label.Draw(graphics, offsetLeft, offsetTop, zoom, myStringFormat, drawKey)
                End If
            Else
                label.Draw(graphics, offsetLeft, offsetTop, zoom, myStringFormat, drawKey)
            End If
        Next
    End Sub

    Public Overrides Function WriteXml(ByVal writer As System.Xml.XmlTextWriter) As System.Xml.XmlTextWriter
        'Do Nothing
        Return Nothing
    End Function

End Class
