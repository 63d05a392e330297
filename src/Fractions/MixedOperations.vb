' Generates, formats, shuffles, copies and saves a set of two-fraction exercises whose operations
' come from a bit-flag setting. Generation picks an operation from the selected flags for each
' problem. It draws denominators from a pipe-separated list, numerators and range values at
' random, and rejects repeats; each accepted problem is stored as a value set. Exercises are then
' built one per value set, in the same order, and each exercise holds a reference to its value
' set. Solutions are computed on the value sets, structures on the exercises, and a final
' formatting pass applies fonts, numbering and matching answer lines.
Imports System.ComponentModel
Imports System.Xml
Imports System.Xml.XPath

Imports ZallaLor.MathResourceStudio5.Enumerations
Imports ZallaLor.MathResourceStudio5.MyControls
Imports VisualHint.SmartPropertyGrid
Imports ZallaLor.MathResourceStudio5.Properties.Editors
Imports ZallaLor.MathResourceStudio5.Properties.TypeConverters

Namespace Fractions

    ''' <summary>
    ''' The value set at position i in ValueSets and the exercise at position i in Items belong
    ''' together: CreateExercises, Shuffle and Clone all pair them by index, so any change to one
    ''' collection's order must be made to the other.
    ''' </summary>
    Public Class MixedOperations
        Inherits DocData.ExerciseSet

#Region " Class Declarations "

#Region " Variable Declarations "

        ''' <summary>
        ''' Generated problems, one per exercise after GenerateNewData; ReadElement appends to it,
        ''' and CreateExercises, Shuffle, Clone and WriteElement all read it.
        ''' </summary>
        Private _valueSets As MyCollections.TCollection(Of MixedOperationsValueSet) = New MyCollections.TCollection(Of MixedOperationsValueSet)
        ''' <summary>
        ''' Bit flags decoded by GetSelectedOperationsArray: 1 addition, 2 subtraction, 4
        ''' multiplication, 8 division; a value that selects none of them falls back to addition.
        ''' </summary>
        Private _operations As OperationEnumerations = OperationEnumerations.Addition
        ''' <summary>
        ''' Pipe-separated denominator choices, handed to MyMath.Utilities.GetRandomIntegerArray
        ''' when problems are generated.
        ''' </summary>
        Private _denominators As String = "3|4|5|6|8"
        ''' <summary>
        ''' When True, the second fraction of each problem reuses the first fraction's denominator
        ''' instead of drawing its own.
        ''' </summary>
        Private _commonDenominators As Boolean = True
        ''' <summary>
        ''' Upper end of the range for the third Fraction constructor argument; the grid attribute
        ''' limits it to 0 to 99, but the setter itself accepts any value.
        ''' </summary>
        Private _rangeHigh As Integer = 9
        ''' <summary>
        ''' Lower end of the same range; GenerateNewData passes it through
        ''' MyMath.Utilities.CheckMinValue together with the high value before using it.
        ''' </summary>
        Private _rangeLow As Integer = 1

#End Region

#Region " Public Property Declarations "

        ''' <summary>
        ''' Read-only, so callers can change the contents but cannot swap the collection; Clone
        ''' replaces it through the field instead.
        ''' </summary>
        Public ReadOnly Property ValueSets() As MyCollections.TCollection(Of MixedOperationsValueSet)
            Get
                Return _valueSets
            End Get
        End Property

        ''' <summary>
        ''' The four display strings line up with the four flag bits, and GetProperties sizes the
        ''' grid row by their count.
        ''' </summary>
        <PropertyValueDisplayedAs(New String() {"Addition", "Subtraction", "Multiplication", "Division"}), Browsable(True)> Public Property Operations() As OperationEnumerations
            Get
                Return _operations
            End Get
            Set(ByVal value As OperationEnumerations)
                _operations = value
            End Set
        End Property

        ' Possible values of fraction denominator.
        <Browsable(True), _
        Editor(GetType(EditorDenominators), GetType(Drawing.Design.UITypeEditor)), _
        TypeConverter(GetType(ConverterGeneric))> Public Property Denominators() As String
            Get
                Return _denominators
            End Get
            Set(ByVal value As String)
                _denominators = value
            End Set
        End Property

        ' Common denominator for all fractions in a given problem.
        <PropertyValueDisplayedAs(New String() {"", ""}), Browsable(True)> Public Property CommonDenominators() As Boolean
            Get
                Return _commonDenominators
            End Get
            Set(ByVal value As Boolean)
                _commonDenominators = value
            End Set
        End Property

        ' Value range: Range High.
        <PropertyValidator(GetType(PropertyValidatorMinMax), New Object() {0, 99}), Browsable(True)> Public Property RangeHigh() As Integer
            Get
                Return _rangeHigh
            End Get
            Set(ByVal value As Integer)
                _rangeHigh = value
            End Set
        End Property

        ' Value range: Range Low.
        <PropertyValidator(GetType(PropertyValidatorMinMax), New Object() {0, 99}), Browsable(True)> Public Property RangeLow() As Integer
            Get
                Return _rangeLow
            End Get
            Set(ByVal value As Integer)
                _rangeLow = value
            End Set
        End Property

#End Region

#End Region

#Region " Public Methods "

        ''' <summary>
        ''' The base class adds its leading rows and returns the enumerator that these rows are
        ''' appended under; this set's rows follow, and the base class adds its closing rows last.
        ''' </summary>
        Public Overrides Sub GetProperties(ByVal propGrid As PropertyGrid)

            ' Fails fast, before any base rows are added.
            If propGrid Is Nothing Then Throw New ArgumentNullException("propGrid")

            Dim enumerator As PropertyEnumerator = Nothing

            ' General
            Dim pe1 As PropertyEnumerator = Nothing
            ' Cardinal Numbers
            Dim pe2 As PropertyEnumerator = Nothing

            ' Must run first, because every top-level row below is appended to the enumerator it
            ' returns.
            enumerator = MyBase.GetInitialProperties(propGrid)

            ' Answer Lines
            pe1 = propGrid.AppendProperty(enumerator, 2, "Answer Lines", Me, "AnswerLine", "")
            pe1.Property.Feel = propGrid.GetRegisteredFeel("checkbox")
            pe1.Property.Value.Look = New PropertyCheckboxLook()
            ' Answer Lines is the only row here tagged DocumentRefresh; every other row in this
            ' method is tagged ExerciseSetGenerate.
            pe1.Property.Tag = PropertyTagEnumeration.DocumentRefresh
            pe1.Property.Comment = "Determines whether an answer line is provided for each exercise."

            ' Operations
            pe1 = propGrid.AppendProperty(enumerator, 2, "Operations", Me, "Operations", "")
            pe1.Property.Feel = propGrid.GetRegisteredFeel("checkbox")
            pe1.Property.Value.Look = New PropertyCheckboxLook()
            ' One line of row height per displayed value, so with the four operation names the row
            ' is four lines tall.
            pe1.Property.HeightMultiplier = pe1.Property.Value.GetDisplayedValues.Length
            pe1.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate
            pe1.Property.Comment = _
"Selects the operations for the activity. NOTE: If no operation is selected, the activity will default to addition."

            ' Denominators
            pe1 = propGrid.AppendProperty(enumerator, 1, "Denominators", Me, "Denominators", "")
            pe1.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate
            pe1.Property.Comment = "Sets the possible denominator values."

            ' Common Denominator
            pe1 = propGrid.AppendProperty(enumerator, 2, "Common Denominators", Me, "CommonDenominators", "")
            pe1.Property.Feel = propGrid.GetRegisteredFeel("checkbox")
            pe1.Property.Value.Look = New PropertyCheckboxLook()
            pe1.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate
            pe1.Property.Comment = "Specifies whether denominators are common in each exercise."

            ' Cardinal Range.
            pe1 = propGrid.AppendSubCategory(enumerator, 1, "Cardinal Numbers")

            ' Range High
            pe2 = propGrid.AppendProperty(pe1, 1, "Range High", Me, "RangeHigh", "")
            ' Both range rows are appended to the "Cardinal Numbers" subcategory enumerator, pe1,
            ' rather than to the top-level enumerator.
            pe2.Property.Comment = "Sets the high end of the value range. Valid values: 0 to 99."
            pe2.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate

            ' Range Low
            pe2 = propGrid.AppendProperty(pe1, 1, "Range Low", Me, "RangeLow", "")
            pe2.Property.Comment = "Sets the low end of the value range. Valid values: 0 to 99."
            pe2.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate

            ' Must come after all of this set's rows, so the base class's closing rows appear
            ' below them.
            MyBase.GetFinalProperties(propGrid)

        End Sub

        ''' <summary>
        ''' ElementName also becomes the XML element name that WriteElement writes. HasAnswerBank is
        ''' turned on here, and EditItem later writes edited solutions into AnswerBank.
        ''' </summary>
        Public Sub New()

            MyBase.New()

            ElementName = "Fractions.MixedOperations"
            Name = "Mixed Operations with Fractions"
            Instructions.Text = "Calculate."
            HasAnswerBank = True

        End Sub

        ''' <summary>
        ''' Order matters: value sets must exist and hold solutions before CreateExercises wraps
        ''' them, and structures are built on those new exercises; the base call comes last.
        ''' </summary>
        Public Overrides Sub ExerciseSetGenerate()

            GenerateNewData()
            UpdateValueSets()
            CreateExercises()
            CreateStructure()

            MyBase.ExerciseSetGenerate()

        End Sub

        ''' <summary>
        ''' Keeps the current problems and only recomputes each stored value set's solution.
        ''' </summary>
        Public Overrides Sub ExerciseSetUpdate()

            UpdateValueSets()

            MyBase.ExerciseSetUpdate()

        End Sub

        ''' <summary>
        ''' After a load, rebuilds Items from the value sets read by ReadElement, then builds their
        ''' structures and applies formatting before the base class finishes setup.
        ''' </summary>
        Public Overrides Sub SetupAfterOpen(ByVal width As Integer)

            CreateExercises()
            CreateStructure()
            RefreshStructure()

            MyBase.SetupAfterOpen(width)

        End Sub

        ''' <summary>
        ''' The base refresh runs first; this set's fonts, numbering and answer lines are then
        ''' reapplied on top of it.
        ''' </summary>
        Public Overloads Overrides Sub Refresh()

            MyBase.Refresh()
            RefreshStructure()

        End Sub

        ''' <summary>
        ''' For each of NumberOfExercises problems, tries up to 1001 times, with attempts from 0 to
        ''' 1000, to draw an operation and two fractions that no earlier value set matches. The last
        ''' attempt is stored even when it is a duplicate, so ValueSets always ends with exactly
        ''' NumberOfExercises entries, and each forced duplicate is counted in DuplicateCount.
        ''' </summary>
        Public Overrides Sub GenerateNewData()

            ' =======================================================================================
            ' Variable declarations
            ' =======================================================================================
            Dim bIsDuplicate As Boolean
            ' Reused as the retry counter for both subtraction loops below.
            Dim denomCount As Integer
            Dim nDen() As Integer
            Dim denomX As Integer
            Dim denomY As Integer
            Dim numX As Integer
            Dim numY As Integer
            Dim numerX As Integer
            Dim numerY As Integer
            Dim fr1, fr2 As Fraction
            Dim i, j, attempts As Integer
            Dim sOperation As String
            Dim opIndex, highValue, lowValue As Integer
            Dim operationsList As New ArrayList

            ' =======================================================================================
            ' Refresh array of operations
            ' =======================================================================================
            operationsList = GetSelectedOperationsArray()

            ' Error trap
            ' =======================================================================================
            If operationsList.Count = 0 Then Return

            ' Initialization
            ' =======================================================================================
            sOperation = String.Empty

            ' Get array of denominators.
            ' =======================================================================================
            nDen = MyMath.Utilities.GetRandomIntegerArray(Me.Denominators, 200)

            ' Get exercise background variable values.
            ' =======================================================================================
            lowValue = Me.RangeLow
            highValue = Me.RangeHigh

            ' Check low value against high value.
            ' =======================================================================================
            lowValue = MyMath.Utilities.CheckMinValue(lowValue, highValue)

            ' Earlier problems are discarded, so the duplicate check below only sees sets added
            ' during this run.
            Me.ValueSets.Clear()

            ' Reset duplicate count.
            ' =======================================================================================
            MyBase.DuplicateCount = 0

            ' Generate numbers.
            ' =======================================================================================
            For i = 0 To NumberOfExercises - 1

                attempts = 0

                Do
                    ' A new operation is drawn on every attempt, so with several flags selected
                    ' the operations vary from one problem to the next.
                    opIndex = MyMath.Utilities.GetRandomInteger(0, operationsList.Count)
                    sOperation = operationsList(opIndex).ToString
                    Select Case sOperation

                        Case "addition", "multiplication"
                            numX = MyRandom.Next(lowValue, highValue + 1)
                            numY = MyRandom.Next(lowValue, highValue + 1)
                            denomX = nDen(MyMath.Utilities.GetRandomCounter200)
                            If Not Me.CommonDenominators Then
                                denomY = nDen(MyMath.Utilities.GetRandomCounter200)
                            Else
                                ' Common denominators: both fractions share denomX.
                                denomY = denomX
                            End If

                            ' Numerators are drawn starting at 1, with the fraction's own
                            ' denominator as the upper bound.
                            numerX = MyRandom.Next(1, denomX)
                            numerY = MyRandom.Next(1, denomY)

                            fr1 = New Fraction(numerX, denomX, numX)
                            fr2 = New Fraction(numerY, denomY, numY)


                        Case "subtraction"
                            ' The second range value is drawn first, with highValue (not highValue
                            ' + 1) as its bound; the first value is then drawn upward from it, so
                            ' it starts at the second value.
                            numY = MyRandom.Next(lowValue, highValue)
                            denomCount = 0
                            ' Redraws at most once for a first value that differs from the second.
                            ' For example, an equal draw sets the count to 1 and loops; a second
                            ' equal draw sets it to 2, the loop stops, and the equal values are
                            ' handled by the numerator branches below.
                            Do
                                numX = MyRandom.Next(numY, highValue + 1)
                                If numX <> numY Then
                                    Exit Do
                                End If
                                denomCount += 1
                                If denomCount > 1 Then
                                    Exit Do
                                End If
                            Loop

                            ' This loop attempts to generate non-cardinal, positive-value answers. Since the number
                            ' of attempts is kept to 200, there may be situations in which the numbers generated
                            ' will result in cardinal and/or negative answers. This happens most frequently when
                            ' the common denominator is "2".
                            denomCount = 0
                            ' Each pass keeps its fractions only when fr2 < fr1, which makes the
                            ' difference positive. The counter rises after every failed pass and
                            ' stops the loop once it exceeds 200, so after 201 failed passes the
                            ' last pair is kept as it is.
                            Do
                                denomX = nDen(MyMath.Utilities.GetRandomCounter200)
                                If Not Me.CommonDenominators Then
                                    denomY = nDen(MyMath.Utilities.GetRandomCounter200)
                                Else
                                    denomY = denomX
                                End If

                                ' With equal range values, the numerators must make the first
                                ' fraction larger, so numerX is drawn above numerY. For example,
                                ' with denominator 5, numerY comes from Next(1, 4) and numerX from
                                ' Next(numerY + 1, 5).
                                If numX = numY Then
                                    If Me.CommonDenominators Then
                                        ' Denominator 2 leaves only numerator 1 for both
                                        ' fractions, so they come out equal, fr2 < fr1 fails, and
                                        ' the loop draws again.
                                        If denomY = 2 Then
                                            numerX = 1
                                            numerY = 1
                                        Else
                                            numerY = MyRandom.Next(1, denomY - 1)
                                            numerX = MyRandom.Next(numerY + 1, denomX)
                                        End If
                                    Else ' uncommon denominators
                                        numerX = MyRandom.Next(1, denomX)
                                        numerY = MyRandom.Next(1, denomY)
                                    End If
                                Else

                                    ' Here the first range value is already the larger one, and
                                    ' the numerators are drawn the other way round, with numerY
                                    ' above numerX.
                                    If Me.CommonDenominators Then
                                        If denomY = 2 Then
                                            numerX = 1
                                            numerY = 1
                                        Else
                                            numerX = MyRandom.Next(1, denomY - 1)
                                            numerY = MyRandom.Next(numerX + 1, denomX)
                                        End If
                                    Else ' uncommon denominators
                                        numerX = MyRandom.Next(1, denomX)
                                        numerY = MyRandom.Next(1, denomY)
                                    End If
                                End If
                                fr1 = New Fraction(numerX, denomX, numX)
                                fr2 = New Fraction(numerY, denomY, numY)

                                ' Uses Fraction's own comparison operator; the loop continues
                                ' while the second fraction is not smaller.
                                If fr2 < fr1 Then
                                    Exit Do
                                End If

                                denomCount += 1
                                If denomCount > 200 Then
                                    Exit Do
                                End If
                            Loop

                        ' Division draws its values exactly as addition and multiplication do.
                        Case "division"
                            numX = MyRandom.Next(lowValue, highValue + 1)
                            numY = MyRandom.Next(lowValue, highValue + 1)
                            denomX = nDen(MyMath.Utilities.GetRandomCounter200)
                            If Not Me.CommonDenominators Then
                                denomY = nDen(MyMath.Utilities.GetRandomCounter200)
                            Else
                                denomY = denomX
                            End If

                            numerX = MyRandom.Next(1, denomX)
                            numerY = MyRandom.Next(1, denomY)

                            fr1 = New Fraction(numerX, denomX, numX)
                            fr2 = New Fraction(numerY, denomY, numY)

                    End Select

                    ' Make sure that the generated value is not a duplicate.
                    ' ==================================================================================
                    For j = 0 To i - 1
                        ' A candidate counts as a duplicate only when both fractions and the
                        ' operation all match an earlier set; the same fractions under another
                        ' operation are accepted. The line below resets the flag for each
                        ' non-matching entry, so after the loop it reflects whether any entry
                        ' matched.
                        If (fr1 = Me.ValueSets(j).Fraction1) And (fr2 = Me.ValueSets(j).Fraction2) _
                        And (sOperation = Me.ValueSets(j).Operation) Then _
                        bIsDuplicate = True : Exit For
                        bIsDuplicate = False
                    Next j

                    ' Add this ValueSet if it's not a duplicate, then exit the Do...Loop
                    ' ==================================================================================
                    If Not bIsDuplicate Then
                        ' A unique candidate is stored and ends the attempts for this exercise.
                        Dim vs As New MixedOperationsValueSet
                        vs.Fraction1 = fr1
                        vs.Fraction2 = fr2
                        vs.Operation = sOperation
                        Me.ValueSets.Add(vs)
                        Exit Do
                    Else

                        ' Add a duplicate (to identify a "no unique value possible."
                        ' ==================================================================================
                        If attempts = 1000 Then
                            ' On the final attempt (attempts = 1000) the duplicate is stored
                            ' anyway and counted, so the exercise is never left without a value
                            ' set.
                            Dim vs As New MixedOperationsValueSet
                            vs.Fraction1 = fr1
                            vs.Fraction2 = fr2
                            vs.Operation = sOperation
                            Me.ValueSets.Add(vs)
                            MyBase.DuplicateCount += 1
                        End If

                    End If
                    ' Once the counter passes 1000, the loop ends; by then the forced store above
                    ' has already run.
                    attempts += 1
                Loop While attempts <= 1000
            Next i

            ' ==========================================================================================
            ' Set option to show duplicates if duplicates were found.
            ' ==========================================================================================
            If MyBase.DuplicateCount > 0 Then
                Me.ShowDuplicates = True ' No need to turn the option off, just leave it as is.
            End If

        End Sub

        ''' <summary>
        ''' Each Select tests one bit by listing every value from 1 to 15 that has it. For example,
        ''' Operations = 6 (2 + 4) yields "subtraction" then "multiplication". Values outside these
        ''' lists, such as 0 or 16, match none of them and fall back to addition.
        ''' </summary>
        Private Function GetSelectedOperationsArray() As ArrayList

            Dim result As New ArrayList

            Select Case CType(Me.Operations, Integer)

                Case 1, 3, 5, 7, 9, 11, 13, 15
                    result.Add("addition")

            End Select

            Select Case CType(Me.Operations, Integer)

                Case 2, 3, 6, 7, 10, 11, 14, 15
                    result.Add("subtraction")

            End Select

            Select Case CType(Me.Operations, Integer)

                Case 4, 5, 6, 7, 12, 13, 14, 15
                    result.Add("multiplication")

            End Select

            Select Case CType(Me.Operations, Integer)

                Case 8, 9, 10, 11, 12, 13, 14, 15
                    result.Add("division")

            End Select

            ' Guarantees at least one operation, matching the note shown in the Operations grid
            ' row.
            If result.Count = 0 Then result.Add("addition")
            Return result

        End Function

        ''' <summary>
        ''' Exercises reference these same value sets, so updated solutions are visible through them
        ''' without rebuilding Items.
        ''' </summary>
        Private Sub UpdateValueSets()

            For Each value As MixedOperationsValueSet In Me.ValueSets
                value.CalculateSolution()
            Next

        End Sub

        ''' <summary>
        ''' Clears Items first, so repeated calls do not stack exercises. Each exercise's
        ''' ExerciseIndex is its position, and EditItem uses that index as the answer bank slot.
        ''' </summary>
        Public Sub CreateExercises()

            Me.Items.Clear()
            For i As Integer = 0 To Me.ValueSets.Count - 1
                Dim newExercise As New MixedOperationsExercise(Me.ValueSets(i))
                newExercise.ExerciseIndex = i
                Me.Items.Add(newExercise)
            Next

        End Sub

        ''' <summary>
        ''' Only builds structures; fonts, answer lines and sizes are applied later by
        ''' RefreshStructure.
        ''' </summary>
        Private Sub CreateStructure()

            For Each exercise As Items.Exercise In Me.Items
                exercise.CreateStructure()
            Next exercise

        End Sub

        ''' <summary>
        ''' The loop variable is typed MixedOperationsExercise, so each item in Items is converted
        ''' to that type as the loop reads it.
        ''' </summary>
        Private Sub RefreshStructure()

            Dim exercise As MixedOperationsExercise

            ' =================================================================================================
            ' Fonts
            ' =================================================================================================
            Dim baseFont As Font = Appearance.MyFont ' uses the default font only
            ' Small font is 70% of the base size; for example, a 12-point base gives 8.4 points.
            ' Only this font is disposed at the end, because baseFont belongs to Appearance.
            Dim smallFont As New Font(baseFont.FontFamily, CType(baseFont.Size * 0.7, Single), baseFont.Style)

            ' ====================================================================================
            ' Walk through each item in the list of exercises
            ' ====================================================================================
            For Each exercise In Me.Items

                exercise.RefreshStructureFormat(baseFont, smallFont, Appearance.MyColor, Appearance.MyKeyColor)

                ' Refresh exercise numbering.
                exercise.RefreshExerciseNumber(Numbering.MyFont, Numbering.MyColor)
            Next exercise

            ' Answer lines are set after every exercise has been formatted and before any
            ' dimensions are calculated.
            SetAnswerLines()

            For Each exercise In Me.Items
                exercise.CalculateDimensions()
            Next

            ' Nothing uses smallFont after this point in the method.
            smallFont.Dispose()

        End Sub

        ''' <summary>
        ''' Two passes: the first finds the widest answer label, and the second gives every exercise
        ''' that width and the AnswerLine visibility. With no items, nothing is set.
        ''' </summary>
        Private Sub SetAnswerLines()

            ' ============================================================================================
            ' An answer line is included for each MixedOperationsExercise, with the width consistent across 
            ' all lines in the activity. The AnswerLine property shows/hides the answer line for each
            ' exercise.
            ' ============================================================================================
            Dim exercise As Items.Exercise
            Dim exerciseWidth As Integer
            Dim maxWidth As Integer
            Dim lineVisibility As Boolean = Me.AnswerLine
            For Each exercise In Me.Items
                exerciseWidth = exercise.AcquireAnswerLabelWidth
                If exerciseWidth > maxWidth Then maxWidth = exerciseWidth
            Next

            For Each exercise In Me.Items
                exercise.AnswerLineWidth = maxWidth
                exercise.SetAnswerLineVisibility(lineVisibility)
            Next

        End Sub

        ''' <summary>
        ''' One permutation orders both collections, so each value set stays paired with its
        ''' exercise; Items is indexed with the same positions, so it must be at least as long as
        ''' ValueSets.
        ''' </summary>
        Public Overrides Sub Shuffle()

            ' =================================================================================
            ' Variable declarations
            ' =================================================================================
            Dim order As MyCollections.TCollection(Of Integer)
            Dim exercise As Items.Exercise
            Dim index As Integer
            Dim values As MyCollections.TCollection(Of MixedOperationsValueSet) = New MyCollections.TCollection(Of MixedOperationsValueSet)
            Dim exercises As Items.ItemCollection = New Items.ItemCollection
            Dim valueset As MixedOperationsValueSet

            ' =================================================================================
            ' Get integer array.
            ' =================================================================================
            order = MyMath.Utilities.GetScrambledIntegers(Me.ValueSets.Count)

            ' =================================================================================
            ' Populate values and exercises arrays in random order.
            ' =================================================================================
            For index = 0 To Me.ValueSets.Count - 1

                ' Copies are taken before clearing, because the clear below empties the
                ' collections these entries are read from.
                values.Add(DirectCast(Me.ValueSets(order(index)).Clone, MixedOperationsValueSet))
                exercises.Add(DirectCast(Me.Items(order(index)).Clone, Items.Exercise))

            Next

            ' =================================================================================
            ' Clear pointer collections.
            ' =================================================================================
            Me.ValueSets.Clear()
            ' Both collections are emptied together, so their positions stay aligned when they are
            ' refilled.
            Me.Items.Clear()

            ' =================================================================================
            ' Refill pointer collections with shuffled data.
            ' =================================================================================
            For Each valueset In values
                ' Each shuffled value set is cloned once more before going back into ValueSets.
                Me.ValueSets.Add(DirectCast(valueset.Clone, MixedOperationsValueSet))
            Next

            For Each exercise In exercises
                Me.Items.Add(DirectCast(exercise.Clone, Items.Exercise))
                ' Point the copy back at its reordered value set, so edits and updates reach ValueSets.
                DirectCast(Me.Items(Me.Items.Count - 1), MixedOperationsExercise).ValueSet = Me.ValueSets(Me.Items.Count - 1)
            Next

        End Sub

        ''' <summary>
        ''' Writes one element named ElementName containing the general properties, the base
        ''' content, and a ValueSets wrapper that holds each value set's own XML in collection
        ''' order; ReadElement expects this shape.
        ''' </summary>
        Public Overrides Function WriteElement(ByVal writer As XmlTextWriter) As XmlTextWriter

            If writer Is Nothing Then Throw New ArgumentNullException("writer")

            writer.WriteStartElement(Me.ElementName, "http://www.zallalor.com")

            ' =====================================================================================
            ' General properties
            ' =====================================================================================
            writer = XmlUtilities.WriteProperties(writer, Me, "General")
            writer = MyBase.WriteElement(writer)

            ' =====================================================================================
            ' Write values
            ' =====================================================================================
            writer.WriteStartElement("ValueSets", "http://www.zallalor.com")

            For Each Value As MixedOperationsValueSet In Me.ValueSets
                writer = Value.WriteXml(writer)
            Next

            ' Closes the ValueSets wrapper; the next call closes the set's own element.
            writer.WriteEndElement()

            writer.WriteEndElement()

            Return writer

        End Function

        ''' <summary>
        ''' Writes only the settings and the base options, without any value sets.
        ''' </summary>
        Public Overrides Function WriteOptions(ByVal writer As XmlTextWriter) As XmlTextWriter

            If writer Is Nothing Then Throw New ArgumentNullException("writer")

            ' =====================================================================================
            ' General properties
            ' =====================================================================================
            writer = XmlUtilities.WriteProperties(writer, Me, "General")
            writer = MyBase.WriteOptions(writer)

            Return writer

        End Function

        ''' <summary>
        ''' Mirrors WriteElement: it reads the general properties and the base content, then the
        ''' first ValueSets element at or below the current node. Each child element is one value
        ''' set, and its own child elements are handed to ReadXml. Sets are appended in document
        ''' order; Items is rebuilt later by SetupAfterOpen.
        ''' </summary>
        Public Overrides Sub ReadElement(ByVal iterator As XPathNodeIterator)

            If iterator Is Nothing Then Return

            ' =====================================================================================
            ' General properties
            ' =====================================================================================
            XmlUtilities.ReadProperties(iterator, Me, "General")
            MyBase.ReadElement(iterator)

            ' ======================================================================================
            ' Create a flat file iterator for subtree.
            ' ======================================================================================
            Dim exerciseset As XPathNodeIterator
            Dim subtree As XPathNodeIterator
            Dim valueSet As MixedOperationsValueSet

            ' ======================================================================================
            ' Get to the EXERCISE
            ' ======================================================================================
            subtree = iterator.Current.SelectDescendants("ValueSets", "http://www.zallalor.com", True)
            ' Moves onto the first ValueSets match, so Current points at it.
            subtree.MoveNext()

            exerciseset = subtree.Current.SelectChildren(XPathNodeType.Element)

            ' Walk through the list and add each item
            '================================================================================
            If exerciseset.Count > 0 Then
                ' Each pass builds a fresh value set, so entries read from the file share no
                ' state.
                Do While exerciseset.MoveNext
                    valueSet = New MixedOperationsValueSet
                    subtree = exerciseset.Current.SelectChildren(XPathNodeType.Element)

                    valueSet.ReadXml(subtree)
                    Me.ValueSets.Add(valueSet)
                Loop

            End If

        End Sub

        Public Overrides Sub ReadOptions(ByVal iterator As XPathNodeIterator)

            If iterator Is Nothing Then Return

            ' =====================================================================================
            ' General properties
            ' =====================================================================================
            XmlUtilities.ReadProperties(iterator, Me, "General")
            MyBase.ReadOptions(iterator)

        End Sub

        ''' <summary>
        ''' Returns True only for a MixedOperationsExercise whose Edit reports a change; that
        ''' exercise's answer bank slot, chosen by its ExerciseIndex, then gets the new formatted
        ''' solution. Nothing, other item types, and cancelled edits all return False.
        ''' </summary>
        Public Overrides Function EditItem(ByVal item As Items.Item) As Boolean

            If item IsNot Nothing Then

                If item.ItemType = ItemTypeEnumeration.Exercise Then
                    Dim exercise As MixedOperationsExercise = TryCast(item, MixedOperationsExercise)
                    If exercise IsNot Nothing Then
                        If exercise.Edit Then
                            Me.AnswerBank.ChangeAnswerBank(exercise.ExerciseIndex, exercise.AcquireFormattedSolution)
                            Return True
                        End If
                    End If
                End If

            End If

            Return False ' no edit necessary

        End Function

        Public Overrides Function Clone() As Object

            ' MemberwiseClone copies references, so the copy first gets its own cloned value-set
            ' collection; the base Clone then handles the remaining state.
            Dim inst As MixedOperations = DirectCast(Me.MemberwiseClone, MixedOperations)
            inst._valueSets = DirectCast(Me.ValueSets.Clone, MyCollections.TCollection(Of MixedOperationsValueSet))
            inst = DirectCast(MyBase.Clone(inst), MixedOperations)
            ' Point each copied exercise at the copy's own value set, so edits to the copy reach ValueSets.
            For i As Integer = 0 To inst.Items.Count - 1
                ' Assumes the copied Items and ValueSets have the same length and order, and casts
                ' every item to MixedOperationsExercise.
                DirectCast(inst.Items(i), MixedOperationsExercise).ValueSet = inst.ValueSets(i)
            Next

            Return inst

        End Function

#End Region

    End Class

End Namespace
