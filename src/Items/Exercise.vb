Imports ZallaLor.MathResourceStudio5.Components

Namespace Items

    ''' <summary>
    ''' Class for exercise items.
    ''' </summary>
    ''' <remarks>Inherits from Item. Most exercise 
    ''' classes will then inherit from Exercise.</remarks>
    Public MustInherit Class Exercise
        Inherits Item

#Region " Constants "

        ''' <summary>
        ''' Sets the spacing between columns. 1 digit column spacing.
        ''' </summary>
        Public Const Spacing1 As Integer = 1

        ''' <summary>
        ''' Sets the spacing between columns. 2 digit column spacing.
        ''' </summary>
        Public Const Spacing2 As Integer = 2

        ''' <summary>
        ''' Sets the spacing between columns. 3 digit column spacing.
        ''' </summary>
        Public Const Spacing3 As Integer = 3

        ''' <summary>
        ''' Sets the spacing between columns. 4 digit column spacing.
        ''' </summary>
        Public Const Spacing4 As Integer = 4

#End Region

#Region " Properties "

        Private _name As String = String.Empty

        ''' <summary>
        ''' Gets the name of this exercise.
        ''' </summary>
        ''' <value>The name.</value>
        Public Property Name() As String
            Get
                Return Me._name
            End Get
            Set(ByVal Value As String)
                Me._name = Value
            End Set
        End Property

        Private _orientation As Enumerations.OrientationEnumeration
        Public Property Orientation() As Enumerations.OrientationEnumeration
            Get
                Return Me._orientation
            End Get
            Set(ByVal Value As Enumerations.OrientationEnumeration)
                Me._orientation = Value
            End Set
        End Property

        Private _outerWidth As Integer

        ''' <summary>
        ''' Gets or sets the width of the colunm. It should
        ''' include a bit more room to the right for the key
        ''' solution, etc.
        ''' </summary>
        ''' <value>The width of the column.</value>
        Public Property OuterWidth() As Integer
            Get
                Return Me._outerWidth
            End Get
            Set(ByVal Value As Integer)
                Me._outerWidth = Value
            End Set
        End Property

        Private _maxWidth As Integer

        Public Property MaxWidth() As Integer
            Get
                Return Me._maxWidth
            End Get
            Set(ByVal Value As Integer)
                Me._maxWidth = Value
            End Set
        End Property

        Private _innerWidth As Integer

        Public Property InnerWidth() As Integer
            Get
                Return Me._innerWidth
            End Get
            Set(ByVal Value As Integer)
                Me._innerWidth = Value
            End Set
        End Property

        Private _innerWidthSansAnswer As Integer

        Public Property InnerWidthSansAnswer() As Integer
            Get
                Return Me._innerWidthSansAnswer
            End Get
            Set(ByVal Value As Integer)
                Me._innerWidthSansAnswer = Value
            End Set
        End Property

        Private _innerHeight As Integer
        Public Property InnerHeight() As Integer
            Get
                Return Me._innerHeight
            End Get
            Set(ByVal Value As Integer)
                Me._innerHeight = Value
            End Set
        End Property

        Private _right As Integer
        Public Property Right() As Integer
            Get
                Return Me._right
            End Get
            Set(ByVal Value As Integer)
                Me._right = Value
            End Set
        End Property

        Private _first As Boolean
        Public Property First() As Boolean
            Get
                Return Me._first
            End Get
            Set(ByVal Value As Boolean)
                Me._first = Value
            End Set
        End Property

        Private _font As Font
        Public Property Font() As Font
            Get
                Return Me._font
            End Get
            Set(ByVal Value As Font)
                Me._font = Value
            End Set
        End Property

        Private _color As Color
        Public Property Color() As Color
            Get
                Return Me._color
            End Get
            Set(ByVal Value As Color)
                Me._color = Value
            End Set
        End Property

        Private _keyColor As Color
        Public Property KeyColor() As Color
            Get
                Return Me._keyColor
            End Get
            Set(ByVal Value As Color)
                Me._keyColor = Value
            End Set
        End Property

        Private _formatStyle As ExerciseFormatStyleEnumeration
        Public Property FormatStyle() As ExerciseFormatStyleEnumeration
            Get
                Return Me._formatStyle
            End Get
            Set(ByVal Value As ExerciseFormatStyleEnumeration)
                Me._formatStyle = Value
            End Set
        End Property

        ''' <summary>
        ''' Each exercise owns its numbering label. The location methods below move the label along
        ''' with the exercise.
        ''' </summary>
        Private _exerciseNumber As New XLabel
        Public Property ExerciseNumber() As XLabel
            Get
                Return Me._exerciseNumber
            End Get
            Set(ByVal Value As XLabel)
                Me._exerciseNumber = Value
            End Set
        End Property

        ''' <summary>
        ''' Defaults to the Period style.
        ''' </summary>
        Private _numberingStyle As Enumerations.NumberingStyle = Enumerations.NumberingStyle.Period
        Public Property NumberingStyle() As Enumerations.NumberingStyle
            Get
                Return Me._numberingStyle
            End Get
            Set(ByVal Value As Enumerations.NumberingStyle)
                Me._numberingStyle = Value
            End Set
        End Property

        Private _answerLineWidth As Integer
        Public Property AnswerLineWidth() As Integer
            Get
                Return Me._answerLineWidth
            End Get
            Set(ByVal Value As Integer)
                Me._answerLineWidth = Value
            End Set
        End Property

        Private _answerLineVisible As Boolean
        Public Property AnswerLineVisible() As Boolean
            Get
                Return Me._answerLineVisible
            End Get
            Set(ByVal Value As Boolean)
                Me._answerLineVisible = Value
            End Set
        End Property

        Private _exerciseNumberingAreaWidth As Integer

        Public Property ExerciseNumberingAreaWidth() As Integer
            Get
                Return Me._exerciseNumberingAreaWidth
            End Get
            Set(ByVal Value As Integer)
                Me._exerciseNumberingAreaWidth = Value
            End Set
        End Property

        Private _exerciseNumberingWidth As Integer
        Public Property ExerciseNumberingWidth() As Integer
            Get
                Return Me._exerciseNumberingWidth
            End Get
            Set(ByVal Value As Integer)
                Me._exerciseNumberingWidth = Value
            End Set
        End Property

        ''' <summary>
        ''' Defaults to a full space.
        ''' </summary>
        Private _operandSpacer As Integer = 2

        ''' <summary>
        ''' 0 (no space); 1 (small space); 2 (space)
        ''' </summary>
        Public Property OperandSpacer() As Integer
            Get
                Return Me._operandSpacer
            End Get
            Set(ByVal Value As Integer)
                Me._operandSpacer = Value
            End Set
        End Property

        ''' <summary>
        ''' This is separate from the Index that AnswerBankItem copies from an exercise.
        ''' </summary>
        Private _exerciseIndex As Integer
        Public Property ExerciseIndex() As Integer
            Get
                Return Me._exerciseIndex
            End Get
            Set(ByVal Value As Integer)
                Me._exerciseIndex = Value
            End Set
        End Property

        Private _currencyAlignmentFactor As Integer

        Public Property CurrencyAlignmentFactor() As Integer
            Get
                Return Me._currencyAlignmentFactor
            End Get
            Set(ByVal value As Integer)
                Me._currencyAlignmentFactor = value
            End Set
        End Property

#End Region

#Region " Constructor "

        ''' <summary>
        ''' Initializes a new instance of the <see cref="Exercise" /> class.
        ''' </summary>
        Protected Sub New()
            MyBase.New()
            ' Set after the base constructor, so it replaces whatever ItemType the base set.
            ItemType = Enumerations.ItemTypeEnumeration.Exercise
        End Sub

#End Region

#Region " Methods "

        ''' <summary>
        ''' Applies a key color change.
        ''' </summary>
        ''' <param name="keyColor">The new key Color.</param>
        Public MustOverride Sub ApplyKeyColorChange(ByVal keyColor As Color)

        ''' <summary>
        ''' Calculates the solution.
        ''' </summary>
        Public Overridable Sub CalculateSolution()
        End Sub

        ''' <summary>
        ''' Calculates the dimensions.
        ''' </summary>
        Public Overridable Sub CalculateDimensions()

        End Sub

        ''' <summary>
        ''' Re calculates and set the dimentions - but not the Left and Top coordinates.
        ''' Used when the column width changes.
        ''' </summary>
        ''' <param name="newWidth">The new width.</param>
        Public Overridable Sub ReCalculateDimensions(ByVal newWidth As Integer)

        End Sub

        ''' <summary>
        ''' Gets the width of the answer label.
        ''' </summary>
        Public Overridable Function AcquireAnswerLabelWidth() As Integer
            ' Nothing converts to 0 for exercises that do not override this.
            Return Nothing
        End Function

        ''' <summary>
        ''' Gets the formatted solution.
        ''' </summary>
        ''' <remarks>Each exercise overrides this method.</remarks>
        Public Overridable Function AcquireFormattedSolution() As String
            ' AnswerBankItem reads this value and the decimal solution when it is created or
            ' opened.
            Return String.Empty
        End Function

        ''' <summary>
        ''' Gets the decimal solution.
        ''' </summary>
        ''' <remarks>Each exercise overrides this method.</remarks>
        Public Overridable Function AcquireDecimalSolution() As Decimal
            ' Nothing converts to Decimal zero, so an exercise that does not override this sorts
            ' as 0 in the answer bank.
            Return Nothing
        End Function

        ''' <summary>
        ''' Sets the answer line visibility.
        ''' </summary>
        ''' <param name="visible">if set to <c>true</c> [visible].</param>
        Public Overridable Sub SetAnswerLineVisibility(ByVal visible As Boolean)
        End Sub

        ''' <summary>
        ''' Applies a font color change.
        ''' </summary>
        ''' <param name="newColor">The new Color.</param>
        Public Overridable Sub ApplyFontColorChange(ByVal newColor As Color)
        End Sub

        ''' <summary>
        ''' Refreshes the exercise number.
        ''' </summary>
        ''' <param name="numberingFont">Font in which the numbering for the exercise should be displayed.</param>
        ''' <param name="numberingColor">Color that exercise should be displayed in.</param>
        Public Sub RefreshExerciseNumber(ByVal numberingFont As Font, ByVal numberingColor As Color)
            ' The font must be set before CalculateDimensions so the measured size uses it.
            ' SetLocationLeft depends on that measured width.
            Me.ExerciseNumber.Font = numberingFont
            Me.ExerciseNumber.Color = numberingColor
            Me.ExerciseNumber.CalculateDimensions()
            Me.ExerciseNumber.Alignment = StringAlignment.Center
            Me.ExerciseNumber.LineAlignment = StringAlignment.Center
        End Sub

        ''' <summary>
        ''' columnWidth is not used here.
        ''' </summary>
        Public Overrides Sub SetLocationLeft(ByVal left As Integer, ByVal columnWidth As Integer)
            Me.Left = left
            ' Right-aligns the number within the numbering width. For example, left 100 plus width
            ' 40 minus a number width of 15 gives 125. The number must be measured first.
            Me.ExerciseNumber.Left = left + Me.ExerciseNumberingWidth - Me.ExerciseNumber.Width

        End Sub

        Public Overrides Sub SetLocationTop(ByVal top As Integer)
            Me.Top = top
            ' The number's top always follows the exercise's top.
            Me.ExerciseNumber.Top = Me.Top
        End Sub

        ''' <summary>
        ''' Adjusts the location of this left without causing the underlying drawing object to be
        ''' re-drawn (thus saving time and preventing flickering).
        ''' </summary>
        ''' <param name="leftAdjustment">The adjustment to the left location of this item and its sub-parts.</param>
        ''' <remarks>Use SetLocationLeft to move an existing drawing object.</remarks>
        Public Overrides Sub AdjustLocationLeft(ByVal leftAdjustment As Integer)
            Me.Left += leftAdjustment
            Me.ExerciseNumber.Left += leftAdjustment
        End Sub

        Public Overrides Sub AdjustLocationTop(ByVal topAdjustment As Integer)
            Me.Top += topAdjustment
            ' Keeps the number at the same vertical offset as the exercise.
            Me.ExerciseNumber.Top += topAdjustment
        End Sub

        ''' <summary>
        ''' Sets the exercise number.
        ''' </summary>
        ''' <param name="number">The exercise number.</param>
        ''' <param name="drawInCircle">Indicates whether a circle should be
        ''' drawn around the exercise number.</param>
        Public Sub SetExerciseNumber(ByVal number As String, ByVal drawInCircle As Boolean)
            ' Nothing leaves both the text and the circle setting unchanged. An empty string still
            ' replaces the text.
            If Not number Is Nothing Then
                Me.ExerciseNumber.Text = number
                Me.ExerciseNumber.DrawInCircle = drawInCircle
            End If
        End Sub

#End Region

    End Class

End Namespace
