' Builds and manages a set of wage word problems, where each exercise pairs a randomly chosen
' problem template with hours worked, an hourly rate and a deduction rate drawn from user-set
' ranges. The constructor loads templates from an XML file named in the app settings, or built-in
' defaults, and loads problem names; two edit-button properties let the user replace either list
' through modal editors. ExerciseSetGenerate runs the pipeline: GenerateNewData fills ValueSets,
' CreateExercises builds one WagesExercise per value set, CalculateSolutions has each value set
' create its question, and CreateStructure lays the exercises out. ValueSets and Items stay
' parallel by index, and Shuffle, EditItem and the answer bank rely on that. XML save and load
' round-trip the settings together with ValueSets.
Imports System.ComponentModel
Imports System.Drawing.Design
Imports System.Globalization
Imports System.Xml
Imports System.Xml.XPath
Imports ZallaLor.MathResourceStudio5.DocData
Imports ZallaLor.MathResourceStudio5.Enumerations
Imports ZallaLor.MathResourceStudio5.Items
Imports ZallaLor.MathResourceStudio5.MyCollections
Imports ZallaLor.MathResourceStudio5.Properties.TypeConverters
Imports ZallaLor.MathResourceStudio5.Properties.Editors
Imports ZallaLor.MathResourceStudio5.WordProblems

Namespace ConsumerMath
    Public Class Wages : Inherits ExerciseSet

        ''' <summary>
        ''' Holds one WagesValueSet per exercise, in the same order as Items. GenerateNewData and
        ''' ReadElement fill it, Shuffle reorders it together with Items, and Clone gives the copy
        ''' its own collection.
        ''' </summary>
        Private _valueSets As New TCollection(Of WagesValueSet)
        Public ReadOnly Property ValueSets As TCollection(Of WagesValueSet)
            Get
                Return _valueSets
            End Get
        End Property

        ''' <summary>
        ''' Holds every loaded or edited template together with its Active flag. GenerateNewData
        ''' picks out the ones marked Active on each run, and LoadTemplates and EditElement1 replace
        ''' the whole collection.
        ''' </summary>
        Private _problemTemplates As New TCollection(Of WagesProblemTemplate)  'These are the active templates
        Public ReadOnly Property ProblemTemplates As TCollection(Of WagesProblemTemplate)
            Get
                Return _problemTemplates
            End Get
        End Property

        ''' <summary>
        ''' Names come from the names file or the names editor. Only names marked Active are passed
        ''' to value sets during generation.
        ''' </summary>
        Private _problemNames As New TCollection(Of ProblemName)
        Public ReadOnly Property ProblemNames As TCollection(Of ProblemName)
            Get
                Return _problemNames
            End Get
        End Property

#Region "Properties - Categorized"

        Private _namesEditor As String = String.Empty
        <TypeConverter(GetType(ConverterGeneric))> _
        Public Property NamesEditor As String
            Get
                Return _namesEditor
            End Get
            Set(ByVal value As String)
                ' The assigned value is discarded, so the field stays empty. The grid shows this
                ' property with an edit button that opens the names editor rather than taking
                ' typed text.
                value = String.Empty        'Note: not typed in; clicked on button to launch editor
                _namesEditor = value
            End Set
        End Property

        ''' <summary>
        ''' Defaults to Auto; the limited converter attached below supplies the allowed choices.
        ''' </summary>
        Private _exercisesPerRow As String = "Auto"
        <TypeConverter(GetType(ConverterQuestionsPerRowLimited2)), Browsable(True)> _
        Public Overrides Property ExercisesPerRow As String
            Get
                Return _exercisesPerRow
            End Get
            Set(ByVal value As String)
                _exercisesPerRow = value
            End Set
        End Property

        Private _templateEditor As String = String.Empty
        <TypeConverter(GetType(ConverterGeneric))> _
        Public Property TemplateEditor As String
            Get
                Return _templateEditor
            End Get
            Set(ByVal value As String)
                ' Same pattern as NamesEditor: any assigned text is dropped, and the button is the
                ' only way in.
                value = String.Empty        'Note: not typed in; clicked on button to launch editor
                _templateEditor = value
            End Set
        End Property

#Region "Property Category - Value Sets"

        ''' <summary>
        ''' Hourly rate bounds are whole cents. The defaults 400 and 1600 become rates from 4.00 to
        ''' 16.00 once GenerateNewData rounds them and multiplies by 0.01.
        ''' </summary>
        Private _hourlyRateHigh As Integer = 1600
        <Browsable(True), _
         VisualHint.SmartPropertyGrid.PropertyValidator(GetType(VisualHint.SmartPropertyGrid.PropertyValidatorMinMax), _
                                                        1, 99999)> _
        Public Property HourlyRateHigh As Integer
            Get
                Return _hourlyRateHigh
            End Get
            Set(ByVal value As Integer)
                _hourlyRateHigh = value
            End Set
        End Property

        Private _hourlyRateLow As Integer = 400
        <Browsable(True), _
         VisualHint.SmartPropertyGrid.PropertyValidator(GetType(VisualHint.SmartPropertyGrid.PropertyValidatorMinMax), _
                                                        1, 99999)> _
        Public Property HourlyRateLow As Integer
            Get
                Return _hourlyRateLow
            End Get
            Set(ByVal value As Integer)
                _hourlyRateLow = value
            End Set
        End Property

        ''' <summary>
        ''' Stored as text from the fixed list below and parsed with the invariant culture in
        ''' GenerateNewData, so it must keep a period as the decimal separator. For example, 0.10
        ''' becomes a step of 10 cents.
        ''' </summary>
        Private _roundHourlyRate As String = "0.10"
        <Browsable(True), _
         VisualHint.SmartPropertyGrid.PropertyValueDisplayedAs( _
             New String() {"0.01", "0.05", "0.10", "0.25", "0.50", "1.00"})> _
        Public Property RoundHourlyRate As String
            Get
                Return _roundHourlyRate
            End Get
            Set(ByVal value As String)
                _roundHourlyRate = value
            End Set
        End Property

        ''' <summary>
        ''' Hours worked are used exactly as drawn between the low and high bounds, with no
        ''' rounding.
        ''' </summary>
        Private _hoursWorkedHigh As Integer = 50
        <Browsable(True), _
         VisualHint.SmartPropertyGrid.PropertyValidator(GetType(VisualHint.SmartPropertyGrid.PropertyValidatorMinMax), _
                                                        1, 999)> _
        Public Property HoursWorkedHigh As Integer
            Get
                Return _hoursWorkedHigh
            End Get
            Set(ByVal value As Integer)
                _hoursWorkedHigh = value
            End Set
        End Property

        Private _hoursWorkedLow As Integer = 5
        <Browsable(True), _
         VisualHint.SmartPropertyGrid.PropertyValidator(GetType(VisualHint.SmartPropertyGrid.PropertyValidatorMinMax), _
                                                        1, 999)> _
        Public Property HoursWorkedLow As Integer
            Get
                Return _hoursWorkedLow
            End Get
            Set(ByVal value As Integer)
                _hoursWorkedLow = value
            End Set
        End Property

        ''' <summary>
        ''' Deductions are whole-number percentages. DeductionsDecimals scales each drawn value
        ''' during generation.
        ''' </summary>
        Private _deductionsHigh As Integer = 30
        <Browsable(True), _
         VisualHint.SmartPropertyGrid.PropertyValidator(GetType(VisualHint.SmartPropertyGrid.PropertyValidatorMinMax), _
                                                        1, 9999)> _
        Public Property DeductionsHigh As Integer
            Get
                Return _deductionsHigh
            End Get
            Set(ByVal value As Integer)
                _deductionsHigh = value
            End Set
        End Property

        Private _deductionsLow As Integer = 10
        <Browsable(True), _
         VisualHint.SmartPropertyGrid.PropertyValidator(GetType(VisualHint.SmartPropertyGrid.PropertyValidatorMinMax), _
                                                        1, 9999)> _
        Public Property DeductionsLow As Integer
            Get
                Return _deductionsLow
            End Get
            Set(ByVal value As Integer)
                _deductionsLow = value
            End Set
        End Property

        ''' <summary>
        ''' Decimal places for the deduction rate, held as text and chosen with the decimals editor.
        ''' GenerateNewData passes it to AcquireDecimalMultipliers to get one multiplier per
        ''' exercise.
        ''' </summary>
        Private _deductionsDecimals As String = 0
        <Browsable(True), _
         TypeConverter(GetType(ConverterGeneric)), _
         Editor(GetType(EditorDecimals), GetType(UITypeEditor))> _
        Public Property DeductionsDecimals As String
            Get
                Return _deductionsDecimals
            End Get
            Set(ByVal value As String)
                _deductionsDecimals = value
            End Set
        End Property

#End Region

#End Region

#Region "Constructors"

        ''' <summary>
        ''' Fills the property grid in a fixed order: the shared standard properties from
        ''' GetInitialProperties, the answer-line checkbox, the two edit buttons, and subcategories
        ''' for hourly rate, hours worked and deductions, then GetFinalProperties. Each entry is
        ''' bound to a member of Me by its name string, so those strings must match the property
        ''' names exactly.
        ''' </summary>
        Public Overrides Sub GetProperties(ByVal propGrid As VisualHint.SmartPropertyGrid.PropertyGrid)
            If propGrid Is Nothing Then Throw New ArgumentNullException("propGrid")

            'Standard properties, modified
            Dim pe As VisualHint.SmartPropertyGrid.PropertyEnumerator = Nothing

            'Properties in categories
            Dim peCategory As VisualHint.SmartPropertyGrid.PropertyEnumerator = Nothing
            Dim peProperty As VisualHint.SmartPropertyGrid.PropertyEnumerator = Nothing
            Dim pePropertyRange As VisualHint.SmartPropertyGrid.PropertyEnumerator = Nothing

            'Standard properties, modified
            pe = GetInitialProperties(propGrid)
            ' Tagged DocumentRefresh, like the edit buttons. The range and rounding entries below
            ' carry ExerciseSetGenerate instead, which separates display options from settings
            ' that feed value generation.
            peProperty = propGrid.AppendProperty(pe, 2, "Answer Lines", Me, "AnswerLine", "")
            peProperty.Property.Feel = propGrid.GetRegisteredFeel("checkbox")
            peProperty.Property.Value.Look = New VisualHint.SmartPropertyGrid.PropertyCheckboxLook
            peProperty.Property.Tag = PropertyTagEnumeration.DocumentRefresh
            peProperty.Property.Comment = "Determines whether an answer line is provided for each exercise."

            'Editors
            peProperty = propGrid.AppendProperty(pe, 12, "Edit Problem Templates", Me, "TemplateEditor", "")
            ' The editbutton feel shows a button instead of a text box, which matches the
            ' TemplateEditor setter dropping any typed value.
            peProperty.Property.Feel = propGrid.GetRegisteredFeel("editbutton")
            peProperty.Property.Tag = PropertyTagEnumeration.DocumentRefresh
            peProperty.Property.Comment = "Opens the problem templates editor."

            peProperty = propGrid.AppendProperty(pe, 13, "Edit Problem Names", Me, "NamesEditor", "")
            peProperty.Property.Feel = propGrid.GetRegisteredFeel("editbutton")
            peProperty.Property.Tag = PropertyTagEnumeration.DocumentRefresh
            peProperty.Property.Comment = "Opens the problem names editor."

            'Properties in Categories
            Dim _rangeString As String
            ' The range text is rebuilt before each category and formatted with N0 in the current
            ' culture, so digit grouping follows the user's locale.
            _rangeString = "Valid values: " & 1.ToString("N0", CultureInfo.CurrentCulture) & " to " & 999999.ToString("N0", CultureInfo.CurrentCulture)

            'Hourly Rate
            peCategory = propGrid.AppendSubCategory(pe, 1, "Hourly Rate")

            pePropertyRange = propGrid.AppendProperty(peCategory, 1, "Range High", Me, "HourlyRateHigh", "")
            pePropertyRange.Property.Comment = "Sets the high end of the hourly rate value range. " & _rangeString
            pePropertyRange.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate

            pePropertyRange = propGrid.AppendProperty(peCategory, 1, "Range Low", Me, "HourlyRateLow", "")
            pePropertyRange.Property.Comment = "Sets the low end of the hourly rate value range. " & _rangeString
            pePropertyRange.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate

            ' Appended under pe rather than peCategory, so the rounding choice sits among the
            ' top-level properties and not inside the Hourly Rate subcategory.
            peProperty = propGrid.AppendProperty(pe, 3, "Round Hourly Rate To", Me, "RoundHourlyRate", "")
            peProperty.Property.Feel = propGrid.GetRegisteredFeel("radiobutton")
            peProperty.Property.Value.Look = New VisualHint.SmartPropertyGrid.PropertyRadioButtonLook
            ' The height is multiplied by the number of displayed values, which is six from the
            ' PropertyValueDisplayedAs list, so each radio button gets its own row.
            peProperty.Property.HeightMultiplier = peProperty.Property.Value.GetDisplayedValues.Length
            peProperty.Property.Comment = "Rounds the hourly rate to the nearest selected value."
            peProperty.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate

            'Hours Worked
            _rangeString = "Valid values: " & 1.ToString("N0", CultureInfo.CurrentCulture) & " to " & 999.ToString("N0", CultureInfo.CurrentCulture)

            peCategory = propGrid.AppendSubCategory(pe, 1, "Hours Worked")

            pePropertyRange = propGrid.AppendProperty(peCategory, 1, "Range High", Me, "HoursWorkedHigh", "")
            pePropertyRange.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate
            pePropertyRange.Property.Comment = "Sets the high end of the hours worked value range from which all hours worked values in the problems are generated. " & _rangeString

            pePropertyRange = propGrid.AppendProperty(peCategory, 1, "Range Low", Me, "HoursWorkedLow", "")
            pePropertyRange.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate
            pePropertyRange.Property.Comment = "Sets the low end of the hours worked value range from which all hours worked values in the problems are generated. " & _rangeString

            'Deductions as Percent of Gross Pay
            _rangeString = "Valid values: " & 1.ToString("N0", CultureInfo.CurrentCulture) & " to " & 9999.ToString("N0", CultureInfo.CurrentCulture)

            peCategory = propGrid.AppendSubCategory(pe, 1, "Deductions as Percent of Gross Pay")

            pePropertyRange = propGrid.AppendProperty(peCategory, 1, "Range High", Me, "DeductionsHigh", "")
            pePropertyRange.Property.Comment = "Sets the high end of the deductions value range. " & _rangeString
            pePropertyRange.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate

            pePropertyRange = propGrid.AppendProperty(peCategory, 1, "Range Low", Me, "DeductionsLow", "")
            pePropertyRange.Property.Comment = "Sets the low end of the deductions value range. " & _rangeString
            pePropertyRange.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate

            pePropertyRange = propGrid.AppendProperty(peCategory, 1, "Decimals", Me, "DeductionsDecimals", "")
            pePropertyRange.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate
            pePropertyRange.Property.Comment = "Sets the number of decimal places in the deductions value. For a specific percent (e.g., 17.5%), set the high and low range to the same value and set the decimals to the appropiate place."

            ' Called last so the shared trailing properties come after this set's own entries.
            GetFinalProperties(propGrid)
        End Sub

        ''' <summary>
        ''' Sets the element identity and instructions, turns on the answer bank, and then loads
        ''' templates before names. The constructor itself draws no value sets.
        ''' </summary>
        Public Sub New()
            MyBase.New()

            ' WriteElement uses ElementName as the XML element name, so changing it changes the
            ' shape of saved files.
            ElementName = "ConsumerMath.Wages"
            Name = "Wages"
            Instructions.Text = "Solve the following."
            HasAnswerBank = True

            'Templates
            LoadTemplates()
            'Names
            LoadNames()
        End Sub

        Private Sub LoadNames()
            ' When the loader returns Nothing, the built-in default names are used instead.
            _problemNames = ProblemUtilities.LoadNames(FormWorkspace.AppSettings.ProblemNamesFilePath)
            If _problemNames Is Nothing Then _problemNames = ProblemUtilities.GetDefaultNames()
        End Sub

        ''' <summary>
        ''' Falls back to the default templates when the path does not verify, the file cannot be
        ''' read, its data file type is not WagesProblemTemplates, or no template is read from it.
        ''' An unreadable or mismatched file also clears the stored path in the app settings.
        ''' </summary>
        Private Sub LoadTemplates()
            Dim filePath As String = FileUtilities.VerifyFilePath(FormWorkspace.AppSettings.TemplatesWagesFilePath)
            ' An empty result from VerifyFilePath means there is no usable file, so file reading
            ' is skipped entirely.
            If filePath = String.Empty Then
                _problemTemplates = WagesUtilities.GetDefaultTemplates()
            Else
                Dim isActive As Boolean
                Dim solveFor As Integer

                Dim xmlTemplates As New XmlDocument
                ' The XmlDocument created on the line above is replaced by this call's result,
                ' which the next check treats as unreadable when it is Nothing.
                xmlTemplates = XmlUtilities.GetNewXmlDocumentForRead(filePath)
                If xmlTemplates Is Nothing Then
                    _problemTemplates = WagesUtilities.GetDefaultTemplates()
                    FormWorkspace.AppSettings.TemplatesWagesFilePath = String.Empty
                Else
                    Dim xNav As XPathNavigator = xmlTemplates.CreateNavigator
                    If XmlUtilities.DataFileTypeIsMatch(xNav, "WagesProblemTemplates") = False Then
                        _problemTemplates = WagesUtilities.GetDefaultTemplates()
                        FormWorkspace.AppSettings.TemplatesWagesFilePath = String.Empty
                    Else
                        Dim xIterator As XPathNodeIterator
                        ' Only the first Templates descendant in the namespace is used; its
                        ' element children are the individual templates.
                        xIterator = xNav.SelectDescendants("Templates", "http://www.zallalor.com", True)
                        xIterator.MoveNext()
                        xIterator = xIterator.Current.SelectChildren(XPathNodeType.Element)

                        If xIterator.Count > 0 Then
                            Dim template As WagesProblemTemplate
                            Do While xIterator.MoveNext
                                template = New WagesProblemTemplate
                                ' Elements without attributes are skipped. Attributes are read by
                                ' position, not by name, so each template element must list
                                ' Active, SolveFor and Text in that order.
                                If xIterator.Current.HasAttributes Then
                                    'Active
                                    xIterator.Current.MoveToFirstAttribute()
                                    ' A value that fails to parse leaves the template's own Active
                                    ' default in place; SolveFor below behaves the same way.
                                    If Boolean.TryParse(xIterator.Current.Value, isActive) = True Then template.Active = isActive
                                    'SolveFor
                                    xIterator.Current.MoveToNextAttribute()
                                    If Integer.TryParse(xIterator.Current.Value, solveFor) = True Then template.SolveFor = solveFor
                                    'Text
                                    xIterator.Current.MoveToNextAttribute()
                                    template.Text = xIterator.Current.Value
                                    ' Adds through the ProblemTemplates property, which here
                                    ' returns the collection created by the field initializer.
                                    ProblemTemplates.Add(template)
                                    ' Moves the navigator from the last attribute back to the
                                    ' template element so the iterator can advance to the next
                                    ' sibling.
                                    xIterator.Current.MoveToParent()
                                End If
                            Loop
                        End If

                        ' A file that parses but yields no templates also gets the defaults.
                        ' Unlike the earlier fallbacks, this case keeps the stored path.
                        If ProblemTemplates.Count = 0 Then
                            _problemTemplates = WagesUtilities.GetDefaultTemplates()
                        End If
                    End If
                End If
            End If
        End Sub

#End Region

        ''' <summary>
        ''' Full regeneration in a fixed order: new random value sets, exercises wrapping them, a
        ''' question per value set, layout structure, and then the base class step. CreateExercises
        ''' must follow GenerateNewData because it rebuilds Items from ValueSets.
        ''' </summary>
        Public Overrides Sub ExerciseSetGenerate()
            GenerateNewData()
            CreateExercises()
            CalculateSolutions()
            CreateStructure()
            MyBase.ExerciseSetGenerate()
        End Sub

        ''' <summary>
        ''' Runs after a document is opened, when ReadElement has filled ValueSets from the file.
        ''' Only exercises, structure and formatting are rebuilt; no new values are drawn and
        ''' CalculateSolutions is not called.
        ''' </summary>
        Public Overrides Sub SetupAfterOpen(ByVal width As Integer)
            CreateExercises()
            CreateStructure()
            RefreshStructure()
            MyBase.SetupAfterOpen(width)
        End Sub

        ''' <summary>
        ''' The base refresh runs first; fonts, colors and dimensions are then reapplied to every
        ''' exercise.
        ''' </summary>
        Public Overrides Sub Refresh()
            MyBase.Refresh()
            RefreshStructure()
        End Sub

        ''' <summary>
        ''' Adds nothing to the base update, so no wage values are redrawn here.
        ''' </summary>
        Public Overrides Sub ExerciseSetUpdate()
            MyBase.ExerciseSetUpdate()
        End Sub

        ''' <summary>
        ''' Draws one value set per exercise from cloned active templates and names plus three value
        ''' arrays, then picks a random template for each exercise. A candidate that matches an
        ''' existing set on template text and all three values is retried, for up to 101 tries. The
        ''' last try is kept even if it is a duplicate and is counted in DuplicateCount.
        ''' </summary>
        Public Overrides Sub GenerateNewData()
            Dim activeNames As TCollection(Of ProblemName)
            Dim activeTemplates As TCollection(Of WagesProblemTemplate)

            Dim deductions() As Integer
            Dim deductionDecimals() As Decimal
            Dim hourlyRates() As Integer
            Dim hoursWorked() As Integer

            Dim v, t, h, r, roundSize As Integer

            'Copy templates to new list containing Only those, not those marked Not Active
            Dim newTemplates As New TCollection(Of WagesProblemTemplate)
            For Each _tempProblemTemplate As WagesProblemTemplate In ProblemTemplates
                If _tempProblemTemplate.Active = True Then
                    newTemplates.Add(CType(_tempProblemTemplate.Clone, WagesProblemTemplate))
                End If
            Next
            'If no active templates, add safety template
            If newTemplates.Count = 0 Then newTemplates.Add(WagesUtilities.GetSafetyProblemTemplate)
            'Copy names to new list containing Only those, not those marked Not Active
            activeNames = New TCollection(Of ProblemName)
            For Each _tempProblemName As ProblemName In ProblemNames
                If _tempProblemName.Active = True Then
                    ' SetPronouns acts on the stored name itself, before the copy is made.
                    _tempProblemName.SetPronouns()
                    activeNames.Add(CType(_tempProblemName.Clone, ProblemName))
                End If
            Next
            'If list contains less than two, safety problem 
            If activeNames.Count < 2 Then activeNames.Add(ProblemUtilities.GetSafetyProblemName1)

            Dim _valueSet As WagesValueSet = Nothing

            'Get arrays of values for hours worked, hourly rates, and deductions to assign to valueset
            hoursWorked = MyMath.Utilities.AcquireGeneratedValueArray(HoursWorkedLow, HoursWorkedHigh, DistributionEnumeration.Normal, NumberOfExercises)
            hourlyRates = MyMath.Utilities.AcquireGeneratedValueArray(HourlyRateLow, HourlyRateHigh, DistributionEnumeration.Normal, NumberOfExercises)
            deductions = MyMath.Utilities.AcquireGeneratedValueArray(DeductionsLow, DeductionsHigh, DistributionEnumeration.Normal, NumberOfExercises)

            'Create collection of active templates
            activeTemplates = New TCollection(Of WagesProblemTemplate)
            For Each _tempProblemTemplate As WagesProblemTemplate In Me.ProblemTemplates
                If _tempProblemTemplate.Active = True Then
                    activeTemplates.Add(CType(_tempProblemTemplate.Clone, WagesProblemTemplate))
                End If
            Next
            'If no active templates, use first one
            If activeTemplates.Count = 0 Then activeTemplates.Add(CType(Me.ProblemTemplates(0).Clone, WagesProblemTemplate))

            'Create array of multipliers for deduction decimal places
            deductionDecimals = MyMath.Utilities.AcquireDecimalMultipliers(DeductionsDecimals, NumberOfExercises)

            'Clear collection of prior values sets, if any
            ValueSets.Clear()
            ' ValueSets is cleared first so IsDuplicate only compares against sets from this run,
            ' and the duplicate count starts from zero.
            DuplicateCount = 0

            'Get roundSize as percentage - used to mod the array of hourly rates
            roundSize = Convert.ToInt32(Decimal.Parse(RoundHourlyRate, NumberStyles.Any, CultureInfo.InvariantCulture) * 100D)

            'Loop through, getting random values for each exercise
            For v = 0 To NumberOfExercises - 1

                'Loop until unique exercise found, or until loop 100 times
                t = 0
                ' t counts tries. A unique set exits at once, each duplicate try adds one, and the
                ' try with t = 100 is kept even if it is a duplicate, after which t becomes 101
                ' and the loop ends.
                Do
                    _valueSet = New WagesValueSet

                    'Assign shared problem names
                    _valueSet.ProblemNames = activeNames

                    'Choose template randomly from those active
                    h = MyRandom.Next(0, activeTemplates.Count)
                    _valueSet.ProblemTemplate = activeTemplates(h).Text
                    _valueSet.SolveFor = activeTemplates(h).SolveFor

                    'Set hours worked
                    _valueSet.HoursWorked = hoursWorked(v)

                    'Set hourly rate
                    r = hourlyRates(v) \ roundSize
                    ' Integer division truncates the cent value to a multiple of roundSize, and
                    ' 0.01 converts it to dollars. With roundSize 25, 1637 \ 25 = 65 and 25 * 65 *
                    ' 0.01 = 16.25; with roundSize 10 the same draw gives 16.30. A draw below
                    ' roundSize gives a rate of 0.
                    _valueSet.HourlyRate = CDec(roundSize * r * 0.01)

                    'Set deduction rate
                    _valueSet.DeductionRate = deductions(v) * deductionDecimals(v)

                    'Check for duplicates and add to collection
                    If IsDuplicate(_valueSet) = False Then
                        Me.ValueSets.Add(_valueSet)
                        Exit Do
                    Else
                        'If max allowed duplicate attempts reached, add current exercise to problem set;
                        '  add one to the duplicate count that will be used to rebuild another problem
                        If t = 100 Then
                            Me.ValueSets.Add(_valueSet)
                            DuplicateCount += 1
                        End If
                    End If

                    t += 1
                Loop Until t > 100

            Next
            'Set show duplicates flag if duplicates found
            If DuplicateCount > 0 Then Me.ShowDuplicates = True
        End Sub

        ''' <summary>
        ''' Compares against every value set already in ValueSets, and an empty collection gives
        ''' False. Names and SolveFor are not compared, so two sets with the same template text and
        ''' values count as duplicates even when their SolveFor differs.
        ''' </summary>
        Private Function IsDuplicate(ByVal valueSet As WagesValueSet) As Boolean
            'Check to see if comparable value set already exists in collection
            Dim i As Integer

            'Loop through existing questions
            For i = 0 To ValueSets.Count - 1
                'Compare
                If ValueSets(i).ProblemTemplate = valueSet.ProblemTemplate And _
                             ValueSets(i).DeductionRate = valueSet.DeductionRate And _
                             ValueSets(i).HourlyRate = valueSet.HourlyRate And _
                             ValueSets(i).HoursWorked = valueSet.HoursWorked Then

                    Return True
                End If
            Next

            Return False
        End Function

        Public Sub CalculateSolutions()
            Dim i As Integer

            ' Runs CreateQuestion on each value set in order; ExerciseSetGenerate calls this after
            ' CreateExercises.
            For i = 0 To ValueSets.Count - 1
                ValueSets(i).CreateQuestion()
            Next
        End Sub
        Public Sub CreateExercises()
            Dim i As Integer
            Dim _tempExercise As WagesExercise

            ' Items is rebuilt from scratch with one WagesExercise per value set. ExerciseIndex
            ' records the position, which EditItem later passes to the answer bank.
            Me.Items.Clear()

            For i = 0 To ValueSets.Count - 1
                _tempExercise = New WagesExercise(ValueSets(i))
                _tempExercise.ExerciseIndex = i
                Me.Items.Add(_tempExercise)
            Next
        End Sub
        Public Sub CreateStructure()
            'Clear stored array of structure rectangles and measure systems independent of format or font, and create rectangles
            Dim _tempExercise As Exercise

            ' Each exercise builds its own structure; this runs after Items is rebuilt and before
            ' RefreshStructure applies fonts.
            For Each _tempExercise In Me.Items
                _tempExercise.CreateStructure()
            Next
        End Sub
        Public Sub RefreshStructure()
            'Set font and color for text
            Dim _tempExercise As WagesExercise
            ' The loop variable is typed WagesExercise, so Items must hold only WagesExercise
            ' objects. Fonts and colors are set in this first pass so the second pass measures
            ' dimensions with them.
            For Each _tempExercise In Me.Items
                _tempExercise.RefreshStructureFormat(Appearance.MyFont, Appearance.MyColor, Appearance.MyKeyColor)

                'Set font for text/numbering
                _tempExercise.RefreshExerciseNumber(Numbering.MyFont, Numbering.MyColor)
            Next

            'Calculate dimensions
            Dim _dimensionExercise As WagesExercise
            For Each _dimensionExercise In Me.Items
                _dimensionExercise.CalculateDimensions()
            Next

        End Sub
        ''' <summary>
        ''' Finds the widest answer label and gives each exercise the column width left over after
        ''' it, then re-syncs the answer lines. For example, columnWidth 300 with widest 60 gives
        ''' 236 for a single column, or 228 when there are several columns.
        ''' </summary>
        Public Overrides Sub AdjustQuestionsToFitColumnWidth(ByVal columnWidth As Integer, ByVal numberOfItemColumns As Integer)
            'Adjust column width to account for largest answer label
            Dim itemWidth As Integer
            Dim widest As Integer

            'Set up the column width to fit answer lines if there is enough room...
            For Each _wagesExercise As WagesExercise In Items
                ' widest starts at 0, so with no items itemWidth is just the column width minus
                ' the fixed margins.
                If _wagesExercise.AcquireAnswerLabelWidth > widest Then
                    widest = _wagesExercise.AcquireAnswerLabelWidth
                End If
            Next


            If numberOfItemColumns > 1 Then
                itemWidth = columnWidth - widest - 4 - 8
            Else
                itemWidth = columnWidth - widest - 4
            End If

            For Each _wagesExercise As WagesExercise In Items
                _wagesExercise.ReCalculateDimensions(itemWidth)
            Next

            SetAnswerLines()
        End Sub

        ''' <summary>
        ''' Gives every exercise's answer line the same width, the widest label among all exercises,
        ''' so the lines align; visibility follows the AnswerLine setting. With no items, nothing is
        ''' set.
        ''' </summary>
        Public Sub SetAnswerLines()
            'Get max width of all answer labels
            Dim _width, _largestWidth As Integer
            Dim _wagesExercise As WagesExercise

            'Set the answer line width to largest of the sub exercise answer labels in all exercises
            For Each _wagesExercise In Me.Items
                _width = _wagesExercise.AcquireAnswerLabelWidth()
                'All answer line widths will be set to the largest label width
                If _width > _largestWidth Then _largestWidth = _width
            Next
            'Set all answer lines
            For Each _wagesExercise In Me.Items
                _wagesExercise.AnswerLineWidth = _largestWidth
                _wagesExercise.SetAnswerLineVisibility(Me.AnswerLine)
            Next
        End Sub

        ''' <summary>
        ''' Reorders ValueSets and Items with one scrambled index list, so exercise i still matches
        ''' value set i. Items is indexed by the same numbers, so it must hold at least as many
        ''' entries as ValueSets. Both are cloned into temporary collections, cleared, and refilled
        ''' with clones of those clones.
        ''' </summary>
        Public Overrides Sub Shuffle()
            Dim _collection As TCollection(Of Integer)
            Dim _tempCollectionValueSets As New TCollection(Of WagesValueSet)
            Dim _tempCollectionExercises As New ItemCollection
            Dim _tempExercise As Exercise
            Dim i As Integer

            'Get scrambled index numbers
            _collection = MyMath.Utilities.GetScrambledIntegers(Me.ValueSets.Count)

            'Assign items into new collection in scrambled order
            For i = 0 To ValueSets.Count - 1
                _tempCollectionValueSets.Add(CType(ValueSets(_collection(i)).Clone, WagesValueSet))
                _tempCollectionExercises.Add(CType(Me.Items(_collection(i)).Clone, Exercise))
            Next

            'Erase existing collection
            ValueSets.Clear()
            Me.Items.Clear()

            'Put items back in shuffled order
            For Each _valueSet As WagesValueSet In _tempCollectionValueSets
                ValueSets.Add(CType(_valueSet.Clone, WagesValueSet))
            Next
            For Each _tempExercise In _tempCollectionExercises
                Me.Items.Add(CType(_tempExercise.Clone, Exercise))
            Next
        End Sub

#Region "XML Methods"

        ''' <summary>
        ''' Writes one element named by ElementName that holds the General properties, the base
        ''' class content, and a ValueSets element with each value set's XML. ReadElement looks for
        ''' that same ValueSets element, so the element and namespace names must match on both
        ''' sides.
        ''' </summary>
        Public Overrides Function WriteElement(ByVal writer As XmlTextWriter) As XmlTextWriter
            If writer Is Nothing Then Throw New ArgumentNullException("writer")

            'Write the document name
            writer.WriteStartElement(ElementName, "http://www.zallalor.com")

            'Write the element properties
            writer = XmlUtilities.WriteProperties(writer, Me, "General")

            'Base class properties
            writer = MyBase.WriteElement(writer)

            'Start Valuesets
            writer.WriteStartElement("ValueSets", "http://www.zallalor.com")

            'This element
            For Each _valueSet As WagesValueSet In ValueSets
                writer = _valueSet.WriteXml(writer)
            Next

            'Write end tag for ValueSets
            writer.WriteEndElement()

            'Write end tag for the document name
            writer.WriteEndElement()

            Return writer
        End Function

        ''' <summary>
        ''' Writes settings only: the same General properties and base options as WriteElement, but
        ''' no value sets.
        ''' </summary>
        Public Overrides Function WriteOptions(ByVal writer As XmlTextWriter) As XmlTextWriter
            If writer Is Nothing Then Throw New ArgumentNullException("writer")

            'Write the element properties
            writer = XmlUtilities.WriteProperties(writer, Me, "General")

            'Base class properties
            writer = MyBase.WriteOptions(writer)

            Return writer
        End Function

        ''' <summary>
        ''' Reads the settings and base content, then turns each child element of the first
        ''' ValueSets descendant into a new WagesValueSet and appends it in document order. A
        ''' Nothing iterator is ignored.
        ''' </summary>
        Public Overrides Sub ReadElement(ByVal iterator As System.Xml.XPath.XPathNodeIterator)
            If Not iterator Is Nothing Then

                'Read the element properties
                XmlUtilities.ReadProperties(iterator, Me, "General")

                'Base class properties
                MyBase.ReadElement(iterator)

                'This element
                Dim _valueSetsIterator As XPathNodeIterator
                Dim valueSetElementIterator As XPathNodeIterator
                'Get the valueSets element
                _valueSetsIterator = iterator.Current.SelectDescendants("ValueSets", "http://www.zallalor.com", True)
                ' Positions on the ValueSets element; SelectChildren then lists one element per
                ' saved value set.
                _valueSetsIterator.MoveNext()
                'Get the value set iterators
                _valueSetsIterator = _valueSetsIterator.Current.SelectChildren(XPathNodeType.Element)
                'Get each value set
                If _valueSetsIterator.Count > 0 Then
                    Dim _tempValueSet As WagesValueSet
                    Do While _valueSetsIterator.MoveNext
                        'Create a new value set
                        _tempValueSet = New WagesValueSet
                        'Get iterator for all items in value set
                        valueSetElementIterator = _valueSetsIterator.Current.SelectChildren(XPathNodeType.Element)
                        'Set value set from xml
                        _tempValueSet.ReadXml(valueSetElementIterator)
                        'Add value set to collection
                        Me.ValueSets.Add(_tempValueSet)
                    Loop
                End If

            End If
        End Sub

        ''' <summary>
        ''' Counterpart of WriteOptions: restores settings only and leaves ValueSets untouched.
        ''' </summary>
        Public Overrides Sub ReadOptions(ByVal iterator As System.Xml.XPath.XPathNodeIterator)
            If Not iterator Is Nothing Then

                'Read the element properties
                XmlUtilities.ReadProperties(iterator, Me, "General")

                'Base class properties
                MyBase.ReadOptions(iterator)

            End If
        End Sub

#End Region

        ''' <summary>
        ''' Edits only exercise items that are WagesExercise. When Edit returns True, the answer
        ''' bank entry at the exercise's ExerciseIndex is replaced with its new formatted solution.
        ''' Any other item, a Nothing item or an Edit that returns False gives False.
        ''' </summary>
        Public Overrides Function EditItem(ByVal item As Item) As Boolean
            If Not item Is Nothing Then
                If item.ItemType = ItemTypeEnumeration.Exercise Then
                    Dim wagesExercise As WagesExercise = TryCast(item, WagesExercise)
                    If Not wagesExercise Is Nothing Then
                        If wagesExercise.Edit = True Then
                            'Change the answer bank
                            AnswerBank.ChangeAnswerBank(wagesExercise.ExerciseIndex, wagesExercise.AcquireFormattedSolution)
                            Return True
                        End If
                    End If
                End If
            End If
            Return False
        End Function

        Public Overrides Function EditElement1() As Boolean
            ' The editor works on a clone, so cancelling leaves ProblemTemplates as it was. On OK,
            ' a clone of the edited templates replaces the collection and the whole set is
            ' regenerated; returning inside Using still disposes the form.
            Using templateEditorForm As New WagesTemplateEditor(CType(ProblemTemplates.Clone, TCollection(Of WagesProblemTemplate)))
            Dim dr As DialogResult = templateEditorForm.ShowDialog
            If dr = Windows.Forms.DialogResult.OK Then
                _problemTemplates = CType(templateEditorForm.ProblemTemplates.Clone, TCollection(Of WagesProblemTemplate))
                Me.ExerciseSetGenerate()
                Return True
            End If
            End Using
            Return False
        End Function

        Public Overrides Function EditElement2() As Boolean
            ' Same flow for problem names: the editor gets a clone, and on OK a clone of its
            ' result is taken before regenerating.
            Using namesEditorForm As New ProblemNamesEditor(CType(ProblemNames.Clone, TCollection(Of ProblemName)))
            Dim dr As DialogResult = namesEditorForm.ShowDialog
            If dr = Windows.Forms.DialogResult.OK Then
                _problemNames = CType(namesEditorForm.ProblemNames.Clone, TCollection(Of ProblemName))
                Me.ExerciseSetGenerate()
                Return True
            End If
            End Using
            Return False
        End Function

        Public Overrides Function Clone() As Object
            Dim newWages As Wages
            ' MemberwiseClone copies fields by reference. This method replaces only _valueSets, so
            ' _problemTemplates and _problemNames still refer to the original's collections when
            ' the copy is passed on.
            newWages = DirectCast(MemberwiseClone(), Wages)

            'Collection members need to be cloned
            newWages._valueSets = CType(ValueSets.Clone, TCollection(Of WagesValueSet))

            ' The copy is passed to the Clone overload that takes an object, and that overload's
            ' result is what gets returned.
            newWages = CType(Clone(newWages), Wages)

            Return newWages
        End Function

    End Class
End Namespace
