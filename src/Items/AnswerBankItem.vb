Imports System.Xml

Namespace Items

    ''' <summary>
    ''' Class for Answer Bank item.
    ''' </summary>
    Public Class AnswerBankItem
        Inherits Item

#Region " Properties "

        ''' <summary>
        ''' Only Labels(0) gets text, formatting and positioning, but every label in the collection
        ''' is drawn.
        ''' </summary>
        Private _labels As New Components.XLabelCollection

        ''' <summary>
        ''' Gets the labels.
        ''' </summary>
        Public ReadOnly Property Labels() As Components.XLabelCollection
            Get
                Return Me._labels
            End Get
        End Property

        Private _formattedValue As String = String.Empty

        Public Property FormattedValue() As String
            Get
                Return Me._formattedValue
            End Get
            Set(ByVal Value As String)
                Me._formattedValue = Value
            End Set
        End Property

        Private _decimalValue As Decimal

        Public Property DecimalValue() As Decimal
            Get
                Return Me._decimalValue
            End Get
            Set(ByVal Value As Decimal)
                Me._decimalValue = Value
            End Set
        End Property

        Private _displayValue As String = String.Empty

        Public Property DisplayValue() As String
            Get
                Return Me._displayValue
            End Get
            Set(ByVal Value As String)
                Me._displayValue = Value
            End Set
        End Property

        ''' <summary>
        ''' Defaults to upper-case letters.
        ''' </summary>
        Private _numbering As Integer = 3

        ''' <summary>
        ''' 0 no numbering; 1 numbered; 2 lettered (lower case); 3 lettered (upper case)
        ''' </summary>
        Public Property Numbering() As Integer
            Get
                Return Me._numbering
            End Get
            Set(ByVal Value As Integer)
                Me._numbering = Value
            End Set
        End Property

        Private _itemNumber As Integer

        Public Property ItemNumber() As Integer
            Get
                Return Me._itemNumber
            End Get
            Set(ByVal Value As Integer)
                Me._itemNumber = Value
            End Set
        End Property

        Private _exerciseIndex As Integer

        Public Property ExerciseIndex() As Integer
            Get
                Return Me._exerciseIndex
            End Get
            Set(ByVal Value As Integer)
                Me._exerciseIndex = Value
            End Set
        End Property

#End Region

#Region " Constructor, Open, Dispose "

        ''' <summary>
        ''' Initializes a new instance of the <see cref="AnswerBankItem" /> class.
        ''' </summary>
        ''' <remarks>Only used during Item creation.</remarks>
        Public Sub New()
            ItemType = Enumerations.ItemTypeEnumeration.AnswerBank
        End Sub

        ''' <summary>
        ''' Initializes a new instance of the <see cref="AnswerBankItem" /> class.
        ''' </summary>
        ''' <param name="exercise">The exercise that this answer will be shown for.</param>
        ''' <param name="itemNumber"></param>
        Public Sub New(ByVal exercise As Exercise, ByVal itemNumber As Integer)
            MyBase.New()
            If exercise Is Nothing Then
                Throw New ArgumentNullException("exercise")
            Else
                ' Copies the exercise's ExerciseIndex, the key that Open and ChangeAnswerBank use.
                ItemType = Enumerations.ItemTypeEnumeration.AnswerBank
                Me.ExerciseIndex = exercise.ExerciseIndex
                Me.ItemNumber = itemNumber
                ' The solutions are captured once. Later changes to the exercise show only after
                ' Open or ChangeAnswer.
                Me.FormattedValue = exercise.AcquireFormattedSolution()
                Me.DecimalValue = exercise.AcquireDecimalSolution()
                ' The label's text stays empty until SetDisplayValue runs through RefreshFormat or
                ' ChangeAnswer.
                Dim newLabel As New Components.XLabel
                Labels.Add(newLabel)
            End If
        End Sub

        ''' <summary>
        ''' Opens the specified exercise.
        ''' </summary>
        ''' <param name="exercise">The exercise.</param>
        Public Sub Open(ByVal exercise As Exercise, ByVal itemNumber As Integer)
            If exercise Is Nothing Then
                Throw New ArgumentNullException("exercise")
            Else
                ' Unlike the constructor, this leaves ExerciseIndex unchanged. Each call adds
                ' another label, while only Labels(0) is given the text.
                Me.ItemNumber = itemNumber
                Me.FormattedValue = exercise.AcquireFormattedSolution()
                Me.DecimalValue = exercise.AcquireDecimalSolution()
                Dim newLabel As New Components.XLabel
                Labels.Add(newLabel)
            End If
        End Sub

#End Region

#Region " Methods: Public and Private "

        ''' <summary>
        ''' Sets the display value based on current numbering.
        ''' </summary>
        Private Sub SetDisplayValue()
            Dim prefix As String = String.Empty
            ' Any value outside 0 to 3 gives no prefix. For example, item 2 numbered gives "2.  "
            ' with two spaces before the value.
            Select Case Me.Numbering
                Case 0
                    prefix = String.Empty
                Case 1
                    prefix = Me.ItemNumber & ".  "
                Case 2
                    prefix = MyMath.Utilities.GetLetterForNumber(Me.ItemNumber).ToLower(System.Globalization.CultureInfo.CurrentCulture) & ".  "
                Case 3
                    prefix = MyMath.Utilities.GetLetterForNumber(Me.ItemNumber).ToUpper(System.Globalization.CultureInfo.CurrentCulture) & ".  "
            End Select
            Me.DisplayValue = prefix & Me.FormattedValue
            If Labels.Count > 0 Then
                Labels(0).Text = DisplayValue
            End If
        End Sub

        ''' <summary>
        ''' Refresh the format of this item.
        ''' </summary>
        Public Sub RefreshFormat(ByVal font As Font, ByVal color As Color, ByVal numbering As Integer)
            ' Numbering is set before SetDisplayValue so the prefix matches it. The dimensions are
            ' measured last so they reflect both the new text and the new font.
            Me.Numbering = numbering
            SetDisplayValue()
            If Me.Labels.Count > 0 Then
                Me.Labels(0).RefreshFormat(font, color)
                Me.Labels(0).CalculateDimensions()
            End If
        End Sub

        ''' <summary>
        ''' Applies a font color change.
        ''' </summary>
        ''' <param name="newColor">The new Color.</param>
        Public Sub ApplyFontColorChange(ByVal newColor As Color)
            If Me.Labels.Count > 0 Then
                Me.Labels(0).Color = newColor
            End If
        End Sub

        ''' <summary>
        ''' With no label, Nothing converts to an Integer height of 0.
        ''' </summary>
        Public Overrides Function CalculateHeight() As Integer
            If Me.Labels.Count > 0 Then
                Return Me.Labels(0).CalculateHeight
            End If
            Return Nothing
        End Function

        ''' <summary>
        ''' Changes the Answer Bank solution and update the display value.
        ''' </summary>
        Public Sub ChangeAnswer(ByVal newFormattedValue As String)
            Me.FormattedValue = newFormattedValue
            SetDisplayValue()
        End Sub

        ''' <summary>
        ''' Draw the drawing object.
        ''' </summary>
        ''' <param name="graphics">The graphics to draw on.</param>
        ''' <param name="offsetLeft">The left offset.</param>
        ''' <param name="offsetTop">The top offset.</param>
        ''' <param name="zoom">The zoom percentage.</param>
        ''' <param name="myStringFormat">The string format.</param>
        ''' <param name="drawKey">Indicates whether the key should be drawn.</param>
        Public Overrides Sub Draw(ByVal graphics As System.Drawing.Graphics, ByVal offsetLeft As Integer, ByVal offsetTop As Integer, ByVal zoom As Single, ByVal myStringFormat As StringFormat, ByVal drawKey As Boolean)
            For Each drawLabel As Components.XLabel In Labels
                drawLabel.Draw(graphics, offsetLeft, offsetTop, zoom, myStringFormat, drawKey)
            Next
        End Sub

        ''' <summary>
        ''' Edits this item.
        ''' </summary>
        ''' <returns>True if edited.</returns>
        ''' <remarks>
        ''' The user cannot edit this item. Modify the Format Sheet instead.
        ''' </remarks>
        Public Overrides Function Edit() As Boolean
            ' Nothing converts to False, so this always reports that nothing was edited.
            Return Nothing
        End Function

        Public Overrides Sub SetLocationLeft(ByVal left As Integer, ByVal columnWidth As Integer)
            ' columnWidth is not used.
            Me.Left = left
            If Me.Labels.Count > 0 Then
                Me.Labels(0).Left = left
            End If
        End Sub

        Public Overrides Sub AdjustLocationLeft(ByVal leftAdjustment As Integer)
            Me.Left += leftAdjustment
            If Me.Labels.Count > 0 Then
                Me.Labels(0).Left += leftAdjustment
            End If
        End Sub

        Public Overrides Sub SetLocationTop(ByVal top As Integer)
            Me.Top = top
            If Me.Labels.Count > 0 Then
                Me.Labels(0).Top = top
            End If
        End Sub

        Public Overrides Sub AdjustLocationTop(ByVal topAdjustment As Integer)
            Me.Top += topAdjustment
            If Me.Labels.Count > 0 Then
                Me.Labels(0).Top += topAdjustment
            End If

        End Sub

        ''' <summary>
        ''' Adds nothing to the XML and returns the writer unchanged.
        ''' </summary>
        Public Overrides Function WriteXml(ByVal writer As XmlTextWriter) As XmlTextWriter
            Return writer
        End Function

        ''' <summary>
        ''' MemberwiseClone would share the label collection, so the copy is given its own cloned
        ''' collection object.
        ''' </summary>
        Public Overrides Function Clone() As Object
            Dim tempItem As AnswerBankItem = CType(Me.MemberwiseClone(), AnswerBankItem)
            tempItem._labels = CType(Me._labels.Clone(), Components.XLabelCollection)
            Return tempItem
        End Function

#End Region

    End Class

End Namespace
