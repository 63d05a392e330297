' Builds an addition word-problem exercise set. GenerateNewData fills ValueSets with random
' addends, a template text, an object and two names. CreateExercises wraps each value set in a
' ProblemsAdditionExercise, and CreateStructure and RefreshStructure then build and lay out those
' exercises. Templates, objects and names load in the constructor, and the grid's edit buttons
' replace them through EditElement1 to EditElement3, each of which regenerates the whole set. Only
' the value sets go into document XML; on open, SetupAfterOpen rebuilds exercises from those saved
' sets instead of drawing new numbers.
Imports ZallaLor.MathResourceStudio5.DocData
Imports ZallaLor.MathResourceStudio5.Items
Imports ZallaLor.MathResourceStudio5.MyCollections
Imports ZallaLor.MathResourceStudio5.MyMath
Imports ZallaLor.MathResourceStudio5.Enumerations
Imports VisualHint.SmartPropertyGrid
Imports System.ComponentModel
Imports System.Windows.Forms
Imports System.Xml
Imports System.Xml.XPath

Namespace WordProblems
    ''' <summary>
    ''' Each exercise is backed by the value set at the same position in ValueSets. CreateExercises
    ''' and Shuffle keep Items and ValueSets the same length and in the same order.
    ''' </summary>
    Public Class ProblemsAddition
        Inherits ExerciseSet

#Region " Private Variables "
        ''' <summary>
        ''' Holds the generated numbers, names and template text for each exercise. It is cleared in
        ''' place by GenerateNewData and appended to by ReadElement.
        ''' </summary>
        Private _valueSets As New TCollection(Of ProblemsAdditionValueSet)
        ''' <summary>
        ''' Loaded in the constructor and replaced with a new collection after a template edit.
        ''' GenerateNewData only reads it through clones of its active entries.
        ''' </summary>
        Private _problemTemplates As New TCollection(Of ProblemTemplate)
        Private _problemObjects As New TCollection(Of ProblemObject)
        Private _problemNames As New TCollection(Of ProblemName)

        ''' <summary>
        ''' Default row layout value, handed to the grid through the limited per-row type converter
        ''' on ExercisesPerRow.
        ''' </summary>
        Private _exercisesPerRow As String = "Auto"
        Private _templateEditor As String = String.Empty
        Private _objectsEditor As String = String.Empty
        Private _namesEditor As String = String.Empty

        ''' <summary>
        ''' Default addend ranges of 2 to 9 for both addends, so each addend can take eight values.
        ''' </summary>
        Private _firstValueRangeHigh As Integer = 9
        Private _firstValueRangeLow As Integer = 2
        Private _secondValueRangeHigh As Integer = 9
        Private _secondValueRangeLow As Integer = 2
        Private _numberFormat As NumberFormatType = NumberFormatType.NumbersLessThanTenAsWords
#End Region

#Region " Public Properties "
        ''' <summary>
        ''' The reference is read-only but the contents are not. Callers can clear or add to the
        ''' collection, as GenerateNewData and ReadElement do.
        ''' </summary>
        Public ReadOnly Property ValueSets() As TCollection(Of ProblemsAdditionValueSet)
            Get
                Return _valueSets
            End Get
        End Property
        Public ReadOnly Property ProblemTemplates() As TCollection(Of ProblemTemplate)
            Get
                Return _problemTemplates
            End Get
        End Property
        Public ReadOnly Property ProblemObjects() As TCollection(Of ProblemObject)
            Get
                Return _problemObjects
            End Get
        End Property
        Public ReadOnly Property ProblemNames() As TCollection(Of ProblemName)
            Get
                Return _problemNames
            End Get
        End Property
        <Browsable(True)> _
             <TypeConverter(GetType(Properties.TypeConverters.ConverterQuestionsPerRowLimited2))> _
        Public Overrides Property ExercisesPerRow() As String
            Get
                Return _exercisesPerRow
            End Get
            Set(ByVal Value As String)
                _exercisesPerRow = Value
            End Set
        End Property
        <TypeConverter(GetType(Properties.TypeConverters.ConverterGeneric))> _
        Public Property TemplateEditor() As String
            Get
                Return _templateEditor
            End Get
            Set(ByVal Value As String)
                ' The setter discards whatever the grid passes in, so the field stays empty. The
                ' property only gives the grid an edit-button row to bind to.
                Value = String.Empty
                _templateEditor = Value
            End Set
        End Property
        <TypeConverter(GetType(Properties.TypeConverters.ConverterGeneric))> _
        Public Property ObjectsEditor() As String
            Get
                Return _objectsEditor
            End Get
            Set(ByVal Value As String)
                Value = String.Empty
                _objectsEditor = Value
            End Set
        End Property
        <TypeConverter(GetType(Properties.TypeConverters.ConverterGeneric))> _
        Public Property NamesEditor() As String
            Get
                Return _namesEditor
            End Get
            Set(ByVal Value As String)
                Value = String.Empty
                _namesEditor = Value
            End Set
        End Property
        ''' <summary>
        ''' The validator limits each bound to 1..9999 but does not keep Low at or below High.
        ''' GenerateNewData passes each low bound through CheckMinValue against its high bound
        ''' before drawing.
        ''' </summary>
        <Browsable(True), PropertyValidator(GetType(PropertyValidatorMinMax), 1, 9999)> _
        Public Property FirstValueRangeHigh() As Integer
            Get
                Return _firstValueRangeHigh
            End Get
            Set(ByVal Value As Integer)
                _firstValueRangeHigh = Value
            End Set
        End Property
        <Browsable(True), PropertyValidator(GetType(PropertyValidatorMinMax), 1, 9999)> _
        Public Property FirstValueRangeLow() As Integer
            Get
                Return _firstValueRangeLow
            End Get
            Set(ByVal Value As Integer)
                _firstValueRangeLow = Value
            End Set
        End Property
        <Browsable(True), PropertyValidator(GetType(PropertyValidatorMinMax), 1, 9999)> _
        Public Property SecondValueRangeHigh() As Integer
            Get
                Return _secondValueRangeHigh
            End Get
            Set(ByVal Value As Integer)
                _secondValueRangeHigh = Value
            End Set
        End Property
        <Browsable(True), PropertyValidator(GetType(PropertyValidatorMinMax), 1, 9999)> _
        Public Property SecondValueRangeLow() As Integer
            Get
                Return _secondValueRangeLow
            End Get
            Set(ByVal Value As Integer)
                _secondValueRangeLow = Value
            End Set
        End Property
        ''' <summary>
        ''' The four display strings label the radio buttons built in GetProperties. Their count
        ''' also sets the height of that grid row.
        ''' </summary>
        <Browsable(True), PropertyValueDisplayedAs("All Numbers as Numerals", "Numbers Less than Ten as Words", "Numbers to Twenty as Words", "All Numbers as Words")> _
        Public Property NumberFormat() As NumberFormatType
            Get
                Return _numberFormat
            End Get
            Set(ByVal Value As NumberFormatType)
                _numberFormat = Value
            End Set
        End Property
#End Region

#Region " Methods: Public "
        ''' <summary>
        ''' Builds the grid between GetInitialProperties and GetFinalProperties. The ranges and
        ''' number format carry the ExerciseSetGenerate tag because they only take effect when
        ''' GenerateNewData reads them. Answer lines and the three editors carry the DocumentRefresh
        ''' tag.
        ''' </summary>
        Public Overrides Sub GetProperties(ByVal propGrid As VisualHint.SmartPropertyGrid.PropertyGrid)
            If propGrid Is Nothing Then
                Throw New ArgumentNullException("propGrid")
            End If

            Dim e As PropertyEnumerator = Nothing
            Dim g As PropertyEnumerator = Nothing
            Dim i As PropertyEnumerator = Nothing

            e = Me.GetInitialProperties(propGrid)

            'Show Answer Lines:
            g = propGrid.AppendProperty(e, 2, "Answer Lines", Me, "AnswerLine", "")
            ' Binds to the AnswerLine property, which SetAnswerLines reads to show or hide the
            ' line on each exercise.
            g.Property.Feel = propGrid.GetRegisteredFeel("checkbox")
            g.Property.Value.Look = New PropertyCheckboxLook()
            g.Property.Tag = PropertyTagEnumeration.DocumentRefresh
            g.Property.Comment = "Determines whether an answer line is provided for each exercise."

            'Edit Problem Templates
            g = propGrid.AppendProperty(e, 12, "Edit Problem Templates", Me, "TemplateEditor", "")
            g.Property.Feel = propGrid.GetRegisteredFeel("editbutton")
            g.Property.Tag = PropertyTagEnumeration.DocumentRefresh
            g.Property.Comment = "Opens the problem templates editor."

            'Edit Problem Objects
            g = propGrid.AppendProperty(e, 13, "Edit Problem Objects", Me, "ObjectsEditor", "")
            g.Property.Feel = propGrid.GetRegisteredFeel("editbutton")
            g.Property.Tag = PropertyTagEnumeration.DocumentRefresh
            g.Property.Comment = "Opens the problem objects editor."

            'Edit Problem Names
            g = propGrid.AppendProperty(e, 14, "Edit Problem Names", Me, "NamesEditor", "")
            g.Property.Feel = propGrid.GetRegisteredFeel("editbutton")
            g.Property.Tag = PropertyTagEnumeration.DocumentRefresh
            g.Property.Comment = "Opens the problem names editor."

            'Number Format
            g = propGrid.AppendProperty(e, 3, "Number Format", Me, "NumberFormat", "")
            g.Property.Feel = propGrid.GetRegisteredFeel("radiobutton")
            g.Property.Value.Look = New PropertyRadioButtonLook()
            ' Gives the row one line per radio option. With the four displayed values this makes
            ' the row four lines tall.
            g.Property.HeightMultiplier = g.Property.Value.GetDisplayedValues.Length
            g.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate
            g.Property.Comment = "Sets the formatting for numbers in the problems."

            'Addend 1
            g = propGrid.AppendSubCategory(e, 1, "Addend 1")

            ' Both range rows in each subcategory share id 1 under their own Addend subcategory.
            i = propGrid.AppendProperty(g, 1, "Range High", Me, "FirstValueRangeHigh", "")
            i.Property.Comment = "Sets the high end of the value range. Valid values: 1 to 9999."
            i.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate

            i = propGrid.AppendProperty(g, 1, "Range Low", Me, "FirstValueRangeLow", "")
            i.Property.Comment = "Sets the low end of the value range. Valid values: 1 to 9999."
            i.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate

            'Addend 2
            g = propGrid.AppendSubCategory(e, 1, "Addend 2")

            i = propGrid.AppendProperty(g, 1, "Range High", Me, "SecondValueRangeHigh", "")
            i.Property.Comment = "Sets the high end of the value range. Valid values: 1 to 9999."
            i.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate

            i = propGrid.AppendProperty(g, 1, "Range Low", Me, "SecondValueRangeLow", "")
            i.Property.Comment = "Sets the low end of the value range. Valid values: 1 to 9999."
            i.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate

            Me.GetFinalProperties(propGrid)

        End Sub
        ''' <summary>
        ''' The field initializers have already created empty collections. The loads below replace
        ''' them, except templates, which LoadTemplates adds into or replaces.
        ''' </summary>
        Public Sub New()
            MyBase.New()

            Me.ElementName = "WordProblems.ProblemsAddition"
            Name = "Word Problems - Addition"
            Instructions.Text = "Solve."

            HasAnswerBank = True

            Me.LoadTemplates()
            Me._problemObjects = ProblemUtilities.LoadObjects()
            ' A names file that cannot be loaded returns Nothing here, and the built-in default
            ' names are used instead.
            Me._problemNames = ProblemUtilities.LoadNames(FormWorkspace.AppSettings.ProblemNamesFilePath)
            If Me._problemNames Is Nothing Then
                Me._problemNames = ProblemUtilities.GetDefaultNames()
            End If
        End Sub
        ''' <summary>
        ''' Templates fall back to the defaults in four cases: an unverified path, an unreadable XML
        ''' file, a data file of the wrong type, or a file with no template elements. In the last
        ''' three cases the saved path setting is also cleared, so the bad file is not tried again.
        ''' </summary>
        Private Sub LoadTemplates()
            Dim filePath As String = FileUtilities.VerifyFilePath(FormWorkspace.AppSettings.TemplatesAdditionFilePath)
            If filePath = String.Empty Then
                Me._problemTemplates = ProblemsAdditionUtilities.GetDefaultTemplates()
                Return
            End If

            Dim xmlDoc As New XmlDocument()
            xmlDoc = XmlUtilities.GetNewXmlDocumentForRead(filePath)

            If xmlDoc Is Nothing Then
                Me._problemTemplates = ProblemsAdditionUtilities.GetDefaultTemplates()
                FormWorkspace.AppSettings.TemplatesAdditionFilePath = String.Empty
                Return
            End If

            Dim navigator As XPathNavigator = xmlDoc.CreateNavigator()
            If XmlUtilities.DataFileTypeIsMatch(navigator, "AdditionProblemTemplates") = False Then
                Me._problemTemplates = ProblemsAdditionUtilities.GetDefaultTemplates()
                FormWorkspace.AppSettings.TemplatesAdditionFilePath = String.Empty
                Return
            End If

            ' Uses the first Templates element in the namespace, wherever it is nested. Each
            ' element child of it is treated as one template.
            Dim templatesIterator As XPathNodeIterator = navigator.SelectDescendants("Templates", "http://www.zallalor.com", True)
            templatesIterator.MoveNext()

            templatesIterator = templatesIterator.Current.SelectChildren(XPathNodeType.Element)
            If templatesIterator.Count > 0 Then
                Dim aCurr As Boolean
                Dim pat As ProblemTemplate

                Do While templatesIterator.MoveNext
                    pat = New ProblemTemplate()
                    ' Reads attributes by position, not by name. The first attribute is taken as
                    ' the Active flag and the second as the template text.
                    templatesIterator.Current.MoveToFirstAttribute()
                    ' A value that does not parse as a Boolean leaves Active at the default of a
                    ' new ProblemTemplate.
                    If Boolean.TryParse(templatesIterator.Current.Value, aCurr) Then pat.Active = aCurr
                    templatesIterator.Current.MoveToNextAttribute()
                    pat.Text = templatesIterator.Current.Value
                    Me.ProblemTemplates.Add(pat)
                    ' Moves the shared navigator from the attribute back to its element before the
                    ' iterator steps to the next sibling.
                    templatesIterator.Current.MoveToParent()
                Loop
            End If

            ' Also covers a Templates element that holds no element children.
            If Me.ProblemTemplates.Count = 0 Then
                Me._problemTemplates = ProblemsAdditionUtilities.GetDefaultTemplates()
                FormWorkspace.AppSettings.TemplatesAdditionFilePath = String.Empty
            End If

        End Sub

#Region " Exercise Set Methods: Public "
        ''' <summary>
        ''' The order matters. Value sets must exist before CreateExercises wraps them, and
        ''' exercises must exist before CreateStructure builds each of them.
        ''' </summary>
        Public Overrides Sub ExerciseSetGenerate()
            Me.GenerateNewData()
            Me.CreateExercises()
            Me.CreateStructure()
            MyBase.ExerciseSetGenerate()
        End Sub
        ''' <summary>
        ''' Value sets were already restored by ReadElement, so no new data is drawn. Exercises are
        ''' rebuilt and refreshed from the saved sets.
        ''' </summary>
        Public Overloads Overrides Sub SetupAfterOpen(ByVal width As Integer)
            Me.CreateExercises()
            Me.CreateStructure()
            Me.RefreshStructure()
            MyBase.SetupAfterOpen(width)
        End Sub
        ''' <summary>
        ''' Runs the base refresh first, then reapplies fonts and colours and recalculates
        ''' dimensions for every exercise.
        ''' </summary>
        Public Overloads Overrides Sub Refresh()
            MyBase.Refresh()
            Me.RefreshStructure()
        End Sub
        Public Overrides Sub ExerciseSetUpdate()
            MyBase.ExerciseSetUpdate()
        End Sub
        ''' <summary>
        ''' Draws NumberOfExercises value sets and avoids repeats where it can. Templates and names
        ''' are taken from local clones of the active entries only, so inactive ones are never
        ''' picked. A set that still repeats after 501 draws is kept anyway and counted in
        ''' DuplicateCount.
        ''' </summary>
        Public Overrides Sub GenerateNewData()
            Dim firstLow As Integer = Me.FirstValueRangeLow
            Dim firstHigh As Integer = Me.FirstValueRangeHigh
            Dim secondLow As Integer = Me.SecondValueRangeLow
            Dim secondHigh As Integer = Me.SecondValueRangeHigh

            firstLow = MyMath.Utilities.CheckMinValue(firstLow, firstHigh)
            secondLow = MyMath.Utilities.CheckMinValue(secondLow, secondHigh)

            ' Clones keep the stored templates untouched. If none are active, a single safety
            ' template is used so that the random index below always has something to pick.
            Dim templates As New TCollection(Of ProblemTemplate)
            For Each aTemp As ProblemTemplate In Me.ProblemTemplates
                If aTemp.Active = True Then
                    templates.Add(DirectCast(aTemp.Clone(), ProblemTemplate))
                End If
            Next
            If templates.Count = 0 Then
                templates.Add(ProblemsAdditionUtilities.GetSafetyProblemTemplate())
            End If

            ' Unlike templates and names, the safety object is added to the stored ProblemObjects
            ' collection itself, so it stays there after this call.
            If Me.ProblemObjects.Count = 0 Then
                Me.ProblemObjects.Add(ProblemUtilities.GetSafetyProblemObject())
            End If

            Dim names As New TCollection(Of ProblemName)
            For Each aName As ProblemName In Me.ProblemNames
                If aName.Active = True Then
                    names.Add(DirectCast(aName.Clone(), ProblemName))
                End If
            Next
            ' Guarantees at least two names so that Name2 has a chance to differ from Name1. For
            ' example, one active name plus the two safety names gives three.
            If names.Count < 2 Then
                names.Add(ProblemUtilities.GetSafetyProblemName1())
                names.Add(ProblemUtilities.GetSafetyProblemName2())
            End If

            Me.DuplicateCount = 0

            Me.ValueSets.Clear()

            Dim i As Integer
            Dim templateNumber As Integer
            Dim nameNumber As Integer
            Dim d1Counter As Integer

            For i = 0 To NumberOfExercises - 1
                Dim nextValueSet As New ProblemsAdditionValueSet()
                nextValueSet.NumberFormat = NumberFormat

                ' The upper argument is used as exclusive, since Count is passed for an index.
                ' That is why the value draws below add 1 to each high bound.
                templateNumber = MyRandom.Next(0, templates.Count)
                nextValueSet.ProblemTemplate = templates(templateNumber).Text

                ' Tries up to 501 value pairs. For example, with ranges 2 to 9 and a single
                ' template there are only 8 × 8 = 64 distinct pairs, so from the 65th exercise on
                ' every try repeats and the last one is kept.
                For d1Counter = 0 To 500
                    nextValueSet.Value1 = MyRandom.Next(firstLow, firstHigh + 1)
                    nextValueSet.Value2 = MyRandom.Next(secondLow, secondHigh + 1)

                    ' A repeat means the same template text with the same Value1 and Value2. The
                    ' same numbers under a different template still count as new.
                    If IsDuplicate(nextValueSet) = False Then
                        ' For example, Value1 = 7 and Value2 = 5 store a Result of 12.
                        nextValueSet.Result = nextValueSet.Value1 + nextValueSet.Value2

                        nameNumber = MyRandom.Next(0, Me.ProblemObjects.Count)
                        nextValueSet.SingularObject = Me.ProblemObjects(nameNumber).Singular
                        nextValueSet.PluralObject = Me.ProblemObjects(nameNumber).Plural

                        nameNumber = MyRandom.Next(0, names.Count)
                        nextValueSet.Name1 = names(nameNumber).Name

                        ' Makes up to 51 draws for a second name that differs from Name1. If all
                        ' of them match, Name2 is left equal to Name1.
                        For d1Inner As Integer = 0 To 50
                            nameNumber = MyRandom.Next(0, names.Count)
                            nextValueSet.Name2 = names(nameNumber).Name
                            If nextValueSet.Name2 <> nextValueSet.Name1 Then
                                Exit For
                            End If
                        Next

                        Me.ValueSets.Add(nextValueSet)

                        Exit For
                    End If
                    ' Reached only when the final try was also a repeat, because a unique pair
                    ' exits the loop above first. The repeated pair is still added so that the set
                    ' keeps its full exercise count.
                    If d1Counter = 500 Then
                        nextValueSet.Result = nextValueSet.Value1 + nextValueSet.Value2

                        nameNumber = MyRandom.Next(0, Me.ProblemObjects.Count)
                        nextValueSet.SingularObject = Me.ProblemObjects(nameNumber).Singular
                        nextValueSet.PluralObject = Me.ProblemObjects(nameNumber).Plural

                        nameNumber = MyRandom.Next(0, names.Count)
                        nextValueSet.Name1 = names(nameNumber).Name

                        For d1Inner As Integer = 0 To 50
                            nameNumber = MyRandom.Next(0, names.Count)
                            nextValueSet.Name2 = names(nameNumber).Name
                            If nextValueSet.Name2 <> nextValueSet.Name1 Then
                                Exit For
                            End If
                        Next

                        Me.ValueSets.Add(nextValueSet)

                        Me.DuplicateCount += 1
                    End If
                Next
            Next
            ' ShowDuplicates is only ever set to True here, never back to False.
            If Me.DuplicateCount > 0 Then
                Me.ShowDuplicates = True
            End If
        End Sub
        ''' <summary>
        ''' Linear scan over the sets added so far, so generating n exercises makes on the order of
        ''' n² comparisons in the worst case.
        ''' </summary>
        Private Function IsDuplicate(ByVal valueSet As ProblemsAdditionValueSet) As Boolean
            Dim i As Integer

            For i = 0 To Me.ValueSets.Count - 1
                If Me.ValueSets(i).ProblemTemplate = valueSet.ProblemTemplate Then
                    If Me.ValueSets(i).Value1 = valueSet.Value1 Then
                        If Me.ValueSets(i).Value2 = valueSet.Value2 Then
                            Return True
                        End If
                    End If
                End If
            Next
            Return False 'Not a duplicate
        End Function
        ''' <summary>
        ''' Returns True when an earlier set's first name equals this set's second name and both
        ''' sets have the same two values.
        ''' </summary>
        Private Function IsDuplicateName(ByVal valueSet As ProblemsAdditionValueSet) As Boolean
            Dim i As Integer

            For i = 0 To Me.ValueSets.Count - 1
                If Me.ValueSets(i).Name1 = valueSet.Name2 Then
                    If Me.ValueSets(i).Value1 = valueSet.Value1 Then
                        If Me.ValueSets(i).Value2 = valueSet.Value2 Then
                            Return True
                        End If
                    End If
                End If
            Next
            Return False 'Not a duplicate
        End Function

        ''' <summary>
        ''' Rebuilds every item from scratch. ExerciseIndex records the item's position, which
        ''' EditItem later uses to pick the answer-bank entry to update.
        ''' </summary>
        Public Sub CreateExercises()
            Me.Items.Clear()
            Dim x As Integer
            Dim nextAdditionExercise As ProblemsAdditionExercise
            For x = 0 To ValueSets.Count - 1
                ' The question is built on the value set before the exercise wraps it.
                ValueSets(x).CreateQuestion()
                nextAdditionExercise = New ProblemsAdditionExercise(ValueSets(x))
                nextAdditionExercise.ExerciseIndex = x
                Me.Items.Add(nextAdditionExercise)
            Next
        End Sub
        Public Sub CreateStructure()
            Dim aExercise As Exercise
            For Each aExercise In Me.Items
                aExercise.CreateStructure()
            Next
        End Sub
        ''' <summary>
        ''' Iterating as ProblemsAdditionExercise requires every item to be of that type, which
        ''' CreateExercises ensures.
        ''' </summary>
        Public Sub RefreshStructure()
            Dim aExercise As ProblemsAdditionExercise
            For Each aExercise In Me.Items
                aExercise.RefreshStructureFormat(Me.Appearance.MyFont, Me.Appearance.MyColor, Me.Appearance.MyKeyColor)
                aExercise.RefreshExerciseNumber(Me.Numbering.MyFont, Me.Numbering.MyColor)
            Next

            ' Dimensions are measured in a second pass, after every exercise has its final font,
            ' colour and numbering.
            For Each aExercise In Me.Items
                aExercise.CalculateDimensions()
            Next
        End Sub

        ''' <summary>
        ''' Sizes each question to what is left of the column after the widest answer label. For
        ''' example, a column width of 300 with a widest label of 40 gives 256 in a single column
        ''' and 248 with several columns.
        ''' </summary>
        Public Overrides Sub AdjustQuestionsToFitColumnWidth(ByVal columnWidth As Integer, ByVal numberOfItemColumns As Integer)
            Dim maxAnswerLabelWidth As Integer
            Dim anExercise As ProblemsAdditionExercise
            For Each anExercise In Me.Items
                If anExercise.AcquireAnswerLabelWidth > maxAnswerLabelWidth Then
                    maxAnswerLabelWidth = anExercise.AcquireAnswerLabelWidth
                End If
            Next

            Dim questionAreaWidth As Integer
            If numberOfItemColumns > 1 Then
                'Remove the width of the answer area and the gap between the answer and question areas
                'from column width:
                questionAreaWidth = columnWidth - maxAnswerLabelWidth - 4 - 8
            Else
                'Remove the width of the answer area and the gap between the answer and question areas
                'from column width:
                questionAreaWidth = columnWidth - maxAnswerLabelWidth - 4
            End If

            For Each anExercise In Me.Items
                anExercise.ReCalculateDimensions(questionAreaWidth)
            Next

            ' Runs after ReCalculateDimensions so that the answer-line widths use the labels as
            ' measured after the resize.
            SetAnswerLines()
        End Sub
        ''' <summary>
        ''' Gives every exercise the same answer-line width, the widest label found, so all answer
        ''' lines line up. Visibility follows the AnswerLine grid option.
        ''' </summary>
        Public Sub SetAnswerLines()
            Dim maxAnswerLabelWidth As Integer
            Dim anExercise As ProblemsAdditionExercise

            For Each anExercise In Me.Items
                Dim labelWidth As Integer = anExercise.AcquireAnswerLabelWidth
                If labelWidth > maxAnswerLabelWidth Then
                    maxAnswerLabelWidth = labelWidth
                End If
            Next

            For Each anExercise In Me.Items
                anExercise.AnswerLineWidth = maxAnswerLabelWidth
                anExercise.SetAnswerLineVisibility(Me.AnswerLine)
            Next
        End Sub

        ''' <summary>
        ''' Reorders value sets and items together. Each uses the same scrambled index at each
        ''' position, so every exercise stays paired with its value set. This requires Items to be
        ''' as long as ValueSets, as CreateExercises makes it.
        ''' </summary>
        Public Overrides Sub Shuffle()

            Dim scrambledExercises As New TCollection(Of ProblemsAdditionValueSet)
            Dim scrambledExerciseCollection As New ItemCollection()
            Dim scrambledNumbers As TCollection(Of Integer) = MyMath.Utilities.GetScrambledIntegers(Me.ValueSets.Count)

            'Scramble:
            Dim i As Integer
            For i = 0 To Me.ValueSets.Count - 1
                scrambledExercises.Add(DirectCast(Me.ValueSets(scrambledNumbers(i)).Clone(), ProblemsAdditionValueSet))
                scrambledExerciseCollection.Add(DirectCast(Me.Items(scrambledNumbers(i)).Clone(), Exercise))
            Next

            'Remove the old values and exercises:
            Me.ValueSets.Clear()
            ' The scrambled clones are held in separate collections, so clearing the live ones
            ' here loses nothing.
            Me.Items.Clear()

            Dim aScrambledValueSet As ProblemsAdditionValueSet
            Dim aScrambledExercise As Exercise
            'Re-add values and exercises:
            For Each aScrambledValueSet In scrambledExercises
                Me.ValueSets.Add(DirectCast(aScrambledValueSet.Clone(), ProblemsAdditionValueSet))
            Next
            For Each aScrambledExercise In scrambledExerciseCollection
                Me.Items.Add(DirectCast(aScrambledExercise.Clone(), Exercise))
            Next
        End Sub

        ''' <summary>
        ''' Writes one element named by ElementName. It holds the General properties, then the base
        ''' content, then a ValueSets element with one child per value set in the current order.
        ''' </summary>
        Public Overrides Function WriteElement(ByVal writer As XmlTextWriter) As XmlTextWriter
            If writer Is Nothing Then
                Throw New ArgumentNullException("writer")
            End If

            writer.WriteStartElement(Me.ElementName, "http://www.zallalor.com")

            writer = XmlUtilities.WriteProperties(writer, Me, "General")
            writer = MyBase.WriteElement(writer)

            ' ReadElement looks for this ValueSets element to restore the generated data.
            writer.WriteStartElement("ValueSets", "http://www.zallalor.com")
            For Each aValueSet As ProblemsAdditionValueSet In Me.ValueSets
                writer = aValueSet.WriteXml(writer)
            Next
            writer.WriteEndElement() 'End ValueSets section

            writer.WriteEndElement() 'End Element section

            Return writer
        End Function
        ''' <summary>
        ''' Options hold only the General properties and the base options, never the value sets, so
        ''' they carry settings without any generated problems.
        ''' </summary>
        Public Overrides Function WriteOptions(ByVal writer As XmlTextWriter) As XmlTextWriter
            If writer Is Nothing Then
                Throw New ArgumentNullException("writer")
            End If

            writer = XmlUtilities.WriteProperties(writer, Me, "General")
            writer = MyBase.WriteOptions(writer)

            Return writer
        End Function

        ''' <summary>
        ''' Reads the General properties and the base content, then appends one value set for each
        ''' child of the first ValueSets element. ValueSets is not cleared first, so it is expected
        ''' to be empty, as it is on a newly built set.
        ''' </summary>
        Public Overrides Sub ReadElement(ByVal iterator As XPathNodeIterator)
            If (Not (iterator Is Nothing)) Then

                XmlUtilities.ReadProperties(iterator, Me, "General")
                MyBase.ReadElement(iterator)

                Dim valueSetsIterator As XPathNodeIterator = iterator.Current.SelectDescendants("ValueSets", "http://www.zallalor.com", True)

                valueSetsIterator.MoveNext()
                valueSetsIterator = valueSetsIterator.Current.SelectChildren(XPathNodeType.Element)
                If valueSetsIterator.Count > 0 Then
                    Dim it As XPathNodeIterator
                    Dim nextValueSet As ProblemsAdditionValueSet

                    Do While (valueSetsIterator.MoveNext)
                        nextValueSet = New ProblemsAdditionValueSet()
                        ' Each value set reads from its own element children, not from the
                        ' value-set element itself.
                        it = valueSetsIterator.Current.SelectChildren(XPathNodeType.Element)
                        nextValueSet.ReadXml(it)
                        Me.ValueSets.Add(nextValueSet)
                    Loop
                End If
            End If
        End Sub
        Public Overrides Sub ReadOptions(ByVal iterator As XPathNodeIterator)
            If (Not (iterator Is Nothing)) Then

                XmlUtilities.ReadProperties(iterator, Me, "General")
                MyBase.ReadOptions(iterator)
            End If
        End Sub

        ''' <summary>
        ''' Returns True only when the item is a ProblemsAdditionExercise whose Edit returns True.
        ''' The answer-bank entry at the exercise's ExerciseIndex is then replaced with its new
        ''' formatted solution.
        ''' </summary>
        Public Overrides Function EditItem(ByVal item As Item) As Boolean
            Dim result As Boolean
            If item IsNot Nothing AndAlso item.ItemType = ItemTypeEnumeration.Exercise Then
                Dim anExercise As ProblemsAdditionExercise = TryCast(item, ProblemsAdditionExercise)
                If anExercise IsNot Nothing AndAlso anExercise.Edit() Then
                    AnswerBank.ChangeAnswerBank(anExercise.ExerciseIndex, anExercise.AcquireFormattedSolution())
                    result = True
                End If
            End If
            Return result
        End Function
        Public Overrides Function EditElement1() As Boolean
            ' The editor works on a clone, so a cancelled dialog leaves the stored templates
            ' unchanged. The editor is disposed on both return paths.
            Using editor As New ProblemsAdditionTemplateEditor(DirectCast(Me.ProblemTemplates.Clone(), TCollection(Of ProblemTemplate)), Me.NumberFormat)
            Dim dr As DialogResult = editor.ShowDialog()

            If dr = Windows.Forms.DialogResult.OK Then
                ' Accepting the dialog stores a clone of the editor's result and regenerates the
                ' whole set with new random data.
                Me._problemTemplates = DirectCast(editor.ProblemTemplates.Clone(), TCollection(Of ProblemTemplate))
                Me.ExerciseSetGenerate()
                Return True
            End If
            End Using
            Return False
        End Function
        Public Overrides Function EditElement2() As Boolean
            ' Same pattern as the template editor, applied to the objects collection.
            Using editor As New ProblemObjectsEditor(DirectCast(Me.ProblemObjects.Clone(), TCollection(Of ProblemObject)))
            Dim dr As DialogResult = editor.ShowDialog()

            If dr = Windows.Forms.DialogResult.OK Then
                Me._problemObjects = DirectCast(editor.ProblemObjects.Clone(), TCollection(Of ProblemObject))
                Me.ExerciseSetGenerate()
                Return True
            End If
            End Using
            Return False
        End Function
        Public Overrides Function EditElement3() As Boolean
            ' Same pattern again for names. Names the user makes inactive drop out of the next
            ' GenerateNewData.
            Using editor As New ProblemNamesEditor(DirectCast(Me.ProblemNames.Clone(), TCollection(Of ProblemName)))
            Dim dr As DialogResult = editor.ShowDialog()

            If dr = Windows.Forms.DialogResult.OK Then
                Me._problemNames = DirectCast(editor.ProblemNames.Clone(), TCollection(Of ProblemName))
                Me.ExerciseSetGenerate()
                Return True
            End If
            End Using
            Return False
        End Function

        ''' <summary>
        ''' MemberwiseClone shares every reference field with the original, so the value sets are
        ''' deep-copied here. The base Clone overload then finishes the copy on the new instance.
        ''' </summary>
        Public Overrides Function Clone() As Object
            Dim e As ProblemsAddition = DirectCast(Me.MemberwiseClone, ProblemsAddition)
            e._valueSets = DirectCast(Me.ValueSets.Clone(), TCollection(Of ProblemsAdditionValueSet))
            ' Calls the overload that takes the partly built copy, not this parameterless Clone.
            e = DirectCast(Me.Clone(e), ProblemsAddition)
            Return e
        End Function
#End Region

#End Region

    End Class
End Namespace
