' Lays out and draws a lowest-common-multiple exercise: the two values sit right-aligned in a left
' column, the lists of their multiples fill a middle column, and the answer sits at the right with
' an underline, plus optional ruled lines for working. LowestCommonMultipleValueSet holds the two
' values, computes the LCM and builds the multiple lists as formatted strings, which the exercise
' copies into keyed labels. Layout relies on cached column widths, so CreateStructure and
' RefreshStructureFormat must run before CalculateDimensions or ReCalculateDimensions.
' CreateExpandedLines must run before SetLocationLeft and SetLocationTop if the ruled lines are to
' be placed. Edit changes the values and recomputes the strings, but the labels keep their old
' text until RefreshStructureFormat runs again.
Imports System.Xml
Imports System.Xml.XPath
Imports ZallaLor.MathResourceStudio5.Items
Imports ZallaLor.MathResourceStudio5.Components
Imports System.Drawing
Imports ZallaLor.MathResourceStudio5.MyMath
Imports System.Globalization
Imports System.Math

Namespace Numeration
''' <summary>
''' Every layout and drawing method looks up labels and lines by the keys value1, value2,
''' multiples1, multiples2 and solution, so those keys must match the ones added in CreateStructure.
''' </summary>
Public Class LowestCommonMultipleExercise
    Inherits Exercise

#Region " Requirements "

#Region " Constructors "

    ''' <summary>
    ''' The value set is stored by reference, so later calls to Edit change this same object. It
    ''' replaces the empty set made by the field initializer.
    ''' </summary>
    Public Sub New(ByVal valueSet As LowestCommonMultipleValueSet)

        m_valueSet = valueSet

    End Sub

#End Region 'Constructors

#End Region 'Requirements

#Region " Fields "

    Private m_labels As New XLabelCollection
    ''' <summary>
    ''' Holds only the answer underline, keyed "solution".
    ''' </summary>
    Private m_lines As New XLineCollection
    ''' <summary>
    ''' Ruled lines under the first multiples row, filled by CreateExpandedLines; m_expandedLines2
    ''' does the same for the second row.
    ''' </summary>
    Private m_expandedLines1 As New XLineCollection
    Private m_expandedLines2 As New XLineCollection

    Private m_valueSet As New LowestCommonMultipleValueSet

#End Region 'Fields

#Region " Properties "

    ''' <summary>
    ''' The three cached widths are set by RefreshStructureFormat and ReCalculateDimensions and read
    ''' by the width and left-position calculations.
    ''' </summary>
    Private _maxValuesWidth As Integer
    Property MaxValuesWidth() As Integer
        Get
            Return _maxValuesWidth
        End Get
        Set(ByVal value As Integer)
            _maxValuesWidth = value
        End Set
    End Property

    Private _maxMultiplesWidth As Integer
    Property MaxMultiplesWidth() As Integer
        Get
            Return _maxMultiplesWidth
        End Get
        Set(ByVal value As Integer)
            _maxMultiplesWidth = value
        End Set
    End Property

    Private _maxSolutionWidth As Integer
    Property MaxSolutionWidth() As Integer
        Get
            Return _maxSolutionWidth
        End Get
        Set(ByVal value As Integer)
            _maxSolutionWidth = value
        End Set
    End Property

#End Region 'Properties

#Region " Methods "

#Region " Setup and Formatting "

    ''' <summary>
    ''' Only the labels and the underline are rebuilt here; the expanded lines are left alone and
    ''' are rebuilt by CreateExpandedLines.
    ''' </summary>
    Public Overrides Sub CreateStructure()

        'HORIZONTAL PROBLEM STRUCTURE.

        'CLEAR THE EXISTING LISTS.
        Me.m_labels.Clear()
        Me.m_lines.Clear()

        'CREATE PROBLEM LABELS.
        Dim label As XLabel
        'Value 1.
        label = New XLabel
        ' Far alignment right-aligns the values, which matches SetLocationLeft placing both so
        ' that their right edges meet.
        label.Alignment = StringAlignment.Far
        Me.m_labels.Add(label, "value1")
        'Value 2.
        label = New XLabel
        label.Alignment = StringAlignment.Far
        Me.m_labels.Add(label, "value2")
        'Multiples of value 1.
        label = New XLabel
        label.Alignment = StringAlignment.Near
        Me.m_labels.Add(label, "multiples1")
        'Multiples of value 2.
        label = New XLabel
        label.Alignment = StringAlignment.Near
        Me.m_labels.Add(label, "multiples2")
        'Solution label.
        label = New XLabel
        label.Alignment = StringAlignment.Far
        Me.m_labels.Add(label, "solution")

        'CREATE LINE ITEMS.
        Me.m_lines.Add(New XLine, "solution")

    End Sub

    ''' <summary>
    ''' Copies the current strings from the value set into the labels, measures each label and
    ''' caches the column widths. Values take the ordinary colour, while multiples and solution take
    ''' the key colour.
    ''' </summary>
    Public Sub RefreshStructureFormat(ByVal font As Font, ByVal color As Color, ByVal keyColor As Color)

        'VALUE LABELS.
        For Each label As XLabel In Me.m_labels
            Select Case label.Key
                    'Value 1.
                Case "value1"
                    label.Text = MyMath.Utilities.NumberToCurrentCultureFormat(m_valueSet.Value1)
                    label.Font = font
                    label.Color = color
                    'Value 2.
                Case "value2"
                    label.Text = MyMath.Utilities.NumberToCurrentCultureFormat(m_valueSet.Value2)
                    label.Font = font
                    label.Color = color
                    'Multiples of value 1.
                Case "multiples1"
                    label.Text = m_valueSet.Multiples1
                    label.Font = font
                    label.Color = keyColor
                    'Multiples of value 2.
                Case "multiples2"
                    label.Text = m_valueSet.Multiples2
                    label.Font = font
                    label.Color = keyColor
                    'Solution.
                Case "solution"
                    label.Text = m_valueSet.Solution
                    label.Font = font
                    label.Color = keyColor
            End Select
            ' Widths measured here feed the column maxima below, so the text must be set first.
            label.CalculateDimensions()
        Next

        'SOLUTION LINE.
        For Each line As XLine In Me.m_lines
            line.Color = color
        Next

        'GET MAX VALUE DIMENSIONS
        If Me.m_labels.Item("value1").Width > Me.m_labels.Item("value2").Width Then
            Me._maxValuesWidth = Me.m_labels.Item("value1").Width
        Else
            Me._maxValuesWidth = Me.m_labels.Item("value2").Width
        End If

        'GET MAX MULTIPLE DIMENSIONS
        If Me.m_labels.Item("multiples1").Width > Me.m_labels.Item("multiples2").Width Then
            Me._maxMultiplesWidth = Me.m_labels.Item("multiples1").Width
        Else
            Me._maxMultiplesWidth = Me.m_labels.Item("multiples2").Width
        End If

        'GET SOLUTION DIMENSIONS.
        Me._maxSolutionWidth = Me.m_labels.Item("solution").Width

    End Sub

#End Region 'Setup and Formatting

#Region " Metrics and Size "

    ''' <summary>
    ''' Uses the cached widths, so RefreshStructureFormat must have run first.
    ''' </summary>
    Public Overrides Sub CalculateDimensions()

        'CALCULATE INNER WIDTH.
        Me.CalculateInnerWidthHorizontal()

        'CALCULATE INNER HEIGHT.
        Me.CalculateInnerHeightHorizontal()

    End Sub

    ''' <summary>
    ''' Both multiples labels are stretched to the full width left after the numbering area, and
    ''' their heights are recomputed for that width. For example, a newWidth of 500 and a numbering
    ''' area of 40 give 460 each.
    ''' </summary>
    Public Overrides Sub ReCalculateDimensions(ByVal newWidth As Integer)

        'STRETCH PROPORTIES WITH AVAILABLE WIDTH.
        Me.m_labels.Item("multiples1").Width = newWidth - Me.ExerciseNumberingAreaWidth
        Me.m_labels.Item("multiples1").CalculateHeight()
        Me.m_labels.Item("multiples2").Width = newWidth - Me.ExerciseNumberingAreaWidth
        Me.m_labels.Item("multiples2").CalculateHeight()

        'GET MAX MULTIPLE DIMENSIONS
        If Me.m_labels.Item("multiples1").Width > Me.m_labels.Item("multiples2").Width Then
            Me._maxMultiplesWidth = Me.m_labels.Item("multiples1").Width
        Else
            Me._maxMultiplesWidth = Me.m_labels.Item("multiples2").Width
        End If

        'RECALCULATE WIDTH.
        Me.CalculateInnerWidthHorizontal()

        'RECALCULATE HEIGHT.
        Me.CalculateInnerHeightHorizontal()

    End Sub

    Private Sub CalculateInnerWidthHorizontal()

        Dim totalWidth As Integer
        ' A 4-pixel margin and two 15-pixel gaps separate the three columns. Widths of 21, 120 and
        ' 14 give 4+21+15+120+15+14 = 189. SetLocationLeft must use the same offsets.
        totalWidth = 4 + Me._maxValuesWidth + 15 + Me._maxMultiplesWidth + 15 + Me._maxSolutionWidth

        'ASSIGN WIDTHS.
        Me.InnerWidth = totalWidth
        Me.OuterWidth = totalWidth + Me.ExerciseNumberingAreaWidth

    End Sub

    Private Sub CalculateInnerHeightHorizontal()

        ' Height is the two multiples rows stacked; the value and solution labels are not counted.
        Me.InnerHeight = Me.m_labels.Item("multiples1").Height + Me.m_labels.Item("multiples2").Height

    End Sub

    Public Overrides Function AcquireAnswerLabelWidth() As Integer

        Return Me.m_labels.Item("solution").Width

    End Function

    ''' <summary>
    ''' Each row gets one ruled line per line height, where a line height is the solution label
    ''' height plus 1. Because the loop runs 0 To n, there is always at least one line. A row 60
    ''' high with a solution height of 19 gives 60 \ 20 = 3, so 4 lines.
    ''' </summary>
    Public Sub CreateExpandedLines()

        'CLEAR EXISTING LINES.
        Me.m_expandedLines1.Clear()
        Me.m_expandedLines2.Clear()

        'FIND APPROPRIATE LINE HEIGHT.
        Dim line As XLine
        Dim lineHeight As Integer = Me.m_labels.Item("solution").Height + 1
        Dim numberOfLines As Integer

        'FOR VALUE 1
        numberOfLines = Me.m_labels.Item("multiples1").Height \ lineHeight
        For i1 As Integer = 0 To numberOfLines
            'ESTABLISH NEW LINE.
            line = New XLine
            ' Ruled lines take the value label's colour; ApplyFontColorChange later recolours all
            ' of them together.
            line.Color = Me.m_labels.Item("value1").Color
            'ADD LINE.
            Me.m_expandedLines1.Add(line)
        Next

        'FOR VALUE 2
        numberOfLines = Me.m_labels.Item("multiples2").Height \ lineHeight
        For i2 As Integer = 0 To numberOfLines
            'ESTABLISH NEW LINE.
            line = New XLine
            line.Color = Me.m_labels.Item("value1").Color
            'ADD LINE.
            Me.m_expandedLines2.Add(line)
        Next

    End Sub

    Public Overrides Sub SetLocationLeft(ByVal left As Integer, ByVal columnWidth As Integer)

        'COLUMN WIDTH IS NOT NECESSARY FOR THIS EXERCISE BECAUSE IT HAS ONLY ONE COLUMN--THE WHOLE WIDTH OF THE EXERCISE.

        Dim tempLeft As Integer

        'SET EXERCISE NUMBER LEFT.
        MyBase.SetLocationLeft(left, columnWidth)
        ' tempLeft walks across the columns with the same offsets as
        ' CalculateInnerWidthHorizontal, so widths and positions agree.
        tempLeft = left + Me.ExerciseNumberingAreaWidth

        'SET VALUE LEFTS.  THIS WILL ALIGN ON THE RIGHT.
        tempLeft += 4 + Me._maxValuesWidth
        ' Subtracting each label's own width from the column's right edge right-aligns both
        ' values.
        Me.m_labels.Item("value1").Left = tempLeft - Me.m_labels.Item("value1").Width
        Me.m_labels.Item("value2").Left = tempLeft - Me.m_labels.Item("value2").Width

        'MULTIPLES LEFT.
        tempLeft += 15
        Me.m_labels.Item("multiples1").Left = tempLeft
        Me.m_labels.Item("multiples2").Left = tempLeft

        'SOLUTION LEFT.
        tempLeft += Me._maxMultiplesWidth + 15
        Me.m_labels.Item("solution").Left = tempLeft

        'SET SOLUTION LINE LEFTS
        Me.m_lines.Item("solution").X1 = Me.m_labels.Item("solution").Left
        ' The underline spans the solution column's cached width, starting at the solution label.
        Me.m_lines.Item("solution").X2 = Me.m_labels.Item("solution").Left + Me._maxSolutionWidth

        'SET EXPANDED LINES LEFTS AND RIGHTS.
        For Each line As XLine In Me.m_expandedLines1
            ' Both sets of ruled lines span the multiples column; lines created after this call
            ' get no horizontal position.
            line.X1 = Me.m_labels.Item("multiples1").Left
            line.X2 = Me.m_labels.Item("multiples1").Left + Me._maxMultiplesWidth
        Next
        For Each line As XLine In Me.m_expandedLines2
            line.X1 = Me.m_labels.Item("multiples2").Left
            line.X2 = Me.m_labels.Item("multiples2").Left + Me._maxMultiplesWidth
        Next

    End Sub

    Public Overrides Sub SetLocationTop(ByVal top As Integer)

        'SET EXERCISE NUMBER TOP.
        MyBase.SetLocationTop(top)

        'SET LABEL TOPS.
        Me.m_labels.Item("value1").Top = top
        ' The second row starts below the first multiples label, so a taller first multiples row
        ' pushes the second value and its multiples down.
        Me.m_labels.Item("value2").Top = top + Me.m_labels.Item("multiples1").Height
        Me.m_labels.Item("multiples1").Top = top
        Me.m_labels.Item("multiples2").Top = top + Me.m_labels.Item("multiples1").Height
        Me.m_labels.Item("solution").Top = top

        'SET ANSWER LINE TOPS.
        Me.m_lines.Item("solution").Y1 = Me.m_labels.Item("solution").Top + Me.m_labels.Item("solution").Height
        ' Y1 equals Y2, so the underline is horizontal, at the bottom of the solution label.
        Me.m_lines.Item("solution").Y2 = Me.m_labels.Item("solution").Top + Me.m_labels.Item("solution").Height

        'SET EXPANDED LINE TOPS.
        Dim lineSpacing As Integer = CInt(Me.m_labels.Item("solution").Height * 0.95)
        Dim yValue As Integer = top + lineSpacing
        For Each line As XLine In Me.m_expandedLines1
            line.Y1 = yValue
            line.Y2 = yValue
            yValue += lineSpacing
        Next
        For Each line As XLine In Me.m_expandedLines2
            line.Y1 = yValue
            line.Y2 = yValue
            yValue += lineSpacing
        Next

    End Sub

    ''' <summary>
    ''' Only the key labels are recoloured; the lines and value labels keep their colours.
    ''' </summary>
    Public Overrides Sub ApplyKeyColorChange(ByVal keyColor As Color)

        Me.m_labels.Item("solution").Color = keyColor
        Me.m_labels.Item("multiples1").Color = keyColor
        Me.m_labels.Item("multiples2").Color = keyColor

    End Sub

#End Region 'Metrics and Size

#Region " Data or Content Changes "

    ''' <summary>
    ''' Returns True only when the dialog closes with OK. A blank box keeps the old value, and CInt
    ''' throws InvalidCastException on text that is not numeric.
    ''' </summary>
    Public Overrides Function Edit() As Boolean

        Dim Edited As Boolean

        'LAUNCH EDITOR.
        Using editor As New LowestCommonMultipleEditor
        editor.GroupBox1.Text = Me.ExerciseNumber.Text
        editor.TextBox1.Text = CStr(m_valueSet.Value1)
        editor.TextBox2.Text = CStr(m_valueSet.Value2)
        'SHOW LAUNCHER.
        Dim Result As DialogResult
        Result = editor.ShowDialog()
        If Result = Windows.Forms.DialogResult.OK Then
            'UPDATE DATA.
            If editor.TextBox1.Text <> String.Empty Then
                m_valueSet.Value1 = CInt(editor.TextBox1.Text)
            End If
            If editor.TextBox2.Text <> String.Empty Then
                m_valueSet.Value2 = CInt(editor.TextBox2.Text)
            End If
            ' The solution and multiples strings depend on both values, so they are rebuilt after
            ' any change.
            m_valueSet.CalculateSolution()
            Edited = True
        End If
        End Using

        Return Edited

    End Function

#End Region 'Data or Content Changes

#Region " Printing and Display "

    ''' <summary>
    ''' Returns the formatted LCM string built by CalculateSolution.
    ''' </summary>
    Public Overrides Function AcquireFormattedSolution() As String

        Return Me.m_valueSet.Solution

    End Function

    ''' <summary>
    ''' Draw skips invisible lines, so this hides or shows the underline and every ruled line
    ''' together.
    ''' </summary>
    Public Overrides Sub SetAnswerLineVisibility(ByVal visible As Boolean)

        'TURN ANSWER/KEY LINES ON AND OFF IF VISIBLE IS TRUE/FALSE.
        Me.m_lines.Item("solution").Visible = visible

        'EXPANDED LINES.
        For Each line As XLine In Me.m_expandedLines1
            line.Visible = visible
        Next
        For Each line As XLine In Me.m_expandedLines2
            line.Visible = visible
        Next

    End Sub

    ''' <summary>
    ''' Every label takes the new colour, including the key labels; ApplyKeyColorChange afterwards
    ''' restores a separate key colour.
    ''' </summary>
    Public Overrides Sub ApplyFontColorChange(ByVal newColor As System.Drawing.Color)

        'SET NEW COLOR.
        For Each label As XLabel In Me.m_labels
            label.Color = newColor
        Next
        For Each line As XLine In Me.m_lines
            line.Color = newColor
        Next
        For Each line As XLine In Me.m_expandedLines1
            line.Color = newColor
        Next
        For Each line As XLine In Me.m_expandedLines2
            line.Color = newColor
        Next

    End Sub

    ''' <summary>
    ''' Every label and line moves by the same amount, so the relative layout is kept.
    ''' </summary>
    Public Overrides Sub AdjustLocationLeft(ByVal leftAdjustment As Integer)

        MyBase.AdjustLocationLeft(leftAdjustment)

        For Each label As XLabel In Me.m_labels
            label.Left += leftAdjustment
        Next
        For Each line As XLine In Me.m_lines
            line.X1 += leftAdjustment
            line.X2 += leftAdjustment
        Next
        For Each line As XLine In Me.m_expandedLines1
            line.X1 += leftAdjustment
            line.X2 += leftAdjustment
        Next
        For Each line As XLine In Me.m_expandedLines2
            line.X1 += leftAdjustment
            line.X2 += leftAdjustment
        Next

    End Sub

    Public Overrides Sub AdjustLocationTop(ByVal topAdjustment As Integer)

        MyBase.AdjustLocationTop(topAdjustment)

        For Each label As XLabel In Me.m_labels
            label.Top += topAdjustment
        Next
        For Each line As XLine In Me.m_lines
            line.Y1 += topAdjustment
            line.Y2 += topAdjustment
        Next
        For Each line As XLine In Me.m_expandedLines1
            line.Y1 += topAdjustment
            line.Y2 += topAdjustment
        Next
        For Each line As XLine In Me.m_expandedLines2
            line.Y1 += topAdjustment
            line.Y2 += topAdjustment
        Next

    End Sub

#End Region 'Printing and Display

#Region " Save and Load "

    ''' <summary>
    ''' MemberwiseClone copies the cached widths directly. The collections, the value set and the
    ''' exercise number are then replaced with their own clones, so the copy can be moved or edited
    ''' without sharing those objects.
    ''' </summary>
    Public Overrides Function Clone() As Object

        'DUPLICATION.
        Dim item As LowestCommonMultipleExercise

        'MAKE COPY.
        item = CType(Me.MemberwiseClone, LowestCommonMultipleExercise)

        'HAVING COPIED THE TOP LEVEL OF ATTRIBUTES ABOVE, MAKE COPIES OF THE LOWER LEVEL ITEMS SO THEY ARE NOT JUST REFERENCES.

        'COLLECTIONS ALSO NEED TO DUPLICATE THEIR ITEMS (OR AT LEAST THOSE ITEMS GET CARRIED DOWN BY REFERENCE THROUGH THE NEW COLLECTION.

        'COPY ITEMS.
        item.m_labels = CType(Me.m_labels.Clone, XLabelCollection)
        item.m_lines = CType(Me.m_lines.Clone, XLineCollection)
        item.m_expandedLines1 = CType(Me.m_expandedLines1.Clone, XLineCollection)
        item.m_expandedLines2 = CType(Me.m_expandedLines2.Clone, XLineCollection)
        item.m_valueSet = CType(Me.m_valueSet.Clone, LowestCommonMultipleValueSet)
        item.ExerciseNumber = CType(Me.ExerciseNumber.Clone, XLabel)

        Return item

    End Function

    Public Overrides Function WriteXml(ByVal writer As XmlTextWriter) As XmlTextWriter

        Return Nothing

    End Function

#End Region 'Save and Load

#Region " Draw "

    ''' <summary>
    ''' Solution and multiples labels are drawn only when drawKey is set, while values are always
    ''' drawn. Lines depend only on their Visible flag.
    ''' </summary>
    Public Overrides Sub Draw(ByVal graphics As System.Drawing.Graphics, ByVal offsetLeft As Integer, ByVal offsetTop As Integer, ByVal zoom As Single, ByVal myStringFormat As System.Drawing.StringFormat, ByVal drawKey As Boolean)

        'DRAW THE EXERCISE NUMBER.
        Me.ExerciseNumber.Draw(graphics, offsetLeft, offsetTop, zoom, myStringFormat, drawKey)

        'DRAW LABELS.
        For Each label As XLabel In Me.m_labels
            Select Case label.Key
                Case "solution", "multiples1", "multiples2"
                    If drawKey Then
                        'DRAW KEY INFO.
                        label.Draw(graphics, offsetLeft, offsetTop, zoom, myStringFormat, drawKey)
                    End If
                Case Else
                    'DRAW VALUES.
                    label.Draw(graphics, offsetLeft, offsetTop, zoom, myStringFormat, drawKey)
            End Select
        Next

        'DRAW VISIBLE LINES.
        For Each line As XLine In Me.m_lines
            If line.Visible Then
                line.Draw(graphics, offsetLeft, offsetTop, zoom)
            End If
        Next
        For Each line As XLine In Me.m_expandedLines1
            If line.Visible Then
                line.Draw(graphics, offsetLeft, offsetTop, zoom)
            End If
        Next
        For Each line As XLine In Me.m_expandedLines2
            If line.Visible Then
                line.Draw(graphics, offsetLeft, offsetTop, zoom)
            End If
        Next

    End Sub

#End Region 'Draw

#End Region 'Methods

End Class

''' <summary>
''' Holds the two input values and the cap on listed multiples, and stores the derived solution and
''' multiples strings that CalculateSolution produces.
''' </summary>
Public Class LowestCommonMultipleValueSet
    Implements ICloneable

#Region " Properties "

    Private _value1 As Integer
    Property Value1() As Integer
        Get
            Return _value1
        End Get
        Set(ByVal value As Integer)
            _value1 = value
        End Set
    End Property

    Private _value2 As Integer
    Property Value2() As Integer
        Get
            Return _value2
        End Get
        Set(ByVal value As Integer)
            _value2 = value
        End Set
    End Property

    Private _multiples1 As String
    Property Multiples1() As String
        Get
            Return _multiples1
        End Get
        Set(ByVal value As String)
            _multiples1 = value
        End Set
    End Property

    Private _multiples2 As String
    Property Multiples2() As String
        Get
            Return _multiples2
        End Get
        Set(ByVal value As String)
            _multiples2 = value
        End Set
    End Property

    Private _solution As String
    Property Solution() As String
        Get
            Return _solution
        End Get
        Set(ByVal value As String)
            _solution = value
        End Set
    End Property

    Private _numberOfMultiples As Integer
    ''' <summary>
    ''' Caps how many multiples are listed. An unset value of 0 makes the loop in AcquireMultiples
    ''' run no times, giving empty lists.
    ''' </summary>
    Property NumberOfMultiples() As Integer
        Get
            Return _numberOfMultiples
        End Get
        Set(ByVal value As Integer)
            _numberOfMultiples = value
        End Set
    End Property

#End Region 'Properties

#Region " Methods "

    ''' <summary>
    ''' For 4 and 6 with NumberOfMultiples 10, the solution is 12, the first list holds 4, 8 and 12,
    ''' and the second holds 6 and 12.
    ''' </summary>
    Public Sub CalculateSolution()

        Dim LowestCommonMultiple As Integer = LCM(Me.Value1, Me.Value2)
        Me.Solution = MyMath.Utilities.NumberToCurrentCultureFormat(LowestCommonMultiple)
        Me.Multiples1 = AcquireMultiples(Me.Value1, Me.NumberOfMultiples, LowestCommonMultiple)
        Me.Multiples2 = AcquireMultiples(Me.Value2, Me.NumberOfMultiples, LowestCommonMultiple)

    End Sub

    ''' <summary>
    ''' Finds the greatest common divisor by Euclid's method, then divides firstValue by it before
    ''' multiplying by secondValue. For 4 and 6: the divisor is 2, and 4 \ 2 × 6 gives 12. Two zero
    ''' values give 0.
    ''' </summary>
    Private Shared Function LCM(ByVal firstValue As Integer, ByVal secondValue As Integer) As Integer

        Dim v1 As Integer = firstValue
        Dim v2 As Integer = secondValue
        Dim remainder As Integer

        ' Tracing 4 and 6: 4 Mod 6 gives the pair (6,4), 6 Mod 4 gives (4,2), and 4 Mod 2 gives
        ' (2,0), so the divisor ends in v1 as 2.
        Do While v2 <> 0
            remainder = v1 Mod v2
            v1 = v2
            v2 = remainder
        Loop
        ' v1 is 0 only when both inputs are 0; this check avoids dividing by zero. If just one
        ' input is 0, the divisor is the other value and the result is 0.
        If v1 = 0 Then Return 0
        ' Dividing before multiplying keeps the intermediate value no larger than the result.
        Return firstValue \ v1 * secondValue

    End Function

    ''' <summary>
    ''' Lists value×1, value×2 and so on, up to multipleCount terms, and stops at the first multiple
    ''' past the LCM. With value 6, LCM 12 and count 10, the list is 6 and 12, and 18 ends it. A
    ''' count too small to reach the LCM leaves the list short of it.
    ''' </summary>
    Private Shared Function AcquireMultiples(ByVal value As Integer, ByVal multipleCount As Integer, ByVal lowestCommonMultiple As Integer) As String

        Dim sb As New System.Text.StringBuilder
        Dim mult As Integer

        For i As Integer = 1 To multipleCount
            mult = value * i
            If mult > lowestCommonMultiple Then Return sb.ToString
            ' The first multiple has no leading separator; each later one is prefixed with a comma
            ' and space.
            If i = 1 Then
                sb.Append(MyMath.Utilities.NumberToCurrentCultureFormat(mult))
            Else
                sb.Append(", " & MyMath.Utilities.NumberToCurrentCultureFormat(mult))
            End If

        Next

        Return sb.ToString

    End Function

    ''' <summary>
    ''' Only the two values are saved. After ReadXml, CalculateSolution must run to rebuild the
    ''' solution and multiples strings.
    ''' </summary>
    Public Function WriteXml(ByVal writer As XmlTextWriter) As XmlTextWriter

        'WRITE VALUE SET XML.
        If Not writer Is Nothing Then
            writer.WriteStartElement("valueSet")

            'WRITE ATTRIBUTES.
            writer.WriteAttributeString("value1", Me.Value1.ToString(CultureInfo.InvariantCulture))
            writer.WriteAttributeString("value2", Me.Value2.ToString(CultureInfo.InvariantCulture))

            writer.WriteEndElement()
        End If

        Return writer

    End Function

    ''' <summary>
    ''' Reads attributes by position, not by name, taking the first as Value1 and the next as
    ''' Value2, so it depends on WriteXml's attribute order.
    ''' </summary>
    Public Sub ReadXml(ByVal iterator As XPathNodeIterator)

        'READ VALUE SET XML.
        If Not iterator Is Nothing Then

            'ATTRIBUTES.
            iterator.Current.MoveToFirstAttribute()
            Me.Value1 = ZallaLor.MathResourceStudio5.MyMath.Utilities.IntegerStringToInvariantInteger(iterator.Current.Value)
            iterator.Current.MoveToNextAttribute()
            Me.Value2 = ZallaLor.MathResourceStudio5.MyMath.Utilities.IntegerStringToInvariantInteger(iterator.Current.Value)

        End If

    End Sub

    ''' <summary>
    ''' A shallow copy is enough here because every field is an Integer or an immutable String.
    ''' </summary>
    Public Function Clone() As Object Implements System.ICloneable.Clone

        Return CType(Me.MemberwiseClone, LowestCommonMultipleValueSet)

    End Function

#End Region 'Methods

End Class
End Namespace
