' Lays out and draws a magic square exercise: a 3x3 or 4x4 grid filled from the value set's
' numbers, with a caption label and the magic number as an answer label on a line beneath it. The
' calls must come in order: CreateStructure builds the grid, RefreshStructureFormat fills the
' cells, marks hint cells and sizes the labels, and CalculateDimensions and the SetLocation
' methods then rely on those sizes. Draw paints the number, grid and caption, and adds the answer
' label only when the key is drawn.
Imports System.Xml
Imports ZallaLor.MathResourceStudio5.Components
Imports ZallaLor.MathResourceStudio5.Items
Imports ZallaLor.MathResourceStudio5.Productions

Public Class MagicSquaresExercise
    Inherits Exercise

#Region "Private Data Members"

    ' Datasource
    Friend Property ValueSet As MagicSquaresValueSet

    ' Objects
    Private MyFlexTable As New FlexTable
    Private MagicNumberLabel As New XLabel
    Private AnswerLabel As New XLabel

#End Region

#Region "Constructor"

    Public Sub New(ByVal valueSet As MagicSquaresValueSet)
        Me.ValueSet = valueSet
    End Sub

#End Region

#Region "Autogenerate"

    Public Overrides Sub CreateStructure()
        ' Build the table
        Select Case ValueSet.SquareSize
            ' Any other size value leaves the table unbuilt, so RefreshStructureFormat would have
            ' no cells to fill.
            Case MagicSquaresSizeEnumeration.ThreeXThree
                MyFlexTable.Build(3, 3)
            Case MagicSquaresSizeEnumeration.FourXFour
                MyFlexTable.Build(4, 4)
        End Select
    End Sub

#End Region

#Region "Render"

    ''' <summary>
    ''' Refreshes the structure's format
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub RefreshStructureFormat(ByVal font As Font, ByVal color As Color, ByVal keyColor As Color, ByVal cellSize As Integer, ByVal magicNumberLabelText As String)
        ' Set default font
        If font Is Nothing Then
            ' The fallback font also reaches the table and both labels, since they are all given
            ' the same font variable.
            font = FontUtilities.GetFullStyleSansSerifFont(12.0F)
        End If

        ' Assign formatting properties
        MyBase.Color = color

        ' Assign values to flex-table cells
        For i As Integer = 0 To ValueSet.Numbers.Count - 1
            ' Cells are filled by flat index, so Numbers must hold no more items than the table
            ' has cells.
            MyFlexTable.Cells(i).Text = CStr(ValueSet.Numbers.Item(i).Value)
        Next

        ' Apply any hints
        ApplyHints()

        ' Specify flextable items
        MyFlexTable.Refresh(font, color, keyColor, cellSize, String.Empty)

        ' Specify other items
        MagicNumberLabel.Text = magicNumberLabelText
        MagicNumberLabel.Font = font
        MagicNumberLabel.CalculateDimensions()
        MagicNumberLabel.Color = color
        MagicNumberLabel.Alignment = StringAlignment.Near

        ' MagicNumber stays 0, the Integer default, unless the value set's solution has been
        ' calculated first.
        AnswerLabel.Text = CStr(ValueSet.MagicNumber)
        AnswerLabel.Font = font
        AnswerLabel.CalculateDimensions()
        AnswerLabel.Color = keyColor
        AnswerLabel.Alignment = StringAlignment.Near
    End Sub

    ''' <summary>
    ''' Hint numbers mark their cell as not an answer and all other numbers mark theirs as an
    ''' answer. The outer loop runs over columns and the inner one over rows, so index walks down
    ''' each column first: in a 3x3 grid, index 1 is row 1, column 0.
    ''' </summary>
    Private Sub ApplyHints()
        Dim index As Integer
        For i As Integer = 0 To MyFlexTable.Columns.Count - 1
            For j As Integer = 0 To MyFlexTable.Rows.Count - 1
                If ValueSet.Numbers.Item(index).IsHint = True Then
                    MyFlexTable.Rows(j).Cells(i).Answer = False
                Else
                    MyFlexTable.Rows(j).Cells(i).Answer = True
                End If
                index += 1
            Next
        Next
    End Sub

    ''' <summary>
    ''' Set and udpate all area and size properties based on the rendering of all objects
    ''' </summary>
    ''' <remarks></remarks>
    Public Overrides Sub CalculateDimensions()
        ' Assign the width & height
        Dim tempInnerWidth As Integer = MagicNumberLabel.Width + AnswerLabel.Width
        ' Example: labels 40 and 30 wide give 70, but a 90-wide table raises the inner width to
        ' 90.
        If tempInnerWidth < MyFlexTable.Width Then tempInnerWidth = MyFlexTable.Width ' Include the table in inner width determination
        InnerWidth = tempInnerWidth
        OuterWidth = tempInnerWidth + ExerciseNumberingAreaWidth ' Make outer width include the numbering area
        ' The 2-pixel gap matches the one SetLocationTop leaves between the table and the labels.
        ' The answer label sits on the caption's line, so it adds no height.
        InnerHeight = MyFlexTable.Height + 2 + MagicNumberLabel.Height
    End Sub

    Public Overrides Sub SetLocationLeft(ByVal left As Integer, ByVal columnWidth As Integer)
        MyBase.SetLocationLeft(left, columnWidth)
        MyFlexTable.SetLocationLeft(left + ExerciseNumberingAreaWidth)
        MagicNumberLabel.Left = left + ExerciseNumberingAreaWidth
        ' The answer follows the caption directly, so the caption width must already be
        ' calculated.
        AnswerLabel.Left = left + ExerciseNumberingAreaWidth + MagicNumberLabel.Width
    End Sub

    Public Overrides Sub SetLocationTop(ByVal top As Integer)
        MyBase.SetLocationTop(top)
        ' MyBase.Top is read after the base call has set it.
        MyFlexTable.SetLocationTop(MyBase.Top)
        MagicNumberLabel.Top = top + MyFlexTable.Height + 2
        AnswerLabel.Top = top + MyFlexTable.Height + 2
    End Sub

    ''' <summary>
    ''' Applies a new key color to the structure formatting
    ''' </summary>
    ''' <remarks></remarks>
    Public Overrides Sub ApplyKeyColorChange(ByVal keyColor As Color)
        ' Only the answer parts take the key color; the caption keeps the font color.
        MyFlexTable.RefreshKeyColor(keyColor)
        AnswerLabel.Color = keyColor
    End Sub

#End Region
    
#Region "Shared Exercise"

    Public Overrides Function Edit() As Boolean
        ' No value is returned, so the function yields False.
        System.Windows.Forms.MessageBox.Show(My.Resources.MessageNoEditor, My.Application.Info.ProductName, Windows.Forms.MessageBoxButtons.OK, Windows.Forms.MessageBoxIcon.Information, Windows.Forms.MessageBoxDefaultButton.Button1, Utilities.GetMessageBoxOptions)
    End Function

    Public Overrides Function AcquireFormattedSolution() As String
        Return Nothing
    End Function

    Public Overrides Sub ApplyFontColorChange(ByVal newColor As System.Drawing.Color)
        MyFlexTable.ApplyFontColorChange(newColor)
        MagicNumberLabel.Color = newColor
    End Sub

    Public Overrides Sub AdjustLocationLeft(ByVal leftAdjustment As Integer)
        MyBase.AdjustLocationLeft(leftAdjustment)
        MyFlexTable.AdjustLocationLeft(leftAdjustment)
        MagicNumberLabel.Left += leftAdjustment
        AnswerLabel.Left += leftAdjustment
    End Sub

    Public Overrides Sub AdjustLocationTop(ByVal topAdjustment As Integer)
        MyBase.AdjustLocationTop(topAdjustment)
        MyFlexTable.AdjustLocationTop(topAdjustment)
        MagicNumberLabel.Top += topAdjustment
        AnswerLabel.Top += topAdjustment
    End Sub

    ''' <summary>
    ''' MemberwiseClone shares the child objects, so each one is replaced with its own clone and
    ''' moving or recoloring the copy leaves the original untouched.
    ''' </summary>
    Public Overrides Function Clone() As Object
        'Construct copy of current instance
        Dim clonedItem As MagicSquaresExercise

        'Assign shallow copy data
        clonedItem = CType(MemberwiseClone(), MagicSquaresExercise)

        'Assign deep copy data
        clonedItem.ValueSet = CType(ValueSet.Clone, MagicSquaresValueSet)

        ' Assign deep copy of child objects
        clonedItem.ExerciseNumber = CType(ExerciseNumber.Clone, XLabel)
        clonedItem.MyFlexTable = CType(MyFlexTable.Clone, FlexTable)
        clonedItem.MagicNumberLabel = CType(MagicNumberLabel.Clone, XLabel)
        clonedItem.AnswerLabel = CType(AnswerLabel.Clone, XLabel)

        'Return cloned object
        Return clonedItem
    End Function

    Public Overrides Sub Draw(ByVal graphics As System.Drawing.Graphics, ByVal offsetLeft As Integer, ByVal offsetTop As Integer, ByVal zoom As Single, ByVal myStringFormat As System.Drawing.StringFormat, ByVal drawKey As Boolean)
        ' Draw exercise number
        ExerciseNumber.Draw(graphics, offsetLeft, offsetTop, zoom, myStringFormat, drawKey)

        ' Draw table
        MyFlexTable.Draw(graphics, offsetLeft, offsetTop, zoom, myStringFormat, drawKey)
        MagicNumberLabel.Draw(graphics, offsetLeft, offsetTop, zoom, myStringFormat, drawKey)
        ' Without the key, the caption is drawn with no answer next to it.
        If drawKey = True Then
            AnswerLabel.Draw(graphics, offsetLeft, offsetTop, zoom, myStringFormat, drawKey)
        End If
    End Sub

    ''' <summary>
    ''' No XML is written, and callers get Nothing back rather than the writer.
    ''' </summary>
    Public Overrides Function WriteXml(ByVal writer As System.Xml.XmlTextWriter) As System.Xml.XmlTextWriter
        Return Nothing
    End Function

#End Region

End Class
