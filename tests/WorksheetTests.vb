Imports System.Globalization
Imports System.Reflection
Imports System.Text.RegularExpressions
Imports ZallaLor.MathResourceStudio5.BasicNumberOperations
Imports ZallaLor.MathResourceStudio5.Enumerations
Imports ZallaLor.MathResourceStudio5.MyMath
Imports ExerciseItem = ZallaLor.MathResourceStudio5.Items.Exercise

''' <summary>
''' The worksheet types, each created by class name from SetReferences and
''' generated as UDocument.AddSetElement does, checked against the rule the type states.
''' </summary>
Public Class WorksheetTests
    Inherits ProgramTest

#Region "Helpers"

    ''' <summary>
    ''' The set of the list entry, made as AddSetElement makes it: by class name, its options
    ''' applied (as LoadElementOptions would from a saved file), messages blocked, then generated.
    ''' </summary>
    Private Shared Function Generate(Of T As DocData.ExerciseSet)(ByVal listName As String, Optional ByVal options As Action(Of T) = Nothing) As T
        ' Single throws unless exactly one list entry has the name, so a missing or repeated entry
        ' fails here.
        Dim setRef As SetReference = FormWorkspace.SetReferences.Items.Single(Function(r) r.ListName = listName)
        ' The namespace prefix plus the entry's ClassName gives the full type name. The cast
        ' throws if the created object is not a T, and the next line catches a Nothing result.
        Dim exerciseSet As T = CType(Utilities.CreateInstance("ZallaLor.MathResourceStudio5." & setRef.ClassName), T)
        Assert.NotNull(exerciseSet)
        ' Options go in before generation so that they shape the values drawn, as options loaded
        ' from a saved file would.
        If options IsNot Nothing Then options(exerciseSet)
        ' Messages are blocked so that no dialog stops the run during generation.
        exerciseSet.BlockMessages = True
        exerciseSet.ExerciseSetGenerate()
        Return exerciseSet
    End Function

    ''' <summary>The answer of every exercise, as the answer bank and key show it.</summary>
    Private Shared Function Answers(ByVal exerciseSet As DocData.ExerciseSet) As List(Of String)
        ' Each answer stays as text, formatted in the current culture, so callers compare strings
        ' or parse them with Parse.
        Return exerciseSet.Items.Cast(Of ExerciseItem).Select(Function(e) e.AcquireFormattedSolution()).ToList()
    End Function

    Private Shared Function Parse(ByVal text As String) As Decimal
        ' NumberStyles.Number accepts a sign, group separators and decimals in the current
        ' culture's symbols, for example "1,234.5" in an English culture.
        Return Decimal.Parse(text, NumberStyles.Number, CultureInfo.CurrentCulture)
    End Function

    ''' <summary>First value, second value and the answer shown, of every basic operations exercise.</summary>
    Private Shared Function Facts(ByVal listName As String, Optional ByVal count As Integer = 50) As List(Of Decimal())
        ' Each row holds the first value, the second value and the shown answer parsed back to
        ' Decimal, so each rule can be checked with plain arithmetic.
        Dim exerciseSet As BasicOperations = Generate(Of BasicOperations)(listName, Sub(s) s.NumberOfExercises = count)
        Dim result = exerciseSet.Items.Cast(Of BasicOperationsExercise).Select(Function(e) New Decimal() { _
            e.NumberGroup.Numbers(0).DecimalValue, e.NumberGroup.Numbers(1).DecimalValue, Parse(e.AcquireFormattedSolution())}).ToList()
        ' The set must make exactly the number of exercises asked for.
        Assert.Equal(count, result.Count)
        Return result
    End Function

    ''' <summary>The unit in the brackets of a place text: "Ten (10)" gives 10.</summary>
    Private Shared Function PlaceUnit(ByVal place As String) As Decimal
        ' The pattern takes the digits and points inside the closing brackets. InvariantCulture
        ' reads the dot whatever the current culture, so "Tenth (0.1)" gives 0.1.
        Return Decimal.Parse(Regex.Match(place, "\(([0-9.]+)\)$").Groups(1).Value, CultureInfo.InvariantCulture)
    End Function

    ''' <summary>Whether a field of the object, in its class or a base class, holds the value itself.</summary>
    Private Shared Function HoldsObject(ByVal owner As Object, ByVal value As Object) As Boolean
        ' The loop climbs from the runtime type through each base type. DeclaredOnly lists only
        ' the fields each level declares, so private fields of base classes are also seen.
        Dim t As Type = owner.GetType()
        While t IsNot Nothing
            ' The comparison uses Is, so it needs the very same instance; an equal copy does not
            ' count.
            If t.GetFields(BindingFlags.Instance Or BindingFlags.Public Or BindingFlags.NonPublic Or BindingFlags.DeclaredOnly).Any(Function(f) f.GetValue(owner) Is value) Then Return True
            t = t.BaseType
        End While
        ' No field at any level holds the instance.
        Return False
    End Function

    Private Shared Function PowerOfTen(ByVal power As Integer) As Decimal
        ' CDec rounds the Double to 15 significant digits, so negative powers come out exact; for
        ' example, PowerOfTen(-2) is 0.01.
        Return CDec(Math.Pow(10, power))
    End Function

#End Region

#Region "Basic operations"

    ''' <summary>Both values within their ranges and the answer shown as expected.</summary>
    Private Shared Sub AssertFact(ByVal f As Decimal(), ByVal low1 As Decimal, ByVal high1 As Decimal, ByVal low2 As Decimal, ByVal high2 As Decimal, ByVal answer As Decimal)
        ' Assert.InRange is inclusive at both ends.
        Assert.InRange(f(0), low1, high1)
        Assert.InRange(f(1), low2, high2)
        Assert.Equal(answer, f(2))
    End Sub

    <Fact>
    Public Sub BasicAddition_AddsSingleDigitsWithoutRepeatingAPair()
        ' Facts makes 50 exercises unless told otherwise.
        Dim facts = WorksheetTests.Facts("Basic Addition")
        Assert.All(facts, Sub(f) AssertFact(f, 0, 9, 0, 9, f(0) + f(1)))
        ' Each pair is packed into one number, first times 10 plus second. For digits this key is
        ' unique: 3 + 7 gives 37 and 7 + 3 gives 73. The count of distinct keys equals the count
        ' only if no ordered pair repeats.
        Assert.Equal(facts.Count, facts.Select(Function(f) f(0) * 10 + f(1)).Distinct().Count())
    End Sub

    <Fact>
    Public Sub BasicAdditionRegrouping_AlwaysCarries()
        For Each f In Facts("Basic Addition and Regrouping")
            AssertFact(f, 10, 99, 10, 99, f(0) + f(1))
            ' A carry comes from ones digits that sum to 10 or more (47 + 25: 7 + 5 = 12) or from
            ' a total of 100 or more; either passes.
            Assert.True(f(0) Mod 10 + f(1) Mod 10 >= 10 OrElse f(0) + f(1) >= 100, f(0) & " + " & f(1) & " does not carry")
        Next
    End Sub

    <Fact>
    Public Sub BasicAdditionDoubles_AddsANumberToItselfWithinTheSumLimits()
        ' Passing f(0) as both bounds of the second range makes the second value equal the first.
        ' The answer must be twice that value.
        Assert.All(Facts("Basic Addition - Doubles", 10), Sub(f) AssertFact(f, 1, 10, f(0), f(0), 2 * f(0)))
        ' Sums limited to 6 to 10 leave n from 3 to 5.
        Dim limited = Generate(Of BasicAdditionDoubles)("Basic Addition - Doubles", Sub(s)
            ' Limit turns the sum limits on; without it, the minimum and maximum would not apply.
            s.LimitSums.Limit = True : s.LimitSums.MinimumSum = 6 : s.LimitSums.MaximumSum = 10
        End Sub)
        ' The sorted distinct first values must be exactly 3, 4 and 5. 2 × 3 = 6 and 2 × 5 = 10
        ' bound them, and the equality also needs each of the three to appear at least once.
        Assert.Equal({3D, 4D, 5D}, limited.Items.Cast(Of BasicOperationsExercise).Select(Function(e) e.NumberGroup.Numbers(0).DecimalValue).Distinct().OrderBy(Function(n) n))
        Assert.All(Answers(limited), Sub(a) Assert.InRange(Parse(a), 6D, 10D))
    End Sub

    <Fact>
    Public Sub BasicSubtraction_NeverGoesBelowZero()
        For Each f In Facts("Basic Subtraction")
            ' The first value may reach 18 so that a single-digit answer still allows 18 - 9.
            AssertFact(f, 0, 18, 0, 9, f(0) - f(1))
            Assert.True(f(2) >= 0, f(0) & " - " & f(1))
        Next
    End Sub

    <Fact>
    Public Sub BasicSubtractionRegrouping_AlwaysBorrows()
        For Each f In Facts("Basic Subtraction and Regrouping")
            ' The second value's upper bound is the first value itself, so the difference cannot
            ' fall below zero.
            AssertFact(f, 10, 99, 10, f(0), f(0) - f(1))
            ' A borrow is needed when the top ones digit is smaller: in 42 - 17, 2 < 7.
            Assert.True(f(0) Mod 10 < f(1) Mod 10, f(0) & " - " & f(1) & " does not borrow")
        Next
    End Sub

    <Fact>
    Public Sub BasicMultiplication_MultipliesSingleDigits()
        Assert.All(Facts("Basic Multiplication"), Sub(f) AssertFact(f, 0, 9, 0, 9, f(0) * f(1)))
    End Sub

    <Fact>
    Public Sub BasicDivision_HasWholeAnswers()
        For Each f In Facts("Basic Division")
            ' The divisor starts at 1, so the division never divides by zero. 81 is 9 × 9, the
            ' largest dividend of single-digit facts.
            AssertFact(f, 0, 81, 1, 9, f(0) / f(1))
            ' A zero remainder makes the quotient whole, as in 56 / 8 = 7.
            Assert.Equal(0D, f(0) Mod f(1))
        Next
    End Sub

#End Region

#Region "Fact families, scientific notation, before/after/between"

    <Fact>
    Public Sub FactFamilies_ShowTheFourFactsOfASumOrAProduct()
        ' With 40 exercises and multiplication and division on, both family types are expected to
        ' appear.
        Dim families = Generate(Of FactFamilies)("Fact Families", Sub(s)
            s.NumberOfExercises = 40 : s.MultiplicationDivision = True
        End Sub)
        ' Type 0 is checked as a sum and type 1 as a product; both must occur.
        Assert.Equal({0, 1}, families.ValueSets.Select(Function(v) v.FactFamilyType).Distinct().OrderBy(Function(k) k))
        Dim hidden As BindingFlags = BindingFlags.NonPublic Or BindingFlags.Instance
        For i As Integer = 0 To 39
            Dim v As FactFamiliesValueSet = families.ValueSets(i)
            Assert.InRange(v.Value1, 1, 10)
            Assert.InRange(v.Value2, 1, 10)
            Assert.Equal(If(v.FactFamilyType = 0, v.Value1 + v.Value2, v.Value1 * v.Value2), v.ValueResult)
            ' The equations drawn in the exercise (rows 1 to 4 of its table).
            Dim table As Object = GetType(FactFamiliesExercise).GetField("m_table", hidden).GetValue(families.Items(i))
            Dim rows As IEnumerable = CType(GetType(FactFamiliesTable).GetField("Rows", hidden).GetValue(table), IEnumerable)
            ' r and c are typed Object, so Cells and Text are reached by late binding. Each row's
            ' cell texts are joined with spaces, so a row reads like "3 + 4 = 7".
            Dim equations = rows.Cast(Of Object).Skip(1).Select(Function(r) String.Join(" ", CType(r.Cells, IEnumerable).Cast(Of Object).Select(Function(c) CStr(c.Text)))).ToArray()
            Dim join As String = If(v.FactFamilyType = 0, "+", "×")
            Dim split As String = If(v.FactFamilyType = 0, "-", "÷")
            ' For 3 and 4 with sum 7, the expected rows are "3 + 4 = 7", "4 + 3 = 7", "7 - 3 = 4"
            ' and "7 - 4 = 3". A product uses × and ÷ in the same order.
            Assert.Equal({String.Format("{0} {3} {1} = {2}", v.Value1, v.Value2, v.ValueResult, join), String.Format("{1} {3} {0} = {2}", v.Value1, v.Value2, v.ValueResult, join), _
                          String.Format("{2} {3} {0} = {1}", v.Value1, v.Value2, v.ValueResult, split), String.Format("{2} {3} {1} = {0}", v.Value1, v.Value2, v.ValueResult, split)}, equations)
        Next
    End Sub

    <Fact>
    Public Sub ScientificNotation_AnswersCoefficientTimesAPowerOfTen()
        Dim exerciseSet = Generate(Of ScientificNotation)("Scientific Notation", Sub(s) s.NumberOfExercises = 40)
        ' The separator is escaped because a "." would match any character in the pattern.
        Dim point As String = Regex.Escape(CultureInfo.CurrentCulture.NumberFormat.NumberDecimalSeparator)
        Dim answers = WorksheetTests.Answers(exerciseSet)
        Dim exponents As New HashSet(Of Integer)
        For i As Integer = 0 To 39
            ' Two decimals, the last not 0, and an exponent from -4 to 6: "4.52 × 10^4".
            Dim m As Match = Regex.Match(answers(i), "^([1-9]" & point & "[0-9][1-9]) × 10\^(-?[0-9])$")
            Assert.True(m.Success, answers(i))
            Dim exponent As Integer = Integer.Parse(m.Groups(2).Value, CultureInfo.InvariantCulture)
            Assert.InRange(exponent, -4, 6)
            exponents.Add(exponent)
            ' The coefficient times ten to the exponent must give back the stored number exactly:
            ' 4.52 × 10^4 = 45200.
            Assert.Equal(exerciseSet.ValueSets(i).Number, Parse(m.Groups(1).Value) * PowerOfTen(exponent))
        Next
        ' At least one negative exponent must occur, so numbers below 1 are drawn too.
        Assert.Contains(exponents, Function(e) e < 0)
    End Sub

    <Fact>
    Public Sub BeforeAfterBetween_AsksForTheNeighbourOrTheMiddle()
        Dim exerciseSet = Generate(Of BeforeAfterBetween)("Before After Between", Sub(s) s.NumberOfExercises = 30)
        ' The labels read below are checked after Refresh, as the page lays them out.
        exerciseSet.Refresh()
        For Each e As BeforeAfterBetweenExercise In exerciseSet.Items
            Dim v As BeforeAfterBetweenValueSet = e.ValueSet
            Assert.InRange(v.Value2, 1, 100)
            Dim shown As String = String.Join(" ", e.Labels.Cast(Of Components.XLabel).Select(Function(l) l.Text))
            Assert.Contains(v.ActivityType, {"Before", "After", "Between"})
            ' Before: "__, n"; After: "n, __"; Between: "n - 1, __, n + 1".
            Dim answer As Integer = v.Value2 + If(v.ActivityType = "Before", -1, If(v.ActivityType = "After", 1, 0))
            Assert.Equal(CStr(answer), e.AcquireFormattedSolution())
            Dim layout As Integer() = If(v.ActivityType = "Before", {answer, v.Value2}, If(v.ActivityType = "After", {v.Value2, answer}, {v.Value2 - 1, answer, v.Value2 + 1}))
            ' Numbers and commas are separate labels, so joining them with spaces gives "7 , 8"
            ' for Before and "7 , 8 , 9" for Between when n = 8.
            Assert.Equal(String.Join(" , ", layout), shown)
        Next
        ' With no kind selected, all three are used.
        Dim none = Generate(Of BeforeAfterBetween)("Before After Between", Sub(s)
            s.NumberOfExercises = 30 : s.Before = False : s.After = False : s.Between = False
        End Sub)
        ' With all three kinds turned off, the set uses all three kinds.
        Assert.Equal(3, none.ValueSets.Select(Function(v) v.ActivityType).Distinct().Count())
    End Sub

#End Region

#Region "Rounding, place value, make a sum"

    <Fact>
    Public Sub RoundingNumbers_RoundsToAnActivePlaceCommonlyOrToEven()
        Dim exerciseSet = Generate(Of RoundingNumbers)("Rounding Numbers", Sub(s) s.NumberOfExercises = 30)
        Dim answers = WorksheetTests.Answers(exerciseSet)
        For i As Integer = 0 To 29
            Dim v As RoundingNumbersValueSet = exerciseSet.ValueSets(i)
            ' The numbers drawn are four-digit whole numbers.
            Assert.InRange(v.DecimalValue, 1000D, 9999D)
            Dim unit As Decimal = PlaceUnit(v.RoundTo)
            ' The rounding place must be tens, hundreds or thousands.
            Assert.Contains(unit, {10D, 100D, 1000D})
            ' Exactly one digit is marked Selected, and it must be the one at the rounding place.
            Assert.Equal(v.RoundTo, v.DigitizedNumber.Digits.Single(Function(d) d.Selected).PlaceValue)
            ' Halves round away from zero: 4650 to hundreds gives 46.5, then 47, then 4700.
            Assert.Equal(Math.Round(v.DecimalValue / unit, MidpointRounding.AwayFromZero) * unit, Parse(answers(i)))
        Next

        ' Halves to the tenth, as the property sheet changes Decimals, Round To and the method.
        exerciseSet.Decimals = "2"
        For Each place As PatternItem In exerciseSet.RoundToCollection
            place.Active = (place.Value = "Tenth (0.1)")
        Next
        exerciseSet.ValueSets(0).Number = 4565
        exerciseSet.ValueSets(1).Number = 4575
        ' ExerciseSetUpdate recomputes the answers from the edited numbers. 45.65 rounds away from
        ' zero to 45.7, and 45.75 rounds to 45.8.
        exerciseSet.ExerciseSetUpdate()
        Assert.Equal({45.7D.ToString("N1", CultureInfo.CurrentCulture), 45.8D.ToString("N1", CultureInfo.CurrentCulture)}, WorksheetTests.Answers(exerciseSet).Take(2))
        ' Unbiased rounding sends a half to the even digit: 45.65 gives 45.6, while 45.75 still
        ' gives 45.8.
        exerciseSet.RoundingMethod = RoundingMethodEnumeration.Unbiased
        ' The change of method goes through ExerciseSetUpdateSecondary, and the answers must
        ' follow it.
        exerciseSet.ExerciseSetUpdateSecondary()
        Assert.Equal({45.6D.ToString("N1", CultureInfo.CurrentCulture), 45.8D.ToString("N1", CultureInfo.CurrentCulture)}, WorksheetTests.Answers(exerciseSet).Take(2))
    End Sub

    <Fact>
    Public Sub PlaceValue_AnswersThePlaceOfTheUnderlinedDigit()
        Dim exerciseSet = Generate(Of PlaceValue)("Place Value", Sub(s)
            ' Each number may have 0, 1 or 2 decimals.
            s.NumberOfExercises = 40 : s.Decimals = "0|1|2"
        End Sub)
        Dim point As String = CultureInfo.CurrentCulture.NumberFormat.NumberDecimalSeparator
        Dim answers = WorksheetTests.Answers(exerciseSet)
        For i As Integer = 0 To 39
            Dim v As PlaceValueValueSet = exerciseSet.ValueSets(i)
            Dim text As String = v.FormattedValue
            ' The underlined digit's index in Digits is used as an index into the text. The next
            ' line checks that this index lands on a digit character.
            Dim underlined As Integer = Enumerable.Range(0, v.DigitizedNumber.Digits.Count).Single(Function(j) v.DigitizedNumber.Digits(j).Selected)
            Assert.True(Char.IsDigit(text(underlined)), text)
            ' The power of ten of that digit, counted from the decimal point.
            Dim pointAt As Integer = If(text.Contains(point), text.IndexOf(point, StringComparison.Ordinal), text.Length)
            ' Only digits are counted, so group separators are skipped. In "3,482.15", the 4 has
            ' "82" before the point, giving power 2, hundreds. The 5 is two digits past the point,
            ' giving -2, hundredths.
            Dim power As Integer = If(underlined < pointAt, _
                text.Substring(underlined + 1, pointAt - underlined - 1).Count(AddressOf Char.IsDigit), _
                -text.Substring(pointAt, underlined - pointAt + 1).Count(AddressOf Char.IsDigit))
            Assert.Equal(PowerOfTen(power), PlaceUnit(answers(i)))
        Next
        ' At least one answer must name a decimal place, so the Decimals setting was used.
        Assert.Contains(answers, Function(a) a = "Tenth (0.1)" OrElse a = "Hundredth (0.01)")
    End Sub

    <Fact>
    Public Sub MakeSum_AsksForTheMissingAddend()
        Dim exerciseSet = Generate(Of MakeSum)("Make Sum", Sub(s) s.NumberOfExercises = 30)
        exerciseSet.Refresh()
        For Each e As MakeSumExercise In exerciseSet.Items
            Dim first As Decimal = e.NumberGroup.Numbers(0).DecimalValue
            Dim sum As Decimal = e.NumberGroup.Numbers(1).DecimalValue
            ' Below the top sum the first addend is drawn up to the sum itself, not its own Range High.
            Assert.InRange(sum, 11D, 20D)
            Assert.InRange(first, 1D, sum)
            Assert.Equal(sum - first, Parse(e.AcquireFormattedSolution()))
            ' first + (blank holding the answer) = sum
            Assert.Equal(1, e.HiddenValue)
            ' On the key, all three labels show their numbers, with the answer in the second.
            Assert.Equal({CStr(first), CStr(sum - first), CStr(sum)}, {e.Labels("value1").Text, e.Labels("value2").Text, e.Labels("answer").Text})
        Next
    End Sub

#End Region

#Region "Measures and money"

    <Fact>
    Public Sub MetricMeasure_MultipliesByTenPerLevelAndDropsTrailingZeros()
        ' Two decimals are allowed and every unit of the first measure is checked, so many unit
        ' pairs occur.
        Dim exerciseSet = Generate(Of MetricMeasure)("Metric Weights and Measures", Sub(s)
            s.NumberOfExercises = 40 : s.Decimals = "0|1"
            For Each unit As MetricMeasuresUnit In s.Measures(0).Units : unit.Checked = True : Next
        End Sub)
        Dim point As String = CultureInfo.CurrentCulture.NumberFormat.NumberDecimalSeparator
        Dim answers = WorksheetTests.Answers(exerciseSet)
        For i As Integer = 0 To 39
            Dim v As MetricMeasureValueSet = exerciseSet.ValueSets(i)
            Assert.NotEqual(v.OriginalUnit.Abbreviation, v.ConvertedUnit.Abbreviation)
            ' Each level step is a factor of ten. 250 mm becoming 25 cm gives 250 × 10^-1, so mm
            ' sits one level below cm.
            Assert.Equal(v.OriginalUnit.Value * PowerOfTen(v.OriginalUnit.Level - v.ConvertedUnit.Level), Parse(answers(i)))
            ' A decimal answer may not end in 0, so "2.50" fails while "250" passes.
            Assert.False(answers(i).Contains(point) AndAlso answers(i).EndsWith("0", StringComparison.Ordinal), answers(i))
        Next

        ' 250 mm is 25 cm.
        Dim one = Generate(Of MetricMeasure)("Metric Weights and Measures", Sub(s)
            ' Pinning the range to 250 leaves a single question.
            s.NumberOfExercises = 1 : s.ConversionDirection = MetricConversionDirectionEnumeration.SmallToLarge : s.RangeLow = 250 : s.RangeHigh = 250
        End Sub)
        Assert.Equal({"250 mm", "25", "cm"}, {one.ValueSets(0).FormattedQuestion, WorksheetTests.Answers(one)(0), one.ValueSets(0).ConvertedUnit.Abbreviation})
    End Sub

    <Fact>
    Public Sub MetricMeasure_ConvertsTonnesToCentigrams()
        Dim exerciseSet = Generate(Of MetricMeasure)("Metric Weights and Measures", Sub(s)
            ' Only the second measure is on, and only t and cg are checked, so each exercise
            ' converts between them. One tonne is 10^8 cg, so a product far from one step is
            ' checked exactly.
            s.Measures(0).Checked = False : s.Measures(1).Checked = True
            For Each unit As MetricMeasuresUnit In s.Measures(1).Units : unit.Checked = (unit.Abbreviation = "cg" OrElse unit.Abbreviation = "t") : Next
        End Sub)
        For Each v As MetricMeasureValueSet In exerciseSet.ValueSets
            Assert.Equal(v.OriginalUnit.Value * PowerOfTen(v.OriginalUnit.Level - v.ConvertedUnit.Level), v.ConvertedUnit.Value)
        Next
    End Sub

    <Fact>
    Public Sub USMeasure_ConvertsByTheTablesWithRemaindersOrDecimals()
        ' Inches per unit. A unit other than these three in a value set would throw
        ' KeyNotFoundException, so the default set must use only these.
        Dim inches As New Dictionary(Of String, Decimal) From {{"in", 1D}, {"ft", 12D}, {"yd", 36D}}
        For Each remainders As USMeasureRemaindersEnumeration In {USMeasureRemaindersEnumeration.Remainders, USMeasureRemaindersEnumeration.NoRemainders, USMeasureRemaindersEnumeration.DecimalRemainders}
            Dim exerciseSet = Generate(Of USMeasure)("US Weights and Measures", Sub(s)
                s.NumberOfExercises = 40 : s.ConversionDirection = USMeasureConversionDirectionEnumeration.Mixed : s.RemainderOptions = remainders
            End Sub)
            Dim answers = WorksheetTests.Answers(exerciseSet)
            For i As Integer = 0 To 39
                Dim v As USMeasureValueSet = exerciseSet.ValueSets(i)
                ' "2 ft 5 in" splits into four parts and "3 ft" into two.
                Dim parts As String() = answers(i).Split(" "c)
                Dim original As Decimal = v.OriginalUnit.Value * inches(v.OriginalUnit.Abbreviation)
                Dim converted As Decimal = inches(v.ConvertedUnit.Abbreviation)
                Assert.Equal(v.ConvertedUnit.Abbreviation, parts(1))
                If remainders = USMeasureRemaindersEnumeration.DecimalRemainders Then
                    Assert.Equal(2, parts.Length)
                    ' Decimal answers are rounded to four places: 29 in / 12 = 2.41666… gives
                    ' 2.4167.
                    Assert.Equal(Math.Round(original / converted, 4, MidpointRounding.AwayFromZero), Parse(parts(0)))
                Else
                    ' "2 ft 5 in": whole converted units, then what is left in the original unit.
                    Dim left As Decimal = 0D
                    ' Four parts mean a remainder was written, which NoRemainders must never
                    ' produce.
                    If parts.Length = 4 Then
                        Assert.Equal(v.OriginalUnit.Abbreviation, parts(3))
                        Assert.NotEqual(USMeasureRemaindersEnumeration.NoRemainders, remainders)
                        left = Parse(parts(2)) * inches(v.OriginalUnit.Abbreviation)
                    End If
                    ' What is left is less than one converted unit: at most 11 in when converting
                    ' to feet.
                    Assert.InRange(left, 0D, converted - 1)
                    ' For "2 ft 5 in", 2 × 12 + 5 = 29 inches must equal the original.
                    Assert.Equal(original, Parse(parts(0)) * converted + left)
                End If
            Next
        Next
    End Sub

    <Fact>
    Public Sub ShoppingProblems_AnswerTotalChangeTaxAndDiscount()
        Dim exerciseSet = Generate(Of Money.ShoppingProblems)("Shopping Problems", Sub(s)
            ' Quantities stay from 1 to 3, and every problem kind is turned on.
            s.NumberOfExercises = 60 : s.ItemQuantityHigh = 3
            For Each problem As Money.ShoppingProblem In s.Problems : problem.Active = True : Next
        End Sub)
        Dim answers = WorksheetTests.Answers(exerciseSet)
        For i As Integer = 0 To 59
            Dim v As Money.ShoppingProblemsValueSet = exerciseSet.ValueSets(i)
            Assert.NotEmpty(v.Items)
            Assert.All(v.Items.Cast(Of Money.ShoppingItem), Sub(item) Assert.InRange(item.Quantity, 1, 3))
            Dim total As Decimal = v.Items.Cast(Of Money.ShoppingItem).Sum(Function(item) item.UnitPrice * item.Quantity)
            Dim expected As Decimal = total
            ' Default rates: 5% sales tax, 10% discount, each rounded to cents; the discount first.
            Select Case v.ProblemIndex
                Case 1003, 1004
                    ' In a change problem, the payment is above the total and a multiple of 5: 20
                    ' paid for 13.40 gives 6.60 in change.
                    Assert.True(v.AmountPaid > total AndAlso v.AmountPaid Mod 5 = 0, "paid " & v.AmountPaid & " for " & total)
                    expected = v.AmountPaid - total
                Case 1005 To 1007
                    ' Math.Round on a Decimal without a mode rounds halves to even, so a tax of
                    ' 0.125 becomes 0.12.
                    expected = total + Math.Round(total * 0.05D, 2)
                Case 1008 To 1010
                    expected = total - Math.Round(total * 0.1D, 2)
                Case 1011 To 1013
                    ' 20.00 less a 2.00 discount is 18.00, plus 0.90 tax gives 18.90.
                    Dim discounted As Decimal = total - Math.Round(total * 0.1D, 2)
                    expected = discounted + Math.Round(discounted * 0.05D, 2)
            End Select
            Assert.Equal(expected.ToString("C", CultureInfo.CurrentCulture), answers(i))
        Next
        ' Every kind came up: total, change, tax, discount, discount and tax.
        Assert.Equal(5, exerciseSet.ValueSets.Select(Function(v) Array.FindIndex({1003, 1005, 1008, 1011, 1014}, Function(k) v.ProblemIndex < k)).Distinct().Count())
    End Sub

#End Region

#Region "Operations, layout and shuffling"

    <Fact>
    Public Sub AdvancedDivision_CurrencyAnswersAreRoundedToCents()
        ' With Currency on, every quotient is to be shown in cents.
        Dim exerciseSet = Generate(Of AdvancedDivision)("Advanced Division", Sub(s) s.Currency = True)
        For Each e In exerciseSet.Items.Cast(Of AdvancedDivisionExercise)()
            Dim n = e.NumberGroup.Numbers
            Assert.Equal(2, e.NumberGroup.Solution.DecimalPlaces)
            ' 10 / 3 = 3.333… gives 3.33, and a half cent rounds up, so 0.125 gives 0.13.
            Assert.Equal(Decimal.Round(n(0).DecimalValue / n(1).DecimalValue, 2, MidpointRounding.AwayFromZero), e.NumberGroup.Solution.DecimalValue)
        Next
    End Sub

    <Fact>
    Public Sub AdvancedSubtraction_RoundedMinuendNeverGivesANegativeDifference()
        Dim exerciseSet = Generate(Of AdvancedSubtraction)("Advanced Subtraction", Sub(s)
            s.AllowNegativeDifferences = False
            ' Both ranges are the same, so any change the rounding makes to the minuend could
            ' leave it below the subtrahend. Every difference must still be zero or more.
            s.Minuend.RangeLow = 15 : s.Minuend.RangeHigh = 19 : s.Minuend.Round = True
            s.Subtrahend.RangeLow = 15 : s.Subtrahend.RangeHigh = 19 : s.Subtrahend.Round = False
        End Sub)
        For Each e In exerciseSet.Items.Cast(Of AdvancedSubtractionExercise)()
            Assert.True(e.NumberGroup.Solution.DecimalValue >= 0D, e.NumberGroup.Numbers(0).DecimalValue & " - " & e.NumberGroup.Numbers(1).DecimalValue)
        Next
    End Sub

    <Fact>
    Public Sub Exponents_LargePowersShowEveryDigit()
        ' A negative exponent gives 1 over 999^6. That 18-digit denominator must have every digit
        ' right, which a Double cannot hold exactly.
        Dim fraction As New ExponentsValueSet With {.Base = 999, .Exponent = -6}
        fraction.CalculateSolution()
        Assert.Equal("1", fraction.Numerator)
        Assert.Equal("994014980014994001", fraction.Denominator)
        Dim whole As New ExponentsValueSet With {.Base = 99, .Exponent = 9}
        whole.CalculateSolution()
        ' 99^9 has 18 digits and is compared as a Decimal, so every digit must be right.
        Assert.Equal(913517247483640899D, Parse(whole.WholeNumber))
    End Sub

    <Fact>
    Public Sub FractionsDivision_DivisorSettingsShapeTheDivisor()
        ' Divisor: sevenths with the whole number 5; dividend: ninths without a whole number.
        Dim exerciseSet = Generate(Of FractionsDivision)("Fractions Division", Sub(s)
            ' With common denominators off, each side keeps its own denominators: 7 for the
            ' divisor and 9 for the dividend.
            s.CommonDenominators = False : s.Divisor.Denominators = "7" : s.Dividend.Denominators = "9"
            ' The whole-number range 5 to 5 gives every divisor the whole number 5.
            s.Divisor.CardinalNumbers.UseCardinalNumbers = True : s.Divisor.CardinalNumbers.RangeLow = 5 : s.Divisor.CardinalNumbers.RangeHigh = 5
        End Sub)
        For Each e As FractionsDivisionExercise In exerciseSet.Items
            ' The first fraction shown is divided by the second.
            Assert.Equal(9, e.FractionValueGroup.Fractions(0).Denominator)
            Assert.Equal(0, e.FractionValueGroup.Fractions(0).CardinalNumber)
            Assert.Equal(7, e.FractionValueGroup.Fractions(1).Denominator)
            Assert.Equal(5, e.FractionValueGroup.Fractions(1).CardinalNumber)
        Next
    End Sub

    <Fact>
    Public Sub NumberPatterns_SolutionStackedBelowThePatternStaysInItsRow()
        ' Six to a row in a narrow column leaves no room beside the pattern for the solution.
        Dim exerciseSet = Generate(Of NumberPatterns)("Number Patterns", Sub(s) s.ExercisesPerRow = "6")
        exerciseSet.Refresh()
        ' The layout uses a 700-wide column with six exercises to a row.
        exerciseSet.AddToDisplayColumn(New DisplayColumn With {.Width = 700})
        Dim lines As FieldInfo = GetType(NumberPatternsExercise).GetField("_lines", BindingFlags.NonPublic Or BindingFlags.Instance)
        For Each e As NumberPatternsExercise In exerciseSet.Items
            Dim solutionLine As Components.XLine = CType(lines.GetValue(e), Components.XLineCollection)("solutionLine")
            ' Y1 of the solution line must fall between the exercise's top and bottom.
            Assert.InRange(solutionLine.Y1, e.Top, e.Top + e.Height)
        Next
    End Sub

    <Fact>
    Public Sub EquationWithTwoFractions_ShowsEachFractionWithItsOwnNumerator()
        ' {3} / {4} + {5} / {6}
        Dim expression As New Algebra.EquationsExpression()
        For Each part As String In {"{", "3", "}", "/", "{", "4", "}", "+", "{", "5", "}", "/", "{", "6", "}"}
            ' Any part other than braces, / and + stays an integer component.
            Dim type As Algebra.AlgebraComponentTypeEnumeration = Algebra.AlgebraComponentTypeEnumeration.NumberInteger
            Select Case part
                Case "{" : type = Algebra.AlgebraComponentTypeEnumeration.LeftCurlyBrace
                Case "}" : type = Algebra.AlgebraComponentTypeEnumeration.RightCurlyBrace
                Case "/" : type = Algebra.AlgebraComponentTypeEnumeration.SymbolDivision
                Case "+" : type = Algebra.AlgebraComponentTypeEnumeration.SymbolAddition
            End Select
            expression.ParseComponents.Add(New Algebra.ParseComponent(type, part))
        Next
        ' AddDisplayComponents groups the parsed components for display.
        expression.AddDisplayComponents()
        ' There are three groups: each fraction keeps its own numerator, and the middle group,
        ' between the two fractions, has none.
        Assert.Equal({"3", "", "5"}, expression.DisplayGroups.Select(Function(g) String.Concat(g.NumeratorComponents.Select(Function(c) c.Value))))
        Assert.Equal({"4", "", "6"}, expression.DisplayGroups.Select(Function(g) String.Concat(g.DenominatorComponents.Select(Function(c) c.Value))))
    End Sub

    <Fact>
    Public Sub CoordinateTablesWithALargeFontStillLayOut()
        For Each listName As String In {"Cartesian Coordinates - Four Quadrants", "Cartesian Coordinates - Single Quadrant"}
            ' A 72-point font makes every cell of the coordinate tables large.
            Dim exerciseSet = Generate(Of DocData.ExerciseSet)(listName, Sub(s) s.Appearance.MyFont = FontUtilities.GetInitialDefaultFont(72))
            exerciseSet.Refresh()
            ' An InnerHeight above zero means layout still gave each exercise room.
            Assert.All(exerciseSet.Items.Cast(Of ExerciseItem), Sub(e) Assert.True(e.InnerHeight > 0))
        Next
    End Sub

    <Fact>
    Public Sub CircleDrills_ShuffledExercisesEditTheSavedValueSets()
        Dim field As FieldInfo = GetType(CircleDrills.CircleDrillExercise).GetField("m_valueSet", BindingFlags.NonPublic Or BindingFlags.Instance)
        For Each listName As String In {"Circle Drill Addition", "Circle Drill Subtraction", "Circle Drill Multiplication", "Circle Drill Division"}
            Dim drills = Generate(Of DocData.ExerciseSet)(listName, Sub(s) s.NumberOfExercises = 6)
            drills.Shuffle()
            For i As Integer = 0 To drills.Items.Count - 1
                ' ValueSets is not on the base type, so CallByName reaches it. After the shuffle,
                ' item i must hold the very value set at index i.
                Assert.Same(CallByName(drills, "ValueSets", CallType.Get)(i), field.GetValue(drills.Items(i)))
            Next
        Next
    End Sub

    <Fact>
    Public Sub ShuffledExercisesEditTheSavedValueSetsAndKeepTheirBankEntries()
        For Each listName As String In {"Percent of Numbers - Advanced", "Percent of Numbers - Basic", "Percent and Decimals", "Roots", "Rounding Numbers",
                                        "Place Value", "Expanded Notation", "Exponents", "Match-Ups", "Quick Facts", "Money in Words",
                                        "Mixed Numbers and Improper Fractions", "Fractions and Decimals", "Fraction Identification - Rectangles",
                                        "Fraction Identification - Grids", "Multiplication with Whole Numbers", "Division with Whole Numbers",
                                        "Equivalent Fractions", "Mixed Operations with Fractions", "Angles", "Circles", "Polygons", "Measuring Lines",
                                        "Measuring Rectangles", "Perimeter and Area", "Telling Time", "Time Passages", "Metric Conversion",
                                        "Metric Weights and Measures", "US Weights and Measures", "Pre-Algebra Equations (One Side)",
                                        "Lowest Common Multiple", "Greatest Common Factor", "Count Up and Down", "Counting Patterns", "Multiples",
                                        "Factors", "Prime Numbers", "Number Patterns", "Ordering Numbers"}
            Dim exerciseSet = Generate(Of DocData.ExerciseSet)(listName, Sub(s) s.NumberOfExercises = 6)
            ' Laid out, as on the page, then shuffled.
            exerciseSet.Refresh()
            exerciseSet.Shuffle()
            ' Some types expose a public ValueSets and others keep a private _valueSets. ?. yields
            ' Nothing when there is no property, so If falls back to the field.
            Dim valueSets = CType(If(exerciseSet.GetType().GetProperty("ValueSets")?.GetValue(exerciseSet),
                                     exerciseSet.GetType().GetField("_valueSets", BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(exerciseSet)), IList)
            ' An edit or an update reaches the value set that is saved ...
            For i As Integer = 0 To exerciseSet.Items.Count - 1
                ' The check passes when any field of the exercise or its base classes holds that
                ' same instance.
                Assert.True(HoldsObject(exerciseSet.Items(i), valueSets(i)), listName)
            Next
            ' ... and after an update the answer bank entry of each exercise shows its answer.
            exerciseSet.ExerciseSetUpdate()
            For Each exercise As ExerciseItem In exerciseSet.Items
                ' Entries are matched by ExerciseIndex. A set or exercise with no bank entry gets
                ' Nothing here and skips the check.
                Dim entry = exerciseSet.AnswerBank.Items.Cast(Of Items.AnswerBankItem).FirstOrDefault(Function(b) b.ExerciseIndex = exercise.ExerciseIndex)
                If entry IsNot Nothing Then Assert.Equal(exercise.AcquireFormattedSolution(), entry.FormattedValue)
            Next
        Next
    End Sub

#End Region

#Region "Measures, money, puzzles and copies"

    <Fact>
    Public Sub USMeasure_ConvertsTablespoonsToGallonsAt256PerGallon()
        ' 256 tbsp make a gallon; two checked units give the pair tbsp to gal.
        For Each remainders As USMeasureRemaindersEnumeration In {USMeasureRemaindersEnumeration.Remainders, USMeasureRemaindersEnumeration.DecimalRemainders}
            Dim exerciseSet = Generate(Of USMeasure)("US Weights and Measures", Sub(s)
                ' Only the fifth measure is on, with just tbsp and gal checked.
                s.Measures(3).Checked = False : s.Measures(4).Checked = True
                For Each unit As MeasuresUnit In s.Measures(4).Units : unit.Checked = (unit.Abbreviation = "tbsp" OrElse unit.Abbreviation = "gal") : Next
                s.NumberOfExercises = 10 : s.ConversionDirection = USMeasureConversionDirectionEnumeration.SmallLarge : s.RemainderOptions = remainders
                ' Every value is above 256, so at least one whole gallon always fits.
                s.RangeLow = 300 : s.RangeHigh = 999
            End Sub)
            Dim answers = WorksheetTests.Answers(exerciseSet)
            For i As Integer = 0 To 9
                Dim tbsp As Decimal = exerciseSet.ValueSets(i).OriginalUnit.Value
                Dim parts As String() = answers(i).Split(" "c)
                Assert.Equal("gal", parts(1))
                If remainders = USMeasureRemaindersEnumeration.DecimalRemainders Then
                    ' 300 / 256 = 1.171875 gives 1.1719.
                    Assert.Equal(Math.Round(tbsp / 256D, 4, MidpointRounding.AwayFromZero), Parse(parts(0)))
                Else
                    ' "1 gal 44 tbsp": whole gallons, then the tablespoons left over.
                    Dim left As Decimal = If(parts.Length = 4, Parse(parts(2)), 0D)
                    Assert.InRange(left, 0D, 255D)
                    ' 1 × 256 + 44 = 300 must give back the tablespoons.
                    Assert.Equal(tbsp, Parse(parts(0)) * 256D + left)
                End If
            Next
        Next
    End Sub

    <Fact>
    Public Sub USMeasure_NoRemaindersKeepsTheValueOfAUnitPairedWithItself()
        Dim exerciseSet = Generate(Of USMeasure)("US Weights and Measures", Sub(s)
            ' Only inches are checked in the fourth measure, so the one pair is inches to inches.
            For Each unit As MeasuresUnit In s.Measures(3).Units : unit.Checked = (unit.Abbreviation = "in") : Next
            s.NumberOfExercises = 5 : s.ConversionDirection = USMeasureConversionDirectionEnumeration.SmallLarge
            s.RemainderOptions = USMeasureRemaindersEnumeration.NoRemainders : s.RangeLow = 10 : s.RangeHigh = 99
        End Sub)
        For Each v As USMeasureValueSet In exerciseSet.ValueSets
            Assert.InRange(v.OriginalUnit.Value, 10D, 99D)
            ' A unit paired with itself keeps its value: 42 in gives 42.
            Assert.Equal(v.OriginalUnit.Value, v.ConvertedUnit.Value)
        Next
    End Sub

    <Fact>
    Public Sub USMeasure_FeetOrYardsToRodsKeepTheHalfUnitLeftOver()
        ' A rod is 16.5 ft or 5.5 yd: 17 ft is "1 rd 0.5 ft", 18 ft "1 rd 1.5 ft", 6 yd "1 rd 0.5 yd", 7 yd "1 rd 1.5 yd".
        For Each rod As KeyValuePair(Of String, Decimal) In {New KeyValuePair(Of String, Decimal)("ft", 16.5D), New KeyValuePair(Of String, Decimal)("yd", 5.5D)}
            Dim exerciseSet = Generate(Of USMeasure)("US Weights and Measures", Sub(s)
                For Each unit As MeasuresUnit In s.Measures(3).Units : unit.Checked = (unit.Abbreviation = rod.Key OrElse unit.Abbreviation = "rd") : Next
                s.NumberOfExercises = 2 : s.ConversionDirection = USMeasureConversionDirectionEnumeration.SmallLarge
                ' Int(16.5) + 1 = 17, so feet run 17 to 18 and yards 6 to 7. Both stay under two
                ' rods, so the count is 1.
                s.RemainderOptions = USMeasureRemaindersEnumeration.Remainders : s.RangeLow = CLng(Int(rod.Value)) + 1 : s.RangeHigh = s.RangeLow + 1
            End Sub)
            Dim answers = WorksheetTests.Answers(exerciseSet)
            For i As Integer = 0 To 1
                Dim parts As String() = answers(i).Split(" "c)
                Assert.Equal({"1", "rd", rod.Key}, {parts(0), parts(1), parts.Last()})
                ' What is left in the original unit is the value less one rod: 18 - 16.5 = 1.5.
                Assert.Equal(exerciseSet.ValueSets(i).OriginalUnit.Value - rod.Value, Parse(parts(2)))
            Next
        Next
    End Sub

    <Fact>
    Public Sub USMeasure_WithOneDecimalCountsOnlyWholeLargerUnits()
        ' 2.6 to 2.9 ft are 0 yd and all of the feet left, not 1 yd.
        Dim exerciseSet = Generate(Of USMeasure)("US Weights and Measures", Sub(s)
            For Each unit As MeasuresUnit In s.Measures(3).Units : unit.Checked = (unit.Abbreviation = "ft" OrElse unit.Abbreviation = "yd") : Next
            s.NumberOfExercises = 4 : s.ConversionDirection = USMeasureConversionDirectionEnumeration.SmallLarge : s.Decimals = "1"
            s.RemainderOptions = USMeasureRemaindersEnumeration.Remainders : s.RangeLow = 26 : s.RangeHigh = 29
        End Sub)
        Dim answers = WorksheetTests.Answers(exerciseSet)
        For i As Integer = 0 To 3
            Dim parts As String() = answers(i).Split(" "c)
            ' The answer has four parts, with the feet written as the value's own current-culture
            ' text: "0 yd 2.7 ft".
            Assert.Equal({"0", "yd", exerciseSet.ValueSets(i).OriginalUnit.Value.ToString(CultureInfo.CurrentCulture), "ft"}, parts)
        Next
    End Sub

    <Fact>
    Public Sub MoneyInWords_ConjunctionHundredsOnRoundHundreds()
        Dim exerciseSet = Generate(Of Money.MoneyInWords)("Money in Words", Sub(s) s.ConjunctionHundreds = True)
        Dim words As New List(Of String)
        For Each amount As Decimal In {300D, 100000D, 305D}
            ' Each amount goes into the first value set, and the update reformats that exercise's
            ' answer.
            exerciseSet.ValueSets(0).Number = amount
            exerciseSet.ExerciseSetUpdate()
            words.Add(CType(exerciseSet.Items(0), ExerciseItem).AcquireFormattedSolution())
        Next
        ' "and" is expected only before a remainder under a hundred, as in 305. 300 and 100000 get
        ' none.
        Assert.Equal({"three hundred dollars zero cents", "one hundred thousand dollars zero cents", "three hundred and five dollars zero cents"}, words)
    End Sub

    <Fact>
    Public Sub MakeSum_FirstAddendRangeAboveTheSumNeverGivesANegativeAnswer()
        Dim exerciseSet = Generate(Of MakeSum)("Make Sum", Sub(s)
                                                                ' The first addend's range reaches 50, above the
                                                                ' sums. Each sum must still be 20 and the first
                                                                ' addend no more than it, so the answer cannot be
                                                                ' negative.
                                                                s.NumberOfExercises = 10
                                                                s.FirstAddend.RangeHigh = 50
                                                                s.Sum.RangeLow = 20
                                                            End Sub)
        exerciseSet.Refresh()
        For Each e As MakeSumExercise In exerciseSet.Items
            Dim first As Decimal = e.NumberGroup.Numbers(0).DecimalValue
            Dim sum As Decimal = e.NumberGroup.Numbers(1).DecimalValue
            Assert.Equal(20D, sum)
            Assert.InRange(first, 1D, sum)
            Assert.Equal(sum - first, Parse(e.AcquireFormattedSolution()))
        Next
    End Sub

    <Fact>
    Public Sub CountingPatterns_CopiedTablesKeepTheirHintsAfterAnEdit()
        Dim flags As BindingFlags = BindingFlags.NonPublic Or BindingFlags.Instance
        Dim valueSetField As FieldInfo = GetType(Numeration.CountingPatternsExercise).GetField("m_valueSet", flags)
        Dim tableField As FieldInfo = GetType(Numeration.CountingPatternsExercise).GetField("m_table", flags)
        ' A copy, as paste and undo make it, then what Edit does on OK, for every table.
        Dim patterns = CType(Generate(Of Numeration.CountingPatterns)("Counting Patterns", Sub(s) s.Hints = HintsEnumeration.Fifty).Clone(), Numeration.CountingPatterns)
        For Each e As Numeration.CountingPatternsExercise In patterns.Items
            ' Each copied value set recalculates its solution, as Edit does on OK.
            CType(valueSetField.GetValue(e), Numeration.CountingPatternsValueSet).CalculateSolution()
        Next
        ' Refresh rebuilds the tables from the recalculated value sets.
        patterns.Refresh()
        For Each e As Numeration.CountingPatternsExercise In patterns.Items
            Dim hints = CType(valueSetField.GetValue(e), Numeration.CountingPatternsValueSet).Hints
            ' _cells is private to the table and read by reflection, one entry per cell in order.
            Dim cells = CType(GetType(Numeration.CountingPatternsTable).GetField("_cells", flags).GetValue(tableField.GetValue(e)), IEnumerable).Cast(Of Object)()
            ' A cell with a hint is drawn on the worksheet, the others only on the key.
            Assert.Equal(hints.Items.Select(Function(h) Not h.Active), cells.Select(Function(c) CBool(c.GetType().GetProperty("Answer").GetValue(c))))
        Next
    End Sub

    <Fact>
    Public Sub SecretTrails_FourByFourTrailsVisitEachCellOnce()
        ' The answer key sums the trail, so a cell visited twice is counted twice.
        Dim getTrail As MethodInfo = GetType(Puzzles.SecretTrails).GetMethod("GetTrailArray4x4", BindingFlags.NonPublic Or BindingFlags.Static)
        ' A thousand trails are drawn, so a rare repeated cell still shows up.
        For i As Integer = 1 To 1000
            Dim trail = CType(getTrail.Invoke(Nothing, Nothing), Integer())
            ' The distinct count equals the length only when no cell repeats.
            Assert.Equal(trail.Length, trail.Distinct().Count())
        Next
    End Sub

    <Fact>
    Public Sub MultiplicationBox_DefaultRangeGivesNoDuplicates()
        Dim boxes = Generate(Of Puzzles.MultiplicationBox)("Multiplication Box", Sub(s) s.NumberOfExercises = 6)
        Assert.Equal(6, boxes.ValueSets.Count)
        ' DuplicateCount must be zero, so all six boxes differ.
        Assert.Equal(0, boxes.DuplicateCount)
    End Sub

    <Fact>
    Public Sub TableDrillMultiplication_ACopyDoesNotChangeTheOriginalsTable()
        Dim original As TableDrillMultiplication = Generate(Of TableDrillMultiplication)("Table Drill Multiplication")
        Dim copy As TableDrillMultiplication = CType(original.Clone(), TableDrillMultiplication)
        Dim originalTable As ValuesTable = CType(original.Items(0), TableDrillMultiplicationExercise).MyValuesTable
        ' Both cells are read from the original before the copy is touched.
        Dim key As Integer = originalTable.Cells(1).Value
        Dim answer As Integer = originalTable.Cells(originalTable.Columns + 1).Value

        Dim copied As TableDrillMultiplicationExercise = CType(copy.Items(0), TableDrillMultiplicationExercise)
        copied.MyValuesTable.Cells(1).Value = key + 1
        ' The copy is edited and recalculated, as an edit of the copy would do.
        copied.CalculateSolution()

        ' The original's cells keep their values, so the copy shares neither the table nor its
        ' cells.
        Assert.Equal(key, originalTable.Cells(1).Value)
        Assert.Equal(answer, originalTable.Cells(originalTable.Columns + 1).Value)
    End Sub

    <Theory>
    <InlineData("Counting Table", "TextBox1")>
    <InlineData("Table Drill Addition", "tblLayout")>
    <InlineData("Multiplication with Whole Numbers", "txtWhl")>
    <InlineData("Mixed Operations with Fractions", "txtNum1")>
    <InlineData("Fractions and Decimals", "txtDen1")>
    <InlineData("Fraction Identification - Rectangles", "txtDen1")>
    <InlineData("Fraction Identification - Grids", "txtDen1")>
    <InlineData("Division with Whole Numbers", "txtDen")>
    <InlineData("Equivalent Fractions", "txtDen1")>
    <InlineData("Percent and Decimals", "txtDen1")>
    Public Sub Copies_AnEditedCopyKeepsItsEditAndLeavesTheOriginal(ByVal listName As String, ByVal boxName As String)
        ' The Percent and Decimals editor takes no whole percent (its fraction is 0/0), so that set
        ' draws fractions only.
        Dim original As DocData.ExerciseSet = Generate(Of DocData.ExerciseSet)(listName, Sub(s) If TypeOf s Is PercentDecimals Then CType(s, PercentDecimals).Denominators = "2|4|5|10")
        ' The original's saved form and its answers are taken before the copy exists.
        Dim before As String = PersistenceTests.Describe(original)
        Dim answersBefore As List(Of String) = Answers(original)
        ' A copy, as paste makes it, then a click on its first exercise: the box in the editor
        ' gets one more than it shows (a table: its first column header) and OK is pressed.
        Dim copy As DocData.ExerciseSet = CType(original.Clone(), DocData.ExerciseSet)
        ' A Windows Forms Timer ticks on the message loop that the modal editor runs, so this
        ' handler fills in the editor while EditItem waits.
        Using press As New Timer With {.Interval = 200}
            AddHandler press.Tick, Sub()
                                       ' The last modal open form is taken as the editor. Until it
                                       ' opens, the tick returns and the timer keeps running.
                                       Dim editor As Form = Application.OpenForms.Cast(Of Form)().LastOrDefault(Function(f) f.Modal)
                                       If editor Is Nothing Then Return
                                       ' The timer stops first so that a later tick cannot press
                                       ' OK again.
                                       press.Stop()
                                       ' Find searches nested controls, and indexing at 0 throws
                                       ' if no control has the name.
                                       Dim box As Control = editor.Controls.Find(boxName, True)(0)
                                       ' For a table, the second child control is the one changed,
                                       ' the first column header.
                                       If TypeOf box Is TableLayoutPanel Then box = box.Controls(1)
                                       ' Val reads the leading number, or 0 for a blank, so "4"
                                       ' becomes "5".
                                       box.Text = CStr(Val(box.Text) + 1)
                                       ' Clicking the AcceptButton presses OK and closes the
                                       ' editor.
                                       CType(editor.AcceptButton, Button).PerformClick()
                                   End Sub
            press.Start()
            ' EditItem must return True, so the edit was accepted.
            Assert.True(copy.EditItem(copy.Items(0)))
        End Using
        copy.Refresh()
        original.Refresh()

        ' The original saves and answers as before; the copy saves its edit.
        Assert.Equal(before, PersistenceTests.Describe(original))
        Assert.Equal(answersBefore, Answers(original))
        ' The copy's saved form must differ, so the edit reached it.
        Assert.NotEqual(before, PersistenceTests.Describe(copy))
    End Sub

#End Region

End Class
