' Builds a worksheet section of simple-interest exercises and exposes its settings in a property
' grid. Problem templates are loaded from a settings file or defaults when the object is built.
' GenerateNewData then pairs random time, principal and rate values with a randomly chosen active
' template to fill ValueSets. CreateExercises, CalculateSolutions and CreateStructure turn those
' value sets into laid-out exercise items, so ValueSets and Items stay index-aligned. Column-width
' fitting, shuffling, XML save/load and cloning all rely on that one-to-one pairing.
Imports System.ComponentModel
Imports System.Drawing
Imports System.Xml
Imports System.Xml.XPath
Imports ZallaLor.MathResourceStudio5.DocData
Imports ZallaLor.MathResourceStudio5.Enumerations
Imports ZallaLor.MathResourceStudio5.MyCollections
Imports ZallaLor.MathResourceStudio5.MyMath
Imports ZallaLor.MathResourceStudio5.Properties
Imports ZallaLor.MathResourceStudio5.Properties.TypeConverters
Imports ZallaLor.MathResourceStudio5.Properties.Editors
Imports ZallaLor.MathResourceStudio5.Items
Imports VisualHint.SmartPropertyGrid

Namespace ConsumerMath
Public Class SimpleInterest
    Inherits ExerciseSet

#Region " Class Scope Declarations "

    ''' <summary>
    ''' One value set per exercise, in the same order as Items; GenerateNewData and ReadElement fill
    ''' it and Shuffle reorders it together with Items.
    ''' </summary>
    Private _valueSets As TCollection(Of SimpleInterestValueSet) = New TCollection(Of SimpleInterestValueSet)
    ''' <summary>
    ''' Holds every template, active or not; LoadTemplates fills it and EditElement1 replaces it, so
    ''' GenerateNewData filters it by Active each time it runs.
    ''' </summary>
    Private _problemTemplates As TCollection(Of SimpleInterestProblemTemplate) = New TCollection(Of SimpleInterestProblemTemplate)

#End Region

#Region " Public Properties "

    Public ReadOnly Property ValueSets As TCollection(Of SimpleInterestValueSet)
        Get
            Return _valueSets
        End Get
    End Property

    Public ReadOnly Property ProblemTemplates As TCollection(Of SimpleInterestProblemTemplate)
        Get
            Return _problemTemplates
        End Get
    End Property

#End Region

#Region " Exposed Properties "


    <TypeConverter(GetType(ConverterQuestionsPerRowLimited2))>
    <Browsable(True)>
    Public Overrides Property ExercisesPerRow As String = "Auto"

    ''' <summary>
    ''' Backing field for the grid row that opens the template editor; it holds no setting of its
    ''' own.
    ''' </summary>
    Private _templateEditor As String = String.Empty

    <TypeConverter(GetType(ConverterGeneric))>
    Public Property TemplateEditor As String
        Get
            Return _templateEditor
        End Get
        Set(value As String)
            ' The incoming value is discarded, so the property always reads back as an empty
            ' string whatever the grid writes.
            value = String.Empty
            _templateEditor = value
        End Set
    End Property

    ''' <summary>
    ''' Validated to 1..999999, but nothing here checks that it is at least PrincipalRangeLow.
    ''' </summary>
    <PropertyValidator(GetType(PropertyValidatorMinMax), 1, 999999)>
    <Browsable(True)>
    Public Property PrincipalRangeHigh As Integer = 999

    <Browsable(True)>
    <PropertyValidator(GetType(PropertyValidatorMinMax), 1, 999999)>
    Public Property PrincipalRangeLow As Integer = 99

    <Browsable(True)>
    <PropertyValueDisplayedAs("Normal", "Balanced")>
    Public Property PrincipalDistribution As DistributionEnumeration = DistributionEnumeration.Balanced

    <PropertyValueDisplayedAs("", "")>
    <Browsable(True)>
    Public Property RoundPrincipal As Boolean

    <PropertyValueDisplayedAs("", "")>
    <Browsable(True)>
    Public Property PrincipalShowCents As Boolean

    <Browsable(True)>
    <PropertyValidator(GetType(PropertyValidatorMinMax), 1, 999)>
    Public Property RateRangeHigh As Integer = 10

    <Browsable(True)>
    <PropertyValidator(GetType(PropertyValidatorMinMax), 1, 999)>
    Public Property RateRangeLow As Integer = 3

    ''' <summary>
    ''' Kept as a string and passed as-is to Utilities.AcquireDecimalMultipliers, which produces the
    ''' per-exercise multiplier that is applied to each rate.
    ''' </summary>
    <Browsable(True)>
    <TypeConverter(GetType(ConverterGeneric))>
    <Editor(GetType(EditorDecimals), GetType(Drawing.Design.UITypeEditor))>
    Public Property RateDecimals As String = CStr(0)

    <Browsable(True)>
    <PropertyValidator(GetType(PropertyValidatorMinMax), 1, 99)>
    Public Property TimeRangeHigh As Integer = 9

    <PropertyValidator(GetType(PropertyValidatorMinMax), 1, 99)>
    <Browsable(True)>
    Public Property TimeRangeLow As Integer = 1


#End Region

#Region " Exposed Methods "


    ''' <summary>
    ''' Builds the grid between GetInitialProperties and GetFinalProperties, so the principal, rate
    ''' and time subcategories sit under the shared generate category. The answer-line and template
    ''' rows are tagged DocumentRefresh, while every range, distribution and rounding row is tagged
    ''' ExerciseSetGenerate.
    ''' </summary>
    Public Overrides Sub GetProperties(propGrid As VisualHint.SmartPropertyGrid.PropertyGrid)
        If propGrid Is Nothing Then Throw New ArgumentNullException("propGrid")
        Dim catGenerate As PropertyEnumerator = Nothing
        Dim catPrincipal As PropertyEnumerator = Nothing
        Dim catRate As PropertyEnumerator = Nothing
        Dim catTime As PropertyEnumerator = Nothing
        Dim rangeDescription As String
        Dim property1 As PropertyEnumerator = Nothing

        catGenerate = GetInitialProperties(propGrid)

        Dim head1 As PropertyEnumerator = propGrid.AppendProperty(catGenerate, 2, "Answer Lines", Me, "AnswerLine", "")
        head1.Property.Feel = propGrid.GetRegisteredFeel("checkbox")
        head1.Property.Value.Look = New PropertyCheckboxLook
        head1.Property.Tag = PropertyTagEnumeration.DocumentRefresh
        head1.Property.Comment = "Determines whether an answer line is provided for each exercise."

        property1 = propGrid.AppendProperty(catGenerate, 12, "Edit Problem Templates", Me, "TemplateEditor", "")
        property1.Property.Feel = propGrid.GetRegisteredFeel("editbutton")
        property1.Property.Tag = PropertyTagEnumeration.DocumentRefresh
        property1.Property.Comment = "Opens the problem templates editor."

        ' Formatted with the current culture, so on an en-US system the upper bound reads
        ' "999,999".
        rangeDescription = "Valid values: " & (1).ToString("N0", System.Globalization.CultureInfo.CurrentCulture) & " to " & (999999).ToString("N0", System.Globalization.CultureInfo.CurrentCulture)

        catPrincipal = propGrid.AppendSubCategory(catGenerate, 1, "Principal")

        property1 = propGrid.AppendProperty(catPrincipal, 1, "Range High", Me, "PrincipalRangeHigh", "")
        property1.Property.Comment = "Sets the high end of the principal value range. " & rangeDescription
        property1.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate

        property1 = propGrid.AppendProperty(catPrincipal, 1, "Range Low", Me, "PrincipalRangeLow", "")
        property1.Property.Comment = "Sets the low end of the principal value range. " & rangeDescription
        property1.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate

        property1 = propGrid.AppendProperty(catPrincipal, 3, "Distribution", Me, "PrincipalDistribution", "")
        property1.Property.Feel = propGrid.GetRegisteredFeel("radiobutton")
        property1.Property.Value.Look = New PropertyRadioButtonLook
        ' Gives the radio list one row height per displayed option; with "Normal" and "Balanced"
        ' the multiplier is 2.
        property1.Property.HeightMultiplier = property1.Property.Value.GetDisplayedValues.Length
        property1.Property.Comment = "Determines whether the principal has a normal or balanced distribution of values across the selected range."
        property1.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate

        property1 = propGrid.AppendProperty(catPrincipal, 2, "Round", Me, "RoundPrincipal", "")
        property1.Property.Feel = propGrid.GetRegisteredFeel("checkbox")
        property1.Property.Value.Look = New PropertyCheckboxLook
        property1.Property.Comment = "Determines whether the principal values are rounded down to highest value. Example: 289 becomes 200."
        property1.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate


        property1 = propGrid.AppendProperty(catPrincipal, 2, "Show Cents", Me, "PrincipalShowCents", "")
        property1.Property.Feel = propGrid.GetRegisteredFeel("checkbox")
        property1.Property.Value.Look = New PropertyCheckboxLook
        property1.Property.Comment = "Determines whether the principal is displayed with cents. Example: 289 becomes 2.89."
        property1.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate

        ' This text is shared by all three rate rows, so it is rebuilt before the rate subcategory
        ' is appended.
        rangeDescription = "Valid values: " & (0).ToString("N0", System.Globalization.CultureInfo.CurrentCulture) & " to " & (999).ToString("N0", System.Globalization.CultureInfo.CurrentCulture)

        catRate = propGrid.AppendSubCategory(catGenerate, 1, "Rate")

        property1 = propGrid.AppendProperty(catRate, 1, "Range High", Me, "RateRangeHigh", "")

        property1.Property.Comment = "Sets the high end of the percent value range. " & rangeDescription
        property1.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate

        property1 = propGrid.AppendProperty(catRate, 1, "Range Low", Me, "RateRangeLow", "")
        property1.Property.Comment = "Sets the low end of the percent value range. " & rangeDescription
        property1.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate

        property1 = propGrid.AppendProperty(catRate, 1, "Decimals", Me, "RateDecimals", "")
        property1.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate
        property1.Property.Comment = "Sets the number of decimal places in the rate value. For a specific percent (e.g., 17.5%), set the high and low range to the same value and set the decimals to the appropiate place."

        rangeDescription = "Valid values: " & (1).ToString("N0", System.Globalization.CultureInfo.CurrentCulture) & " to " & (99).ToString("N0", System.Globalization.CultureInfo.CurrentCulture)

        catTime = propGrid.AppendSubCategory(catGenerate, 1, "Time")

        property1 = propGrid.AppendProperty(catTime, 1, "Range High", Me, "TimeRangeHigh", "")
        property1.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate
        property1.Property.Comment = "Sets the high end of the time value range from which all values in the problems are generated. " & rangeDescription

        property1 = propGrid.AppendProperty(catTime, 1, "Range Low", Me, "TimeRangeLow", "")
        property1.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate
        property1.Property.Comment = "Sets the low end of the time value range from which all values in the problems are generated. " & rangeDescription


        GetFinalProperties(propGrid)
    End Sub


    ''' <summary>
    ''' LoadTemplates runs here, so every new instance reads the template file named in the
    ''' workspace settings before any generation happens.
    ''' </summary>
    Public Sub New()
        MyBase.New()
        ElementName = "ConsumerMath.SimpleInterest"
        Name = "Simple Interest"
        Instructions.Text = "Use simple annual interest to solve the following."
        HasAnswerBank = True
        OkToPrintForLimited = True
        LoadTemplates()
    End Sub


    ''' <summary>
    ''' Falls back to SimpleInterestUtilities.GetDefaultTemplates when the path does not verify, the
    ''' document cannot be read, the file type does not match, or no templates were read. The stored
    ''' path setting is cleared only in the unreadable and mismatched cases.
    ''' </summary>
    Private Sub LoadTemplates()
        Dim filePath As String = FileUtilities.VerifyFilePath(My.Forms.FormWorkspace.AppSettings.TemplatesSimpleInterestFilePath)
        If filePath = String.Empty Then
            _problemTemplates = SimpleInterestUtilities.GetDefaultTemplates()
        Else
            Dim active As Boolean
            Dim solveFor As Integer
            Dim template As SimpleInterestProblemTemplate
            Dim xmlDoc As New XmlDocument
            Dim nav As XPathNavigator
            Dim iterator As XPathNodeIterator
            xmlDoc = XmlUtilities.GetNewXmlDocumentForRead(filePath)
            If xmlDoc Is Nothing Then
                _problemTemplates = SimpleInterestUtilities.GetDefaultTemplates()
                My.Forms.FormWorkspace.AppSettings.TemplatesSimpleInterestFilePath = String.Empty
            Else
                nav = xmlDoc.CreateNavigator
                If Not XmlUtilities.DataFileTypeIsMatch(nav, "SimpleInterestProblemTemplates") Then
                    _problemTemplates = SimpleInterestUtilities.GetDefaultTemplates()
                    My.Forms.FormWorkspace.AppSettings.TemplatesSimpleInterestFilePath = String.Empty
                Else
                    ' Only the first Templates element is used; each of its child elements becomes
                    ' one template.
                    iterator = nav.SelectDescendants("Templates", "http://www.zallalor.com", True)
                    iterator.MoveNext()
                    iterator = iterator.Current.SelectChildren(XPathNodeType.Element)
                    If iterator.Count > 0 Then
                        Do While iterator.MoveNext
                            template = New SimpleInterestProblemTemplate
                            ' Attributes are read by position: the first is parsed as Active, the
                            ' second as SolveFor, and the third is taken as the template text. Any
                            ' value that fails to parse leaves the template's default in place,
                            ' and elements with no attributes are skipped.
                            If iterator.Current.HasAttributes Then
                                iterator.Current.MoveToFirstAttribute()
                                If Boolean.TryParse(iterator.Current.Value, active) Then
                                    template.Active = active
                                End If
                                iterator.Current.MoveToNextAttribute()
                                If Integer.TryParse(iterator.Current.Value, solveFor) Then
                                    template.SolveFor = solveFor
                                End If
                                iterator.Current.MoveToNextAttribute()
                                template.Text = iterator.Current.Value
                                ' Adds to the collection created by the field initializer, so the
                                ' file's templates are the only ones in it unless the defaults
                                ' replace it below.
                                ProblemTemplates.Add(template)
                                ' Moves the navigator back from the attribute to the element so
                                ' that the next MoveNext advances to the following sibling
                                ' template.
                                iterator.Current.MoveToParent()
                            End If
                        Loop
                    End If
                    If ProblemTemplates.Count = 0 Then
                        _problemTemplates = SimpleInterestUtilities.GetDefaultTemplates()
                    End If
                End If
            End If
        End If
    End Sub


    ''' <summary>
    ''' The order matters: values first, then exercise items built from them, then each value set's
    ''' question, then layout, and finally the base generation step.
    ''' </summary>
    Public Overrides Sub ExerciseSetGenerate()
        GenerateNewData()
        CreateExercises()
        CalculateSolutions()
        CreateStructure()
        MyBase.ExerciseSetGenerate()
    End Sub

    ''' <summary>
    ''' After a file is opened, ValueSets already holds what ReadElement loaded, so generation and
    ''' CalculateSolutions are skipped and only items and layout are rebuilt.
    ''' </summary>
    Public Overrides Sub SetupAfterOpen(ByVal width As Integer)
        CreateExercises()
        CreateStructure()
        RefreshStructure()
        MyBase.SetupAfterOpen(width)
    End Sub

    Public Overrides Sub Refresh()
        MyBase.Refresh()
        RefreshStructure()
    End Sub


    Public Overrides Sub ExerciseSetUpdate()
        MyBase.ExerciseSetUpdate()
    End Sub

    ''' <summary>
    ''' Draws NumberOfExercises values for each of time, principal and rate. Time and rate always
    ''' use a normal distribution, while principal uses the chosen distribution.
    ''' </summary>
    Public Overrides Sub GenerateNewData()
        Dim activeTemplates As TCollection(Of SimpleInterestProblemTemplate)
        Dim valueSet As SimpleInterestValueSet = Nothing
        Dim decimalMultipliers As Decimal()
        Dim time As Integer()
        Dim principal As Integer()
        Dim rate As Integer()
        Dim indexTemplate As Integer
        activeTemplates = New TCollection(Of SimpleInterestProblemTemplate)
        For Each template As SimpleInterestProblemTemplate In ProblemTemplates
            If template.Active Then
                activeTemplates.Add(DirectCast(template.Clone, SimpleInterestProblemTemplate))
            End If
        Next
        'safety check in case user has made all inactive
        If activeTemplates.Count = 0 Then
            activeTemplates.Add(SimpleInterestUtilities.GetSafetyProblemTemplate)
        End If
        ' acquire the values 
        time = Utilities.AcquireGeneratedValueArray(TimeRangeLow, TimeRangeHigh, DistributionEnumeration.Normal, NumberOfExercises)
        principal = Utilities.AcquireGeneratedValueArray(PrincipalRangeLow, PrincipalRangeHigh, PrincipalDistribution, NumberOfExercises)
        rate = Utilities.AcquireGeneratedValueArray(RateRangeLow, RateRangeHigh, DistributionEnumeration.Normal, NumberOfExercises)

        Dim activeProblemTemplates As New TCollection(Of SimpleInterestProblemTemplate)

        ' Works on clones of the active templates, so the picks below cannot alter the stored
        ' templates.
        For Each problemTemplate As SimpleInterestProblemTemplate In ProblemTemplates
            If problemTemplate.Active = True Then
                activeProblemTemplates.Add(DirectCast(problemTemplate.Clone, SimpleInterestProblemTemplate))
            End If
        Next

        'if none of the major template types is checked, then add the first one
        If activeProblemTemplates.Count = 0 Then
            ' When every template is inactive, the first stored template is used, which requires
            ' ProblemTemplates to hold at least one entry.
            activeProblemTemplates.Add(DirectCast(ProblemTemplates(0).Clone, SimpleInterestProblemTemplate))
        End If


        'Create the value set ranges
        decimalMultipliers = Utilities.AcquireDecimalMultipliers(RateDecimals, NumberOfExercises)

        'now loop through the value sets generating each one 
        ValueSets.Clear()
        ' Resets the counter so that ShowDuplicates reflects only this run.
        DuplicateCount = 0
        For exerciseIndex As Integer = 0 To NumberOfExercises - 1
            ' Makes up to 101 attempts per exercise. Only the template pick changes between
            ' attempts, because time, principal and rate come from the same array slot each time.
            For lpCounter As Integer = 0 To 100
                valueSet = New SimpleInterestValueSet
                indexTemplate = MyRandom.Next(0, activeProblemTemplates.Count)
                valueSet.ProblemTemplate = activeProblemTemplates(indexTemplate).Text
                valueSet.SolveFor = activeProblemTemplates(indexTemplate).SolveFor
                valueSet.Time = time(exerciseIndex)
                valueSet.Principal = principal(exerciseIndex)
                ' Rounding happens before the cents conversion, so with both options on the
                ' rounded whole value is what gets scaled down.
                If RoundPrincipal Then
                    'round down to highest value
                    valueSet.Principal = Utilities.RoundToHighestValue(CLng(valueSet.Principal))
                End If
                If PrincipalShowCents = True Then
                    ' Turns the generated integer into dollars and cents, for example 289 * 0.01 =
                    ' 2.89.
                    valueSet.Principal = CDec(valueSet.Principal * 0.01)
                End If
                valueSet.PrincipalShowCents = PrincipalShowCents
                valueSet.Rate = rate(exerciseIndex) * decimalMultipliers(exerciseIndex)
                If IsDuplicate(valueSet) = False Then
                    'not a duplicate add it
                    ValueSets.Add(valueSet)
                    Exit For
                Else
                    ' On the 101st attempt the value set is kept even though it repeats an earlier
                    ' one, and the repeat is counted in DuplicateCount.
                    If lpCounter = 100 Then
                        'last iteration, so add duplicate
                        ValueSets.Add(valueSet)
                        DuplicateCount += 1
                    End If
                End If
            Next
        Next

        'activate button if there are any duplicates
        If DuplicateCount > 0 Then
            ShowDuplicates = True
        End If

    End Sub

    ''' <summary>
    ''' Two value sets count as equal only when template text, time, principal and rate all match;
    ''' SolveFor is not compared. The check scans the whole list, so its cost grows with each
    ''' exercise already added.
    ''' </summary>
    Private Function IsDuplicate(ByVal valueSet As SimpleInterestValueSet) As Boolean
        For lpCounter As Integer = 0 To ValueSets.Count - 1
            'Only check for duplicates when the problem is the same type
            If ValueSets(lpCounter).ProblemTemplate = valueSet.ProblemTemplate And (ValueSets(lpCounter).Time = valueSet.Time And ValueSets(lpCounter).Principal = valueSet.Principal And ValueSets(lpCounter).Rate = valueSet.Rate) Then
                Return True
            End If
        Next
        Return False
    End Function

    ''' <summary>
    ''' Each value set builds its own question text and answer. This runs after CreateExercises
    ''' during generation.
    ''' </summary>
    Public Sub CalculateSolutions()
        For lpCounter As Integer = 0 To ValueSets.Count - 1
            ValueSets(lpCounter).CreateQuestion()
        Next
    End Sub


    ''' <summary>
    ''' Rebuilds Items from scratch, one exercise per value set at the same index.
    ''' </summary>
    Public Sub CreateExercises()
        Dim exercise As SimpleInterestExercise
        Items.Clear()
        For lpCounter As Integer = 0 To ValueSets.Count - 1
            exercise = New SimpleInterestExercise(ValueSets(lpCounter))
            'note this index is not so that user can move the whole exercise around but it allows
            'for reset with color, appearance changes they make to individual variables
            exercise.ExerciseIndex = lpCounter
            Items.Add(exercise)
        Next
    End Sub


    ''' <summary>
    ''' Asks each item to build its own structure; it assumes CreateExercises has already filled
    ''' Items.
    ''' </summary>
    Public Sub CreateStructure()
        For Each exerciseItem As Exercise In Items
            exerciseItem.CreateStructure()
        Next
    End Sub

    ''' <summary>
    ''' Applies fonts and colours first and then recalculates positions, so dimensions are measured
    ''' using the current formatting. The loops cast every item to SimpleInterestExercise.
    ''' </summary>
    Public Sub RefreshStructure()
        For Each exercise As SimpleInterestExercise In Items
            exercise.RefreshStructureFormat(Appearance.MyFont, Appearance.MyColor, Appearance.MyKeyColor)
            exercise.RefreshExerciseNumber(Numbering.MyFont, Numbering.MyColor)
        Next
        For Each exercise As SimpleInterestExercise In Items
            'adjust all the control left coordinates if WidthRatio is changed (that is the same as columnwidth) 
            exercise.CalculateDimensions()
        Next
    End Sub


    ''' <summary>
    ''' Uses the widest answer label across all exercises so that every question gets the same
    ''' width. For example, with columnWidth 300 and a widest label of 60, two or more columns give
    ''' 300-60-4-8 = 228, while one column gives 236.
    ''' </summary>
    Public Overrides Sub AdjustQuestionsToFitColumnWidth(ByVal columnWidth As Integer, ByVal numberOfItemColumns As Integer)
        Dim maxAnswerLabelWidth As Integer
        Dim excludeNumberWidth As Integer
        For Each tempExercise As SimpleInterestExercise In Items
            If tempExercise.AcquireAnswerLabelWidth > maxAnswerLabelWidth Then
                maxAnswerLabelWidth = tempExercise.AcquireAnswerLabelWidth
            End If
        Next
        If numberOfItemColumns > 1 Then
            excludeNumberWidth = columnWidth - maxAnswerLabelWidth - 4 - 8 '4 space between Q and A, 8=2*4, separator margine
        Else
            excludeNumberWidth = columnWidth - maxAnswerLabelWidth - 4  '4 space between Q and A
        End If

        For Each exercise As SimpleInterestExercise In Items
            exercise.ReCalculateDimensions(excludeNumberWidth)
        Next
        ' Runs after the dimensions are recalculated, so the answer lines take the current label
        ' widths.
        SetAnswerLines()
    End Sub

    ''' <summary>
    ''' Gives every exercise the same answer-line width, the widest label among them, so the lines
    ''' align, and shows or hides each line according to AnswerLine.
    ''' </summary>
    Public Sub SetAnswerLines()
        Dim exercise As SimpleInterestExercise
        Dim answerLabelWidth As Integer
        Dim maxAnswerLabelWidth As Integer
        For Each tempExercise As SimpleInterestExercise In Items
            answerLabelWidth = tempExercise.AcquireAnswerLabelWidth
            If answerLabelWidth > maxAnswerLabelWidth Then
                maxAnswerLabelWidth = answerLabelWidth
            End If
        Next
        For Each exercise In Items
            exercise.AnswerLineWidth = maxAnswerLabelWidth
            exercise.SetAnswerLineVisibility(Me.AnswerLine)
        Next
    End Sub

#End Region

#Region " Private Methods "


    ''' <summary>
    ''' Both lists are rebuilt from one scrambled index order, so each value set stays paired with
    ''' its exercise at the same new position. The clones are made into temporary collections before
    ''' either list is cleared.
    ''' </summary>
    Public Overrides Sub Shuffle()
        Dim temp1 As New TCollection(Of SimpleInterestValueSet)
        Dim temp2 As New ItemCollection
        Dim orderArray As TCollection(Of Integer)
        orderArray = Utilities.GetScrambledIntegers(ValueSets.Count)
        For lpCounter As Integer = 0 To ValueSets.Count - 1
            temp1.Add(DirectCast(ValueSets(orderArray(lpCounter)).Clone(), SimpleInterestValueSet))
            temp2.Add(DirectCast(Items(orderArray(lpCounter)).Clone(), Exercise))
        Next
        ValueSets.Clear()
        Items.Clear()
        For Each valueSet As SimpleInterestValueSet In temp1
            ValueSets.Add(DirectCast(valueSet.Clone(), SimpleInterestValueSet))
        Next
        For Each tempExercise As Exercise In temp2
            Items.Add(DirectCast(tempExercise.Clone(), Exercise))
        Next
    End Sub


    ''' <summary>
    ''' Writes the General properties and the base content, then a ValueSets wrapper with one child
    ''' per value set, closing both elements. ReadElement expects this same layout.
    ''' </summary>
    Public Overrides Function WriteElement(ByVal writer As XmlTextWriter) As XmlTextWriter
        If writer Is Nothing Then Throw New ArgumentNullException("writer")
        writer.WriteStartElement(Me.ElementName, "http://www.worksheets.example")
        writer = XmlUtilities.WriteProperties(writer, Me, "General")
        writer = MyBase.WriteElement(writer)
        writer.WriteStartElement("ValueSets", "http://www.worksheets.example") '5.0
        For Each valueSet As SimpleInterestValueSet In ValueSets
            writer = valueSet.WriteXml(writer)
        Next
        writer.WriteEndElement() '5.0
        writer.WriteEndElement() '5.0  Me.ElementName
        Return writer
    End Function

    ''' <summary>
    ''' Saves only settings; unlike WriteElement, it writes no value sets.
    ''' </summary>
    Public Overrides Function WriteOptions(ByVal writer As XmlTextWriter) As XmlTextWriter
        If writer Is Nothing Then Throw New ArgumentNullException("writer")
        writer = XmlUtilities.WriteProperties(writer, Me, "General")
        writer = MyBase.WriteOptions(writer)
        Return writer
    End Function

    ''' <summary>
    ''' Mirrors WriteElement: properties, then base content, then the children of the first
    ''' ValueSets element. Each child's own element children are handed to a new
    ''' SimpleInterestValueSet. Items are not rebuilt here; SetupAfterOpen does that afterwards.
    ''' </summary>
    Public Overrides Sub ReadElement(ByVal iterator As System.Xml.XPath.XPathNodeIterator)
        If iterator Is Nothing Then Exit Sub
        Dim valueIterator As XPathNodeIterator

        XmlUtilities.ReadProperties(iterator, Me, "General")
        MyBase.ReadElement(iterator)
        valueIterator = iterator.Current.SelectDescendants("ValueSets", "http://www.worksheets.example", True)
        valueIterator.MoveNext()
        valueIterator = valueIterator.Current.SelectChildren(XPathNodeType.Element)
        If valueIterator.Count > 0 Then
            Dim valueSet As SimpleInterestValueSet
            Do While valueIterator.MoveNext
                valueSet = New SimpleInterestValueSet
                valueSet.ReadXml(valueIterator.Current.SelectChildren(XPathNodeType.Element))
                ValueSets.Add(valueSet)
            Loop
        End If
    End Sub

    ''' <summary>
    ''' Restores only the settings written by WriteOptions.
    ''' </summary>
    Public Overrides Sub ReadOptions(ByVal iterator As XPathNodeIterator)
        If iterator Is Nothing Then Exit Sub
        XmlUtilities.ReadProperties(iterator, Me, "General")
        MyBase.ReadOptions(iterator)
    End Sub

    ''' <summary>
    ''' Returns True only when the item is a SimpleInterestExercise and its edit is confirmed, and
    ''' in that case it replaces that exercise's answer-bank entry at ExerciseIndex. Every other
    ''' path falls through to the function's default of False.
    ''' </summary>
    Public Overrides Function EditItem(ByVal item As Item) As Boolean
        If item IsNot Nothing Then
            If item.ItemType = ItemTypeEnumeration.Exercise Then
                Dim exercise As SimpleInterestExercise = TryCast(item, SimpleInterestExercise)
                If exercise IsNot Nothing Then
                    If exercise.Edit() Then
                        AnswerBank.ChangeAnswerBank(exercise.ExerciseIndex, exercise.AcquireFormattedSolution)
                        Return True
                    End If
                End If
            End If
        End If
    End Function

#End Region
    ''' <summary>
    ''' The editor works on a clone, so cancelling leaves the stored templates untouched. On OK the
    ''' edited templates are cloned in and the whole set is regenerated at once; otherwise the
    ''' function returns False by default.
    ''' </summary>
    Public Overrides Function EditElement1() As Boolean
        Using dlg As New SimpleInterestTemplateEditor(DirectCast(ProblemTemplates.Clone, TCollection(Of SimpleInterestProblemTemplate)))
        Dim dlgResult As DialogResult
        dlgResult = dlg.ShowDialog
        If dlgResult = DialogResult.OK Then
            _problemTemplates = DirectCast(dlg.ProblemTemplates.Clone, TCollection(Of SimpleInterestProblemTemplate))
            Me.ExerciseSetGenerate()
            Return True
        End If
        End Using
    End Function

    ''' <summary>
    ''' MemberwiseClone copies the fields, and then the value-set collection is replaced with its
    ''' own clone so the two objects do not share value sets. This method does not replace
    ''' _problemTemplates, and the final step passes the copy through the overload Clone(newObject).
    ''' </summary>
    Public Overrides Function Clone() As Object
        Dim newObject As SimpleInterest
        newObject = DirectCast(Me.MemberwiseClone, SimpleInterest)
        newObject._valueSets = DirectCast(Me.ValueSets.Clone, TCollection(Of SimpleInterestValueSet))
        newObject = DirectCast(Me.Clone(newObject), SimpleInterest)
        Return newObject
    End Function

End Class
End Namespace
