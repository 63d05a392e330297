' An exercise item that shows its value set's numbers as a row or column of labels and circles
' those that match a selected number. CreateStructure makes one centred label per number, and
' RefreshStructureFormat then fills in each label's text, circle flag, font and colours and
' measures it. CalculateDimensions sizes the block from those measurements according to
' Orientation. SetLocationLeft uses the resulting InnerWidth, so dimensions must be calculated
' before positioning. Edit round-trips the numbers through CircleNumbersEditor and recalculates
' the value set's solution when the user confirms.
Imports System.Xml
Imports System.Drawing
Imports ZallaLor.MathResourceStudio5.Components
Imports ZallaLor.MathResourceStudio5.MyMath

Public Class CircleNumbersExercise : Inherits Items.Exercise

    ''' <summary>
    ''' One label per number, each tagged with the key "numbers"; RefreshStructureFormat relies on
    ''' their order matching m_valueSet.Numbers.
    ''' </summary>
    Private m_labels As New XLabelCollection
    Private m_valueSet As New CircleNumbersValueSet
    ''' <summary>
    ''' Gap added after every label in the horizontal layout, including the last one.
    ''' </summary>
    Private m_horizontalSpacing As Integer = 6

    ' constructors

    Public Sub New(ByVal valueSet As CircleNumbersValueSet)
        m_valueSet = valueSet
    End Sub 'New

    ' methods

    Public Overrides Sub CreateStructure()

        ' Clearing first makes the call repeatable, so the label count follows the current count
        ' of Numbers, for example after Edit has rebuilt it.
        m_labels.Clear()

        Dim x As Integer, label As XLabel
        For x = 0 To m_valueSet.Numbers.Count - 1

            label = New XLabel()
            label.Alignment = StringAlignment.Center
            m_labels.Add(label, "numbers")

        Next x

    End Sub 'CreateStructure

    Public Sub RefreshStructureFormat(ByVal font As Font, ByVal color As Color, ByVal keyColor As Color, ByVal orientation As Enumerations.OrientationEnumeration)

        Me.Orientation = orientation

        ' i advances only for labels keyed "numbers", which pairs the n-th such label with
        ' Numbers(n).
        Dim i As Integer, j As Integer, label As XLabel
        For Each label In m_labels

            If label.Key = "numbers" Then

                ' if set mixed, then keep the original values
                If m_valueSet.Grouping = CircleNumbersGroupingEnumeration.Mixed Then
                    label.Text = Utilities.NumberToCurrentCultureFormat(m_valueSet.Numbers(i))
                Else
                    label.Text = Utilities.FormatNumber(m_valueSet.Numbers(i), m_valueSet.DecimalPlaces, True)
                End If

                label.DrawAnswerCircle = False

                ' A label is circled when its value equals any selected number, so repeated values
                ' in Numbers are all circled together.
                For j = 0 To m_valueSet.SelectedNumbers.Count - 1
                    If m_valueSet.Numbers(i) = m_valueSet.SelectedNumbers(j) Then
                        label.DrawAnswerCircle = True
                    End If
                Next j

                label.Font = font
                label.Color = color
                label.KeyColor = keyColor

                ' Measuring here gives CalculateDimensions the label sizes it combines, so this
                ' must run before layout.
                label.CalculateDimensions()

                i += 1

            End If

        Next label

    End Sub 'RefreshStructureFormat

    Public Overrides Sub CalculateDimensions()

        If Me.Orientation = Enumerations.OrientationEnumeration.Vertical Then

            CalculateInnerWidthVertical()
            CalculateInnerHeightVertical()

        Else

            CalculateInnerWidthHorizontal()
            CalculateInnerHeightHorizontal()

        End If

    End Sub 'CalculateDimensions

    Private Sub CalculateInnerWidthVertical()

        ' Labels are stacked and right-aligned in this orientation, so the widest label sets the
        ' width.
        Dim width As Integer, label As XLabel
        For Each label In m_labels

            If label.Width > width Then
                width = label.Width
            End If

        Next label

        InnerWidth = width
        OuterWidth = width + ExerciseNumberingAreaWidth

    End Sub 'CalculateInnerWidthVertical

    Private Sub CalculateInnerHeightVertical()

        Dim height As Integer, label As XLabel
        For Each label In m_labels
            height += label.Height
        Next label

        InnerHeight = height

    End Sub 'CalculateInnerHeightVertical

    Private Sub CalculateInnerWidthHorizontal()

        ' Example: three labels 20 wide give 3 × (20 + 6) = 78, with the trailing gap included.
        Dim width As Integer, label As XLabel
        For Each label In m_labels

            width += label.Width
            width += m_horizontalSpacing

        Next label

        InnerWidth = width
        OuterWidth = width + ExerciseNumberingAreaWidth

    End Sub 'CalculateInnerWidthHorizontal

    Private Sub CalculateInnerHeightHorizontal()

        ' All labels share one row, so the first label's height stands for the row; this needs at
        ' least one number in the value set.
        InnerHeight = m_labels.Item(0).Height

    End Sub 'CalculateInnerHeightHorizontal

    Public Overrides Function AcquireAnswerLabelWidth() As Integer

    End Function 'AcquireAnswerLabelWidth

    Public Overrides Sub SetLocationLeft(ByVal left As Integer, ByVal columnWidth As Integer)

        MyBase.SetLocationLeft(left, columnWidth)

        If Me.Orientation = Enumerations.OrientationEnumeration.Vertical Then

            Dim label As XLabel
            For Each label In m_labels
                ' Right-aligns each label within InnerWidth, which CalculateDimensions must
                ' already have set: with left 10, a numbering width of 30, InnerWidth 40 and a
                ' label 25 wide, Left is 10 + 30 + 40 - 25 = 55.
                label.Left = left + ExerciseNumberingAreaWidth + InnerWidth - label.Width
            Next label

        Else

            Dim nextLeft As Integer, label As XLabel

            ' Labels run left to right after the numbering area, each starting one spacing gap
            ' after the previous one ends.
            nextLeft = left + ExerciseNumberingAreaWidth
            For Each label In m_labels
                label.Left = nextLeft
                nextLeft = label.Left + label.Width + m_horizontalSpacing
            Next label

        End If

    End Sub 'SetLocationLeft

    Public Overrides Sub SetLocationTop(ByVal top As Integer)

        MyBase.SetLocationTop(top)

        If Me.Orientation = Enumerations.OrientationEnumeration.Vertical Then

            Dim label As XLabel
            ' Stacks labels downward from top, each directly below the previous one with no gap.
            Dim nextTop As Integer = top

            For Each label In m_labels
                label.Top = nextTop
                nextTop += label.Height
            Next label

        Else

            Dim label As XLabel

            For Each label In m_labels
                label.Top = top
            Next label

        End If

    End Sub 'SetLocationTop

    Public Overrides Sub ApplyKeyColorChange(ByVal keyColor As System.Drawing.Color)

        Dim label As XLabel
        For Each label In m_labels

            label.KeyColor = keyColor

        Next label

    End Sub 'ApplyKeyColorChange

    Public Overrides Function Edit() As Boolean

        ' Loads each number into the box with the same index and shows the dialog modally. On OK,
        ' Numbers is replaced with the values of the non-empty boxes in box order before the
        ' solution is recalculated. Returns True only when the dialog closed with OK.
        Dim haveChanges As Boolean, form As New CircleNumbersEditor

        ' set up the form and show it
        form.GroupBox1.Text = Me.ExerciseNumber.Text
        Dim i As Integer, dialogResult As DialogResult
        For i = 0 To m_valueSet.Numbers.Count - 1

            ' fill in the text boxes and enable by default
            form.TextBoxArray(i).Text = CStr(m_valueSet.Numbers(i))
            form.TextBoxArray(i).Enabled = True

        Next i

        ' display the form
        dialogResult = form.ShowDialog()

        ' if not OK button then nothing changed
        If dialogResult = Windows.Forms.DialogResult.OK Then

            ' blow away and rebuild original value sets
            m_valueSet.Numbers.Clear()

            ' reassign the original numbers collection
            Dim j As Integer
            For j = 0 To form.TextBoxArray.Length - 1
                ' Empty boxes are skipped, so the rebuilt list can be shorter than the original.
                If Not form.TextBoxArray(j).Text = String.Empty Then
                    m_valueSet.Numbers.Add(CDec(form.TextBoxArray(j).Text))
                End If
            Next j

            ' calculate the numbers to show
            m_valueSet.CalculateSolution()

            haveChanges = True 'indicates user clicked OK

        End If

        ' Disposed once its values have been read, because a form shown with ShowDialog is not
        ' disposed when it closes.
        form.Dispose()

        Return haveChanges

    End Function 'Edit

    Public Overrides Function AcquireFormattedSolution() As String

        Return String.Empty

    End Function 'AcquireFormattedSolution

    Public Overrides Sub ApplyFontColorChange(ByVal newColor As Color)

        Dim label As XLabel
        For Each label In m_labels

            If label.Key = "numbers" Then
                label.Color = newColor
            End If

        Next label

    End Sub 'ApplyFontColorChange

    Public Overrides Sub AdjustLocationLeft(ByVal leftAdjustment As Integer)

        MyBase.AdjustLocationLeft(leftAdjustment)

        Dim label As XLabel
        ' Every label is shifted by the same amount as the base position, so the relative layout
        ' is kept.
        For Each label In m_labels
            label.Left += leftAdjustment
        Next label

    End Sub 'AdjustLocationLeft 

    Public Overrides Sub AdjustLocationTop(ByVal topAdjustment As Integer)

        MyBase.AdjustLocationTop(topAdjustment)

        Dim label As XLabel
        ' Same vertical shift for every label, keeping the stacked or row layout intact.
        For Each label In m_labels
            label.Top += topAdjustment
        Next label

    End Sub 'AdjustLocationTop

    Public Overrides Function Clone() As Object

        ' start with a shallow copying of all fields
        Dim copy As CircleNumbersExercise = DirectCast(Me.MemberwiseClone(), CircleNumbersExercise)

        ' now make deep copies of the object types
        copy.m_valueSet = DirectCast(Me.m_valueSet.Clone(), CircleNumbersValueSet)
        copy.m_labels = DirectCast(Me.m_labels.Clone(), XLabelCollection)
        copy.ExerciseNumber = DirectCast(Me.ExerciseNumber.Clone(), XLabel)

        Return copy

    End Function 'Clone

    Public Overrides Sub Draw( _
        ByVal graphics As System.Drawing.Graphics, _
        ByVal offsetLeft As Integer, _
        ByVal offsetTop As Integer, _
        ByVal zoom As Single, _
        ByVal myStringFormat As System.Drawing.StringFormat, _
        ByVal drawKey As Boolean)

        ' The exercise number is drawn first, then every label, all with the same offsets and
        ' zoom.
        ExerciseNumber.Draw(graphics, offsetLeft, offsetTop, zoom, myStringFormat, drawKey)

        Dim label As XLabel
        For Each label In m_labels
            label.Draw(graphics, offsetLeft, offsetTop, zoom, myStringFormat, drawKey)
        Next label

    End Sub 'Draw

    Public Overrides Function WriteXml(ByVal writer As XmlTextWriter) As XmlTextWriter
        Return Nothing
    End Function

End Class 'CircleNumbersExercise
