' Generates and stores worksheet exercises that each compare two randomly built fractions, and
' exposes the generation options in a property grid. GenerateNewData fills FractionGroups with one
' two-fraction group per exercise, CreateExercises wraps each group in an exercise item, and
' CreateStructure and RefreshStructure lay those items out. On save the groups are written as XML;
' on open ReadElement rebuilds FractionGroups and SetupAfterOpen builds the items from them
' without generating new data. FractionGroups is the shared state that every later step reads, so
' it must be filled before items are created.
Imports System.ComponentModel
Imports System.Xml
Imports System.Xml.XPath
Imports VisualHint.SmartPropertyGrid

Imports ZallaLor.MathResourceStudio5.MyMath
Imports ZallaLor.MathResourceStudio5.DocData
Imports ZallaLor.MathResourceStudio5.Enumerations
Imports ZallaLor.MathResourceStudio5.Items

Namespace Fractions
Public Class ComparingFractions
	Inherits ExerciseSet

#Region " Ctors "

	Public Sub New()
		ElementName = "Fractions.ComparingFractions"
		Me.Name = "Comparing Fractions"
		Me.Instructions.Text = "Compare the fractions."
		HasAnswerBank = False
	End Sub

#End Region

#Region " Fields "

	''' <summary>
	''' One group per exercise, each holding a left and a right fraction in that order.
	''' </summary>
	Private _fractionGroups As New MyCollections.TCollection(Of FractionGroup)
	''' <summary>
	''' Read as bit flags by GetSelectedIncludeOptions, so several formats can be selected at once.
	''' </summary>
	Private _include As IncludeEnumerations = IncludeEnumerations.Proper
	''' <summary>
	''' Pipe-separated list of candidate denominators, turned into a 200-entry random array in
	''' GenerateNewData.
	''' </summary>
	Private _denominators As String = "3|4|5|6|8"
	Private _commonDenominators As Boolean
	''' <summary>
	''' RangeHigh and RangeLow bound only the whole-number part of mixed numbers.
	''' </summary>
	Private _rangeHigh As Integer = 9
	Private _rangeLow As Integer = 1

#End Region

#Region " Properties "

	Public ReadOnly Property FractionGroups() As MyCollections.TCollection(Of FractionGroup)
		Get
			Return _fractionGroups
		End Get
	End Property

	<Browsable(True)> _
	<PropertyValueDisplayedAs(New String() {"Proper Fractions", "Improper Fractions", "Equivalent Fractions", "Whole Numbers"})> _
	Public Property IncludeOptions() As IncludeEnumerations
		Get
			Return _include
		End Get
		Set(ByVal value As IncludeEnumerations)
			_include = value
		End Set
	End Property

	<Browsable(True)> _
	<TypeConverter(GetType(Properties.TypeConverters.ConverterGeneric))> _
	<Editor(GetType(Properties.Editors.EditorDenominators), GetType(System.Drawing.Design.UITypeEditor))> _
	Public Property Denominators() As String
		Get
			Return _denominators
		End Get
		Set(ByVal value As String)
			_denominators = value
		End Set
	End Property

	<Browsable(True)> _
	<PropertyValueDisplayedAs(New String() {"", ""})> _
	Public Property CommonDenominators() As Boolean
		Get
			Return _commonDenominators
		End Get
		Set(ByVal value As Boolean)
			_commonDenominators = value
		End Set
	End Property

	<Browsable(True)> _
	<PropertyValidator(GetType(PropertyValidatorMinMax), 1, 99)> _
	Public Property RangeHigh() As Integer
		Get
			Return _rangeHigh
		End Get
		Set(ByVal value As Integer)
			_rangeHigh = value
		End Set
	End Property

	<Browsable(True)> _
	<PropertyValidator(GetType(PropertyValidatorMinMax), 1, 99)> _
	Public Property RangeLow() As Integer
		Get
			Return _rangeLow
		End Get
		Set(ByVal value As Integer)
			_rangeLow = value
		End Set
	End Property

#End Region

#Region " GetProperties "

	Public Overrides Sub GetProperties(ByVal propGrid As PropertyGrid)
		If propGrid Is Nothing Then
			Throw New ArgumentNullException("propGrid")
		End If

		Dim pe1 As PropertyEnumerator = Nothing
		Dim pe2 As PropertyEnumerator = Nothing
		Dim pe3 As PropertyEnumerator = Nothing

		'general
		pe1 = MyBase.GetInitialProperties(propGrid)

		' Answer Lines is tagged DocumentRefresh, while every option that changes the generated
		' fractions below is tagged ExerciseSetGenerate.
		pe2 = propGrid.AppendProperty(pe1, 2, "Answer Lines", Me, "AnswerLine", "")
		pe2.Property.Feel = propGrid.GetRegisteredFeel("checkbox")
		pe2.Property.Value.Look = New PropertyCheckboxLook
		pe2.Property.Tag = PropertyTagEnumeration.DocumentRefresh
		pe2.Property.Comment = "Determines whether an answer line is provided for each exercise."

		pe2 = propGrid.AppendProperty(pe1, 2, "Fraction Formats", Me, "IncludeOptions", "")
		pe2.Property.Feel = propGrid.GetRegisteredFeel("checkbox")
		pe2.Property.Value.Look = New PropertyCheckboxLook
		' Sizes the row to the number of displayed names, four here, so each format checkbox gets
		' its own line.
		pe2.Property.HeightMultiplier = pe2.Property.Value.GetDisplayedValues.Length
		pe2.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate
		pe2.Property.Comment = "Sets optional fraction values and formats. NOTE: If no fraction formats are selected, the activity will default to proper fractions."

		pe2 = propGrid.AppendProperty(pe1, 1, "Denominators", Me, "Denominators", "")
		pe2.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate
		pe2.Property.Comment = "Sets the possible denominator values."

		pe2 = propGrid.AppendProperty(pe1, 2, "Common Denominators", Me, "CommonDenominators", "")
		pe2.Property.Feel = propGrid.GetRegisteredFeel("checkbox")
		pe2.Property.Value.Look = New PropertyCheckboxLook
		pe2.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate
		pe2.Property.Comment = "Specifies whether denominators are common in each exercise."

		' Range High and Range Low sit in this sub-category under the general node.
		pe2 = propGrid.AppendSubCategory(pe1, 1, "Cardinal Numbers")

		pe3 = propGrid.AppendProperty(pe2, 1, "Range High", Me, "RangeHigh", "")
		pe3.Property.Comment = "Sets the high end of the value range. Valid values: 1 to 99."
		pe3.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate

		pe3 = propGrid.AppendProperty(pe2, 1, "Range Low", Me, "RangeLow", "")
		pe3.Property.Comment = "Sets the low end of the value range. Valid values: 1 to 99."
		pe3.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate

		MyBase.GetFinalProperties(propGrid)
	End Sub

#End Region

#Region " Generate "

	''' <summary>
	''' Order matters: new groups must exist before items are built from them, and items before
	''' their layout is created.
	''' </summary>
	Public Overrides Sub ExerciseSetGenerate()
		GenerateNewData()
		CreateExercises()
		CreateStructure()
		MyBase.ExerciseSetGenerate()
	End Sub

	''' <summary>
	''' Only recalculates answers for the existing items; the fractions themselves stay unchanged.
	''' </summary>
	Public Overrides Sub ExerciseSetUpdate()
		CalculateSolutions()
		MyBase.ExerciseSetUpdate()
	End Sub

	''' <summary>
	''' Builds items from the groups loaded by ReadElement rather than generating new data, so an
	''' opened worksheet keeps its fractions.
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

	Public Overrides Sub GenerateNewData()
		Dim alIncludeOptions As New ArrayList
		alIncludeOptions = GetSelectedIncludeOptions()

		Dim denominator1 As Integer
		Dim denominator2 As Integer
		Dim fraction1 As Fraction
		Dim fraction2 As Fraction
		Dim fg As FractionGroup
		Dim includeType As String = String.Empty
		Dim numerator1 As Integer
		Dim numerator2 As Integer
		Dim whole1 As Integer
		Dim whole2 As Integer

		Dim candidateIndex As Integer
		Dim factor As Integer

		'get data
		Dim denominatorValues() As Integer = MyMath.Utilities.GetRandomIntegerArray(Denominators, 200)
		Dim lowRange As Integer = RangeLow
		Dim highRange As Integer = RangeHigh

		lowRange = MyMath.Utilities.CheckMinValue(lowRange, highRange)

		' Generation replaces all earlier groups and resets the count of exercises that could not
		' be made unique.
		FractionGroups.Clear()
		DuplicateCount = 0

		Dim i As Integer
		For z As Integer = 0 To NumberOfExercises - 1
			fg = New FractionGroup
			i = 0
			' Retries until the pair differs from every earlier group; after the 1001st duplicate
			' attempt the pair is still kept and counted in DuplicateCount.
			Do
				fg.Fractions.Clear()

				'left fraction

				'get random include option type
				candidateIndex = MyMath.Utilities.GetRandomInteger(0, alIncludeOptions.Count)
				includeType = alIncludeOptions(candidateIndex).ToString
				'get random denominator1
				denominator1 = denominatorValues(MyMath.Utilities.GetRandomCounter200)
				'get random numerator
				numerator1 = MyRandom.Next(1, denominator1)
				'initialize whole
				whole1 = 0
				Select Case includeType
					Case "proper"
					' Adds one or two whole denominators, e.g. 3/4 with factor 2 becomes (4*2+3)/4
					' = 11/4.
					Case "improper"
						'get random factor
						factor = MyRandom.Next(1, 3)
						'calculate numerator
						numerator1 = denominator1 * factor + numerator1
					' Scales both parts by 2 to 6, e.g. 3/4 with factor 3 becomes 9/12, an
					' unreduced equivalent fraction.
					Case "equivalent"
						'get random factor
						factor = MyRandom.Next(2, 7)
						'calculate numerator & denominator
						numerator1 *= factor
						denominator1 *= factor
					' Makes a mixed number whose whole part lies between the low and high range.
					Case "wholenumber"
						whole1 = MyRandom.Next(lowRange, highRange + 1)
				End Select

				'create fraction1
				fraction1 = New Fraction(numerator1, denominator1, whole1)
				'add to group
				fg.Fractions.Add(fraction1)

				'right fraction

				'get random include option type
				candidateIndex = MyMath.Utilities.GetRandomInteger(0, alIncludeOptions.Count)
				includeType = alIncludeOptions(candidateIndex).ToString
				'get random denominator2
				If Not CommonDenominators Then
					denominator2 = denominatorValues(MyMath.Utilities.GetRandomCounter200)
				Else
					'uses denominator1
					denominator2 = denominator1
				End If
				'get random numerator
				numerator2 = MyRandom.Next(1, denominator2)
				'initialize whole
				whole2 = 0
				Select Case includeType
					Case "proper"
					Case "improper"
						'get random factor
						factor = MyRandom.Next(1, 3)
						'calculate numerator
						numerator2 = denominator2 * factor + numerator2
					Case "equivalent"
						' Scaling is skipped under common denominators so denominator2 stays equal
						' to denominator1; the right fraction is then left unscaled.
						If Not CommonDenominators Then
							'get random factor
							factor = MyRandom.Next(2, 7)
							'calculate numerator & denominator
							denominator2 *= factor
							numerator2 *= factor
						End If
					Case "wholenumber"
						whole2 = MyRandom.Next(lowRange, highRange + 1)
				End Select

				'create fraction2
				fraction2 = New Fraction(numerator2, denominator2, whole2)
				'add to group
				fg.Fractions.Add(fraction2)

				' CheckForDuplicates sees only groups 0 to z-1, which are already in
				' FractionGroups.
				If Not CheckForDuplicates(z, fg) Then
					Exit Do
				Else
					If i = 1000 Then
						DuplicateCount += 1
					End If
				End If
				i += 1
			Loop While i <= 1000
			FractionGroups.Add(fg)
		Next z

		' ShowDuplicates is only set here, never cleared, when a group could not be made unique.
		If DuplicateCount > 0 Then
			ShowDuplicates = True
		End If
	End Sub

	''' <summary>
	''' Decodes the flags as 1 proper, 2 improper, 4 equivalent and 8 whole number; for example 6
	''' yields improper and equivalent.
	''' </summary>
	Private Function GetSelectedIncludeOptions() As ArrayList
		Dim ai As New ArrayList

		Dim includeOption As Integer = CInt(IncludeOptions)

		Select Case includeOption
			Case 1, 3, 5, 7, 9, 11, 13, 15
				ai.Add("proper")
		End Select

		Select Case includeOption
			Case 2, 3, 6, 7, 10, 11, 14, 15
				ai.Add("improper")
		End Select

		Select Case includeOption
			Case 4, 5, 6, 7, 12, 13, 14, 15
				ai.Add("equivalent")
		End Select

		Select Case includeOption
			Case 8, 9, 10, 11, 12, 13, 14, 15
				ai.Add("wholenumber")
		End Select

		' A value of 0, or any value above 15, matches no case, so proper fractions are used.
		If ai.Count = 0 Then
			'no option selected, default to proper
			ai.Add("proper")
		End If

		Return ai
	End Function

	''' <summary>
	''' A duplicate needs both positions to match, so a pair with swapped sides counts as new;
	''' equality relies on the Fraction = operator.
	''' </summary>
	Private Function CheckForDuplicates(ByVal groupIndex As Integer, ByVal currentGroup As FractionGroup) As Boolean
		Dim duplicate As Boolean
		For i As Integer = 0 To groupIndex - 1
			If FractionGroups(i).Fractions(0) = currentGroup.Fractions(0) And FractionGroups(i).Fractions(1) = currentGroup.Fractions(1) Then
				duplicate = True
				Exit For
			End If
		Next

		Return duplicate
	End Function

	Public Sub CreateExercises()
		Me.Items.Clear()

		Dim exerciseItem As ComparingFractionsExercise
		For i As Integer = 0 To FractionGroups.Count - 1
			exerciseItem = New ComparingFractionsExercise(FractionGroups(i))
			exerciseItem.CalculateSolution()
			' ExerciseIndex matches the group's position and is the index passed to the answer
			' bank in EditItem.
			exerciseItem.ExerciseIndex = i
			Me.Items.Add(exerciseItem)
		Next
	End Sub

	Private Sub CreateStructure()
		For Each exerciseItem As Exercise In Me.Items
			exerciseItem.CreateStructure()
		Next
	End Sub

	Private Sub CalculateSolutions()
		For Each exerciseItem As Exercise In Me.Items
			exerciseItem.CalculateSolution()
		Next
	End Sub

	''' <summary>
	''' Formatting runs first because the answer label widths measured in SetAnswerLines depend on
	''' the fonts just applied, and dimensions are calculated last from the final line widths.
	''' </summary>
	Private Sub RefreshStructure()
		Dim exFont As Font = Me.Appearance.MyFont
		Const factor As Double = 0.7
		' The answer bank font is 70 percent of the exercise font, e.g. 20 pt becomes 14 pt.
		Dim sizeF As Single = CSng(exFont.Size * factor)
		Dim exFontAnswerBank As New Font(exFont.FontFamily, sizeF, exFont.Style)
		Dim exerciseItem As ComparingFractionsExercise

		For Each exerciseItem In Me.Items
			exerciseItem.RefreshStructureFormat(exFont, exFontAnswerBank, Appearance.MyColor, Me.Appearance.MyKeyColor)
			exerciseItem.RefreshExerciseNumber(Me.Numbering.MyFont, Me.Numbering.MyColor)
		Next

		'make sure each Exercise item has the same answer line width
		'so that all the fractions line up
		SetAnswerLines()

		For Each exerciseItem In Me.Items
			exerciseItem.CalculateDimensions()
		Next

		exFontAnswerBank.Dispose()
	End Sub

	''' <summary>
	''' maxWidth starts at zero, so with no items nothing is set, and otherwise every item gets the
	''' widest label width.
	''' </summary>
	Private Sub SetAnswerLines()
		Dim width As Integer
		Dim maxWidth As Integer

		Dim displayAnswerLines As Boolean = Me.AnswerLine

		For Each exerciseItem As Exercise In Me.Items
			width = exerciseItem.AcquireAnswerLabelWidth
			If width > maxWidth Then
				maxWidth = width
			End If
		Next

		For Each exerciseItem As Exercise In Me.Items
			exerciseItem.AnswerLineWidth = maxWidth
			exerciseItem.SetAnswerLineVisibility(displayAnswerLines)
		Next
	End Sub

#End Region

#Region " Write/Read Xml "

	Public Overrides Function WriteElement(ByVal writer As XmlTextWriter) As XmlTextWriter
		If writer Is Nothing Then
			Throw New ArgumentNullException("writer")
		End If

		' The set element wraps the General properties, the base content and an Exercises element;
		' the two closing calls below end Exercises and then this element.
		writer.WriteStartElement(Me.ElementName, "http://www.worksheetpublisher.example")
		'properties
		writer = XmlUtilities.WriteProperties(writer, Me, "General")
		'write items
		writer = MyBase.WriteElement(writer)

		' Write exercises
		writer.WriteStartElement("Exercises", "http://www.worksheetpublisher.example")

		For Each e As ComparingFractionsExercise In Me.Items
			writer = e.WriteXml(writer)
		Next

		writer.WriteEndElement()

		writer.WriteEndElement()

		Return writer
	End Function

	''' <summary>
	''' Writes only the settings, without the generated exercises.
	''' </summary>
	Public Overrides Function WriteOptions(ByVal writer As XmlTextWriter) As XmlTextWriter
		If writer Is Nothing Then
			Throw New ArgumentNullException("writer")
		End If

		'properties
		writer = XmlUtilities.WriteProperties(writer, Me, "General")
		'write items
		writer = MyBase.WriteOptions(writer)

		Return writer
	End Function

	''' <summary>
	''' Reads settings first, then rebuilds FractionGroups from the Exercises element; items are
	''' created later in SetupAfterOpen.
	''' </summary>
	Public Overrides Sub ReadElement(ByVal iterator As XPathNodeIterator)
		If iterator Is Nothing Then Return

		XmlUtilities.ReadProperties(iterator, Me, "General")
		MyBase.ReadElement(iterator)

		' Get exercises
		Dim numerator As Integer
		Dim denominator As Integer
		Dim whole As Integer
		Dim f As Fraction
		Dim fg As FractionGroup

		Dim xpntIterExercises As XPathNodeIterator = iterator.Current.SelectDescendants("Exercises", "http://www.worksheetpublisher.example", True)

		xpntIterExercises.MoveNext()

		' Each child element is one exercise, and each of its child elements is one fraction.
		xpntIterExercises = xpntIterExercises.Current.SelectChildren(XPathNodeType.Element)

		If xpntIterExercises.Count > 0 Then
			Do While xpntIterExercises.MoveNext
				fg = New FractionGroup

				Dim xpntIter As XPathNodeIterator = xpntIterExercises.Current.SelectChildren(XPathNodeType.Element)

				Do While xpntIter.MoveNext
					' Attributes are read by position, so the file must list whole, numerator and
					' denominator in that order.
					xpntIter.Current.MoveToFirstAttribute()
					whole = MyMath.Utilities.IntegerStringToInvariantInteger(xpntIter.Current.Value)
					xpntIter.Current.MoveToNextAttribute()
					numerator = MyMath.Utilities.IntegerStringToInvariantInteger(xpntIter.Current.Value)
					xpntIter.Current.MoveToNextAttribute()
					denominator = MyMath.Utilities.IntegerStringToInvariantInteger(xpntIter.Current.Value)
					f = New Fraction(numerator, denominator, whole)
					fg.Fractions.Add(f)
					'move back to element node
					xpntIter.Current.MoveToParent()
				Loop

				FractionGroups.Add(fg)
			Loop
		End If
	End Sub

	Public Overrides Sub ReadOptions(ByVal iterator As XPathNodeIterator)
		If iterator Is Nothing Then Return

		XmlUtilities.ReadProperties(iterator, Me, "General")
		MyBase.ReadOptions(iterator)
	End Sub

#End Region

#Region " Edit "

	''' <summary>
	''' Returns True only when an exercise item accepted an edit, after its new solution has been
	''' pushed to the answer bank at its ExerciseIndex.
	''' </summary>
	Public Overrides Function EditItem(ByVal item As Item) As Boolean
		If item Is Nothing Then
			Return False
		End If

		If item.ItemType <> ItemTypeEnumeration.Exercise Then
			Return False
		Else
			Dim exerciseItem As ComparingFractionsExercise = TryCast(item, ComparingFractionsExercise)
			If exerciseItem IsNot Nothing Then
				If exerciseItem.Edit Then
					'update answer bank
					AnswerBank.ChangeAnswerBank(exerciseItem.ExerciseIndex, exerciseItem.Solution.ToString)
					Return True
				End If
			End If
		End If

		Return False
	End Function

#End Region

#Region " Clone "

	Public Overrides Function Clone() As Object
		' MemberwiseClone copies the reference to the group collection, so it is replaced with a
		' separate collection from Clone before the base class copies its own state.
		Dim clonedSet As ComparingFractions = DirectCast(Me.MemberwiseClone(), ComparingFractions)
		clonedSet._fractionGroups = DirectCast(Me.FractionGroups.Clone, MyCollections.TCollection(Of FractionGroup))
		clonedSet = DirectCast(MyBase.Clone(clonedSet), ComparingFractions)
		Return clonedSet
	End Function

#End Region

End Class
End Namespace
