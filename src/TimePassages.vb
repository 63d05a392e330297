Imports System.ComponentModel
Imports VisualHint.SmartPropertyGrid
Imports ZallaLor.MathResourceStudio5.Items

''' <summary>
''' Exercise set of time-passage problems; each value set holds a current time, a next time and
''' a task, plus one clock face picked from the selected faces.
''' </summary>
Public Class TimePassages
    Inherits DocData.ExerciseSet


#Region "   Class Level Declarations    "


    'public properties
    Public ReadOnly Property ValueSets As MyCollections.TCollection(Of TimePassagesValueSet)

    <PropertyValueDisplayedAs(New String() {"What time will it be?", "What time was it?", "Mixed"})>
    <Browsable(True)>
    Public Property Task As TimePassagesTaskEnumeration

    ''' <summary>
    ''' RangeLow and RangeHigh are each limited to 0-23 on their own; nothing here keeps
    ''' RangeLow below RangeHigh, and GenerateNewData passes both through CheckMinValue before
    ''' use.
    ''' </summary>
    <Browsable(True)>
    <PropertyValidator(GetType(PropertyValidatorMinMax), New Object() {0, 23})>
    Public Property RangeHigh As Integer

    <Browsable(True)>
    <PropertyValidator(GetType(PropertyValidatorMinMax), New Object() {0, 23})>
    Public Property RangeLow As Integer

    <PropertyValueDisplayedAs(New String() {"1 Minute", "5 Minutes", "10 Minutes", "15 Minutes", "30 Minutes", "60 Minutes"})>
    <Browsable(True)>
    Public Property Increments As TimePassagesIncrementEnumeration

    <Browsable(True)>
    <PropertyValueDisplayedAs(New String() {"Standard", "Minimal", "Roman Numeral", "No Minute Ticks"})>
    Public Property ClockFace As TimePassagesClockFaceEnumerations

    ''' <summary>
    ''' In hundredths of an inch, so the default of 140 draws a clock 1.4 inches across.
    ''' </summary>
    <PropertyValidator(GetType(PropertyValidatorMinMax), New Object() {50, 400})>
    <Browsable(True)>
    Public Property ClockDiameter As Integer

#End Region

#Region "   GetProperites   "
    Public Overrides Sub GetProperties(ByVal propGrid As VisualHint.SmartPropertyGrid.PropertyGrid)

        'validate propGrid
        If propGrid Is Nothing Then Throw New ArgumentNullException("propGrid")

        'create property enumerators
        Dim propEnumerator As PropertyEnumerator = Nothing
        Dim spe As PropertyEnumerator = Nothing

        'get initial properties
        propEnumerator = GetInitialProperties(propGrid)

        ' add activity set specific properties here -----

        'add "Task" property
        spe = propGrid.AppendProperty(propEnumerator, 3, "Task", Me, "Task", "")
        spe.Property.Feel = propGrid.GetRegisteredFeel("radiobutton")
        spe.Property.Value.Look = New PropertyRadioButtonLook()
        ' One row per displayed value so every radio button is visible, here three for the
        ' three task choices.
        spe.Property.HeightMultiplier = spe.Property.Value.GetDisplayedValues().Length
        spe.Property.Tag = Enumerations.PropertyTagEnumeration.ExerciseSetGenerate
        spe.Property.Comment = "Sets the task for the exercises."

        'add "Range High" property
        spe = propGrid.AppendProperty(propEnumerator, 1, "Hours Range High", Me, "RangeHigh", "")
        spe.Property.Comment = "Sets the high end of the value range. Value range: 0 - 23"
        spe.Property.Tag = Enumerations.PropertyTagEnumeration.ExerciseSetGenerate

        'add "Range Low" property
        spe = propGrid.AppendProperty(propEnumerator, 1, "Hours Range Low", Me, "RangeLow", "")
        spe.Property.Comment = "Sets the low end of the value range. Value range: 0 - 23"
        spe.Property.Tag = Enumerations.PropertyTagEnumeration.ExerciseSetGenerate

        'add "Increments" property
        spe = propGrid.AppendProperty(propEnumerator, 3, "Increments", Me, "Increments", "")
        spe.Property.Feel = propGrid.GetRegisteredFeel("radiobutton")
        spe.Property.Value.Look = New PropertyRadioButtonLook
        spe.Property.HeightMultiplier = spe.Property.Value.GetDisplayedValues().Length
        spe.Property.Tag = Enumerations.PropertyTagEnumeration.ExerciseSetGenerate
        spe.Property.Comment = "Sets the increments for the generated time."

        'add "Clock Face" property
        spe = propGrid.AppendProperty(propEnumerator, 2, "Clock Face", Me, "ClockFace", "")
        spe.Property.Feel = propGrid.GetRegisteredFeel("checkbox")
        spe.Property.Value.Look = New PropertyCheckboxLook
        ' Four rows, one for each clock face checkbox.
        spe.Property.HeightMultiplier = spe.Property.Value.GetDisplayedValues().Length
        ' Unlike the range and increment settings this carries the update tag;
        ' ExerciseSetUpdate re-picks faces and solutions but keeps the generated times.
        spe.Property.Tag = Enumerations.PropertyTagEnumeration.ExerciseSetUpdate
        spe.Property.Comment = "Sets the style of clock face. NOTE: If no clock faces are selected, the activity will default to the standard clock face."

        'add "Clock Diameter" property
        spe = propGrid.AppendProperty(propEnumerator, 5, "Clock Diameter", Me, "ClockDiameter", "")
        spe.Property.Feel = propGrid.GetRegisteredFeel("editupdown")
        spe.Property.Tag = Enumerations.PropertyTagEnumeration.DocumentRefresh
        spe.Property.Comment = "Sets the diameter of the clock in 100ths of an inch (25 = 1/4 inch, 40 = 1 cm). Valid range is 50 to 400."

        'get final properties
        GetFinalProperties(propGrid)

    End Sub
#End Region

#Region "   Initialization  "

    ''' <summary>
    ''' Defaults give hours 1 to 6, one-minute steps and the standard face, all inside the grid
    ''' validators.
    ''' </summary>
    Public Sub New()

        'initialize properties
        _valueSets = New MyCollections.TCollection(Of TimePassagesValueSet)()
        Me.Task = TimePassagesTaskEnumeration.TimeFuture
        Me.RangeHigh = 6
        Me.RangeLow = 1
        Me.Increments = TimePassagesIncrementEnumeration.Minute1
        Me.ClockFace = TimePassagesClockFaceEnumerations.Standard
        Me.ClockDiameter = 140

        'set base class items
        ElementName = "TimePassages"
        Name = "Time Passages"
        Instructions.Text = "Draw the clock hands to show the passage of time."
        HasAnswerBank = False
    End Sub

#End Region

#Region "   Generate    "

    ''' <summary>
    ''' Order matters: solutions and clock faces are set on the new value sets, the exercises
    ''' are built from those value sets, and the structure needs the exercises.
    ''' </summary>
    Public Overrides Sub ExerciseSetGenerate()

        'generate values
        GenerateNewData()

        'set solutions
        SetSolutions()

        'set options
        SetOptions()

        'create exercises
        CreateExercises()

        'create structure
        CreateStructure()

        'call base metod
        MyBase.ExerciseSetGenerate()

    End Sub

#End Region

#Region "   Setup After Open    "

    ''' <summary>
    ''' Keeps the value sets read from the file: no new data is generated and SetOptions is not
    ''' called, so clock faces are not re-picked on open.
    ''' </summary>
    Public Overrides Sub SetupAfterOpen(ByVal width As Integer)

        'set solutions
        SetSolutions()

        'create exercises
        CreateExercises()

        'create structure
        CreateStructure()

        'refresh structure
        RefreshStructure()

        'call base method
        MyBase.SetupAfterOpen(width)

    End Sub

#End Region

#Region "   Update  "

    ''' <summary>
    ''' SetOptions picks a new random face for every value set, so an update can change faces
    ''' while the times stay.
    ''' </summary>
    Public Overrides Sub ExerciseSetUpdate()

        'set solutions
        SetSolutions()

        'set options
        SetOptions()

        'create exercises
        CreateExercises()

        'create structure
        CreateStructure()

        'call base update
        MyBase.ExerciseSetUpdate()

    End Sub

#End Region

#Region "   Refresh "

    Public Overrides Sub Refresh()

        'call base refresh
        MyBase.Refresh()

        'refresh structure
        RefreshStructure()
    End Sub

#End Region

#Region "   Generate New Data   "

    ''' <summary>
    ''' Builds NumberOfExercises value sets, redrawing each one until it differs from all the
    ''' earlier ones.
    ''' </summary>
    Public Overrides Sub GenerateNewData()

        'variable declaration
        Dim i As Integer, j As Integer
        Dim currentMinutes As Integer, nextMinutes As Integer
        Dim currentHour As Integer, nextHour As Integer
        Dim duplicate As Boolean
        Dim attempts As Integer
        Dim newValueSet As TimePassagesValueSet
        Dim exerciseTask As TimePassagesTaskEnumeration
        Dim minimumHour As Integer

        'validate values
        minimumHour = Me.RangeLow
        Dim maximumHour As Integer = Me.RangeHigh
        minimumHour = MyMath.Utilities.CheckMinValue(minimumHour, maximumHour)

        'clear current values
        Me.ValueSets.Clear()
        ' Reset here so only duplicates from this run are reported.
        DuplicateCount = 0

        'generate new values
        For i = 0 To NumberOfExercises - 1

            ' The count restarts for every exercise, so the retry limit applies per exercise,
            ' not per run.
            attempts = 0
            ' At most 1001 draws per exercise: attempts 0 to 999 redraw on a duplicate, and on
            ' attempt 1000 the duplicate is added anyway and counted.
            Do

                'get current and next times
                GetCurrentTime(currentMinutes, currentHour)
                GetNextTime(nextMinutes, nextHour, minimumHour, maximumHour)

                'get task for this set
                If Me.Task = TimePassagesTaskEnumeration.Mixed Then
                    ' The drawn number is cast straight to the task enumeration, so the values
                    ' MyRandom.Next(2) returns must be single-task members.
                    exerciseTask = CType(MyRandom.Next(2), TimePassagesTaskEnumeration)
                Else
                    exerciseTask = Me.Task
                End If

                'check for duplicate
                For j = 0 To i - 1
                    ' A set is a duplicate only if all five fields match; the same times with
                    ' a different task are allowed.
                    If currentMinutes = Me.ValueSets(j).CurrentMinutes And currentHour = Me.ValueSets(j).CurrentHours And nextMinutes = Me.ValueSets(j).NextMinutes And nextHour = Me.ValueSets(j).NextHours And exerciseTask = Me.ValueSets(j).Task Then
                        duplicate = True
                        Exit For
                    Else
                        duplicate = False
                    End If
                Next j

                'if not a duplicate then exit loop
                If duplicate = False Then

                    'create value set
                    newValueSet = New TimePassagesValueSet()
                    newValueSet.CurrentMinutes = currentMinutes
                    newValueSet.CurrentHours = currentHour
                    newValueSet.NextMinutes = nextMinutes
                    newValueSet.NextHours = nextHour
                    newValueSet.Task = exerciseTask

                    'add to collection
                    Me.ValueSets.Add(newValueSet)

                    'exit duplication checking loop
                    Exit Do

                Else

                    'exit and add value if 1000 concurrent failures
                    If attempts = 1000 Then

                        'create value set
                        newValueSet = New TimePassagesValueSet()
                        newValueSet.CurrentMinutes = currentMinutes
                        newValueSet.CurrentHours = currentHour
                        newValueSet.NextMinutes = nextMinutes
                        newValueSet.NextHours = nextHour
                        newValueSet.Task = exerciseTask

                        'add to collection
                        Me.ValueSets.Add(newValueSet)

                        'increment duplicate count
                        DuplicateCount += 1

                    End If

                End If

                'increment attempts
                attempts += 1

            Loop Until attempts > 1000

        Next i

        'show duplicate message
        If DuplicateCount > 0 Then ShowDuplicates = True

    End Sub

    ''' <summary>
    ''' Minutes fall on the chosen step; for example, Minutes15 yields 0, 15, 30 or 45, and
    ''' Minutes60 always gives 0. The current hour ignores the range settings.
    ''' </summary>
    Private Sub GetCurrentTime(ByRef currentMinutes As Integer, ByRef currenthour As Integer)

        'calculate current minutes
        Select Case Me.Increments
            Case TimePassagesIncrementEnumeration.Minute1
                currentMinutes = MyRandom.Next(60)
            Case TimePassagesIncrementEnumeration.Minutes5
                currentMinutes = MyRandom.Next(12) * 5
            Case TimePassagesIncrementEnumeration.Minutes10
                currentMinutes = MyRandom.Next(6) * 10
            Case TimePassagesIncrementEnumeration.Minutes15
                currentMinutes = MyRandom.Next(4) * 15
            Case TimePassagesIncrementEnumeration.Minutes30
                currentMinutes = MyRandom.Next(2) * 30
            Case TimePassagesIncrementEnumeration.Minutes60
                currentMinutes = 0
        End Select

        'calculate current hour
        currenthour = MyRandom.Next(1, 13)

    End Sub

    ''' <summary>
    ''' Same minute steps as the current time; only this hour is drawn from the range.
    ''' </summary>
    Private Sub GetNextTime(ByRef nextMinutes As Integer, ByRef nextHour As Integer, rangeLow As Integer, rangeHigh As Integer)

        'calculate next minutes
        Select Case Me.Increments
            Case TimePassagesIncrementEnumeration.Minute1
                nextMinutes = MyRandom.Next(60)
            Case TimePassagesIncrementEnumeration.Minutes5
                nextMinutes = MyRandom.Next(12) * 5
            Case TimePassagesIncrementEnumeration.Minutes10
                nextMinutes = MyRandom.Next(6) * 10
            Case TimePassagesIncrementEnumeration.Minutes15
                nextMinutes = MyRandom.Next(4) * 15
            Case TimePassagesIncrementEnumeration.Minutes30
                nextMinutes = MyRandom.Next(2) * 30
            Case TimePassagesIncrementEnumeration.Minutes60
                nextMinutes = 0
        End Select

        'calculate next hour
        nextHour = MyRandom.Next(rangeLow, rangeHigh + 1)

    End Sub

#End Region

#Region "   Solutions, Options, and Multiple Choice Settings    "

    Private Sub SetSolutions()

        'calculate solutions
        For Each valueSet As TimePassagesValueSet In Me.ValueSets
            valueSet.CalculateSolution()
        Next valueSet

    End Sub

    ''' <summary>
    ''' Gives each value set one face drawn from the selected faces; SelectedClockFaceArray
    ''' never returns an empty list, so the draw always has a member.
    ''' </summary>
    Private Sub SetOptions()

        'variable decelaration
        Dim randomIndex As Integer
        Dim randomClockFace As Integer
        Dim clockArray As New ArrayList

        'get the clock face selections
        clockArray = SelectedClockFaceArray()

        'set the clock faces
        For Each valueSet As TimePassagesValueSet In ValueSets

            'set a random clock face
            randomIndex = MyRandom.Next(clockArray.Count)
            randomClockFace = CInt(clockArray(randomIndex))
            valueSet.ClockFace = randomClockFace


        Next valueSet

    End Sub

#End Region

#Region "   Create Exercises    "

    ''' <summary>
    ''' ExerciseIndex is the position in ValueSets, which EditItem uses to update the answer
    ''' bank.
    ''' </summary>
    Public Sub CreateExercises()

        'clear existing items
        Items.Clear()

        'steps to create exercises:
        'For Each top-level item: create exercise copy, add to items collection

        'variable declaration
        Dim Count As Integer
        Dim newExercise As TimePassagesExercise

        'loop through value sets and create a new exercise
        For Count = 0 To ValueSets.Count - 1

            'create new exercise
            newExercise = New TimePassagesExercise(ValueSets(Count))
            newExercise.ExerciseIndex = Count

            'add exercise to items collection
            Items.Add(newExercise)

        Next Count

    End Sub

#End Region

#Region "   Create Structure    "

    Public Sub CreateStructure()

        For Each exercise As Exercise In Items
            exercise.CreateStructure()
        Next exercise

    End Sub

#End Region

#Region "   Refresh Structre    "

    ''' <summary>
    ''' Every item is cast to TimePassagesExercise, which holds as long as CreateExercises is
    ''' the only thing filling Items. CalculateDimensions runs last so it sees the diameter and
    ''' formatting just applied.
    ''' </summary>
    Public Sub RefreshStructure()

        'variable declaration
        Dim exercise As TimePassagesExercise

        For Each exercise In Me.Items

            exercise.SetClockDiameter(ClockDiameter)
            exercise.RefreshStructureFormat(Me.Appearance.MyFont, Me.Appearance.MyColor, Me.Appearance.MyKeyColor)
            exercise.RefreshExerciseNumber(Numbering.MyFont, Me.Numbering.MyColor)
            exercise.CalculateDimensions()
        Next exercise

    End Sub

    ''' <summary>
    ''' Each of the four flag bits adds one face index: 1 adds 0, 2 adds 1, 4 adds 2, 8 adds 3.
    ''' Example: ClockFace 5 gives [0, 2]. Only values 0 to 15 are listed, so higher bits add
    ''' nothing.
    ''' </summary>
    Private Function SelectedClockFaceArray() As ArrayList

        'variable declaration
        Dim clockArray As New ArrayList
        Dim intClockFace As Integer

        'build Arraylist: one index for each selected clock face flag
        intClockFace = CInt(Me.ClockFace)

        'flag 1
        Select Case intClockFace
            Case 1, 3, 5, 7, 9, 11, 13, 15
                clockArray.Add(0)
            Case Else
        End Select

        'flag 2
        Select Case intClockFace
            Case 2, 3, 6, 7, 10, 11, 14, 15
                clockArray.Add(1)
            Case Else
        End Select

        'flag 4
        Select Case intClockFace
            Case 4, 5, 6, 7, 12, 13, 14, 15
                clockArray.Add(2)
            Case Else
        End Select

        'flag 8
        Select Case intClockFace
            Case 8, 9, 10, 11, 12, 13, 14, 15
                clockArray.Add(3)
            Case Else
        End Select

        'validate that there is at least one menber of the array
        If clockArray.Count = 0 Then clockArray.Add(0)

        ' An empty selection has fallen back to index 0, the standard face, as the grid
        ' comment for Clock Face states.
        Return clockArray

    End Function

#End Region

#Region "   Shuffle "

    ''' <summary>
    ''' Value sets and exercises are reordered with the same scrambled index list, so exercise i
    ''' still matches value set i afterwards.
    ''' </summary>
    Public Overrides Sub Shuffle()

        'variable declaration
        Dim scrambleIndexes As MyCollections.TCollection(Of Integer)
        Dim tmpValueSets As New MyCollections.TCollection(Of TimePassagesValueSet)
        Dim tmpExercises As New ItemCollection
        Dim i As Integer

        'list scrambled values
        scrambleIndexes = MyMath.Utilities.GetScrambledIntegers(ValueSets.Count)

        'move all items to temp collections in order of ValueSet indexes
        For i = 0 To ValueSets.Count - 1

            'add values to temporary collections
            tmpValueSets.Add(CType(ValueSets(scrambleIndexes(i)).Clone, TimePassagesValueSet))     'value set
            tmpExercises.Add(CType(Items(scrambleIndexes(i)).Clone, Exercise))                     'exercise

        Next i

        'clear existing collections
        ValueSets.Clear()
        Items.Clear()

        'add items from temp collections back to original collections
        For Each valueSet As TimePassagesValueSet In tmpValueSets
            ValueSets.Add(CType(valueSet.Clone, TimePassagesValueSet))
        Next valueSet

        For Each exercise As Exercise In tmpExercises
            Items.Add(CType(exercise.Clone, Exercise))
        Next exercise

        ' Exercises are rebuilt on the shuffled value sets so that each shares its value set.
        ' Each keeps its old index, the key of its own answer bank entry.
        CreateExercises()
        KeepExerciseIndexes(tmpExercises)
        CreateStructure()
        RefreshStructure()

    End Sub

#End Region

#Region "   XML Methods     "

#Region "   XML write   "

    ''' <summary>
    ''' Writes the properties, then the base data, then a ValueSets element with one child per
    ''' value set; ReadElement expects this layout.
    ''' </summary>
    Public Overrides Function WriteElement(writer As Xml.XmlTextWriter) As Xml.XmlTextWriter

        'validate
        If writer Is Nothing Then Throw New ArgumentNullException("writer")

        'start element
        writer.WriteStartElement(ElementName, "http://www.worksheets.example")

        'write properties
        writer = XmlUtilities.WriteProperties(writer, Me, "General")

        'write base class element
        writer = MyBase.WriteElement(writer)

        'write ValueSets
        writer.WriteStartElement("ValueSets", "http://www.worksheets.example")

        'write each valueSet
        For Each valueSet As TimePassagesValueSet In ValueSets
            writer = valueSet.WriteXml(writer)
        Next valueSet

        'end element
        writer.WriteEndElement()

        'end element
        writer.WriteEndElement()

        'return
        Return writer

    End Function

    Public Overrides Function WriteOptions(writer As Xml.XmlTextWriter) As Xml.XmlTextWriter

        'validate
        If writer Is Nothing Then Throw New ArgumentNullException("writer")

        'write properties
        writer = XmlUtilities.WriteProperties(writer, Me, "General")

        'write base class data
        writer = MyBase.WriteOptions(writer)

        'Return
        Return writer

    End Function

#End Region

#Region "   Read    "

    Public Overrides Sub ReadElement(iterator As System.Xml.XPath.XPathNodeIterator)

        'validate
        If iterator Is Nothing Then GoTo err

        'variable declaration
        Dim valueSet As TimePassagesValueSet
        Dim iterator2 As Xml.XPath.XPathNodeIterator

        'read properties
        XmlUtilities.ReadProperties(iterator, Me, "General")

        'read base class data
        MyBase.ReadElement(iterator)

        'read ValueSets
        iterator2 = iterator.Current.SelectDescendants("ValueSets", "http://www.worksheets.example", True)
        ' Only the first ValueSets element under the current node is read; each of its child
        ' elements becomes one value set.
        iterator2.MoveNext()
        iterator2 = iterator2.Current.SelectChildren(Xml.XPath.XPathNodeType.Element)

        'read values if there are any saved
        If iterator2.Count > 0 Then

            'loop through each node in iterator2
            Do While iterator2.MoveNext

                'make a new value set and read values into it
                valueSet = New TimePassagesValueSet
                valueSet.ReadXml(iterator2.Current.SelectChildren(Xml.XPath.XPathNodeType.Element))

                'add value set to ValueSets collection
                ValueSets.Add(valueSet)

            Loop

        End If

err:        Exit Sub

    End Sub

    Public Overrides Sub ReadOptions(iterator As System.Xml.XPath.XPathNodeIterator)

        'validate
        If iterator Is Nothing Then GoTo err

        'read properties
        XmlUtilities.ReadProperties(iterator, Me, "General")

        'read base class options
        MyBase.ReadOptions(iterator)

err:        Exit Sub

    End Sub

#End Region

#End Region

#Region "   Edit    "

    ''' <summary>
    ''' Returns True only after a TimePassagesExercise was edited and confirmed; any other item,
    ''' or a cancelled edit, returns False.
    ''' </summary>
    Public Overrides Function EditItem(item As Item) As Boolean

        'declaration
        Dim passagesExercise As TimePassagesExercise

        'validate
        If item IsNot Nothing Then
            If item.ItemType = Enumerations.ItemTypeEnumeration.Exercise Then

                'type cast
                passagesExercise = TryCast(item, TimePassagesExercise)

                'edit
                If passagesExercise IsNot Nothing Then
                    If passagesExercise.Edit Then

                        'update answer bank
                        AnswerBank.ChangeAnswerBank(passagesExercise.ExerciseIndex, passagesExercise.AcquireFormattedSolution)

                        'return
                        Return True

                    End If
                End If

            End If
        End If

    End Function

#End Region

#Region "   Cloning Methods "

    ''' <summary>
    ''' MemberwiseClone would leave the copy sharing the original ValueSets collection, so it is
    ''' given a cloned collection before being passed to the base Clone overload.
    ''' </summary>
    Public Overrides Function Clone() As Object

        'variable declaration
        Dim passagesClone As TimePassages

        'create instance of object
        passagesClone = MyBase.MemberwiseClone

        'clone "ValueSets"
        passagesClone._valueSets = CType(Me.ValueSets.Clone, MyCollections.TCollection(Of TimePassagesValueSet))

        'clone collections
        passagesClone = Clone(passagesClone)

        'return cloned object
        Return passagesClone

    End Function

#End Region

End Class
