' Builds one printable exercise: a fraction grid, an equals sign, a fraction label and an answer
' line, all driven by a FractionGridsValueSet that holds the fraction, its solution form, a task
' number and a lowest-terms flag. The exercise loads the value set's ReducedFraction into the
' label, CreateStructure adds the equals label and answer line, and RefreshStructureFormat styles
' them and builds the grid according to Task. CalculateDimensions, then SetLocationLeft and
' SetLocationTop, place the parts left to right inside the column, and Draw renders them, showing
' or hiding the label by task and key mode. Edit replaces the fraction through a dialog and
' rederives the solution, while the value set saves task, numerator and denominator as XML
' attributes and reads them back in that order.
Imports System.Drawing
Imports ZallaLor.MathResourceStudio5.Components

Namespace Fractions

  Public Class FractionGridsExercise
    Inherits Items.Exercise

    ''' <summary>
    ''' Holds the "equals" label added by CreateStructure; later methods look it up by that key, so
    ''' CreateStructure must run before formatting, sizing or placement.
    ''' </summary>
    Private m_labels As New XLabelCollection()
    ''' <summary>
    ''' Holds the "answerLine" line, looked up by key the same way as the equals label.
    ''' </summary>
    Private m_lines As New XLineCollection()
    Private m_fractionLabel As New XFractionLabel()
    Private m_grid As New FractionGrid()
    Private _valueSet As New FractionGridsValueSet()

    Friend Property ValueSet() As FractionGridsValueSet
      Get
        Return _valueSet
      End Get
      Set(ByVal value As FractionGridsValueSet)
        _valueSet = value
      End Set
    End Property

    ''' <summary>
    ''' UpdateValues throws ArgumentNullException if ReducedFraction is Nothing, so the value set
    ''' needs its solution calculated before it is passed in.
    ''' </summary>
    Public Sub New(ByVal valueSet As FractionGridsValueSet)
      Me.ValueSet = valueSet
      UpdateValues(valueSet.ReducedFraction)
    End Sub

#Region " Structures and Formatting "

    Public Overrides Sub CreateStructure()

      m_lines.Clear()
      m_labels.Clear()

      Dim lblEquals As New XLabel()
      m_labels.Add(lblEquals, "equals")

      Dim answerLine As New XLine()
      m_lines.Add(answerLine, "answerLine")

    End Sub

    ''' <summary>
    ''' Task 0 shows the label only in key colors and builds the grid with False and the shading
    ''' color; task 1 uses the normal color for the label and builds the grid with True and the key
    ''' color. With any other task value the grid is not created here.
    ''' </summary>
    Public Sub RefreshStructureFormat(ByVal font As Font, ByVal reducedFont As Font, ByVal color As Color, ByVal keyColor As Color, ByVal shadingColor As Color)

      Select Case ValueSet.Task
        Case 0 'identify fraction
          m_fractionLabel.Update(font, reducedFont, keyColor, keyColor)
          m_grid.Create(ValueSet.Fraction, False, shadingColor, keyColor, font.Size)
        Case 1 'identify label
          m_fractionLabel.Update(font, reducedFont, color, keyColor)
          m_grid.Create(ValueSet.Fraction, True, keyColor, keyColor, font.Size)
      End Select

      m_labels("equals").Text = My.Resources.SymbolEquivalent
      m_labels("equals").Font = font
      m_labels("equals").Alignment = StringAlignment.Center
      m_labels("equals").Color = color

      For Each line As XLine In m_lines
        line.Color = color
      Next

    End Sub

    ''' <summary>
    ''' Rejects Nothing, then copies numerator, denominator and cardinal number into the label and
    ''' marks it as key content.
    ''' </summary>
    Public Sub UpdateValues(ByVal fraction As Fraction)

      If fraction Is Nothing Then
        Throw New ArgumentNullException("fraction")
      End If

      Dim numerator As Integer = fraction.Numerator
      Dim denominator As Integer = fraction.Denominator
      Dim cardinalNumber As Integer = fraction.CardinalNumber

      m_fractionLabel.SetValues(numerator, denominator, cardinalNumber)
      m_fractionLabel.IsKey = True

    End Sub

#End Region 'Structures and Formatting ***************************************************************************************

#Region " Dimension and Placement "

    ''' <summary>
    ''' The label and equals sizes must be known before the width and height sums that read them.
    ''' </summary>
    Public Overrides Sub CalculateDimensions()

      m_fractionLabel.CalculateDimensions()

      For Each label As XLabel In m_labels
        label.CalculateDimensions()
      Next

      CalculateInnerWidthHorizontal()
      CalculateInnerHeightHorizontal()

    End Sub

    ''' <summary>
    ''' Sums three 2-unit gaps with the label, equals and grid widths; for label 20, equals 10 and
    ''' grid 60 this gives 2+20+2+10+2+60 = 96. The order differs from placement, but the total
    ''' matches the space SetLocationLeftIdentifyFraction uses.
    ''' </summary>
    Private Sub CalculateInnerWidthHorizontal()

      Dim m_innerWidth As Integer
      m_innerWidth += 2
      m_innerWidth += m_fractionLabel.Width
      m_innerWidth += 2
      m_innerWidth += m_labels("equals").Width
      m_innerWidth += 2
      m_innerWidth += m_grid.Width

      MyBase.InnerWidth = m_innerWidth
      MyBase.OuterWidth = m_innerWidth + MyBase.ExerciseNumberingAreaWidth

    End Sub
    ''' <summary>
    ''' The row is as tall as the taller of the label and grid; on a tie the grid height is used,
    ''' which is the same value.
    ''' </summary>
    Private Sub CalculateInnerHeightHorizontal()

      'find the height of the tallest cell for this row
      If m_fractionLabel.Height > m_grid.Height Then
        MyBase.InnerHeight = m_fractionLabel.Height
      Else
        MyBase.InnerHeight = m_grid.Height
      End If

    End Sub

    ''' <summary>
    ''' The content starts 2 units past the numbering area, matching the first gap in the width sum.
    ''' </summary>
    Public Overrides Sub SetLocationLeft(ByVal left As Integer, ByVal columnWidth As Integer)
      MyBase.SetLocationLeft(left, columnWidth)
      Dim incrementedLeft As Integer = left
      incrementedLeft += MyBase.ExerciseNumberingAreaWidth
      incrementedLeft += 2
      SetLocationLeftIdentifyFraction(incrementedLeft, columnWidth)
    End Sub
    ''' <summary>
    ''' Places the grid, equals sign and label left to right with 2-unit gaps; the answer line runs
    ''' from the label's left edge to the column's right edge, taken from the base Left set just
    ''' before.
    ''' </summary>
    Private Sub SetLocationLeftIdentifyFraction(ByVal incrementedLeft As Integer, ByVal columnWidth As Integer)
      m_grid.SetLocationLeft(incrementedLeft)
      incrementedLeft += m_grid.Width
      incrementedLeft += 2
      m_labels("equals").Left = incrementedLeft
      incrementedLeft += m_labels("equals").Width
      incrementedLeft += 2
      m_fractionLabel.SetHorizontalLeft(incrementedLeft)
      m_lines("answerLine").X1 = incrementedLeft
      m_lines("answerLine").X2 = MyBase.Left + columnWidth
    End Sub

    Public Overrides Sub SetLocationTop(ByVal top As Integer)
      'calls the base class setlocationtop to set the top property
      MyBase.SetLocationTop(top)
      m_fractionLabel.SetLocationTop(top)
      ' Centers the equals sign vertically on the label using integer division: top 100, label
      ' height 40 and equals height 16 give 100 + 20 - 8 = 112.
      Dim equalsTop As Integer = top + (m_fractionLabel.Height \ 2) - (m_labels("equals").Height \ 2)
      m_labels("equals").Top = equalsTop

      'tasks that don't rely on the answer x coordinates

      'grid
      m_grid.SetLocationTop(top)

      'line
      m_lines("answerLine").Y1 = m_fractionLabel.Top + m_fractionLabel.Height
      ' The answer line is horizontal, lying along the bottom of the fraction label.
      m_lines("answerLine").Y2 = m_fractionLabel.Top + m_fractionLabel.Height

    End Sub

    ''' <summary>
    ''' Shifts every part by the same amount so their relative layout stays as computed; both line
    ''' ends move so the line keeps its length.
    ''' </summary>
    Public Overrides Sub AdjustLocationLeft(ByVal leftAdjustment As Integer)
      MyBase.AdjustLocationLeft(leftAdjustment)
      m_grid.AdjustLocationLeft(leftAdjustment)
      m_fractionLabel.AdjustLocationLeft(leftAdjustment)

      For Each label As XLabel In m_labels
        label.Left += leftAdjustment
      Next

      For Each line As XLine In m_lines
        line.X1 += leftAdjustment
        line.X2 += leftAdjustment
      Next

    End Sub
    ''' <summary>
    ''' Same as the horizontal adjustment, applied to tops and both line Y values.
    ''' </summary>
    Public Overrides Sub AdjustLocationTop(ByVal topAdjustment As Integer)
      MyBase.AdjustLocationTop(topAdjustment)
      m_grid.AdjustLocationTop(topAdjustment)
      m_fractionLabel.AdjustLocationTop(topAdjustment)

      For Each label As XLabel In m_labels
        label.Top += topAdjustment
      Next

      For Each line As XLine In m_lines
        line.Y1 += topAdjustment
        line.Y2 += topAdjustment
      Next

    End Sub

#End Region 'Dimension and Placement *****************************************************************************************

    ''' <summary>
    ''' The grid keeps its colors here; only the label, equals sign and lines are recolored.
    ''' </summary>
    Public Overrides Sub ApplyFontColorChange(ByVal newColor As System.Drawing.Color)

      m_fractionLabel.SetColor(newColor)
      m_labels("equals").Color = newColor

      For Each line As XLine In m_lines
        line.Color = newColor
      Next

    End Sub

    Public Overrides Sub SetAnswerLineVisibility(ByVal visible As Boolean)

      m_lines("answerLine").Visible = visible

    End Sub

    ''' <summary>
    ''' Key color reaches the label and the grid, matching the parts that RefreshStructureFormat
    ''' colors with keyColor.
    ''' </summary>
    Public Overrides Sub ApplyKeyColorChange(ByVal keyColor As System.Drawing.Color)
      m_fractionLabel.KeyColor = keyColor
      m_grid.SetKeyColor(keyColor)
    End Sub

    Public Overrides Sub Draw(ByVal graphics As System.Drawing.Graphics, ByVal offsetLeft As Integer, ByVal offsetTop As Integer, ByVal zoom As Single, ByVal myStringFormat As System.Drawing.StringFormat, ByVal drawKey As Boolean)

      ExerciseNumber.Draw(graphics, offsetLeft, offsetTop, zoom, myStringFormat, drawKey)

      'label
      Select Case ValueSet.Task
        Case 0 'identify fraction
          If drawKey Then
            m_fractionLabel.Draw(graphics, offsetLeft, offsetTop, zoom, myStringFormat, True) 'always drawKey here
          End If
        Case 1 'identify label
          m_fractionLabel.Draw(graphics, offsetLeft, offsetTop, zoom, myStringFormat, False) 'never drawKey here
      End Select

      m_grid.Draw(graphics, offsetLeft, offsetTop, zoom, drawKey)

      For Each line As XLine In m_lines
        line.Draw(graphics, offsetLeft, offsetTop, zoom)
      Next

      m_labels("equals").Draw(graphics, offsetLeft, offsetTop, zoom, myStringFormat, drawKey)


    End Sub

    Public Overrides Function AcquireFormattedSolution() As String
      Return ValueSet.AcquireFormattedSolution()
    End Function

    ''' <summary>
    ''' Returns True only when the dialog ends with OK; then the fraction is replaced, the solution
    ''' rederived and the label refreshed from it. Any other result leaves the value set untouched.
    ''' </summary>
    Public Overrides Function Edit() As Boolean

      Dim hasChanged As Boolean

      Dim editor As New FractionGridsEditor()
      editor.GroupBox1.Text = Me.ExerciseNumber.Text
      editor.Setup(ValueSet.Fraction)
      Select Case editor.ShowDialog()
        Case DialogResult.OK
          ValueSet.Fraction = editor.AcquireEditedValues()
          ValueSet.CalculateSolution()
          UpdateValues(ValueSet.ReducedFraction)
          hasChanged = True
        Case Else
      End Select
      editor.Dispose()

      Return hasChanged

    End Function

    Public Overrides Function Clone() As Object

      ' MemberwiseClone shares references, so the value set and each drawing part are cloned to
      ' let the copy be edited or placed without changing the original.
      Dim myClone As FractionGridsExercise = DirectCast(MemberwiseClone(), FractionGridsExercise)
      myClone.ValueSet = DirectCast(ValueSet.Clone, FractionGridsValueSet)
      myClone.m_grid = DirectCast(m_grid.Clone, FractionGrid)
      myClone.m_fractionLabel = DirectCast(m_fractionLabel.Clone, XFractionLabel)
      myClone.m_labels = DirectCast(m_labels.Clone, XLabelCollection)
      myClone.m_lines = DirectCast(m_lines.Clone, XLineCollection)
      myClone.ExerciseNumber = DirectCast(ExerciseNumber.Clone(), XLabel)
      Return myClone

    End Function

    Public Overrides Function WriteXml(ByVal writer As System.Xml.XmlTextWriter) As System.Xml.XmlTextWriter

      Return Nothing

    End Function

  End Class

  ''' <summary>
  ''' Holds the exercise data: the fraction, the form shown as the solution, the task number and
  ''' whether the solution is reduced.
  ''' </summary>
  Public Class FractionGridsValueSet
    Implements ICloneable

    Public Property Fraction() As Fraction

    Public Property ReducedFraction() As Fraction

    Public Property Task() As Integer

    Public Property LowestTerms() As Boolean

    Public Sub New()
    End Sub

    ''' <summary>
    ''' With LowestTerms the solution is a reduced copy, leaving Fraction unchanged; otherwise
    ''' ReducedFraction is the same instance as Fraction, so later changes to one show in the other.
    ''' </summary>
    Public Sub CalculateSolution()
      If LowestTerms Then
        ReducedFraction = DirectCast(Fraction.Clone, Fraction)
        ReducedFraction.ToLowestTerms()
      Else
        ReducedFraction = Fraction
      End If
    End Sub
    ''' <summary>
    ''' Each branch returns the same text, so the task number does not change the solution string.
    ''' </summary>
    Public Function AcquireFormattedSolution() As String
      Select Case Task
        Case 0
          Return ReducedFraction.ToString()
        Case 1
          Return ReducedFraction.ToString()
        Case Else
          Return ReducedFraction.ToString()
      End Select
    End Function

#Region " Xml Serialization "

    ''' <summary>
    ''' Writes task, numerator and denominator in that order, which ReadXml depends on; LowestTerms
    ''' and ReducedFraction are not written. A Nothing writer is returned as is with nothing
    ''' written.
    ''' </summary>
    Public Function WriteXml(ByVal writer As System.Xml.XmlTextWriter) As System.Xml.XmlTextWriter

      If Not writer Is Nothing Then
        writer.WriteStartElement("valueSet")
        writer.WriteAttributeString("task", CStr(Task))
        writer.WriteAttributeString("numerator", CStr(Fraction.Numerator))
        writer.WriteAttributeString("denominator", CStr(Fraction.Denominator))
        writer.WriteEndElement()
      End If

      Return writer

    End Function

    ''' <summary>
    ''' Reads attributes by position, not by name, so they must appear as task, numerator,
    ''' denominator. Only Task and Fraction are set; ReducedFraction keeps its old value until
    ''' CalculateSolution runs.
    ''' </summary>
    Public Sub ReadXml(ByVal iterator As System.Xml.XPath.XPathNodeIterator)
      If Not iterator Is Nothing Then
        iterator.Current.MoveToFirstAttribute()
        Task = CType(iterator.Current.Value, Integer)
        iterator.Current.MoveToNextAttribute()
        Dim numerator As Integer = CType(iterator.Current.Value, Integer)
        iterator.Current.MoveToNextAttribute()
        Dim denominator As Integer = CType(iterator.Current.Value, Integer)
        Fraction = New Fraction(numerator, denominator, 0)
      End If
    End Sub

#End Region 'Xml Serialization ***********************************************************************************************

#Region " Cloning "

    ''' <summary>
    ''' Both fractions are cloned, so a value set whose ReducedFraction shares the Fraction instance
    ''' gets two separate objects in the copy.
    ''' </summary>
    Public Function Clone() As Object Implements System.ICloneable.Clone
      Dim myClone As FractionGridsValueSet = DirectCast(MemberwiseClone(), FractionGridsValueSet)
      myClone.Fraction = DirectCast(Fraction.Clone, Fraction)
      myClone.ReducedFraction = DirectCast(ReducedFraction.Clone(), Fraction)
      Return myClone
    End Function

#End Region 'Cloning *********************************************************************************************************

  End Class

End Namespace
