' Holds a mixed number as separate labelled parts: a whole number, a numerator over a denominator
' joined by a divider line, and an optional unit. Positions and draws them as one block. Callers
' fill the text with SetValues, apply fonts and colors with Update, then call CalculateDimensions
' to size the parts and the block. Next they place it with SetHorizontalLeft or SetVerticalLeft
' plus SetLocationTop, and may shift it with the Adjust methods before Draw. A part whose text is
' "#" is treated as absent in layout, drawing and ToString, so the fraction or whole number can be
' left out.
Namespace Components
    Public Class XFractionLabel
        Implements ICloneable

#Region "Properties"
        Private _numerator As New XLabel
        Public Property Numerator() As XLabel
            Get
                Return _numerator
            End Get
            Set(ByVal value As XLabel)
                _numerator = value
            End Set
        End Property

        Private _denominator As New XLabel
        Public Property Denominator() As XLabel
            Get
                Return _denominator
            End Get
            Set(ByVal value As XLabel)
                _denominator = value
            End Set
        End Property

        Private _cardinalNumber As New XLabel
        Public Property CardinalNumber() As XLabel
            Get
                Return _cardinalNumber
            End Get
            Set(ByVal value As XLabel)
                _cardinalNumber = value
            End Set
        End Property

        Private _unit As New XLabel
        Public Property Unit() As XLabel
            Get
                Return _unit
            End Get
            Set(ByVal value As XLabel)
                _unit = value
            End Set
        End Property

        Private _dividerLine As New XLine
        Public Property DividerLine() As XLine
            Get
                Return _dividerLine
            End Get
            Set(ByVal value As XLine)
                _dividerLine = value
            End Set
        End Property

        Private _width As Integer
        Public Property Width() As Integer
            Get
                Return _width
            End Get
            Set(ByVal value As Integer)
                _width = value
            End Set
        End Property

        Private _height As Integer
        Public Property Height() As Integer
            Get
                Return _height
            End Get
            Set(ByVal value As Integer)
                _height = value
            End Set
        End Property

        Private _top As Integer
        Public Property Top() As Integer
            Get
                Return _top
            End Get
            Set(ByVal value As Integer)
                _top = value
            End Set
        End Property

        Private _left As Integer
        Public Property Left() As Integer
            Get
                Return _left
            End Get
            Set(ByVal value As Integer)
                _left = value
            End Set
        End Property

        Private _hideNumerator As Boolean
        Public Property HideNumerator() As Boolean
            Get
                Return _hideNumerator
            End Get
            Set(ByVal value As Boolean)
                _hideNumerator = value
            End Set
        End Property

        Private _hideDenominator As Boolean
        Public Property HideDenominator() As Boolean
            Get
                Return _hideDenominator
            End Get
            Set(ByVal value As Boolean)
                _hideDenominator = value
            End Set
        End Property

        Private _color As Color
        Public Property Color() As Color
            Get
                Return _color
            End Get
            Set(ByVal value As Color)
                _color = value
            End Set
        End Property

        Private _keyColor As Color
        Public Property KeyColor() As Color
            Get
                Return _keyColor
            End Get
            Set(ByVal value As Color)
                _keyColor = value
            End Set
        End Property

        ''' <summary>
        ''' Starts visible, so Draw renders a new instance until a caller turns it off.
        ''' </summary>
        Private _visible As Boolean = True
        Public Property Visible() As Boolean
            Get
                Return _visible
            End Get
            Set(ByVal value As Boolean)
                _visible = value
            End Set
        End Property

        Private _asPercent As Boolean
        Public Property AsPercent() As Boolean
            Get
                Return _asPercent
            End Get
            Set(ByVal value As Boolean)
                _asPercent = value
            End Set
        End Property

        Private _isKey As Boolean
        Public Property IsKey() As Boolean
            Get
                Return _isKey
            End Get
            Set(ByVal value As Boolean)
                _isKey = value
            End Set
        End Property

#End Region

#Region "Methods"
        ''' <summary>
        ''' A zero numerator or denominator gets the SymbolNumber resource text instead of "0". A
        ''' zero whole number becomes that placeholder when the numerator is at least 1, so 0 with
        ''' 3/4 shows only the fraction, while 0 with 0/4 shows "0".
        ''' </summary>
        Public Sub SetValues(ByVal numerator As Decimal, ByVal denominator As Decimal, ByVal wholeNumber As Decimal)
            If numerator <> 0 Then
                Me.Numerator.Text = CStr(numerator)
            Else
                Me.Numerator.Text = My.Resources.Resources.SymbolNumber
            End If
            If denominator <> 0 Then
                Me.Denominator.Text = CStr(denominator)
            Else
                Me.Denominator.Text = My.Resources.Resources.SymbolNumber
            End If
            If wholeNumber <> 0 Then
                ' Non-zero whole numbers go through NumberToCurrentCultureFormat, while numerator
                ' and denominator use plain CStr.
                Me.CardinalNumber.Text = MyMath.Utilities.NumberToCurrentCultureFormat(wholeNumber)
            Else
                If numerator >= 1 Then
                    Me.CardinalNumber.Text = My.Resources.Resources.SymbolNumber
                Else
                    Me.CardinalNumber.Text = CStr(0)
                End If
            End If
        End Sub

        ''' <summary>
        ''' Follows the same rules as the decimal overload, except that a zero whole number with a
        ''' numerator of 1 or more keeps "0" when the fraction sets AllowCardinalNumberZero.
        ''' </summary>
        Public Sub SetValues(ByVal fraction As Fractions.Fraction)
            If fraction.Numerator <> 0 Then
                Me.Numerator.Text = CStr(fraction.Numerator)
            Else
                Me.Numerator.Text = My.Resources.Resources.SymbolNumber
            End If
            If fraction.Denominator <> 0 Then
                Me.Denominator.Text = CStr(fraction.Denominator)
            Else
                Me.Denominator.Text = My.Resources.Resources.SymbolNumber
            End If
            If fraction.CardinalNumber <> 0 Then
                Me.CardinalNumber.Text = MyMath.Utilities.NumberToCurrentCultureFormat(fraction.CardinalNumber)
            Else
                If fraction.Numerator < 1 Then
                    Me.CardinalNumber.Text = CStr(0)
                Else
                    If fraction.AllowCardinalNumberZero = False Then
                        Me.CardinalNumber.Text = My.Resources.Resources.SymbolNumber
                    Else
                        Me.CardinalNumber.Text = CStr(0)
                    End If

                End If

            End If
        End Sub

        ''' <summary>
        ''' Must run after SetValues, because the whole number's alignment is chosen from the
        ''' numerator text set there.
        ''' </summary>
        Public Sub Update(ByVal font As Font, ByVal reducedFont As Font, ByVal color As Color, ByVal keyColor As Color)
            'store colors
            Me.Color = color
            Me.KeyColor = keyColor
            'format numerator
            Me.Numerator.Font = reducedFont
            Me.Numerator.Color = color
            Me.Numerator.Alignment = StringAlignment.Center
            'format denominator
            Me.Denominator.Font = reducedFont
            Me.Denominator.Color = color
            Me.Denominator.Alignment = StringAlignment.Center
            'format cardinal number
            Me.CardinalNumber.Font = font
            Me.CardinalNumber.Color = color
            'format cardinal numbers that fall to the left of the fraction when both fraction and cardinal
            'number are shown
            If Me.Numerator.Text = "#" Then
                Me.CardinalNumber.Alignment = StringAlignment.Center
            Else
                Me.CardinalNumber.Alignment = StringAlignment.Far
            End If
            'format unit
            Me.Unit.Font = font
            Me.Unit.Color = color
            Me.Unit.Alignment = StringAlignment.Center
            'format divider line
            Me.DividerLine.Color = color
        End Sub

        ''' <summary>
        ''' Each part measures itself first, because the block's width and height below are built
        ''' from those part sizes.
        ''' </summary>
        Public Sub CalculateDimensions()
            'calculate dimensions of labels and line
            Me.Numerator.CalculateDimensions()
            Me.Denominator.CalculateDimensions()
            Me.CardinalNumber.CalculateDimensions()
            Me.Unit.CalculateDimensions()

            CalculateWidth()
            CalculateHeight()
        End Sub

        ''' <summary>
        ''' Worked example: whole number width 20, numerator width 10, denominator width 12, no unit
        ''' gives 20 + 12 = 32. With numerator "#" the result is 20 - 2 + 0 = 18. With the whole
        ''' number "#" the result is 2 + 12 = 14.
        ''' </summary>
        Private Sub CalculateWidth()
            Dim totalWidth As Integer
            'sum of cardinal number and divider line widths (fraction)
            If Me.CardinalNumber.Text <> "#" Then
                totalWidth += Me.CardinalNumber.Width
                If Me.Numerator.Text = "#" Then
                    'adjust cardinal number width to make space for missing fraction
                    totalWidth -= 2
                End If
            Else
                totalWidth += 2
            End If
            totalWidth += Me.MaxFractionWidth
            If (Me.Unit.Text <> String.Empty) Then
                totalWidth += Me.Unit.Width
            End If
            Me.Width = totalWidth
        End Sub

        ''' <summary>
        ''' Stacks numerator, divider thickness (the line's Width) and denominator. The whole number
        ''' and unit are centred on the line in SetLocationTop, so they do not add to the height.
        ''' </summary>
        Private Sub CalculateHeight()
            Dim totalHeight As Integer
            totalHeight += Me.Numerator.Height
            totalHeight += Me.DividerLine.Width
            totalHeight += Me.Denominator.Height
            Me.Height = totalHeight
        End Sub

        ''' <summary>
        ''' Lines up blocks in a column: the whole number's right edge goes to wholeNumberRightAlign
        ''' and the fraction is centred on fractionCenterAlign. For example, with a centre of 50 and
        ''' part widths 10 and 12, the numerator goes to 45, the denominator to 44 and the line from
        ''' 46 to 54. The 2-pixel inset keeps the line inside the wider part.
        ''' </summary>
        Public Sub SetVerticalLeft(ByVal wholeNumberRightAlign As Integer, ByVal fractionCenterAlign As Integer)
            Me.Left = Left

            'calculate left position of elements and set properties
            Me.CardinalNumber.Left = wholeNumberRightAlign - Me.CardinalNumber.Width

            If Me.Numerator.Text <> "#" Then
                Me.Numerator.Left = fractionCenterAlign - Me.Numerator.Width \ 2
                Me.Denominator.Left = fractionCenterAlign - Me.Denominator.Width \ 2

                Dim fractionWidth As Integer = Me.MaxFractionWidth
                Me.DividerLine.X1 = fractionCenterAlign - fractionWidth \ 2 + 2
                Me.DividerLine.X2 = fractionCenterAlign + fractionWidth \ 2 - 2
            End If
        End Sub

        ''' <summary>
        ''' Lays parts left to right from the given left. For example, at left 100 with whole number
        ''' width 20, the fraction starts at 120. A numerator of width 10 in a fraction of width 12
        ''' goes to 121, the line runs from 122 to 130 and the unit starts at 131.
        ''' </summary>
        Public Sub SetHorizontalLeft(ByVal left As Integer)
            Me.Left = left
            Dim leftPosition As Integer = left
            'calculate left position of elements and set properties
            If Me.CardinalNumber.Text <> "#" Then
                Me.CardinalNumber.Left = leftPosition
                leftPosition += Me.CardinalNumber.Width
            Else
                ' With no whole number only one pixel is skipped before the fraction.
                leftPosition += 1
            End If

            Dim fractionWidth As Integer = Me.MaxFractionWidth
            If Me.Numerator.Text <> "#" Then
                Me.Numerator.Left = leftPosition + fractionWidth \ 2 - Numerator.Width \ 2
                Me.Denominator.Left = leftPosition + fractionWidth \ 2 - Denominator.Width \ 2
                fractionWidth = Me.MaxFractionWidth
                Me.DividerLine.X1 = leftPosition + 2
                Me.DividerLine.X2 = leftPosition + fractionWidth - 2
            End If
            If (Me.Unit.Text <> String.Empty) Then
                If Me.Numerator.Text <> "#" Then
                    Me.Unit.Left = Me.DividerLine.X2 + 1
                Else
                    ' With no fraction the unit is pulled 2 pixels back from the whole number's
                    ' right edge.
                    Me.Unit.Left = leftPosition - 2
                End If
            End If
        End Sub

        ''' <summary>
        ''' Call after CalculateDimensions so part heights are known. For example, at top 10 with
        ''' numerator height 15 and line width 1, the line sits at 25 and the denominator at 26. A
        ''' whole number of height 20 gets top 15, centring it on the line.
        ''' </summary>
        Public Sub SetLocationTop(ByVal top As Integer)
            Me.Top = top

            Me.Numerator.Top = top
            Me.DividerLine.Y1 = Me.Numerator.Top + Me.Numerator.Height
            Me.DividerLine.Y2 = Me.Numerator.Top + Me.Numerator.Height
            Me.Denominator.Top = Me.DividerLine.Y1 + Me.DividerLine.Width
            Me.CardinalNumber.Top = Me.DividerLine.Y1 - Me.CardinalNumber.Height \ 2
            If (Me.Unit.Text <> String.Empty) Then
                Me.Unit.Top = Me.DividerLine.Y1 - Me.Unit.Height \ 2
            End If
        End Sub

        ''' <summary>
        ''' Gives the wider of numerator and denominator (the denominator on a tie), or 0 when there
        ''' is no fraction. Both layout methods and CalculateWidth depend on this.
        ''' </summary>
        Public Function MaxFractionWidth() As Integer
            If Me.Numerator.Text <> "#" Then
                If Me.Numerator.Width > Me.Denominator.Width Then
                    Return Me.Numerator.Width
                Else
                    Return Me.Denominator.Width
                End If
            Else
                Return 0
            End If
        End Function

        ''' <summary>
        ''' Moves every part, including absent ones, by the same amount so their relative layout set
        ''' earlier is kept.
        ''' </summary>
        Public Sub AdjustLocationLeft(ByVal leftAdjustment As Integer)
            Me.Left += leftAdjustment
            Me.CardinalNumber.Left += leftAdjustment
            Me.Numerator.Left += leftAdjustment
            Me.Denominator.Left += leftAdjustment
            Me.DividerLine.X1 += leftAdjustment
            Me.DividerLine.X2 += leftAdjustment
            Me.Unit.Left += leftAdjustment
        End Sub

        ''' <summary>
        ''' Shifts every part vertically by the same amount, keeping the stacking set by
        ''' SetLocationTop.
        ''' </summary>
        Public Sub AdjustLocationTop(ByVal topAdjustment As Integer)
            Me.Top += topAdjustment
            Me.CardinalNumber.Top += topAdjustment
            Me.Numerator.Top += topAdjustment
            Me.Denominator.Top += topAdjustment
            Me.DividerLine.Y1 += topAdjustment
            Me.DividerLine.Y2 += topAdjustment
            Me.Unit.Top += topAdjustment
        End Sub

        ''' <summary>
        ''' Stores the new color as well as applying it, because Draw re-applies the stored Color to
        ''' every part on each call.
        ''' </summary>
        Public Sub SetColor(ByVal newColor As Color)
            Me.Color = newColor
            Me.CardinalNumber.Color = newColor
            Me.Numerator.Color = newColor
            Me.Denominator.Color = newColor
            Me.DividerLine.Color = newColor
            Me.DividerLine.Color = newColor
            Me.Unit.Color = newColor
        End Sub

        Public Sub SetKeyColor(ByVal keyColor As Color)
            Me.KeyColor = keyColor
        End Sub

        ''' <summary>
        ''' Part colors are overwritten at the start of every call, so a color set directly on a
        ''' part does not survive drawing. Key color is used only when the caller asks for the key
        ''' and this block is marked as key.
        ''' </summary>
        Public Sub Draw(ByVal graphics As Graphics, ByVal offsetLeft As Integer, ByVal offsetTop As Integer, ByVal zoom As Single, ByVal myStringFormat As StringFormat, ByVal drawKey As Boolean)
            If Me.Visible = False Then
                Exit Sub
            End If

            If drawKey = True AndAlso Me.IsKey = True Then
                Me.CardinalNumber.Color = Me.KeyColor
                Me.Numerator.Color = Me.KeyColor
                Me.Denominator.Color = Me.KeyColor
                Me.DividerLine.Color = Me.KeyColor
                Me.DividerLine.Color = Me.KeyColor
                Me.Unit.Color = Me.KeyColor
            Else
                Me.CardinalNumber.Color = Me.Color
                Me.Numerator.Color = Me.Color
                Me.Denominator.Color = Me.Color
                Me.DividerLine.Color = Me.Color
                Me.DividerLine.Color = Me.Color
                Me.Unit.Color = Me.Color
            End If

            'draw numerator
            If Me.Numerator.Text <> "#" Then
                If Me.HideNumerator = False Then
                    Me.Numerator.Draw(graphics, offsetLeft, offsetTop, zoom, myStringFormat, drawKey)
                Else
                    ' A hidden numerator is drawn only in the key view, in key color; in the
                    ' normal view it is skipped.
                    If drawKey = True Then
                        Me.Numerator.Color = Me.KeyColor
                        Me.Numerator.Draw(graphics, offsetLeft, offsetTop, zoom, myStringFormat, drawKey)
                    End If
                End If

                'draw denominator
                If Me.HideDenominator = False Then
                    Me.Denominator.Draw(graphics, offsetLeft, offsetTop, zoom, myStringFormat, drawKey)
                Else
                    ' The denominator follows the same rule as the numerator: when hidden it shows
                    ' only in the key view.
                    If drawKey = True Then
                        Me.Denominator.Color = Me.KeyColor
                        Me.Denominator.Draw(graphics, offsetLeft, offsetTop, zoom, myStringFormat, drawKey)
                    End If
                End If

                'draw divider line
                Me.DividerLine.Draw(graphics, offsetLeft, offsetTop, zoom)
            End If

            'draw cardinal number
            If Me.CardinalNumber.Text <> "#" Then
                Me.CardinalNumber.Draw(graphics, offsetLeft, offsetTop, zoom, myStringFormat, drawKey)
            End If

            If (Me.Unit.Text <> String.Empty) Then
                Me.Unit.Draw(graphics, offsetLeft, offsetTop, zoom, myStringFormat, drawKey)
            End If
        End Sub

        ''' <summary>
        ''' MemberwiseClone copies only the references to the label and line objects. Each part is
        ''' therefore cloned so that moving or recoloring the copy leaves the original's parts
        ''' untouched.
        ''' </summary>
        Public Function Clone() As Object Implements System.ICloneable.Clone
            Dim copy As XFractionLabel = CType(Me.MemberwiseClone, XFractionLabel)
            'duplicate fraction object
            copy.CardinalNumber = CType(Me.CardinalNumber.Clone, XLabel)
            copy.Numerator = CType(Me.Numerator.Clone, XLabel)
            copy.Denominator = CType(Me.Denominator.Clone, XLabel)
            copy.DividerLine = CType(Me.DividerLine.Clone, XLine)
            copy.Unit = CType(Me.Unit.Clone, XLabel)
            Return copy
        End Function

        Public Overrides Function ToString() As String
            'this needs to be returned in the users current culture format

            Try
                Dim value As String = String.Empty
                ' A fraction with no numerator, or with a denominator that is "#" or "1", is
                ' rendered as the whole number's text alone. For example, 2 with 3/1 gives "2".
                If Me.Numerator.Text = "#" Then
                    'if numerator is empty
                    value = String.Format(System.Globalization.CultureInfo.InvariantCulture, "{0}", Me.CardinalNumber.Text)
                ElseIf Me.Denominator.Text = "#" Or Me.Denominator.Text = CStr(1) Then
                    'if denominator is empty
                    value = String.Format(System.Globalization.CultureInfo.InvariantCulture, "{0}", Me.CardinalNumber.Text)
                ElseIf Me.CardinalNumber.Text = "#" Then
                    'if cardinal number is empty
                    value = String.Format(System.Globalization.CultureInfo.InvariantCulture, "{0}/{1}", Me.Numerator.Text, Me.Denominator.Text)
                Else
                    ' Both parts present give, for example, "2 3/4". The texts were formatted when
                    ' set, so the invariant culture here only joins them.
                    value = String.Format(System.Globalization.CultureInfo.InvariantCulture, "{0} {1}/{2}", Me.CardinalNumber.Text, Me.Numerator.Text, Me.Denominator.Text)
                End If
                If (Me.Unit.Text <> String.Empty) Then
                    value &= " " & Me.Unit.Text
                End If
                Return value
            Catch ex As ArgumentNullException
                Exceptions.Handle(ex)
                Return String.Empty
            Catch ex As FormatException
                Exceptions.Handle(ex)
                Return String.Empty
            End Try
        End Function
#End Region

    End Class
End Namespace
