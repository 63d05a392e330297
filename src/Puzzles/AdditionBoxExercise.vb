Imports System.Xml
Imports Resources = ZallaLor.MathResourceStudio5.My.Resources.Resources
Imports ZallaLor.MathResourceStudio5.Items
Imports ZallaLor.MathResourceStudio5.Components

Namespace Puzzles

''' <summary>
''' One addition box puzzle. Its data comes from a value set, and all drawing and sizing goes
''' through _table.
''' </summary>
Public Class AdditionBoxExercise

    Inherits Exercise

#Region " Constructors "

    ''' <summary>
    ''' Creates a new instance of AdditionBoxExercise with initial ValueSet.
    ''' </summary>
    ''' <param name="valueSet">Single exercise's worth of data set.</param>
    Public Sub New(ByVal valueSet As AdditionBoxValueSet)
        ' The given value set is stored as passed, not copied. CreateStructure builds the table
        ' from its ValuesTable.
        _valueSet = valueSet
    End Sub

#End Region

#Region " Properties "

    Private _table As New AdditionBoxTable

    Private _valueSet As New AdditionBoxValueSet

#End Region

#Region " Methods "

#Region " Create Structure "

    ''' <summary>Creates puzzle object from value set.</summary>
    Public Overrides Sub CreateStructure()
        ' Must run before RefreshStructureFormat and CalculateDimensions, which work on the table
        ' built here.
        _table.Build(_valueSet.ValuesTable)
    End Sub
    Public Sub RefreshStructureFormat(ByVal font As Font, ByVal color As Color, ByVal keyColor As Color)
        _table.Refresh(font, color, keyColor)
    End Sub

#End Region

#Region " Calculate Dimensions "

    ''' <summary>Calculates the dimensions of the exercise.</summary>
    Public Overrides Sub CalculateDimensions()
        Me.InnerHeight = _table.Height
        Me.InnerWidth = _table.Width
        'The Exercise Numbering Area width.
        Me.OuterWidth = _table.Width + Me.ExerciseNumberingAreaWidth
    End Sub

#End Region

#Region " Set Location "

    ''' <summary>Sets the inner objects' locations for an exercise.</summary>
    Public Overrides Sub SetLocationLeft(ByVal left As Integer, ByVal columnWidth As Integer)
        MyBase.SetLocationLeft(left, columnWidth)
        ' Shifted right by the numbering area width so the table starts after the exercise number.
        _table.SetLocationLeft(left + Me.ExerciseNumberingAreaWidth)
    End Sub

    ''' <summary>Sets the inner objects' locations for an exercise.</summary>
    Public Overrides Sub SetLocationTop(ByVal top As Integer)
        MyBase.SetLocationTop(top)
        _table.SetLocationTop(Me.Top)
    End Sub

    ''' <summary>Sets the inner objects for an exercise. (Used by controlling ExerciseSet for setting all exercises to same KeyColor.)</summary>
    Public Overrides Sub ApplyKeyColorChange(ByVal keyColor As Color)
        'Set the key color for the table.
        _table.RefreshKeyColor(keyColor)
    End Sub 'ApplyKeyColorChange

#End Region

#Region " Edit "

    ''' <summary>For showing dialog.</summary>
    ''' <returns>True for refresh needed.</returns>
    Public Overrides Function Edit() As Boolean
        ' No value is returned, so the function returns False and the caller treats the edit as
        ' needing no refresh.
        MessageBox.Show(Resources.MessageNoEditor, My.Application.Info.ProductName, MessageBoxButtons.OK, MessageBoxIcon.Information, MessageBoxDefaultButton.Button1, Utilities.GetMessageBoxOptions())
    End Function

#End Region

#Region " ApplyFontColorChange "
    ''' <summary>Sets the inner objects for an exercise. (Used by controlling ExerciseSet for setting all exercises to same Color.)</summary>
    Public Overrides Sub ApplyFontColorChange(ByVal newColor As Color)
        ' Set the font and color for cell lines.
        _table.ApplyFontColorChange(newColor)
    End Sub 'ApplyFontColorChange
#End Region

#Region " AdjustLocation "
    ''' <summary>
    ''' Adjusts the postion of an exercise.
    ''' </summary>
    ''' <param name="leftAdjustment">Horizontal offset to apply.</param>
    Public Overrides Sub AdjustLocationLeft(ByVal leftAdjustment As Integer)
        'Base update.
        MyBase.AdjustLocationLeft(leftAdjustment)
        'Adjust for controls within.
        _table.AdjustLocationLeft(leftAdjustment)
    End Sub
    ''' <summary>
    ''' Adjusts the postion of an exercise.
    ''' </summary>
    ''' <param name="topAdjustment">Vertical offset to apply.</param>
    Public Overrides Sub AdjustLocationTop(ByVal topAdjustment As Integer)
        'Base update.
        MyBase.AdjustLocationTop(topAdjustment)
        'Adjust for controls within.
        _table.AdjustLocationTop(topAdjustment)
    End Sub
#End Region

#Region " Clone "

    ''' <summary>Copies the data of this object to a new instance.</summary>
    Public Overrides Function Clone() As Object
        ' The copies below replace the shared references, so the clone's table, value set and
        ' number label are separate objects.
        Dim newExercise As AdditionBoxExercise = DirectCast(MyBase.MemberwiseClone(), AdditionBoxExercise)
        'Clone the ValueSet object.
        newExercise._valueSet = DirectCast(_valueSet.Clone(), AdditionBoxValueSet)
        'Clone the Table object.
        newExercise._table = DirectCast(_table.Clone(), AdditionBoxTable)
        'Also clone exercise number.
        newExercise.ExerciseNumber = DirectCast(Me.ExerciseNumber.Clone(), XLabel)
        Return newExercise
    End Function

#End Region

#Region " Draw "
    ''' <summary>Draws the exercise.</summary>
    Public Overrides Sub Draw(ByVal graphics As Graphics, _
                              ByVal offsetLeft As Integer, ByVal offsetTop As Integer, _
                              ByVal zoom As Single, ByVal myStringFormat As StringFormat, _
                              ByVal drawKey As Boolean)
        'Draw exercise number.
        Me.ExerciseNumber.Draw(graphics, offsetLeft, offsetTop, zoom, myStringFormat, drawKey)
        ' Draw each cell one at a time.
        _table.Draw(graphics, offsetLeft, offsetTop, zoom, myStringFormat, drawKey)
    End Sub 'Draw
#End Region

#End Region

#Region " XML "

    Public Overrides Function WriteXml(ByVal writer As XmlTextWriter) As XmlTextWriter
        Return Nothing
    End Function

#End Region

End Class

End Namespace
