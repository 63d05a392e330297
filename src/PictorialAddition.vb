' Builds a worksheet of addition exercises where each addend is shown as a table of repeated
' pictures next to a box for the sum. ExerciseSetGenerate runs GenerateNewData to fill ValueSets
' with random addend pairs, then CreateExercises to wrap each pair in a PictorialAdditionExercise,
' then CreateStructure to build each exercise's tables and labels. RefreshStructure then applies
' fonts, colors and the image size and measures each exercise. Addend1, Addend2 and LimitSums
' supply the number ranges, and ImageItems supplies the pictures. ValueSets is the state written
' to and read from XML, and the property grid and the image selector dialog both lead to
' regeneration.
Imports System.ComponentModel
Imports System.Drawing
Imports VisualHint.SmartPropertyGrid
Imports System.Drawing.Drawing2D
Imports System.Windows.Forms
Imports System.Xml
Imports System.Xml.XPath
Imports System.ComponentModel.Design.Serialization
Imports System.ComponentModel.Design
Imports System.Drawing.Imaging
Imports System.Reflection
Imports ZallaLor.MathResourceStudio5.DocData
Imports ZallaLor.MathResourceStudio5.MyCollections
Imports ZallaLor.MathResourceStudio5.Components
Imports ZallaLor.MathResourceStudio5.Items
Imports ZallaLor.MathResourceStudio5.MyMath
Imports ZallaLor.MathResourceStudio5.Enumerations
Imports ZallaLor.MathResourceStudio5.Properties.TypeConverters

Public Class PictorialAddition
	Inherits ExerciseSet
#Region " Class Data Members "
	''' <summary>
	''' Holds the generated or loaded addend pairs; CreateExercises builds Items from this
	''' collection in the same order, and Shuffle keeps the two aligned by index.
	''' </summary>
	Private _valueSets As New TCollection(Of PictorialAdditionValueSet)
	''' <summary>
	''' Picture library, set by LoadImages in the constructor and replaced by EditElement1;
	''' generation draws only from entries marked Active.
	''' </summary>
	Private _imageItems As TCollection(Of SmallImageItem)
	Private _addend1 As PictorialAdditionAddend1 = New PictorialAdditionAddend1
	Private _addend2 As PictorialAdditionAddend2 = New PictorialAdditionAddend2
	Private _limitSums As New PictorialAdditionLimitSums()
	Private _imageEditor As String = String.Empty
	''' <summary>
	''' The Medium default maps to 16 in AcquireImageSize.
	''' </summary>
	Private _imageSize As ImageSizeEnumeration = ImageSizeEnumeration.Medium
#End Region

#Region " Class Properties "

	''' <summary>
	''' Array of PictorialAddition type value sets
	''' </summary>
	Public ReadOnly Property ValueSets() As TCollection(Of PictorialAdditionValueSet)
		Get
			Return Me._valueSets
		End Get
	End Property

	Public ReadOnly Property ImageItems() As TCollection(Of SmallImageItem)
		Get
			Return Me._imageItems
		End Get
	End Property

	Public Property Addend1() As PictorialAdditionAddend1
		Get
			Return Me._addend1
		End Get
		Set(ByVal value As PictorialAdditionAddend1)
			Me._addend1 = value
		End Set
	End Property

	Public Property Addend2() As PictorialAdditionAddend2
		Get
			Return Me._addend2
		End Get
		Set(ByVal value As PictorialAdditionAddend2)
			Me._addend2 = value
		End Set
	End Property

	Public Property LimitSums() As PictorialAdditionLimitSums
		Get
			Return Me._limitSums
		End Get
		Set(ByVal value As PictorialAdditionLimitSums)
			Me._limitSums = value
		End Set
	End Property


	<TypeConverter(GetType(ConverterGeneric))> _
	Public Property ImageEditor() As String
		Get
			Return Me._imageEditor
		End Get
		Set(ByVal value As String)
			value = String.Empty
			Me._imageEditor = value
		End Set
	End Property

	''' <summary>
	''' Sets Default Image Size
	''' </summary>
	<Browsable(True), PropertyValueDisplayedAs("X-Small", "Small", "Medium", "Large", "X-Large")> _
	Public Property ImageSize() As ImageSizeEnumeration
		Get
			Return Me._imageSize
		End Get
		Set(ByVal value As ImageSizeEnumeration)
			Me._imageSize = value
		End Set
	End Property

	''' <summary>
	''' Appends object properties to the Smart Property Grid
	''' </summary>
	Public Overrides Sub GetProperties(ByVal propGrid As VisualHint.SmartPropertyGrid.PropertyGrid)
		If propGrid Is Nothing Then Throw New ArgumentNullException("propGrid")

		' Initialize our property enumerators
		Dim categoryEnum As PropertyEnumerator = Nothing
		Dim propertyEnum As PropertyEnumerator = Nothing

		' Base entries are appended first, then this class's two entries, then the subcategories
		' of the three sub-objects, and GetFinalProperties appends last.
		categoryEnum = MyBase.GetInitialProperties(propGrid)

		' ************* items ***************
		propertyEnum = propGrid.AppendProperty(categoryEnum, CategoriesEnum.ExerciseSetItems, "Edit Image Collection", _
			Me, "ImageEditor", "")
		propertyEnum.Property.Feel = propGrid.GetRegisteredFeel("editbutton") ' sets the editor to the component's ellipsis button
		propertyEnum.Property.Tag = PropertyTagEnumeration.DocumentRefresh
		propertyEnum.Property.Comment = "Opens the image collection editor."

		' ************* items ***************
		propertyEnum = propGrid.AppendProperty(categoryEnum, CategoriesEnum.ExerciseSetSpecific, "Image Size", _
			Me, "ImageSize", "")
		propertyEnum.Property.Feel = propGrid.GetRegisteredFeel("list")
		propertyEnum.Property.Comment = "Sets the size of the selected images."
		propertyEnum.Property.Tag = PropertyTagEnumeration.ExerciseSetUpdate

		' ************* addend 1 ***************
		_addend1.GetProperties(propGrid, categoryEnum, "Addend 1")

		' ************* addend 2 ***************
		_addend2.GetProperties(propGrid, categoryEnum, "Addend 2")

		' ************* limit sums ***************
		_limitSums.GetProperties(propGrid, categoryEnum, "Limit Sums")

		MyBase.GetFinalProperties(propGrid)
	End Sub

#End Region

#Region " Constructors / Destructors "
	''' <summary>
	'''  Class Constructor
	''' </summary>
	Public Sub New()
		MyBase.New()

		Me.ElementName = "PictorialAddition"
		Me.Name = "Pictorial Addition"
		Me.Instructions.Text = "Add."
		Me.HasAnswerBank = True

		' Runs during construction, so FormWorkspace.AppSettings must already be available
		' whenever an instance is created.
		Me.LoadImages()
	End Sub
#End Region

#Region " Class Methods "

	''' <summary>
	''' Loads the picture library from the configured file path and falls back to the default
	''' collection when no path is set or the path-based load returns Nothing.
	''' </summary>
	Private Sub LoadImages()
		If Not FormWorkspace.AppSettings.SmallImageCollectionFilePath = String.Empty Then
			Me._imageItems = ImageSelectorUtilities.GetImageCollection(FormWorkspace.AppSettings.SmallImageCollectionFilePath)
		Else
			Me._imageItems = ImageSelectorUtilities.GetDefaultImageCollection()
			' Only the path-based load is checked for Nothing; the default collection is returned
			' as is.
			Exit Sub
		End If

		If Me._imageItems Is Nothing Then
			Me._imageItems = ImageSelectorUtilities.GetDefaultImageCollection()
		End If
	End Sub

	''' <summary>
	''' Generates the document
	''' </summary>
	Public Overrides Sub ExerciseSetGenerate()
		' generate new data
		GenerateNewData()

		' create exercises
		CreateExercises()

		' create structure
		CreateStructure()

		' The order matters: CreateExercises reads the ValueSets that GenerateNewData fills, and
		' CreateStructure works on the Items that CreateExercises builds.
		MyBase.ExerciseSetGenerate()
	End Sub

	''' <summary>
	''' Sets up the document and overwrites data during open.
	''' </summary>
	Public Overrides Sub SetupAfterOpen(ByVal width As Integer)
		' Rebuilds Items from the ValueSets already read from the file instead of generating new
		' data, so a reopened document keeps its numbers; CreateStructure must come before
		' RefreshStructure, which formats the labels and tables it creates.
		CreateExercises()
		CreateStructure()
		RefreshStructure()

		MyBase.SetupAfterOpen(width)
	End Sub

	''' <summary>
	''' Updates the document
	''' </summary>
	Public Overrides Sub ExerciseSetUpdate()
		MyBase.ExerciseSetUpdate()
	End Sub

	''' <summary>
	''' Generates the document
	''' </summary>
	Public Overrides Sub ExerciseSetUpdateSecondary()
		' generate new data
		GenerateNewData()

		' create exercises
		CreateExercises()

		' create structure
		CreateStructure()

		MyBase.ExerciseSetGenerate()
	End Sub

	''' <summary>
	''' Refresh
	''' </summary>
	Public Overrides Sub Refresh()
		MyBase.Refresh()
		' The base refresh runs first, then every exercise is reformatted and remeasured.
		RefreshStructure()
	End Sub

	''' <summary>
	''' Fills ValueSets with NumberOfExercises addend pairs; each exercise gets up to 1001 attempts
	''' to find a pair not already in the list, and on the last attempt a duplicate is kept and
	''' counted instead.
	''' </summary>
	Public Overrides Sub GenerateNewData()
		' set ranges
		Dim oDigitRange1 As TCollection(Of DigitRange)
		Dim oDigitRange2 As TCollection(Of DigitRange)

		Dim rangeLow1 As Integer = Me.Addend1.RangeLow
		Dim rangeLow2 As Integer = Me.Addend2.RangeLow
		Dim rangeHigh1 As Integer = Me.Addend1.RangeHigh
		Dim rangeHigh2 As Integer = Me.Addend2.RangeHigh
		Dim lngLimitSumsMin As Integer = Me.LimitSums.MinimumSum
		Dim lngLimitSumsMax As Integer = Me.LimitSums.MaximumSum

		' check range values
		rangeLow1 = NumberSet.CheckMinValue(rangeLow1, rangeHigh1)
		' Each low bound, and the minimum sum, goes through NumberSet.CheckMinValue with its
		' matching upper bound before any values are drawn.
		rangeLow2 = NumberSet.CheckMinValue(rangeLow2, rangeHigh2)
		lngLimitSumsMin = NumberSet.CheckMinValue(lngLimitSumsMin, lngLimitSumsMax)

		' set digit ranges
		oDigitRange1 = MyMath.Utilities.SetRanges(rangeLow1, rangeHigh1)
		oDigitRange2 = MyMath.Utilities.SetRanges(rangeLow2, rangeHigh2)

		' init
		Dim cntI As Integer ' exercise count
		Dim cntX As Integer ' attempt count
		Dim value1 As Integer
		Dim value2 As Integer
		Dim additionSets As PictorialAdditionValueSet
		Dim lngCount As Integer
		Dim isDuplicate As Boolean

		' repopulate
		Me.ValueSets.Clear()

		' count duplicates
		Me.DuplicateCount = 0

		' create the active image library

		Dim activeImages As New TCollection(Of SmallImageItem)
		Dim sii As SmallImageItem

		' Only Active images can be chosen; if none are active, a single safety image is added, so
		' the index drawn below always has an entry to point at.
		For Each sii In Me.ImageItems
			If sii.Active Then activeImages.Add(sii)
		Next

		If activeImages.Count = 0 Then
			activeImages.Add(ImageSelectorUtilities.GetSafetyImageItem)
		End If

		' get new data
		For cntI = 0 To Me.NumberOfExercises - 1
			' The picture is chosen once per exercise, outside the attempt loop, so every retry
			' for a duplicate keeps the same image.
			Dim intImageIndex As Integer = MyRandom.Next(0, activeImages.Count)

			' Runs 1001 attempts (0 to 1000); cntX = 1000 marks the last one.
			For cntX = 0 To 1000
				If Me.LimitSums.Limit = False Then
					' Not limited
					value1 = CInt(MyMath.Utilities.GetRandomLong(rangeLow1, rangeHigh1, DistributionEnumeration.Normal, oDigitRange1))
					value2 = CInt(MyMath.Utilities.GetRandomLong(rangeLow2, rangeHigh2, DistributionEnumeration.Normal, oDigitRange2))
				Else
					' limited range; use alternate correction method
					Dim high1 As Integer
					Dim high2 As Integer
					Dim low1 As Integer
					Dim low2 As Integer
					Dim pairFits As Boolean
					Dim redo As Integer

					' With limits on, each addend bound is capped at the maximum sum; for example,
					' a high of 9 with a maximum sum of 6 becomes 6.
					high1 = GetLimitedRangeValue(rangeHigh1, lngLimitSumsMax)
					high2 = GetLimitedRangeValue(rangeHigh2, lngLimitSumsMax)

					low1 = GetLimitedRangeValue(rangeLow1, lngLimitSumsMax)
					low2 = GetLimitedRangeValue(rangeLow2, lngLimitSumsMax)

					pairFits = False

					' Makes up to 101 draws from the capped ranges and keeps the first pair whose
					' sum lies between the minimum and maximum sum, inclusive.
					For redo = 0 To 100
						value1 = CInt(MyMath.Utilities.GetRandomLong(low1, high1, DistributionEnumeration.Normal, oDigitRange1))
						value2 = CInt(MyMath.Utilities.GetRandomLong(low2, high2, DistributionEnumeration.Normal, oDigitRange1))

						If (value1 + value2) <= lngLimitSumsMax And _
						(value1 + value2) >= lngLimitSumsMin Then
							pairFits = True
							Exit For
						End If
					Next

					If pairFits = False Then
						' If no draw fits, a sum is drawn from the limits and split at random.
						' value1 is drawn up to the sum and value2 is the rest, so the
						' pair always adds to the chosen sum.
						Dim lngSum As Integer = MyRandom.Next(lngLimitSumsMin, lngLimitSumsMax + 1)

						' Example: limits of 5 to 10 might give a sum of 7; value1 = 4 then gives
						' value2 = 3.
						value1 = MyRandom.Next(lngSum + 1)
						value2 = lngSum - value1
					End If
				End If

				' Compares against every set added so far; each earlier exercise added exactly one
				' set, so ValueSets holds cntI entries here, and for the first exercise the loop
				' does not run and isDuplicate keeps its initial False.
				For lngCount = 0 To cntI - 1
					If value1 = Me.ValueSets(lngCount).Value1 AndAlso _
					value2 = Me.ValueSets.Item(lngCount).Value2 Then
						isDuplicate = True
						Exit For
					Else
						isDuplicate = False
					End If
				Next

				' A unique pair is stored with its sum and picture, and Exit For ends the attempts
				' for this exercise.
				If isDuplicate = False Then
					additionSets = New PictorialAdditionValueSet
					additionSets.Value1 = value1
					additionSets.Value2 = value2
					additionSets.Solution = value1 + value2
					additionSets.MyImage = activeImages(intImageIndex).MyImage
					Me.ValueSets.Add(additionSets)
					Exit For
				Else
					' On the final attempt the duplicate is stored anyway, so each exercise adds
					' exactly one set, and DuplicateCount records it.
					If cntX = 1000 Then
						additionSets = New PictorialAdditionValueSet
						additionSets.Value1 = value1
						additionSets.Value2 = value2
						additionSets.Solution = value1 + value2
						additionSets.MyImage = activeImages(intImageIndex).MyImage
						Me.ValueSets.Add(additionSets)
						Me.DuplicateCount += 1
					End If
				End If
			Next
		Next

		'show duplicates message if duplicates found
		If Me.DuplicateCount > 0 Then
			' ShowDuplicates is only ever set to True here; this method does not clear it.
			Me.ShowDuplicates = True
		End If
	End Sub

	''' <summary>
	''' Returns the smaller of the two values, which caps an addend bound at the maximum sum.
	''' </summary>
	Private Shared Function GetLimitedRangeValue(ByVal currentValue As Integer, ByVal limitedValue As Integer) As Integer
		If currentValue > limitedValue Then
			Return limitedValue
		Else
			Return currentValue
		End If
	End Function

	''' <summary>
	''' Creates exercises
	''' </summary>
	Public Sub CreateExercises()
		Dim cntX As Integer
		Dim currentExercise As PictorialAdditionExercise

		' clear
		Me.Items.Clear()

		' Creates one exercise per value set; ExerciseIndex records its position, which EditItem
		' later passes to the answer bank.
		For cntX = 0 To Me.ValueSets.Count - 1
			currentExercise = New PictorialAdditionExercise(Me.ValueSets.Item(cntX))
			currentExercise.ExerciseIndex = cntX
			Me.Items.Add(currentExercise)
		Next
	End Sub

	''' <summary>
	''' Creates Structure (visual component - solution independent)
	''' </summary>
	Public Sub CreateStructure()
		' Create Structure
		Dim item As Exercise
		' Each exercise builds its tables and labels here; this must run before RefreshStructure,
		' which looks those labels up by key.
		For Each item In Me.Items
			item.CreateStructure()
		Next
	End Sub

	''' <summary>
	''' Refreshes the structure based on formatting information
	''' </summary>
	Public Sub RefreshStructure()
		Dim item As PictorialAdditionExercise
		Dim intImageSize As Integer = Me.AcquireImageSize

		' Every item is typed as PictorialAdditionExercise. Formatting comes before
		' CalculateDimensions because the widths come from the refreshed tables and labels.
		For Each item In Me.Items
			item.RefreshStructureFormat(Me.Appearance.MyFont, Me.Appearance.MyColor, Me.Appearance.MyKeyColor, intImageSize)
			item.RefreshExerciseNumber(Me.Numbering.MyFont, Me.Numbering.MyColor)
			item.CalculateDimensions()
		Next
	End Sub

	''' <summary>
	''' Maps the ImageSize choice to the size passed to each exercise's tables; any unlisted value
	''' falls back to 16, the same as Medium.
	''' </summary>
	Private Function AcquireImageSize() As Integer
		Select Case Me.ImageSize
			Case ImageSizeEnumeration.XSmall
				Return 8
			Case ImageSizeEnumeration.Small
				Return 12
			Case ImageSizeEnumeration.Medium
				Return 16
			Case ImageSizeEnumeration.Large
				Return 24
			Case ImageSizeEnumeration.XLarge
				Return 32
			Case Else
				Return 16
		End Select
	End Function

	''' <summary>
	''' Shuffles the collection
	''' </summary>
	Public Overrides Sub Shuffle()
		Dim objTCollection As New TCollection(Of PictorialAdditionValueSet)
		Dim modifiedItemCollection As New ItemCollection
		' A single scrambled index list reorders both collections, so each value set stays paired
		' with its exercise; Items must have at least as many entries as ValueSets.
		Dim objIntegers As TCollection(Of Integer) = MyMath.Utilities.GetScrambledIntegers(Me.ValueSets.Count)
		Dim cntI As Integer
		Dim addValOld As PictorialAdditionValueSet
		Dim itemOld As Exercise

		For cntI = 0 To Me.ValueSets.Count - 1
			objTCollection.Add(CType(Me.ValueSets.Item(objIntegers.Item(cntI)).Clone, PictorialAdditionValueSet))
			modifiedItemCollection.Add(CType(Me.Items.Item(objIntegers.Item(cntI)).Clone, Exercise))
		Next

		' Both collections are cleared and refilled from clones, so afterwards they hold new
		' copies rather than the objects held before the shuffle.
		Me.ValueSets.Clear()
		Me.Items.Clear()

		For Each addValOld In objTCollection
			Me.ValueSets.Add(CType(addValOld.Clone, PictorialAdditionValueSet))
		Next

		For Each itemOld In modifiedItemCollection
			Me.Items.Add(CType(itemOld.Clone, Exercise))
		Next
	End Sub

	''' <summary>
	''' Writes the Document Element XML
	''' </summary>
	Public Overrides Function WriteElement(ByVal writer As XmlTextWriter) As XmlTextWriter
		If writer Is Nothing Then Throw New ArgumentNullException("writer")

		' Layout is the set element holding General properties, then the base content, then a
		' ValueSets wrapper with one child per set; ReadElement expects this shape.
		writer.WriteStartElement(Me.ElementName, "http://www.zallalor.com")

		writer = XmlUtilities.WriteProperties(writer, Me, "General")

		writer = MyBase.WriteElement(writer)

		' begin: collection
		writer.WriteStartElement("ValueSets", "http://www.zallalor.com")
		Dim item As PictorialAdditionValueSet
		For Each item In Me.ValueSets
			writer = item.WriteXml(writer)
		Next
		writer.WriteEndElement()
		' end: collection

		writer.WriteEndElement()

		Return writer
	End Function


	''' <summary>
	''' Writes the Document options XML
	''' </summary>
	Public Overrides Function WriteOptions(ByVal writer As XmlTextWriter) As XmlTextWriter
		If writer Is Nothing Then Throw New ArgumentNullException("writer")

		writer = XmlUtilities.WriteProperties(writer, Me, "General")

		writer = MyBase.WriteOptions(writer)

		Return writer
	End Function

	''' <summary>
	''' Reads the Document Element from the xml file
	''' </summary>
	Public Overrides Sub ReadElement(ByVal iterator As XPathNodeIterator)
		If iterator Is Nothing Then Exit Sub
		XmlUtilities.ReadProperties(iterator, Me, "General")

		MyBase.ReadElement(iterator)

		' begin: collections
		Dim iterc As XPathNodeIterator = iterator.Current.SelectDescendants("ValueSets", "http://www.zallalor.com", True)
		iterc.MoveNext()
		iterc = iterc.Current.SelectChildren(XPathNodeType.Element)
		If iterc.Count > 0 Then
			While iterc.MoveNext
				Dim item As New PictorialAdditionValueSet
				item.ReadXml(iterc.Current.SelectChildren(XPathNodeType.Element))
				Me.ValueSets.Add(item)
			End While
		End If
		' end: collections
	End Sub


	''' <summary>
	''' Reads the Document Options from the xml file
	''' </summary>
	Public Overrides Sub ReadOptions(ByVal iterator As XPathNodeIterator)
		If iterator Is Nothing Then Exit Sub
		XmlUtilities.ReadProperties(iterator, Me, "General")

		MyBase.ReadOptions(iterator)
	End Sub

	''' <summary>
	''' Returns True only when the exercise's Edit returns True, after its answer-bank entry at
	''' ExerciseIndex is replaced; every other path falls through with the Boolean default of False.
	''' </summary>
	Public Overrides Function EditItem(ByVal item As Items.Item) As Boolean
		If item Is Nothing Then Exit Function
		If item.ItemType <> ItemTypeEnumeration.Exercise Then Exit Function

		Dim ite As PictorialAdditionExercise = TryCast(item, PictorialAdditionExercise)

		' check point
		If ite Is Nothing Then
			Exit Function
		End If

		If ite.Edit Then
			Me.AnswerBank.ChangeAnswerBank(ite.ExerciseIndex, ite.AcquireFormattedSolution)

			Return True
		End If
	End Function

	Public Overrides Function EditElement1() As Boolean
		' The dialog edits a clone, so cancelling leaves the current library unchanged.
		Dim staticFormImageSelector As New FormImageSelector(CType(Me.ImageItems.Clone, TCollection(Of SmallImageItem)))
		Dim drDialogResult As DialogResult = staticFormImageSelector.ShowDialog

		If drDialogResult = DialogResult.OK Then
			Me._imageItems = CType(staticFormImageSelector.ImageItems.Clone, TCollection(Of SmallImageItem))
			staticFormImageSelector.Dispose()
			' Regenerates so that the new exercises draw from the edited library.
			Me.ExerciseSetGenerate()
			Return True
		End If
		staticFormImageSelector.Dispose()
	End Function

	''' <summary>
	''' Clone this object. No need to write new properties in this
	''' </summary>
	Public Overrides Function Clone() As Object
		' MemberwiseClone copies every reference field as is; only ValueSets is replaced with a
		' cloned collection here, so before the base Clone runs, the copy still shares ImageItems,
		' both addend objects and LimitSums with the original.
		Dim newObj As PictorialAddition = CType(Me.MemberwiseClone, PictorialAddition)
		newObj._valueSets = CType(Me.ValueSets.Clone, TCollection(Of PictorialAdditionValueSet))
		newObj = CType(MyBase.Clone(newObj), PictorialAddition)

		Return newObj
	End Function

#End Region
End Class
