' Lays out and draws one circle drill: a wheel image with the target and operation symbol near its
' centre, ten input numbers on an inner ring and ten solutions on an outer ring. Numbers come from
' a CircleDrillValueSet. CreateStructure builds the ring labels, RefreshStructureFormat fills in
' their text, font and colours and measures them, CalculateDimensions sizes the exercise from
' Diameter, and SetLocationLeft then SetLocationTop place every label. Draw paints the image and
' labels at a zoom and scroll offset, and shows the outer ring only when the answer key is drawn.
Imports System.Drawing
Imports System.Drawing.Imaging
Imports System.Xml
Imports System.Xml.XPath
Imports ZallaLor.MathResourceStudio5.Components
Imports ZallaLor.MathResourceStudio5.Enumerations
Imports ZallaLor.MathResourceStudio5.Items

Namespace CircleDrills
Public Class CircleDrillExercise
    Inherits Exercise

    Public Sub New()
        MyBase.New()
    End Sub

    ''' <summary>
    ''' Keeps the given value set by reference. Only this constructor loads the wheel metafile that
    ''' Draw paints behind the numbers.
    ''' </summary>
    Public Sub New(ByVal valueSet As CircleDrillValueSet, ByVal operation As Int32)
        MyBase.New()
        m_valueSet = valueSet
        CircleDrillImage = Utilities.GetMetaImageFromAssembly("circledrill.wmf")
    End Sub

#Region "Privates"

    Private m_valueSet As New CircleDrillValueSet
    Private m_OperandLabel As New XLabel
    Private m_TargetLabel As New XLabel
    Private m_InnerLabels As New XLabelCollection ' Input values
    Private m_OuterLabels As New XLabelCollection ' Solutions

#End Region

#Region "Properties"
    Friend Property CircleDrillImage As Metafile
    ''' <summary>
    ''' Edge length in pixels of the square the wheel occupies. RefreshStructureFormat sets it, and
    ''' every sizing and placement step below reads it, so it stays zero until that method has run.
    ''' </summary>
    Friend Property Diameter As Integer
#End Region

    ''' <summary>
    ''' Builds exactly ten centred labels per ring, matching the ten angles that SetInnerLocations
    ''' assigns. Clearing first keeps repeated calls from growing the rings.
    ''' </summary>
    Public Overrides Sub CreateStructure()
        m_TargetLabel.Alignment = StringAlignment.Center
        m_OperandLabel.Alignment = StringAlignment.Center

        'Clear out the collection first 
        m_InnerLabels.Clear()
        ' Input numbers
        Dim iLabel As XLabel
        For i As Int32 = 0 To 9
            iLabel = New XLabel
            iLabel.Alignment = StringAlignment.Center
            m_InnerLabels.Add(iLabel)
        Next
        'Clear out the collection first 
        m_OuterLabels.Clear()
        'Solutions
        For i As Int32 = 0 To 9
            iLabel = New XLabel
            iLabel.Alignment = StringAlignment.Center
            m_OuterLabels.Add(iLabel)
        Next

    End Sub

    ''' <summary>
    ''' Must run after CreateStructure and before CalculateDimensions and the location calls,
    ''' because it sets Diameter and gives each label its text and measured size. A missing font
    ''' falls back to 12-point Arial through FontUtilities.
    ''' </summary>
    Public Sub RefreshStructureFormat(ByVal font As Font, ByVal color As Color, ByVal keyColor As Color, _
     ByVal diameter As Int32)
        If font Is Nothing Then
            font = FontUtilities.GetSafeWorksheetFont("Arial", 12.0F, FontStyle.Regular)
        End If
        Me.Diameter = diameter
        Me.Font = font
        Me.Color = color
        'Operator symbol
        Select Case m_valueSet.Operation
            Case 0
                m_OperandLabel.Text = My.Resources.SymbolAddition
            Case 1
                m_OperandLabel.Text = My.Resources.SymbolSubtraction
            Case 2
                m_OperandLabel.Text = My.Resources.SymbolMultiplication
            Case 3
                m_OperandLabel.Text = MyMath.Utilities.GetHorizontalDivisionFormat()
        End Select
        m_OperandLabel.Font = font
        m_OperandLabel.Color = color
        m_OperandLabel.KeyColor = keyColor
        m_OperandLabel.CalculateDimensions()

        'Target
        m_TargetLabel.Text = CStr(m_valueSet.Target)
        m_TargetLabel.Font = font
        m_TargetLabel.Color = color
        m_TargetLabel.KeyColor = keyColor
        m_TargetLabel.CalculateDimensions()

        'Inner labels
        Dim index As Int32
        For Each label As XLabel In m_InnerLabels
            label.Text = CStr(m_valueSet.AcquireValue(index))
            label.Font = font
            label.Color = color
            label.CalculateDimensions()
            index += 1
        Next
        'Outer labels
        index = 0
        For Each label As XLabel In m_OuterLabels
            label.Text = CStr(m_valueSet.AcquireSolution(index))
            label.Font = font
            ' Solutions take the key colour while the inputs above use the font colour, so the
            ' answer ring stands apart when the key is shown.
            label.Color = keyColor
            label.CalculateDimensions()
            index += 1
        Next

    End Sub

#Region "Dimension"

    ''' <summary>
    ''' The exercise box is the square wheel plus the numbering strip to its left. For example,
    ''' Diameter 200 with a 30-pixel numbering area gives InnerWidth 200, OuterWidth 230 and
    ''' InnerHeight 200.
    ''' </summary>
    Public Overrides Sub CalculateDimensions()
        CalculateInnerWidthHorizontal()
        CalculateInnerHeightHorizontal()
    End Sub

    Private Sub CalculateInnerWidthHorizontal()
        Dim width As Int32 = Diameter
        InnerWidth = width
        OuterWidth = width + ExerciseNumberingAreaWidth
    End Sub

    Private Sub CalculateInnerHeightHorizontal()
        InnerHeight = Diameter
    End Sub

    ''' <summary>
    ''' No separate answer label is laid out, so no width is reserved for one.
    ''' </summary>
    Public Overrides Function AcquireAnswerLabelWidth() As Int32
        Return 0
    End Function

#End Region

#Region "Location"

    Public Overrides Sub SetLocationLeft(ByVal left As Int32, ByVal columnWidth As Int32)
        MyBase.SetLocationLeft(left, columnWidth)
        ' Centres the target and operand horizontally on the wheel's middle. For example, left 10,
        ' numbering width 30, Diameter 200 and a 24-pixel label give 10 + 30 + 100 - 12 = 128.
        Dim x As Int32 = left + ExerciseNumberingAreaWidth
        m_TargetLabel.Left = x + Diameter \ 2 - m_TargetLabel.Width \ 2
        m_OperandLabel.Left = x + Diameter \ 2 - m_OperandLabel.Width \ 2
    End Sub

    Public Overrides Sub SetLocationTop(ByVal top As Int32)
        MyBase.SetLocationTop(top)
        Dim y As Int32 = top
        'Target and Operand
        'If exercise type is subtraction, position an answer right away if needed
        If m_valueSet.Operation = ProblemOperation.Subtraction AndAlso _
         m_valueSet.SubractionDirection = ProblemSubtractionDirection.SmallerToBigger Then
            ' For smaller-to-bigger subtraction and for division, the operand sits mostly above
            ' the centre line and the target just below it. For example, top 0, Diameter 200 and
            ' labels 20 high give an operand top of 82 and a target top of 98.
            m_OperandLabel.Top = CType(y + Diameter \ 2 - m_OperandLabel.Height * 0.9, Int32)
            m_TargetLabel.Top = CType(y + Diameter \ 2 - m_TargetLabel.Height * 0.1, Int32)
        ElseIf m_valueSet.Operation = ProblemOperation.HorizontalDivision Then
            m_OperandLabel.Top = CType(y + Diameter \ 2 - m_OperandLabel.Height * 0.9, Int32)
            m_TargetLabel.Top = CType(y + Diameter \ 2 - m_TargetLabel.Height * 0.1, Int32)
        Else
            ' Otherwise the order flips. In the same example the target sits mostly above the
            ' centre with top 100 - 16 = 84, and the operand starts on the centre line at 100.
            m_TargetLabel.Top = CType(y + Diameter \ 2 - m_TargetLabel.Height * 0.8, Int32)
            m_OperandLabel.Top = y + Diameter \ 2
        End If
        ' The ring labels are placed from the exercise's Left and Top as they stand when this
        ' runs, so the horizontal position should already be set.
        SetInnerLocations()
    End Sub

    Private Sub SetInnerLocations()

        'Coordinates for the center of the circles
        Dim X As Int32 = Left + ExerciseNumberingAreaWidth + Diameter \ 2
        ' Circle centre in layout pixels, shifted right by the numbering strip just as the image
        ' is in Draw.
        Dim Y As Int32 = Top + Diameter \ 2
        'Center point
        Dim centerPoint As New Point(X, Y)

        Dim dblDegrees As Double
        Dim pPoint As Point

        'Inner numbers
        Dim radius As Double = Diameter * 0.23
        ' The angle is incremented before each use, so the ten labels land at 54, 90, 126 and on
        ' up to 378 degrees, 36 apart. Label 1 sits straight above the centre. The inner ring uses
        ' 23 percent of the diameter (46 pixels for Diameter 200) and the outer ring 40 percent
        ' (80 pixels), so input i and solution i share a spoke.
        dblDegrees = 18
        For i As Int32 = 0 To 9
            dblDegrees += 36
            pPoint = GetPoint(dblDegrees, radius, centerPoint)
            ' Subtracting half the measured size centres each label on its ring point.
            m_InnerLabels(i).Left = pPoint.X - m_InnerLabels(i).Width \ 2
            m_InnerLabels(i).Top = pPoint.Y - m_InnerLabels(i).Height \ 2
        Next
        'Outer numbers
        radius = Diameter * 0.4
        dblDegrees = 18
        For i As Int32 = 0 To 9
            dblDegrees += 36
            pPoint = GetPoint(dblDegrees, radius, centerPoint)
            m_OuterLabels(i).Left = pPoint.X - m_OuterLabels(i).Width \ 2
            m_OuterLabels(i).Top = pPoint.Y - m_OuterLabels(i).Height \ 2
        Next

    End Sub

    Private Shared Function GetPoint(ByVal Degrees As Double, ByVal Radius As Double, _
     ByVal Center As Point) As Point
        ' Converts polar coordinates to screen coordinates. The sine is subtracted because screen
        ' Y grows downward, so rising angles run counterclockwise on the page. For example, 90
        ' degrees, radius 46 and centre (140, 100) give (140, 54).
        Dim rads As Double = Degrees * (Math.PI / 180)
        Return New Point() With {.X = CType(Center.X + Math.Round(Radius * Math.Cos(rads)), Int32), _
         .Y = CType(Center.Y - Math.Round(Radius * Math.Sin(rads)), Int32)}
    End Function

#End Region

#Region "Color"

    ''' <summary>
    ''' Only the solution ring uses the key colour, so only that ring changes here.
    ''' </summary>
    Public Overrides Sub ApplyKeyColorChange(ByVal keyColor As Color)
        For Each outerLabel As XLabel In m_OuterLabels
            outerLabel.Color = keyColor
        Next
    End Sub

    ''' <summary>
    ''' Shows the editor with the current target. On OK with non-empty text, CDec turns the trimmed
    ''' text into the new target and throws for text it cannot convert, and the solutions are
    ''' recalculated. Returns True only in that case, and the labels keep their old text until
    ''' RefreshStructureFormat runs again.
    ''' </summary>
    Public Overrides Function Edit() As Boolean
        Dim valueChanged As Boolean
        'Load dialog
        Using editor As New CircleDrillEditor()
        editor.GroupBox1.Text = ExerciseNumber.Text
        editor.TextBox1.Text = m_valueSet.Target
        'Display dialog
        Dim result As DialogResult = editor.ShowDialog()
        If result = DialogResult.OK Then
            'Apply change if user hit OK
            If (editor.TextBox1.Text <> String.Empty) Then
                m_valueSet.Target = CDec(editor.TextBox1.Text.Trim())
                m_valueSet.CalculateSolution()
                valueChanged = True
            End If
        End If
        End Using
        Return (valueChanged)
    End Function

    Public Overrides Function AcquireFormattedSolution() As String
        Return String.Empty
    End Function

    ''' <summary>
    ''' Outer labels are left alone because they carry the key colour, which ApplyKeyColorChange
    ''' handles.
    ''' </summary>
    Public Overrides Sub ApplyFontColorChange(ByVal newColor As Color)
        Me.Color = newColor
        m_TargetLabel.Color = newColor
        m_OperandLabel.Color = newColor
        For Each mLabel As XLabel In m_InnerLabels
            mLabel.Color = newColor
        Next
    End Sub

#End Region

#Region "Adjustments"

    ''' <summary>
    ''' Shifts the centre and ring labels by the same amount as the box, so they stay aligned
    ''' without the angles being recomputed.
    ''' </summary>
    Public Overrides Sub AdjustLocationLeft(ByVal leftAdjustment As Int32)
        MyBase.AdjustLocationLeft(leftAdjustment)
        m_TargetLabel.Left += leftAdjustment
        m_OperandLabel.Left += leftAdjustment
        For Each innerLabel As XLabel In m_InnerLabels
            innerLabel.Left += leftAdjustment
        Next
        For Each outerLabel As XLabel In m_OuterLabels
            outerLabel.Left += leftAdjustment
        Next
    End Sub

    Public Overrides Sub AdjustLocationTop(ByVal topAdjustment As Int32)
        MyBase.AdjustLocationTop(topAdjustment)
        m_TargetLabel.Top += topAdjustment
        m_OperandLabel.Top += topAdjustment
        For Each mLabel As XLabel In m_InnerLabels
            mLabel.Top += topAdjustment
        Next
        For Each outerLabel As XLabel In m_OuterLabels
            outerLabel.Top += topAdjustment
        Next
    End Sub

#End Region

#Region "Cloning"

    ''' <summary>
    ''' MemberwiseClone shares reference fields, so the value set, image, labels and numbering are
    ''' replaced with the results of their own Clone calls, and the copy no longer holds the
    ''' original's objects.
    ''' </summary>
    Public Overrides Function Clone() As Object
        Dim cloned As CircleDrillExercise = Me.MemberwiseClone()
        cloned.m_valueSet = m_valueSet.Clone
        cloned.CircleDrillImage = CircleDrillImage.Clone
        cloned.m_OperandLabel = m_OperandLabel.Clone
        cloned.m_TargetLabel = m_TargetLabel.Clone
        cloned.m_InnerLabels = m_InnerLabels.Clone
        cloned.m_OuterLabels = m_OuterLabels.Clone
        cloned.ExerciseNumber = ExerciseNumber.Clone
        Return (cloned)
    End Function

#End Region

#Region "Drawing"

    Public Overrides Sub Draw(ByVal graphics As Graphics, ByVal offsetLeft As Int32, ByVal offsetTop As Int32, _
     ByVal zoom As Single, ByVal myStringFormat As StringFormat, ByVal drawKey As Boolean)
        'Draw numbering
        ExerciseNumber.Draw(graphics, offsetLeft, offsetTop, zoom, myStringFormat, drawKey)

        If (graphics Is Nothing) Then
            Throw New ArgumentNullException("graphics")
        End If
        If (myStringFormat Is Nothing) Then
            Throw New ArgumentNullException("stringFormat")
        End If
        'Calculate the area of the circle image and draw it
        Dim dx As Single = (Left + ExerciseNumberingAreaWidth) * zoom - offsetLeft
        Dim dy As Single = Top * zoom - offsetTop
        Dim dWidth As Single = Diameter * zoom
        Dim dHeight As Single = Diameter * zoom
        Dim displayrect As New RectangleF(dx, dy, dWidth, dHeight)
        'Try to draw
        Try
            ' Errors from DrawImage are swallowed so the labels below are still drawn.
            graphics.DrawImage(CircleDrillImage, displayrect)
        Catch ex As System.Runtime.InteropServices.ExternalException
            'Do nothing
        Catch ex As ArgumentException
            'Do nothing
        End Try

        m_TargetLabel.Draw(graphics, offsetLeft, offsetTop, zoom, myStringFormat, drawKey)
        m_OperandLabel.Draw(graphics, offsetLeft, offsetTop, zoom, myStringFormat, drawKey)

        'Loop though the collections
        For Each label As XLabel In m_InnerLabels
            label.Draw(graphics, offsetLeft, offsetTop, zoom, myStringFormat, drawKey)
        Next
        ' Solutions appear only on the answer key.
        If drawKey = True Then
            'Solutions
            For Each outerLabel As XLabel In m_OuterLabels
                outerLabel.Draw(graphics, offsetLeft, offsetTop, zoom, myStringFormat, drawKey)
            Next
        End If

    End Sub

#End Region

    Public Overrides Function WriteXml(ByVal writer As XmlTextWriter) As XmlTextWriter
        Return Nothing
    End Function

#Region "IDisposable Support"

    Private disposedValue As Boolean ' To detect redundant calls

    ''' <summary>
    ''' disposedValue makes repeat calls skip the image, and the Finally block disposes the base
    ''' class even if disposing the image throws.
    ''' </summary>
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If Not disposedValue Then
                If disposing Then
                    _circleDrillImage.Dispose()
                End If
            End If
            disposedValue = True
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub


#End Region
End Class
End Namespace
