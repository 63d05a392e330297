' Defines an abstract exercise whose whole content is a FlexTable, with a ValuesTable and a Hints
' collection kept beside it. Size, position, font color, key color and drawing are all passed on
' to the FlexTable, which sits to the right of the exercise-numbering area. The answer-label and
' answer-line hooks do nothing, and so does solution calculation, because the table holds the
' content.
Imports ZallaLor.MathResourceStudio5.MyMath
Imports ZallaLor.MathResourceStudio5.Components
Imports ZallaLor.MathResourceStudio5.MySystem
Imports ZallaLor.MathResourceStudio5.Items

Public MustInherit Class TableExercise
    Inherits Exercise


    Private _myValuesTable As New ValuesTable
    Private _myFlexTable As New FlexTable
    Private _hintsCollection As Hints

    ''' <summary>
    ''' Unlike the label-based exercises, subclasses also get a cell size for laying out the table.
    ''' </summary>
    Public MustOverride Sub RefreshStructureFormat(ByVal font As Font, ByVal color As Color, ByVal keyColor As Color, ByVal cellSize As Integer)

    Public Property MyValuesTable() As ValuesTable
        Get
            Return _myValuesTable
        End Get
        Set(ByVal value As ValuesTable)
            _myValuesTable = value
        End Set
    End Property

    Public Property MyFlexTable() As FlexTable
        Get
            Return _myFlexTable
        End Get
        Set(ByVal value As FlexTable)
            _myFlexTable = value
        End Set
    End Property

    Public Property MyHintsCollection() As Hints
        Get
            Return _hintsCollection
        End Get
        Set(ByVal value As Hints)
            _hintsCollection = value
        End Set
    End Property

    Protected Sub New()
    End Sub

    ''' <summary>
    ''' There is no answer label, so zero width is reported.
    ''' </summary>
    Public Overrides Function AcquireAnswerLabelWidth() As Integer
        Return 0
    End Function

    Public Overrides Sub SetAnswerLineVisibility(ByVal visible As Boolean)
        ' do nothing
    End Sub

    Public Overrides Sub CalculateSolution()
        ' NOT NEEDED
    End Sub

    ''' <summary>
    ''' For example, a table 200 wide with a numbering area 30 wide gives InnerWidth 200 and
    ''' OuterWidth 230.
    ''' </summary>
    Public Overrides Sub CalculateDimensions()

        InnerHeight = MyFlexTable.Height
        InnerWidth = MyFlexTable.Width
        OuterWidth = MyFlexTable.Width + ExerciseNumberingAreaWidth
    End Sub

    ''' <summary>
    ''' The hints are stored before they are applied. An exercise named exactly "CountingTable" gets
    ''' the counting-specific hint method; every other name gets the general one.
    ''' </summary>
    Public Sub ApplyHints(ByVal hintsCollection As Hints)

        MyHintsCollection = hintsCollection

        If Name = "CountingTable" Then
            MyFlexTable.ApplyCountingHints(hintsCollection)
        Else
            MyFlexTable.ApplyHints(hintsCollection)
        End If

    End Sub

    Public Overrides Sub ApplyKeyColorChange(ByVal keyColor As Color)

        MyFlexTable.RefreshKeyColor(keyColor)
    End Sub

    Public Overrides Sub SetLocationLeft(ByVal left As Integer, ByVal columnWidth As Integer)

        MyBase.SetLocationLeft(left, columnWidth)
        ' The table starts just past the numbering area, so it does not overlap the exercise
        ' number.
        MyFlexTable.SetLocationLeft(left + ExerciseNumberingAreaWidth)
    End Sub

    Public Overrides Sub SetLocationTop(ByVal top As Integer)

        MyBase.SetLocationTop(top)
        ' Reads Me.Top after the base call, so the table follows whatever top the base class
        ' settled on rather than the raw argument.
        MyFlexTable.SetLocationTop(Me.Top)
    End Sub

    Public Overrides Sub AdjustLocationLeft(ByVal leftAdjustment As Integer)
        MyBase.AdjustLocationLeft(leftAdjustment)

        ' move the flextable
        MyFlexTable.AdjustLocationLeft(leftAdjustment)

    End Sub

    Public Overrides Sub AdjustLocationTop(ByVal topAdjustment As Integer)
        MyBase.AdjustLocationTop(topAdjustment)

        ' move the flextable
        MyFlexTable.AdjustLocationTop(topAdjustment)

    End Sub

    Public Overrides Sub ApplyFontColorChange(ByVal newColor As Color)

        MyFlexTable.ApplyFontColorChange(newColor)

    End Sub

    Public Overrides Sub Draw(ByVal graphics As Graphics, ByVal offsetLeft As Integer, ByVal offsetTop As Integer, ByVal zoom As Single, ByVal myStringFormat As StringFormat, ByVal drawKey As Boolean)

        ExerciseNumber.Draw(graphics, offsetLeft, offsetTop, zoom, myStringFormat, drawKey)
        ' drawKey is passed through so the table decides for itself which key content to paint.
        MyFlexTable.Draw(graphics, offsetLeft, offsetTop, zoom, myStringFormat, drawKey)

    End Sub

    ''' <summary>
    ''' Returns an empty string because the table exercise has no single formatted solution.
    ''' </summary>
    Public Overrides Function AcquireFormattedSolution() As String
        ' NOT NEEDED
        Return String.Empty
    End Function

End Class
