' Builds a compound-interest worksheet by drawing random principal, rate, time and compounding
' values within ranges set by the user, pairing each draw with a randomly chosen active problem
' template, and turning the resulting value sets into exercise items. GetProperties exposes these
' settings in a property grid. ExerciseSetGenerate runs GenerateNewData, CreateExercises,
' CalculateSolutions and CreateStructure in that order, because each step works on what the one
' before it built. ValueSets is the shared state: exercises are built from it by position, Shuffle
' reorders it together with Items, and WriteElement and ReadElement persist it as XML so
' SetupAfterOpen can rebuild the exercises without drawing new numbers. Problem templates come
' from an XML file named in the application settings, fall back to built-in defaults, and can be
' replaced through the template editor dialog.
Imports System.Drawing.Printing
Imports ZallaLor.MathResourceStudio5.DocData
Imports ZallaLor.MathResourceStudio5.Enumerations
Imports ZallaLor.MathResourceStudio5.Items
Imports ZallaLor.MathResourceStudio5.MyCollections
Imports ZallaLor.MathResourceStudio5.MyMath
Imports ZallaLor.MathResourceStudio5.Properties.Editors
Imports ZallaLor.MathResourceStudio5.Properties.TypeConverters
Imports System.Drawing.Design
Imports System.ComponentModel
Imports System.Xml.XPath
Imports System.Xml
Imports VisualHint.SmartPropertyGrid


Namespace ConsumerMath
    Public Class CompoundInterest
        Inherits ExerciseSet

#Region " Private Member Variables "

        ''' <summary>
        ''' One value set per generated exercise, kept in the same order as Items. CreateExercises
        ''' builds exercise i from entry i, and Shuffle reorders both collections with a single
        ''' permutation so the pairing survives.
        ''' </summary>
        Private _valueSets As New TCollection(Of CompoundInterestValueSet)
        ''' <summary>
        ''' Filled by LoadTemplates in the constructor and replaced by EditElement1. Only templates
        ''' marked Active are drawn from during generation.
        ''' </summary>
        Private _problemTemplates As New TCollection(Of CompoundInterestProblemTemplate)
        Private _exercisesPerRow As String = "Auto"
        ''' <summary>
        ''' Always empty in practice, because the TemplateEditor setter discards whatever is
        ''' assigned. The grid row bound to it is an edit button, not a stored setting.
        ''' </summary>
        Private _templateEditor As String = String.Empty
        ''' <summary>
        ''' By default, principals are drawn between 99 and 999. The grid validator allows each
        ''' bound to be set anywhere from 1 to 999,999.
        ''' </summary>
        Private _principalRangeHigh As Integer = 999
        Private _principalRangeLow As Integer = 99
        Private _principalDistribution As DistributionEnumeration = DistributionEnumeration.Balanced
        Private _roundPrincipal As Boolean
        Private _principalShowCents As Boolean
        ''' <summary>
        ''' By default, rates are drawn as whole numbers from 3 to 10, before the RateDecimals
        ''' multipliers scale them.
        ''' </summary>
        Private _rateRangeHigh As Integer = 10
        Private _rateRangeLow As Integer = 3
        Private _rateDecimals As String = 0
        ''' <summary>
        ''' Holds a flags value, so several compounding rates can be selected at once.
        ''' GetSelectedCompoundingRatesArray expands them into a list of indexes to pick from.
        ''' </summary>
        Private _compoundingRates As CompoundingRatesEnumerations = CompoundingRatesEnumerations.Annually
        ''' <summary>
        ''' By default, times are drawn from 1 to 9. The grid validator allows each bound to be set
        ''' from 1 to 99.
        ''' </summary>
        Private _timeRangeHigh As Integer = 9
        Private _timeRangeLow As Integer = 1

#End Region

#Region " Public Properties "

        ''' <summary>
        ''' Callers cannot replace the collection reference, but its contents are cleared and
        ''' refilled by GenerateNewData, ReadElement and Shuffle.
        ''' </summary>
        Public ReadOnly Property ValueSets() As TCollection(Of CompoundInterestValueSet)
            Get
                Return _valueSets
            End Get
        End Property

        Public ReadOnly Property ProblemTemplates() As TCollection(Of CompoundInterestProblemTemplate)
            Get
                Return _problemTemplates
            End Get
        End Property

        <TypeConverter(GetType(ConverterQuestionsPerRowLimited2))> _
        <Browsable(True)> Public Overrides Property ExercisesPerRow() As String
            Get
                Return _exercisesPerRow
            End Get
            Set(ByVal Value As String)
                _exercisesPerRow = Value
            End Set
        End Property

        <TypeConverter(GetType(ConverterGeneric))> _
        Public Property TemplateEditor() As String
            Get
                Return _templateEditor
            End Get
            Set(ByVal Value As String)
                ' The incoming value is overwritten before it is stored, so the field never holds
                ' anything but an empty string.
                Value = String.Empty
                _templateEditor = Value
            End Set
        End Property

        <Browsable(True), PropertyValidator(GetType(PropertyValidatorMinMax), 1, 999999)> _
        Public Property PrincipalRangeHigh() As Integer
            Get
                Return _principalRangeHigh
            End Get
            Set(ByVal Value As Integer)
                _principalRangeHigh = Value
            End Set
        End Property

        <Browsable(True), PropertyValidator(GetType(PropertyValidatorMinMax), 1, 999999)> _
        Public Property PrincipalRangeLow() As Integer
            Get
                Return _principalRangeLow
            End Get
            Set(ByVal Value As Integer)
                _principalRangeLow = Value
            End Set
        End Property

        <Browsable(True), PropertyValueDisplayedAs("Normal", "Balanced")> _
        Public Property PrincipalDistribution() As DistributionEnumeration
            Get
                Return _principalDistribution
            End Get
            Set(ByVal Value As DistributionEnumeration)
                _principalDistribution = Value
            End Set
        End Property

        <Browsable(True), PropertyValueDisplayedAs("", "")> _
        Public Property RoundPrincipal() As Boolean
            Get
                Return _roundPrincipal
            End Get
            Set(ByVal Value As Boolean)
                _roundPrincipal = Value
            End Set
        End Property

        <Browsable(True), PropertyValueDisplayedAs("", "")> _
        Public Property PrincipalShowCents() As Boolean
            Get
                Return _principalShowCents
            End Get
            Set(ByVal Value As Boolean)
                _principalShowCents = Value
            End Set
        End Property

        <Browsable(True), PropertyValidator(GetType(PropertyValidatorMinMax), 1, 999)> _
        Public Property RateRangeHigh() As Integer
            Get
                Return _rateRangeHigh
            End Get
            Set(ByVal Value As Integer)
                _rateRangeHigh = Value
            End Set
        End Property

        <Browsable(True), PropertyValidator(GetType(PropertyValidatorMinMax), 1, 999)> _
        Public Property RateRangeLow() As Integer
            Get
                Return _rateRangeLow
            End Get
            Set(ByVal Value As Integer)
                _rateRangeLow = Value
            End Set
        End Property

        ''' <summary>
        ''' Kept as a string and passed to AcquireDecimalMultipliers, which returns one rate
        ''' multiplier per exercise during generation.
        ''' </summary>
        <TypeConverter(GetType(ConverterGeneric))> _
        <Browsable(True), Editor(GetType(EditorDecimals), GetType(UITypeEditor))> _
        Public Property RateDecimals() As String
            Get
                Return _rateDecimals
            End Get
            Set(ByVal Value As String)
                _rateDecimals = Value
            End Set
        End Property

        ''' <summary>
        ''' Displayed as six checkboxes, in the same order as the six flags tested by
        ''' GetSelectedCompoundingRatesArray.
        ''' </summary>
        <Browsable(True), PropertyValueDisplayedAs("Annually", "Semiannually", "Quarterly", "Monthly", "Weekly", "Daily")> _
        Public Property CompoundingRates() As CompoundingRatesEnumerations
            Get
                Return _compoundingRates
            End Get
            Set(ByVal Value As CompoundingRatesEnumerations)
                _compoundingRates = Value
            End Set
        End Property

        <Browsable(True), PropertyValidator(GetType(PropertyValidatorMinMax), 1, 99)> _
        Public Property TimeRangeHigh() As Integer
            Get
                Return _timeRangeHigh
            End Get
            Set(ByVal Value As Integer)
                _timeRangeHigh = Value
            End Set
        End Property

        <Browsable(True), PropertyValidator(GetType(PropertyValidatorMinMax), 1, 99)> _
        Public Property TimeRangeLow() As Integer
            Get
                Return _timeRangeLow
            End Get
            Set(ByVal Value As Integer)
                _timeRangeLow = Value
            End Set
        End Property

#End Region

#Region " GetProperties "

        ''' <summary>
        ''' Builds this set's rows in the property grid. The base rows come first, then the
        ''' answer-line and template rows, then the Compounding Rates row, then the Principal,
        ''' Interest Rate and Time subcategories, and finally the base's closing rows. Each row is
        ''' bound to a property of this object by name, so renaming a property also means changing
        ''' the string passed here.
        ''' </summary>
        Public Overrides Sub GetProperties(ByVal propGrid As PropertyGrid)
            If propGrid Is Nothing Then Throw New ArgumentNullException("propGrid")

            Dim CategoryPointer As PropertyEnumerator = Nothing
            Dim CategoryIterator As PropertyEnumerator = Nothing
            Dim SubCategoryPointer As PropertyEnumerator = Nothing

            ' The rows below are appended under the category pointer returned by the base call, so
            ' they appear after the base's own rows.
            CategoryPointer = GetInitialProperties(propGrid)

            ' Tagged DocumentRefresh, unlike the numeric and compounding rows further down, which
            ' are tagged ExerciseSetGenerate.
            CategoryIterator = propGrid.AppendProperty(CategoryPointer, 2, "Answer Lines", Me, "AnswerLine", "")
            CategoryIterator.Property.Feel = propGrid.GetRegisteredFeel("checkbox")
            CategoryIterator.Property.Value.Look = New PropertyCheckboxLook
            CategoryIterator.Property.Tag = PropertyTagEnumeration.DocumentRefresh
            CategoryIterator.Property.Comment = "Determines whether an answer line is provided for each exercise."

            ' Bound to TemplateEditor with an edit-button feel. The property's empty value is only
            ' a placeholder for the button.
            CategoryIterator = propGrid.AppendProperty(CategoryPointer, 12, "Edit Problem Templates", Me, "TemplateEditor", "")
            CategoryIterator.Property.Feel = propGrid.GetRegisteredFeel("editbutton")
            CategoryIterator.Property.Tag = PropertyTagEnumeration.DocumentRefresh
            CategoryIterator.Property.Comment = "Opens the problem templates editor."

            ' Shows the flags property as a list of checkboxes, so the user can tick more than one
            ' compounding rate.
            CategoryIterator = propGrid.AppendProperty(CategoryPointer, 2, "Compounding Rates", Me, "CompoundingRates", "")
            CategoryIterator.Property.Feel = propGrid.GetRegisteredFeel("checkbox")
            ' The checkboxlook is the default, so its not strictly necessary to explicitly specify...
            CategoryIterator.Property.Value.Look = New PropertyCheckboxLook
            ' The length of the list determines how many rows are used by the property 
            ' If you don't specify the height, it will show zero values...
            CategoryIterator.Property.HeightMultiplier = CategoryIterator.Property.Value.GetDisplayedValues().Length
            ' Tagged ExerciseSetGenerate, like every row that feeds GenerateNewData.
            CategoryIterator.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate
            CategoryIterator.Property.Comment = "Sets the compounding rate. NOTE: If no compounding rate is selected, the exercises will default to an annual compound rate."

            ' The range text is formatted with the current culture, so in en-US it reads "Valid
            ' values: 1 to 999,999". The same text is appended to both principal range comments.
            Dim RangeComment As String = "Valid values: " & _
                1.ToString("N0", Globalization.CultureInfo.CurrentCulture) & " to " & _
                999999.ToString("N0", Globalization.CultureInfo.CurrentCulture)
            ' Each subcategory groups a high bound, a low bound and related options under one
            ' heading. SubCategoryPointer is reassigned for each new group.
            SubCategoryPointer = propGrid.AppendSubCategory(CategoryPointer, 1, "Principal")
            CategoryIterator = propGrid.AppendProperty(SubCategoryPointer, 1, "Range High", Me, "PrincipalRangeHigh", "")
            CategoryIterator.Property.Comment = "Sets the high end of the principal value range. " & RangeComment
            CategoryIterator.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate
            CategoryIterator = propGrid.AppendProperty(SubCategoryPointer, 1, "Range Low", Me, "PrincipalRangeLow", "")
            CategoryIterator.Property.Comment = "Sets the low end of the principal value range. " & RangeComment
            CategoryIterator.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate

            ' HeightMultiplier is set to the number of displayed values, so both radio options,
            ' Normal and Balanced, are visible at once.
            CategoryIterator = propGrid.AppendProperty(SubCategoryPointer, 3, "Distribution", Me, "PrincipalDistribution", "")
            CategoryIterator.Property.Feel = propGrid.GetRegisteredFeel("radiobutton")
            CategoryIterator.Property.Value.Look = New PropertyRadioButtonLook
            CategoryIterator.Property.HeightMultiplier = CategoryIterator.Property.Value.GetDisplayedValues().Length
            CategoryIterator.Property.Comment = "Determines whether the principal has a normal or balanced distribution of values across the selected range."
            CategoryIterator.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate

            ' RoundPrincipal and PrincipalShowCents are independent checkboxes. GenerateNewData
            ' applies the rounding first and the cents scaling second.
            CategoryIterator = propGrid.AppendProperty(SubCategoryPointer, 2, "Round", Me, "RoundPrincipal", "")
            CategoryIterator.Property.Feel = propGrid.GetRegisteredFeel("checkbox")
            CategoryIterator.Property.Value.Look = New PropertyCheckboxLook
            CategoryIterator.Property.Comment = "Determines whether the principal values are rounded down to highest value. Example: 289 becomes 200."
            CategoryIterator.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate

            CategoryIterator = propGrid.AppendProperty(SubCategoryPointer, 2, "Show Cents", Me, "PrincipalShowCents", "")
            CategoryIterator.Property.Feel = propGrid.GetRegisteredFeel("checkbox")
            CategoryIterator.Property.Value.Look = New PropertyCheckboxLook
            CategoryIterator.Property.Comment = "Determines whether the principal is displayed with cents. Example: 289 becomes 2.89."
            CategoryIterator.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate

            ' RangeComment is rebuilt here and reused for the two interest-rate range rows.
            RangeComment = "Valid values: " & _
                0.ToString("N0", Globalization.CultureInfo.CurrentCulture) & " to " & _
                999.ToString("N0", Globalization.CultureInfo.CurrentCulture)
            SubCategoryPointer = propGrid.AppendSubCategory(CategoryPointer, 1, "Interest Rate")
            CategoryIterator = propGrid.AppendProperty(SubCategoryPointer, 1, "Range High", Me, "RateRangeHigh", "")
            CategoryIterator.Property.Comment = "Sets the high end of the interest rate value range. " & RangeComment
            CategoryIterator.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate

            CategoryIterator = propGrid.AppendProperty(SubCategoryPointer, 1, "Range Low", Me, "RateRangeLow", "")
            CategoryIterator.Property.Comment = "Sets the low end of the interest rate value range. " & RangeComment
            CategoryIterator.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate

            ' Has no custom feel here; its editor and converter come from the attributes on
            ' RateDecimals.
            CategoryIterator = propGrid.AppendProperty(SubCategoryPointer, 1, "Decimals", Me, "RateDecimals", "")
            CategoryIterator.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate
            CategoryIterator.Property.Comment = ("Sets the number of decimal places in the interest rate value. " & _
                "For a specific percent (e.g., 17.5%), set the high and low range to the same value and set the decimals to the appropiate place.")

            ' RangeComment is rebuilt once more for the time rows, using the same 1 to 99 span as
            ' the TimeRange validators.
            RangeComment = ("Valid values: " & 1.ToString("N0", Globalization.CultureInfo.CurrentCulture) & " to " & 99.ToString("N0", Globalization.CultureInfo.CurrentCulture))
            SubCategoryPointer = propGrid.AppendSubCategory(CategoryPointer, 1, "Time")

            CategoryIterator = propGrid.AppendProperty(SubCategoryPointer, 1, "Range High", Me, "TimeRangeHigh", "")
            CategoryIterator.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate
            CategoryIterator.Property.Comment = ("Sets the high end of the time value range from which all values " & _
                "in the problems are generated. " & RangeComment)
            CategoryIterator = propGrid.AppendProperty(SubCategoryPointer, 1, "Range Low", Me, "TimeRangeLow", "")
            CategoryIterator.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate
            CategoryIterator.Property.Comment = ("Sets the low end of the time value range from which all values " & _
                "in the problems are generated. " & RangeComment)

            ' Must run last, so the base's closing rows follow all the rows added here.
            GetFinalProperties(propGrid)
        End Sub

#End Region

#Region " New "

        ''' <summary>
        ''' ElementName becomes the tag of the element that WriteElement writes. Templates are
        ''' loaded during construction, so every new set starts with either the file's templates or
        ''' the built-in defaults.
        ''' </summary>
        Public Sub New()
            ElementName = "ConsumerMath.CompoundInterest"
            Name = "Compound Interest"
            Instructions.Text = "Use compound interest to solve the following."

            HasAnswerBank = True

            LoadTemplates()
        End Sub

#End Region

#Region " LoadTemplates "

        ''' <summary>
        ''' Fills _problemTemplates from the XML file named in the application settings. It falls
        ''' back to the built-in defaults when the path is empty, the file cannot be read, its data
        ''' type is wrong, or it yields no templates.
        ''' </summary>
        Private Sub LoadTemplates()
            ' An empty result means there is no usable file, so the defaults are used without
            ' touching the settings.
            Dim FilePath As String = FileUtilities.VerifyFilePath(FormWorkspace.AppSettings.TemplatesCompoundInterestFilePath)
            If FilePath = String.Empty Then
                _problemTemplates = CompoundInterestUtilities.GetDefaultTemplates()
            Else
                Dim CanBeRead As Boolean
                Dim XmlDocument As New XmlDocument
                XmlDocument = XmlUtilities.GetNewXmlDocumentForRead(FilePath)

                ' A file that cannot be read falls back to the defaults and clears the stored
                ' path, so later instances do not try it again.
                If XmlDocument Is Nothing Then
                    _problemTemplates = CompoundInterestUtilities.GetDefaultTemplates()
                    FormWorkspace.AppSettings.TemplatesCompoundInterestFilePath = String.Empty
                Else
                    'Setup the XPathNavigator
                    Dim XPathNavigatorFile As XPathNavigator = XmlDocument.CreateNavigator

                    'Make sure the file type is correct
                    Dim FileTypeIsCorrect As Boolean = XmlUtilities.DataFileTypeIsMatch(XPathNavigatorFile, "CompoundInterestProblemTemplates")

                    ' A file of the wrong data type is handled like an unreadable one: defaults
                    ' are used and the path is cleared.
                    If FileTypeIsCorrect = False Then
                        _problemTemplates = CompoundInterestUtilities.GetDefaultTemplates()
                        FormWorkspace.AppSettings.TemplatesCompoundInterestFilePath = String.Empty
                    Else
                        'Create an iterator to query the document
                        Dim Iterator As XPathNodeIterator = XPathNavigatorFile.SelectDescendants("Templates", "http://www.zallalor.com", True)
                        ' Moves to the first Templates element, so that its element children, one
                        ' per template, can then be selected.
                        Iterator.MoveNext()
                        Iterator = Iterator.Current.SelectChildren(XPathNodeType.Element)

                        Dim CompoundInterestProblemTemplate As CompoundInterestProblemTemplate
                        Dim Active As Boolean
                        Dim SolveFor As Integer

                        If Iterator.Count > 0 Then
                            While Iterator.MoveNext()
                                CompoundInterestProblemTemplate = New CompoundInterestProblemTemplate
                                ' Attributes are read by position, not by name: first Active,
                                ' second SolveFor, third Text. A value that fails to parse leaves
                                ' that field at the new template's default. An element without
                                ' attributes is skipped entirely.
                                If Iterator.Current.HasAttributes Then
                                    Iterator.Current.MoveToFirstAttribute()
                                    CanBeRead = Boolean.TryParse(Iterator.Current.Value, Active)
                                    If CanBeRead Then CompoundInterestProblemTemplate.Active = Active
                                    Iterator.Current.MoveToNextAttribute()
                                    CanBeRead = Integer.TryParse(Iterator.Current.Value, SolveFor)
                                    If CanBeRead Then CompoundInterestProblemTemplate.SolveFor = SolveFor
                                    Iterator.Current.MoveToNextAttribute()
                                    CompoundInterestProblemTemplate.Text = Iterator.Current.Value
                                    ProblemTemplates.Add(CompoundInterestProblemTemplate)
                                    ' Moves the shared navigator back from the attribute axis to
                                    ' the template element, so the next MoveNext continues among
                                    ' the sibling templates.
                                    Iterator.Current.MoveToParent()
                                End If
                            End While
                        End If

                        ' A file that parses but contributes no templates also gets the defaults,
                        ' but unlike a bad file, its path stays in the settings.
                        If ProblemTemplates.Count = 0 Then
                            _problemTemplates = CompoundInterestUtilities.GetDefaultTemplates()
                        End If

                    End If
                End If
            End If
        End Sub

#End Region

#Region " ExerciseSetGenerate "

        ''' <summary>
        ''' The order matters. Data is drawn first, exercises are built from the new value sets,
        ''' each value set then creates its question, and only then is the structure laid out before
        ''' the base class finishes.
        ''' </summary>
        Public Overrides Sub ExerciseSetGenerate()
            GenerateNewData()
            CreateExercises()
            CalculateSolutions()
            CreateStructure()
            MyBase.ExerciseSetGenerate()
        End Sub

#End Region

#Region " SetupAfterOpen "

        ''' <summary>
        ''' Runs after a document is loaded. The value sets were already read by ReadElement, so no
        ''' new data is drawn and CalculateSolutions is not called. The exercises are rebuilt from
        ''' the stored sets, then their structure and formatting are refreshed.
        ''' </summary>
        Public Overrides Sub SetupAfterOpen(ByVal width As Integer)
            CreateExercises()
            CreateStructure()
            RefreshStructure()
            MyBase.SetupAfterOpen(width)
        End Sub

#End Region

#Region " Refresh "

        ''' <summary>
        ''' The base refresh runs first, then fonts, numbering and dimensions are reapplied to every
        ''' exercise.
        ''' </summary>
        Public Overrides Sub Refresh()
            MyBase.Refresh()
            RefreshStructure()
        End Sub

#End Region

#Region " ExerciseSetUpdate "

        Public Overrides Sub ExerciseSetUpdate()
            MyBase.ExerciseSetUpdate()
        End Sub

#End Region

#Region " GenerateNewData "

        ''' <summary>
        ''' Fills ValueSets with NumberOfExercises entries. Each entry combines a random active
        ''' template, a random selected compounding rate, and the time, principal and rate from slot
        ''' iPtr of the generated arrays. Principal rounding and cents options are applied, and
        ''' duplicates are retried up to a limit.
        ''' </summary>
        Public Overrides Sub GenerateNewData()
            'This sub only generates the data for the exercises; it does not create exercise objects
            Dim ProblemTemplateCol As New TCollection(Of CompoundInterestProblemTemplate)
            For Each CompoundInterestTemplate As CompoundInterestProblemTemplate In ProblemTemplates
                If CompoundInterestTemplate.Active Then
                    ProblemTemplateCol.Add(CType(CompoundInterestTemplate.Clone(), CompoundInterestProblemTemplate))
                End If
            Next

            If ProblemTemplateCol.Count = 0 Then ProblemTemplateCol.Add(CompoundInterestUtilities.GetSafetyProblemTemplate())

            Dim CompoundingRatesToSelect As New ArrayList
            ' The helper adds Annually when nothing is selected, so the list it returns always has
            ' at least one entry.
            CompoundingRatesToSelect = GetSelectedCompoundingRatesArray()
            If CompoundingRatesToSelect.Count = 0 Then Exit Sub

            'Create the value sets collection
            Dim CompoundInterestValueSet As CompoundInterestValueSet = Nothing
            ' Each generator returns one value per exercise, read by index iPtr below. Time and
            ' rate always use the Normal distribution; only the principal follows the user's
            ' PrincipalDistribution setting.
            Dim TimeGenerator() As Integer = _
            MyMath.Utilities.AcquireGeneratedValueArray(TimeRangeLow, TimeRangeHigh, DistributionEnumeration.Normal, NumberOfExercises)
            Dim PrincipalGenerator() As Integer = _
            MyMath.Utilities.AcquireGeneratedValueArray(PrincipalRangeLow, PrincipalRangeHigh, PrincipalDistribution, NumberOfExercises)
            Dim RateGenerator() As Integer = _
            MyMath.Utilities.AcquireGeneratedValueArray(RateRangeLow, RateRangeHigh, DistributionEnumeration.Normal, NumberOfExercises)
            ' Clones of the active templates, so drawing from them cannot alter the stored
            ' templates.
            Dim WorkingProblemTemplate As TCollection(Of CompoundInterestProblemTemplate) = New TCollection(Of CompoundInterestProblemTemplate)
            For Each CompoundInterestTemplate As CompoundInterestProblemTemplate In ProblemTemplates
                If CompoundInterestTemplate.Active Then
                    WorkingProblemTemplate.Add(CType(CompoundInterestTemplate.Clone(), CompoundInterestProblemTemplate))
                End If
            Next
            ' When no template is active, a clone of the first stored template is used, so the
            ' draw below always has at least one entry.
            If WorkingProblemTemplate.Count = 0 Then WorkingProblemTemplate.Add(CType(ProblemTemplates(0).Clone(), CompoundInterestProblemTemplate))
            ' Holds one multiplier per exercise, aligned by index with RateGenerator, so exercise
            ' i's rate is RateGenerator(i) times MultipliersRate(i).
            Dim MultipliersRate() As Decimal = MyMath.Utilities.AcquireDecimalMultipliers(RateDecimals, NumberOfExercises)
            Dim TemplateRandomValue As Integer
            Dim RateRandomValue As Integer
            Dim DuplicateRandom As Integer
            ' Earlier value sets are discarded and the duplicate count is reset, so ShowDuplicates
            ' reflects only this run.
            ValueSets.Clear()
            DuplicateCount = 0
            For iPtr As Integer = 0 To NumberOfExercises - 1
                DuplicateRandom = 0
                ' Each retry redraws only the template and the compounding rate. Time, principal
                ' and rate come from the same iPtr slot on every attempt, so a duplicate can only
                ' be escaped through those two choices.
                Do
                    CompoundInterestValueSet = New CompoundInterestValueSet()

                    'Acquire a random value for the template and rate arrays
                    TemplateRandomValue = MyRandom.Next(0, WorkingProblemTemplate.Count)
                    CompoundInterestValueSet.ProblemTemplate = WorkingProblemTemplate(TemplateRandomValue).Text
                    CompoundInterestValueSet.SolveFor = WorkingProblemTemplate(TemplateRandomValue).SolveFor

                    RateRandomValue = MyRandom.Next(0, CompoundingRatesToSelect.Count)
                    ' Stores the index taken from the selected list, 0 for Annually through 5 for
                    ' Daily, not the flag value itself.
                    CompoundInterestValueSet.CompoundingRate = CInt(CompoundingRatesToSelect(RateRandomValue))

                    CompoundInterestValueSet.Time = TimeGenerator(iPtr)

                    CompoundInterestValueSet.Principal = PrincipalGenerator(iPtr)
                    ' Rounding is applied to the whole-number draw before the cents scaling below,
                    ' so with both options on, the rounded value is the one that gets divided by
                    ' 100.
                    If RoundPrincipal Then CompoundInterestValueSet.Principal = MyMath.Utilities.RoundToHighestValue(CompoundInterestValueSet.Principal)
                    ' Scales the draw to a cents amount, so for example a draw of 289 becomes
                    ' 2.89.
                    If PrincipalShowCents Then CompoundInterestValueSet.Principal = (CompoundInterestValueSet.Principal * 0.01)
                    CompoundInterestValueSet.PrincipalShowCents = PrincipalShowCents

                    CompoundInterestValueSet.Rate = RateGenerator(iPtr) * MultipliersRate(iPtr)

                    ' Attempts are counted from 0. On attempt 100, the 101st, a duplicate is
                    ' accepted anyway and counted. DuplicateRandom then becomes 101 and the loop
                    ' ends, so each exercise always gets exactly one value set.
                    If IsDuplicate(CompoundInterestValueSet) = False Then
                        ValueSets.Add(CompoundInterestValueSet)
                        Exit Do
                    Else
                        If DuplicateRandom = 100 Then
                            ValueSets.Add(CompoundInterestValueSet)
                            DuplicateCount += 1
                        End If
                        DuplicateRandom = DuplicateRandom + 1
                    End If
                Loop Until DuplicateRandom > 100
            Next

            ' Raised only if at least one exercise had to accept a duplicate after exhausting its
            ' retries.
            If DuplicateCount > 0 Then ShowDuplicates = True
        End Sub
#End Region

#Region " IsDuplicate "

        ''' <summary>
        ''' Compares the candidate against every stored set on template text, time, principal,
        ''' compounding rate and rate. SolveFor is not compared. Because VB's And evaluates every
        ''' term, all five comparisons run for each entry, and the scan makes generation quadratic
        ''' in the number of exercises.
        ''' </summary>
        Private Function IsDuplicate(ByVal valueSet As CompoundInterestValueSet) As Boolean

            For i As Integer = 0 To ValueSets.Count - 1
                If ValueSets(i).ProblemTemplate = valueSet.ProblemTemplate _
                And ValueSets(i).Time = valueSet.Time _
                And ValueSets(i).Principal = valueSet.Principal _
                And ValueSets(i).CompoundingRate = valueSet.CompoundingRate _
                And ValueSets(i).Rate = valueSet.Rate Then Return True
            Next

            Return False

        End Function

#End Region

#Region " CalculateSolutions "

        ''' <summary>
        ''' Has each value set build its question. ExerciseSetGenerate calls this after
        ''' CreateExercises; SetupAfterOpen does not call it.
        ''' </summary>
        Public Sub CalculateSolutions()
            For i As Integer = 0 To ValueSets.Count - 1
                ValueSets(i).CreateQuestion()
            Next
        End Sub

#End Region

#Region " GetSelectedCompoundingRatesArray "

        ''' <summary>
        ''' Converts the flags in CompoundingRates into a list of indexes from 0 to 5, one per
        ''' ticked flag, in declaration order. For example, Quarterly and Monthly give [2, 3], and
        ''' GenerateNewData picks uniformly from that list.
        ''' </summary>
        Private Function GetSelectedCompoundingRatesArray() As ArrayList
            Dim WorkingList As New ArrayList
            Dim CompoundingRatesInt As Integer = CType(CompoundingRates, Integer)
            If (CompoundingRates And CompoundingRatesEnumerations.Annually) = CompoundingRatesEnumerations.Annually Then
                WorkingList.Add(0)
            End If
            If (CompoundingRates And CompoundingRatesEnumerations.Semiannually) = CompoundingRatesEnumerations.Semiannually Then
                WorkingList.Add(1)
            End If
            If (CompoundingRates And CompoundingRatesEnumerations.Quarterly) = CompoundingRatesEnumerations.Quarterly Then
                WorkingList.Add(2)
            End If
            If (CompoundingRates And CompoundingRatesEnumerations.Monthly) = CompoundingRatesEnumerations.Monthly Then
                WorkingList.Add(3)
            End If
            If (CompoundingRates And CompoundingRatesEnumerations.Weekly) = CompoundingRatesEnumerations.Weekly Then
                WorkingList.Add(4)
            End If
            If (CompoundingRates And CompoundingRatesEnumerations.Daily) = CompoundingRatesEnumerations.Daily Then
                WorkingList.Add(5)
            End If

            ' With no flags set, the list falls back to index 0, Annually, as the grid's comment
            ' for this row promises.
            If WorkingList.Count = 0 Then WorkingList.Add(0)
            Return WorkingList
        End Function


#End Region

#Region " CreateExercises "

        ''' <summary>
        ''' Clears Items and creates one exercise per value set. ExerciseIndex records each
        ''' exercise's position, which EditItem later uses to address its answer-bank entry.
        ''' </summary>
        Public Sub CreateExercises()
            'This sub only creates exercise objects; the values for the exercises should have already been generated at this point
            Items.Clear()
            Dim CompoundInterestExercise As CompoundInterestExercise
            For i As Integer = 0 To ValueSets.Count - 1
                CompoundInterestExercise = New CompoundInterestExercise(ValueSets.Item(i))
                CompoundInterestExercise.ExerciseIndex = i
                Items.Add(CompoundInterestExercise)
            Next
        End Sub

#End Region

#Region " CreateStructure "

        ''' <summary>
        ''' Has every item build its own structure. It must follow CreateExercises, otherwise it
        ''' lays out items that are about to be replaced.
        ''' </summary>
        Public Sub CreateStructure()
            'Ensure the number display sequence of the items is correct
            Dim Exercise As Exercise
            For Each Exercise In Me.Items
                Exercise.CreateStructure()
            Next
        End Sub

#End Region

#Region " RefreshStructure "

        ''' <summary>
        ''' Works in two passes. Fonts, colors and numbering are applied to every exercise first,
        ''' and dimensions are calculated afterwards, so the measurements use the formatting just
        ''' set.
        ''' </summary>
        Public Sub RefreshStructure()
            'Set the font and exercise number alignment for each exercise
            Dim Exercise As CompoundInterestExercise

            'Set the group formatting
            For Each Exercise In Me.Items
                Exercise.RefreshStructureFormat(Appearance.MyFont, Appearance.MyColor, Appearance.MyKeyColor)
                Exercise.RefreshExerciseNumber(Numbering.MyFont, Numbering.MyColor)
            Next

            'Set the dimensions of the Exercise objects
            Dim ItemExercise As CompoundInterestExercise
            For Each ItemExercise In Me.Items
                ItemExercise.CalculateDimensions()
            Next
        End Sub

#End Region

#Region " AdjustQuestionsToFitColumnWidth "

        ''' <summary>
        ''' Finds the widest answer label, gives each exercise the remaining width for its response,
        ''' then lines up the answer lines. For a 300-wide column with a widest label of 60, the
        ''' response width is 236 in a single column, or 228 when there are several columns.
        ''' </summary>
        Public Overrides Sub AdjustQuestionsToFitColumnWidth(ByVal columnWidth As Integer, ByVal numberOfItemColumns As Integer)
            'Fit the exercises to the column width, then set the answer lines
            Dim MAW As Integer 'Largest answer label
            Dim MRW As Integer 'Largest response width

            Dim Exercise As CompoundInterestExercise
            For Each Exercise In Me.Items
                'Get the highest answer sub item value
                If Exercise.AcquireAnswerLabelWidth() > MAW Then MAW = Exercise.AcquireAnswerLabelWidth()
            Next

            ' Four units are always reserved between the response and the answer label. With more
            ' than one column, a further eight are subtracted.
            If numberOfItemColumns > 1 Then
                MRW = columnWidth - MAW - 4 - 8
            Else
                MRW = columnWidth - MAW - 4
            End If

            Dim ResizeExercise As CompoundInterestExercise
            For Each ResizeExercise In Me.Items
                ResizeExercise.ReCalculateDimensions(MRW)
            Next

            ' Runs after resizing, because the label widths it reads may have changed when the
            ' exercises were recalculated.
            SetAnswerLines()
        End Sub

#End Region

#Region " SetAnswerLines "

        ''' <summary>
        ''' Gives every exercise an answer line as wide as the widest answer label, so the lines
        ''' align, and shows or hides them according to the AnswerLine setting.
        ''' </summary>
        Public Sub SetAnswerLines()
            'Set the answer lines to match the widest answer line
            Dim AnswerSubItemWidth As Integer
            Dim MaxAnswerSubItemWidth As Integer

            Dim Exercise As CompoundInterestExercise
            For Each Exercise In Me.Items
                'Get the highest answer sub item value
                AnswerSubItemWidth = Exercise.AcquireAnswerLabelWidth()
                If AnswerSubItemWidth > MaxAnswerSubItemWidth Then MaxAnswerSubItemWidth = AnswerSubItemWidth
            Next

            Dim LineExercise As CompoundInterestExercise
            For Each LineExercise In Me.Items
                LineExercise.AnswerLineWidth = MaxAnswerSubItemWidth
                LineExercise.SetAnswerLineVisibility(AnswerLine)
            Next

        End Sub

#End Region

#Region " Shuffle "

        ''' <summary>
        ''' Reorders ValueSets and Items with the same random permutation, so value set i still
        ''' belongs to exercise i afterwards. It works through clone-based copy collections, then
        ''' refills the originals.
        ''' </summary>
        Public Overrides Sub Shuffle()
            Dim ValueSetCopyCollection As New TCollection(Of CompoundInterestValueSet)
            Dim ExerciseCopyCollection As New ItemCollection

            'Get the random order of the exercises
            Dim ScrambleOrder As TCollection(Of Integer) = MyMath.Utilities.GetScrambledIntegers(ValueSets.Count)

            For i As Integer = 0 To ValueSets.Count - 1
                'Transfer the valueSet objects to the copy collection
                ValueSetCopyCollection.Add(CType(ValueSets(ScrambleOrder(i)).Clone, CompoundInterestValueSet))

                'Transfer the exercise objects to the copy collection
                ExerciseCopyCollection.Add(CType(Items(ScrambleOrder(i)).Clone, Exercise))
            Next

            'Empty the original collections
            ValueSets.Clear()
            Items.Clear()

            'Repopulate the original collections from the copy collections.
            Dim ValueSetCopy As CompoundInterestValueSet
            ' Each copy is cloned again on the way back, so the final collections hold objects
            ' separate from the temporary copies.
            For Each ValueSetCopy In ValueSetCopyCollection
                ValueSets.Add(CType(ValueSetCopy.Clone, CompoundInterestValueSet))
            Next

            Dim ExerciseCopy As Exercise
            For Each ExerciseCopy In ExerciseCopyCollection
                Items.Add(CType(ExerciseCopy.Clone, Exercise))
            Next
        End Sub

#End Region

#Region " WriteElement "

        ''' <summary>
        ''' Writes one element named by ElementName in the zallalor namespace. It contains the
        ''' General properties, then the base class content, then a ValueSets element with one child
        ''' per value set. ReadElement expects exactly this layout.
        ''' </summary>
        Public Overrides Function WriteElement(ByVal writer As XmlTextWriter) As XmlTextWriter
            If writer Is Nothing Then Throw New ArgumentNullException("writer")

            writer.WriteStartElement(ElementName, "http://www.zallalor.com")
            writer = XmlUtilities.WriteProperties(writer, Me, "General")

            'Write out the base class
            writer = MyBase.WriteElement(writer)

            'Write out the value sets
            writer.WriteStartElement("ValueSets", "http://www.zallalor.com")
            For Each ValueSet As CompoundInterestValueSet In ValueSets
                writer = ValueSet.WriteXml(writer)
            Next
            writer.WriteEndElement()

            writer.WriteEndElement()
            Return writer
        End Function

#End Region

#Region " WriteOptions "

        ''' <summary>
        ''' Writes only the settings and the base options, with no value sets, unlike WriteElement.
        ''' </summary>
        Public Overrides Function WriteOptions(ByVal writer As XmlTextWriter) As XmlTextWriter
            If writer Is Nothing Then Throw New ArgumentNullException("writer")

            writer = XmlUtilities.WriteProperties(writer, Me, "General")
            writer = MyBase.WriteOptions(writer)
            Return writer
        End Function

#End Region

#Region " ReadElement "

        ''' <summary>
        ''' Mirrors WriteElement. It reads the General properties, then the base content, then one
        ''' value set per child element of ValueSets. The sets are appended to ValueSets, which a
        ''' freshly constructed instance leaves empty.
        ''' </summary>
        Public Overrides Sub ReadElement(ByVal iterator As XPathNodeIterator)
            If iterator Is Nothing Then Exit Sub
            'Read in the properties for this element
            XmlUtilities.ReadProperties(iterator, Me, "General")

            'Read in the base class
            MyBase.ReadElement(iterator)

            'Read in the value sets

            'Query the iterator for the descendants of the ValueSets node - this navigates down one level (excluding itself)
            Dim CurrentPropertyIterator As XPathNodeIterator = iterator.Current.SelectDescendants("ValueSets", "http://www.zallalor.com", True)
            ' Moves onto the ValueSets element, so its element children can be selected next.
            CurrentPropertyIterator.MoveNext()
            'Now that it is positioned in the Value Sets node, create a new iterator based upon this non-fragmented iterator.
            'This is necessary in order to use the SelectChildren function; otherwise it tests for descendants (not children).
            CurrentPropertyIterator = CurrentPropertyIterator.Current.SelectChildren(XPathNodeType.Element)
            'Now create individual iterators for reading in each value set
            If CurrentPropertyIterator.Count > 0 Then
                Dim CompoundInterestValueSet As CompoundInterestValueSet
                Dim TempIterator As XPathNodeIterator
                ' Each child element of ValueSets is one value set. Its own element children are
                ' passed to ReadXml to fill the new set.
                While CurrentPropertyIterator.MoveNext()
                    CompoundInterestValueSet = New CompoundInterestValueSet
                    TempIterator = CurrentPropertyIterator.Current.SelectChildren(XPathNodeType.Element)
                    CompoundInterestValueSet.ReadXml(TempIterator)
                    ValueSets.Add(CompoundInterestValueSet)
                End While
            End If

        End Sub

#End Region

#Region " ReadOptions "

        ''' <summary>
        ''' Counterpart of WriteOptions: it reads the General properties and the base options,
        ''' without touching the value sets.
        ''' </summary>
        Public Overrides Sub ReadOptions(ByVal iterator As XPathNodeIterator)
            If iterator Is Nothing Then Exit Sub
            'Read in the properties for this element
            XmlUtilities.ReadProperties(iterator, Me, "General")
            MyBase.ReadOptions(iterator)
        End Sub

#End Region

#Region " EditItem "

        ''' <summary>
        ''' Returns True only when a compound-interest exercise was edited and its dialog reported a
        ''' change. In every other case, the function ends without a Return and so yields False.
        ''' </summary>
        Public Overrides Function EditItem(ByVal item As Item) As Boolean
            If Not item Is Nothing AndAlso item.ItemType = ItemTypeEnumeration.Exercise Then
                Dim E As CompoundInterestExercise = TryCast(item, CompoundInterestExercise)
                If Not E Is Nothing Then
                    If E.Edit() Then
                        ' Replaces the answer-bank entry at this exercise's index with the new
                        ' formatted solution, so the answer key matches the edited exercise.
                        AnswerBank.ChangeAnswerBank(E.ExerciseIndex, E.AcquireFormattedSolution())
                        Return True
                    End If
                End If
            End If
        End Function

#End Region

#Region " EditElement1 "

        ''' <summary>
        ''' Opens the template editor on a clone, so cancelling leaves the current templates
        ''' untouched. On OK, it keeps a clone of the edited templates, regenerates the whole set,
        ''' and returns True. On any other result, it returns False.
        ''' </summary>
        Public Overrides Function EditElement1() As Boolean
            Using F As New CompoundInterestTemplateEditor(CType(ProblemTemplates.Clone(), TCollection(Of CompoundInterestProblemTemplate)))
            Dim Answer As DialogResult = F.ShowDialog()
            If Answer = DialogResult.OK Then
                ' Regeneration follows immediately, so the exercises and answers are rebuilt from
                ' the new templates.
                _problemTemplates = CType(F.ProblemTemplates.Clone, TCollection(Of CompoundInterestProblemTemplate))
                ExerciseSetGenerate()
                Return True
            End If
            End Using
        End Function

#End Region

#Region " Clone "

        ''' <summary>
        ''' Starts with a shallow member copy, gives the copy its own cloned value-set collection,
        ''' then passes the copy to the Clone overload that takes an object.
        ''' </summary>
        Public Overrides Function Clone() As Object
            Dim Copy As CompoundInterest = CType(MemberwiseClone(), CompoundInterest)
            'Deep copy the reference types
            Copy._valueSets = CType(ValueSets.Clone(), TCollection(Of CompoundInterestValueSet))
            Copy = CType(Clone(Copy), CompoundInterest)
            Return Copy
        End Function

#End Region

    End Class
End Namespace
