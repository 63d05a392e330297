' Defines an abstract exercise drawn from keyed labels and lines, with its solution held in a
' NumberGroup. Labels and lines with the keys "answer" and "answerLine" are treated specially. The
' "answer" label is drawn only on the key and keeps its color when the font color changes. The
' "answerLine" line can be shown or hidden, and only visible lines are drawn. Moving, recoloring
' and drawing all walk the same two collections, so every label or line added to them follows the
' exercise.
Imports ZallaLor.MathResourceStudio5.Components
Imports ZallaLor.MathResourceStudio5.MyMath
Imports ZallaLor.MathResourceStudio5.Items

Public MustInherit Class LabelLineExercise
    Inherits Exercise

    Private _numberGroup As NumberGroup
    Private _lines As New XLineCollection
    Private _labels As New XLabelCollection

    ''' <summary>
    ''' Subclasses restyle their labels and lines here; keyColor is the color meant for key-only
    ''' content.
    ''' </summary>
    Public MustOverride Sub RefreshStructureFormat(ByVal font As Font, ByVal color As Color, ByVal keyColor As Color)

    Public ReadOnly Property NumberGroup() As NumberGroup
        Get
            Return _numberGroup
        End Get
    End Property

    Public ReadOnly Property Lines() As XLineCollection
        Get
            Return _lines
        End Get
    End Property

    Public ReadOnly Property Labels() As XLabelCollection
        Get
            Return _labels
        End Get
    End Property

    ''' <summary>
    ''' With this constructor the NumberGroup stays Nothing until AddNumberGroup is called, and both
    ''' solution getters read it.
    ''' </summary>
    Protected Sub New()
    End Sub

    Protected Sub New(ByVal numberGroup As NumberGroup)
        _numberGroup = numberGroup
    End Sub

    Public Sub AddNumberGroup(ByVal numberGroup As NumberGroup)
        _numberGroup = numberGroup
    End Sub

    ''' <summary>
    ''' Expects a label keyed "answer" to be in Labels.
    ''' </summary>
    Public Overrides Function AcquireAnswerLabelWidth() As Integer
        Return Labels("answer").Width
    End Function

    ''' <summary>
    ''' Any NullReferenceException raised while looking up or setting "answerLine" is caught and
    ''' ignored, so the call then has no effect.
    ''' </summary>
    Public Overrides Sub SetAnswerLineVisibility(ByVal visible As Boolean)
        Try
            If Lines.Contains(Lines("answerLine")) Then
                Lines("answerLine").Visible = visible
            End If
        Catch e As NullReferenceException
        End Try
    End Sub

    Public Overrides Sub ApplyFontColorChange(ByVal newColor As Color)
        ' iterate all labels and lines; apply color
        For Each label As XLabel In Labels
            If label.Key <> "answer" Then
                label.Color = newColor
            End If
        Next

        For Each line As XLine In Lines
            line.Color = newColor
        Next
    End Sub

    ''' <summary>
    ''' Shifts both line endpoints by the same amount, so each line keeps its length and direction;
    ''' for example, with an adjustment of 10, a line from X1 20 to X2 80 becomes 30 to 90, and a
    ''' label at Left 50 moves to 60.
    ''' </summary>
    Public Overrides Sub AdjustLocationLeft(ByVal leftAdjustment As Integer)
        MyBase.AdjustLocationLeft(leftAdjustment)

        ' iterate labels and move
        For Each label As XLabel In Labels
            label.Left += leftAdjustment
        Next

        ' iterate lines and move
        For Each line As XLine In Lines
            line.X1 += leftAdjustment
            line.X2 += leftAdjustment
        Next
    End Sub

    ''' <summary>
    ''' Mirrors AdjustLocationLeft on the vertical axis by moving label tops and both Y endpoints of
    ''' each line.
    ''' </summary>
    Public Overrides Sub AdjustLocationTop(ByVal topAdjustment As Integer)
        MyBase.AdjustLocationTop(topAdjustment)

        ' iterate labels and move
        For Each label As XLabel In Labels
            label.Top += topAdjustment
        Next

        ' iterate lines and move
        For Each line As XLine In Lines
            line.Y1 += topAdjustment
            line.Y2 += topAdjustment
        Next
    End Sub

    Public Overrides Sub Draw(ByVal graphics As Graphics, ByVal offsetLeft As Integer, ByVal offsetTop As Integer, ByVal zoom As Single, ByVal myStringFormat As StringFormat, ByVal drawKey As Boolean)
        ExerciseNumber.Draw(graphics, offsetLeft, offsetTop, zoom, myStringFormat, drawKey)
        ' Labels are painted before lines, so lines are drawn over any label they overlap.
        For Each label As XLabel In Labels
            If label.Key = "answer" Then
                If drawKey Then label.Draw(graphics, offsetLeft, offsetTop, zoom, myStringFormat, drawKey)   ' key always draws answer labels
            Else
                label.Draw(graphics, offsetLeft, offsetTop, zoom, myStringFormat, drawKey)
            End If
        Next

        For Each line As XLine In Lines
            If line.Visible Then
                line.Draw(graphics, offsetLeft, offsetTop, zoom)
            End If
        Next
    End Sub

    Public Overrides Function AcquireFormattedSolution() As String
        Return NumberGroup.Solution.FormattedValue
    End Function

    Public Overrides Function AcquireDecimalSolution() As Decimal
        Return NumberGroup.Solution.DecimalValue
    End Function

    ''' <summary>
    ''' The caller passes in a new instance of the concrete subclass, because this class cannot be
    ''' created itself. Its labels, lines, NumberGroup and exercise number are replaced with clones
    ''' of this exercise's own. Passing Nothing throws ArgumentNullException.
    ''' </summary>
    Public Overloads Function Clone(ByVal clonedExercise As LabelLineExercise) As LabelLineExercise
        If (clonedExercise Is Nothing) Then
            Throw New ArgumentNullException("clonedExercise")
        End If

        clonedExercise._labels = DirectCast(Me._labels.Clone, XLabelCollection)
        clonedExercise._lines = DirectCast(Me._lines.Clone, XLineCollection)
        clonedExercise._numberGroup = DirectCast(NumberGroup.Clone, NumberGroup)
        clonedExercise.ExerciseNumber = DirectCast(ExerciseNumber.Clone, XLabel)

        Return clonedExercise
    End Function

End Class
