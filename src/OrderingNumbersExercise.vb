' Lays out, formats, edits and draws an exercise that shows a list of numbers next to the same
' numbers in order. Each number and each solution value gets its own right-aligned label in one
' shared collection, tagged "unordered" or "ordered", and each method picks its column by that
' tag. Labels are created in CreateStructure, filled and measured in RefreshStructureFormat, sized
' as two columns in CalculateDimensions, and placed by SetLocationLeft and SetLocationTop. That
' order is needed for measured widths to reach the layout. Edit changes the value set through the
' editor dialog and recomputes the solution.
Imports System.Xml

Imports ZallaLor.MathResourceStudio5.MyMath
Imports ZallaLor.MathResourceStudio5.Components
Imports ZallaLor.MathResourceStudio5.Items

Public Class OrderingNumbersExercise
    Inherits Exercise

    ''' <summary>
    ''' Width of the widest ordered label, kept from CalculateInnerWidth so that SetLocationLeft can
    ''' place the unordered column to its left.
    ''' </summary>
    Private _orderedColumnWidth As Integer
    Private _labels As New XLabelCollection
    Private _valueSet As New OrderingNumbersValueSet

    Public Sub New(ByVal valueSet As OrderingNumbersValueSet)
        _valueSet = valueSet
    End Sub

#Region "Create Exercise Structure"
    Public Overrides Sub CreateStructure()
        Dim Counter As Integer
        Dim XLabel As XLabel

        ' Clearing first makes the label count match the current value set, which
        ' RefreshStructureFormat relies on when it indexes numbers by position.
        _labels.Clear()

        'Create an xlabel for each number.
        For Counter = 0 To _valueSet.Numbers.Count - 1
            XLabel = New XLabel
            XLabel.Alignment = StringAlignment.Far
            _labels.Add(XLabel, "unordered")
        Next Counter

        'Create an xlabel for the correct answers.
        For Counter = 0 To _valueSet.OrderedNumbers.Count - 1
            XLabel = New XLabel
            XLabel.Alignment = StringAlignment.Far
            _labels.Add(XLabel, "ordered")
        Next Counter

    End Sub

#Region "Dimension Calculations"
    Public Overrides Sub CalculateDimensions()
        CalculateInnerWidth()
        CalculateInnerHeight()
    End Sub

    ''' <summary>
    ''' Each column's width is the maximum label width in it, and both maxima start at zero.
    ''' Example: unordered widths 30 and 45 with ordered widths 40 and 45 give InnerWidth 45 + 2 +
    ''' 45 = 92. The 2 is the gap between the columns.
    ''' </summary>
    Private Sub CalculateInnerWidth()
        Dim Counter As Integer
        Dim OrderedColumnMaxWidth As Integer, UnorderedColumnMaxWidth As Integer


        'Set the unordered columnwidth.
        For Each XLabel As XLabel In _labels
            If XLabel.Key = "unordered" Then
                If Counter = 0 Then
                    UnorderedColumnMaxWidth = XLabel.Width
                Else
                    If XLabel.Width > UnorderedColumnMaxWidth Then
                        UnorderedColumnMaxWidth = XLabel.Width
                    End If
                End If
                Counter += 1
            End If
        Next XLabel

        'Set the ordered column width of the number.
        For Each XLabel As XLabel In _labels
            If XLabel.Key = "ordered" Then
                If Counter = 0 Then
                    OrderedColumnMaxWidth = XLabel.Width
                Else
                    If XLabel.Width > OrderedColumnMaxWidth Then
                        OrderedColumnMaxWidth = XLabel.Width
                    End If
                End If
                Counter += 1
            End If
        Next XLabel

        'Set the inner and outer widths.
        _orderedColumnWidth = OrderedColumnMaxWidth
        InnerWidth = UnorderedColumnMaxWidth + 2 + OrderedColumnMaxWidth
        OuterWidth = UnorderedColumnMaxWidth + 2 + OrderedColumnMaxWidth + _
                    ExerciseNumberingAreaWidth
    End Sub

    ''' <summary>
    ''' Only the unordered column is summed, because SetLocationTop starts both columns at the same
    ''' top, so the ordered column lies alongside it.
    ''' </summary>
    Private Sub CalculateInnerHeight()
        Dim Counter As Integer, Height As Integer

        For Each XLabel As XLabel In _labels
            If XLabel.Key = "unordered" Then
                Height += XLabel.Height
            End If
        Next XLabel

        'Set the height of the exercise.
        InnerHeight = Height
    End Sub

    Public Overrides Function AcquireAnswerLabelWidth() As Integer
        ' Nothing converts to 0 for an Integer return.
        Return Nothing
    End Function
#End Region

#Region "Set Location"
    ''' <summary>
    ''' Both columns are right-aligned against the right edge of the inner area. Example: left 10,
    ''' numbering 20, InnerWidth 92, ordered column 45 and a label 30 wide gives 10 + 20 + 92 - 45 -
    ''' 2 - 30 = 45. That label ends at 75, which is 2 pixels before the ordered column starts at
    ''' 77.
    ''' </summary>
    Public Overrides Sub SetLocationLeft(ByVal left As Integer, ByVal columnWidth As Integer)
        MyBase.SetLocationLeft(left, columnWidth)
        For Each XLabel As XLabel In _labels
            If XLabel.Key = "unordered" Then
                XLabel.Left = left + ExerciseNumberingAreaWidth + InnerWidth - _
                                _orderedColumnWidth - 2 - XLabel.Width
            End If
        Next XLabel

        For Each XLabel As XLabel In _labels
            If XLabel.Key = "ordered" Then
                XLabel.Left = left + ExerciseNumberingAreaWidth + InnerWidth - XLabel.Width
            End If
        Next XLabel
    End Sub

    Public Overrides Sub SetLocationTop(ByVal top As Integer)
        MyBase.SetLocationTop(top)
        Dim CurrentTop As Integer = top
        For Each XLabel As XLabel In _labels
            If XLabel.Key = "unordered" Then
                XLabel.Top = CurrentTop
                CurrentTop += XLabel.Height
            End If
        Next XLabel

        ' Restarting at the same top lines up each solution value with the row beside it.
        CurrentTop = top
        For Each XLabel As XLabel In _labels
            If XLabel.Key = "ordered" Then
                XLabel.Top = CurrentTop
                CurrentTop += XLabel.Height
            End If
        Next XLabel
    End Sub
#End Region

#End Region

#Region "Change Format"
    ''' <summary>
    ''' Counter follows label order, so the nth unordered label shows Numbers(n). This only holds if
    ''' CreateStructure ran after the last change to the number count. Calling CalculateDimensions
    ''' on each label here is what gives the widths and heights used by the layout methods.
    ''' </summary>
    Public Sub RefreshStructureFormat(ByVal font As Font, ByVal color As Color, _
                                        ByVal keyColor As Color)
        Dim Counter As Integer
        'Update the user's work.
        For Each XLabel As XLabel In _labels
            If XLabel.Key = "unordered" Then
                ' Mixed grouping uses the current culture's own number format, while other
                ' groupings are padded to the value set's DecimalPlaces.
                If _valueSet.Grouping = OrderingNumbersGroupingEnumeration.Mixed Then
                    XLabel.Text = Utilities.NumberToCurrentCultureFormat(_valueSet.Numbers.Item(Counter))
                Else
                    XLabel.Text = Utilities.FormatNumber(_valueSet.Numbers.Item(Counter), _
                                                _valueSet.DecimalPlaces, True)
                End If
                XLabel.Font = font
                XLabel.Color = color
                XLabel.CalculateDimensions()
                Counter += 1
            End If
        Next XLabel

        'Update the key.
        Counter = 0
        For Each XLabel As XLabel In _labels
            If XLabel.Key = "ordered" Then
                If _valueSet.Grouping = OrderingNumbersGroupingEnumeration.Mixed Then
                    XLabel.Text = Utilities.NumberToCurrentCultureFormat(_valueSet.OrderedNumbers.Item(Counter))
                Else
                    XLabel.Text = Utilities.FormatNumber(_valueSet.OrderedNumbers.Item(Counter), _
                                                _valueSet.DecimalPlaces, True)
                End If
                XLabel.Font = font
                XLabel.Color = keyColor
                XLabel.CalculateDimensions()
                Counter += 1
            End If
        Next XLabel
    End Sub

    ''' <summary>
    ''' Only the key labels change here; the unordered labels keep their color.
    ''' </summary>
    Public Overrides Sub ApplyKeyColorChange(ByVal keyColor As System.Drawing.Color)
        'Find the xlabel that represents the key, and set its KeyColor property.
        For Each XLabel As XLabel In _labels
            If XLabel.Key = "ordered" Then
                XLabel.KeyColor = keyColor
            End If
        Next XLabel
    End Sub

#End Region

    Public Overrides Function Edit() As Boolean

        Dim NumberStr As String
        Dim Number As Decimal
        Dim ReturnValue As Boolean
        ' Assumes at most six numbers, since each one needs its own box in TextBoxArray. Boxes for
        ' existing numbers are enabled, so they are the only ones the editor validates.
        Dim Editor As New OrderingNumbersEditor

        'Get the exercise number.
        Editor.GroupBox1.Text = ExerciseNumber.Text

        'Get the current values.
        For Counter As Integer = 0 To _valueSet.Numbers.Count - 1
            Editor.TextBoxArray(Counter).Text = _valueSet.Numbers.Item(Counter)
            Editor.TextBoxArray(Counter).Enabled = True
        Next Counter

        'Show the dialog.
        Dim DialogResult As DialogResult = Editor.ShowDialog

        'Get the user's input.
        If DialogResult = Windows.Forms.DialogResult.OK Then
            'Reset the valueset.
            _valueSet.Numbers.Clear()

            'Get the user's array.
            For Counter As Integer = 0 To Editor.TextBoxArray.Length - 1
                If Not Editor.TextBoxArray(Counter).Text = String.Empty Then
                    NumberStr = Editor.TextBoxArray(Counter).Text
                    Number = CType(NumberStr, Decimal)
                    _valueSet.Numbers.Add(Number)
                End If
            Next Counter

            'Update the object.
            _valueSet.CalculateSolution()

            'Set the return value to true, as the user did apply all possible changes.
            ReturnValue = True
        End If

        ' Disposed on both OK and cancel. The return value is True only when the user confirmed
        ' with OK.
        Editor.Dispose()

        'Return the return value.
        Return ReturnValue
    End Function

#Region "Get Formatted Solutions Method"
    Public Overrides Function AcquireFormattedSolution() As String

        'Return an empty string.
        Return String.Empty
    End Function

#End Region

#Region "Apply User-Generated Formatting Changes to Child Objects"
    ''' <summary>
    ''' Only the unordered labels take the new font color; key labels keep their key color.
    ''' </summary>
    Public Overrides Sub ApplyFontColorChange(ByVal newColor As System.Drawing.Color)
        For Each XLabel As XLabel In _labels
            If XLabel.Key = "unordered" Then
                XLabel.Color = newColor
            End If
        Next XLabel
    End Sub

#End Region

#Region "Adjust Location"
    ''' <summary>
    ''' Every label in both columns moves by the same amount, so the layout from SetLocationLeft
    ''' keeps its shape.
    ''' </summary>
    Public Overrides Sub AdjustLocationLeft(ByVal leftAdjustment As Integer)

        MyBase.AdjustLocationLeft(leftAdjustment)

        'Adjust the left parameter of each label.
        For Each XLabel As XLabel In _labels
            XLabel.Left += leftAdjustment
        Next XLabel

    End Sub

    Public Overrides Sub AdjustLocationTop(ByVal topAdjustment As Integer)

        MyBase.AdjustLocationTop(topAdjustment)

        'Adjust the top parameter of each label.
        For Each XLabel As XLabel In _labels
            XLabel.Top += topAdjustment
        Next XLabel

    End Sub

#End Region

#Region "Clone Method"
    ''' <summary>
    ''' MemberwiseClone copies value fields such as _orderedColumnWidth, while the value set, labels
    ''' and exercise number are then replaced with their own clones. Without this, editing or moving
    ''' the copy would also change the original.
    ''' </summary>
    Public Overrides Function Clone() As Object

        'Get an object reference to the exercise about to be cloned.
        Dim Exercise As OrderingNumbersExercise = Me.MemberwiseClone

        'Create new instances of reference values owned by this exercise.
        Exercise._valueSet = _valueSet.Clone
        Exercise._labels = _labels.Clone
        Exercise.ExerciseNumber = ExerciseNumber.Clone

        'Return the new object.
        Return Exercise

    End Function

#End Region

#Region "Draw Method"
    Public Overrides Sub Draw(ByVal graphics As System.Drawing.Graphics, ByVal offsetLeft As Integer, _
                                ByVal offsetTop As Integer, ByVal zoom As Single, _
                                ByVal myStringFormat As StringFormat, ByVal drawKey As Boolean)

        Dim XLabel As XLabel

        'Draw inherited numbering objects.
        ExerciseNumber.Draw(graphics, offsetLeft, offsetTop, zoom, myStringFormat, drawKey)

        'Draw each label.
        For Each XLabel In _labels
            ' Solution labels are drawn only when drawKey is set. Unordered labels are always
            ' drawn.
            If XLabel.Key = "ordered" Then
                If drawKey Then
                    XLabel.Draw(graphics, offsetLeft, offsetTop, zoom, myStringFormat, drawKey)
                End If
            Else
                XLabel.Draw(graphics, offsetLeft, offsetTop, zoom, myStringFormat, drawKey)
            End If

        Next XLabel
    End Sub
#End Region

#Region "Write Exercise In XML Format"
    Public Overrides Function WriteXml(ByVal writer As System.Xml.XmlTextWriter) As System.Xml.XmlTextWriter

        ' Returns Nothing and writes nothing to the writer.
        Return Nothing

    End Function
#End Region

End Class
