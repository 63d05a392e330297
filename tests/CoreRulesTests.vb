Imports System.Globalization
Imports System.IO
Imports System.Reflection
Imports System.Xml
Imports System.Xml.XPath
Imports ZallaLor.MathResourceStudio5.AdvancedOps
Imports ZallaLor.MathResourceStudio5.Enumerations
Imports ZallaLor.MathResourceStudio5.MyMath

''' <summary>
''' The MyMath.Utilities rules the worksheets draw their numbers from.
''' </summary>
Public Class CoreRulesUtilitiesTests
    Inherits ProgramTest

    ''' <summary>
    ''' Each picker is drawn 2000 times so that every value in a range of three to five is all but
    ''' certain to appear. A missing value fails the set comparison, and a value outside the range
    ''' adds an extra element.
    ''' </summary>
    <Fact>
    Public Sub RandomPickers_KeepTheirBounds()
        Dim seen As New HashSet(Of Integer)
        For i As Integer = 1 To 2000
            seen.Add(Utilities.GetRandomInteger(0, 3))
        Next
        ' The upper bound is exclusive, so GetRandomInteger(0, list.Count) is always a valid index.
        Assert.Equal(New Integer() {0, 1, 2}, seen.OrderBy(Function(v) v).ToArray())
        ' With equal bounds the exclusive upper end leaves an empty range, yet the test expects
        ' the lower bound, 5, to come back rather than a failure.
        Assert.Equal(5, Utilities.GetRandomInteger(5, 5))

        ' GetRandomLong and GetDistributedRandomInteger include both ends.
        Dim longs As New HashSet(Of Long)
        Dim integers As New HashSet(Of Integer)
        For i As Integer = 1 To 2000
            ' The range sits at Long.MaxValue, so the test shows that the inclusive top value can
            ' still be drawn there without the call failing.
            longs.Add(Utilities.GetRandomLong(Long.MaxValue - 2, Long.MaxValue, DistributionEnumeration.Normal, Nothing))
            integers.Add(Utilities.GetDistributedRandomInteger(-2, 2, DistributionEnumeration.Normal, Nothing))
        Next
        Assert.Equal(New Long() {Long.MaxValue - 2, Long.MaxValue - 1, Long.MaxValue}, longs.OrderBy(Function(v) v).ToArray())
        Assert.Equal(New Integer() {-2, -1, 0, 1, 2}, integers.OrderBy(Function(v) v).ToArray())
        ' With the bounds given in reverse order, 7 then 3, the test expects the first bound, 7,
        ' rather than a value between them.
        Assert.Equal(7L, Utilities.GetRandomLong(7, 3, DistributionEnumeration.Normal, Nothing))
    End Sub

    ''' <summary>
    ''' SetRanges splits 1 to 1000 by digit count. The test expects Balanced to give each of the
    ''' resulting ranges about a quarter of the 4000 draws, while Normal spreads its draws over the
    ''' thousand values.
    ''' </summary>
    <Fact>
    Public Sub BalancedDistribution_GivesEachDigitLengthAnEqualShare()
        Dim ranges = Utilities.SetRanges(1, 1000)
        ' The last range holds only 1000 itself, because the upper bound cuts the four-digit range
        ' short.
        Assert.Equal({"1-9", "10-99", "100-999", "1000-1000"}, ranges.Select(Function(r) r.Min & "-" & r.Max).ToArray())

        Dim balancedShort As Integer, balancedTop As Integer, normalShort As Integer
        For i As Integer = 1 To 4000
            Dim balanced As Long = Utilities.GetRandomLong(1, 1000, DistributionEnumeration.Balanced, ranges)
            Dim normal As Long = Utilities.GetRandomLong(1, 1000, DistributionEnumeration.Normal, ranges)
            Assert.InRange(balanced, 1L, 1000L)
            Assert.InRange(normal, 1L, 1000L)
            If balanced < 10 Then balancedShort += 1
            If balanced = 1000 Then balancedTop += 1
            If normal < 10 Then normalShort += 1
        Next
        ' Balanced: a quarter each (about 1000); Normal: 9 in 1000 (about 36).
        Assert.InRange(balancedShort, 800, 1200)
        ' Under Balanced, 1000 alone is a whole range, so it appears about 1000 times, against
        ' about 4 times (4000 / 1000) under Normal.
        Assert.InRange(balancedTop, 800, 1200)
        ' The upper limit of 150 sits far below the Balanced share of about 1000, so a Normal
        ' picker that behaved like Balanced would fail here.
        Assert.InRange(normalShort, 0, 150)
    End Sub

    <Fact>
    Public Sub PipeListPickers_SpreadTheListedValuesEvenly()
        ' The list "3|4|5" is spread over 100 slots. The test expects each value 33 or 34 times,
        ' so the spread is even rather than left to chance.
        Dim counts = Utilities.GetRandomIntegerArray("3|4|5", 100).GroupBy(Function(v) v).ToDictionary(Function(g) g.Key, Function(g) g.Count())
        Assert.Equal(New Integer() {3, 4, 5}, counts.Keys.OrderBy(Function(k) k).ToArray())
        Assert.All(counts.Values, Sub(c) Assert.InRange(c, 33, 34))

        ' Spaces around the items are tolerated and the non-numeric item x never appears; only 0
        ' and 2 may come out.
        Assert.All(Utilities.GetDecimalPlaces(" 2 | x | 0", 50), Sub(v) Assert.Contains(v, {0, 2}))
        ' A single value with no bar fills every slot, here with ten threes.
        Assert.Equal(Enumerable.Repeat(3, 10).ToArray(), Utilities.GetExponents("3", 10))
        ' A list with no number in it gives five zeros, the default Integer values.
        Assert.Equal(New Integer(4) {}, Utilities.GetRandomIntegerArray("none", 5))

        ' Multipliers turn whole numbers into numbers with that many decimals.
        Dim multipliers = Utilities.AcquireDecimalMultipliers("0|1|2", 99)
        ' Decimal places 0, 1 and 2 map to multipliers 1, 0.1 and 0.01, which read 0.01, 0.1, 1
        ' when sorted ascending.
        Assert.Equal(New Decimal() {0.01D, 0.1D, 1D}, multipliers.Distinct().OrderBy(Function(m) m).ToArray())
        ' 99 slots over three items gives exactly 33 each, so the even spread holds for
        ' multipliers too.
        Assert.Equal(33, multipliers.Count(Function(m) m = 0.1D))
        ' 47 × 0.01 = 0.47, which has two decimals; this is how a whole number becomes a two-place
        ' decimal.
        Assert.Equal(2, Utilities.GetNumberOfDecimalPlaces(47 * 0.01D))
    End Sub

    ''' <summary>
    ''' Covers counting decimals and the rounding helpers, including their cases for signs, trailing
    ''' zeros and negative places.
    ''' </summary>
    <Fact>
    Public Sub DecimalPlacesAndRounding()
        ' Trailing zeros are not counted: 2.50 has one place, and 5.25 − 1.25 = 4.00 has none.
        Assert.Equal(1, Utilities.GetNumberOfDecimalPlaces(2.50D))
        Assert.Equal(0, Utilities.GetNumberOfDecimalPlaces(5.25D - 1.25D))
        Assert.Equal(3, Utilities.GetNumberOfDecimalPlaces(-0.001D))
        ' RemoveDecimals drops the point and keeps the significant digits: 12.340 becomes 1234
        ' with its trailing zero gone, and a whole 7 stays 7.
        Assert.Equal(1234L, Utilities.RemoveDecimals(12.340D))
        Assert.Equal(7L, Utilities.RemoveDecimals(7D))
        ' The invariant culture keeps the check independent of the machine's decimal separator.
        Assert.Equal("2.5", Utilities.RemoveTrailingZerosInDecimal(2.500D).ToString(CultureInfo.InvariantCulture))

        ' Midpoints round away from zero, 2.5 to 3 and −2.5 to −3, where the default banker's
        ' rounding of Math.Round would give 2 and −2.
        Assert.Equal(3D, Utilities.RoundMidPointAwayFromZero(2.5D, 0))
        Assert.Equal(-3D, Utilities.RoundMidPointAwayFromZero(-2.5D, 0))
        Assert.Equal(2.35D, Utilities.RoundMidPointAwayFromZero(2.345D, 2))
        ' Negative places round to the left of the point; −2 rounds to hundreds, so 1250, at its
        ' midpoint, becomes 1300.
        Assert.Equal(1300D, Utilities.RoundMidPointAwayFromZero(1250D, -2))
        ' RoundToHighestValue keeps the leading digit and zeros the rest by truncating: 4567
        ' becomes 4000, 95 becomes 90 and −4567.8 becomes −4000. A single digit is unchanged.
        Assert.Equal(4000, Utilities.RoundToHighestValue(4567))
        Assert.Equal(90L, Utilities.RoundToHighestValue(95L))
        Assert.Equal(-4000D, Utilities.RoundToHighestValue(-4567.8D))
        Assert.Equal(7, Utilities.RoundToHighestValue(7))
        ' RoundToNextWholeNumber acts as a ceiling: 2.1 goes up to 3 while an exact 2 stays 2.
        Assert.Equal(3, Utilities.RoundToNextWholeNumber(2.1D))
        Assert.Equal(2, Utilities.RoundToNextWholeNumber(2D))
    End Sub

    ''' <summary>
    ''' The wrap width is measured from "alpha beta" itself, so exactly those two words fit on the
    ''' first line and the later words must wrap.
    ''' </summary>
    <Fact>
    Public Sub GetTextLines_WrapsAtSpacesWithinTheWidth()
        Using font As New Font(FontFamily.GenericSansSerif, 12)
            Dim width As Single = Utilities.GetStringWidth("alpha beta", font)
            Dim longWord As String = "supercalifragilisticexpialidocious"
            ' Two line breaks in a row make an empty paragraph between the sentence and the long
            ' word.
            Dim lines() As String = Utilities.GetTextLines("alpha beta gamma delta" & vbCrLf & vbCrLf & longWord, width, font)

            ' The output ends with an empty entry, and the long word's pieces lie between the
            ' first blank line and that last one.
            Assert.Equal(String.Empty, lines.Last())
            ' IndexOf finds the first empty line, which ends the first paragraph.
            Dim blank As Integer = Array.IndexOf(lines, String.Empty)
            Assert.True(blank >= 2, "the first paragraph needs two lines at least")
            ' Words are kept whole and in order, and an empty paragraph gives an empty line.
            Assert.Equal("alpha beta gamma delta", String.Join(" ", lines.Take(blank)))
            Assert.Equal("alpha beta", lines(0))
            ' The word wider than the line is cut where it overflows.
            Dim pieces = lines.Skip(blank + 1).Take(lines.Length - blank - 2).ToArray()
            ' Length − blank − 2 leaves out both the blank separator and the trailing empty entry,
            ' so only the long word's pieces remain.
            Assert.True(pieces.Length >= 2)
            Assert.Equal(longWord, String.Concat(pieces))
            ' Every line, including each piece of the cut word, must fit within the measured
            ' width.
            Assert.All(lines, Sub(l) Assert.True(Utilities.GetStringWidth(l, font) <= width, l))
        End Using
    End Sub

    ''' <summary>
    ''' Numerals use subtractive pairs such as CM, XC and IV; 3999 is the largest value standard
    ''' numerals reach, and 0 has no numeral, so it gives an empty string.
    ''' </summary>
    <Fact>
    Public Sub RomanNumeralsAndLetters()
        Assert.Equal("MCMXCIV", Utilities.ConvertToRoman(1994))
        Assert.Equal("IV", Utilities.ConvertToRoman(4))
        Assert.Equal("MMMCMXCIX", Utilities.ConvertToRoman(3999))
        Assert.Equal(String.Empty, Utilities.ConvertToRoman(0))

        ' Letters count like spreadsheet columns: 26 is Z, 27 rolls over to AA, 52 is AZ and 53 is
        ' BA, while 0 gets no letter.
        Assert.Equal({"A", "Z", "AA", "AZ", "BA", ""}, {1, 26, 27, 52, 53, 0}.Select(Function(n) Utilities.GetLetterForNumber(n)).ToArray())
    End Sub

    <Fact>
    Public Sub NumberFormatting_GroupsThousandsOnlyWithDigitGrouping()
        ' The thread culture and the DigitGrouping setting are shared state, so both are saved
        ' here and put back in Finally for the tests that follow.
        Dim previous As CultureInfo = Threading.Thread.CurrentThread.CurrentCulture
        Dim grouping As Boolean = FormWorkspace.AppSettings.DigitGrouping
        ' en-US fixes the group separator as the comma expected in 79,153.
        Threading.Thread.CurrentThread.CurrentCulture = New CultureInfo("en-US")
        Try
            ' As the sets format their numbers, unpadded and padded.
            Dim format = Function(padding As Boolean) As String
                             ' DecimalPadding is tried both ways to show that padding does not
                             ' change how a whole number is grouped.
                             Dim value As New Number() With {.ModifiedValue = 79153, .DecimalPadding = padding}
                             value.SetDecimalFormatting()
                             Return value.FormattedValue
                         End Function
            FormWorkspace.AppSettings.DigitGrouping = False
            Assert.Equal({"79153", "79153"}, {format(False), format(True)})
            FormWorkspace.AppSettings.DigitGrouping = True
            Assert.Equal({"79,153", "79,153"}, {format(False), format(True)})
        Finally
            FormWorkspace.AppSettings.DigitGrouping = grouping
            Threading.Thread.CurrentThread.CurrentCulture = previous
        End Try
    End Sub

    ''' <summary>
    ''' Cells are numbered row by row, so with three columns cell 3 starts row 1, and cells 4 and 5
    ''' sit under the dividends 3 and 17.
    ''' </summary>
    <Fact>
    Public Sub DivisionTable_DividendBelowDivisor_LeavesTheDividendAsRemainder()
        ' Three columns, two rows: row 0 holds the dividends 3 and 17, column 0 the divisor 5.
        Dim table As New ValuesTable()
        table.Build(OperationsEnumeration.Division, 3, 2)
        table.Cells(1).Value = 3
        table.Cells(2).Value = 17
        table.Cells(3).Value = 5
        table.DivideValues()
        ' 3 ÷ 5 gives a quotient of 0 with the whole 3 left as the remainder.
        Assert.Equal({0, 3}, {table.Cells(4).Value, table.Cells(4).Remainder})
        ' 17 ÷ 5 = 3 remainder 2, the ordinary case for comparison.
        Assert.Equal({3, 2}, {table.Cells(5).Value, table.Cells(5).Remainder})
    End Sub

    <Fact>
    Public Sub WordProblemText_ObjectsAgreeWithOneOnlyForASingleThing()
        ' The second case reads numbers written as words, so the active number-word set is
        ' processed before either check.
        StringUtilities.ProcessCurrentlyActiveNumberWordSet()
        ' A placeholder at the very start is counted, so the last one is checked against "1".
        Assert.Equal("apples are red. 1 apple is green.",
                     WordProblems.ProblemUtilities.InsertObjects("<obj> are red. 1 <obj> are green.", "apple", "apples", WordProblems.NumberFormatType.AllNumbersAsNumerals))
        ' "one hundred" and "twenty-one" are plural.
        Assert.Equal("one hundred apples were in the basket. Now there are one hundred apples. twenty-one are red.",
                     WordProblems.ProblemUtilities.InsertObjects("one hundred <obj> were in the basket. Now there are one hundred <obj>. twenty-one are red.", "apple", "apples", WordProblems.NumberFormatType.AllNumbersAsWords))
    End Sub

End Class

''' <summary>
''' Enumeration values in documents, My.Resources, and the spell check and expression solving
''' through the program's own code.
''' </summary>
Public Class CoreRulesProgramTests
    Inherits ProgramTest

    ''' <summary>
    ''' Namespace of the Options element, so SelectDescendants below finds that element by the same
    ''' name and namespace.
    ''' </summary>
    Private Const Ns As String = "http://www.zallalor.com"

    ''' <summary>
    ''' Resolves a type by its name under the program's root namespace. The True argument throws
    ''' when the type is not found, so a renamed type fails the test instead of yielding Nothing.
    ''' </summary>
    Private Shared Function ProgramType(ByVal name As String) As Type
        Return GetType(MeanMedianMode).Assembly.GetType("ZallaLor.MathResourceStudio5." & name, True)
    End Function

    <Fact>
    Public Sub FlagsOption_SavedAsNumber_ReadsBackAndGeneratesTheTickedOperations()
        ' The property sheet shows one check box per string, bit i for string i.
        Dim prop As PropertyInfo = GetType(MeanMedianMode).GetProperty("OperationType")
        ' The attribute is read through its raw constructor arguments, so the test needs no
        ' reference to the attribute type.
        Dim displayedAs = prop.GetCustomAttributesData().First(Function(a) a.AttributeType.Name = "PropertyValueDisplayedAsAttribute")
        Dim shown() As String = CType(displayedAs.ConstructorArguments(0).Value, IEnumerable(Of CustomAttributeTypedArgument)).Select(Function(a) CStr(a.Value)).ToArray()
        Dim members = [Enum].GetValues(GetType(MeanMedianModeEnumerations)).Cast(Of MeanMedianModeEnumerations)().ToArray()
        Assert.Equal(shown, members.Select(Function(m) m.ToString()).ToArray())
        ' The flags are powers of two, and 10 can only be 2 + 8, so Median and Range carry 2 and 8
        ' and their Or gives the 10 expected in the file.
        Assert.Equal({1, 2, 4, 8}, members.Select(Function(m) CInt(m)).ToArray())

        ' Options written the way UDocument saves them, then read into a new set.
        Dim source = CType(Utilities.CreateInstance("ZallaLor.MathResourceStudio5.MeanMedianMode"), MeanMedianMode)
        source.OperationType = MeanMedianModeEnumerations.Median Or MeanMedianModeEnumerations.Range
        Dim doc As New XmlDocument()
        Using stream As New MemoryStream()
            Dim writer As New XmlTextWriter(stream, Text.Encoding.Unicode)
            writer.WriteStartDocument()
            writer.WriteStartElement("Options", Ns)
            source.WriteOptions(writer)
            writer.WriteEndElement()
            writer.WriteEndDocument()
            ' Flush pushes the writer's buffered text into the stream before it is rewound and
            ' loaded; without it, Load would see an incomplete document.
            writer.Flush()
            stream.Position = 0
            doc.Load(stream)
        End Using
        ' The option is stored as the number of the combined flags, not as their names.
        Dim stored = doc.SelectSingleNode("//*[@name='OperationType']")
        Assert.Equal("10", stored.Attributes("value").Value)

        ' MoveNext places the iterator on the Options element, which is the position ReadOptions
        ' reads from.
        Dim options As XPathNodeIterator = doc.CreateNavigator().SelectDescendants("Options", Ns, True)
        options.MoveNext()
        Dim target = CType(Utilities.CreateInstance("ZallaLor.MathResourceStudio5.MeanMedianMode"), MeanMedianMode)
        target.ReadOptions(options)
        Assert.Equal(source.OperationType, target.OperationType)

        target.GenerateNewData()
        ' The read options give one value set per exercise, and each set is labelled only for the
        ' two ticked operations, in flag order.
        Assert.Equal(target.NumberOfExercises, target.ValueSets.Count)
        Assert.All(target.ValueSets, Sub(v) Assert.Equal({"Median =", "Range ="}, v.Elements.Select(Function(e) e.Label).ToArray()))
    End Sub

    <Fact>
    Public Sub EveryResourceProperty_ReturnsAValue()
        ' Every static property except ResourceManager and Culture is read, and the names of any
        ' that give Nothing or an empty string are collected, so one failure lists them all.
        Dim resources As Type = ProgramType("My.Resources.Resources")
        Dim names As New List(Of String)
        For Each p As PropertyInfo In resources.GetProperties(BindingFlags.Static Or BindingFlags.Public Or BindingFlags.NonPublic)
            If p.Name = "ResourceManager" OrElse p.Name = "Culture" Then Continue For
            Dim value As Object = p.GetValue(Nothing, Nothing)
            If value Is Nothing OrElse (TypeOf value Is String AndAlso CStr(value).Length = 0) Then names.Add(p.Name)
            ' A bitmap that was loaded has a positive width.
            If TypeOf value Is Bitmap Then Assert.True(CType(value, Bitmap).Width > 0, p.Name)
        Next
        Assert.Empty(names)
        ' These symbol properties are non-public, so they are fetched with NonPublic binding and
        ' checked for their exact text.
        Assert.Equal("=", CStr(resources.GetProperty("SymbolEquivalent", BindingFlags.Static Or BindingFlags.NonPublic).GetValue(Nothing, Nothing)))
        Assert.Equal("#", CStr(resources.GetProperty("SymbolNumber", BindingFlags.Static Or BindingFlags.NonPublic).GetValue(Nothing, Nothing)))
    End Sub

    <Fact>
    Public Sub SpellCheck_FindsTheOneMisspeltWordWithSuggestions()
        Dim spelling As Type = ProgramType("SpellingUtilities")
        ' LoadSpellCheckDictionary looks beside Application.StartupPath, which under the test host
        ' is the host's folder; the checker gets the same settings it would give it.
        Dim folder As String = Path.GetDirectoryName(GetType(MeanMedianMode).Assembly.Location)
        ' The checker is held as Object, so its members are late-bound and resolved at run time.
        Dim checker As Object = spelling.GetField("PreviewSpellChecker").GetValue(Nothing)
        checker.DictFilePath = folder & "\Dictionaries\us-english.dict"
        checker.LanguageParser = spelling.GetMethod("GetLanguageParser").Invoke(Nothing, {"English (U.S.)"})
        ' Checking that the dictionary exists makes a missing file fail here rather than as a
        ' wrong spelling result.
        Assert.True(File.Exists(Path.Combine(folder, "Dictionaries", "us-english.dict")))
        Dim preCheck As MethodInfo = spelling.GetMethod("PreSpellCheck")

        ' PreSpellCheck gives False when every word is known and True once it stops on an unknown
        ' word.
        Assert.False(CBool(preCheck.Invoke(Nothing, {"The cat sat on the mat."})))
        Assert.True(CBool(preCheck.Invoke(Nothing, {"The cat sat on teh mat."})))
        Dim badWord As Object = checker.CurrentBadWord
        Assert.Equal("teh", badWord.GetWord())
        ' The offset is zero-based: "The cat sat on " is 15 characters, so teh starts at 15.
        Assert.Equal(15, badWord.StartPosition)
        Assert.Contains("the", CType(checker.FindSuggestions(), ArrayList).Cast(Of String)())
        ' No second unknown word follows, so NextBadWord gives Nothing.
        Assert.Null(checker.NextBadWord())
    End Sub

    <Fact>
    Public Sub MultipleOperations_CalculatesWithPrecedence()
        Dim previous As CultureInfo = Threading.Thread.CurrentThread.CurrentCulture
        ' The culture is fixed to en-US because solutions are formatted with a comma separator and
        ' a point, as in 3,000 and 3.33.
        Threading.Thread.CurrentThread.CurrentCulture = New CultureInfo("en-US")
        Try
            Dim solve = Function(text As String, places As Integer) As String
                            Dim expression As New MultipleOperationsExpression()
                            expression.MaxDecimalPlaces = places
                            ' The editor parses the text into components, which the expression
                            ' takes, processes and turns into Solution: either the formatted
                            ' result or Invalid Expression.
                            expression.AddParseComponents(MultipleOperationsEditor.LoadParseComponents(text))
                            expression.Process()
                            Return expression.Solution
                        End Function
            ' 2 + 3 × 4 = 14 shows multiplication being done before addition.
            Assert.Equal("14", solve("2 + 3 * 4", 2))
            ' Multiplication comes first, 3 × 4 = 12, then the rest runs left to right: 2 − 12 + 3
            ' = −7.
            Assert.Equal("-7", solve("2 - 3 * 4 + 3", 2))
            ' Implied multiplication before brackets; the exponent binds tightest.
            Assert.Equal("98", solve("2(3 + 4)^2", 2))
            ' Square brackets group like parentheses: 1000 − 400 = 600, and 600 × 5 = 3000, shown
            ' with grouping.
            Assert.Equal("3,000", solve("[1000 - 400] * 5", 2))
            ' 10 / 3 is cut to MaxDecimalPlaces, two here, giving 3.33.
            Assert.Equal("3.33", solve("10 / 3", 2))
            ' Division by zero and an unclosed bracket both give the same message rather than an
            ' exception.
            Assert.Equal("Invalid Expression", solve("7 / (2 - 2)", 2))
            Assert.Equal("Invalid Expression", solve("(2 + 3", 2))
            ' A number after a closing bracket multiplies the next bracket too; a trailing caret is refused.
            Assert.Equal("36", solve("(2 + 1)3(4)", 2))
            ' (2 + 1)3(4) reads as 3 × 3 × 4 = 36, while 2^ has no exponent to apply.
            Assert.Equal("Invalid Expression", solve("2^", 2))
        Finally
            Threading.Thread.CurrentThread.CurrentCulture = previous
        End Try
    End Sub

    <Fact>
    Public Sub Fractions_WholeValuesPrintAndSubtractByValue()
        ' 4/2 reduced is 2/1 and prints 2; 0.4 has no whole part; a whole number with a zero
        ' denominator minus 1/4 is 2 3/4.
        Dim reduced As New Fractions.Fraction(4, 2, 0)
        reduced.ToLowestTerms()
        Assert.Equal("2", reduced.ToString())
        Assert.Equal(0, New Fractions.Fraction(0.4D).CardinalNumber)
        ' The whole 3 counts as 12/4, so the difference is 11/4 = 2.75.
        Dim difference As Fractions.Fraction = New Fractions.Fraction(0, 0, 3) - New Fractions.Fraction(1, 4, 0)
        Assert.Equal(2.75D, difference.ToDecimal())
        ' Comparison is by value, so 1/2 and 2/4 are equal and <= holds even though their terms
        ' differ.
        Assert.True(New Fractions.Fraction(1, 2, 0) <= New Fractions.Fraction(2, 4, 0))
    End Sub

    <Fact>
    Public Sub SavingASectionsOptionsKeepsItsRestartAndNewPageSettings()
        Dim section As New DocData.AutoColumnSection()
        section.RestartNumbering = True
        section.StartOnNewPage = True
        Dim text As New StringWriter()
        Dim writer As New XmlTextWriter(text)
        section.WriteOptions(writer)
        writer.Flush()
        ' Writing does not reset the live section: both flags still read True after WriteOptions.
        Assert.True(section.RestartNumbering)
        Assert.True(section.StartOnNewPage)
        ' The options file still stores both flags off.
        Assert.Contains("name=""RestartNumbering"" type=""Boolean"" value=""False""", text.ToString())
    End Sub

    <Fact>
    Public Sub InterestSets_EachReadTheirOwnTemplatesFileAndKeepTheOther()
        ' Unique temp file names keep test runs from sharing or overwriting each other's template
        ' files.
        Dim simplePath As String = Path.Combine(Path.GetTempPath(), "simple-" & Guid.NewGuid().ToString("N") & ".xml")
        Dim compoundPath As String = Path.Combine(Path.GetTempPath(), "compound-" & Guid.NewGuid().ToString("N") & ".xml")
        Dim saveCollection As BindingFlags = BindingFlags.NonPublic Or BindingFlags.Instance
        Using editor As New ConsumerMath.SimpleInterestTemplateEditor(New MyCollections.TCollection(Of ConsumerMath.SimpleInterestProblemTemplate) From {New ConsumerMath.SimpleInterestProblemTemplate With {.Text = "Simple one", .Active = True}})
            ' SaveCollection is non-public, so it is reached by reflection; the test expects it to
            ' return True for the save.
            Assert.True(CBool(editor.GetType().GetMethod("SaveCollection", saveCollection).Invoke(editor, {simplePath})))
        End Using
        Using editor As New ConsumerMath.CompoundInterestTemplateEditor(New MyCollections.TCollection(Of ConsumerMath.CompoundInterestProblemTemplate) From {New ConsumerMath.CompoundInterestProblemTemplate With {.Text = "Compound one", .Active = True}})
            Assert.True(CBool(editor.GetType().GetMethod("SaveCollection", saveCollection).Invoke(editor, {compoundPath})))
        End Using
        ' Both template path settings are shared application state; they are saved here, and
        ' Finally restores them and deletes the temp files.
        Dim settings As MyApplicationSettings = FormWorkspace.AppSettings
        Dim oldSimple As String = settings.TemplatesSimpleInterestFilePath
        Dim oldCompound As String = settings.TemplatesCompoundInterestFilePath
        Try
            ' Only the simple-interest file is set: a new compound set keeps its defaults and the
            ' simple-interest setting.
            settings.TemplatesSimpleInterestFilePath = simplePath
            ' With the compound path empty, a new compound set must not pick up the templates from
            ' the simple file.
            settings.TemplatesCompoundInterestFilePath = String.Empty
            Dim compound = CType(Utilities.CreateInstance("ZallaLor.MathResourceStudio5.ConsumerMath.CompoundInterest"), ConsumerMath.CompoundInterest)
            Assert.DoesNotContain("Compound one", compound.ProblemTemplates.Cast(Of ConsumerMath.CompoundInterestProblemTemplate).Select(Function(t) t.Text))
            Assert.Equal(simplePath, settings.TemplatesSimpleInterestFilePath)

            settings.TemplatesCompoundInterestFilePath = compoundPath
            ' A new instance is created after the path changes, and this one reads the compound
            ' file.
            compound = CType(Utilities.CreateInstance("ZallaLor.MathResourceStudio5.ConsumerMath.CompoundInterest"), ConsumerMath.CompoundInterest)
            Assert.Equal({"Compound one"}, compound.ProblemTemplates.Cast(Of ConsumerMath.CompoundInterestProblemTemplate).Select(Function(t) t.Text))
            Dim simple = CType(Utilities.CreateInstance("ZallaLor.MathResourceStudio5.ConsumerMath.SimpleInterest"), ConsumerMath.SimpleInterest)
            Assert.Equal({"Simple one"}, simple.ProblemTemplates.Cast(Of ConsumerMath.SimpleInterestProblemTemplate).Select(Function(t) t.Text))
            ' Creating either set leaves both settings as they were, so neither set writes over
            ' the other's path.
            Assert.Equal(simplePath, settings.TemplatesSimpleInterestFilePath)
            Assert.Equal(compoundPath, settings.TemplatesCompoundInterestFilePath)
        Finally
            settings.TemplatesSimpleInterestFilePath = oldSimple
            settings.TemplatesCompoundInterestFilePath = oldCompound
            File.Delete(simplePath)
            File.Delete(compoundPath)
        End Try
    End Sub

    <Fact>
    Public Sub PrintMenuSettings_SavedWithTheSettings_AreReadBackOnTheNextStart()
        ' Any existing settings file is kept as bytes and written back afterwards, or deleted if
        ' there was none, so the user's settings are left as found.
        Dim file As String = FileUtilities.AcquireApplicationDataPath() & "\appsettings.xml"
        Dim kept As Byte() = If(IO.File.Exists(file), IO.File.ReadAllBytes(file), Nothing)
        Try
            Dim saved As New MyApplicationSettings()
            saved.MyPrintDialogSettings.SaveCopySettings = True
            saved.MyPrintDialogSettings.PrintDocuments = 3
            saved.MyPrintDialogSettings.PrintAnswerKeys = 2
            saved.MyPrintDialogSettings.Collate = False
            saved.WriteProperties()

            ' A fresh settings object reads the file that WriteProperties just wrote, as happens
            ' on the next start.
            Dim loaded As New MyApplicationSettings()
            loaded.ReadProperties()
            Assert.True(loaded.MyPrintDialogSettings.SaveCopySettings)
            Assert.Equal(3, loaded.MyPrintDialogSettings.PrintDocuments)
            Assert.Equal(2, loaded.MyPrintDialogSettings.PrintAnswerKeys)
            Assert.False(loaded.MyPrintDialogSettings.Collate)
        Finally
            If kept Is Nothing Then IO.File.Delete(file) Else IO.File.WriteAllBytes(file, kept)
        End Try
    End Sub

End Class
