' Shows one ratio conversion exercise as an exercise number beside a table filled from its value
' set. The parent set calls CreateStructure to build the table, then RefreshStructureFormat and
' CalculateDimensions to size it. Every placement, colour and drawing call is forwarded to the
' table, which is offset right by the numbering area width.
Imports ZallaLor.MathResourceStudio5.Components
Imports ZallaLor.MathResourceStudio5.DocData
Imports ZallaLor.MathResourceStudio5.Items
Imports System
Imports ZallaLor.MathResourceStudio5.MyCollections
Imports System.Drawing
Imports System.Drawing.Drawing2D
Imports System.Xml

Namespace RatioPercent
Public Class RatioConversionsExercise
    Inherits Exercise

    Private _table As New RatioConversionsTable
    Private _valueSet As New RatioConversionsValueSet

    Public Sub New(ByVal valueSet As RatioConversionsValueSet)
        ' Replaces the default value set with the caller's object, so the exercise and the
        ' parent's ValueSets share it until either is cloned.
        _valueSet = valueSet
    End Sub

    Public Overrides Sub CreateStructure()
        ' The second argument is one more than the number of ratios, for example 11 for 10
        ' conversions.
        _table.Build(5, _valueSet.RatioValues.Count + 1)
        _table.ApplyItems(_valueSet.RatioValues)
    End Sub

    Public Sub RefreshStructureFormat( _
      ByVal font As Font, _
      ByVal color As Color, _
      ByVal keyColor As Color, _
      ByVal tableWidth As Integer _
    )
        ' Falls back to a 12-point sans-serif font when no appearance font is set.
        If font Is Nothing Then
            font = FontUtilities.GetFullStyleSansSerifFont(12.0F)
        End If
        _table.Refresh(font, color, keyColor, tableWidth)
    End Sub

    Public Overrides Sub CalculateDimensions()
        InnerHeight = _table.Height
        InnerWidth = _table.Width
        ' Outer width adds the numbering area to the table width, matching the table's offset in
        ' SetLocationLeft.
        OuterWidth = _table.Width + ExerciseNumberingAreaWidth
    End Sub

    Public Overrides Sub SetLocationLeft(ByVal left As Integer, ByVal columnWidth As Integer)
        MyBase.SetLocationLeft(left, columnWidth)
        _table.SetLocationLeft(left + ExerciseNumberingAreaWidth)
    End Sub

    Public Overrides Sub SetLocationTop(ByVal top As Integer)
        MyBase.SetLocationTop(top)
        ' Uses Me.Top after the base call, so the table top follows the exercise's own position.
        _table.SetLocationTop(Me.Top)
    End Sub

    Public Overrides Sub ApplyKeyColorChange(ByVal keyColor As Color)
        _table.RefreshKeyColor(keyColor)
    End Sub

    ''' <summary>
    ''' Shows the no-editor message and returns False, so EditItem in the parent reports no change.
    ''' </summary>
    Public Overrides Function Edit() As Boolean
        MessageBox.Show(My.Resources.MessageNoEditor, My.Application.Info.ProductName, MessageBoxButtons.OK, MessageBoxIcon.Information, MessageBoxDefaultButton.Button1, Utilities.GetMessageBoxOptions)
        Return False
    End Function

    Public Overrides Sub ApplyFontColorChange(ByVal newColor As System.Drawing.Color)
        _table.ApplyFontColorChange(newColor)
    End Sub

    Public Overrides Sub AdjustLocationLeft(ByVal leftAdjustment As Integer)
        MyBase.AdjustLocationLeft(leftAdjustment)
        _table.AdjustLocationLeft(leftAdjustment)
    End Sub

    Public Overrides Sub AdjustLocationTop(ByVal topAdjustment As Integer)
        MyBase.AdjustLocationTop(topAdjustment)
        _table.AdjustLocationTop(topAdjustment)
    End Sub

    ''' <summary>
    ''' Copies the value set, table and number label so the clone shares none of them with this
    ''' exercise.
    ''' </summary>
    Public Overrides Function Clone() As Object
        Dim clonedObject As RatioConversionsExercise = DirectCast(Me.MemberwiseClone, RatioConversionsExercise)
        clonedObject._valueSet = DirectCast(_valueSet.Clone, RatioConversionsValueSet)
        clonedObject._table = DirectCast(_table.Clone, RatioConversionsTable)
        clonedObject.ExerciseNumber = DirectCast(ExerciseNumber.Clone(), XLabel)

        Return clonedObject
    End Function

    Public Overrides Sub Draw(ByVal graphics As Graphics, ByVal offsetLeft As Integer, ByVal offsetTop As Integer, ByVal zoom As Single, ByVal myStringFormat As System.Drawing.StringFormat, ByVal drawKey As Boolean)
        ' The exercise number is drawn before the table, with the same offset, zoom and key flag.
        ExerciseNumber.Draw(graphics, offsetLeft, offsetTop, zoom, myStringFormat, drawKey)
        _table.Draw(graphics, offsetLeft, offsetTop, zoom, myStringFormat, drawKey)
    End Sub

    Public Overrides Function WriteXml(ByVal writer As System.Xml.XmlTextWriter) As System.Xml.XmlTextWriter
        Return Nothing
    End Function
End Class
End Namespace
