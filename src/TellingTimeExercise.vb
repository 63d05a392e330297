Imports ZallaLor.MathResourceStudio5.Enumerations
Imports ZallaLor.MathResourceStudio5.Items
Imports ZallaLor.MathResourceStudio5.Components

''' <summary>
''' Exercise showing one time on an analog and a digital clock; the value set decides which
''' clock is active, and which face and display format are used.
''' </summary>
Public Class TellingTimeExercise
    Inherits Exercise

#Region "   Class Level Declarations    "

    'public properties
    Public Property AnalogClock As AnalogClock
    Public Property DigitalClock As DigitalClock
    Friend Property ValueSet As TellingTimeValueSet

#End Region

#Region "   Initialization  "

    ''' <summary>
    ''' Starts with an empty value set so ValueSet is never Nothing when CreateStructure reads
    ''' it.
    ''' </summary>
    Public Sub New()
        _valueSet = New TellingTimeValueSet
    End Sub

    Public Sub New(valueSet As TellingTimeValueSet)
        _valueSet = New TellingTimeValueSet
        ' The given set is kept by reference, so changes made through this exercise are also
        ' seen by whoever passed it in.
        Me.ValueSet = valueSet
    End Sub

#End Region

#Region "   Create Exercise Structure   "

    ''' <summary>
    ''' Rebuilds both clocks from the current hour and minutes, replacing any earlier clock
    ''' objects, so RefreshStructureFormat has to run after this.
    ''' </summary>
    Public Overrides Sub CreateStructure()

        'create telling time in analog
        AnalogClock = New AnalogClock(ValueSet.Minutes, ValueSet.Hour)
        'create telling time in digital
        DigitalClock = New DigitalClock(ValueSet.Minutes, ValueSet.Hour)

    End Sub

#End Region

#Region "   Refresh Exercise Structure Format   "

    ''' <summary>
    ''' Needs CreateStructure to have run first, since both clocks are used here without a
    ''' Nothing check.
    ''' </summary>
    Public Sub RefreshStructureFormat(font As Font, ByVal color As Color, ByVal keyColor As Color)

        'validate font
        If font Is Nothing = True Then font = FontUtilities.GetFullStyleSansSerifFont(12)

        'set active clocks
        If ValueSet.Conversion = 0 Then          'if converting from digital to analog
            ' Conversion 0 means digital to analog, so only the digital clock is active; any
            ' other value makes only the analog clock active.
            AnalogClock.Active = False
            DigitalClock.Active = True
        Else                                    'if converting from analog to digital
            AnalogClock.Active = True
            DigitalClock.Active = False
        End If

        'analog clock -----------------------------------------------------------
        AnalogClock.Font = font
        AnalogClock.Color = color
        AnalogClock.KeyColor = keyColor
        AnalogClock.ClockType = ValueSet.ClockType
        AnalogClock.ClockFace = ValueSet.ClockFace
        AnalogClock.Refresh()

        'digital clock ----------------------------------------------------------
        DigitalClock.Font = font
        DigitalClock.Color = color
        DigitalClock.KeyColor = keyColor
        DigitalClock.ClockType = ValueSet.ClockType
        DigitalClock.Format24Hour = ValueSet.Format24Hour
        DigitalClock.Refresh()

    End Sub

#End Region

#Region "   Calculate Dimensions    "

    Public Overrides Sub CalculateDimensions()

        'calculate non-static dimensions
        CalculateInnerWidth()
        CalculateInnerHeight()

    End Sub

    Private Sub CalculateInnerWidth()

        'variable declaration
        Dim width As Integer

        'calculate inner width
        'clock diameter
        width = width + AnalogClock.Diameter

        'set and calculate outer width
        InnerWidth = width
        ' Only the analog diameter counts toward the width; the digital clock's width is not
        ' added. Example: a diameter of 140 with a 30 wide numbering area gives an outer width
        ' of 170.
        OuterWidth = width + ExerciseNumberingAreaWidth

    End Sub

    ''' <summary>
    ''' The 6 is the gap between the two clocks and must match the gap in SetLocationTop.
    ''' Example: a 140 diameter and a 30 high digital clock give 176.
    ''' </summary>
    Private Sub CalculateInnerHeight()

        'calculate inner height
        InnerHeight = AnalogClock.Diameter + 6 + DigitalClock.Height

    End Sub

#End Region

#Region "   Set Location    "

    Public Overrides Sub SetLocationLeft(left As Integer, columnWidth As Integer)

        'set base class location
        MyBase.SetLocationLeft(left, columnWidth)

        'set analog clock location
        AnalogClock.Left = left + ExerciseNumberingAreaWidth

        'set digital clock location
        DigitalClock.Left = left + ExerciseNumberingAreaWidth

    End Sub

    ''' <summary>
    ''' The digital clock sits under the analog one, 6 units below its diameter, the same gap
    ''' CalculateInnerHeight counts.
    ''' </summary>
    Public Overrides Sub SetLocationTop(top As Integer)

        'set base class location
        MyBase.SetLocationTop(top)

        'set analog clock location
        AnalogClock.Top = top

        'set digital clock location
        DigitalClock.Top = top + AnalogClock.Diameter + 6

    End Sub

#End Region

#Region "   Key Color Change    "

    Public Overrides Sub ApplyKeyColorChange(keyColor As Color)

        'refresh analog clock
        AnalogClock.KeyColor = keyColor

        'refresh digital clock
        DigitalClock.KeyColor = keyColor

    End Sub

#End Region

#Region "   Edit    "

    ''' <summary>
    ''' Returns True only when the dialog is confirmed with an hour entered; cancelling or an
    ''' empty hour box leaves the value set unchanged and returns False.
    ''' </summary>
    Public Overrides Function Edit() As Boolean

        'variable declaration
        Dim editorResult As DialogResult

        'make new tellingTimeEditor
        Using _tellingTimeEditor As New TellingTimeEditor()

        'set editor property - Hours
        _tellingTimeEditor.GroupBox1.Text = Me.ExerciseNumber.Text
        _tellingTimeEditor.TextBox1.Text = CStr(ValueSet.Hour)
        _tellingTimeEditor.TextBox2.Text = CStr(ValueSet.Minutes)

        'show editor
        editorResult = _tellingTimeEditor.ShowDialog()

        'if OK
        If editorResult = DialogResult.OK Then

            'check values
            If _tellingTimeEditor.TextBox1.Text = String.Empty Then Exit Function

            'set values
            ValueSet.Hour = CInt(_tellingTimeEditor.TextBox1.Text)
            ' Both clocks are then updated in place rather than rebuilt, so their position and
            ' formatting are kept.
            ValueSet.Minutes = CInt(_tellingTimeEditor.TextBox2.Text)

            'update
            AnalogClock.Update(ValueSet.Minutes, ValueSet.Hour)
            DigitalClock.Update(ValueSet.Minutes, ValueSet.Hour)
            Return True

        End If
        End Using

    End Function

#End Region

#Region "   Font Color Change   "

    Public Overrides Sub ApplyFontColorChange(newColor As Color)

        'change analog clock color
        AnalogClock.Color = newColor

        'change digital clock color
        DigitalClock.Color = newColor

    End Sub

#End Region

#Region "   Location Adjustments    "

    Public Overrides Sub AdjustLocationLeft(leftAdjustment As Integer)

        'adjust message
        MyBase.AdjustLocationLeft(leftAdjustment)

        'adjust analog clock
        AnalogClock.Left += leftAdjustment

        'adjust digital clock
        DigitalClock.Left += leftAdjustment

    End Sub

    Public Overrides Sub AdjustLocationTop(topAdjustment As Integer)

        'adjust message
        MyBase.AdjustLocationTop(topAdjustment)

        'adjust analog clock
        AnalogClock.Top += topAdjustment

        'adjust digital clock
        DigitalClock.Top += topAdjustment

    End Sub

#End Region

#Region "   Clone   "

    ''' <summary>
    ''' MemberwiseClone copies only references, so the value set, both clocks and the exercise
    ''' number are cloned one by one; otherwise copy and original would share and change the
    ''' same objects.
    ''' </summary>
    Public Overloads Overrides Function Clone() As Object

        'variable declaration
        Dim te As TellingTimeExercise

        'create instance of object
        te = MyBase.MemberwiseClone

        'clone ValueSet
        te.ValueSet = ValueSet.Clone

        'clone analog clock
        te.AnalogClock = Me.AnalogClock.Clone

        'clone digital clock
        te.DigitalClock = DigitalClock.Clone

        'set clone exerciseNumber
        te.ExerciseNumber = ExerciseNumber.Clone

        Return te

    End Function

#End Region

#Region "   Draw    "

    Public Overrides Sub Draw(ByVal graphics As System.Drawing.Graphics, ByVal offsetLeft As Integer, ByVal offsetTop As Integer, zoom As Single, ByVal myStringFormat As StringFormat, ByVal drawKey As Boolean)

        'draw exerciseNumber
        ExerciseNumber.Draw(graphics, offsetLeft, offsetTop, zoom, myStringFormat, drawKey)

        'draw clocks here:
        'draw active analog clock
        If AnalogClock.Active Then
            ' The active clock is always drawn without its key; only the inactive clock
            ' receives the drawKey flag.
            AnalogClock.Draw(graphics, zoom, offsetLeft, offsetTop, myStringFormat, False)
        Else
            AnalogClock.Draw(graphics, zoom, offsetLeft, offsetTop, myStringFormat, drawKey)
        End If

        'draw active digital clock
        If DigitalClock.Active Then
            DigitalClock.Draw(graphics, zoom, offsetLeft, offsetTop, myStringFormat, False)
        Else
            DigitalClock.Draw(graphics, zoom, offsetLeft, offsetTop, myStringFormat, drawKey)
        End If

    End Sub

#End Region

#Region "   XML Writing Methods "

    Public Overrides Function WriteXml(writer As System.Xml.XmlTextWriter) As System.Xml.XmlTextWriter

    End Function

#End Region

#Region "    Dispose    "

    Private disposedValue As Boolean

    Protected Overrides Sub Dispose(disposing As Boolean)
        Try
            If Not Me.disposedValue Then
                If disposing Then
                    _analogClock.Dispose()
                End If
            End If
            Me.disposedValue = True
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

#End Region


End Class
