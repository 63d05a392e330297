Namespace Geometry
''' <summary>
''' Exercise that shows a polygon above an answer label with an answer line. Layout from top down:
''' polygon, a 2-unit gap, the label, then the line.
''' </summary>
Public Class PolygonsExercise
    Inherits ZallaLor.MathResourceStudio5.Items.Exercise

#Region "Declarations"

    Private _labelAnswer As New ZallaLor.MathResourceStudio5.Components.XLabel
    Private _lineAnswer As New ZallaLor.MathResourceStudio5.Components.XLine
    Private _polygon As New Polygon
    Private _valueSet As New PolygonsValueSet

#End Region

#Region "Properties"
    Public Property Polygon() As Polygon
        Get
            Return _polygon
        End Get
        Set(ByVal value As Polygon)
            _polygon = value
        End Set
    End Property

    Public Property ValueSet() As PolygonsValueSet
        Get
            Return _valueSet
        End Get
        Set(ByVal value As PolygonsValueSet)
            _valueSet = value
        End Set
    End Property

#End Region

#Region "Construction"
    Public Sub New()

    End Sub

    Public Sub New(ByVal valueSet As PolygonsValueSet)
        ' The value set is kept as the same reference, not copied, so a later change to its
        ' Solution shows up the next time RefreshStructureFormat runs.
        _valueSet = valueSet
        _polygon.Name = valueSet.Name
        _polygon.Sides = valueSet.Sides
        _polygon.AcquireMetaImage()
    End Sub
#End Region

#Region "Create Structure"
    ''' <summary>
    ''' Creates the initial visual components – such as the label, line, shape, etc.
    ''' </summary>
    ''' <remarks></remarks>
    Public Overrides Sub CreateStructure()
        With _labelAnswer
            .Alignment = StringAlignment.Near
        End With
    End Sub
#End Region

#Region "Refresh Structure Format"
    ''' <summary>
    ''' Applies appearance options and changes to the label, line and formatted data.
    ''' </summary>
    ''' <param name="font"> Font used for the exercise contents. </param>
    ''' <param name="color"> Color used for the answer line. </param>
    ''' <param name="keyColor"> Color used for the label text. </param>
    ''' <param name="size"> Width and height of the polygon. </param>
    Public Sub RefreshStructureFormat(ByVal font As Font, ByVal color As Color, keyColor As Color, ByVal size As Integer)
        'If the font is not assigned, then assigned the default font.
        If font Is Nothing Then
            font = FontUtilities.GetSafeWorksheetFont("Arial", 12, FontStyle.Regular)
        End If
        ' The polygon is always square: one size sets both sides.
        _polygon.Height = size
        _polygon.Width = size

        With _labelAnswer
            ' Solution must already be filled by CalculateSolution, or the label gets Nothing.
            .Text = _valueSet.Solution
            .Font = font
            .Color = keyColor
            ' Runs after Text and Font are assigned. CalculateInnerWidthHorizontal and
            ' SetLocationTop read the label's Width and Height afterwards.
            .CalculateDimensions()
        End With

        _lineAnswer.Color = color
    End Sub
#End Region

#Region "Calculate Dimensions/Location"
    ''' <summary>
    ''' Calculates the relative components of the height and width of the exercise content.
    ''' </summary>
    Public Overrides Sub CalculateDimensions()
        ' Reads the sizes set by RefreshStructureFormat, so that method must run first or the
        ' polygon and label sizes are stale.
        CalculateInnerWidthHorizontal()
        CalculateInnerHeightHorizontal()
    End Sub

    ''' <summary>
    ''' Calculates the inner width based on the longest graphic element.
    ''' </summary>
    Private Sub CalculateInnerWidthHorizontal()
        Dim intWidth As Integer
        ' The content is as wide as its wider part. Example: polygon 150 and label 180 give an
        ' InnerWidth of 180, and OuterWidth adds ExerciseNumberingAreaWidth on top.
        If _polygon.Width > _labelAnswer.Width Then
            intWidth = _polygon.Width
        Else
            intWidth = _labelAnswer.Width
        End If
        InnerWidth = intWidth
        OuterWidth = intWidth + ExerciseNumberingAreaWidth
    End Sub

    ''' <summary>
    ''' Calculates the inner height of the element based on the added heights of the top element and the bottom label.
    ''' </summary>
    Private Sub CalculateInnerHeightHorizontal()

        ' The 2-unit gap must match the offset used in SetLocationTop. Example: polygon 100, label
        ' 20, line width 1 gives an InnerHeight of 123.
        InnerHeight = _polygon.Height + 2 + _labelAnswer.Height + _lineAnswer.Width
    End Sub
#End Region

#Region "Acquire Answer Label"
    Public Overrides Function AcquireAnswerLabelWidth() As Integer
        Return _labelAnswer.Width
    End Function
#End Region

#Region "Set Location"
    ''' <summary>
    ''' Sets the left position of the drawing elements and the left coordinate of those element containing
    ''' Left and Right points.
    ''' </summary>
    ''' <param name="left">Requested left position of the exercise object.</param>
    ''' <param name="columnWidth">Requested width of the column.</param>
    ''' <remarks>
    ''' The column width could be the output of either the worksheet mode or exercise mode column layout.
    ''' This allows for a consistent left side starting point for left to right reading of exercises and,
    ''' in the worksheet mode allows the even or odd page numbers to be consistent from left to right in a
    ''' true left to right reading order even when the alternating nature of the columns are considered.
    ''' </remarks>
    Public Overloads Overrides Sub SetLocationLeft(ByVal left As Integer, ByVal columnWidth As Integer)
        MyBase.SetLocationLeft(left, columnWidth)
        _polygon.Left = left + ExerciseNumberingAreaWidth
        _labelAnswer.Left = left + ExerciseNumberingAreaWidth
        With _lineAnswer
            .X1 = left + ExerciseNumberingAreaWidth
            ' The line runs to the right edge of the column, not just to the end of the content.
            .X2 = left + columnWidth
        End With
    End Sub

    ''' <summary>
    ''' Sets the top position of the drawing elements and the top coordinate of those element containing
    ''' Top and Bottom points.
    ''' </summary>
    ''' <param name="top">Requested top position of the exercise object.</param>
    ''' <remarks></remarks>
    Public Overrides Sub SetLocationTop(ByVal top As Integer)
        MyBase.SetLocationTop(top)
        _polygon.Top = top
        _labelAnswer.Top = top + _polygon.Height + 2
        With _lineAnswer
            ' The line is horizontal and sits directly under the label's bottom edge.
            .Y1 = _labelAnswer.Top + _labelAnswer.Height
            .Y2 = _labelAnswer.Top + _labelAnswer.Height
        End With
    End Sub
#End Region

#Region "Apply Color Modification"
    ''' <summary>
    ''' Assigns the key color to the answers.
    ''' </summary>
    ''' <param name="keyColor">The color used to show the solutions (read as “Key Color”).</param>
    ''' <remarks></remarks>
    Public Overrides Sub ApplyKeyColorChange(ByVal keyColor As System.Drawing.Color)
        With _labelAnswer
            .Color = keyColor
        End With
    End Sub
#End Region

#Region "Edit"
    Public Overrides Function Edit() As Boolean
        ' Only shows a notice. The function returns the default False, so callers see no edit.
        MessageBox.Show(My.Resources.MessageNoEditor,
                        My.Application.Info.ProductName,
                        MessageBoxButtons.OK,
                        MessageBoxIcon.Information,
                        MessageBoxDefaultButton.Button1, Utilities.GetMessageBoxOptions())

    End Function
#End Region

#Region "Formatted Solution"
    Public Overrides Function AcquireFormattedSolution() As String
        Return _valueSet.Solution
    End Function
#End Region

#Region "Set Answer Line Visibility"
    Public Overrides Sub SetAnswerLineVisibility(ByVal visible As Boolean)
        _lineAnswer.Visible = visible
    End Sub
#End Region

#Region "Font and Color Changes"
    ''' <summary>
    ''' Assigns the text color to the answer line.
    ''' </summary>
    ''' <param name="newColor">The color assigned to text (read as “Text Color”)</param>
    ''' <remarks></remarks>
    Public Overrides Sub ApplyFontColorChange(ByVal newColor As Color)
        ' Only the answer line takes the text color. The label keeps the key color from
        ' ApplyKeyColorChange.
        _lineAnswer.Color = newColor
    End Sub
#End Region

#Region "Adjust Location"
    ''' <summary>
    ''' Adjusts the elements Left coordinate (used for points that have left and right) by the indicated adjustment.
    ''' </summary>
    ''' <param name="leftAdjustment">Amount to adjust the Left and Right points (or Right and Left) by</param>
    ''' <remarks>
    ''' Used for centering the design elements in an exercise.
    ''' </remarks>
    Public Overrides Sub AdjustLocationLeft(ByVal leftAdjustment As Integer)
        ' The polygon, label and line must all move by the same amount. An element added to this
        ' class also needs adding here, in AdjustLocationTop, in SetLocationLeft/Top and in Clone.
        MyBase.AdjustLocationLeft(leftAdjustment)
        With _labelAnswer
            .Left += leftAdjustment
        End With
        With _lineAnswer
            .X1 += leftAdjustment
            .X2 += leftAdjustment
        End With
        With _polygon
            .Left += leftAdjustment
        End With
    End Sub

    ''' <summary>
    ''' Adjusts the elements Top coordinate (used for points that have top/bottom) by the indicated adjustment.
    ''' </summary>
    ''' <param name="topAdjustment">Amount to adjust the Top and Bottom points (or Top and Bottom) by</param>
    ''' <remarks>
    ''' Used for centering the design elements in an exercise.
    ''' </remarks>
    Public Overrides Sub AdjustLocationTop(ByVal topAdjustment As Integer)
        MyBase.AdjustLocationTop(topAdjustment)
        With _labelAnswer
            .Top += topAdjustment
        End With
        With _lineAnswer
            .Y1 += topAdjustment
            .Y2 += topAdjustment
        End With
        With _polygon
            .Top += topAdjustment
        End With
    End Sub
#End Region

#Region "Clone"
    Public Overrides Function Clone() As Object
        ' MemberwiseClone shares every reference field. Each one is replaced with its own clone
        ' below, so changes to the copy leave the original alone.
        Dim clonedExercise As PolygonsExercise = DirectCast(MemberwiseClone(), PolygonsExercise)
        clonedExercise._valueSet = DirectCast(_valueSet.Clone, PolygonsValueSet)
        clonedExercise._polygon = DirectCast(_polygon.Clone, Polygon)

        With clonedExercise
            ._labelAnswer = DirectCast(_labelAnswer.Clone, ZallaLor.MathResourceStudio5.Components.XLabel)
            ._lineAnswer = DirectCast(_lineAnswer.Clone, ZallaLor.MathResourceStudio5.Components.XLine)

        End With

        With clonedExercise
            ' The numbering label comes from the base class and is cloned too, for the same
            ' reason.
            .ExerciseNumber = DirectCast(ExerciseNumber.Clone, ZallaLor.MathResourceStudio5.Components.XLabel)
        End With

        Return clonedExercise
    End Function
#End Region

#Region "Drawing"
    ''' <summary>
    ''' Paints the exercise and all of its visual graphic elements.
    ''' </summary>
    ''' <param name="graphics">The graphics object used for drawing/painting</param>
    ''' <param name="offsetLeft">The horizontal display position, which is offset from the true (left) coordinate by the buffer area.</param>
    ''' <param name="offsetTop">The vertical display position, which is offset from the true (top) coordinate by the buffer area.</param>
    ''' <param name="zoom">The zoom factor, which adjusts the actual/unzoomed size of the item by the percent indicated.</param>
    ''' <param name="myStringFormat">String formatting options.</param>
    ''' <param name="drawKey">The answer key is drawn.</param>
    ''' <remarks></remarks>
    Public Overrides Sub Draw(ByVal graphics As System.Drawing.Graphics, ByVal offsetLeft As Integer, ByVal offsetTop As Integer, ByVal zoom As Single, ByVal myStringFormat As System.Drawing.StringFormat, ByVal drawKey As Boolean)
        MyBase.ExerciseNumber.Draw(graphics, offsetLeft, offsetTop, zoom, myStringFormat, drawKey)
        ' The polygon's Draw takes zoom before the offsets, unlike the other elements.
        _polygon.Draw(graphics, zoom, offsetLeft, offsetTop, myStringFormat)
        ' The answer label is drawn only on the answer key. The line is drawn only when it is both
        ' Visible and Active.
        If drawKey Then _labelAnswer.Draw(graphics, offsetLeft, offsetTop, zoom, myStringFormat, drawKey)
        If _lineAnswer.Visible And _lineAnswer.Active Then _lineAnswer.Draw(graphics, offsetLeft, offsetTop, zoom)
    End Sub
#End Region

#Region "Write XML"
    ''' <summary>
    ''' Implement the WriteXml method.
    ''' </summary>
    ''' <param name="writer">Is of type XmlTextWriter.</param>
    ''' <remarks></remarks>
    Public Overrides Function WriteXml(ByVal writer As System.Xml.XmlTextWriter) As System.Xml.XmlTextWriter
        'Rarely called since it is rare (virtually nonexistent) to store individual exercises.
        Return Nothing
    End Function
#End Region

#Region "Dispose"
    Private disposedValue As Boolean = False        ' To detect redundant calls

    'IDisposable
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If Not Me.disposedValue Then
            If disposing Then
                ' Only the polygon is disposed here. disposedValue is set even when disposing is
                ' False.
                If _polygon IsNot Nothing Then _polygon.Dispose()
            End If
        End If
        Me.disposedValue = True
    End Sub
#End Region
End Class
End Namespace
