' Shows one InputOutputValueSet as a numbered exercise drawn through an InputOutputTable.
' CreateStructure builds the table and loads the set's values into it. RefreshStructureFormat then
' applies fonts, colors and width, and CalculateDimensions reads the table's resulting size, so
' the dimensions are only meaningful after a refresh. The location setters and adjusters move the
' base exercise and the table together, with the table shifted right past the numbering area.
' Clone copies the value set, the table and the number label.
Imports System.Xml
Imports ZallaLor.MathResourceStudio5.Components
Imports ZallaLor.MathResourceStudio5.Items

Public Class InputOutputExercise : Inherits Exercise

#Region "Private Variables"
    Private m_table As New InputOutputTable
    Private m_ValueSet As New InputOutputValueSet
#End Region

#Region "New"

    ''' <summary>
    ''' The empty set from the field initializer is replaced by the caller's set. Nothing is
    ''' displayed until CreateStructure runs.
    ''' </summary>
    Public Sub New(ByVal valueSet As InputOutputValueSet)
        m_ValueSet = valueSet
    End Sub

#End Region

#Region "Create Structure"

    ''' <summary>
    ''' InputOutput calls this after creating exercises and before RefreshStructure, both when
    ''' generating and after opening a document.
    ''' </summary>
    Public Overrides Sub CreateStructure()
        'must call this one first:
        m_table.Build()
        m_table.ApplyItems(m_ValueSet.InputOutputValues)
    End Sub

    Public Sub RefreshStructureFormat(font As Font, color As Color, keyColor As Color, tableCompletion As Boolean, tableWidth As Integer, headerColor As Color)
        ' If no font is given, a 12-point sans-serif font is used, so the table can still be
        ' formatted.
        If font Is Nothing Then font = FontUtilities.GetFullStyleSansSerifFont(12.0F)
        m_table.Refresh(font, color, keyColor, tableCompletion, tableWidth, headerColor)
    End Sub


    ''' <summary>
    ''' The outer width adds the numbering column: a table 180 wide with a 30-wide numbering area
    ''' gives 210.
    ''' </summary>
    Public Overrides Sub CalculateDimensions()
        InnerHeight = m_table.Height
        InnerWidth = m_table.Width
        OuterWidth = m_table.Width + ExerciseNumberingAreaWidth
    End Sub

#End Region

#Region "Set Location"

    Public Overrides Sub SetLocationLeft(left As Integer, columnWidth As Integer)
        MyBase.SetLocationLeft(left, columnWidth)
        ' The table starts right of the number: with left 100 and a numbering width of 30, it
        ' starts at 130.
        m_table.SetLocationLeft(left + ExerciseNumberingAreaWidth)
    End Sub

    Public Overrides Sub SetLocationTop(top As Integer)
        MyBase.SetLocationTop(top)
        ' Me.Top is read after the base call, so the table follows whatever top the base actually
        ' set.
        m_table.SetLocationTop(Me.Top)
    End Sub

#End Region

#Region "Refresh"

    Public Overrides Sub ApplyKeyColorChange(keyColor As Color)
        m_table.RefreshKeyColor(keyColor)
    End Sub

#End Region

#Region "Edit"
    ''' <summary>
    ''' Only shows a message and returns the default False, so InputOutput.EditItem reports that
    ''' nothing was edited.
    ''' </summary>
    Public Overrides Function Edit() As Boolean
        Utilities.ShowInfoMessage(My.Resources.MessageNoEditor)
    End Function
#End Region

#Region "Apply Font Color Change"

    Public Overrides Sub ApplyFontColorChange(newColor As Color)
        m_table.ApplyTextColorChange(newColor)
    End Sub

#End Region

#Region "Adjust Location"

    Public Overrides Sub AdjustLocationLeft(leftAdjustment As Integer)
        MyBase.AdjustLocationLeft(leftAdjustment)
        m_table.AdjustLocationLeft(leftAdjustment)
    End Sub

    Public Overrides Sub AdjustLocationTop(topAdjustment As Integer)
        MyBase.AdjustLocationTop(topAdjustment)
        m_table.AdjustLocationTop(topAdjustment)
    End Sub

#End Region

#Region "Clone"

    Public Overrides Function Clone() As Object
        Dim exercise As InputOutputExercise = CType(MyBase.MemberwiseClone, InputOutputExercise)
        ' Separate copies keep the clones made by Shuffle from sharing the value set, table or
        ' label with the originals.
        exercise.m_ValueSet = CType(m_ValueSet.Clone, InputOutputValueSet)
        exercise.m_table = CType(m_table.Clone, InputOutputTable)

        exercise.ExerciseNumber = CType(ExerciseNumber.Clone, XLabel)

        Return exercise
    End Function

#End Region

#Region "Draw"

    Public Overrides Sub Draw(ByVal graphics As Graphics, ByVal offsetLeft As Integer, ByVal offsetTop As Integer, ByVal zoom As Single, ByVal myStringFormat As StringFormat, ByVal drawKey As Boolean)
        ' Print Exercise Number
        ExerciseNumber.Draw(graphics, offsetLeft, offsetTop, zoom, myStringFormat, drawKey)

        ' The table is drawn after the number, using the same offsets, zoom and key flag.
        m_table.Draw(graphics, offsetLeft, offsetTop, zoom, myStringFormat, drawKey)
    End Sub

#End Region

#Region "Write Xml"
    Public Overrides Function WriteXml(writer As XmlTextWriter) As XmlTextWriter
        ' Nothing is written here; InputOutput saves this exercise's data through its value sets
        ' in WriteElement.
        Return Nothing
    End Function
#End Region

End Class
