' Builds a worksheet section of subtraction word problems, where each problem pairs a randomly
' chosen template text with two random numbers, an object and two names. Templates are read from
' an XML data file at construction, with built-in defaults as the fallback, and names and objects
' come from shared loaders. GenerateNewData fills ValueSets, CreateExercises turns each value set
' into an exercise in Items at the same position, and the structure and dimension calls then lay
' those exercises out. ValueSets and Items must stay index-aligned, which Shuffle preserves by
' applying one permutation to both. The value sets are what get written to and read back from the
' document XML.
Imports System.IO
Imports System.ComponentModel
Imports System.Drawing.Drawing2D
Imports System.Xml
Imports ZallaLor.MathResourceStudio5.DocData
Imports ZallaLor.MathResourceStudio5.MyCollections
Imports ZallaLor.MathResourceStudio5.MyMath
Imports VisualHint.SmartPropertyGrid
Imports ZallaLor.MathResourceStudio5.Items
Imports ZallaLor.MathResourceStudio5.Properties.TypeConverters
Imports ZallaLor.MathResourceStudio5.Enumerations

Namespace WordProblems
Public Class ProblemsSubtraction
	Inherits ExerciseSet 'and implements ICloneable

	''' <summary>
	''' Holds one value set per generated exercise; each entry's index matches the exercise at the
	''' same index in Items and that exercise's ExerciseIndex.
	''' </summary>
	Private _valueSets As New MyCollections.TCollection(Of ProblemsSubtractionValueSet)
	''' <summary>
	''' Holds all templates, active or not; only active ones are drawn from during generation, and
	''' the whole collection is replaced after the template editor is accepted.
	''' </summary>
	Private _problemTemplates As New MyCollections.TCollection(Of ProblemTemplate)
	''' <summary>
	''' Replaced in the constructor by the loaded objects and after the objects editor;
	''' GenerateNewData adds a fallback object directly to this collection when it is empty.
	''' </summary>
	Private _problemObjects As New MyCollections.TCollection(Of ProblemObject)
	Private _problemNames As New MyCollections.TCollection(Of ProblemName)

	''' <summary>
	''' Backing value for a grid edit button; the setter always stores an empty string, so the
	''' property carries no data and only serves as the hook for the editor row.
	''' </summary>
	Private _templateEditor As String = String.Empty
	Private _exercisesPerRow As String = "Auto"
	Private _objectsEditor As String = String.Empty
	Private _namesEditor As String = String.Empty
	''' <summary>
	''' The default minuend range is 2 to 9, and the subtrahend defaults to the same range.
	''' </summary>
	Private _firstValueRangeHigh As Integer = 9
	Private _firstValueRangeLow As Integer = 2
	Private _secondValueRangeHigh As Integer = 9
	Private _secondValueRangeLow As Integer = 2
	Private _numberFormat As NumberFormatType = NumberFormatType.NumbersLessThanTenAsWords

#Region "Properties"
	Public ReadOnly Property ValueSets() As MyCollections.TCollection(Of ProblemsSubtractionValueSet)
		Get
			Return _valueSets
		End Get
	End Property
	Public ReadOnly Property ProblemTemplates() As MyCollections.TCollection(Of ProblemTemplate)
		Get
			Return _problemTemplates
		End Get
	End Property
	Public ReadOnly Property ProblemObjects() As MyCollections.TCollection(Of ProblemObject)
		Get
			Return _problemObjects
		End Get
	End Property
	Public ReadOnly Property ProblemNames() As MyCollections.TCollection(Of ProblemName)
		Get
			Return _problemNames
		End Get
	End Property

	<TypeConverter(GetType(ConverterGeneric))> Public Property TemplateEditor() As String
		Get
			Return _templateEditor
		End Get
		Set(ByVal Value As String)
			Value = String.Empty
			_templateEditor = Value
		End Set
	End Property
	<Browsable(True), _
   TypeConverter(GetType(ConverterQuestionsPerRowLimited2))> Public Overrides Property ExercisesPerRow() As String
		Get
			Return _exercisesPerRow
		End Get
		Set(ByVal Value As String)
			_exercisesPerRow = Value
		End Set
	End Property
	<TypeConverter(GetType(ConverterGeneric))> Public Property ObjectsEditor() As String
		Get
			Return _objectsEditor
		End Get
		Set(ByVal Value As String)
			Value = String.Empty
			_objectsEditor = Value
		End Set
	End Property
	<TypeConverter(GetType(ConverterGeneric))> Public Property NamesEditor() As String
		Get
			Return _namesEditor
		End Get
		Set(ByVal Value As String)
			Value = String.Empty
			_namesEditor = Value
		End Set
	End Property
	''' <summary>
	''' The grid validator limits each bound to 1 through 9999, but a low bound above the high bound
	''' is accepted here and left to the generation code.
	''' </summary>
	<Browsable(True), _
   PropertyValidator(GetType(VisualHint.SmartPropertyGrid.PropertyValidatorMinMax), 1, 9999)> _
 Public Property FirstValueRangeHigh() As Integer
		Get
			Return _firstValueRangeHigh
		End Get
		Set(ByVal Value As Integer)
			_firstValueRangeHigh = Value
		End Set
	End Property
	<Browsable(True), _
   PropertyValidator(GetType(VisualHint.SmartPropertyGrid.PropertyValidatorMinMax), 1, 9999)> _
 Public Property FirstValueRangeLow() As Integer
		Get
			Return _firstValueRangeLow
		End Get
		Set(ByVal Value As Integer)
			_firstValueRangeLow = Value
		End Set
	End Property
	<Browsable(True), _
   PropertyValidator(GetType(VisualHint.SmartPropertyGrid.PropertyValidatorMinMax), 1, 9999)> _
 Public Property SecondValueRangeHigh() As Integer
		Get
			Return _secondValueRangeHigh
		End Get
		Set(ByVal Value As Integer)
			_secondValueRangeHigh = Value
		End Set
	End Property
	<Browsable(True), _
   PropertyValidator(GetType(VisualHint.SmartPropertyGrid.PropertyValidatorMinMax), 1, 9999)> _
 Public Property SecondValueRangeLow() As Integer
		Get
			Return _secondValueRangeLow
		End Get
		Set(ByVal Value As Integer)
			_secondValueRangeLow = Value
		End Set
	End Property
	''' <summary>
	''' The four display strings label the radio buttons the grid shows for the NumberFormatType
	''' values.
	''' </summary>
	<Browsable(True), _
PropertyValueDisplayedAs("All Numbers as Numerals", _
  "Numbers Less than Ten as Words", _
  "Numbers to Twenty as Words", _
  "All Numbers as Words")> _
Public Property NumberFormat() As NumberFormatType
		Get
			Return _numberFormat
		End Get
		Set(ByVal Value As NumberFormatType)
			_numberFormat = Value
		End Set
	End Property

#End Region

	''' <summary>
	''' Adds this set's own rows between the shared initial and final rows. Rows tagged
	''' DocumentRefresh only need a redraw, while NumberFormat and the four range bounds are tagged
	''' ExerciseSetGenerate because changing them requires new random value sets.
	''' </summary>
	Public Overrides Sub GetProperties(ByVal propGrid As VisualHint.SmartPropertyGrid.PropertyGrid)
		If propGrid Is Nothing Then Throw New System.ArgumentNullException("propGrid")
		Dim enm, enmSub As PropertyEnumerator
		enm = GetInitialProperties(propGrid)

		enmSub = propGrid.AppendProperty(enm, 2, "Answer Lines", Me, "AnswerLine", "")
		enmSub.Property.Feel = propGrid.GetRegisteredFeel("checkbox")
		enmSub.Property.Value.Look = New PropertyCheckboxLook
		enmSub.Property.Tag = PropertyTagEnumeration.DocumentRefresh
		enmSub.Property.Comment = "Determines whether an answer line is provided for each exercise."

		enmSub = propGrid.AppendProperty(enm, 12, "Edit Problem Templates", Me, "TemplateEditor", "")
		enmSub.Property.Feel = propGrid.GetRegisteredFeel("editbutton")
		enmSub.Property.Tag = PropertyTagEnumeration.DocumentRefresh
		enmSub.Property.Comment = "Opens the problem templates editor."

		enmSub = propGrid.AppendProperty(enm, 13, "Edit Problem Objects", Me, "ObjectsEditor", "")
		enmSub.Property.Feel = propGrid.GetRegisteredFeel("editbutton")
		enmSub.Property.Tag = PropertyTagEnumeration.DocumentRefresh
		enmSub.Property.Comment = "Opens the problem objects editor."

		enmSub = propGrid.AppendProperty(enm, 14, "Edit Problem Names", Me, "NamesEditor", "")
		enmSub.Property.Feel = propGrid.GetRegisteredFeel("editbutton")
		enmSub.Property.Tag = PropertyTagEnumeration.DocumentRefresh
		enmSub.Property.Comment = "Opens the problem names editor."

		enmSub = propGrid.AppendProperty(enm, 3, "Number Format", Me, "NumberFormat", "")
		enmSub.Property.Feel = propGrid.GetRegisteredFeel("radiobutton")
		enmSub.Property.Value.Look = New PropertyRadioButtonLook
		' Gives the row one line of height per displayed choice, four here, so every radio button
		' is visible.
		enmSub.Property.HeightMultiplier = enmSub.Property.Value.GetDisplayedValues.Length
		enmSub.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate
		enmSub.Property.Comment = "Sets the formatting for numbers in the problems."

		' Minuend and subtrahend bounds sit in separate subcategories, each with High and Low rows
		' bound to the First and Second range properties respectively.
		enmSub = propGrid.AppendSubCategory(enm, 1, "Minuend")
		Dim enmMin As VisualHint.SmartPropertyGrid.PropertyEnumerator
		enmMin = propGrid.AppendProperty(enmSub, 1, "Range High", Me, "FirstValueRangeHigh", "")
		enmMin.Property.Comment = "Sets the high end of the value range. Valid values: 1 to 9999."
		enmMin.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate
		enmMin = propGrid.AppendProperty(enmSub, 1, "Range Low", Me, "FirstValueRangeLow", "")
		enmMin.Property.Comment = "Sets the low end of the value range. Valid values: 1 to 9999."
		enmMin.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate

		enmSub = propGrid.AppendSubCategory(enm, 1, "Subtrahend")
		enmMin = propGrid.AppendProperty(enmSub, 1, "Range High", Me, "SecondValueRangeHigh", "")
		enmMin.Property.Comment = "Sets the high end of the value range. Valid values: 1 to 9999."
		enmMin.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate
		enmMin = propGrid.AppendProperty(enmSub, 1, "Range Low", Me, "SecondValueRangeLow", "")
		enmMin.Property.Comment = "Sets the low end of the value range. Valid values: 1 to 9999."
		enmMin.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate

		GetFinalProperties(propGrid)
	End Sub

	''' <summary>
	''' ElementName is the XML element name that WriteElement writes. Names fall back to the
	''' defaults when the loader returns Nothing, while an empty objects list is only patched at
	''' generation time.
	''' </summary>
	Public Sub New()
		ElementName = "WordProblems.ProblemsSubtraction"
		Name = "Word Problems - Subtraction"
		Instructions.Text = "Solve."
		HasAnswerBank = True
		LoadTemplates()
		_problemObjects = ProblemUtilities.LoadObjects()
		_problemNames = ProblemUtilities.LoadNames(FormWorkspace.AppSettings.ProblemNamesFilePath)
		If _problemNames Is Nothing Then _problemNames = ProblemUtilities.GetDefaultNames()
	End Sub

#Region " File Reading"
	''' <summary>
	''' Fills the templates from the file named in app settings. On any failure (path not verified,
	''' document not loaded, wrong data-file type, or no template elements) it uses the default
	''' templates and clears the stored path, so later constructions skip that file.
	''' </summary>
	Private Sub LoadTemplates()
		Dim filePath As String = FileUtilities.VerifyFilePath(FormWorkspace.AppSettings.TemplatesSubtractionFilePath)
		If filePath = String.Empty Then
			_problemTemplates = ProblemsSubtractionUtilities.GetDefaultTemplates()
		Else
			Dim xmlDoc As New XmlDocument
			xmlDoc = XmlUtilities.GetNewXmlDocumentForRead(filePath)
			If xmlDoc Is Nothing Then
				_problemTemplates = ProblemsSubtractionUtilities.GetDefaultTemplates()
				FormWorkspace.AppSettings.TemplatesSubtractionFilePath = String.Empty
				Exit Sub
			End If
			Dim domNav As XPath.XPathNavigator = xmlDoc.CreateNavigator()
			If XmlUtilities.DataFileTypeIsMatch(domNav, "SubtractionProblemTemplates") = False Then
				_problemTemplates = ProblemsSubtractionUtilities.GetDefaultTemplates()
				FormWorkspace.AppSettings.TemplatesSubtractionFilePath = String.Empty
				Exit Sub
			Else
				Dim iterator As XPath.XPathNodeIterator
				Dim template As ProblemTemplate
				' Takes the first Templates element in the namespace; each of its child elements
				' is one template.
				iterator = domNav.SelectDescendants("Templates", "http://www.zallalor.com", True)
				iterator.MoveNext()
				iterator = iterator.Current.SelectChildren(XPath.XPathNodeType.Element)
				If iterator.Count <> 0 Then
					Dim b As Boolean
					While iterator.MoveNext
						template = New ProblemTemplate
						' Attributes are read by position, not by name: the first is parsed as the
						' Active flag and the second becomes the template text. If the first does
						' not parse as a Boolean, Active keeps the value a new ProblemTemplate
						' starts with.
						iterator.Current.MoveToFirstAttribute()
						If Boolean.TryParse(iterator.Current.Value, b) Then template.Active = b
						iterator.Current.MoveToNextAttribute()
						template.Text = iterator.Current.Value
						ProblemTemplates.Add(template)
						' Moves the navigator back from the attribute to its element so the
						' iterator continues over the sibling template elements.
						iterator.Current.MoveToParent()
					End While
				End If
				If ProblemTemplates.Count = 0 Then
					'The file was not recognized, use default templates
					_problemTemplates = ProblemsSubtractionUtilities.GetDefaultTemplates()
					FormWorkspace.AppSettings.TemplatesSubtractionFilePath = String.Empty
				End If
			End If
		End If
	End Sub
#End Region

#Region " Exercise Set Specific"
	''' <summary>
	''' Order matters: new value sets must exist before exercises are built from them, and exercises
	''' must exist before their structure is created.
	''' </summary>
	Public Overrides Sub ExerciseSetGenerate()
		GenerateNewData()
		CreateExercises()
		CreateStructure()
		MyBase.ExerciseSetGenerate()
	End Sub
	''' <summary>
	''' Skips GenerateNewData because ValueSets was already filled by ReadElement; exercises are
	''' rebuilt from the stored value sets and then formatted.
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
	''' Rebuilds ValueSets with one entry per exercise from the current ranges, active templates,
	''' objects and active names. Each problem gets up to 501 draws to avoid repeating an earlier
	''' template-and-values combination; if the last draw is still a repeat it is kept and counted
	''' in DuplicateCount.
	''' </summary>
	Public Overrides Sub GenerateNewData()
		Dim firstValueLow, firstValueHigh As Integer
		Dim secondValueLow, secondValueHigh As Integer
		Dim problemNameIndex1, problemNameIndex2, problemObjectIndex, problemTemplateIndex As Integer

		firstValueLow = FirstValueRangeLow
		firstValueHigh = FirstValueRangeHigh
		secondValueLow = SecondValueRangeLow
		secondValueHigh = SecondValueRangeHigh

		'in case they mixed high and low up
		firstValueLow = Utilities.CheckMinValue(firstValueLow, firstValueHigh)
		secondValueLow = Utilities.CheckMinValue(secondValueLow, secondValueHigh)

		'gets rid of inactive problem templates/names/objects just once: faster, less ram
		Dim activeTemplates As New MyCollections.TCollection(Of ProblemTemplate)
		For Each template As ProblemTemplate In ProblemTemplates
			If template.Active Then activeTemplates.Add(CType(template.Clone, ProblemTemplate))
		Next
		' If every template is inactive, one fallback template is used for this run only and the
		' stored templates are unchanged. An empty objects list instead gets its fallback added to
		' ProblemObjects itself, so it stays there.
		If activeTemplates.Count = 0 Then activeTemplates.Add(ProblemsSubtractionUtilities.GetSafetyProblemTemplate)
		If ProblemObjects.Count = 0 Then ProblemObjects.Add(ProblemUtilities.GetSafetyProblemObject)
		Dim activeNames As New MyCollections.TCollection(Of ProblemName)
		For Each nameEntry As ProblemName In ProblemNames
			If nameEntry.Active Then activeNames.Add(CType(nameEntry.Clone, ProblemName))
		Next
		' Each problem needs two name slots; with fewer than two active names, two fallback names
		' are appended, so a single active name leaves three candidates.
		If activeNames.Count < 2 Then
			activeNames.Add(ProblemUtilities.GetSafetyProblemName1)
			activeNames.Add(ProblemUtilities.GetSafetyProblemName2)
		End If

		DuplicateCount = 0
		' Cleared first so IsDuplicate compares only against problems from this run.
		ValueSets.Clear()
		Dim index, localcounter, counter2 As Integer
		For index = 0 To NumberOfExercises - 1

			Dim valueSet As New ProblemsSubtractionValueSet
			valueSet.NumberFormat = NumberFormat
			' The template is picked once per problem, before the retry loop, so all retries share
			' it and only the numbers change.
			problemTemplateIndex = MyRandom.Next(0, activeTemplates.Count)
			valueSet.ProblemTemplate = activeTemplates.Item(problemTemplateIndex).Text

			'keeps the subtrahend from being larger than the minuend
			Dim largeNum As Integer
			Dim smallLow As Integer

			'up to 500 tries to find a value set that is not a duplicate
			For localcounter = 0 To 500
				' The + 1 makes the range high reachable when Next treats its upper bound as
				' exclusive. With the default ranges 2 to 9, Value1 = 5 passes the test (9 > 5),
				' so Value2 is capped at 5; Value1 = 9 fails it, and Value2 is drawn from the
				' subtrahend range up to 9, which is still no more than Value1.
				valueSet.Value1 = MyRandom.Next(firstValueLow, firstValueHigh + 1)
				If secondValueHigh > valueSet.Value1 Then
					largeNum = valueSet.Value1
					smallLow = NumberSet.CheckMinValue(secondValueLow, largeNum)
				Else
					smallLow = secondValueLow
					largeNum = secondValueHigh
				End If
				valueSet.Value2 = MyRandom.Next(smallLow, largeNum + 1)

				'do not use valueset that matches one before it
				If IsDuplicate(valueSet) = False Then

					' Objects and names are picked only after the values are accepted, so they
					' play no part in the duplicate test.
					valueSet.Result = valueSet.Value1 - valueSet.Value2

					problemObjectIndex = MyRandom.Next(0, ProblemObjects.Count)
					valueSet.SingularObject = ProblemObjects.Item(problemObjectIndex).Singular
					valueSet.PluralObject = ProblemObjects.Item(problemObjectIndex).Plural

					problemNameIndex1 = MyRandom.Next(0, activeNames.Count)
					valueSet.Name1 = activeNames.Item(problemNameIndex1).Name
					'can not equal name1
					For counter2 = 0 To 50
						problemNameIndex2 = MyRandom.Next(0, activeNames.Count)
						valueSet.Name2 = activeNames.Item(problemNameIndex2).Name
						If valueSet.Name2 <> valueSet.Name1 Then Exit For
					Next

					ValueSets.Add(valueSet)
					Exit For
				Else
					' On the final attempt a repeated value set is accepted anyway, with the same
					' object and name picks as above, so every exercise index still gets exactly
					' one entry.
					If localcounter = 500 Then
						valueSet.Result = valueSet.Value1 - valueSet.Value2

						problemObjectIndex = MyRandom.Next(0, ProblemObjects.Count)
						valueSet.SingularObject = ProblemObjects.Item(problemObjectIndex).Singular
						valueSet.PluralObject = ProblemObjects.Item(problemObjectIndex).Plural

						problemNameIndex1 = MyRandom.Next(0, activeNames.Count)
						valueSet.Name1 = activeNames.Item(problemNameIndex1).Name
						'can not equal name1
						For counter2 = 0 To 50
							problemNameIndex2 = MyRandom.Next(0, activeNames.Count)
							valueSet.Name2 = activeNames.Item(problemNameIndex2).Name
							If valueSet.Name2 <> valueSet.Name1 Then Exit For
						Next

						ValueSets.Add(valueSet)
						DuplicateCount += 1
					End If
				End If
			Next
		Next
		' This method only turns ShowDuplicates on; it does not reset it when a run has no
		' repeats.
		If DuplicateCount > 0 Then ShowDuplicates = True
	End Sub
	''' <summary>
	''' Two value sets count as repeats only when template text, minuend and subtrahend all match;
	''' names and objects are ignored.
	''' </summary>
	Private Function IsDuplicate(ByVal valueSet As ProblemsSubtractionValueSet) As Boolean
		Dim index As Integer
		For index = 0 To ValueSets.Count - 1
			If ValueSets.Item(index).ProblemTemplate = valueSet.ProblemTemplate AndAlso _
			 ValueSets.Item(index).Value1 = valueSet.Value1 AndAlso _
			 ValueSets.Item(index).Value2 = valueSet.Value2 Then
				Return True
			End If
		Next
		Return False
	End Function
	''' <summary>
	''' Compares an earlier set's Name1 with this set's Name2, together with both values; the
	''' template text is not compared.
	''' </summary>
	Private Function IsDuplicateName(ByVal valueSet As ProblemsSubtractionValueSet) As Boolean
		Dim index As Integer
		For index = 0 To ValueSets.Count - 1
			If ValueSets.Item(index).Name1 = valueSet.Name2 AndAlso _
			 ValueSets.Item(index).Value1 = valueSet.Value1 AndAlso _
			 ValueSets.Item(index).Value2 = valueSet.Value2 Then
				Return True
			End If
		Next
		Return False
	End Function
	''' <summary>
	''' Rebuilds Items from scratch, one exercise per value set in the same order. Each value set's
	''' CreateQuestion runs before its exercise is constructed. ExerciseIndex records the position
	''' that EditItem later uses to update the answer bank.
	''' </summary>
	Public Sub CreateExercises()
		Dim index As Integer
		Dim newExercise As ProblemsSubtractionExercise
		Me.Items.Clear()
		For index = 0 To ValueSets.Count - 1
			ValueSets.Item(index).CreateQuestion()
			newExercise = New ProblemsSubtractionExercise(ValueSets.Item(index))
			newExercise.ExerciseIndex = index
			Me.Items.Add(newExercise)
		Next
	End Sub
	''' <summary>
	''' The DirectCast throws if Items holds anything other than an Exercise.
	''' </summary>
	Public Sub CreateStructure()
		Dim currentExercise As Exercise
		For Each currentItem As Item In Items
			currentExercise = DirectCast(currentItem, Exercise)
			currentExercise.CreateStructure()
		Next
	End Sub
	''' <summary>
	''' Fonts, colors and numbering are applied to every exercise in a first pass, and dimensions
	''' are calculated in a second pass once all formatting is set. The typed loop variable expects
	''' Items to hold only ProblemsSubtractionExercise objects, as CreateExercises produces.
	''' </summary>
	Public Sub RefreshStructure()
		For Each subtractionExercise As ProblemsSubtractionExercise In Items
			subtractionExercise.RefreshStructureFormat(Appearance.MyFont, Appearance.MyColor, Appearance.MyKeyColor)
			subtractionExercise.RefreshExerciseNumber(Numbering.MyFont, Numbering.MyColor)
		Next
		For Each subtractionExercise As ProblemsSubtractionExercise In Items
			subtractionExercise.CalculateDimensions()
		Next
	End Sub
	''' <summary>
	''' Gives every exercise the same text width: the column width minus the widest answer label and
	''' a margin. For example, a 300-wide column with a widest label of 40 gives 248 with several
	''' columns (300 - 40 - 4 - 8) and 256 with one column. Answer lines are reset afterwards.
	''' </summary>
	Public Overrides Sub AdjustQuestionsToFitColumnWidth(ByVal columnWidth As Integer, ByVal numberOfItemColumns As Integer)
		Dim itemWidth, proposedWidth As Integer
		For Each subtractionExercise As ProblemsSubtractionExercise In Items
			If subtractionExercise.AcquireAnswerLabelWidth > itemWidth Then
				itemWidth = subtractionExercise.AcquireAnswerLabelWidth
			End If
		Next
		If numberOfItemColumns > 1 Then
			proposedWidth = columnWidth - itemWidth - 4 - 8 'always at least 8 for left/right arrow 1 for bl line
		Else
			proposedWidth = columnWidth - itemWidth - 4 'in this case need at least 4 for arrow and bl line
		End If
		For Each subtractionExercise As ProblemsSubtractionExercise In Items
			subtractionExercise.ReCalculateDimensions(proposedWidth)
		Next
		SetAnswerLines()
	End Sub
	''' <summary>
	''' Makes every answer line as wide as the widest answer label so the lines align, and shows or
	''' hides them according to AnswerLine. With no items the width stays 0.
	''' </summary>
	Public Sub SetAnswerLines()
		Dim width As Integer
		Dim itemWidth As Integer
		For Each subtractionExercise As ProblemsSubtractionExercise In Me.Items
			width = subtractionExercise.AcquireAnswerLabelWidth
			If width > itemWidth Then
				itemWidth = width
			End If
		Next
		For Each subtractionExercise As ProblemsSubtractionExercise In Me.Items
			subtractionExercise.AnswerLineWidth = itemWidth
			subtractionExercise.SetAnswerLineVisibility(AnswerLine)
		Next
	End Sub

	''' <summary>
	''' One scrambled index list is applied to both ValueSets and Items, so each value set stays
	''' paired with its exercise. Clones are gathered in temporary collections before the originals
	''' are cleared, because the originals are read while building them. ExerciseIndex is not
	''' reassigned here.
	''' </summary>
	Public Overrides Sub Shuffle()
		Dim shuffledSets As New MyCollections.TCollection(Of ProblemsSubtractionValueSet)
		Dim itemCol As New ItemCollection
		Dim scrambledArray As TCollection(Of Integer) = Utilities.GetScrambledIntegers(ValueSets.Count)
		Dim index As Integer
		For index = 0 To ValueSets.Count - 1
			shuffledSets.Add(CType(ValueSets.Item(scrambledArray(index)).Clone, ProblemsSubtractionValueSet))
			itemCol.Add(CType(Me.Items.Item(scrambledArray(index)).Clone, Exercise))
		Next
		ValueSets.Clear()
		Me.Items.Clear()
		For Each valueset As ProblemsSubtractionValueSet In shuffledSets
			Me.ValueSets.Add(CType(valueset.Clone, ProblemsSubtractionValueSet))
		Next
		For Each ex As Exercise In itemCol
			Me.Items.Add(CType(ex.Clone, Exercise))
		Next
	End Sub
#End Region

#Region " XML File Writing"
	''' <summary>
	''' Writes this set's own properties, then the base class content, then a ValueSets element with
	''' one child per value set; ReadElement reads them back in the same order.
	''' </summary>
	Public Overrides Function WriteElement(ByVal writer As XmlTextWriter) As XmlTextWriter
		If writer Is Nothing Then Throw New System.ArgumentNullException("writer")
		writer.WriteStartElement(ElementName, "http://www.zallalor.com")
		writer = XmlUtilities.WriteProperties(writer, Me, "General")

		writer = MyBase.WriteElement(writer)

		writer.WriteStartElement("ValueSets", "http://www.zallalor.com")
		For Each valueset As ProblemsSubtractionValueSet In ValueSets
			writer = valueset.WriteXml(writer)
		Next
		writer.WriteEndElement()

		writer.WriteEndElement() 'end "WordProblems.ProblemsSubtraction"
		Return writer
	End Function
	''' <summary>
	''' Writes only settings, not value sets.
	''' </summary>
	Public Overrides Function WriteOptions(ByVal writer As XmlTextWriter) As XmlTextWriter
		If writer Is Nothing Then Throw New System.ArgumentNullException("writer")
		writer = XmlUtilities.WriteProperties(writer, Me, "General")
		writer = MyBase.WriteOptions(writer)
		Return writer
	End Function
#End Region

#Region " XmlFile Reading"
	''' <summary>
	''' Reads properties and base content, then adds one value set per child of the first ValueSets
	''' descendant, passing each child's element children to ReadXml. Entries are appended to
	''' whatever ValueSets already holds; a newly constructed set starts with none.
	''' </summary>
	Public Overrides Sub ReadElement(ByVal iterator As XPath.XPathNodeIterator)
		If iterator Is Nothing Then Exit Sub
		XmlUtilities.ReadProperties(iterator, Me, "General")

		'reading baseclass exerciseSet
		MyBase.ReadElement(iterator)

		'load properties for exerciseset own vars
		Dim Subiterator As XPath.XPathNodeIterator
		Dim valueset As ProblemsSubtractionValueSet
		Subiterator = iterator.Current.SelectDescendants("ValueSets", "http://www.zallalor.com", True)
		Subiterator.MoveNext()
		Subiterator = Subiterator.Current.SelectChildren(XPath.XPathNodeType.Element)
		If Subiterator.Count <> 0 Then
			While Subiterator.MoveNext
				valueset = New ProblemsSubtractionValueSet
				valueset.ReadXml(Subiterator.Current.SelectChildren(XPath.XPathNodeType.Element))
				ValueSets.Add(valueset)
			End While
		End If
	End Sub
	''' <summary>
	''' Reads settings only; value sets are left as they are.
	''' </summary>
	Public Overrides Sub ReadOptions(ByVal iterator As XPath.XPathNodeIterator)
		If iterator Is Nothing Then Exit Sub
		XmlUtilities.ReadProperties(iterator, Me, "General")
		MyBase.ReadOptions(iterator)
	End Sub
#End Region

	''' <summary>
	''' Returns True only when the item is a subtraction exercise and its Edit call returns True. In
	''' that case the answer bank entry at that exercise's ExerciseIndex is replaced with its new
	''' formatted solution.
	''' </summary>
	Public Overrides Function EditItem(ByVal item As Item) As Boolean
		If item Is Nothing Then Return False
		If item.ItemType = ItemTypeEnumeration.Exercise Then
			Dim subtractionExercise As ProblemsSubtractionExercise = TryCast(item, ProblemsSubtractionExercise)
			If subtractionExercise IsNot Nothing Then
				If subtractionExercise.Edit Then
					AnswerBank.ChangeAnswerBank(subtractionExercise.ExerciseIndex, subtractionExercise.AcquireFormattedSolution)
					Return True
				End If
			End If
		End If
		Return False
	End Function
	''' <summary>
	''' The dialog edits a clone, so cancelling leaves the templates untouched. On OK the edited
	''' collection is cloned in and every problem is regenerated, which replaces all existing value
	''' sets. Returning inside Using still disposes the dialog.
	''' </summary>
	Public Overrides Function EditElement1() As Boolean
		Using newTemplateDlg As New ProblemsSubtractionTemplateEditor(CType(ProblemTemplates.Clone, TCollection(Of ProblemTemplate)), NumberFormat)
		Dim result As DialogResult
		result = newTemplateDlg.ShowDialog
		If result = Windows.Forms.DialogResult.OK Then
			_problemTemplates = CType(newTemplateDlg.ProblemTemplates.Clone, TCollection(Of ProblemTemplate))
			ExerciseSetGenerate()
			Return True
		End If
		End Using
		Return False
	End Function
	''' <summary>
	''' Follows the same clone, edit and regenerate pattern as the template editor, applied to the
	''' objects.
	''' </summary>
	Public Overrides Function EditElement2() As Boolean
		Using newObjectDlg As New ProblemObjectsEditor(CType(ProblemObjects.Clone, TCollection(Of ProblemObject)))
		Dim result As DialogResult
		result = newObjectDlg.ShowDialog
		If result = Windows.Forms.DialogResult.OK Then
			_problemObjects = CType(newObjectDlg.ProblemObjects.Clone, TCollection(Of ProblemObject))
			ExerciseSetGenerate()
			Return True
		End If
		End Using
		Return False
	End Function
	''' <summary>
	''' Follows the same pattern for names; regeneration redraws every problem, including its
	''' numbers, not only the names.
	''' </summary>
	Public Overrides Function EditElement3() As Boolean
		Using newNameDlg As New ProblemNamesEditor(CType(ProblemNames.Clone, TCollection(Of ProblemName)))
		Dim result As DialogResult
		result = newNameDlg.ShowDialog
		If result = Windows.Forms.DialogResult.OK Then
			_problemNames = CType(newNameDlg.ProblemNames.Clone, TCollection(Of ProblemName))
			ExerciseSetGenerate()
			Return True
		End If
		End Using
		Return False
	End Function
	''' <summary>
	''' MemberwiseClone copies field references, so ValueSets is replaced with its own clone to keep
	''' the copy's problems independent. At this point the templates, objects and names collections
	''' are still the same instances as the original's. The result is then passed through the
	''' Clone(newSet) overload and returned.
	''' </summary>
	Public Overrides Function Clone() As Object
		Dim newSet As ProblemsSubtraction = CType(MemberwiseClone, ProblemsSubtraction)
		newSet._valueSets = CType(ValueSets.Clone, TCollection(Of ProblemsSubtractionValueSet))
		newSet = CType(Clone(newSet), ProblemsSubtraction)
		Return newSet
	End Function

End Class
End Namespace
