' Base for exercise sets laid out as grids of Rows by Columns cells, where a share of the cells
' can be revealed as hints. Generating draws new data, rebuilds Items, builds the structures, then
' draws one Hints object per exercise and applies it. An update keeps the exercises, recalculates
' solutions and draws new hints. MyHintsCollections is matched to Items by position, so
' AcquireHints must have run for the current Items before ApplyHints. Reopening applies the hints
' already held without drawing new ones.
Imports System.ComponentModel
Imports VisualHint.SmartPropertyGrid
Imports ZallaLor.MathResourceStudio5.DocData
Imports ZallaLor.MathResourceStudio5.Items
Imports ZallaLor.MathResourceStudio5.MyCollections
Imports ZallaLor.MathResourceStudio5.MySystem
Imports ZallaLor.MathResourceStudio5.Enumerations
Imports ZallaLor.MathResourceStudio5.MyMath

Public MustInherit Class TableActivity
    Inherits ExerciseSet

    ''' <summary>
    ''' Given to clones by Clone along with the hints.
    ''' </summary>
    Private _myValuesTables As New TCollection(Of ValuesTable)
    Private _rows As Integer = 5
    Private _columns As Integer = 5
    Private _hints As HintsEnumeration = HintsEnumeration.None
    ''' <summary>
    ''' Default cell size, passed to every exercise in RefreshStructure.
    ''' </summary>
    Private _cellSize As Integer = 40
    ''' <summary>
    ''' One Hints object per exercise, in Items order; AcquireHints rebuilds the whole collection.
    ''' </summary>
    Private _myHintsCollections As New TCollection(Of Hints)

    Public MustOverride Sub CreateExercises()

    Public ReadOnly Property MyValuesTables() As TCollection(Of ValuesTable)
        Get
            Return _myValuesTables
        End Get
    End Property


    ''' <summary>
    ''' The validator limits grid edits to 1 through 12; the setter itself stores any value.
    ''' </summary>
    <PropertyValidator(GetType(PropertyValidatorMinMax), 1, 12), Browsable(True)>
    Public Property Rows() As Integer
        Get
            Return _rows
        End Get
        Set(ByVal Value As Integer)
            _rows = Value
        End Set
    End Property


    <Browsable(True), PropertyValidator(GetType(PropertyValidatorMinMax), 1, 12)>
    Public Property Columns() As Integer
        Get
            Return _columns
        End Get
        Set(ByVal Value As Integer)
            _columns = Value
        End Set
    End Property


    <Browsable(True), PropertyValueDisplayedAs("None", "10%", "20%", "25%", "33%", "50%", "100%")>
    Public Property Hints() As HintsEnumeration
        Get
            Return _hints
        End Get
        Set(ByVal Value As HintsEnumeration)
            _hints = Value
        End Set
    End Property


    ''' <summary>
    ''' The validator limits grid edits to 25 through 100.
    ''' </summary>
    <PropertyValidator(GetType(PropertyValidatorMinMax), 25, 100), Browsable(True)>
    Public Property CellSize() As Integer
        Get
            Return _cellSize
        End Get
        Set(ByVal Value As Integer)
            _cellSize = Value
        End Set
    End Property

    Public ReadOnly Property MyHintsCollections() As TCollection(Of Hints)
        Get
            Return _myHintsCollections
        End Get
    End Property

    Protected Sub New()
        MyBase.New()
    End Sub


    ''' <summary>
    ''' Rows and Columns carry the ExerciseSetGenerate tag, Hints carries ExerciseSetUpdate, and
    ''' CellSize carries DocumentRefresh. Of the matching pipelines below, only generating draws new
    ''' data, and updating redraws only solutions and hints.
    ''' </summary>
    Public Function GetSecondaryProperties(ByVal propGrid As PropertyGrid) As PropertyEnumerator
        If propGrid Is Nothing Then Throw New ArgumentNullException("propGrid")
        Dim e As PropertyEnumerator = Nothing
        Dim p As PropertyEnumerator = Nothing

        e = GetInitialProperties(propGrid)

        p = propGrid.AppendProperty(e, 4, "Rows", Me, "Rows", "")
        p.Property.Feel = propGrid.GetRegisteredFeel("editupdown")
        p.Property.Comment = "Determines the number of rows in the table. Range 1 to 12."
        p.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate

        p = propGrid.AppendProperty(e, 4, "Columns", Me, "Columns", "")
        p.Property.Feel = propGrid.GetRegisteredFeel("editupdown")
        p.Property.Comment = "Determines the number of columns in the table. Range 1 to 12."
        p.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate

        p = propGrid.AppendProperty(e, 1, "Hints", Me, "Hints", "")
        p.Property.Feel = propGrid.GetRegisteredFeel("list")
        p.Property.Comment = "Sets the pecentage of solution hints."
        p.Property.Tag = PropertyTagEnumeration.ExerciseSetUpdate

        p = propGrid.AppendProperty(e, 5, "Cell Size", Me, "CellSize", "")
        p.Property.Feel = propGrid.GetRegisteredFeel("editupdown")
        p.Property.Comment = "Sets the cell size in 100ths of an inch (25 = 1/4 inch, 40 = 1 cm). Valid values: 25 - 100"
        p.Property.Tag = PropertyTagEnumeration.DocumentRefresh

        Return e
    End Function

    ''' <summary>
    ''' Hints are drawn and applied only after the structures exist, with one Hints object per
    ''' exercise.
    ''' </summary>
    Public Overrides Sub ExerciseSetGenerate()
        Me.GenerateNewData()
        Me.CreateExercises()
        Me.CreateStructure()
        Me.AcquireHints()
        Me.ApplyHints()
    End Sub

    ''' <summary>
    ''' Keeps the exercises and structures and recomputes solutions. It then draws fresh hints, so
    ''' each update changes which cells are hinted.
    ''' </summary>
    Public Overrides Sub ExerciseSetUpdate()
        Me.CalculateSolutions()
        Me.AcquireHints()
        Me.ApplyHints()
    End Sub

    Public Overrides Sub ExerciseSetUpdateSecondary()
        Me.ApplyShowFirstLast()
        Me.RefreshStructure()
        MyBase.ExerciseSetUpdateSecondary()
    End Sub

    ''' <summary>
    ''' Reuses MyHintsCollections as it stands. ApplyHints reads it by position, so it needs at
    ''' least one entry per rebuilt exercise.
    ''' </summary>
    Public Overrides Sub SetupAfterOpen(ByVal width As Integer)
        Me.CreateExercises()
        Me.CreateStructure()
        Me.RefreshStructure()
        Me.ApplyHints()
    End Sub


    Public Sub CreateStructure()
        Dim exercise As Exercise
        Dim enumerator As IEnumerator(Of Item) = Nothing

        Try
            enumerator = Items.GetEnumerator
            Do While enumerator.MoveNext
                exercise = enumerator.Current
                exercise.CreateStructure()
            Loop

        Finally
            If TypeOf enumerator Is System.IDisposable Then
                enumerator.Dispose()
            End If
        End Try

    End Sub

    Public Overrides Sub Refresh()
        MyBase.Refresh()
        RefreshStructure()
    End Sub

    ''' <summary>
    ''' Hook with no body here; ExerciseSetUpdateSecondary calls it before RefreshStructure.
    ''' </summary>
    Public Overridable Sub ApplyShowFirstLast()

    End Sub

    ''' <summary>
    ''' Two passes over Items, so every table is formatted with the current CellSize before any
    ''' table's dimensions are calculated.
    ''' </summary>
    Public Sub RefreshStructure()
        Dim table As TableExercise
        Dim enumerator As IEnumerator(Of Item) = Nothing
        Dim enumerator2 As IEnumerator(Of Item) = Nothing

        Try
            enumerator = Items.GetEnumerator
            Do While enumerator.MoveNext
                table = enumerator.Current

                table.RefreshStructureFormat(Appearance.MyFont, Appearance.MyColor, Appearance.MyKeyColor, CellSize)
                table.RefreshExerciseNumber(Numbering.MyFont, Numbering.MyColor)
            Loop

        Finally
            If TypeOf enumerator Is System.IDisposable Then
                enumerator.Dispose()
            End If
        End Try


        Try
            enumerator2 = Items.GetEnumerator
            Do While enumerator2.MoveNext
                table = enumerator2.Current
                table.CalculateDimensions()
            Loop

        Finally
            If TypeOf enumerator2 Is System.IDisposable Then
                enumerator2.Dispose()
            End If
        End Try

    End Sub

    ''' <summary>
    ''' Builds one Hints object per exercise, each from Rows times Columns cells and the Hints
    ''' setting. The default 5 by 5 grid gives 25 cells per draw. The collection ends with exactly
    ''' Items.Count entries, which is what ApplyHints needs.
    ''' </summary>
    Public Sub AcquireHints()
        Dim h As Hints
        Dim totalCells As Integer
        totalCells = Columns * Rows

        'Empty hints collection
        MyHintsCollections.Clear()

        'STEP 1 determine how many cells to hint and create the hints object
        For i As Integer = 0 To Me.Items.Count - 1
            h = New Hints()
            ' Each exercise gets its own draw, so two tables in the same set can have different
            ' hinted cells.
            h.GetRandomHints(totalCells, Hints)
            MyHintsCollections.Add(h)
        Next

    End Sub

    Public Sub CalculateSolutions()
        Dim enumerator As IEnumerator(Of Item) = Nothing
        Dim ex As Exercise

        Try
            enumerator = Me.Items.GetEnumerator
            Do While enumerator.MoveNext()
                ex = CType(enumerator.Current, Exercise)
                ex.CalculateSolution()
            Loop

        Finally
            If TypeOf enumerator Is System.IDisposable Then
                enumerator.Dispose()
            End If
        End Try

    End Sub

    ''' <summary>
    ''' Hands the nth Hints object to the nth exercise. Every item must be a TableExercise, and the
    ''' collection must have at least Items.Count entries.
    ''' </summary>
    Public Sub ApplyHints()
        Dim bobe As TableExercise
        Dim counter As Integer
        Dim enumerator As IEnumerator(Of Item) = Nothing

        Try
            enumerator = Items.GetEnumerator
            Do While enumerator.MoveNext
                bobe = enumerator.Current

                bobe.ApplyHints(MyHintsCollections.Item(counter))
                counter += 1
            Loop

        Finally
            If TypeOf enumerator Is System.IDisposable Then
                enumerator.Dispose()
            End If
        End Try

    End Sub


    ''' <summary>
    ''' Puts clones of both collections into the target, then passes the target to the base Clone
    ''' and returns that result converted to TableActivity.
    ''' </summary>
    Public Overloads Function Clone(ByVal clonedExerciseSet As TableActivity) As TableActivity
        If clonedExerciseSet Is Nothing Then Throw New ArgumentNullException("clonedExerciseSet")

        clonedExerciseSet._myValuesTables = CType(MyValuesTables.Clone, TCollection(Of ValuesTable))

        clonedExerciseSet._myHintsCollections = CType(MyHintsCollections.Clone, TCollection(Of Hints))

        clonedExerciseSet = CType(MyBase.Clone(clonedExerciseSet), TableActivity)

        Return clonedExerciseSet
    End Function

End Class
