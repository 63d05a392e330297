' Represents one coordinates exercise as a grid stacked above a table, both built from a single
' value set. The owning set calls CreateStructure to build the grid, RefreshStructureFormat to
' style the grid and then the table, and CalculateDimensions to measure. Positioning and drawing
' calls are passed to the grid first and the table second.
Imports System.Drawing

Namespace Coordinates
  Public Class RectangularCoordinatesExercise
    Inherits ZallaLor.MathResourceStudio5.Items.Exercise

#Region "Declarations"
    Private m_coordinatesGrid As New RectangularCoordinatesGrid
    Private m_coordinatesTable As New RectangularCoordinatesTable
    Private m_valueSet As New RectangularCoordinatesValueSet
    ''' <summary>
    ''' Gap between the exercise number area and the grid, used both for the outer width and for the
    ''' left position of grid and table.
    ''' </summary>
    Private m_horizontalSpacing As Integer = 4
#End Region
    Public Sub New(ByVal valueSet As RectangularCoordinatesValueSet)
      MyBase.New()
      Me.m_valueSet = valueSet
    End Sub
    Public Sub CreateStructure()
      Me.m_coordinatesGrid.Build(Me.m_valueSet)
    End Sub
    Public Sub RefreshStructureFormat( _
                                 ByVal font As Font, _
                                 ByVal color As Color, _
                                 ByVal keyColor As Color, _
                                 ByVal gridSize As Integer, _
                                 ByVal showAxes As Boolean, _
                                 ByVal task As Integer, _
                                 ByVal pointIdentitySpacing As Integer, _
                                 ByVal pointLabelFont As Font)
      ' A missing font falls back to a 12-point sans serif font for the table; the grid is
      ' refreshed first because the table is sized from the grid's width.
      If (font Is Nothing) Then font = FontUtilities.GetFullStyleSansSerifFont(12)
      Me.m_coordinatesGrid.Refresh(pointLabelFont, color, keyColor, gridSize, showAxes, task)
      Me.m_coordinatesTable.Refresh(Me.m_valueSet, font, color, keyColor, Me.m_coordinatesGrid.Width, task, pointIdentitySpacing)
    End Sub

    ''' <summary>
    ''' Width comes from the grid and height from grid plus table, matching the stacked layout; a
    ''' 300-wide grid with 4 spacing and a 25-wide numbering area gives an outer width of 329.
    ''' </summary>
    Public Overrides Sub CalculateDimensions()
      Me.InnerWidth = Me.m_coordinatesGrid.Width
      Me.OuterWidth = Me.m_coordinatesGrid.Width + Me.m_horizontalSpacing + Me.ExerciseNumberingAreaWidth
      Me.InnerHeight = Me.m_coordinatesGrid.Height + Me.m_coordinatesTable.Height
    End Sub

    Public Overrides Sub SetLocationLeft(ByVal left As Integer, ByVal columnWidth As Integer)
      MyBase.SetLocationLeft(left, columnWidth)
      Me.m_coordinatesGrid.SetLocationLeft(left + Me.ExerciseNumberingAreaWidth + Me.m_horizontalSpacing)
      Me.m_coordinatesTable.SetLocationLeft(left + Me.ExerciseNumberingAreaWidth + Me.m_horizontalSpacing)
    End Sub

    Public Overrides Sub SetLocationTop(ByVal top As Integer)
      MyBase.SetLocationTop(top)
      Me.m_coordinatesGrid.SetLocationTop(top)
      ' The table starts directly below the grid, so the grid height must be current when this
      ' runs.
      Me.m_coordinatesTable.SetLocationTop(top + Me.m_coordinatesGrid.Height)
    End Sub

    Public Overrides Sub ApplyKeyColorChange(ByVal keyColor As System.Drawing.Color)
    End Sub

    ''' <summary>
    ''' Shows a message and returns False, so EditItem never updates the answer bank for this
    ''' exercise.
    ''' </summary>
    Public Overrides Function Edit() As Boolean
      Utilities.ShowInfoMessage("There is no editor for this exercise.")
      Return Nothing
    End Function

    Public Overrides Sub SetAnswerLineVisibility(ByVal visible As Boolean)
      Me.m_coordinatesTable.SetAnswerLineVisibility(visible)
    End Sub

    Public Overrides Sub ApplyFontColorChange(ByVal newColor As System.Drawing.Color)
    End Sub

    Public Overrides Sub AdjustLocationLeft(ByVal leftAdjustment As Integer)
      MyBase.AdjustLocationLeft(leftAdjustment)
      Me.m_coordinatesGrid.AdjustLocationLeft(leftAdjustment)
      Me.m_coordinatesTable.AdjustLocationLeft(leftAdjustment)
    End Sub

    Public Overrides Sub AdjustLocationTop(ByVal topAdjustment As Integer)
      MyBase.AdjustLocationTop(topAdjustment)
      Me.m_coordinatesGrid.AdjustLocationTop(topAdjustment)
      Me.m_coordinatesTable.AdjustLocationTop(topAdjustment)
    End Sub

    ''' <summary>
    ''' Grid and table get their own copies so that positioning a clone does not move the original's
    ''' parts.
    ''' </summary>
    Public Overrides Function Clone() As Object
      Dim clonedExercise As RectangularCoordinatesExercise = Me.MemberwiseClone
      clonedExercise.ExerciseNumber = Me.ExerciseNumber.Clone
      clonedExercise.m_coordinatesGrid = Me.m_coordinatesGrid.Clone
      clonedExercise.m_coordinatesTable = Me.m_coordinatesTable.Clone
      Return clonedExercise
    End Function

    Public Overrides Sub Draw(ByVal graphics As System.Drawing.Graphics, ByVal offsetLeft As Integer, ByVal offsetTop As Integer, ByVal zoom As Single, ByVal myStringFormat As System.Drawing.StringFormat, ByVal drawKey As Boolean)
      Me.ExerciseNumber.Draw(graphics, offsetLeft, offsetTop, zoom, myStringFormat, drawKey)
      Me.m_coordinatesGrid.Draw(graphics, offsetLeft, offsetTop, zoom, myStringFormat, drawKey)
      Me.m_coordinatesTable.Draw(graphics, offsetLeft, offsetTop, zoom, myStringFormat, drawKey)
    End Sub

    Public Overrides Function WriteXml(ByVal writer As System.Xml.XmlTextWriter) As System.Xml.XmlTextWriter
      Return Nothing
    End Function
  End Class
End Namespace
