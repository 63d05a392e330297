' Lays out one worksheet exercise: two analog clocks side by side, with a question label beneath
' them. The first clock shows the start time and the second shows the result time, both taken from
' a TimePassagesValueSet. CreateStructure must run first, because every other method dereferences
' the two clocks. Next, SetClockDiameter sizes the clocks and RefreshStructureFormat styles them
' and fills the label. CalculateDimensions and the SetLocation methods then read those diameters.
' Edit changes the value set through a modal dialog and pushes the recomputed times back into both
' clocks.
Imports ZallaLor.MathResourceStudio5.Components
Imports ZallaLor.MathResourceStudio5.Items
Public Class TimePassagesExercise
    Inherits Exercise


#Region "Class Level Declarations"
    Private m_analogClock1 As AnalogClock
    Private m_analogClock2 As AnalogClock
    Private m_questionLabel As New XLabel
    ''' <summary>
    ''' Replaced by the constructor argument when one is given. That keeps the caller's instance, so
    ''' changes made in Edit are visible through the caller's reference.
    ''' </summary>
    Private m_valueSet As New TimePassagesValueSet
    Private disposedValue As Boolean       'To detect redundant calls
#End Region

#Region "Constructors"
    Public Sub New()
    End Sub
    Public Sub New(ByVal valueSet As TimePassagesValueSet)
        m_valueSet = valueSet
    End Sub
#End Region

#Region "Public Methods"
    Public Overrides Sub CreateStructure()
        ' AnalogClock takes minutes before hours. Each clock is built from the value set's current
        ' contents.
        m_analogClock1 = New AnalogClock(m_valueSet.CurrentMinutes, m_valueSet.CurrentHours)
        m_analogClock2 = New AnalogClock(m_valueSet.ResultMinutes, m_valueSet.ResultHours)
    End Sub

    Public Sub RefreshStructureFormat(ByVal font As Font, ByVal color As Color, ByVal keyColor As Color)
        ' A missing font falls back to a 12-point sans-serif font, which the clocks and the label
        ' then share.
        If font Is Nothing Then font = FontUtilities.GetFullStyleSansSerifFont(12.0F)

        ' Analog Clock 1
        m_analogClock1.Font = font
        m_analogClock1.Color = color
        m_analogClock1.KeyColor = keyColor
        m_analogClock1.ClockType = TimeClockEnumeration.Hour12
        m_analogClock1.ClockFace = m_valueSet.ClockFace
        m_analogClock1.Active = True
        m_analogClock1.Refresh()

        ' Analog Clock 2
        m_analogClock2.Font = font
        m_analogClock2.Color = color
        m_analogClock2.KeyColor = keyColor
        m_analogClock2.ClockType = TimeClockEnumeration.Hour12
        m_analogClock2.ClockFace = m_valueSet.ClockFace
        ' Only the first clock is marked active, so the two clocks can differ in this setting
        ' while sharing every other format value.
        m_analogClock2.Active = False
        m_analogClock2.Refresh()

        ' Question Label
        m_questionLabel.Alignment = StringAlignment.Near
        m_questionLabel.Text = m_valueSet.Question
        m_questionLabel.Font = font
        ' Runs after Text and Font are set, because the measurement depends on both.
        ' CalculateDimensions later overwrites the width.
        m_questionLabel.CalculateDimensions()
        m_questionLabel.Color = color
    End Sub

    Public Overrides Sub CalculateDimensions()
        ' The label spans both diameters plus a 2-unit gap. For example, two 100-unit clocks give
        ' a label 202 wide. The label's height is then measured for that width.
        m_questionLabel.Width = m_analogClock1.Diameter + 2 + m_analogClock2.Diameter
        m_questionLabel.CalculateHeight()

        ' Width and height come after the label is sized, because both read the label's
        ' dimensions.
        CalculateInnerWidth()
        CalculateInnerHeight()
    End Sub

    Private Sub CalculateInnerWidth()
        Dim myInnerWidth As Integer

        ' Arrange the two clocks horizontally.
        myInnerWidth += m_analogClock1.Diameter + 4 + m_analogClock2.Diameter

        ' Compare the combined clocks with the question.
        If myInnerWidth < m_questionLabel.Width Then myInnerWidth = m_questionLabel.Width

        ' With 100-unit clocks the clock row is 100 + 4 + 100 = 204. That beats the 202 label, so
        ' InnerWidth is 204, and OuterWidth adds the numbering column to it.
        InnerWidth = myInnerWidth
        OuterWidth = myInnerWidth + ExerciseNumberingAreaWidth
    End Sub

    Private Sub CalculateInnerHeight()
        ' Only the first clock's diameter is counted. SetClockDiameter gives both clocks the same
        ' value.
        InnerHeight = m_analogClock1.Diameter + 2 + m_questionLabel.Height
    End Sub

    Public Sub SetClockDiameter(ByVal diameter As Integer)
        ' Must be called before CalculateDimensions and the SetLocation methods, which all read
        ' Diameter.
        m_analogClock1.Diameter = diameter
        m_analogClock2.Diameter = diameter
    End Sub

    Public Overrides Sub SetLocationLeft(left As Integer, columnWidth As Integer)
        MyBase.SetLocationLeft(left, columnWidth)

        ' Explicitly set the location of clocks and question label horizontally.
        m_analogClock1.Left = left + ExerciseNumberingAreaWidth
        ' Starts the second clock 4 units past the first clock's right edge, the same gap
        ' CalculateInnerWidth allows for.
        m_analogClock2.Left = left + ExerciseNumberingAreaWidth + 4 + m_analogClock1.Diameter
        m_questionLabel.Left = left + ExerciseNumberingAreaWidth
    End Sub

    Public Overrides Sub SetLocationTop(top As Integer)
        MyBase.SetLocationTop(top)
        ' Explicitly set the location of clocks and question label vertically.
        m_analogClock1.Top = top
        m_analogClock2.Top = top
        ' Places the label 2 units below the bottom of the clocks, matching the 2 added in
        ' CalculateInnerHeight.
        m_questionLabel.Top = top + m_analogClock1.Diameter + 2
    End Sub

    Public Overrides Sub ApplyKeyColorChange(keyColor As Color)
        ' Only the second clock takes the new key colour. The first clock and the label keep
        ' theirs.
        m_analogClock2.KeyColor = keyColor
    End Sub

    Public Overrides Function Edit() As Boolean
        Dim myResult As Boolean
        Dim myEditor As New TimePassagesEditor

        ' Load existing values into the editor form.
        myEditor.GroupBox1.Text = ExerciseNumber.Text
        ' NumericUpDown throws when given a value outside its range: hours 0 to 23, start minutes
        ' 0 to 59, elapsed minutes 0 to 60.
        myEditor.NumericUpDown1.Value = m_valueSet.CurrentHours
        myEditor.NumericUpDown2.Value = m_valueSet.CurrentMinutes
        ' These two boxes hold the elapsed hours and minutes, not a second clock time.
        myEditor.NumericUpDown3.Value = m_valueSet.NextHours
        myEditor.NumericUpDown4.Value = m_valueSet.NextMinutes

        ' ShowDialog blocks until the user closes the form.
        Dim myDialogResult As DialogResult = myEditor.ShowDialog

        ' Save new values into data variables if Ok is pushed.
        If myDialogResult = DialogResult.OK Then
            m_valueSet.CurrentHours = CInt(myEditor.NumericUpDown1.Value)
            m_valueSet.CurrentMinutes = CInt(myEditor.NumericUpDown2.Value)
            m_valueSet.NextHours = CInt(myEditor.NumericUpDown3.Value)
            m_valueSet.NextMinutes = CInt(myEditor.NumericUpDown4.Value)
            ' Recomputes ResultHours and ResultMinutes before the second clock reads them on the
            ' next lines.
            m_valueSet.CalculateSolution()
            m_analogClock1.Update(m_valueSet.CurrentMinutes, m_valueSet.CurrentHours)
            m_analogClock2.Update(m_valueSet.ResultMinutes, m_valueSet.ResultHours)
            myResult = True
        End If

        ' Runs on both OK and Cancel, because a form shown with ShowDialog is not disposed on
        ' close.
        myEditor.Dispose()

        ' False unless the user pressed OK.
        Return myResult

    End Function

    Public Overrides Sub ApplyFontColorChange(newColor As Color)
        m_analogClock1.Color = newColor
        m_analogClock2.Color = newColor
        m_questionLabel.Color = newColor
    End Sub

    Public Overrides Sub AdjustLocationLeft(leftAdjustment As Integer)
        MyBase.AdjustLocationLeft(leftAdjustment)
        m_analogClock1.Left += leftAdjustment
        m_analogClock2.Left += leftAdjustment
        m_questionLabel.Left += leftAdjustment
    End Sub

    Public Overrides Sub AdjustLocationTop(topAdjustment As Integer)
        MyBase.AdjustLocationTop(topAdjustment)
        m_analogClock1.Top += topAdjustment
        m_analogClock2.Top += topAdjustment
        m_questionLabel.Top += topAdjustment
    End Sub

    Public Overrides Function Clone() As Object
        ' MemberwiseClone copies only references. The following lines give the copy its own value
        ' set, clocks and labels, so editing one exercise cannot change the other.
        Dim newItem As TimePassagesExercise = CType(MemberwiseClone(), TimePassagesExercise)
        newItem.m_valueSet = CType(m_valueSet.Clone, TimePassagesValueSet)
        newItem.m_analogClock1 = CType(m_analogClock1.Clone, AnalogClock)
        newItem.m_analogClock2 = CType(m_analogClock2.Clone, AnalogClock)
        newItem.m_questionLabel = CType(m_questionLabel.Clone, XLabel)
        newItem.ExerciseNumber = CType(ExerciseNumber.Clone, XLabel)
        Return newItem
    End Function

    Public Overrides Sub Draw(graphics As System.Drawing.Graphics, offsetLeft As Integer, offsetTop As Integer, zoom As Single, myStringFormat As System.Drawing.StringFormat, drawKey As Boolean)
        ExerciseNumber.Draw(graphics, offsetLeft, offsetTop, zoom, myStringFormat, drawKey)
        ' The first clock always gets False for the key flag, and only the second clock follows
        ' drawKey. Clocks take zoom before the offsets, whereas labels take it after.
        m_analogClock1.Draw(graphics, zoom, offsetLeft, offsetTop, myStringFormat, False)
        m_analogClock2.Draw(graphics, zoom, offsetLeft, offsetTop, myStringFormat, drawKey)
        m_questionLabel.Draw(graphics, offsetLeft, offsetTop, zoom, myStringFormat, drawKey)
    End Sub

    Public Overrides Function WriteXml(writer As System.Xml.XmlTextWriter) As System.Xml.XmlTextWriter
        Return Nothing
    End Function

#End Region

#Region "IDisposable Support"
    ' IDisposable
    Protected Overrides Sub Dispose(disposing As Boolean)
        Try
            ' The flag makes a repeated call skip the clock disposal. The Finally block still lets
            ' the base class dispose even if a clock throws.
            If Not Me.disposedValue Then
                If disposing Then
                    m_analogClock1.Dispose()
                    m_analogClock2.Dispose()
                End If
            End If
            Me.disposedValue = True
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

#End Region

End Class
