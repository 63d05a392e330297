' Lays out and draws one measuring exercise: a horizontal line LineLength long, with the solution
' fraction placed directly above it and drawn only on the answer key. The value set comes by
' reference from the owning set, so Edit writes straight into the set's data. SetLocationLeft and
' SetLocationTop position the label and derive the line's end points from it, and the Adjust
' methods shift both by the same amount.
Imports ZallaLor.MathResourceStudio5.Items
Imports ZallaLor.MathResourceStudio5.Components

Namespace Geometry
Public Class MeasuringLinesExercise
    Inherits Exercise

    Private Line As New XLine
    ''' <summary>
    ''' The value set constructor replaces this with the shared instance; the parameterless
    ''' constructor keeps a fresh default.
    ''' </summary>
    Private ValueSet As New MeasuringLinesValueSet
    Private SolutionDisplay As New XFractionLabel

    Public Sub New()

    End Sub

    Public Sub New(ByVal valueSet As MeasuringLinesValueSet)
        Me.ValueSet = valueSet
        Me.UpdateFraction()
    End Sub

    ''' <summary>
    ''' Copies the solution's numerator, denominator and whole number into the label. It must run
    ''' again whenever the solution changes, as Edit does.
    ''' </summary>
    Private Sub UpdateFraction()
        Me.SolutionDisplay.SetValues(CType(Me.ValueSet.Solution.Numerator, Decimal), _
                                     CType(Me.ValueSet.Solution.Denominator, Decimal), _
                                     CType(Me.ValueSet.Solution.CardinalNumber, Decimal))
    End Sub

    Public Overrides Sub CreateStructure()
    End Sub
    Public Sub RefreshStructureFormat(ByVal font As Font, ByVal reducedFont As Font, ByVal color As Color, ByVal keyColor As Color)
        If font Is Nothing Then font = FontUtilities.GetSafeWorksheetFont("Arial", 12.0!, FontStyle.Regular)
        ' Both colour arguments are the key colour, because the label appears only on the answer
        ' key.
        Me.SolutionDisplay.Update(font, reducedFont, keyColor, keyColor)
        Me.SolutionDisplay.Unit.Text = Me.ValueSet.Unit
        Me.Line.Color = color
    End Sub

    Public Overrides Sub CalculateDimensions()
        Me.SolutionDisplay.CalculateDimensions()

        'Innerwidth -- Always the entire width of the exercise without the number.
        'Outer width -- The innerwidth + the Exercise Number
        Me.CalculateInnerWidth()
        'InnerHeight -- The largest thing in the vertical stack (For our structure, If the ext was there, it would be the largest component)
        Me.CalculateInnerHeight()

    End Sub


    Private Sub CalculateInnerWidth()
        Dim w As Integer = 0
        ' The width equals the line itself: LineLength 700 gives an InnerWidth of 700 and an
        ' OuterWidth of 700 plus the numbering area.
        w += ValueSet.LineLength
        Me.InnerWidth = w
        Me.OuterWidth = w + Me.ExerciseNumberingAreaWidth
    End Sub

    Private Sub CalculateInnerHeight()
        ' The line sits directly under the label (see SetLocationTop), so its Width is added below
        ' the label's height.
        Me.InnerHeight = Me.SolutionDisplay.Height + Me.Line.Width
    End Sub

    Public Overrides Sub SetLocationLeft(ByVal left As Integer, ByVal columnWidth As Integer)
        MyBase.SetLocationLeft(left, columnWidth)

        ' The label and the line both start just after the numbering area, and X2 - X1 equals
        ' LineLength, matching InnerWidth.
        Dim newLeft As Integer = left + ExerciseNumberingAreaWidth
        Me.SolutionDisplay.SetHorizontalLeft(newLeft)
        Me.Line.X1 = newLeft
        Me.Line.X2 = Me.Line.X1 + Me.ValueSet.LineLength
    End Sub

    Public Overrides Sub SetLocationTop(ByVal top As Integer)
        MyBase.SetLocationTop(top)
        Me.SolutionDisplay.SetLocationTop(top)
        ' Places the line at the label's bottom edge and keeps it horizontal.
        Me.Line.Y1 = Me.SolutionDisplay.Top + Me.SolutionDisplay.Height
        Me.Line.Y2 = Me.Line.Y1
    End Sub

    Public Overrides Sub ApplyKeyColorChange(ByVal keyColor As Color)
        Me.SolutionDisplay.SetColor(keyColor)
    End Sub

    ''' <summary>
    ''' Shows the editor with the current raw length. On OK with non-empty text, it stores the new
    ''' length, recalculates the solution and label, and returns True; empty text or Cancel returns
    ''' False. Using disposes the form on every path.
    ''' </summary>
    Public Overrides Function Edit() As Boolean
        Using form As New MeasuringLinesEditor
        form.GroupBox1.Text = Me.ExerciseNumber.Text
        form.TextBox1.Text = Me.ValueSet.RawLineLength
        Dim result As DialogResult = form.ShowDialog
        If result.Equals(DialogResult.OK) Then
            If form.TextBox1.Text = String.Empty Then Exit Function
            ' The editor's FormClosing check has already required text that parses as an integer
            ' from 25 to 1300.
            Me.ValueSet.RawLineLength = CType(form.TextBox1.Text, Integer)
            Me.ValueSet.CalculateSolution()
            Me.UpdateFraction()
            Return True
        End If
        End Using
    End Function

    Public Overrides Function AcquireFormattedSolution() As String
        Return Me.ValueSet.Solution.ToString
    End Function

    Public Overrides Sub ApplyFontColorChange(ByVal newColor As System.Drawing.Color)
        Me.Line.Color = newColor
    End Sub

    Public Overrides Sub AdjustLocationLeft(ByVal leftAdjustment As Integer)
        MyBase.AdjustLocationLeft(leftAdjustment)
        Me.SolutionDisplay.AdjustLocationLeft(leftAdjustment)
        Me.Line.X1 += leftAdjustment
        Me.Line.X2 += leftAdjustment

    End Sub

    Public Overrides Sub AdjustLocationTop(ByVal topAdjustment As Integer)
        MyBase.AdjustLocationTop(topAdjustment)
        Me.SolutionDisplay.AdjustLocationTop(topAdjustment)
        Me.Line.Y1 += topAdjustment
        Me.Line.Y2 += topAdjustment
    End Sub

    Public Overrides Function Clone() As Object
        ' Gives the copy its own label, line, number and value set, so a cloned exercise no longer
        ' shares data with the set's list. Shuffle therefore rebuilds exercises after cloning.
        Dim myClone As MeasuringLinesExercise = CType(MyBase.MemberwiseClone, MeasuringLinesExercise)
        myClone.SolutionDisplay = CType(Me.SolutionDisplay.Clone, XFractionLabel)
        myClone.ValueSet = CType(Me.ValueSet.Clone, MeasuringLinesValueSet)
        myClone.Line = CType(Me.Line.Clone, XLine)
        myClone.ExerciseNumber = CType(Me.ExerciseNumber.Clone, XLabel)
        Return myClone
    End Function


    Public Overrides Sub Draw(ByVal graphics As System.Drawing.Graphics, ByVal offsetLeft As Integer, ByVal offsetTop As Integer, ByVal zoom As Single, ByVal myStringFormat As System.Drawing.StringFormat, ByVal drawKey As Boolean)

        'Exercise Number
        Me.ExerciseNumber.Draw(graphics, offsetLeft, offsetTop, zoom, myStringFormat, drawKey)

        'Exercise Display
        If drawKey Then Me.SolutionDisplay.Draw(graphics, offsetLeft, offsetTop, zoom, myStringFormat, drawKey)

        'Line
        Me.Line.Draw(graphics, offsetLeft, offsetTop, zoom)

    End Sub

    Public Overrides Function WriteXml(ByVal writer As System.Xml.XmlTextWriter) As System.Xml.XmlTextWriter
        Return Nothing
    End Function

End Class
End Namespace
