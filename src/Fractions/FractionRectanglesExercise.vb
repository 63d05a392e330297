Imports ZallaLor.MathResourceStudio5.Components
Imports ZallaLor.MathResourceStudio5.Items
Imports System.Xml
Namespace Fractions
    Public Class FractionRectanglesExercise
        Inherits Exercise
        Private m_labels As New XLabelCollection()
        Private m_lines As New XLineCollection()
        Private m_fractionLabel As New XFractionLabel
        Private m_rectangle As New FractionRectangle


        Friend Property ValueSet As New FractionRectanglesValueSet()

        Public Sub New(ByVal valueSet As FractionRectanglesValueSet)
            Me.ValueSet = valueSet
            ' ReducedFraction must already be set, because UpdateValues throws on Nothing.
            UpdateValues(valueSet.ReducedFraction)
        End Sub

        ''' <summary>
        ''' Later code looks these parts up by the keys "equals" and "answerLine", so this must run
        ''' before layout or drawing.
        ''' </summary>
        Public Overrides Sub CreateStructure()
            m_lines.Clear()
            m_labels.Clear()

            Dim equals As New XLabel()
            m_labels.Add(equals, "equals")

            Dim answerLine As New XLine
            m_lines.Add(answerLine, "answerLine")
        End Sub

        Public Sub RefreshStructureFormat(ByVal font As Font, ByVal reducedFont As Font, ByVal color As Color, ByVal keyColor As Color, ByVal shadingColor As Color)
            'first we need to make sure we get the fraction correctly set up before we use it up below to create the rectangle'

            Select Case ValueSet.Task
                ' In IdentifyFraction the fraction is the answer, so both label colours are the
                ' key colour. The rectangle is given as shaded in the plain shading colour.
                Case FractionRectanglesTaskEnumeration.IdentifyFraction
                    m_fractionLabel.Update(font, reducedFont, keyColor, keyColor)

                    ' The rectangle is built from the unreduced Fraction, while the label shows
                    ' ReducedFraction. With LowestTerms set, 2/4 draws four parts but can be
                    ' labelled 1/2.
                    m_rectangle.Create(ValueSet.Fraction, False, shadingColor, font.Size)

                ' In ShadeFraction the label is the prompt and the rectangle shading is the
                ' answer, so it takes the key colour.
                Case FractionRectanglesTaskEnumeration.ShadeFraction
                    m_fractionLabel.Update(font, reducedFont, color, keyColor)

                    m_rectangle.Create(ValueSet.Fraction, True, keyColor, font.Size)
            End Select

            m_labels("equals").Text = My.Resources.SymbolEquivalent
            m_labels("equals").Font = font
            m_labels("equals").Alignment = StringAlignment.Center
            m_labels("equals").Color = color


            For Each answerLine In m_lines
                answerLine.Color = color
            Next
        End Sub

        Public Sub UpdateValues(ByVal fraction As Fraction)
            If fraction Is Nothing Then
                Throw New ArgumentNullException("fraction")
            End If

            Dim num, denom As Integer          'numerator, denominator'
            num = fraction.Numerator
            denom = fraction.Denominator
            Dim card As Integer = fraction.CardinalNumber

            m_fractionLabel.SetValues(num, denom, card)
        End Sub

        ''' <summary>
        ''' Each part's own size must be known before the inner width and height are summed.
        ''' </summary>
        Public Overrides Sub CalculateDimensions()
            'calculate fraction'
            m_fractionLabel.CalculateDimensions()

            'calculate labels'
            For Each l In m_labels
                l.CalculateDimensions()
            Next

            CalculateInnerWidthHorizontal()
            CalculateInnerHeightHorizontal()
        End Sub

        ''' <summary>
        ''' This sum must match the gaps used in SetLocationLeft: 2 before the first item, then 2
        ''' after each of the first two. For example, fraction 20, equals 10 and rectangle 60 give
        ''' 2+20+2+10+2+60 = 96.
        ''' </summary>
        Private Sub CalculateInnerWidthHorizontal()
            Dim innerWidth As Integer
            innerWidth += 2 'start, add a bit of padding'
            innerWidth += m_fractionLabel.Width 'fraction + padding'
            innerWidth += 2 'padding before equals sign'
            innerWidth += m_labels("equals").Width
            innerWidth += 2 'padding after equals sign'
            innerWidth += m_rectangle.Width


            Me.InnerWidth = innerWidth
            Me.OuterWidth = innerWidth + Me.ExerciseNumberingAreaWidth
        End Sub

        ''' <summary>
        ''' Only the fraction label and the rectangle decide the height; the equals sign is not
        ''' counted.
        ''' </summary>
        Private Sub CalculateInnerHeightHorizontal()
            'we are going to assume that the rectangle and the fraction label are about the same'
            'if the fraction label is taller, use that, otherwise use the rectangle'
            If m_fractionLabel.Height > m_rectangle.Height Then
                InnerHeight = m_fractionLabel.Height
            Else
                InnerHeight = m_rectangle.Height
            End If
        End Sub

        Public Overrides Sub SetLocationLeft(ByVal left As Integer, ByVal columnWidth As Integer)
            MyBase.SetLocationLeft(left, columnWidth)

            Dim incrementedLeft As Integer = left

            incrementedLeft += Me.ExerciseNumberingAreaWidth
            incrementedLeft += 2        'buffer before items start'

            Select Case ValueSet.Task
                Case FractionRectanglesTaskEnumeration.IdentifyFraction
                    SetLocationLeftIdentifyFraction(incrementedLeft, columnWidth)

                Case FractionRectanglesTaskEnumeration.ShadeFraction
                    SetLocationLeftShadeFraction(incrementedLeft, columnWidth)
            End Select
        End Sub

        Private Sub SetLocationLeftShadeFraction(ByVal incrementedLeft As Integer, ByVal columnWidth As Integer)
            m_fractionLabel.SetHorizontalLeft(incrementedLeft)                                       'start, don't buffer (we've already took account for this)'
            incrementedLeft += m_fractionLabel.Width + 2       'increment left with width of items + 2 points to put a bit of space between everything'

            m_labels("equals").Left = incrementedLeft                                       'start, don't buffer (we've already took account for this)'
            incrementedLeft += m_labels("equals").Width + 2   'increment left with width of items + 2 points to put a bit of space between everything'

            m_rectangle.SetLocationLeft(incrementedLeft)
            m_lines("answerLine").X1 = incrementedLeft
            m_lines("answerLine").X2 = Left + columnWidth
        End Sub

        Private Sub SetLocationLeftIdentifyFraction(ByVal incrementedLeft As Integer, ByVal columnWidth As Integer)
            m_rectangle.SetLocationLeft(incrementedLeft)
            incrementedLeft += m_rectangle.Width + 2      'increment left with width of items + 2 points to put a bit of space between everything'

            m_labels("equals").Left = incrementedLeft                                       'start, don't buffer (we've already took account for this)'
            incrementedLeft += m_labels("equals").Width + 2   'increment left with width of items + 2 points to put a bit of space between everything'

            m_fractionLabel.SetHorizontalLeft(incrementedLeft)                                       'start, don't buffer (we've already took account for this)'

            m_lines("answerLine").X1 = incrementedLeft
            m_lines("answerLine").X2 = Left + columnWidth
        End Sub


        Public Overrides Sub SetLocationTop(ByVal top As Integer)
            MyBase.SetLocationTop(top)

            m_fractionLabel.SetLocationTop(top)                         'only a fraction label, not a space. Use the actual height or it will push'
            'everything down'

            Dim equalsTop As Integer = top + m_fractionLabel.Height \ 2 - m_labels("equals").Height \ 2
            m_labels("equals").Top = equalsTop   'because everything is based on the fraction height we need to center this respective'
            'to that height

            m_rectangle.SetLocationTop(top)
            ' The answer line is horizontal and sits at the bottom edge of the fraction label.
            m_lines("answerLine").Y1 = m_fractionLabel.Top + m_fractionLabel.Height
            m_lines("answerLine").Y2 = m_fractionLabel.Top + m_fractionLabel.Height
        End Sub

        ''' <summary>
        ''' Every drawn part must be shifted here and in AdjustLocationTop, or it will drift from
        ''' the rest after a move.
        ''' </summary>
        Public Overrides Sub AdjustLocationLeft(ByVal leftAdjustment As Integer)
            MyBase.AdjustLocationLeft(leftAdjustment)
            m_rectangle.AdjustLocationLeft(leftAdjustment)
            m_fractionLabel.AdjustLocationLeft(leftAdjustment)

            For Each l In m_labels
                l.Left += leftAdjustment
            Next

            For Each x In m_lines
                x.X1 += leftAdjustment
                x.X2 += leftAdjustment
            Next
        End Sub

        Public Overrides Sub AdjustLocationTop(ByVal topAdjustment As Integer)
            MyBase.AdjustLocationTop(topAdjustment)
            m_rectangle.AdjustLocationTop(topAdjustment)
            m_fractionLabel.AdjustLocationTop(topAdjustment)

            For Each l In m_labels
                l.Top += topAdjustment
            Next

            For Each x In m_lines
                x.Y1 += topAdjustment
                x.Y2 += topAdjustment
            Next
        End Sub

        Public Overrides Sub ApplyFontColorChange(ByVal newColor As Color)
            Select Case ValueSet.Task
                Case FractionRectanglesTaskEnumeration.ShadeFraction
                    m_fractionLabel.SetColor(newColor)
            End Select

            m_labels("equals").Color = newColor

            'change all the answer lines'
            For Each x In m_lines
                x.Color = newColor
            Next
        End Sub

        Public Overrides Sub SetAnswerLineVisibility(ByVal visible As Boolean)
            m_lines("answerLine").Visible = visible
        End Sub

        ''' <summary>
        ''' The key colour goes to whichever part holds the answer for the current task.
        ''' </summary>
        Public Overrides Sub ApplyKeyColorChange(ByVal keyColor As System.Drawing.Color)
            Select Case ValueSet.Task
                Case FractionRectanglesTaskEnumeration.IdentifyFraction
                    m_fractionLabel.SetColor(keyColor)

                Case FractionRectanglesTaskEnumeration.ShadeFraction
                    m_rectangle.SetKeyColor(keyColor)
            End Select
        End Sub

        ''' <summary>
        ''' In IdentifyFraction the fraction label is drawn only for the key, and only this task
        ''' draws the answer line. In ShadeFraction the label is always drawn.
        ''' </summary>
        Public Overrides Sub Draw(ByVal graphics As System.Drawing.Graphics, ByVal offsetLeft As Integer, ByVal offsetTop As Integer, ByVal zoom As Single, ByVal myStringFormat As System.Drawing.StringFormat, ByVal drawKey As Boolean)
            ExerciseNumber.Draw(graphics, offsetLeft, offsetTop, zoom, myStringFormat, drawKey)

            Select Case ValueSet.Task
                Case FractionRectanglesTaskEnumeration.IdentifyFraction
                    m_rectangle.Draw(graphics, offsetLeft, offsetTop, zoom, drawKey)
                    If drawKey Then
                        m_fractionLabel.Draw(graphics, offsetLeft, offsetTop, zoom, myStringFormat, drawKey)
                    End If

                    For Each x In m_lines
                        x.Draw(graphics, offsetLeft, offsetTop, zoom)
                    Next

                Case FractionRectanglesTaskEnumeration.ShadeFraction
                    m_fractionLabel.Draw(graphics, offsetLeft, offsetTop, zoom, myStringFormat, drawKey)
                    m_rectangle.Draw(graphics, offsetLeft, offsetTop, zoom, drawKey)
            End Select

            m_labels("equals").Draw(graphics, offsetLeft, offsetTop, zoom, myStringFormat, drawKey)
        End Sub

        Public Overrides Function AcquireFormattedSolution() As String
            Return ValueSet.AcquireFormattedSolution()
        End Function

        ''' <summary>
        ''' This returns True only when the dialog closes with OK. Fraction must be set before
        ''' CalculateSolution, and that before UpdateValues, or the label shows a stale value. The
        ''' rectangle is rebuilt only in RefreshStructureFormat.
        ''' </summary>
        Public Overrides Function Edit() As Boolean
            Using editor As New FractionRectanglesEditor()
            editor.GroupBox1.Text = Me.ExerciseNumber.Text

            editor.Setup(ValueSet.Fraction)
            Dim result As DialogResult = editor.ShowDialog()

            If result = System.Windows.Forms.DialogResult.OK Then
                'update the value set based on the result from editing'
                ValueSet.Fraction = editor.AcquireEditedValues()

                'recalculate the solution '
                ValueSet.CalculateSolution()

                'refresh the structure'
                UpdateValues(ValueSet.ReducedFraction)

                Return True
            Else
                Return False
            End If
            End Using
        End Function

        ''' <summary>
        ''' MemberwiseClone shares references, so the value set and each drawable part are cloned to
        ''' let the copy be edited and moved on its own.
        ''' </summary>
        Public Overrides Function Clone() As Object
            Dim other As FractionRectanglesExercise = DirectCast(Me.MemberwiseClone, FractionRectanglesExercise)
            other.ValueSet = DirectCast(ValueSet.Clone, FractionRectanglesValueSet)
            other.m_rectangle = DirectCast(m_rectangle.Clone, FractionRectangle)
            other.m_fractionLabel = DirectCast(m_fractionLabel.Clone, XFractionLabel)
            other.m_labels = DirectCast(m_labels.Clone, XLabelCollection)
            other.m_lines = DirectCast(m_lines.Clone, XLineCollection)
            other.ExerciseNumber = DirectCast(Me.ExerciseNumber.Clone, XLabel)
            Return other
        End Function

        Public Overrides Function WriteXml(ByVal writer As System.Xml.XmlTextWriter) As System.Xml.XmlTextWriter
            Return Nothing
        End Function

    End Class

    Public Class FractionRectanglesValueSet
        Implements ICloneable

        Public Property Fraction As Fraction
        Public Property ReducedFraction As Fraction
        Public Property Task As FractionRectanglesTaskEnumeration = FractionRectanglesTaskEnumeration.IdentifyFraction

        Public Property LowestTerms As Boolean

        ''' <summary>
        ''' With LowestTerms set, the fraction is cloned before reducing so Fraction itself is left
        ''' as entered. Without it, both properties refer to the same instance.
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
        ''' Every task returns the same text, the reduced fraction.
        ''' </summary>
        Public Function AcquireFormattedSolution() As String
            Select Case Task
                Case FractionRectanglesTaskEnumeration.IdentifyFraction
                    Return ReducedFraction.ToString
                Case FractionRectanglesTaskEnumeration.ShadeFraction
                    Return ReducedFraction.ToString
                Case Else
                    Return ReducedFraction.ToString
            End Select
        End Function

        ''' <summary>
        ''' A writer of Nothing writes nothing and is returned as is.
        ''' </summary>
        Public Function WriteXml(ByVal writer As XmlTextWriter) As XmlTextWriter
            If writer IsNot Nothing Then
                writer.WriteStartElement("valueSet")
                ' The task is stored as its integer value, and lowestTerms as the text CStr gives,
                ' which CBool reads back.
                writer.WriteAttributeString("task", CStr(CInt(Task)))
                writer.WriteAttributeString("lowestTerms", CStr(LowestTerms))

                writer = Fraction.WriteXml(writer)

                writer.WriteEndElement()
            End If

            Return writer
        End Function

        Public Sub ReadXml(ByVal iterator As XPath.XPathNodeIterator)
            If iterator IsNot Nothing Then        'this isn't null the first time we are calling this method but it may become null as it's created in the first ReadXml'
                iterator.Current.MoveToFirstAttribute()
                ' ReadXml reads the attributes by position, not by name: the first must be the
                ' task as an integer and the second must be lowestTerms. This must match the order
                ' WriteXml writes them in.
                Task = CType(CInt(iterator.Current.Value), FractionRectanglesTaskEnumeration)

                iterator.Current.MoveToNextAttribute()
                LowestTerms = CBool(iterator.Current.Value)


                ' This returns the navigator from the attribute to the valueSet element before the
                ' fraction reads start.
                iterator.Current.MoveToParent()

                Fraction = New Fraction()            'this is the fraction tool fraction'
                Fraction.ReadXml(iterator)

                ' The reduced fraction is not stored; it is worked out again from Fraction.
                CalculateSolution()
            End If
        End Sub

        ''' <summary>
        ''' Only Fraction is cloned; ReducedFraction still refers to the original's instance until
        ''' CalculateSolution runs on the copy.
        ''' </summary>
        Public Function Clone() As Object Implements System.ICloneable.Clone
            Dim other As FractionRectanglesValueSet = DirectCast(MyClass.MemberwiseClone, FractionRectanglesValueSet)
            other.Fraction = DirectCast(Me.Fraction.Clone, Fraction)

            Return other
        End Function
    End Class
End Namespace
