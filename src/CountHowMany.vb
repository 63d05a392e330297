' Builds a set of count-how-many exercises, each pairing a random count with one image picked from
' the active images. The numbers live in ValueSets, and each one becomes a CountHowManyExercise in
' Items at the same index, so CreateExercises and Shuffle keep the two collections in step.
' Generation runs GenerateNewData, CreateExercises and CreateStructure. Opening a saved document
' skips GenerateNewData because ReadElement has already filled ValueSets, and RefreshStructure
' then formats and measures every exercise.
Imports System.ComponentModel
Imports System.Math
Imports System.Resources
Imports System.Xml.XPath
Imports VisualHint.SmartPropertyGrid
Imports ZallaLor.MathResourceStudio5.DocData
Imports ZallaLor.MathResourceStudio5.Items
Imports ZallaLor.MathResourceStudio5.MyCollections

Public Class CountHowMany
	Inherits ExerciseSet

#Region " Properties "

	'the collection of value sets
	Private _valueSets As TCollection(Of CountHowManyValueSet) = New TCollection(Of CountHowManyValueSet)()
	Public ReadOnly Property ValueSets() As TCollection(Of CountHowManyValueSet)
		Get
			Return Me._valueSets
		End Get
	End Property

	''' <summary>
	''' Filled by LoadImages in the constructor and reassigned by EditElement1; generation uses only
	''' the items whose Active flag is set.
	''' </summary>
	Private _imageItems As TCollection(Of SmallImageItem)
	Public ReadOnly Property ImageItems() As TCollection(Of SmallImageItem)
		Get
			Return Me._imageItems
		End Get
	End Property

	Private _imageEditor As String = String.Empty
	<TypeConverter(GetType(Properties.TypeConverters.ConverterGeneric))> Public Property ImageEditor() As String
		Get
			Return Me._imageEditor
		End Get
		Set(ByVal Value As String)
			' Any assigned value is replaced with an empty string, so the property always reads
			' empty and only its edit-button grid row matters.
			Value = String.Empty
			Me._imageEditor = Value
		End Set
	End Property

	Private _imageSize As Enumerations.ImageSizeEnumeration = Enumerations.ImageSizeEnumeration.Medium
	<Browsable(True), PropertyValueDisplayedAs("X-Small", "Small", "Medium", "Large", "X-Large")> _
	Public Property ImageSize() As Enumerations.ImageSizeEnumeration
		Get
			Return Me._imageSize
		End Get
		Set(ByVal Value As Enumerations.ImageSizeEnumeration)
			Me._imageSize = Value
		End Set
	End Property

	''' <summary>
	''' The range defaults to 1 through 10; the validator limits both ends to 1 through 100 in the
	''' property grid.
	''' </summary>
	Private _rangeHigh As Integer = 10
	<PropertyValidator(GetType(PropertyValidatorMinMax), 1, 100)> _
	<Browsable(True)> _
	Public Property RangeHigh() As Integer
		Get
			Return Me._rangeHigh
		End Get
		Set(ByVal Value As Integer)
			Me._rangeHigh = Value
		End Set
	End Property

	Private _rangeLow As Integer = 1
	<PropertyValidator(GetType(PropertyValidatorMinMax), 1, 100)> _
	<Browsable(True)> _
	Public Property RangeLow() As Integer
		Get
			Return Me._rangeLow
		End Get
		Set(ByVal Value As Integer)
			Me._rangeLow = Value
		End Set
	End Property

#End Region

#Region " Extended Properties "

	Public Overrides Sub GetProperties(ByVal propGrid As PropertyGrid)

		If propGrid Is Nothing Then
			Throw New ArgumentNullException("propGrid")
		End If

		Dim eGeneral As PropertyEnumerator = Nothing
		Dim prop As PropertyEnumerator = Nothing

		eGeneral = MyBase.GetInitialProperties(propGrid)
		'ImageEditor
		prop = propGrid.AppendProperty(eGeneral, PropertyType.Text, "Edit Image Collection", Me, "ImageEditor", "")
		prop.Property.Feel = propGrid.GetRegisteredFeel("editbutton")
		prop.Property.Tag = Enumerations.PropertyTagEnumeration.DocumentRefresh
		prop.Property.Comment = "Opens the image collection editor."
		'Image Size
		prop = propGrid.AppendProperty(eGeneral, PropertyType.List, "Image Size", Me, "ImageSize", "")
		prop.Property.Feel = propGrid.GetRegisteredFeel("list")
		prop.Property.Comment = "Sets the size of the selected images."
		prop.Property.Tag = Enumerations.PropertyTagEnumeration.ExerciseSetUpdate
		'Range High
		Dim messagePart1 As String = (1).ToString("N0", Globalization.CultureInfo.CurrentCulture)
		Dim messagePart2 As String = " to "
		Dim message As String
		Dim maxValue As Integer = 100
		message = messagePart1 & messagePart2 & maxValue.ToString("N0", Globalization.CultureInfo.CurrentCulture)
		prop = propGrid.AppendProperty(eGeneral, PropertyType.List, "Range High", Me, "RangeHigh", "")
		prop.Property.Comment = "Sets the high end of the value range. Valid values: " & message
		prop.Property.Tag = Enumerations.PropertyTagEnumeration.ExerciseSetGenerate
		'Range Low
		prop = propGrid.AppendProperty(eGeneral, PropertyType.List, "Range Low", Me, "RangeLow", "")
		prop.Property.Comment = "Sets the low end of the value range. Valid values: " & message
		prop.Property.Tag = Enumerations.PropertyTagEnumeration.ExerciseSetGenerate

		MyBase.GetFinalProperties(propGrid)

	End Sub

#End Region

#Region " New "

	''' <summary>
	''' Images are loaded during construction, so a new set has an image collection before any
	''' generation.
	''' </summary>
	Public Sub New()
		Me.ElementName = "CountHowMany"
		Me.Name = "Count How Many"

		'Instructions
		Me.Instructions.Text = "Count how many."

		Me.HasAnswerBank = True
		Me.OkToPrintForLimited = True

		LoadImages()
	End Sub

	''' <summary>
	''' Falls back to the default collection when no path is set or when loading from the path
	''' returns Nothing.
	''' </summary>
	Private Sub LoadImages()

		If FormWorkspace.AppSettings.SmallImageCollectionFilePath = String.Empty Then
			_imageItems = ImageSelectorUtilities.GetDefaultImageCollection
		Else
			_imageItems = ImageSelectorUtilities.GetImageCollection(FormWorkspace.AppSettings.SmallImageCollectionFilePath)
			If _imageItems Is Nothing Then
				_imageItems = ImageSelectorUtilities.GetDefaultImageCollection
			End If
		End If

	End Sub

#End Region

#Region " Exercise Set "

	''' <summary>
	''' Regenerates everything, meaning new random data, new exercise objects and fresh labels,
	''' before the base class finishes.
	''' </summary>
	Public Overrides Sub ExerciseSetGenerate()

		GenerateNewData()
		CreateExercises()
		CreateStructure()

		MyBase.ExerciseSetGenerate()

	End Sub

	'Used when document is first opened.
	Public Overrides Sub SetupAfterOpen(ByVal width As Integer)

		' No new data here: ReadElement has already filled ValueSets, so the exercises are rebuilt
		' from the saved numbers and then formatted.
		CreateExercises()
		CreateStructure()
		RefreshStructure()

		MyBase.SetupAfterOpen(width)

	End Sub

	Public Overrides Sub ExerciseSetUpdate()
		MyBase.ExerciseSetUpdate()
	End Sub

	''' <summary>
	''' Performs the same regeneration as ExerciseSetGenerate and ends in the base class's
	''' ExerciseSetGenerate.
	''' </summary>
	Public Overrides Sub ExerciseSetUpdateSecondary()

		GenerateNewData()
		CreateExercises()
		CreateStructure()

		MyBase.ExerciseSetGenerate()

	End Sub

#End Region

#Region " Refresh "

	Public Overrides Sub Refresh()
		MyBase.Refresh()
		RefreshStructure()
	End Sub

#End Region

#Region " Generate "

	''' <summary>
	''' Draws one count per exercise with a normal distribution over the low-to-high ranges and
	''' rejects counts that earlier exercises already use, trying up to 1001 draws. If every draw
	''' repeats, the last one is kept and counted as a duplicate; when the range can produce only
	''' three distinct counts and five exercises are requested, the fourth and fifth are kept as
	''' duplicates and DuplicateCount ends at 2.
	''' </summary>
	Public Overrides Sub GenerateNewData()

		'define default pointer values
		Dim pointerValueLow As Integer = RangeLow
		Dim pointerValueHigh As Integer = RangeHigh
		'check value settings to ensure that they are valid
		pointerValueLow = MyMath.Utilities.CheckMinValue(pointerValueLow, pointerValueHigh)

		Dim ranges As TCollection(Of MyMath.DigitRange) = MyMath.Utilities.SetRanges(pointerValueLow, pointerValueHigh)
		Dim newValue As Integer = Nothing
		Dim preventDuplicates As Boolean
		Dim counter As Integer
		Dim counterB As Integer
		Dim imageRange As Integer

		' Cleared before generating, so the duplicate check below compares only against sets from
		' this run.
		ValueSets.Clear()
		Me.DuplicateCount = 0

		'prep image array
		'collection of just the active images
		Dim activeImages As TCollection(Of SmallImageItem) = New TCollection(Of SmallImageItem)()
		Dim item As SmallImageItem
		For Each item In Me.ImageItems
			If item.Active = True Then
				activeImages.Add(item)
			End If
		Next
		'safety fill
		If activeImages.Count = 0 Then
			activeImages.Add(ImageSelectorUtilities.GetSafetyImageItem)
		End If

		Dim valueSet As CountHowManyValueSet
		For counter = 0 To NumberOfExercises - 1
			' One image is chosen per exercise before the retries, so retries change only the
			' count.
			imageRange = MyRandom.Next(0, activeImages.Count)

			For counterB = 0 To 1000
				newValue = MyMath.Utilities.GetDistributedRandomInteger(pointerValueLow, pointerValueHigh, Enumerations.DistributionEnumeration.Normal, ranges)

				'test duplicates
				Dim counterD As Integer
				' ValueSets holds exactly counter entries here, because each earlier pass added
				' one set, so indices 0 to counter - 1 are the earlier exercises. For the first
				' exercise this loop is skipped and preventDuplicates keeps its initial False.
				For counterD = 0 To counter - 1
					If newValue = ValueSets(counterD).CountHowManyValue Then
						preventDuplicates = True
						Exit For
					Else
						preventDuplicates = False
					End If
				Next

				If preventDuplicates = False Then 'no duplicate found, assign values
					valueSet = New CountHowManyValueSet()
					valueSet.CountHowManyValue = newValue
					valueSet.MyImage = activeImages(imageRange).MyImage
					ValueSets.Add(valueSet)
					Exit For
				Else  'duplicate found
					If counterB = 1000 Then 'process not producing numbers under these rules, break with possible duplicate
						valueSet = New CountHowManyValueSet()
						valueSet.CountHowManyValue = newValue
						valueSet.MyImage = activeImages(imageRange).MyImage
						ValueSets.Add(valueSet)
						Me.DuplicateCount += 1
					End If
				End If

			Next
		Next

		' ShowDuplicates is only switched on here; a run without duplicates leaves its previous
		' value.
		If DuplicateCount > 0 Then
			ShowDuplicates = True
		End If

	End Sub

#End Region

#Region " Create "

	''' <summary>
	''' ExerciseIndex records each exercise's position, which EditItem uses to update the matching
	''' answer-bank entry.
	''' </summary>
	Public Sub CreateExercises()

		Dim counter As Integer
		Dim exercise As CountHowManyExercise

		Me.Items.Clear()
		For counter = 0 To ValueSets.Count - 1
			exercise = New CountHowManyExercise(ValueSets(counter))
			exercise.ExerciseIndex = counter
			Me.Items.Add(exercise)
		Next

	End Sub

	Public Sub CreateStructure()

		Dim exercise As Exercise

		Dim item As Item
		For Each item In Me.Items
			exercise = CType(item, Exercise)
			exercise.CreateStructure()
		Next

	End Sub

#End Region

#Region " Refresh "

	''' <summary>
	''' Image size is resolved once and passed to every exercise; each exercise is formatted and
	''' numbered before CalculateDimensions so its measurements reflect the new fonts and images.
	''' </summary>
	Public Sub RefreshStructure()

		Dim imageSize As Integer = Me.AcquireImageSize

		Dim exercise As CountHowManyExercise
		Dim item As Item
		For Each item In MyBase.Items
			exercise = CType(item, CountHowManyExercise)
			exercise.RefreshStructureFormat(Appearance.MyFont, Appearance.MyColor, Appearance.MyKeyColor, imageSize)
			exercise.RefreshExerciseNumber(Numbering.MyFont, Numbering.MyColor)
			exercise.CalculateDimensions()
		Next

	End Sub

	''' <summary>
	''' Maps the size setting to 8, 12, 16, 24 or 32; any unlisted value falls back to 16, the same
	''' as Medium.
	''' </summary>
	Private Function AcquireImageSize() As Integer

		Select Case ImageSize
			Case Enumerations.ImageSizeEnumeration.XSmall
				Return 8
			Case Enumerations.ImageSizeEnumeration.Small
				Return 12
			Case Enumerations.ImageSizeEnumeration.Medium
				Return 16
			Case Enumerations.ImageSizeEnumeration.Large
				Return 24
			Case Enumerations.ImageSizeEnumeration.XLarge
				Return 32
			Case Else
				Return 16
		End Select

	End Function

#End Region

#Region " Shuffle "

	''' <summary>
	''' Reorders ValueSets and Items with the same scrambled index list, so exercise i and value set
	''' i still describe the same problem after shuffling. Clones are gathered in temporary
	''' collections first because the originals are cleared before they are refilled.
	''' </summary>
	Public Overrides Sub Shuffle()

		Dim shuffledValueSets As TCollection(Of CountHowManyValueSet) = New TCollection(Of CountHowManyValueSet)()
		Dim shuffledItems As ItemCollection = New ItemCollection()
		Dim temp1 As TCollection(Of Integer) = MyMath.Utilities.GetScrambledIntegers(Me.ValueSets.Count)
		Dim counter As Integer

		For counter = 0 To Me.ValueSets.Count - 1
			shuffledValueSets.Add(CType(Me.ValueSets(temp1(counter)).Clone, CountHowManyValueSet))
			shuffledItems.Add(CType(Me.Items.Item(temp1(counter)).Clone, Exercise))
		Next

		Me.ValueSets.Clear()
		Me.Items.Clear()

		Dim valueSet As CountHowManyValueSet
		For Each valueSet In shuffledValueSets
			Me.ValueSets.Add(CType(valueSet.Clone, CountHowManyValueSet))
		Next

		Dim exercise As Exercise
		Dim item As Item
		For Each item In shuffledItems
			exercise = CType(item, Exercise)
			Me.Items.Add(CType(exercise.Clone, Exercise))
		Next

	End Sub

#End Region

#Region " XML "

	''' <summary>
	''' Writes the general properties and the base content, then a ValueSets element with one child
	''' per value set in collection order, which ReadElement reads back.
	''' </summary>
	Public Overrides Function WriteElement(ByVal writer As System.Xml.XmlTextWriter) As System.Xml.XmlTextWriter

		If writer Is Nothing Then
			Throw New ArgumentNullException("writer")
		End If

		writer.WriteStartElement(Me.ElementName, "http://www.zallalor.com")
		writer = XmlUtilities.WriteProperties(writer, Me, "General")
		writer = MyBase.WriteElement(writer)
		writer.WriteStartElement("ValueSets", "http://www.zallalor.com")
		Dim valueSet As CountHowManyValueSet
		For Each valueSet In Me.ValueSets
			writer = valueSet.WriteXml(writer)
		Next
		writer.WriteEndElement()
		writer.WriteEndElement()

		Return writer

	End Function

	''' <summary>
	''' Saves only the settings, without the generated value sets.
	''' </summary>
	Public Overrides Function WriteOptions(ByVal writer As System.Xml.XmlTextWriter) As System.Xml.XmlTextWriter

		If writer Is Nothing Then
			Throw New ArgumentNullException("writer")
		End If

		writer = XmlUtilities.WriteProperties(writer, Me, "General")
		writer = MyBase.WriteOptions(writer)

		Return writer

	End Function

	''' <summary>
	''' Finds the first ValueSets descendant and, for each of its child elements, passes an iterator
	''' over that child's own element children to CountHowManyValueSet.ReadXml. Sets are appended to
	''' ValueSets without clearing it first.
	''' </summary>
	Public Overrides Sub ReadElement(ByVal iterator As XPathNodeIterator)

		If Not iterator Is Nothing Then

			XmlUtilities.ReadProperties(iterator, Me, "General")
			MyBase.ReadElement(iterator)
			Dim grandchildIterator As XPathNodeIterator
			Dim valueSet As CountHowManyValueSet
			Dim iterator1 As XPathNodeIterator = iterator.Current.SelectDescendants("ValueSets", "http://www.zallalor.com", True)
			iterator1.MoveNext()
			iterator1 = iterator1.Current.SelectChildren(XPathNodeType.Element)
			If iterator1.Count > 0 Then
				While iterator1.MoveNext
					grandchildIterator = iterator1.Current.SelectChildren(XPathNodeType.Element)
					valueSet = New CountHowManyValueSet()
					valueSet.ReadXml(grandchildIterator)
					Me.ValueSets.Add(valueSet)
				End While
			End If

		End If

	End Sub

	Public Overrides Sub ReadOptions(ByVal iterator As XPathNodeIterator)

		If Not iterator Is Nothing Then
			XmlUtilities.ReadProperties(iterator, Me, "General")
			MyBase.ReadOptions(iterator)
		End If

	End Sub

#End Region

#Region " Edit "

	''' <summary>
	''' Only CountHowManyExercise items are edited; after a confirmed edit, the answer-bank entry at
	''' the exercise's index is replaced with its new solution text.
	''' </summary>
	Public Overrides Function EditItem(ByVal item As Item) As Boolean

		If Not item Is Nothing Then
			If item.ItemType = Enumerations.ItemTypeEnumeration.Exercise Then
				Dim exercise As CountHowManyExercise = TryCast(item, CountHowManyExercise)
				If Not exercise Is Nothing Then
					If exercise.Edit = True Then
						MyBase.AnswerBank.ChangeAnswerBank(exercise.ExerciseIndex, exercise.AcquireFormattedSolution())
						Return True 'changes were made
					End If
				End If
			End If
		End If

		Return False 'no changes were made

	End Function

	Public Overrides Function EditElement1() As Boolean
		' The selector works on a clone, so cancelling leaves ImageItems as it was; on OK the
		' edited collection is cloned in and the whole set is regenerated with new counts and
		' images.
		Using frmImageSelector As FormImageSelector = New FormImageSelector(CType(Me.ImageItems.Clone(), TCollection(Of SmallImageItem)))
			Dim result As DialogResult = frmImageSelector.ShowDialog()
			If result = DialogResult.OK Then
				_imageItems = CType(frmImageSelector.ImageItems.Clone, TCollection(Of SmallImageItem))
				Me.ExerciseSetGenerate()
				Return True
			End If
		End Using
		Return False
	End Function

#End Region

#Region " Clone "

	Public Overrides Function Clone() As Object

		Dim copy As CountHowMany
		' MemberwiseClone leaves the copy sharing every reference; ValueSets is replaced with the
		' collection's Clone result, while ImageItems stays shared with the original.
		copy = CType(Me.MemberwiseClone, CountHowMany)
		copy._valueSets = CType(Me.ValueSets.Clone(), TCollection(Of CountHowManyValueSet))
		copy = CType(MyBase.Clone(copy), CountHowMany)

		Return copy

	End Function

#End Region

End Class
