' Presents one across-downs value set as a 7 by 7 table preceded by an exercise number.
' CreateStructure builds the table and fills it from the value set. The owning set then calls
' RefreshStructureFormat and afterwards CalculateDimensions, which reads the table's size.
' Placement, color and drawing calls keep the base exercise and the table in step, with the table
' shifted right past the numbering area.
Imports ZallaLor.MathResourceStudio5.Items
Imports ZallaLor.MathResourceStudio5.Enumerations

Namespace Puzzles
Public Class AcrossDownsExercise
    Inherits Exercise

    Private _table As New AcrossDownsTable
    ''' <summary>
    ''' This placeholder is replaced by the set passed to New.
    ''' </summary>
    Private _valueSet As New AcrossDownsValueSet

    Public Sub New(ByVal valueSet As AcrossDownsValueSet)
        _valueSet = valueSet
    End Sub


    Public Overrides Sub CreateStructure()
        ' A 7 by 7 grid gives the 49 cells that every value set is built for.
        _table.Build(7, 7)
        _table.ApplyItems(_valueSet.Items)
    End Sub


    Public Sub RefreshStructureFormat(ByVal font As Font, ByVal color As Color, _
                    ByVal keyColor As Color, ByVal cellSize As Int32)
        _table.Refresh(font, color, keyColor, cellSize)
    End Sub


    Public Overrides Sub CalculateDimensions()
        InnerHeight = _table.Height
        InnerWidth = _table.Width
        ' OuterWidth adds the numbering area; for example, a 280-wide table with a 30-wide area
        ' gives 310.
        OuterWidth = _table.Width + ExerciseNumberingAreaWidth
    End Sub


    Public Overrides Sub SetLocationLeft(ByVal left As Int32, ByVal columnWidth As Int32)
        MyBase.SetLocationLeft(left, columnWidth)
        ' The table starts after the numbering area, so left 100 with a 30-wide area puts it at
        ' 130.
        _table.SetLocationLeft(left + ExerciseNumberingAreaWidth)
    End Sub


    Public Overrides Sub SetLocationTop(ByVal top As Int32)
        MyBase.SetLocationTop(top)
        ' Uses Me.Top after the base call so the table follows whatever top the base stored.
        _table.SetLocationTop(Me.Top)
    End Sub


    Public Overrides Sub ApplyKeyColorChange(ByVal keyColor As System.Drawing.Color)
        _table.RefreshKeyColor(keyColor)
    End Sub


    Public Overrides Function Edit() As Boolean
        MessageBox.Show(My.Resources.MessageNoEditor, My.Application.Info.ProductName, _
            MessageBoxButtons.OK, MessageBoxIcon.Information, _
            MessageBoxDefaultButton.Button1, Utilities.GetMessageBoxOptions)
        ' Returning False tells the caller that nothing changed.
        Return False
    End Function


    Public Overrides Sub ApplyFontColorChange(ByVal newColor As System.Drawing.Color)
        _table.ApplyFontColorChange(newColor)
    End Sub


    Public Overrides Sub AdjustLocationLeft(ByVal leftAdjustment As Int32)
        MyBase.AdjustLocationLeft(leftAdjustment)
        _table.AdjustLocationLeft(leftAdjustment)
    End Sub


    Public Overrides Sub AdjustLocationTop(ByVal topAdjustment As Int32)
        MyBase.AdjustLocationTop(topAdjustment)
        _table.AdjustLocationTop(topAdjustment)
    End Sub


    ''' <summary>
    ''' The value set, table and number label are each cloned, so the copy can be moved, restyled or
    ''' drawn without changing the source exercise.
    ''' </summary>
    Public Overrides Function Clone() As Object
        Dim clonedExercise As AcrossDownsExercise
        clonedExercise = CType(MyBase.MemberwiseClone, AcrossDownsExercise)
        clonedExercise._valueSet = CType(_valueSet.Clone, AcrossDownsValueSet)
        clonedExercise._table = CType(_table.Clone, AcrossDownsTable)
        clonedExercise.ExerciseNumber = CType(ExerciseNumber.Clone, Components.XLabel)
        Return clonedExercise
    End Function


    Public Overrides Sub Draw(ByVal graphics As Graphics, ByVal offsetLeft As Int32, _
            ByVal offsetTop As Int32, ByVal zoom As Single, _
            ByVal myStringFormat As StringFormat, ByVal drawKey As Boolean)
        ' The number is drawn before the table, with the same offsets, zoom and key flag.
        ExerciseNumber.Draw(graphics, offsetLeft, offsetTop, zoom, myStringFormat, drawKey)
        _table.Draw(graphics, offsetLeft, offsetTop, zoom, myStringFormat, drawKey)
    End Sub


    Public Overrides Function WriteXml(ByVal writer As Xml.XmlTextWriter) As Xml.XmlTextWriter
        Return Nothing
    End Function
End Class
End Namespace
