' Builds one-sided pre-algebra equations and lays them out as exercises. The value set turns an
' operation name and numbers into an equation text and an answer text, adjusting the numbers so
' results stay whole or non-negative. The exercise shows these texts as an expression label and an
' answer label on one row, with an answer line under the answer. CreateStructure must run before
' formatting, positioning or drawing, because those look labels and the line up by key. The answer
' label is drawn only when the key is requested.
Imports System.Drawing
Imports System.Xml
Imports ZallaLor.MathResourceStudio5.Components
Imports VisualHint.SmartPropertyGrid
Imports ZallaLor.MathResourceStudio5.Enumerations
Imports ZallaLor.MathResourceStudio5.MyMath
Imports ZallaLor.MathResourceStudio5.Items

Namespace Algebra
#Region "PreAlgebraEquations1Side"
    ''' <summary>
    ''' The keys "expression" and "answer" used throughout are created in CreateStructure.
    ''' </summary>
    Public Class PreAlgebraEquations1SideExercise
        Inherits Exercise

        Private _labels As New XLabelCollection
        Private _lines As New XLineCollection

        ''' <summary>
        ''' The constructor replaces this instance with the caller's object, so the exercise and the
        ''' caller share the same value set.
        ''' </summary>
        Private _valueSet As New PreAlgebraEquations1SideValueSet

        Public Sub New(ByVal valueSet As PreAlgebraEquations1SideValueSet)
            _valueSet = valueSet
        End Sub

#Region "Exercise Methods"
        ''' <summary>
        ''' Clears and rebuilds the collections; adding expression before answer fixes their
        ''' left-to-right order in width summing and positioning.
        ''' </summary>
        Public Overrides Sub CreateStructure()
            _labels.Clear()
            _lines.Clear()

            ' Create Labels
            Dim label, label2 As XLabel
            Dim line As XLine

            label = New XLabel
            label.Alignment = StringAlignment.Center
            _labels.Add(label, "expression")

            label2 = New XLabel
            label2.Alignment = StringAlignment.Center
            _labels.Add(label2, "answer")

            line = New XLine
            _lines.Add(line, "answer")
        End Sub

        ''' <summary>
        ''' Label texts come from the value set, so it must already hold Expression and Answer. The
        ''' answer label's key color overrides the color set just above. Each label's size is
        ''' recomputed after its font and text change, so the later width sums are current.
        ''' </summary>
        Public Sub RefreshStructureFormat(ByVal font As Font, ByVal color As Color, ByVal keyColor As Color)
            ' Format and position labels
            Dim label As XLabel
            Dim line As XLine
            For Each label In _labels
                With label
                    .Font = font
                    .Color = color
                    Select Case label.Key
                        Case "expression"
                            label.Text = _valueSet.Expression
                        Case "answer"
                            label.Text = _valueSet.Answer
                            label.Color = keyColor
                    End Select
                    label.CalculateDimensions()
                End With
            Next

            For Each line In _lines
                With line
                    .Color = color
                End With
            Next
        End Sub

        Public Overrides Sub CalculateDimensions()
            CalculateInnerWidthHorizontal()
            CalculateInnerHeightHorizontal()
        End Sub

        ''' <summary>
        ''' Sums the label widths. For example, widths of 120 and 40 give an inner width of 160;
        ''' with a numbering area of 30, the outer width is 190.
        ''' </summary>
        Private Sub CalculateInnerWidthHorizontal()
            Dim i As Integer = 0
            Dim width As Integer = 0
            For i = 0 To _labels.Count - 1
                width += _labels(i).Width
            Next
            Me.InnerWidth = width
            Me.OuterWidth = (width + Me.ExerciseNumberingAreaWidth)
        End Sub

        ''' <summary>
        ''' The height comes from the expression label alone; both labels get the same font in
        ''' RefreshStructureFormat.
        ''' </summary>
        Private Sub CalculateInnerHeightHorizontal()
            Me.InnerHeight = _labels("expression").Height
        End Sub

        ''' <summary>
        ''' Feeds the set-wide maximum that sets every exercise's answer line width.
        ''' </summary>
        Public Overrides Function AcquireAnswerLabelWidth() As Integer
            Return (_labels("answer").Width)
        End Function

        ''' <summary>
        ''' Labels are placed one after another, starting past the numbering area. The line starts
        ''' at the answer label and ends at the column's right edge. For example, with left 100,
        ''' numbering 20 and expression width 120, the expression sits at 120 and the answer at 240;
        ''' a column width of 300 runs the line from 240 to 400.
        ''' </summary>
        Public Overrides Sub SetLocationLeft(ByVal left As Integer, ByVal columnWidth As Integer)
            MyBase.SetLocationLeft(left, columnWidth)
            Dim label As XLabel
            Dim tempLeft As Integer = left + Me.ExerciseNumberingAreaWidth
            For Each label In _labels
                label.Left = tempLeft
                tempLeft += label.Width
            Next
            _lines("answer").X1 = _labels("answer").Left
            _lines("answer").X2 = left + columnWidth
        End Sub

        ''' <summary>
        ''' All labels share one top, and the line runs level along the bottom edge of the answer
        ''' label.
        ''' </summary>
        Public Overrides Sub SetLocationTop(ByVal top As Integer)
            MyBase.SetLocationTop(top)

            Dim label As XLabel
            For Each label In _labels
                label.Top = Me.Top
            Next
            _lines("answer").Y1 = _labels("answer").Top + _labels("answer").Height
            _lines("answer").Y2 = _labels("answer").Top + _labels("answer").Height
        End Sub

        ''' <summary>
        ''' Only the answer label changes color; the answer line keeps the font color.
        ''' </summary>
        Public Overrides Sub ApplyKeyColorChange(ByVal keyColor As System.Drawing.Color)
            With _labels("answer")
                .Color = keyColor
            End With
        End Sub

        Public Overrides Sub SetAnswerLineVisibility(ByVal visible As Boolean)
            _lines("answer").Visible = visible
        End Sub
        ''' <summary>
        ''' Shows that no editor exists and returns the default False.
        ''' </summary>
        Public Overrides Function Edit() As Boolean
            MessageBox.Show(My.Resources.MessageNoEditor, My.Application.Info.ProductName, MessageBoxButtons.OK, MessageBoxIcon.Information, MessageBoxDefaultButton.Button1, Utilities.GetMessageBoxOptions)
        End Function

        Public Overrides Function AcquireFormattedSolution() As String
            Return _valueSet.Answer
        End Function
#End Region

#Region "ICloneable"
        ''' <summary>
        ''' The answer label is skipped so it keeps the key color, while the lines follow the font
        ''' color.
        ''' </summary>
        Public Overrides Sub ApplyFontColorChange(ByVal newColor As System.Drawing.Color)
            Dim label As XLabel
            Dim line As XLine
            For Each label In _labels
                If label.Key <> "answer" Then
                    label.Color = newColor
                End If
            Next
            For Each line In _lines
                line.Color = newColor
            Next
        End Sub
        ''' <summary>
        ''' Shifts every label and both ends of each line, so the layout moves as one block.
        ''' </summary>
        Public Overrides Sub AdjustLocationLeft(ByVal leftAdjustment As Integer)
            MyBase.AdjustLocationLeft(leftAdjustment)

            Dim label As XLabel
            Dim line As XLine
            For Each label In _labels
                With label
                    .Left += leftAdjustment
                End With
            Next
            For Each line In _lines
                With line
                    .X1 += leftAdjustment
                    .X2 += leftAdjustment
                End With
            Next
        End Sub
        Public Overrides Sub AdjustLocationTop(ByVal topAdjustment As Integer)
            MyBase.AdjustLocationTop(topAdjustment)

            Dim label As XLabel
            Dim line As XLine
            For Each label In _labels
                With label
                    .Top += topAdjustment
                End With
            Next
            For Each line In _lines
                With line
                    .Y1 += topAdjustment
                    .Y2 += topAdjustment
                End With
            Next
        End Sub
        ''' <summary>
        ''' After the memberwise copy, the value set, label and line collections and the exercise
        ''' number are replaced with their Clone results, so the copy holds its own objects rather
        ''' than references to the original's.
        ''' </summary>
        Public Overrides Function Clone() As Object
            Dim o As PreAlgebraEquations1SideExercise = MyBase.MemberwiseClone
            o._valueSet = _valueSet.Clone
            o._labels = _labels.Clone
            o._lines = _lines.Clone
            o.ExerciseNumber = ExerciseNumber.Clone
            Return o
        End Function
#End Region
#Region "IDrawable"
        ''' <summary>
        ''' The answer text is drawn only for the key, but a visible answer line is drawn in both
        ''' cases, which leaves a blank line to write on.
        ''' </summary>
        Public Overrides Sub Draw(ByVal graphics As Graphics, ByVal offsetLeft As Integer, ByVal offsetTop As Integer, ByVal zoom As Single, ByVal myStringFormat As StringFormat, ByVal drawKey As Boolean)
            Me.ExerciseNumber.Draw(graphics, offsetLeft, offsetTop, zoom, myStringFormat, drawKey)

            Dim label As XLabel
            Dim line As XLine

            For Each label In _labels
                If label.Key = "answer" Then
                    If drawKey Then
                        label.Draw(graphics, offsetLeft, offsetTop, zoom, myStringFormat, drawKey)
                    End If
                Else
                    label.Draw(graphics, offsetLeft, offsetTop, zoom, myStringFormat, drawKey)
                End If
            Next
            For Each line In _lines
                If line.Visible Then
                    line.Draw(graphics, offsetLeft, offsetTop, zoom)
                End If
            Next
        End Sub
#End Region
#Region "IXmlWritable"
        Public Overrides Function WriteXml(ByVal writer As XmlTextWriter) As XmlTextWriter
        End Function
#End Region

    End Class
    ''' <summary>
    ''' Holds an equation's inputs and the expression and answer texts built from them.
    ''' </summary>
    Public Class PreAlgebraEquations1SideValueSet
        Implements ICloneable

        Private _operation As String = String.Empty
        Private _number As Decimal
        Private _variable As Decimal
        Private _factor As Decimal
        Private _variableLetter As String = String.Empty
        Private _variablePosition As Integer
        ''' <summary>
        ''' 0 writes the variable side first and the result after the equivalence sign; any other
        ''' value puts the result first.
        ''' </summary>
        Private _variableSide As Integer

        Private _answer As String = String.Empty
        Private _expression As String = String.Empty

        Public Property Operation() As String
            Get
                Return _operation
            End Get
            Set(ByVal value As String)
                _operation = value
            End Set
        End Property
        Public Property Number() As Decimal
            Get
                Return _number
            End Get
            Set(ByVal value As Decimal)
                _number = value
            End Set
        End Property
        Public Property Variable() As Decimal
            Get
                Return _variable
            End Get
            Set(ByVal value As Decimal)
                _variable = value
            End Set
        End Property
        Public Property Factor() As Decimal
            Get
                Return _factor
            End Get
            Set(ByVal value As Decimal)
                _factor = value
            End Set
        End Property
        Public Property VariableLetter() As String
            Get
                Return _variableLetter
            End Get
            Set(ByVal value As String)
                _variableLetter = value
            End Set
        End Property
        Public Property VariablePosition() As Integer
            Get
                Return _variablePosition
            End Get
            Set(ByVal value As Integer)
                _variablePosition = value
            End Set
        End Property
        Public Property VariableSide() As Integer
            Get
                Return _variableSide
            End Get
            Set(ByVal value As Integer)
                _variableSide = value
            End Set
        End Property
        Public Property Answer() As String
            Get
                Return _answer
            End Get
            Set(ByVal value As String)
                _answer = value
            End Set
        End Property
        Public Property Expression() As String
            Get
                Return _expression
            End Get
            Set(ByVal value As String)
                _expression = value
            End Set
        End Property

        ''' <summary>
        ''' Builds the expression and answer texts from the operation name and the stored numbers.
        ''' It changes Number, Variable and Factor in place, so a second call starts from the
        ''' adjusted values; for division, for example, it multiplies again. An operation name not
        ''' listed here leaves the operator and result empty.
        ''' </summary>
        Public Sub CalculateSolution()
            Dim op As String = String.Empty
            Dim opFactor As String = String.Empty
            Dim vLetter As String = String.Empty
            Dim vNumber As String = String.Empty
            Dim ans As String = String.Empty
            Dim factor As String = String.Empty

            ' Determine side variable is on.
            Dim vSide As Integer = MyMath.Utilities.GetRandomInteger(0, 2)

            Select Case _operation
                Case "addition"
                    op = My.Resources.SymbolAddition
                    ans = MyMath.Utilities.NumberToCurrentCultureFormat(_number + _variable)
                Case "subtraction"
                    op = My.Resources.SymbolSubtraction
                    Dim t As Decimal = _variable
                    Dim n As Decimal = _number
                    ' The swap keeps the result non-negative. With variable 3 and number 8 they
                    ' are swapped to give "x minus 3 equals 5" with x equal to 8. On the other
                    ' side, variable 8 and number 3 are swapped to give "8 minus x equals 5" with
                    ' x equal to 3.
                    If vSide = 0 Then
                        If _variable < _number Then
                            _variable = n
                            _number = t
                        End If
                        ans = MyMath.Utilities.NumberToCurrentCultureFormat(_variable - _number)
                    Else
                        If _variable > _number Then
                            _variable = n
                            _number = t
                        End If
                        ans = MyMath.Utilities.NumberToCurrentCultureFormat(_number - _variable)
                    End If
                Case "multiplication"
                    op = My.Resources.SymbolMultiplication
                    ans = MyMath.Utilities.NumberToCurrentCultureFormat(_number * _variable)
                Case "division"
                    op = MyMath.Utilities.GetHorizontalDivisionFormat
                    ' The dividend is made a multiple of the divisor so the quotient is whole, and
                    ' a divisor of 0 becomes 2. With variable 4 and number 3, the variable becomes
                    ' 12, giving "x divided by 3 equals 4". With variable 5 and number 6, the
                    ' number becomes 30, giving "30 divided by x equals 6".
                    If vSide = 0 Then
                        If _number = 0 Then _number = 2
                        _variable *= _number
                        ans = MyMath.Utilities.NumberToCurrentCultureFormat(CDec(_variable / _number))
                    Else
                        If _variable = 0 Then _variable = 2
                        _number *= _variable
                        ans = MyMath.Utilities.NumberToCurrentCultureFormat(CDec(_number / _variable))
                    End If
                Case "multiplicationAddition"
                    op = My.Resources.SymbolAddition
                    ' The factor text is set only in the two combined cases; elsewhere the
                    ' variable shows as the bare letter.
                    factor = MyMath.Utilities.NumberToCurrentCultureFormat(_factor)
                    ans = MyMath.Utilities.NumberToCurrentCultureFormat(_number + (_factor * _variable))
                Case "multiplicationSubtraction"
                    If vSide = 0 Then
                        ' The smaller of variable and factor is raised by one until their product
                        ' reaches the number, which keeps the result non-negative. With number 20,
                        ' variable 2 and factor 3, the products are 6, 9, 12, 16 and 20, ending
                        ' with factor 5, variable 4 and result 0.
                        Do While _number > _variable * _factor
                            If _variable < _factor Then
                                _variable += 1
                            Else
                                _factor += 1
                            End If
                        Loop
                        ans = MyMath.Utilities.NumberToCurrentCultureFormat((_factor * _variable) - _number)
                    Else
                        ' The number is raised in steps of 10 until it covers the product. With
                        ' number 5, factor 3 and variable 4, the product 12 lifts the number to
                        ' 15, giving result 3.
                        Do While _number < _variable * _factor
                            _number += 10
                        Loop
                        ans = MyMath.Utilities.NumberToCurrentCultureFormat(_number - (_factor * _variable))
                    End If
                    factor = MyMath.Utilities.NumberToCurrentCultureFormat(_factor)
                    op = My.Resources.SymbolSubtraction
            End Select

            If vSide = 0 Then
                vLetter = factor & _variableLetter
                vNumber = MyMath.Utilities.NumberToCurrentCultureFormat(_number)
            Else
                vLetter = MyMath.Utilities.NumberToCurrentCultureFormat(_number)
                vNumber = factor & _variableLetter
            End If

            If _variableSide = 0 Then
                _expression = vLetter & _
                    " " & op & _
                    " " & vNumber & _
                    " " & My.Resources.SymbolEquivalent & _
                    " " & ans
            Else
                _expression = ans & _
                " " & My.Resources.SymbolEquivalent & _
                " " & vLetter & _
                " " & op & _
                " " & vNumber
            End If

            ' Uses the final variable value after any swap or adjustment above.
            _answer = _variableLetter & _
                " " & My.Resources.SymbolEquivalent & _
                " " & MyMath.Utilities.NumberToCurrentCultureFormat(_variable)
        End Sub

        ''' <summary>
        ''' Only the expression and answer texts are saved; the numeric inputs are not written.
        ''' </summary>
        Public Function WriteXml(ByVal writer As XmlTextWriter) As XmlTextWriter
            If Not writer Is Nothing Then
                'save all the values set for this value set.

                'begin value sets
                writer.WriteStartElement("valueSet")
                writer.WriteAttributeString("expression", Me.Expression)
                writer.WriteAttributeString("answer", Me.Answer)
                'end value set
                writer.WriteEndElement()
            End If
            Return writer
        End Function
        ''' <summary>
        ''' Reads the attributes by position, taking the first as the expression and the next as the
        ''' answer, which matches the order WriteXml writes them in.
        ''' </summary>
        Public Sub ReadXml(ByVal iterator As System.Xml.XPath.XPathNodeIterator)
            If Not iterator Is Nothing Then
                Dim valueSetNavigator As System.Xml.XPath.XPathNavigator = iterator.Current
                valueSetNavigator.MoveToFirstAttribute()
                Me.Expression = valueSetNavigator.Value
                valueSetNavigator.MoveToNextAttribute()
                Me.Answer = valueSetNavigator.Value
            End If
        End Sub
        ''' <summary>
        ''' A memberwise copy is enough, because every field is a Decimal, an Integer or an
        ''' immutable String.
        ''' </summary>
        Public Function Clone() As System.Object Implements System.ICloneable.Clone
            Dim vs As PreAlgebraEquations1SideValueSet = MyBase.MemberwiseClone
            Return vs
        End Function
    End Class
#End Region
End Namespace
