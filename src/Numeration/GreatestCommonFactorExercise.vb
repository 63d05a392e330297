' Lays out a greatest-common-factor exercise and holds the numbers behind it. The two values sit
' right-aligned in one column, their factor lists sit beside them, and the common factor sits to
' the right above an answer line. The factor labels and the solution label are drawn only as part
' of the key. GreatestCommonFactorValueSet computes the factor and solution strings and reads and
' writes its two values as XML. The exercise relies on an order of calls: CalculateSolution, then
' CreateStructure, then RefreshStructureFormat to measure labels and set the column widths, and
' then CalculateDimensions, CreateExpandedLines and the SetLocation methods.
Imports System.Xml.XPath
Imports System.Text
Imports ZallaLor.MathResourceStudio5.MyMath
Imports ZallaLor.MathResourceStudio5.Components
Imports ZallaLor.MathResourceStudio5.Items

Namespace Numeration
    Public Class GreatestCommonFactorExercise
        Inherits Exercise

#Region " Member variables, constructor "

        ''' <summary>
        ''' Label lookups throughout use the keys "value1", "value2", "factors1", "factors2" and
        ''' "solution" added in CreateStructure; a lookup made before that call finds no label.
        ''' </summary>
        Private m_labels As XLabelCollection
        Private m_lines As XLineCollection
        ''' <summary>
        ''' One horizontal line per text row of each factors label, built by CreateExpandedLines and
        ''' treated as answer lines together with the solution line.
        ''' </summary>
        Private m_expandedLines1 As XLineCollection
        Private m_expandedLines2 As XLineCollection

        ''' <summary>
        ''' Source of every label text; the factor and solution strings here must already be
        ''' calculated when RefreshStructureFormat runs.
        ''' </summary>
        Private m_valueSet As GreatestCommonFactorValueSet

        ''' <summary>
        ''' The collections start empty until CreateStructure fills them. The value set passed in is
        ''' kept by reference, so recalculating it through the caller's object changes what this
        ''' exercise shows.
        ''' </summary>
        Public Sub New(ByVal valueSet As GreatestCommonFactorValueSet)
            m_labels = New XLabelCollection
            m_lines = New XLineCollection
            m_expandedLines1 = New XLineCollection
            m_expandedLines2 = New XLineCollection
            m_valueSet = New GreatestCommonFactorValueSet
            m_valueSet = valueSet
        End Sub

#End Region

#Region " Properties "

        ''' <summary>
        ''' Width of the wider of the two value labels; RefreshStructureFormat sets it and it fixes
        ''' the right edge of the value column.
        ''' </summary>
        Private _maxValuesWidth As Integer
        Public Property MaxValuesWidth() As Integer
            Get
                Return _maxValuesWidth
            End Get
            Set(ByVal value As Integer)
                _maxValuesWidth = value
            End Set
        End Property

        ''' <summary>
        ''' Width of the factors column; RefreshStructureFormat sets it, and ReCalculateDimensions
        ''' replaces it when the factors labels wrap.
        ''' </summary>
        Private _maxFactorsWidth As Integer
        Public Property MaxFactorsWidth() As Integer
            Get
                Return _maxFactorsWidth
            End Get
            Set(ByVal value As Integer)
                _maxFactorsWidth = value
            End Set
        End Property

        Private _maxSolutionWidth As Integer
        Public Property MaxSolutionWidth() As Integer
            Get
                Return _maxSolutionWidth
            End Get
            Set(ByVal value As Integer)
                _maxSolutionWidth = value
            End Set
        End Property

#End Region

#Region " Create Structure and Format "

        '-------------------------------------------------------
        'CREATE STRUCTURE
        '
        Public Overrides Sub CreateStructure()

            ' Clearing first lets CreateStructure run again without adding duplicate keys.
            m_labels.Clear()
            m_lines.Clear()

            'Labels
            Dim lbl As XLabel

            ' The values are right-aligned (Far) so their last digits line up on the edge that
            ' SetLocationLeft computes.
            lbl = New XLabel
            lbl.Alignment = StringAlignment.Far
            m_labels.Add(lbl, "value1")

            lbl = New XLabel
            lbl.Alignment = StringAlignment.Far
            m_labels.Add(lbl, "value2")

            ' The factor lists are left-aligned (Near) so both start at the same x position.
            lbl = New XLabel
            lbl.Alignment = StringAlignment.Near
            m_labels.Add(lbl, "factors1")

            lbl = New XLabel
            lbl.Alignment = StringAlignment.Near
            m_labels.Add(lbl, "factors2")

            lbl = New XLabel
            lbl.Alignment = StringAlignment.Far
            m_labels.Add(lbl, "solution")

            'Lines
            m_lines.Add(New XLine, "solution")


        End Sub

        '-------------------------------------------------------
        'REFRESH STRUCTURE
        '
        Public Sub RefreshStructureFormat(ByVal font As Font, ByVal color As Color, ByVal keyColor As Color)
            ' Puts the current value-set texts into the labels, gives the factor and solution
            ' labels the key colour, and measures every label so the column widths below can be
            ' taken from the new font.
            Dim line As XLine
            For Each lbl As XLabel In m_labels
                Select Case lbl.Key
                    Case "value1" : lbl.Text = Utilities.NumberToCurrentCultureFormat(m_valueSet.Value1) : lbl.Font = font : lbl.Color = color
                    Case "value2" : lbl.Text = Utilities.NumberToCurrentCultureFormat(m_valueSet.Value2) : lbl.Font = font : lbl.Color = color
                    Case "factors1" : lbl.Text = m_valueSet.Factors1 : lbl.Font = font : lbl.Color = keyColor
                    Case "factors2" : lbl.Text = m_valueSet.Factors2 : lbl.Font = font : lbl.Color = keyColor
                    Case "solution" : lbl.Text = m_valueSet.Solution : lbl.Font = font : lbl.Color = keyColor
                End Select
                ' Measuring here is what makes the width comparisons below use the current text
                ' and font.
                lbl.CalculateDimensions()
            Next
            For Each line In m_lines
                line.Color = color
            Next

            ' The wider of the two values sets the column; for example, widths 28 and 35 give 35.
            If m_labels("value1").Width > m_labels("value2").Width Then
                _maxValuesWidth = m_labels("value1").Width
            Else
                _maxValuesWidth = m_labels("value2").Width
            End If

            If m_labels("factors1").Width > m_labels("factors2").Width Then
                _maxFactorsWidth = m_labels("factors1").Width
            Else
                _maxFactorsWidth = m_labels("factors2").Width
            End If

            _maxSolutionWidth = m_labels("solution").Width
        End Sub

#End Region

#Region " Calculate Dimensions "

        '-------------------------------------------------------
        'CALCULATE DIMENSIONS
        '
        Public Overrides Sub CalculateDimensions()
            ' Uses the widths stored by RefreshStructureFormat, so that call has to come first.
            CalculateInnerWidthHorizontal()
            CalculateInnerHeightHorizontal()
        End Sub

        '-------------------------------------------------------
        'CALCULATE DIMENSIONS (WORDWRAP)
        '
        Public Overrides Sub ReCalculateDimensions(ByVal newWidth As Integer)
            ' Only the factors labels are multiline.
            ' The other labels are a single line without worry of wrapping.
            m_labels("factors1").Width = newWidth - ExerciseNumberingAreaWidth
            ' Both factors labels get the same fixed width and wrap to it. For example, newWidth
            ' 300 with a numbering area of 40 gives 260, and CalculateHeight then grows their
            ' heights as the text breaks into rows.
            m_labels("factors1").CalculateHeight()
            m_labels("factors2").Width = newWidth - ExerciseNumberingAreaWidth
            m_labels("factors2").CalculateHeight()
            ' Both widths were just set to the same value, so this comparison makes the factors
            ' column exactly that width.
            If m_labels("factors1").Width > m_labels("factors2").Width Then
                _maxFactorsWidth = m_labels("factors1").Width
            Else
                _maxFactorsWidth = m_labels("factors2").Width
            End If
            CalculateInnerWidthHorizontal()
            CalculateInnerHeightHorizontal()
        End Sub

        Private Sub CalculateInnerWidthHorizontal()
            'WIDTH - horizontal
            Dim width As Integer
            ' The layout puts a 4-pixel left margin before the values and a 15-pixel gap after
            ' each column. For example, values 30, factors 120 and solution 20 give
            ' 4+30+15+120+15+20 = 204, and the outer width adds the numbering area.
            width = 4 + _maxValuesWidth + 15 + _maxFactorsWidth + 15 + _maxSolutionWidth
            Me.InnerWidth = width
            Me.OuterWidth = width + ExerciseNumberingAreaWidth
        End Sub
        ''' <summary>
        ''' Only the two stacked factors labels count toward the height; the values and the solution
        ''' share their rows.
        ''' </summary>
        Private Sub CalculateInnerHeightHorizontal()
            'HEIGHT - horizontal
            Me.InnerHeight = m_labels("factors1").Height + m_labels("factors2").Height
        End Sub

        Public Overrides Function AcquireAnswerLabelWidth() As Integer
            Return m_labels("solution").Width
        End Function

#End Region

#Region " SetLocation "

        '-------------------------------------------------------
        'SET LEFT LOCATION
        '
        '   Arrange Components horizontally
        '
        Public Overrides Sub SetLocationLeft(ByVal left As Integer, ByVal columnWidth As Integer)
            ' Positions each column from the left edge, mirroring the width sum in
            ' CalculateInnerWidthHorizontal.
            MyBase.SetLocationLeft(left, columnWidth)

            ' posX becomes the shared right edge of the values. For example, left 100, numbering
            ' 40 and a widest value of 30 give 174, so a value 20 wide starts at 154.
            Dim posX = left + ExerciseNumberingAreaWidth
            posX = posX + 4 + _maxValuesWidth 'the largest value
            m_labels("value1").Left = posX - m_labels("value1").Width
            m_labels("value2").Left = posX - m_labels("value2").Width

            'Factors
            posX = posX + 15
            m_labels("factors1").Left = posX
            m_labels("factors2").Left = posX

            'Solution
            posX = posX + (_maxFactorsWidth + 15)
            m_labels("solution").Left = posX
            ' The answer line spans the solution width, starting at the solution label.
            m_lines("solution").X1 = m_labels("solution").Left
            m_lines("solution").X2 = m_labels("solution").Left + _maxSolutionWidth

            'Expanded Lines
            For Each line As XLine In m_expandedLines1
                line.X1 = m_labels("factors1").Left
                line.X2 = m_labels("factors1").Left + _maxFactorsWidth
            Next
            For Each line As XLine In m_expandedLines2
                line.X1 = m_labels("factors2").Left
                line.X2 = m_labels("factors2").Left + _maxFactorsWidth
            Next
        End Sub

        '-------------------------------------------------------
        'SET TOP LOCATION
        '
        Public Overrides Sub SetLocationTop(ByVal top As Integer)
            MyBase.SetLocationTop(top)

            Dim posY = top
            m_labels("value1").Top = posY
            ' value2 is placed on the same row as factors2, one factors1 height below the top, so
            ' a wrapped first list pushes the second value down with it.
            m_labels("value2").Top = posY + m_labels("factors1").Height

            posY = top
            m_labels("factors1").Top = posY
            m_labels("factors2").Top = posY + m_labels("factors1").Height

            posY = top
            ' The solution sits on the first row, and its answer line lies along the bottom of the
            ' label.
            m_labels("solution").Top = posY
            m_lines("solution").Y1 = m_labels("solution").Top + m_labels("solution").Height
            m_lines("solution").Y2 = m_labels("solution").Top + m_labels("solution").Height

            'Expanded Lines
            '95%
            Dim expandedLineHeight As Integer = CInt(m_labels("solution").Height * 0.95)
            Dim y As Integer = top + expandedLineHeight

            For Each line As XLine In m_expandedLines1
                line.Y1 = y
                line.Y2 = y
                y += expandedLineHeight
            Next
            For Each line As XLine In m_expandedLines2
                line.Y1 = y
                line.Y2 = y
                y += expandedLineHeight
            Next
        End Sub

#End Region

#Region " Expanded Lines "

        ''' <summary>
        ''' Rebuilds the expanded lines from the current factors label heights, so it belongs after
        ''' the dimensions are calculated and before SetLocationLeft and SetLocationTop place the
        ''' lines.
        ''' </summary>
        Public Sub CreateExpandedLines()
            m_expandedLines1.Clear()
            m_expandedLines2.Clear()

            Dim currentLine As XLine
            Dim minHeight As Integer = m_labels("solution").Height + 1

            'Calculate the number of lines needed
            Dim numberOfLines As Integer
            Dim counter1 As Integer
            Dim counter2 As Integer

            ' The number of rows is the label height divided by the solution height plus 1, and
            ' the loop from 0 adds one more line. For example, height 45 and a solution height of
            ' 20 give 45 \ 21 = 2, so 3 lines.
            numberOfLines = m_labels("factors1").Height \ minHeight

            For counter1 = 0 To numberOfLines
                currentLine = New XLine
                ' New lines take the colour of the value1 label, the plain font colour, rather
                ' than the key colour.
                currentLine.Color = m_labels("value1").Color
                m_expandedLines1.Add(currentLine)
            Next
            numberOfLines = m_labels("factors2").Height \ minHeight

            For counter2 = 0 To numberOfLines
                currentLine = New XLine
                currentLine.Color = m_labels("value1").Color
                m_expandedLines2.Add(currentLine)
            Next

        End Sub

#End Region

#Region " Formatting "

        ''' <summary>
        ''' Only the answer parts change: the solution label and both factors labels.
        ''' </summary>
        Public Overrides Sub ApplyKeyColorChange(ByVal keyColor As System.Drawing.Color)
            m_labels("solution").Color = keyColor
            m_labels("factors1").Color = keyColor
            m_labels("factors2").Color = keyColor
        End Sub

        ''' <summary>
        ''' Sets every label and line to one colour, the key labels included, so the key colour has
        ''' to be applied again afterwards if it is wanted.
        ''' </summary>
        Public Overrides Sub ApplyFontColorChange(ByVal newColor As System.Drawing.Color)
            For Each label As XLabel In m_labels
                label.Color = newColor
            Next
            For Each line As XLine In m_lines
                line.Color = newColor
            Next
            For Each line As XLine In m_expandedLines1
                line.Color = newColor
            Next
            For Each line As XLine In m_expandedLines2
                line.Color = newColor
            Next
        End Sub

#End Region

#Region " User Interaction Overrides "

        ''' <summary>
        ''' Shows the editor loaded with the current values. On OK, a non-empty box replaces its
        ''' value through CInt and a blank box leaves the value unchanged; the solution is then
        ''' recalculated and True is returned. Any other dialog result returns False without
        ''' changes.
        ''' </summary>
        Public Overrides Function Edit() As Boolean
            Using editor As New GreatestCommonFactorEditor
            editor.GroupBox1.Text = ExerciseNumber.Text
            editor.TextBox1.Text = CStr(m_valueSet.Value1)
            editor.TextBox2.Text = CStr(m_valueSet.Value2)
            Dim result As DialogResult = editor.ShowDialog()
            If result = Windows.Forms.DialogResult.OK Then
                If editor.TextBox1.Text <> String.Empty Then m_valueSet.Value1 = CInt(editor.TextBox1.Text)
                If editor.TextBox2.Text <> String.Empty Then m_valueSet.Value2 = CInt(editor.TextBox2.Text)
                m_valueSet.CalculateSolution()
                Return True
            End If
            End Using
            Return False
        End Function

        Public Overrides Function AcquireFormattedSolution() As String
            Return m_valueSet.Solution()
        End Function
        ''' <summary>
        ''' The expanded lines follow the same visibility as the solution line, so they are all
        ''' shown or hidden together as the answer.
        ''' </summary>
        Public Overrides Sub SetAnswerLineVisibility(ByVal visible As Boolean)
            m_lines("solution").Visible = visible
            For Each line As XLine In m_expandedLines1
                line.Visible = visible
            Next
            For Each line As XLine In m_expandedLines2
                line.Visible = visible
            Next
        End Sub

        ''' <summary>
        ''' Shifts every label and line by the same amount, keeping the layout from SetLocationLeft
        ''' intact.
        ''' </summary>
        Public Overrides Sub AdjustLocationLeft(ByVal leftAdjustment As Integer)
            MyBase.AdjustLocationLeft(leftAdjustment)
            For Each label As XLabel In m_labels
                label.Left += leftAdjustment
            Next
            For Each line As XLine In m_lines
                line.X1 += leftAdjustment : line.X2 += leftAdjustment
            Next

            'expanded lines
            For Each line As XLine In m_expandedLines1
                line.X1 += leftAdjustment : line.X2 += leftAdjustment
            Next
            For Each line As XLine In m_expandedLines2
                line.X1 += leftAdjustment : line.X2 += leftAdjustment
            Next
        End Sub

        Public Overrides Sub AdjustLocationTop(ByVal topAdjustment As Integer)
            MyBase.AdjustLocationTop(topAdjustment)
            For Each label As XLabel In m_labels
                label.Top += topAdjustment
            Next
            For Each line As XLine In m_lines
                line.Y1 += topAdjustment : line.Y2 += topAdjustment
            Next
            'expanded lines
            For Each line As XLine In m_expandedLines1
                line.Y1 += topAdjustment : line.Y2 += topAdjustment
            Next
            For Each line As XLine In m_expandedLines2
                line.Y1 += topAdjustment : line.Y2 += topAdjustment
            Next
        End Sub

#End Region

#Region " Cloneable (not inherited) "

        ''' <summary>
        ''' MemberwiseClone alone would leave the copy sharing collections and the value set with
        ''' this exercise. Each one is cloned so that editing or moving the copy leaves the original
        ''' alone.
        ''' </summary>
        Public Overrides Function Clone() As Object '(Cloneable)
            Dim copy As GreatestCommonFactorExercise
            copy = CType(MyBase.MemberwiseClone, GreatestCommonFactorExercise)

            'DEEP CLONING - Add all subobjects here
            copy.m_valueSet = CType(m_valueSet.Clone, GreatestCommonFactorValueSet)
            copy.m_labels = CType(m_labels.Clone, XLabelCollection)
            copy.m_lines = CType(m_lines.Clone, XLineCollection)
            copy.m_expandedLines1 = CType(m_expandedLines1.Clone, XLineCollection)
            copy.m_expandedLines2 = CType(m_expandedLines2.Clone, XLineCollection)
            copy.ExerciseNumber = CType(ExerciseNumber.Clone, XLabel)
            Return copy
        End Function

#End Region

#Region " Drawing "

        Public Overrides Sub Draw( _
            ByVal graphics As System.Drawing.Graphics, _
            ByVal offsetLeft As Integer, _
            ByVal offsetTop As Integer, _
            ByVal zoom As Single, _
            ByVal myStringFormat As System.Drawing.StringFormat, _
            ByVal drawKey As Boolean)

            ExerciseNumber.Draw(graphics, offsetLeft, offsetTop, zoom, myStringFormat, drawKey)

            For Each label As XLabel In m_labels
                Select Case label.Key
                    ' Factor lists and the solution are answer material, drawn only when drawKey
                    ' is True; Continue For skips the unconditional draw below.
                    Case "solution", "factors1", "factors2" 'Only draw when requested (drawkey is true)
                        If drawKey Then label.Draw(graphics, offsetLeft, offsetTop, zoom, myStringFormat, drawKey)
                        Continue For
                    Case Else ' Always draw
                End Select
                label.Draw(graphics, offsetLeft, offsetTop, zoom, myStringFormat, drawKey)
            Next

            'Lines
            For Each line As XLine In m_lines
                If line.Visible = True Then
                    line.Draw(graphics, offsetLeft, offsetTop, zoom)
                End If
            Next
            'Expanded Lines
            For Each line As XLine In m_expandedLines1
                If line.Visible = True Then
                    line.Draw(graphics, offsetLeft, offsetTop, zoom)
                End If
            Next
            For Each line As XLine In m_expandedLines2
                If line.Visible = True Then
                    line.Draw(graphics, offsetLeft, offsetTop, zoom)
                End If
            Next
        End Sub

#End Region

#Region " XML Writing "

        ''' <summary>
        ''' Returns Nothing and writes nothing; saving goes through
        ''' GreatestCommonFactorValueSet.WriteXml.
        ''' </summary>
        Public Overrides Function WriteXml(ByVal writer As System.Xml.XmlTextWriter) As System.Xml.XmlTextWriter
            'We don't use this method anymore: only valuesets are saved in XML
            Return Nothing
        End Function


#End Region

    End Class

    ''' <summary>
    ''' Holds the two input numbers and the strings derived from them. Only Value1 and Value2 are
    ''' stored in XML; Factors1, Factors2 and Solution stay empty or stale until CalculateSolution
    ''' runs.
    ''' </summary>
    Public Class GreatestCommonFactorValueSet
        Implements ICloneable

#Region " Properties "

        'inputs
        Private _value1 As Integer
        Public Property Value1() As Integer
            Get
                Return _value1
            End Get
            Set(ByVal Value As Integer)
                _value1 = Value
            End Set
        End Property

        Private _value2 As Integer
        Public Property Value2() As Integer
            Get
                Return _value2
            End Get
            Set(ByVal Value As Integer)
                _value2 = Value
            End Set
        End Property

        'results
        Private _factors1 As String
        Public Property Factors1() As String
            Get
                Return _factors1
            End Get
            Set(ByVal Value As String)
                _factors1 = Value
            End Set
        End Property

        Private _factors2 As String
        Public Property Factors2() As String
            Get
                Return _factors2
            End Get
            Set(ByVal Value As String)
                _factors2 = Value
            End Set
        End Property

        Private _solution As String
        Public Property Solution() As String
            Get
                Return _solution
            End Get
            Set(ByVal Value As String)
                _solution = Value
            End Set
        End Property


        ''' <summary>
        ''' When True, the factor lists may start at 1 and include the number itself; when False
        ''' they start at 2 and stop before the number.
        ''' </summary>
        Private _includeOneAndNumber As Boolean
        Public Property IncludeOneAndNumber() As Boolean
            Get
                Return _includeOneAndNumber
            End Get
            Set(ByVal Value As Boolean)
                _includeOneAndNumber = Value
            End Set
        End Property

#End Region

        ''' <summary>
        ''' The GCF is computed first because GetFactors uses it as the upper bound for both lists.
        ''' </summary>
        Public Sub CalculateSolution()
            Dim greatestFactor As Integer = GCF(Value1, Value2)
            Solution = Utilities.NumberToCurrentCultureFormat(greatestFactor)
            Factors1 = GetFactors(Value1, IncludeOneAndNumber, greatestFactor)
            Factors2 = GetFactors(Value2, IncludeOneAndNumber, greatestFactor)
        End Sub

        ''' <summary>
        ''' Euclid's algorithm on absolute values. For example, 12 and 18: swap to 18 and 12, 18 Mod
        ''' 12 = 6, swap to 12 and 6, 12 Mod 6 = 0, which returns 6.
        ''' </summary>
        Private Shared Function GCF(ByVal value1 As Integer, ByVal value2 As Integer) As Integer
            Dim temp As Integer

            value1 = Math.Abs(value1)
            value2 = Math.Abs(value2)

            Do
                If value1 < value2 Then
                    temp = value1
                    value1 = value2
                    value2 = temp
                End If

                ' When either input is zero, the swap leaves the zero in value2 and the function
                ' returns 1; for example, 0 and 5 give 1.
                If value2 = 0 Then
                    Return 1
                End If

                ' The loop swaps whenever the remainder becomes the smaller value, so value2
                ' always holds the latest divisor when value1 reaches 0.
                value1 = value1 Mod value2 'modulus operator returns remainder of value1/value2
            Loop Until value1 = 0

            Return value2
        End Function

        ''' <summary>
        ''' Lists the divisors of number up to the greatest common factor only, joined with ", ".
        ''' </summary>
        Private Shared Function GetFactors( _
            ByVal number As Integer, _
            ByVal includeOneAndOriginal As Boolean, _
            ByVal greatestCommonFactor As Integer) _
        As String
            Dim currentFactors As New StringBuilder
            Dim factorsString As String

            ' For example, 12 with a GCF of 6 gives "1, 2, 3, 4, 6"; the loop exits as soon as i
            ' passes 6.
            If includeOneAndOriginal = True Then
                For i As Integer = 1 To number
                    If i > greatestCommonFactor Then
                        Exit For
                    End If
                    If number Mod i = 0 Then
                        currentFactors.Append(", " & i)
                    End If
                Next
            Else
                ' For example, 12 with a GCF of 6 gives "2, 3, 4, 6". 6 with a GCF of 6 gives "2,
                ' 3", because the number itself is excluded by the upper bound.
                For i As Integer = 2 To number - 1
                    If i > greatestCommonFactor Then
                        Exit For
                    End If
                    If number Mod i = 0 Then
                        currentFactors.Append(", " & i)
                    End If
                Next
            End If

            factorsString = currentFactors.ToString

            ' Every entry was appended with a leading ", ", so Substring(2) removes the first
            ' separator.
            If currentFactors.Length > 1 Then      'Remove leading comma
                factorsString = factorsString.Substring(2)
            End If

            ' An empty list, such as 7 with a GCF of 1 without one and the number, or any zero or
            ' negative number, shows "None".
            If factorsString = String.Empty Then
                factorsString = "None"
            End If

            Return factorsString
        End Function

#Region " ICloneable Shallow Copy "

        ''' <summary>
        ''' Writes a "valueSet" element with value1 and value2 attributes in invariant culture. A
        ''' null writer writes nothing and is returned as is.
        ''' </summary>
        Public Function WriteXml(ByVal writer As System.Xml.XmlTextWriter) As System.Xml.XmlTextWriter
            If Not writer Is Nothing Then
                writer.WriteStartElement("valueSet")
                writer.WriteAttributeString("value1", Me.Value1.ToString(Globalization.CultureInfo.InvariantCulture))
                writer.WriteAttributeString("value2", Me.Value2.ToString(Globalization.CultureInfo.InvariantCulture))
                writer.WriteEndElement()
            End If
            Return writer
        End Function

        ''' <summary>
        ''' Attributes are read by position, the first into Value1 and the second into Value2,
        ''' matching the order WriteXml uses. The derived strings are not read, so CalculateSolution
        ''' has to run afterwards.
        ''' </summary>
        Public Sub ReadXml(ByVal iterator As XPathNodeIterator)
            If Not iterator Is Nothing Then
                'read attributes of main element
                iterator.Current.MoveToFirstAttribute()
                Me.Value1 = Utilities.IntegerStringToInvariantInteger(iterator.Current.Value)
                iterator.Current.MoveToNextAttribute()
                Me.Value2 = Utilities.IntegerStringToInvariantInteger(iterator.Current.Value)
            End If
        End Sub

        ''' <summary>
        ''' All fields are Integers, Strings or a Boolean, so the memberwise copy shares no
        ''' changeable state with the original.
        ''' </summary>
        Public Function Clone() As Object Implements System.ICloneable.Clone
            Dim copy As GreatestCommonFactorValueSet
            copy = CType(MyBase.MemberwiseClone, GreatestCommonFactorValueSet)
            Return copy
        End Function

#End Region

    End Class

End Namespace
