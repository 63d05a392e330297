' Shows one multiplication box on the page. Each exercise keeps the value set it was created with
' and a MultiplicationBoxTable that CreateStructure builds from that set's ValuesTable.
' Formatting, positioning, color changes and drawing are forwarded to the table, with the exercise
' number placed to its left. The owning MultiplicationBox calls CreateStructure, then
' RefreshStructureFormat, then CalculateDimensions.
Namespace Puzzles
    Public Class MultiplicationBoxExercise
        Inherits Items.Exercise

#Region "Variables"

        Private _table As MultiplicationBoxTable = New MultiplicationBoxTable
        Private _valueSet As MultiplicationBoxValueSet = New MultiplicationBoxValueSet

#End Region
#Region "Constructors"

        ''' <summary>
        ''' Keeps the caller's set by reference, so it is the same object as the matching ValueSets
        ''' entry until Clone replaces it with a copy.
        ''' </summary>
        Sub New(ByVal valueSet As MultiplicationBoxValueSet)
            _valueSet = valueSet
        End Sub
#End Region
#Region "Methods"

        Public Overrides Sub CreateStructure()
            _table.Build(_valueSet.ValuesTable)
        End Sub

        Public Sub RefreshStructureFormat(ByVal font As Font, ByVal color As Color, ByVal keyColor As Color)
            _table.Refresh(font, color, keyColor)
        End Sub

        Public Overrides Sub CalculateDimensions()
            InnerHeight = _table.Height
            InnerWidth = _table.Width
            ' The outer width adds the numbering area; for example, a table 120 wide with a
            ' 30-wide number area gives 150.
            OuterWidth = _table.Width + Me.ExerciseNumberingAreaWidth
        End Sub

        Public Overrides Sub SetLocationLeft(ByVal left As Integer, ByVal columnWidth As Integer)
            MyBase.SetLocationLeft(left, columnWidth)
            ' The table starts after the numbering area, which matches the width added in
            ' CalculateDimensions.
            _table.SetLocationLeft(left + Me.ExerciseNumberingAreaWidth)
        End Sub

        Public Overrides Sub SetLocationTop(ByVal top As Integer)
            MyBase.SetLocationTop(top)
            ' Uses the exercise's own Top after the base call has set it.
            _table.SetLocationTop(Me.Top)
        End Sub

        Public Overrides Sub ApplyKeyColorChange(ByVal keyColor As System.Drawing.Color)
            _table.RefreshKeyColor(keyColor)
        End Sub

        ''' <summary>
        ''' Shows a notice that no editor exists and returns the default False, so EditItem leaves
        ''' the answer bank alone.
        ''' </summary>
        Public Overrides Function Edit() As Boolean
            MessageBox.Show(My.Resources.MessageNoEditor, My.Application.Info.ProductName, MessageBoxButtons.OK, MessageBoxIcon.Information, MessageBoxDefaultButton.Button1, Utilities.GetMessageBoxOptions())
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
        ''' Clones the value set, table and number label, so the copy shares none of these with the
        ''' original; other fields stay as MemberwiseClone copied them.
        ''' </summary>
        Public Overrides Function Clone() As Object
            Dim n As MultiplicationBoxExercise = DirectCast(Me.MemberwiseClone, MultiplicationBoxExercise)
            n._valueSet = DirectCast(_valueSet.Clone, MultiplicationBoxValueSet)
            n._table = DirectCast(_table.Clone, MultiplicationBoxTable)
            n.ExerciseNumber = DirectCast(Me.ExerciseNumber.Clone, Components.XLabel)
            Return n
        End Function

        Public Overrides Sub Draw(ByVal graphics As Graphics, ByVal offsetLeft As Integer, ByVal offsetTop As Integer, ByVal zoom As Single, ByVal myStringFormat As StringFormat, ByVal drawKey As Boolean)
            Me.ExerciseNumber.Draw(graphics, offsetLeft, offsetTop, zoom, myStringFormat, drawKey)
            _table.Draw(graphics, offsetLeft, offsetTop, zoom, myStringFormat, drawKey)
        End Sub

        Public Overrides Function WriteXml(ByVal writer As System.Xml.XmlTextWriter) As System.Xml.XmlTextWriter
            Return Nothing
        End Function

#End Region

    End Class
End Namespace
