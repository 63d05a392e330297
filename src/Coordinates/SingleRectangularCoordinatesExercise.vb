' Lays out one coordinate exercise: a grid built from its value set with a table stacked directly
' underneath. Both are indented past the exercise number area by a fixed spacing. CreateStructure
' must run before RefreshStructureFormat, which formats the grid before the table because the
' table is sized to the grid's width. CalculateDimensions and the location methods then use those
' sizes. Every position, draw and answer-line call is forwarded to the grid and the table.
Imports System.Drawing
Imports System.Xml
Imports ZallaLor.MathResourceStudio5.Components
Imports ZallaLor.MathResourceStudio5.Items

Namespace Coordinates

    ''' <summary>
    ''' SingleRectangularCoordinatesExercise
    ''' </summary>
    Public Class SingleRectangularCoordinatesExercise
        Inherits Exercise

#Region " Member Variables "

        ''' <summary>
        ''' Built from m_valueSet in CreateStructure and formatted in RefreshStructureFormat. Its
        ''' Width and Height drive the exercise's size.
        ''' </summary>
        Private m_coordinatesGrid As New SingleRectangularCoordinatesGrid
        Private m_coordinatesTable As New SingleRectangularCoordinatesTable
        Private m_valueSet As New SingleRectangularCoordinatesValueSet
        ''' <summary>
        ''' Gap, in layout units, between the exercise number area and both the grid and the table.
        ''' </summary>
        Private m_horizontalSpacing As Integer = 4

#End Region

#Region " Constructors "

        ''' <summary>
        ''' Replaces the empty default value set with the one supplied by the owning exercise set.
        ''' </summary>
        Public Sub New(ByVal valueSet As SingleRectangularCoordinatesValueSet)

            Me.m_valueSet = valueSet

        End Sub

#End Region

#Region " CreateStructure "

        Public Sub CreateStructure()
            Me.m_coordinatesGrid.Build(Me.m_valueSet)
        End Sub

#End Region

#Region " RefreshStructureFormat "

        ''' <summary>
        ''' Formats the grid with the point-label font and the table with the general font. A
        ''' missing general font falls back to a 12-point sans-serif font.
        ''' </summary>
        Public Sub RefreshStructureFormat(ByVal font As System.Drawing.Font, ByVal color As System.Drawing.Color, ByVal keyColor As System.Drawing.Color, ByVal gridSize As Integer, ByVal showAxes As Boolean, ByVal task As Integer, ByVal pointIdentitySpacing As Integer, ByVal pointLabelFont As System.Drawing.Font)
            If font Is Nothing Then
                font = FontUtilities.GetFullStyleSansSerifFont(12.0!)
            End If

            Me.m_coordinatesGrid.Refresh(pointLabelFont, color, keyColor, gridSize, showAxes, task)
            ' Runs after the grid refresh because it reads the grid's width, so the table matches
            ' the grid across.
            Me.m_coordinatesTable.Refresh(Me.m_valueSet, font, color, keyColor, Me.m_coordinatesGrid.Width, task, pointIdentitySpacing)
        End Sub

#End Region

#Region " CalculateDimensions "

        Public Overrides Sub CalculateDimensions()
            Me.InnerWidth = Me.m_coordinatesGrid.Width
            ' For example, a grid 300 wide with the spacing of 4 and a 30-wide number area gives
            ' an outer width of 334.
            Me.OuterWidth = Me.m_coordinatesGrid.Width + Me.m_horizontalSpacing + Me.ExerciseNumberingAreaWidth
            Me.InnerHeight = Me.m_coordinatesGrid.Height + Me.m_coordinatesTable.Height
        End Sub

#End Region

#Region " SetLocationLeft "

        Public Overrides Sub SetLocationLeft(ByVal left As Integer, ByVal columnWidth As Integer)
            MyBase.SetLocationLeft(left, columnWidth)
            ' The grid and table share one left edge, just past the number area and the spacing.
            Me.m_coordinatesGrid.SetLocationLeft(left + Me.ExerciseNumberingAreaWidth + Me.m_horizontalSpacing)
            Me.m_coordinatesTable.SetLocationLeft(left + Me.ExerciseNumberingAreaWidth + Me.m_horizontalSpacing)
        End Sub

#End Region

#Region " SetLocationTop "

        Public Overrides Sub SetLocationTop(ByVal top As Integer)
            MyBase.SetLocationTop(top)
            Me.m_coordinatesGrid.SetLocationTop(top)
            ' Starts the table where the grid ends, stacking it directly below.
            Me.m_coordinatesTable.SetLocationTop(top + Me.m_coordinatesGrid.Height)
        End Sub

#End Region

#Region " ApplyKeyColorChange "

        Public Overrides Sub ApplyKeyColorChange(ByVal keyColor As System.Drawing.Color)
            ' No options yet
        End Sub

#End Region

#Region " Edit "

        ''' <summary>
        ''' Shows a message and returns without setting a result, so the function returns False and
        ''' EditItem makes no answer bank change.
        ''' </summary>
        Public Overrides Function Edit() As Boolean
            Utilities.ShowInfoMessage("There is no editor for this exercise.")
        End Function

#End Region

#Region " SetAnswerLineVisibility "

        ''' <summary>
        ''' Only the table carries answer lines, so the grid is not involved.
        ''' </summary>
        Public Overrides Sub SetAnswerLineVisibility(ByVal visible As Boolean)
            Me.m_coordinatesTable.SetAnswerLineVisibility(visible)
        End Sub

#End Region

#Region " ApplyFontColorChange "

        Public Overrides Sub ApplyFontColorChange(ByVal newColor As System.Drawing.Color)
        End Sub

#End Region

#Region " AdjustLocationLeft "

        ''' <summary>
        ''' Shifts the base items, the grid and the table by the same amount, keeping their relative
        ''' layout.
        ''' </summary>
        Public Overrides Sub AdjustLocationLeft(ByVal leftAdjustment As Integer)
            MyBase.AdjustLocationLeft(leftAdjustment)
            Me.m_coordinatesGrid.AdjustLocationLeft(leftAdjustment)
            Me.m_coordinatesTable.AdjustLocationLeft(leftAdjustment)
        End Sub

#End Region

#Region " AdjustLocationTop "

        Public Overrides Sub AdjustLocationTop(ByVal topAdjustment As Integer)
            MyBase.AdjustLocationTop(topAdjustment)
            Me.m_coordinatesGrid.AdjustLocationTop(topAdjustment)
            Me.m_coordinatesTable.AdjustLocationTop(topAdjustment)
        End Sub

#End Region

#Region " Clone "

        ''' <summary>
        ''' Deep-copies the exercise number, grid and table so the clone can be positioned
        ''' independently of the original.
        ''' </summary>
        Public Overrides Function Clone() As Object
            Dim newExercise As SingleRectangularCoordinatesExercise

            'member variables that need to be cloned will be done here.
            'any member variables that don't need a clone will be done in object.MemberwiseClone()

            newExercise = DirectCast(Me.MemberwiseClone, SingleRectangularCoordinatesExercise)
            newExercise.ExerciseNumber = DirectCast(Me.ExerciseNumber.Clone, XLabel)
            newExercise.m_coordinatesGrid = DirectCast(Me.m_coordinatesGrid.Clone, SingleRectangularCoordinatesGrid)
            newExercise.m_coordinatesTable = DirectCast(Me.m_coordinatesTable.Clone, SingleRectangularCoordinatesTable)

            Return newExercise
        End Function

#End Region

#Region " Draw "

        ''' <summary>
        ''' Each part draws at its own stored position; the shared offsets only shift the whole
        ''' exercise.
        ''' </summary>
        Public Overrides Sub Draw(ByVal graphics As System.Drawing.Graphics, ByVal offsetLeft As Integer, ByVal offsetTop As Integer, ByVal zoom As Single, ByVal myStringFormat As System.Drawing.StringFormat, ByVal drawKey As Boolean)
            'ExerciseNumber
            Me.ExerciseNumber.Draw(graphics, offsetLeft, offsetTop, zoom, myStringFormat, drawKey)

            'coordinatesGrid grid
            Me.m_coordinatesGrid.Draw(graphics, offsetLeft, offsetTop, zoom, myStringFormat, drawKey)

            'coordinatesTable table
            Me.m_coordinatesTable.Draw(graphics, offsetLeft, offsetTop, zoom, myStringFormat, drawKey)
        End Sub

#End Region

#Region " Write "

        ''' <summary>
        ''' Writes nothing and returns Nothing. The set saves its value sets and rebuilds the
        ''' exercises from them when a file is opened.
        ''' </summary>
        Public Overrides Function WriteXml(ByVal writer As XmlTextWriter) As XmlTextWriter
            Return Nothing
        End Function

#End Region

    End Class

End Namespace
