' Defines a worksheet of number word problems built from a fixed catalogue of 46 problem
' templates, each with an index from 1000 up and an on/off flag, plus the set that draws random
' values for the templates that are switched on. GenerateNewData fills ValueSets. CreateExercises
' then turns each value set into one exercise, and the structure and layout passes size those
' exercises for the page. ValueSets and Items are kept in the same order, one exercise per value
' set, and Shuffle and EditItem depend on that pairing. Saving writes the settings, the value sets
' and each template's index and active flag to XML. Reading rebuilds these and restores each
' template's wording from its index.
Option Strict On
Option Explicit On

Imports System.ComponentModel
Imports VisualHint.SmartPropertyGrid
Imports ZallaLor.MathResourceStudio5.Items
Imports ZallaLor.MathResourceStudio5.DocData
Imports ZallaLor.MathResourceStudio5.Enumerations
Imports ZallaLor.MathResourceStudio5.MyCollections
Imports System.Xml.XPath
Imports ZallaLor.MathResourceStudio5.MyMath

Namespace Algebra
''' <summary>
''' One catalogue entry: the template's index, its display text and whether it is offered when
''' values are generated. Every field is an Integer, a String or a Boolean, so the MemberwiseClone
''' in Clone gives a copy that shares nothing the caller can change.
''' </summary>
Public Class NumberProblem
	Implements ICloneable

#Region "Declarations"
	''' <summary>
	''' Template key, from 1000 through 1045 for the built-in catalogue; GetProblemValue maps it to
	''' wording.
	''' </summary>
	Private _index As Integer
	Private _value As String
	Private _active As Boolean
#End Region

#Region "Properties"
	Public Property Index() As Integer
		Get
			Return _index
		End Get
		Set(ByVal value As Integer)
			_index = value
		End Set
	End Property

	Public Property Value() As String
		Get
			Return _value
		End Get
		Set(ByVal value As String)
			_value = value
		End Set
	End Property

	Public Property Active() As Boolean
		Get
			Return _active
		End Get
		Set(ByVal value As Boolean)
			_active = value
		End Set
	End Property
#End Region

#Region "Methods"
	Public Function Clone() As Object Implements System.ICloneable.Clone
		Return Me.MemberwiseClone()
	End Function
#End Region

#Region "Save and Open"
	''' <summary>
	''' Writes only the index and active attributes, not Value, so the wording is never stored in
	''' the file and is looked up again by index on read. Returns the same writer so callers can
	''' chain calls; a null writer is passed through unchanged.
	''' </summary>
	Public Function WriteXml(ByVal writer As System.Xml.XmlTextWriter) As System.Xml.XmlTextWriter
		If Not writer Is Nothing Then
			writer.WriteStartElement("problem")
			writer.WriteAttributeString("index", Index.ToString(System.Globalization.CultureInfo.InvariantCulture))
			' CStr of a Boolean gives "True" or "False", which CBool in ReadXml parses back.
			writer.WriteAttributeString("active", CStr(Active))
			writer.WriteEndElement()
		End If
		Return writer
	End Function

	''' <summary>
	''' Reads the attributes by position, not by name: first the index, then the active flag. This
	''' matches the order WriteXml writes them in, so swapping either side breaks the round trip.
	''' </summary>
	Public Sub ReadXml(ByVal iterator As System.Xml.XPath.XPathNodeIterator)
		If Not iterator Is Nothing Then
			iterator.Current.MoveToFirstAttribute()
			Index = Utilities.IntegerStringToInvariantInteger(iterator.Current.Value)
			iterator.Current.MoveToNextAttribute()
			Active = CBool(iterator.Current.Value)
		End If
	End Sub
#End Region

End Class

Public Class NumberProblems
	Inherits ExerciseSet

#Region "Delararions"
	''' <summary>
	''' One entry per generated exercise, kept in step with Items.
	''' </summary>
	Private _valueSets As New TCollection(Of NumberProblemsValueSet)
	Private _problems As New TCollection(Of NumberProblem)
	''' <summary>
	''' Default layout value; the type converter on ExercisesPerRow decides which other strings are
	''' offered.
	''' </summary>
	Private _exercisesPerRow As String = "Auto"
	Private _selectProblems As String = String.Empty
	''' <summary>
	''' Default base value range is 2 to 10, so generated values fall in that span unless the user
	''' changes it.
	''' </summary>
	Private _rangeHigh As Integer = 10
	Private _rangeLow As Integer = 2
#End Region

#Region "Properties"
	Public ReadOnly Property ValueSets() As TCollection(Of NumberProblemsValueSet)
		Get
			Return _valueSets
		End Get
	End Property

	Public ReadOnly Property Problems() As TCollection(Of NumberProblem)
		Get
			Return _problems
		End Get
	End Property

	<Browsable(True), TypeConverter(GetType(Properties.TypeConverters.ConverterQuestionsPerRowLimited2))> Public Overrides Property ExercisesPerRow() As String
		Get
			Return _exercisesPerRow
		End Get
		Set(ByVal value As String)
			_exercisesPerRow = value
		End Set
	End Property

	''' <summary>
	''' Used as the grid's edit-button hook; the button opens the selector through EditElement1, and
	''' the setter stores an empty string whatever is assigned.
	''' </summary>
	<TypeConverter(GetType(Properties.TypeConverters.ConverterGeneric))> Public Property SelectProblems() As String
		Get
			Return _selectProblems
		End Get
		Set(ByVal Value As String)
			Value = String.Empty
			_selectProblems = Value
		End Set
	End Property

	''' <summary>
	''' The grid validator limits this to -999 through 999, which matches the range text shown in
	''' GetProperties.
	''' </summary>
	<PropertyValidator(GetType(PropertyValidatorMinMax), New Object() {-999, 999}), Browsable(True)> Public Property RangeHigh() As Integer
		Get
			Return _rangeHigh
		End Get
		Set(ByVal Value As Integer)
			_rangeHigh = Value
		End Set
	End Property

	<PropertyValidator(GetType(PropertyValidatorMinMax), New Object() {-999, 999}), Browsable(True)> Public Property RangeLow() As Integer
		Get
			Return _rangeLow
		End Get
		Set(ByVal Value As Integer)
			_rangeLow = Value
		End Set
	End Property
#End Region

#Region "Properties Methods"
	''' <summary>
	''' Adds this set's own rows between the shared rows that GetInitialProperties and
	''' GetFinalProperties supply. Rows tagged DocumentRefresh change only the layout; the two range
	''' rows are tagged ExerciseSetGenerate, so editing them creates new values.
	''' </summary>
	Public Overrides Sub GetProperties(ByVal propGrid As VisualHint.SmartPropertyGrid.PropertyGrid)
		If propGrid Is Nothing Then
			Throw New System.ArgumentNullException("propGrid")
		End If

		Dim pNew As VisualHint.SmartPropertyGrid.PropertyEnumerator = Nothing
		Dim pLast As VisualHint.SmartPropertyGrid.PropertyEnumerator = Nothing

		pNew = GetInitialProperties(propGrid)

		pLast = propGrid.AppendProperty(pNew, 2, "Answer Lines", Me, "AnswerLine", "")
		pLast.Property.Feel = propGrid.GetRegisteredFeel("checkbox")
		pLast.Property.Value.Look = New VisualHint.SmartPropertyGrid.PropertyCheckboxLook
		pLast.Property.Tag = PropertyTagEnumeration.DocumentRefresh
		pLast.Property.Comment = "Determines whether an answer line is provided for each exercise."

		pLast = propGrid.AppendProperty(pNew, 12, "Problems", Me, "SelectProblems", "")
		pLast.Property.Feel = propGrid.GetRegisteredFeel("editbutton")
		pLast.Property.Tag = PropertyTagEnumeration.DocumentRefresh
		pLast.Property.Comment = "Opens the problems selector."

		' The limits are formatted in the current culture for display; in an English culture the
		' text reads "-999 to 999".
		Dim valNumber1 As String = (-999).ToString("N0", System.Globalization.CultureInfo.CurrentCulture)
		Dim valSpace1 As String = " to "
		Dim valNumber2 As String = (999).ToString("N0", System.Globalization.CultureInfo.CurrentCulture)
		Dim propertyRange As String = valNumber1 & valSpace1 & valNumber2

		pLast = propGrid.AppendProperty(pNew, 1, "Base Value High", Me, "RangeHigh", "")
		pLast.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate
		pLast.Property.Comment = "Sets the high end of the base value range from which all values in the problems are generated. The base value may or may not appear in the problem or the solution. Valid values: " & propertyRange

		pLast = propGrid.AppendProperty(pNew, 1, "Base Value Low", Me, "RangeLow", "")
		pLast.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate
		pLast.Property.Comment = "Sets the low end of the base value range from which all values in the problems are generated. The base value may or may not appear in the problem or the solution. Valid values: " & propertyRange

		GetFinalProperties(propGrid)

	End Sub
#End Region

#Region "Methods"
	''' <summary>
	''' ElementName is also the XML element name that WriteElement opens, so changing it changes the
	''' saved file format.
	''' </summary>
	Public Sub New()
		ElementName = "Algebra.NumberProblems"
		Name = "Number Problems"
		Me.Instructions.Text = "Solve."
		Me.HasAnswerBank = True
	End Sub

	''' <summary>
	''' Builds the 46 built-in templates, indexes 1000 through 1045, with only the first six (1000
	''' to 1005) active. This is the starting selection when nothing has been loaded or chosen.
	''' </summary>
	Private Sub LoadDefaultNumberProblems()
		Dim index As Integer = 1000
		Dim problem As NumberProblem
		For p As Integer = 0 To 45
			problem = New NumberProblem
			problem.Index = index
			problem.Value = GetProblemValue(index)
			If p < 6 Then problem.Active = True
			Problems.Add(problem)
			index += 1
		Next
	End Sub

	''' <summary>
	''' Maps a template index to its display wording, with the equation after the text. Any index
	''' outside 1000–1045 falls to Case Else and gets the same wording as 1000.
	''' </summary>
	Private Shared Function GetProblemValue(ByVal index As Integer) As String
		Select Case index
			Case 1000
				Return "A number increased by x is y.  n+x=y"
			Case 1001
				Return "A number decreased by x is y. n-x=y"
			Case 1002
				Return "x more than a number is y.  x+n=y"
			Case 1003
				Return "x less than a number is y.  x-n=y"
			Case 1004
				Return "A fraction of a number is y.  f*n=y"
			Case 1005
				Return "The sum of a number and x is y.  n+x=y"
			Case 1006
				Return "The product of x and a number is y.  x*n=y"
			Case 1007
				Return "The quotient of a number and x is y.  n/x=y"
			Case 1008
				Return "x times a number is y.  x*n=y"
			Case 1009
				Return "The sum of x consecutive numbers is y.  n+(n+1)+(n+2)=y"
			Case 1010
				Return "The sum of x consecutive odd numbers is y.  n+(n+2)+(n+4)=y"
			Case 1011
				Return "The sum of x consecutive even numbers is y.  n+(n+2)+(n+4)=y"
			Case 1012
				Return "A fraction of a number decreased by x is y.  f*n-x=y"
			Case 1013
				Return "A fraction of a number increased by y is y.  f*n+x=y"
			Case 1014
				Return "x times a number increased by y is z.  x*n+y=z"
			Case 1015
				Return "x times a number decreased by y is z.  x*n-y=z"
			Case 1016
				Return "x more than y times a number is z.  y*n+x=z"
			Case 1017
				Return "x less than y times a number is z.  y*n-x=z"
			Case 1018
				Return "The quotient of a number and x increased by y is z.  n/x+y=z"
			Case 1019
				Return "One number is x times another. Their sum is y. n+(x*n)=y"
			Case 1020
				Return "The sum of two numbers is y. One number is x less than the other.  n+(n-x)=y"
			Case 1021
				Return "The product of two numbers is y. One number is x less than the other.  n*(n-x)=y"
			Case 1022
				Return "One of two numbers is x more than the other. The sum of the numbers is y.  n+(n+x)=y"
			Case 1023
				Return "x times the sum of a number and y times the number is z.   x(n+y*n)=z"
			Case 1024
				Return "The sum of two numbers is y. The larger number is x times the smaller number.  n+(n*x)=y"
			Case 1025
				Return "One of two numbers is a fraction of the other number. The sum of the numbers is y.  n+(f*n)=y"
			Case 1026
				Return "x times the difference of y minus a number is z.  x*(y-n)=z"
			Case 1027
				Return "The sum of two numbers is x. The difference of the same two numbers is y.  n-(x-n)=y"
			Case 1028
				Return "The difference of two numbers is x. The larger number is y more than z times the smaller number.  (z*n+y)-n=z"
			Case 1029
				Return "The greater of two numbers is x less than y times the smaller. Their sum is z.  (n*y-x)+n=z"
			Case 1030
				Return "x times a number equals y less than z times the number.   x*n=(z*n)-y"
			Case 1031
				Return "x is equal to the product of y and some number. Find the number.  x=y*n"
			Case 1032
				Return "The difference of a number and x is equal to y. What is the number?  n-x=y"
			Case 1033
				Return "x is equal to the quotient of a number and y. Find the number?  x=n/y"
			Case 1034
				Return "The product of x and some number is equal to the sum of that number and y.   x*n=n+y"
			Case 1035
				Return "One number is x more than another number. The sum of the larger number and twice the smaller number is y.  (n+x)+2n=y"
			Case 1036
				Return "When a number is divided by x, the result is y.  n/x=y"
			Case 1037
				Return "If the product of x and a number is increased by y, the result is z.  x*n+y=z"
			Case 1038
				Return "x more than y times a number is equal to the number increased by z.   y*n+x=n+z"
			Case 1039
				Return "The sum of the first and third of three consecutive numbers is x.  n+(n+2)=x"
			Case 1040
				Return "The sum of the largest and y times the smallest of three consecutive integers is x.  (n+2)+(n*y)=x"
			Case 1041
				Return "Find two consecutive even integers such that y times the smaller decreased by the larger is x.  (n*y)-(n+2)=x"
			Case 1042
				Return "Find two consecutive odd integers such that y times the larger decreased by the smaller is x.  ((n+2)*y)-n=x"
			Case 1043
				Return "x more than the second of three consecutive even integers is the same as the difference between the third and y times the first.  (n+2)+x=(y*n)-(n+4)"
			Case 1044
				Return "One number x more than another number. The sum of y times the larger number and z times the smaller number is w.  (y*(n+12))+(z*n)=w"
			Case 1045
				Return "The sum of three numbers is x. The largest number is y times the smallest, and the smallest is z less than the middle number.   n+(n+z)+(n*y)=x"
			Case Else
				Return "A number increased by x is y.  n+x=y"
		End Select
	End Function

#Region "Create"
	''' <summary>
	''' The order matters: new values first, then one exercise per value set, then each exercise
	''' builds its structure, and only then does the base class run its own generate step.
	''' </summary>
	Public Overrides Sub ExerciseSetGenerate()
		GenerateNewData()
		CreateExercises()
		CreateStructure()
		MyBase.ExerciseSetGenerate()
	End Sub

#End Region

#Region "Open or Read into"
	Public Overrides Sub SetupAfterOpen(ByVal width As Integer)
		' Text and solution come from the file: recalculating would draw new random wording.
		CreateExercises()
		' Structure is built before RefreshStructure, because the formatting and measuring calls
		' work on the structure that CreateStructure builds.
		CreateStructure()
		RefreshStructure()
		MyBase.SetupAfterOpen(width)
	End Sub
#End Region

#Region "Update"
	''' <summary>
	''' The base refresh runs first, then fonts, colours and sizes are applied to every exercise
	''' again.
	''' </summary>
	Public Overrides Sub Refresh()
		MyBase.Refresh()
		RefreshStructure()
	End Sub

	Public Overrides Sub ExerciseSetUpdate()
		MyBase.ExerciseSetUpdate()
	End Sub
#End Region

#Region "Specific"
	''' <summary>
	''' For each exercise, picks a random active template and two random values in the base range,
	''' lets the value set compute its solution, and keeps it if no earlier set has the same
	''' template and solution. Each exercise makes up to 1001 tries; the 1001st is kept even if it
	''' is a duplicate and is counted. So ValueSets always ends with exactly NumberOfExercises
	''' entries, for example 20 exercises give 20 value sets.
	''' </summary>
	Public Overrides Sub GenerateNewData()

		'Load default problems please.
		If Problems.Count = 0 Then LoadDefaultNumberProblems()

		Dim value1 As Integer
		Dim value2 As Integer
		Dim problemIndex As Integer
		Dim valueSet As NumberProblemsValueSet = Nothing
		Dim actualLowValue As Integer = RangeLow
		Dim actualHighValue As Integer = RangeHigh

		'create local copy of the active problems.
		Dim activeProblems As New TCollection(Of NumberProblem)
		' Only clones of active templates are used, so drawing never touches the user's catalogue.
		For Each problem As NumberProblem In Problems
			If problem.Active Then
				activeProblems.Add(CType(problem.Clone, NumberProblem))
			End If
		Next
		' If nothing is active, the first template is used alone; Problems cannot be empty here,
		' because the defaults were loaded above when it was.
		If activeProblems.Count = 0 Then activeProblems.Add(CType(Problems(0).Clone, NumberProblem))

		'Make sure ranges are valid for generating new data.
		actualLowValue = Utilities.CheckMinValue(actualLowValue, actualHighValue)

		' Resetting the list and the counter here makes each generation start fresh, and
		' IsDuplicate compares only against sets made in this run.
		ValueSets.Clear()
		DuplicateCount = 0

		For exer As Integer = 0 To NumberOfExercises - 1
			For Tryy As Integer = 0 To 1000
				' A new value set is made on every try, so a rejected try leaves nothing behind.
				valueSet = New NumberProblemsValueSet
				'select problem
				problemIndex = MyRandom.Next(0, activeProblems.Count)

				'select first value
				value1 = MyRandom.Next(actualLowValue, actualHighValue + 1)
				' The upper argument is RangeHigh + 1, so with an exclusive upper bound RangeHigh
				' itself can be drawn; with the defaults 2 and 10, values run from 2 to 10.
				valueSet.GeneratedValue1 = value1

				'select second value
				value2 = MyRandom.Next(actualLowValue, actualHighValue + 1)
				valueSet.GeneratedValue2 = value2

				'assign problem index
				valueSet.ProblemIndex = activeProblems(problemIndex).Index
				' The solution has to be calculated before IsDuplicate, because the duplicate
				' check compares solutions.
				valueSet.CalculateSolution()
				If Not IsDuplicate(valueSet) Then
					ValueSets.Add(valueSet)
					Exit For
				Else
					'item is a duplicate
					If Tryy = 1000 Then
						' After 1000 rejected tries the duplicate is kept, so the set is never
						' short of exercises; DuplicateCount records how many of these were forced
						' in.
						ValueSets.Add(valueSet)
						DuplicateCount += 1
					End If
				End If
			Next
		Next
		' Raises the flag only when at least one duplicate was forced in; otherwise ShowDuplicates
		' keeps whatever value it already had.
		If DuplicateCount > 0 Then ShowDuplicates = True
	End Sub

	''' <summary>
	''' Two sets count as duplicates when they use the same template and reach the same solution,
	''' even if their generated values differ. For example, n+x=y with 3 and 7 and with 4 and 6 both
	''' give the same y if that is the solution stored.
	''' </summary>
	Private Function IsDuplicate(ByVal valueSet As NumberProblemsValueSet) As Boolean
		For V As Integer = 0 To ValueSets.Count - 1
			If ValueSets(V).ProblemIndex = valueSet.ProblemIndex _
			 And ValueSets(V).ProblemSolution = valueSet.ProblemSolution Then
				Return True
			End If
		Next
		Return False
	End Function

	Private Sub SetSolutions()
		For Each valueSet As NumberProblemsValueSet In Me.ValueSets
			valueSet.CalculateSolution()
		Next
	End Sub

	''' <summary>
	''' Rebuilds Items from scratch, one exercise per value set. ExerciseIndex is the position in
	''' ValueSets, which EditItem later uses to find the matching answer bank entry.
	''' </summary>
	Public Sub CreateExercises()
		Me.Items.Clear()
		Dim newExercise As NumberProblemsExercise
		For V As Integer = 0 To Me.ValueSets.Count - 1
			newExercise = New NumberProblemsExercise(Me.ValueSets(V))
			newExercise.ExerciseIndex = V
			Me.Items.Add(newExercise)
		Next

	End Sub

	Public Sub CreateStructure()
		For Each exer As Exercise In Me.Items
			exer.CreateStructure()
		Next
	End Sub

	''' <summary>
	''' Formatting and numbering are applied to every exercise before any is measured, so
	''' CalculateDimensions sees the final fonts.
	''' </summary>
	Public Sub RefreshStructure()

		For Each exercise As NumberProblemsExercise In Me.Items
			exercise.RefreshStructureFormat(Me.Appearance.MyFont, Me.Appearance.MyColor, Me.Appearance.MyKeyColor)
			exercise.RefreshExerciseNumber(Me.Numbering.MyFont, Me.Numbering.MyColor)
		Next
		For Each exercise As NumberProblemsExercise In Me.Items
			exercise.CalculateDimensions()
		Next
	End Sub

	''' <summary>
	''' Gives each exercise the column width minus the widest answer label and fixed gaps: 4, plus 8
	''' more when there are several columns. For example, a 300 wide column with a widest label of
	''' 60 gives 236 with one column and 228 with two.
	''' </summary>
	Public Overrides Sub AdjustQuestionsToFitColumnWidth(ByVal columnWidth As Integer, ByVal numberOfItemColumns As Integer)
		Dim maxWidth As Integer
		' maxWidth starts at 0, so with no items, or all labels zero wide, the full width minus
		' the gaps is passed on.
		For Each exercise As NumberProblemsExercise In Me.Items
			If exercise.AcquireAnswerLabelWidth() > maxWidth Then
				maxWidth = exercise.AcquireAnswerLabelWidth()
			End If
		Next
		Dim adjustWidth As Integer
		If numberOfItemColumns > 1 Then
			adjustWidth = columnWidth - maxWidth - 4 - 8
		Else
			adjustWidth = columnWidth - maxWidth - 4
		End If
		For Each exercise As NumberProblemsExercise In Me.Items
			exercise.ReCalculateDimensions(adjustWidth)
		Next

		'tell items widths have been adjusted
		SetAnswerLines()
	End Sub

	''' <summary>
	''' Every answer line gets the width of the widest answer label, so lines line up across the
	''' set; whether they are shown comes from the shared AnswerLine setting.
	''' </summary>
	Public Sub SetAnswerLines()
		Dim aw As Integer
		Dim maxWidth As Integer
		For Each exercise As NumberProblemsExercise In Me.Items
			aw = exercise.AcquireAnswerLabelWidth()
			If aw > maxWidth Then
				maxWidth = aw
			End If
		Next
		For Each exercise As NumberProblemsExercise In Me.Items
			exercise.AnswerLineWidth = maxWidth
			exercise.SetAnswerLineVisibility(AnswerLine)
		Next
	End Sub

	''' <summary>
	''' Uses one random permutation for both ValueSets and Items, so each value set stays with its
	''' own exercise. Items must have at least as many entries as ValueSets, which CreateExercises
	''' ensures.
	''' </summary>
	Public Overrides Sub Shuffle()
		Dim newValueSets As New TCollection(Of NumberProblemsValueSet)
		Dim exercises As New ItemCollection
		Dim scrambledNumbers As TCollection(Of Integer) = Utilities.GetScrambledIntegers(Me.ValueSets.Count)
		For I As Integer = 0 To ValueSets.Count - 1
			newValueSets.Add(CType(ValueSets(scrambledNumbers(I)).Clone, NumberProblemsValueSet))
			exercises.Add(CType(Me.Items(scrambledNumbers(I)).Clone, Exercise))
		Next

		'take out the old items from the collections
		ValueSets.Clear()
		Me.Items.Clear()
		'add in the new items to the collections
		For Each theNewValueSet As NumberProblemsValueSet In newValueSets
			ValueSets.Add(CType(theNewValueSet.Clone, NumberProblemsValueSet))
		Next
		For Each theNewExercise As Exercise In exercises
			Me.Items.Add(CType(theNewExercise.Clone, Exercise))
		Next
	End Sub
#End Region

#Region "Save and Open"
	''' <summary>
	''' Writes the full saved form inside one element named by ElementName: general properties, base
	''' class data, every value set, then every template's index and active flag.
	''' </summary>
	Public Overrides Function WriteElement(ByVal writer As System.Xml.XmlTextWriter) As System.Xml.XmlTextWriter
		If writer Is Nothing Then
			Throw New System.ArgumentNullException("writer")
		End If

		'******************COMMON TO ALL ELEMENTS*************************************************'
		writer.WriteStartElement(Me.ElementName, "http://www.zallalor.com")
		' The "General" properties are written first, and ReadElement reads them back first, in
		' the same order.
		writer = XmlUtilities.WriteProperties(writer, Me, "General")
		'*****************************************************************************************'

		'base values
		writer = MyBase.WriteElement(writer)

		writer.WriteStartElement("ValueSets", "http://www.zallalor.com")
		For Each valueSet As NumberProblemsValueSet In Me.ValueSets
			writer = valueSet.WriteXml(writer)
		Next
		writer.WriteEndElement()

		writer.WriteStartElement("Problems", "http://www.zallalor.com")
		For Each problem As NumberProblem In Me.Problems
			writer = problem.WriteXml(writer)
		Next
		writer.WriteEndElement()

		'******************COMMON TO ALL ELEMENTS****************************'
		writer.WriteEndElement()
		'********************************************************************'

		Return writer
	End Function

	''' <summary>
	''' Unlike WriteElement, this opens no wrapping element and writes no value sets: only settings
	''' and the template selection are stored as reusable options.
	''' </summary>
	Public Overrides Function WriteOptions(ByVal writer As System.Xml.XmlTextWriter) As System.Xml.XmlTextWriter
		If writer Is Nothing Then
			Throw New System.ArgumentNullException("writer")
		End If

		'******************COMMON TO ALL ELEMENTS*************************************************'
		writer = XmlUtilities.WriteProperties(writer, Me, "General")
		'*****************************************************************************************'

		'base values
		writer = MyBase.WriteOptions(writer)

		writer.WriteStartElement("Problems", "http://www.zallalor.com")
		For Each problem As NumberProblem In Me.Problems
			writer = problem.WriteXml(writer)
		Next
		writer.WriteEndElement()

		Return writer
	End Function

	''' <summary>
	''' Rebuilds value sets and templates from the sections written by WriteElement. Both
	''' collections are added to, not cleared first. The wording of each template is looked up again
	''' from its index, because the file stores only the index and the active flag.
	''' </summary>
	Public Overrides Sub ReadElement(ByVal iterator As System.Xml.XPath.XPathNodeIterator)
		If Not iterator Is Nothing Then

			'******************COMMON TO ALL ELEMENTS*****************************************'
			XmlUtilities.ReadProperties(iterator, Me, "General")
			'********************************************************************************'

			MyBase.ReadElement(iterator)

			Dim iterChild As XPathNodeIterator
			' Finds the ValueSets section; each child element is read into a new value set through
			' that element's own child elements.
			Dim iterProblems As XPathNodeIterator = iterator.Current.SelectDescendants("ValueSets", "http://www.zallalor.com", True)
			iterProblems.MoveNext()
			iterProblems = iterProblems.Current.SelectChildren(XPathNodeType.Element)
			If iterProblems.Count > 0 Then
				Dim valueSet As NumberProblemsValueSet
				While iterProblems.MoveNext()
					valueSet = New NumberProblemsValueSet
					iterChild = iterProblems.Current.SelectChildren(XPathNodeType.Element)
					valueSet.ReadXml(iterChild)
					ValueSets.Add(valueSet)
				End While
			End If


			Dim problem As NumberProblem
			' The count checks skip a file that has no Problems section or an empty one, and leave
			' Problems as it is.
			Dim itemIterator As XPathNodeIterator = iterator.Current.SelectDescendants("Problems", "http://www.zallalor.com", True)
			If itemIterator.Count > 0 Then
				itemIterator.MoveNext()
				itemIterator = itemIterator.Current.SelectChildren(XPathNodeType.Element)
				If itemIterator.Count > 0 Then
					While itemIterator.MoveNext()
						problem = New NumberProblem
						iterChild = itemIterator.Current.SelectChildren(XPathNodeType.Element)
						problem.ReadXml(iterChild)
						' Uses the index read from the file to restore the wording; an unknown
						' index gets the Case Else wording.
						problem.Value = GetProblemValue(problem.Index)
						Problems.Add(problem)
					End While
				End If
			End If
		End If

	End Sub

	''' <summary>
	''' Reads what WriteOptions wrote: general settings, base options and the template selection,
	''' with no value sets.
	''' </summary>
	Public Overrides Sub ReadOptions(ByVal iterator As System.Xml.XPath.XPathNodeIterator)
		If Not iterator Is Nothing Then

			'******************COMMON TO ALL ELEMENTS*****************************************'
			XmlUtilities.ReadProperties(iterator, Me, "General")
			'********************************************************************************'


			MyBase.ReadOptions(iterator)


			Dim iterChild As XPathNodeIterator
			Dim problem As NumberProblem
			Dim itemIterator As XPathNodeIterator = iterator.Current.SelectDescendants("Problems", "http://www.zallalor.com", True)
			If itemIterator.Count > 0 Then
				itemIterator.MoveNext()
				itemIterator = itemIterator.Current.SelectChildren(XPathNodeType.Element)
				If itemIterator.Count > 0 Then
					While itemIterator.MoveNext()
						problem = New NumberProblem
						iterChild = itemIterator.Current.SelectChildren(XPathNodeType.Element)
						problem.ReadXml(iterChild)
						problem.Value = GetProblemValue(problem.Index)
						Problems.Add(problem)
					End While
				End If
			End If
		End If
	End Sub
#End Region

	''' <summary>
	''' Returns False for anything that is not a NumberProblemsExercise or when the edit is
	''' cancelled. After a confirmed edit, the answer bank entry at the exercise's position is
	''' replaced with the new formatted solution.
	''' </summary>
	Public Overrides Function EditItem(ByVal item As Item) As Boolean
		If item Is Nothing OrElse item.ItemType <> ItemTypeEnumeration.Exercise Then Return False
		Dim exercise As NumberProblemsExercise = TryCast(item, NumberProblemsExercise)
		If exercise Is Nothing Then Return False
		If exercise.Edit() Then
			Me.AnswerBank.ChangeAnswerBank(exercise.ExerciseIndex, exercise.AcquireFormattedSolution())
			Return True
		End If
		Return False
	End Function

	''' <summary>
	''' Opens the problem selector on the current catalogue. On OK the selector's collection
	''' replaces Problems and the set is generated again, so the new selection takes effect at once;
	''' the Using block disposes the dialog on either path.
	''' </summary>
	Public Overrides Function EditElement1() As Boolean
		Dim result As System.Windows.Forms.DialogResult

		Using selectorDialog As New ProblemSelector(Problems)
			result = selectorDialog.ShowDialog()
			If result = System.Windows.Forms.DialogResult.OK Then
				_problems = selectorDialog.Problems
				Me.ExerciseSetGenerate()
				Return True
			End If
		End Using
		Return False
	End Function

	''' <summary>
	''' The memberwise copy gets its own cloned ValueSets collection, but keeps the same Problems
	''' collection instance as the original; the base class Clone then finishes the copy.
	''' </summary>
	Public Overrides Function Clone() As Object
		Dim copy As NumberProblems = CType(Me.MemberwiseClone(), NumberProblems)
		copy._valueSets = CType(Me.ValueSets.Clone(), TCollection(Of NumberProblemsValueSet))
		copy = CType(MyBase.Clone(copy), NumberProblems)
		Return copy
	End Function
#End Region

End Class
End Namespace
