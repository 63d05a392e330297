' Turns a fact-family value set into a worksheet exercise by wrapping one FactFamiliesTable and
' passing layout, colour and drawing calls down to it. CreateStructure builds the table's five
' rows and fills them from the value set. RefreshStructureFormat then sizes every row and cell
' from a font. The calls have to run in this order: CreateStructure, RefreshStructureFormat,
' CalculateDimensions, the SetLocation calls, then Draw, because each step reads sizes, positions
' or fonts that only the earlier steps store. Edit changes the value set through a dialog and
' rebuilds the table, and Clone copies both owned objects so copies can be edited independently.
Namespace BasicNumberOperations
Public Class FactFamiliesExercise
    Inherits ZallaLor.MathResourceStudio5.Items.Exercise

    Private m_table As FactFamiliesTable
    Private m_ValueSet As FactFamiliesValueSet

    Public Sub New(ByVal valueSet As FactFamiliesValueSet)
        MyBase.New()
        Me.m_table = New FactFamiliesTable()
        Me.m_ValueSet = New FactFamiliesValueSet()
        Me.m_ValueSet = valueSet
    End Sub

    Public Overrides Sub CreateStructure()
        Me.m_table.Build()
        Me.m_table.ApplyItems(Me.m_ValueSet)
    End Sub

    ''' <summary>
    ''' A missing font is replaced by a 12-point sans-serif font because the table's Refresh reads
    ''' the font's size and would fail on Nothing.
    ''' </summary>
    Public Sub RefreshStructureFormat(ByVal font As Font, ByVal color As Color, ByVal keyColor As Color)
        If font Is Nothing Then font = FontUtilities.GetFullStyleSansSerifFont(12)
        Me.m_table.Refresh(font, color, keyColor)
    End Sub

    Public Overrides Sub CalculateDimensions()
        ' The table's Width and Height are set only by its Refresh, so these read zero unless
        ' RefreshStructureFormat has run since the last CreateStructure.
        Me.InnerHeight = Me.m_table.Height
        Me.InnerWidth = Me.m_table.Width
        ' Outer width
        Me.OuterWidth = Me.m_table.Width + ExerciseNumberingAreaWidth
    End Sub

    Public Overrides Sub SetLocationLeft(ByVal left As Integer, ByVal columnWidth As Integer)
        MyBase.SetLocationLeft(left, columnWidth)
        ' The table starts to the right of the numbering area, and the table adds its own 4-unit
        ' margin on top of this offset.
        m_table.SetLocationLeft(left + Me.ExerciseNumberingAreaWidth)
    End Sub

    Public Overrides Sub SetLocationTop(ByVal top As Integer)
        MyBase.SetLocationTop(top)
        ' Passes the exercise's Top as it stands after the base call, so the table's first row
        ' lines up with the exercise.
        Me.m_table.SetLocationTop(Me.Top)
    End Sub

    Public Overrides Sub ApplyKeyColorChange(ByVal keyColor As System.Drawing.Color)
        Me.m_table.RefreshKeyColor(keyColor)
    End Sub
    ''' <summary>
    ''' If the dialog is not confirmed, control reaches End Function without a Return and the result
    ''' is False, Boolean's default; the Using block disposes the editor on both paths.
    ''' </summary>
    Public Overrides Function Edit() As Boolean
        Using editor As New ZallaLor.MathResourceStudio5.BasicNumberOperations.FactFamiliesEditor()
        editor.GroupBox1.Text = Me.ExerciseNumber.Text
        editor.TextBox1.Text = Me.m_ValueSet.Value1
        editor.TextBox2.Text = Me.m_ValueSet.Value2

        Dim dlgResult As System.Windows.Forms.DialogResult = editor.ShowDialog()
        If dlgResult = DialogResult.OK Then
            m_ValueSet.Value1 = editor.TextBox1.Text
            m_ValueSet.Value2 = editor.TextBox2.Text
            ' CreateStructure rebuilds the rows, which drops their sizes and positions, so the
            ' caller has to refresh format and layout again before drawing.
            m_ValueSet.CalculateSolution()
            Me.CreateStructure()
            Return True
        End If
        End Using
    End Function

    Public Overloads Overrides Sub ApplyFontColorChange(ByVal newColor As System.Drawing.Color)
        Me.m_table.ApplyTextColorChange(newColor)
    End Sub

    Public Overrides Sub AdjustLocationLeft(ByVal leftAdjustment As Integer)
        MyBase.AdjustLocationLeft(leftAdjustment)
        Me.m_table.AdjustLocationLeft(leftAdjustment)
    End Sub

    Public Overrides Sub AdjustLocationTop(ByVal topAdjustment As Integer)
        MyBase.AdjustLocationTop(topAdjustment)
        Me.m_table.AdjustLocationTop(topAdjustment)
    End Sub

    Public Overrides Function Clone() As Object
        ' MemberwiseClone alone would share the value set, table and number with the original, so
        ' each is replaced with its own clone.
        Dim sis As FactFamiliesExercise = MemberwiseClone()
        sis.m_ValueSet = Me.m_ValueSet.Clone()
        sis.m_table = Me.m_table.Clone()
        sis.ExerciseNumber = Me.ExerciseNumber.Clone
        Return sis
    End Function

    Public Overrides Sub Draw(ByVal graphics As System.Drawing.Graphics, ByVal offsetLeft As Integer, ByVal offsetTop As Integer, ByVal zoom As Single, ByVal myStringFormat As System.Drawing.StringFormat, ByVal drawKey As Boolean)
        Me.ExerciseNumber.Draw(graphics, offsetLeft, offsetTop, zoom, myStringFormat, drawKey)
        ' The number is drawn first and the table after it, both with the same zoom and offsets.
        Me.m_table.Draw(graphics, offsetLeft, offsetTop, zoom, myStringFormat, drawKey)
    End Sub

    Public Overrides Function WriteXml(ByVal writer As System.Xml.XmlTextWriter) As System.Xml.XmlTextWriter
        Return Nothing
    End Function

End Class
End Namespace
