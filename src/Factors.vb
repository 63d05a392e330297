' Builds a worksheet of "list the factors" exercises: GenerateNewData draws one FactorsValueSet
' per exercise, SetSolutions computes each set's factors, CreateExercises wraps each set in a
' FactorsExercise, and CreateStructure and RefreshStructure lay the exercises out. Generation,
' reopening, updating and shuffling each run a different part of that chain. ValueSets and Items
' are kept in the same order, and an exercise's ExerciseIndex keys its answer bank entry. The
' value sets are saved inside a ValueSets element and read back from it, and the range and option
' settings are shown in a SmartPropertyGrid.
Imports ZallaLor.MathResourceStudio5.MyMath
Imports System.Xml
Imports System.Drawing
Imports System.ComponentModel
Imports System.Linq
Imports VisualHint.SmartPropertyGrid
Imports ZallaLor.MathResourceStudio5.MyCollections
Imports ZallaLor.MathResourceStudio5.Enumerations
Public Class Factors
    Inherits DocData.ExerciseSet
#Region " Factors Properties "
    ''' <summary>
    ''' Holds one value set per exercise, in exercise order, and is the source that CreateExercises
    ''' builds Items from.
    ''' </summary>
    Private _valueSets As New TCollection(Of FactorsValueSet)
    Public ReadOnly Property ValueSets() As TCollection(Of FactorsValueSet)
        Get
            Return _valueSets
        End Get
    End Property
    ''' <summary>
    ''' Defaults to a range of 1 to 99; the grid validator limits each end to 0 through 9999, but
    ''' nothing in this class checks that low is below high.
    ''' </summary>
    Private _rangeHigh As Integer = 99
    <PropertyValidatorAttribute(GetType(PropertyValidatorMinMax), 0, 9999), Browsable(True)> _
    Public Property RangeHigh() As Integer
        Get
            Return _rangeHigh
        End Get
        Set(ByVal value As Integer)
            _rangeHigh = value
        End Set
    End Property
    Private _rangeLow As Integer = 1
    <Browsable(True)> _
    <PropertyValidatorAttribute(GetType(PropertyValidatorMinMax), 0, 9999)> _
    Public Property RangeLow() As Integer
        Get
            Return _rangeLow
        End Get
        Set(ByVal value As Integer)
            _rangeLow = value
        End Set
    End Property
    Private _distribution As DistributionEnumeration = DistributionEnumeration.Balanced
    <Browsable(True)> _
    <PropertyValueDisplayedAsAttribute("Normal", "Balanced")> _
    Public Property Distribution() As DistributionEnumeration
        Get
            Return _distribution
        End Get
        Set(ByVal value As DistributionEnumeration)
            _distribution = value
        End Set
    End Property
    Private _includeOneAndNumber As Boolean = True
    <Browsable(True)> _
    <PropertyValueDisplayedAsAttribute("", "")> _
    Public Property IncludeOneAndNumber() As Boolean
        Get
            Return _includeOneAndNumber
        End Get
        Set(ByVal value As Boolean)
            _includeOneAndNumber = value
        End Set
    End Property
#End Region
#Region " Exercise Type Specific SmartPropertyGrid Properties "
    ''' <summary>
    ''' The grid tags determine what an edit triggers: the range and distribution tags regenerate
    ''' numbers, Include 1 and Number only recalculates solutions on the existing numbers, and
    ''' Answer Lines only refreshes the document.
    ''' </summary>
    Public Overrides Sub GetProperties(ByVal propGrid As PropertyGrid)
        If propGrid Is Nothing Then Throw New System.ArgumentNullException("propGrid")
        Dim po As PropertyEnumerator = Nothing
        Dim spg As PropertyEnumerator = Nothing
        spg = Me.GetInitialProperties(propGrid)
        po = propGrid.AppendProperty(spg, 2, "Answer Lines", Me, "AnswerLine", "")
        po.Property.Feel = propGrid.GetRegisteredFeel("checkbox")
        po.Property.Value.Look = New PropertyCheckboxLook
        po.Property.Tag = PropertyTagEnumeration.DocumentRefresh
        po.Property.Comment = _
            "Determines whether an answer line is provided for each exercise."
        ' Builds the validator bounds in current-culture format, for example "0 to 9,999" under
        ' en-US, so the hint matches the 0–9999 limits above.
        Dim sLower As String = 0.ToString("N0", System.Globalization.CultureInfo.CurrentCulture)
        Dim sConjunction As String = " to "
        Dim sUpper As String = 9999.ToString("N0", System.Globalization.CultureInfo.CurrentCulture)
        Dim sDigits As String = sLower & sConjunction & sUpper
        po = propGrid.AppendProperty(spg, 1, "Range High", Me, "RangeHigh", "")
        po.Property.Comment = _
            "Sets the high end of the value range. " & _
            "Valid values: " & sDigits
        po.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate
        po = propGrid.AppendProperty(spg, 1, "Range Low", Me, "RangeLow", "")
        po.Property.Comment = _
            "Sets the low end of the value range. " & _
            "Valid values: " & sDigits
        po.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate
        po = propGrid.AppendProperty(spg, 3, "Distribution", Me, "Distribution", "")
        po.Property.Feel = propGrid.GetRegisteredFeel("radiobutton")
        po.Property.Value.Look = New PropertyRadioButtonLook
        ' Gives the radio list one row per displayed value, which is two here through the Normal
        ' and Balanced display names.
        po.Property.HeightMultiplier = po.Property.Value.GetDisplayedValues.Length
        po.Property.Comment = _
            "Determines whether numbers have a normal or " & _
            "balanced distribution of values across the selected range."
        po.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate
        po = propGrid.AppendProperty(spg, 2, "Include 1 and Number", Me, "IncludeOneAndNumber", "")
        po.Property.Feel = propGrid.GetRegisteredFeel("checkbox")
        po.Property.Value.Look = New PropertyCheckboxLook
        po.Property.Tag = PropertyTagEnumeration.ExerciseSetUpdate
        po.Property.Comment = _
            "Sets whether 1 and the original number are included in the factors."
        Me.GetFinalProperties(propGrid)
    End Sub
#End Region
#Region " Constructor "
    Public Sub New()
        MyBase.New()
        Me.ElementName = "Factors"
        Me.Name = "Factors"
        ' Answer bank support is switched on here, and EditItem relies on it to rewrite an entry
        ' after an edit.
        Me.Instructions.Text = "List the factors for each number."
        Me.HasAnswerBank = True
        Me.OkToPrintForLimited = True
    End Sub
#End Region
#Region " Generate Overrides and Code "
    ''' <summary>
    ''' New numbers must exist before solutions can be computed, and exercises are then built on
    ''' those value sets before their structure is made.
    ''' </summary>
    Public Overrides Sub ExerciseSetGenerate()
        Me.GenerateNewData()
        Me.SetSolutions()
        Me.CreateExercises()
        Me.CreateStructure()
        MyBase.ExerciseSetGenerate()
    End Sub
    ''' <summary>
    ''' Skips GenerateNewData because ReadElement has already loaded the saved value sets, so only
    ''' derived data and layout are rebuilt.
    ''' </summary>
    Public Overrides Sub SetupAfterOpen(ByVal width As Integer)
        Me.SetSolutions()
        Me.CreateExercises()
        Me.CreateStructure()
        Me.RefreshStructure()
        MyBase.SetupAfterOpen(width)
    End Sub
    Public Overrides Sub Refresh()
        MyBase.Refresh()
        Me.RefreshStructure()
    End Sub
    ''' <summary>
    ''' Changing only the factor options keeps the numbers and recomputes each solution.
    ''' </summary>
    Public Overrides Sub ExerciseSetUpdate()
        Me.SetSolutions()
        MyBase.ExerciseSetUpdate()
    End Sub
    Public Overrides Sub GenerateNewData()
        Dim intLowValue As Integer = Me.RangeLow
        Dim intHighValue As Integer = Me.RangeHigh
        Dim intCurrentVal As Integer
        Dim intDuplicateLoop As Integer
        ' The low bound is passed through CheckMinValue together with the high bound before the
        ' range is split for GetDistributedRandomInteger.
        intLowValue = Utilities.CheckMinValue(intLowValue, intHighValue)
        Dim DigitRanges As TCollection(Of DigitRange) = Utilities.SetRanges(intLowValue, intHighValue)
        Me.ValueSets.Clear()
        Me.DuplicateCount = 0
        Dim factorsValues As FactorsValueSet
        Dim duplicateNumberExists As Boolean
        ' Each exercise gets up to 1001 draws to find a value not used by an earlier exercise. On
        ' the attempt where intDuplicateLoop is 1000, the value is kept even if it repeats and
        ' DuplicateCount is incremented, so every exercise still receives a number. For example,
        ' if only three distinct values can be drawn and five exercises are needed, the last two
        ' become duplicates and DuplicateCount ends at 2.
        For i As Integer = 0 To Me.NumberOfExercises - 1
            intDuplicateLoop = 0
            Do
                intCurrentVal = _
                    Utilities.GetDistributedRandomInteger( _
                    intLowValue, intHighValue, Me.Distribution, DigitRanges)
                ' Only sets 0 through i-1 exist yet; for the first exercise this loop does not run
                ' and the flag keeps its initial False.
                For j As Integer = 0 To i - 1                                                          'Check to see if current value is equal to any other SV
                    If intCurrentVal = Me.ValueSets(j).NumericValue Then
                        duplicateNumberExists = True
                        Exit For
                    Else
                        duplicateNumberExists = False
                    End If
                Next
                If Not duplicateNumberExists Then
                    factorsValues = New FactorsValueSet
                    factorsValues.NumericValue = intCurrentVal
                    Me.ValueSets.Add(factorsValues)
                    Exit Do
                ElseIf intDuplicateLoop = 1000 Then
                    factorsValues = New FactorsValueSet
                    factorsValues.NumericValue = intCurrentVal
                    Me.ValueSets.Add(factorsValues)
                    Me.DuplicateCount += 1
                End If
                intDuplicateLoop += 1
            Loop Until intDuplicateLoop > 1000
        Next
        ' Any forced repeat turns on ShowDuplicates.
        If Me.DuplicateCount > 0 Then Me.ShowDuplicates = True
    End Sub
    ''' <summary>
    ''' Copies the set-level option into every value set before calculating, so all solutions follow
    ''' the current setting.
    ''' </summary>
    Private Sub SetSolutions()
        For Each SValue As FactorsValueSet In Me.ValueSets
            SValue.IncludeOneAndNumber = Me.IncludeOneAndNumber
            SValue.CalculateSolution()
        Next
    End Sub
    ''' <summary>
    ''' Replaces all items, and each new exercise takes its position as ExerciseIndex.
    ''' </summary>
    Public Sub CreateExercises()
        'Creates each exercise, passing the appropriate value set from the collection.
        Me.Items.Clear()
        Dim newExercise As FactorsExercise
        For i As Integer = 0 To Me.ValueSets.Count - 1
            newExercise = New FactorsExercise(Me.ValueSets.Item(i))
            newExercise.ExerciseIndex = i
            Me.Items.Add(newExercise)
        Next
    End Sub
    Public Sub CreateStructure()
        For Each exer As Items.Exercise In Me.Items
            exer.CreateStructure()
        Next
    End Sub
    ''' <summary>
    ''' Fonts and colours are applied first, so label widths are current when SetAnswerLines
    ''' measures them. Dimensions are calculated last, so they include the answer line width that
    ''' was just set.
    ''' </summary>
    Public Sub RefreshStructure()
        Dim currency As Integer = Me.AcquireCurrencyAlignmentFactor
        For Each fe As FactorsExercise In Me.Items
            fe.CurrencyAlignmentFactor = currency
            fe.RefreshStructureFormat(Me.Appearance.MyFont, Me.Appearance.MyColor, Me.Appearance.MyKeyColor)
            fe.RefreshExerciseNumber(Me.Numbering.MyFont, Me.Numbering.MyColor)
        Next
        Me.SetAnswerLines()
        For Each fe As FactorsExercise In Me.Items
            fe.CalculateDimensions()
        Next
    End Sub
    ''' <summary>
    ''' Makes every answer line as wide as the widest answer label so the lines align. For example,
    ''' label widths 40, 65 and 52 give every line a width of 65; with no items nothing changes.
    ''' </summary>
    Public Sub SetAnswerLines()
        Dim answerWidth As Integer
        Dim currentExercise As Items.Exercise
        Dim setAnswerLine As Boolean = Me.AnswerLine
        Dim maxAnswerWidth As Integer
        For Each item As Items.Exercise In Me.Items
            currentExercise = item
            answerWidth = currentExercise.AcquireAnswerLabelWidth
            If (answerWidth > maxAnswerWidth) Then
                maxAnswerWidth = answerWidth
            End If
        Next
        For Each item As Items.Exercise In Me.Items
            currentExercise = item
            currentExercise.AnswerLineWidth = maxAnswerWidth
            currentExercise.SetAnswerLineVisibility(setAnswerLine)
        Next
    End Sub
#End Region
#Region " IFlippy "
    Public Overrides Sub Shuffle()
        Dim scrambledIntegers As TCollection(Of Integer)
        Dim newList As New TCollection(Of FactorsValueSet)
        Dim newItemsList As New Items.ItemCollection
        ' The same scrambled index picks both the value set and the exercise, so each pair stays
        ' together in the new order.
        scrambledIntegers = Utilities.GetScrambledIntegers(Me.ValueSets.Count)
        For i As Integer = 0 To Me.ValueSets.Count - 1
            newList.Add(CType(Me.ValueSets.Item(scrambledIntegers(i)).Clone, FactorsValueSet))
            newItemsList.Add(CType(Me.Items.Item(scrambledIntegers(i)).Clone, Items.Exercise))
        Next
        Me.ValueSets.Clear()
        Me.Items.Clear()
        For Each fvs As FactorsValueSet In newList
            Me.ValueSets.Add(CType(fvs.Clone, FactorsValueSet))
        Next
        For Each ex As Items.Exercise In newItemsList
            Me.Items.Add(CType(ex.Clone, Items.Exercise))
        Next
        ' Exercises are rebuilt on the shuffled value sets so that each shares its value set.
        ' Each keeps its old index, the key of its own answer bank entry.
        Me.CreateExercises()
        ' newItemsList still holds the pre-rebuild exercises with their original indexes, which
        ' are passed back to the rebuilt items.
        Me.KeepExerciseIndexes(newItemsList)
        Me.CreateStructure()
        Me.RefreshStructure()
    End Sub
#End Region
#Region " Read and Write "
    ''' <summary>
    ''' Writes this set's General properties, then the base content, then a ValueSets element with
    ''' one child per value set; ReadElement expects the same layout.
    ''' </summary>
    Public Overrides Function WriteElement(ByVal writer As System.Xml.XmlTextWriter) As System.Xml.XmlTextWriter
        If writer Is Nothing Then Throw New System.ArgumentNullException("writer")
        writer.WriteStartElement(Me.ElementName, "http://www.zallalor.com")
        writer = XmlUtilities.WriteProperties(writer, Me, "General")
        writer = MyBase.WriteElement(writer)
        writer.WriteStartElement("ValueSets", "http://www.zallalor.com")
        For Each fv As FactorsValueSet In Me.ValueSets
            writer = fv.WriteXml(writer)
        Next
        writer.WriteEndElement()
        writer.WriteEndElement()
        Return writer
    End Function
    ''' <summary>
    ''' Options carry only settings, never the value sets.
    ''' </summary>
    Public Overrides Function WriteOptions(ByVal writer As System.Xml.XmlTextWriter) As System.Xml.XmlTextWriter
        If writer Is Nothing Then Throw New System.ArgumentNullException("writer")
        writer = XmlUtilities.WriteProperties(writer, Me, "General")
        Return MyBase.WriteOptions(writer)
    End Function
    Public Overrides Sub ReadElement(ByVal iterator As System.Xml.XPath.XPathNodeIterator)
        If iterator IsNot Nothing Then
            XmlUtilities.ReadProperties(iterator, Me, "General")
            MyBase.ReadElement(iterator)
            Dim valueSet As FactorsValueSet
            Dim iterator2 As System.Xml.XPath.XPathNodeIterator
            ' Finds the first ValueSets element under the current node; each of its child elements
            ' is one value set whose own children ReadXml consumes.
            Dim iterator3 As System.Xml.XPath.XPathNodeIterator = iterator.Current.SelectDescendants( _
                                                "ValueSets", "http://www.zallalor.com", True)
            iterator3.MoveNext()
            iterator3 = iterator3.Current.SelectChildren(System.Xml.XPath.XPathNodeType.Element)
            If iterator3.Count > 0 Then
                Do While iterator3.MoveNext
                    valueSet = New FactorsValueSet
                    iterator2 = iterator3.Current.SelectChildren(System.Xml.XPath.XPathNodeType.Element)
                    valueSet.ReadXml(iterator2)
                    ' Loaded sets are appended to ValueSets, which is not cleared here.
                    Me.ValueSets.Add(valueSet)
                Loop
            End If
        End If
    End Sub
    Public Overrides Sub ReadOptions(ByVal iterator As System.Xml.XPath.XPathNodeIterator)
        If iterator IsNot Nothing Then
            XmlUtilities.ReadProperties(iterator, Me, "General")
            MyBase.ReadOptions(iterator)
        End If
    End Sub
#End Region
#Region " Edit "
    ''' <summary>
    ''' Returns True only when a FactorsExercise edit is accepted; the answer bank entry matching
    ''' its ExerciseIndex then receives the new formatted solution.
    ''' </summary>
    Public Overrides Function EditItem(ByVal item As Items.Item) As Boolean
        If Not item Is Nothing AndAlso _
            item.ItemType = Enumerations.ItemTypeEnumeration.Exercise Then
            Dim editExercise As FactorsExercise = TryCast(item, FactorsExercise)
            If Not editExercise Is Nothing Then
                If editExercise.Edit Then
                    Me.AnswerBank.ChangeAnswerBank(editExercise.ExerciseIndex, _
                        editExercise.AcquireFormattedSolution)
                    Return True
                End If
            End If
        End If
        Return False
    End Function
#End Region
#Region " Clone "
    Public Overrides Function Clone() As Object
        ' MemberwiseClone copies the field reference, so _valueSets is reassigned from
        ' ValueSets.Clone before the remaining cloning is passed to the overload that takes the
        ' copy.
        Dim clonedFactors As Factors = CType(Me.MemberwiseClone, Factors)
        clonedFactors._valueSets = CType(Me.ValueSets.Clone, TCollection(Of FactorsValueSet))
        clonedFactors = CType(Me.Clone(clonedFactors), Factors)
        Return clonedFactors
    End Function
#End Region
End Class
