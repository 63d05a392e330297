' Builds and manages a printable set of one-step equation exercises whose operands are random
' numbers drawn from a configurable range. ExerciseSetGenerate runs the whole pipeline.
' GenerateNewData fills _valueSets, and CalculateSolutions gives each value set a variable letter
' and solves it. CreateExercises wraps each value set in an exercise, and CreateStructure and
' RefreshStructure lay the exercises out. _valueSets and the inherited Items collection are kept
' in the same order, so position k in one pairs with position k in the other and with answer bank
' entry k. The settings and value sets are saved to and loaded from XML, and GetProperties shows
' the settings in a property grid.
Imports System.ComponentModel
Imports ZallaLor.MathResourceStudio5.Items
Imports ZallaLor.MathResourceStudio5.Enumerations
Imports ZallaLor.MathResourceStudio5.MyMath
Imports ZallaLor.MathResourceStudio5.MyCollections

Namespace Algebra
Public Class PreAlgebraEquations1Side
    Inherits DocData.ExerciseSet


#Region "Member Variables"

    ''' <summary>
    ''' Holds one value set per exercise; these are the data saved to XML and the source from which
    ''' the exercises are rebuilt.
    ''' </summary>
    Private _valueSets As New TCollection(Of PreAlgebraEquations1SideValueSet)

    ''' <summary>
    ''' Flag set of the operations to draw from; GetSelectedOperations falls back to addition when
    ''' no flag is set.
    ''' </summary>
    Private _operations As OperationEnumerations = OperationEnumerations.Addition
    Private _variableSide As PreAlgebraVariableSideEnumeration = PreAlgebraVariableSideEnumeration.Left
    ''' <summary>
    ''' Default bounds of the number range, 1 to 9, used for each drawn operand.
    ''' </summary>
    Private _rangeHigh As Integer = 9
    Private _rangeLow As Integer = 1
    Private _decimals As DecimalsEnumeration = DecimalsEnumeration.None

    ''' <summary>
    ''' Several letters are separated by "|", and CalculateSolutions picks one of them at random for
    ''' each value set.
    ''' </summary>
    Private _variableLetters As String = "y"

#End Region


#Region "Public Properties"

    Public ReadOnly Property ValueSets() As TCollection(Of PreAlgebraEquations1SideValueSet)
        Get
            Return _valueSets
        End Get
    End Property

    ''' <summary>
    ''' Checkbox list of six operations; GetProperties sizes this grid row to the list's length.
    ''' </summary>
    <Browsable(True), _
     VisualHint.SmartPropertyGrid.PropertyValueDisplayedAs( _
        New String() {"Addition", "Subtraction", "Multiplication", "Division", _
                      "Multiplication and Addition", "Multiplication and Subtraction"})> _
    Public Property Operations() As OperationEnumerations
        Get
            Return _operations
        End Get
        Set(ByVal value As OperationEnumerations)
            _operations = value
        End Set
    End Property

    <Browsable(True), _
     VisualHint.SmartPropertyGrid.PropertyValueDisplayedAs( _
        New String() {"Left", "Right", "Mixed"})> _
    Public Property VariableSide() As PreAlgebraVariableSideEnumeration
        Get
            Return _variableSide
        End Get
        Set(ByVal value As PreAlgebraVariableSideEnumeration)
            _variableSide = value
        End Set
    End Property

    ''' <summary>
    ''' The validator limits each bound to -999 through 999, the same limits quoted in the grid
    ''' comment built in GetProperties.
    ''' </summary>
    <Browsable(True), _
     VisualHint.SmartPropertyGrid.PropertyValidatorAttribute( _
         GetType(VisualHint.SmartPropertyGrid.PropertyValidatorMinMax), _
         -999, 999)> _
    Public Property RangeHigh() As Integer
        Get
            Return _rangeHigh
        End Get
        Set(ByVal value As Integer)
            _rangeHigh = value
        End Set
    End Property

    <Browsable(True), _
     VisualHint.SmartPropertyGrid.PropertyValidatorAttribute( _
         GetType(VisualHint.SmartPropertyGrid.PropertyValidatorMinMax), _
         -999, 999)> _
    Public Property RangeLow() As Integer
        Get
            Return _rangeLow
        End Get
        Set(ByVal value As Integer)
            _rangeLow = value
        End Set
    End Property

    <Browsable(True), _
     VisualHint.SmartPropertyGrid.PropertyValueDisplayedAs( _
        New String() {"None", "Decimals", "Mixed"})> _
    Public Property Decimals() As DecimalsEnumeration
        Get
            Return _decimals
        End Get
        Set(ByVal value As DecimalsEnumeration)
            _decimals = value
        End Set
    End Property

    ''' <summary>
    ''' Edited through a custom editor and converter; the stored string is split on "|" in
    ''' CalculateSolutions.
    ''' </summary>
    <Browsable(True), _
     Editor(GetType(Properties.Editors.EditorVariableLetters), GetType(System.Drawing.Design.UITypeEditor)), _
     TypeConverter(GetType(Properties.TypeConverters.ConverterGeneric))> _
    Public Property VariableLetters() As String
        Get
            Return _variableLetters
        End Get
        Set(ByVal value As String)
            _variableLetters = value
        End Set
    End Property

#End Region


#Region "Public Methods"

    ''' <summary>
    ''' Adds this activity's grid rows between those added by GetInitialProperties and
    ''' GetFinalProperties; each row binds by name to a property of this object, so renaming a
    ''' property also requires changing its string here.
    ''' </summary>
    Public Overrides Sub GetProperties(ByVal propGrid As VisualHint.SmartPropertyGrid.PropertyGrid)

        If propGrid Is Nothing Then Throw New ArgumentNullException("propGrid")

        Dim pH As VisualHint.SmartPropertyGrid.PropertyEnumerator = Nothing
        Dim pC As VisualHint.SmartPropertyGrid.PropertyEnumerator = Nothing

        pH = GetInitialProperties(propGrid)

        pC = propGrid.AppendProperty(pH, 2, _
                                     "Answer Lines", Me, "AnswerLine", "")
        pC.Property.Feel = propGrid.GetRegisteredFeel("checkbox")
        pC.Property.Value.Look = New VisualHint.SmartPropertyGrid.PropertyCheckboxLook
        pC.Property.Tag = PropertyTagEnumeration.DocumentRefresh
        pC.Property.Comment = _
            "Determines whether an answer line is provided for each exercise."


        pC = propGrid.AppendProperty(pH, 2, _
                                     "Operations", Me, "Operations", "")
        pC.Property.Feel = propGrid.GetRegisteredFeel("checkbox")
        pC.Property.Value.Look = New VisualHint.SmartPropertyGrid.PropertyCheckboxLook
        ' Row height is multiplied by the number of displayed choices, six here, so every checkbox
        ' is visible.
        pC.Property.HeightMultiplier = pC.Property.Value.GetDisplayedValues.Length
        ' Settings that change the drawn numbers are tagged ExerciseSetGenerate, while
        ' VariableLetters below is tagged ExerciseSetUpdate, whose override only reruns
        ' CalculateSolutions and keeps the numbers.
        pC.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate
        pC.Property.Comment = _
            "Sets the operations for the exercise set. NOTE: If no operation is selected, " & _
            "the activity will default to addition."


        pC = propGrid.AppendProperty(pH, 1, _
                                     "Variable Side", Me, "VariableSide", "")
        pC.Property.Feel = propGrid.GetRegisteredFeel("radiobutton")
        pC.Property.Value.Look = New VisualHint.SmartPropertyGrid.PropertyRadioButtonLook
        pC.Property.HeightMultiplier = pC.Property.Value.GetDisplayedValues.Length
        pC.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate
        pC.Property.Comment = _
            "Sets the side the variable appears on."


        ' Text of the valid range, formatted for the current culture from the same -999 and 999
        ' used by the validators, giving "-999 to 999."
        Dim r As String = _
            CInt(-999).ToString("N0", Globalization.CultureInfo.CurrentCulture) & _
            " to " & _
            CInt(999).ToString("N0", Globalization.CultureInfo.CurrentCulture) & "."

        pC = propGrid.AppendProperty(pH, 1, _
                                     "Number Range High", Me, "RangeHigh", "")
        pC.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate
        pC.Property.Comment = _
            "Sets the high end of the number value range. Valid values: " & _
            r & _
            " The values for minuends and dividends may be greater than the selected range."


        pC = propGrid.AppendProperty(pH, 1, _
                                     "Number Range Low", Me, "RangeLow", "")
        pC.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate
        pC.Property.Comment = _
            "Sets the low end of the number value range. Valid values: " & _
            r & _
            " The values for minuends and dividends may be greater than the selected range."


        pC = propGrid.AppendProperty(pH, 1, _
                                     "Decimals", Me, "Decimals", "")
        pC.Property.Feel = propGrid.GetRegisteredFeel("radiobutton")
        pC.Property.Value.Look = New VisualHint.SmartPropertyGrid.PropertyRadioButtonLook
        pC.Property.HeightMultiplier = pC.Property.Value.GetDisplayedValues.Length
        pC.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate
        pC.Property.Comment = _
            "Sets whether numbers include decimal values."


        pC = propGrid.AppendProperty(pH, 1, _
                                     "Variable Letters", Me, "VariableLetters", "")
        pC.Property.Tag = PropertyTagEnumeration.ExerciseSetUpdate
        pC.Property.Comment = _
            "Sets the letters to represent the variables."


        GetFinalProperties(propGrid)

    End Sub

#End Region


#Region "Constructors"

    ''' <summary>
    ''' ElementName is the name of the XML element that WriteElement opens for this activity.
    ''' </summary>
    Public Sub New()
        MyBase.New()

        ElementName = "Algebra.PreAlgebraEquations1Side"
        Name = "Pre-Algebra Equations (One Side)"

        Instructions.Text = "Solve for the variable."
        HasAnswerBank = True
        OkToPrintForLimited = True

    End Sub

#End Region


#Region "Overrides"

    ''' <summary>
    ''' Order matters: solutions need the value sets, exercises are built from the solved value
    ''' sets, and the structure needs the exercises; the base call comes last.
    ''' </summary>
    Public Overrides Sub ExerciseSetGenerate()

        GenerateNewData()
        CalculateSolutions()
        CreateExercises()
        CreateStructure()

        MyBase.ExerciseSetGenerate()

    End Sub

    ''' <summary>
    ''' After loading, exercises are rebuilt from the value sets read by ReadElement, without
    ''' drawing new numbers or rerunning CalculateSolutions, so the value sets are used as read.
    ''' </summary>
    Public Overrides Sub SetupAfterOpen(ByVal width As Integer)

        CreateExercises()
        CreateStructure()
        RefreshStructure()

        MyBase.SetupAfterOpen(width)

    End Sub

    ''' <summary>
    ''' The base refresh runs first, then the exercises pick up the current fonts, colors and answer
    ''' line setting.
    ''' </summary>
    Public Overrides Sub Refresh()

        MyBase.Refresh()
        RefreshStructure()

    End Sub

    ''' <summary>
    ''' Only letters and solutions are recomputed; the value sets keep their drawn numbers.
    ''' </summary>
    Public Overrides Sub ExerciseSetUpdate()

        CalculateSolutions()

        MyBase.ExerciseSetUpdate()

    End Sub

    ''' <summary>
    ''' Draws NumberOfExercises value sets, retrying each one until its Number and Variable pair
    ''' differs from every earlier set.
    ''' </summary>
    Public Overrides Sub GenerateNewData()

        Dim low As Integer = RangeLow
        Dim high As Integer = RangeHigh

        Dim ops As New ArrayList
        ops = GetSelectedOperations()

        If ops.Count = 0 Then Return

        Dim op As String = String.Empty
        Dim opIndex As Integer
        Dim number, variable, factor As Decimal
        Dim valueSet As PreAlgebraEquations1SideValueSet


        ' The low bound is passed through CheckMinValue together with high before any draw.
        low = MyMath.Utilities.CheckMinValue(low, high)


        ' Previous value sets and the duplicate count are reset, so each call replaces the whole
        ' set.
        _valueSets.Clear()
        DuplicateCount = 0


        For k As Integer = 0 To NumberOfExercises - 1

            ' n runs from 0 to 1000, giving up to 1001 attempts; a unique draw is kept at once,
            ' and the draw at n = 1000 is kept even if it repeats and is counted in
            ' DuplicateCount.
            For n As Integer = 0 To 1000

                valueSet = New PreAlgebraEquations1SideValueSet


                ' Each selected operation is equally likely; for example, with addition and
                ' division opIndex is 0 or 1.
                opIndex = MyRandom.Next(0, ops.Count)
                op = ops(opIndex).ToString()

                number = MyRandom.Next(low, high + 1)
                number = CDec(number)

                variable = MyRandom.Next(low, high + 1)
                variable = CDec(variable)

                factor = MyRandom.Next(low, high + 1)
                factor = CDec(factor)


                '***CHECK FOR DECIMALS***
                Dim d As Integer
                ' Mixed chooses 0 or 1 for each exercise; otherwise the enumeration's integer
                ' value is used, and only 1 turns on the decimal scaling below.
                If Decimals = DecimalsEnumeration.Mixed Then
                    d = MyRandom.Next(0, 2)
                Else
                    d = CInt(Decimals)
                End If

                ' Scaling by 0.1 turns drawn whole numbers into tenths; for example, 7 becomes
                ' 0.7, and a 1 to 9 range gives 0.1 to 0.9.
                If d = 1 Then
                    'Convert whole numbers to decimals
                    number = CDec(number * 0.1)
                    variable = CDec(variable * 0.1)
                    factor = CDec(factor * 0.1)
                End If


                ' Mixed picks side 0 or 1 for each value set; otherwise the setting's integer
                ' value is stored.
                If VariableSide = PreAlgebraVariableSideEnumeration.Mixed Then
                    valueSet.VariableSide = MyRandom.Next(0, 2)
                Else
                    valueSet.VariableSide = CInt(VariableSide)
                End If

                ' Placeholder letter; CalculateSolutions replaces it with one taken from
                ' VariableLetters.
                valueSet.VariableLetter = "y"
                valueSet.Operation = op
                valueSet.Number = number
                valueSet.Variable = variable
                valueSet.Factor = factor

                If Not IsDuplicate(valueSet) Then
                    _valueSets.Add(valueSet)
                    Exit For
                ElseIf n = 1000 Then
                    _valueSets.Add(valueSet)
                    DuplicateCount += 1
                End If

            Next

        Next


        ' Flags the set when at least one repeated value set had to be kept.
        If DuplicateCount > 0 Then ShowDuplicates = True


    End Sub

    ''' <summary>
    ''' Compares only Number and Variable, so two sets with the same pair still count as duplicates
    ''' even if their operation, factor or side differs.
    ''' </summary>
    Private Function IsDuplicate(ByVal valueSet As PreAlgebraEquations1SideValueSet) _
    As Boolean

        For k As Integer = 0 To _valueSets.Count - 1
            If _valueSets.Item(k).Number = valueSet.Number _
            And _valueSets.Item(k).Variable = valueSet.Variable Then
                Return True
            End If
        Next

        Return False

    End Function

    ''' <summary>
    ''' Tests each flag with a bitwise And; for example, Addition Or Division yields {"addition",
    ''' "division"}, and these strings become each value set's Operation.
    ''' </summary>
    Private Function GetSelectedOperations() As ArrayList

        Dim ops As New ArrayList

        If (Operations And OperationEnumerations.Addition) = OperationEnumerations.Addition Then ops.Add("addition")
        If (Operations And OperationEnumerations.Division) = OperationEnumerations.Division Then ops.Add("division")
        If (Operations And OperationEnumerations.Multiplication) = OperationEnumerations.Multiplication Then ops.Add("multiplication")
        If (Operations And OperationEnumerations.MultiplicationAddition) = OperationEnumerations.MultiplicationAddition Then ops.Add("multiplicationAddition")
        If (Operations And OperationEnumerations.MultiplicationSubtraction) = OperationEnumerations.MultiplicationSubtraction Then ops.Add("multiplicationSubtraction")
        If (Operations And OperationEnumerations.Subtraction) = OperationEnumerations.Subtraction Then ops.Add("subtraction")

        ' Matches the grid note that no selection defaults to addition, and keeps
        ' GenerateNewData's list of operations from being empty.
        If ops.Count = 0 Then ops.Add("addition")

        Return ops

    End Function

    ''' <summary>
    ''' Letters come from splitting VariableLetters on "|"; "x|y|n" gives three, each value set gets
    ''' one of them at random, and then the value set solves itself with that letter.
    ''' </summary>
    Private Sub CalculateSolutions()

        Const delimiter As Char = "|"c
        Dim vl() As String = VariableLetters.Split(New Char() {delimiter})
        Dim vlLength As Integer = vl.Length

        For Each valueSet As PreAlgebraEquations1SideValueSet In ValueSets
            Dim iVl As Integer = MyRandom.Next(vlLength)
            valueSet.VariableLetter = vl(iVl)
            valueSet.CalculateSolution()
        Next

    End Sub

    ''' <summary>
    ''' Rebuilds Items from scratch with one exercise per value set; ExerciseIndex k is the key
    ''' EditItem uses for the answer bank entry.
    ''' </summary>
    Sub CreateExercises()

        Items.Clear()

        Dim currentExercise As PreAlgebraEquations1SideExercise

        For k As Integer = 0 To ValueSets.Count - 1
            currentExercise = New PreAlgebraEquations1SideExercise(ValueSets.Item(k))
            currentExercise.ExerciseIndex = k
            Items.Add(currentExercise)
        Next

    End Sub

    Sub CreateStructure()

        For Each currentExercise As Exercise In Items
            currentExercise.CreateStructure()
        Next

    End Sub

    ''' <summary>
    ''' Every item is cast to PreAlgebraEquations1SideExercise, so Items must hold only these, as
    ''' CreateExercises ensures; the alignment factor is computed once and given to every exercise.
    ''' </summary>
    Sub RefreshStructure()

        Dim f As Integer = AcquireCurrencyAlignmentFactor()

        For Each currentExercise As PreAlgebraEquations1SideExercise In Items

            currentExercise.CurrencyAlignmentFactor = f
            currentExercise.RefreshStructureFormat(Appearance.MyFont, Appearance.MyColor, Appearance.MyKeyColor)
            currentExercise.RefreshExerciseNumber(Numbering.MyFont, Numbering.MyColor)

        Next

        ' Answer line visibility is set after formatting, and CalculateDimensions runs last, once
        ' every exercise has its final content.
        SetAnswerLines()

        For Each currentExercise As PreAlgebraEquations1SideExercise In Items
            currentExercise.CalculateDimensions()
        Next

    End Sub

    Sub SetAnswerLines()

        Dim showAnswerLine As Boolean = AnswerLine

        For Each currentExercise As Exercise In Items
            currentExercise.SetAnswerLineVisibility(showAnswerLine)
        Next

    End Sub

    ''' <summary>
    ''' Value sets and exercises are permuted with the same scrambled indexes; for example, {2, 0,
    ''' 1} puts old entry 2 first in both, so the pairing by position survives.
    ''' </summary>
    Public Overrides Sub Shuffle()

        Dim newValueSets As New TCollection(Of PreAlgebraEquations1SideValueSet)
        Dim newItems As New ItemCollection

        Dim scrambledIntegers As TCollection(Of Integer) = MyMath.Utilities.GetScrambledIntegers(ValueSets.Count)

        For k As Integer = 0 To ValueSets.Count - 1
            newValueSets.Add(CType(ValueSets.Item(scrambledIntegers.Item(k)).Clone, PreAlgebraEquations1SideValueSet))
            newItems.Add(CType(Items.Item(scrambledIntegers.Item(k)).Clone, Exercise))
        Next

        ValueSets.Clear()
        Items.Clear()

        For Each valueSet As PreAlgebraEquations1SideValueSet In newValueSets
            ValueSets.Add(CType(valueSet.Clone, PreAlgebraEquations1SideValueSet))
        Next

        For Each shuffledItem As Item In newItems
            Items.Add(CType(shuffledItem.Clone, Exercise))
        Next

        ' Exercises are rebuilt on the shuffled value sets so that each shares its value set.
        ' Each keeps its old index, the key of its own answer bank entry.
        CreateExercises()
        KeepExerciseIndexes(newItems)
        CreateStructure()
        RefreshStructure()

    End Sub

    ''' <summary>
    ''' Writes the activity element, then its General properties, then the base data, then a
    ''' ValueSets wrapper with one child per value set; ReadElement expects this layout.
    ''' </summary>
    Public Overrides Function WriteElement(ByVal writer As System.Xml.XmlTextWriter) As System.Xml.XmlTextWriter

        If writer Is Nothing Then Throw New ArgumentNullException("writer")

        writer.WriteStartElement(ElementName, "http://www.zallalor.com")

        writer = XmlUtilities.WriteProperties(writer, Me, "General")
        writer = MyBase.WriteElement(writer)

        writer.WriteStartElement("ValueSets", "http://www.zallalor.com")
        For Each valueSet As PreAlgebraEquations1SideValueSet In Me.ValueSets
            writer = valueSet.WriteXml(writer)
        Next
        writer.WriteEndElement()    'Close ValueSets

        writer.WriteEndElement()    'Close Activity

        Return writer

    End Function

    ''' <summary>
    ''' Writes only the settings and base options, without the value sets.
    ''' </summary>
    Public Overrides Function WriteOptions(ByVal writer As System.Xml.XmlTextWriter) As System.Xml.XmlTextWriter

        If writer Is Nothing Then Throw New ArgumentNullException("writer")

        writer = XmlUtilities.WriteProperties(writer, Me, "General")
        writer = MyBase.WriteOptions(writer)

        Return writer

    End Function

    ''' <summary>
    ''' Reads the properties, then the base data, then each child element of the first ValueSets
    ''' descendant as one value set; entries are appended to ValueSets, which is not cleared here.
    ''' </summary>
    Public Overrides Sub ReadElement(ByVal iterator As System.Xml.XPath.XPathNodeIterator)

        If iterator Is Nothing Then Return

        XmlUtilities.ReadProperties(iterator, Me, "General")
        MyBase.ReadElement(iterator)

        Dim iterType As System.Xml.XPath.XPathNodeIterator = _
            iterator.Current.SelectDescendants("ValueSets", "http://www.zallalor.com", True)

        ' Moves to the first ValueSets element, whose element children are the individual value
        ' sets.
        iterType.MoveNext()

        iterType = iterType.Current.SelectChildren(Xml.XPath.XPathNodeType.Element)

        If iterType.Count > 0 Then

            Dim iterChild As System.Xml.XPath.XPathNodeIterator
            Dim valueSet As PreAlgebraEquations1SideValueSet

            Do While iterType.MoveNext

                ' Each value set's fields are the element children of its own node, and these are
                ' passed to ReadXml.
                iterChild = iterType.Current.SelectChildren(Xml.XPath.XPathNodeType.Element)

                valueSet = New PreAlgebraEquations1SideValueSet
                valueSet.ReadXml(iterChild)

                ValueSets.Add(valueSet)

            Loop

        End If

    End Sub

    Public Overrides Sub ReadOptions(ByVal iterator As System.Xml.XPath.XPathNodeIterator)

        If iterator Is Nothing Then Return

        XmlUtilities.ReadProperties(iterator, Me, "General")
        MyBase.ReadOptions(iterator)

    End Sub

    ''' <summary>
    ''' Returns True only when the exercise editor reports a change; the answer bank entry at the
    ''' exercise's ExerciseIndex is then replaced with its new formatted solution.
    ''' </summary>
    Public Overrides Function EditItem(ByVal item As Item) As Boolean

        If item Is Nothing Then Return False
        If item.ItemType <> Enumerations.ItemTypeEnumeration.Exercise Then Return False

        Dim equationExercise As PreAlgebraEquations1SideExercise = _
            TryCast(item, PreAlgebraEquations1SideExercise)

        If equationExercise Is Nothing Then Return False

        If equationExercise.Edit Then
            AnswerBank.ChangeAnswerBank(equationExercise.ExerciseIndex, equationExercise.AcquireFormattedSolution)
            Return True
        End If

        Return False

    End Function

    ''' <summary>
    ''' MemberwiseClone copies the reference to _valueSets, so the copy is given the collection
    ''' returned by ValueSets.Clone before the base class finishes the clone.
    ''' </summary>
    Public Overrides Function Clone() As Object
        Dim activity As PreAlgebraEquations1Side = CType(MyBase.MemberwiseClone, PreAlgebraEquations1Side)
        activity._valueSets = CType(ValueSets.Clone, TCollection(Of PreAlgebraEquations1SideValueSet))
        activity = CType(MyBase.Clone(activity), PreAlgebraEquations1Side)
        Return activity
    End Function

#End Region


End Class
End Namespace
