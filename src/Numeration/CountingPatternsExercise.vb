' Lays out and draws a counting-pattern exercise as an instruction label above a table, both
' shifted right past the exercise-number area. The value set supplies the counts, values, hints
' and instructions. CreateStructure builds the table, RefreshStructureFormat fills and measures
' the table and label, and CalculateDimensions and the SetLocation methods then rely on those
' measured sizes. Edit round-trips the settings through CountingPatternsEditor and recalculates
' the solution when the user accepts.
#Region " Imports "

Imports ZallaLor.MathResourceStudio5.Components
Imports ZallaLor.MathResourceStudio5.Items
Imports System.Drawing.Drawing2D
Imports System.Xml

#End Region

Namespace Numeration
Public Class CountingPatternsExercise
    Inherits Exercise

#Region " Private Members "

    ''' <summary>
    ''' The table and label are owned by this exercise and are moved, recoloured, drawn and cloned
    ''' with it. The constructor replaces the initial value set with the one passed in.
    ''' </summary>
    Private m_table As New CountingPatternsTable
    Private m_label As New XLabel
    Private m_valueSet As New CountingPatternsValueSet

#End Region

#Region " Constructor "

    Public Sub New(ByVal valueSet As CountingPatternsValueSet)
        m_valueSet = valueSet
    End Sub

#End Region

#Region " Refresh & Recalculate "
    Public Overrides Sub CreateStructure()
        ' The table is sized from the value set's NumberOfCounts, so a changed count needs this
        ' method to run again.
        m_table.Build(m_valueSet.NumberOfCounts, 1)

        m_table.ApplyHints(m_valueSet.Hints)

        m_label.Alignment = StringAlignment.Near
    End Sub

    Public Sub RefreshStructureFormat(ByVal font As System.Drawing.Font, ByVal color As System.Drawing.Color, ByVal keyColor As System.Drawing.Color, ByVal cellSize As Integer)
        ' Values and hints are pushed in again before Refresh, so the table is measured with
        ' current content and formatting.
        m_table.ApplyValues(m_valueSet.Values)
        m_table.ApplyHints(m_valueSet.Hints)
        m_table.Refresh(font, color, keyColor, cellSize)

        m_label.Text = m_valueSet.Instructions
        m_label.Font = font
        m_label.Color = color
        ' The label must be measured here because CalculateDimensions and SetLocationTop read its
        ' Height.
        m_label.CalculateDimensions()
    End Sub

    ''' <summary>
    ''' Height stacks label and table with a 2-pixel gap; for example, a table of 40 and a label of
    ''' 20 give 62. Width comes from the table alone, and the outer width adds the numbering area.
    ''' </summary>
    Public Overrides Sub CalculateDimensions()
        ' Set the height of the item.
        InnerHeight = m_table.Height + m_label.Height + 2

        ' Set the inner width of the item.
        InnerWidth = m_table.Width

        ' Set the outer width of the item.
        OuterWidth = m_table.Width + ExerciseNumberingAreaWidth
    End Sub

#End Region

#Region " SetLocation "

    Public Overrides Sub SetLocationLeft(ByVal left As Integer, ByVal columnWidth As Integer)
        MyBase.SetLocationLeft(left, columnWidth)

        ' Both children start after the numbering area, which leaves room for the exercise number
        ' on the left.
        m_table.SetLocationLeft(left + ExerciseNumberingAreaWidth)

        m_label.Left = left + ExerciseNumberingAreaWidth


    End Sub
    Public Overrides Sub SetLocationTop(ByVal top As Integer)
        MyBase.SetLocationTop(top)

        m_label.Top = top

        ' The table goes below the label plus the same 2-pixel gap counted in CalculateDimensions.
        m_table.SetLocationTop(top + m_label.Height + 2)

    End Sub

#Region " Apply Key Color Change "

    Public Overrides Sub ApplyKeyColorChange(ByVal keyColor As System.Drawing.Color)
        ' Only the table receives the key colour; the label keeps its normal colour.
        m_table.RefreshKeyColor(keyColor)

    End Sub

#End Region
#End Region

#Region " Convert To Editor "

    ''' <summary>
    ''' Returns True only when the user accepts and the first box is non-empty. The editor's closing
    ''' check has already parsed both number boxes as integers before the CInt calls run. Any other
    ''' outcome leaves the value set unchanged.
    ''' </summary>
    Public Overrides Function Edit() As Boolean
        Using editor As New CountingPatternsEditor()
        editor.GroupBox1.Text = Me.ExerciseNumber.Text
        editor.TextBox1.Text = CStr(m_valueSet.CountFrom)
        editor.TextBox2.Text = CStr(m_valueSet.CountBy)
        editor.TextBox3.Text = m_valueSet.Instructions

        Dim result As DialogResult = editor.ShowDialog()

        If result = DialogResult.OK Then

            If editor.TextBox1.Text = String.Empty Then
                Return False
            End If

            m_valueSet.CountFrom = CInt(editor.TextBox1.Text.Trim())
            m_valueSet.CountBy = CInt(editor.TextBox2.Text.Trim())
            m_valueSet.Instructions = editor.TextBox3.Text.Trim()
            ' The solution is recalculated after the start and step change, so the stored solution
            ' matches the new pattern.
            m_valueSet.CalculateSolution()

            Return True
        End If
        End Using

        Return False
    End Function

#End Region

#Region " ApplyFontColorChange "

    Public Overrides Sub ApplyFontColorChange(ByVal newColor As System.Drawing.Color)
        m_table.ApplyFontColorChange(newColor)
        ' Unlike a key colour change, a font colour change reaches both the table and the label.
        m_label.Color = newColor
    End Sub

#End Region

#Region " ApplyLocationAdjustment "

    Public Overrides Sub AdjustLocationLeft(ByVal leftAdjustment As Integer)

        ' The base item and both children move by the same amount, so their layout relative to
        ' each other is kept.
        MyBase.AdjustLocationLeft(leftAdjustment)

        m_table.AdjustLocationLeft(leftAdjustment)

        m_label.Left += leftAdjustment

    End Sub

    Public Overrides Sub AdjustLocationTop(ByVal topAdjustment As Integer)
        MyBase.AdjustLocationTop(topAdjustment)

        m_table.AdjustLocationTop(topAdjustment)

        m_label.Top += topAdjustment

    End Sub

#End Region

#Region " Clone "

    Public Overrides Function Clone() As Object
        ' MemberwiseClone copies only references, so the value set, table, label and exercise
        ' number are each cloned to keep the copy from sharing them with the original.
        Dim newItem As CountingPatternsExercise = CType(MemberwiseClone, CountingPatternsExercise)

        newItem.m_valueSet = CType(m_valueSet.Clone, CountingPatternsValueSet)
        newItem.m_table = CType(m_table.Clone, CountingPatternsTable)
        newItem.m_label = CType(m_label.Clone, XLabel)
        newItem.ExerciseNumber = CType(ExerciseNumber.Clone, XLabel)

        Return newItem
    End Function

#End Region

#Region " Draw "

    Public Overrides Sub Draw(ByVal graphics As System.Drawing.Graphics, ByVal offsetLeft As Integer, ByVal offsetTop As Integer, ByVal zoom As Single, ByVal myStringFormat As StringFormat, ByVal drawKey As Boolean)
        ' Positions are already absolute from the SetLocation and Adjust methods, so all parts
        ' share the same offset and zoom.
        ExerciseNumber.Draw(graphics, offsetLeft, offsetTop, zoom, myStringFormat, drawKey)
        m_table.Draw(graphics, offsetLeft, offsetTop, zoom, myStringFormat, drawKey)
        m_label.Draw(graphics, offsetLeft, offsetTop, zoom, myStringFormat, drawKey)
    End Sub

#End Region

#Region " WriteXml "

    Public Overrides Function WriteXml(ByVal writer As XmlTextWriter) As XmlTextWriter
        Return Nothing
    End Function


#End Region

End Class
End Namespace
