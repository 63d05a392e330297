''' <summary>
''' Fixed catalog of worksheet types built in code, reading no file or setting, so adding a
''' worksheet type means adding an entry here. Each entry carries a ClassName, a display ListName, a
''' ListCategory and two independent groupings, BasicSet and FactsSet.
''' </summary>
Friend Class SetReferences
    Implements IDisposable

    ''' <summary>
    ''' Assigned only in the constructor; callers can change the contents of the collection but
    ''' cannot replace it.
    ''' </summary>
    Friend ReadOnly Property Items() As MyCollections.TCollection(Of SetReference)

    ''' <summary>
    ''' Entries are grouped by ListCategory with the category blocks in alphabetical order, from
    ''' Advanced Number Operations to Time; inside a block the entries follow no alphabetical order.
    ''' Insertion order is the only order Items has, so a new entry belongs inside its category
    ''' block to keep the grouping intact.
    ''' </summary>
    Friend Sub New()

        ' Must exist before the first Add below.
        Items = New MyCollections.TCollection(Of SetReference)

        ' Alpha List of Math Worksheet Generators

        Dim setRef As SetReference

        ' A fresh SetReference is created for every entry; reusing the variable without New would
        ' add the same object again, and each later assignment would overwrite the entries already
        ' added.
        setRef = New SetReference
        ' The constructor adds 106 entries in 16 category blocks. This first block, Advanced
        ' Number Operations, holds nine of them, and MultipleAddends is the only one with a flag
        ' set.
        setRef.ClassName = "AdvancedAddition"
        setRef.ListName = "Advanced Addition"
        setRef.ListCategory = "Advanced Number Operations"
        ' Add is the last step of every entry. All properties are assigned first, so each entry is
        ' complete when it joins Items, and the constructor never touches an entry again after its
        ' Add.
        Items.Add(setRef)

        setRef = New SetReference
        ' In this block the base names run Addition, Division, Multiplication, Subtraction, with
        ' the variants of each kept right after their base entry. A new Advanced variant belongs
        ' next to its base name, not at the end of the block.
        setRef.ClassName = "AdvancedDivision"
        setRef.ListName = "Advanced Division"
        setRef.ListCategory = "Advanced Number Operations"
        Items.Add(setRef)

        setRef = New SetReference
        ' ListName puts a variant after " - " following the base name. Remainders is added before
        ' No Remainders even though "Advanced Division - No Remainders" sorts first by text, so
        ' ListName order inside a block cannot be assumed either.
        setRef.ClassName = "AdvancedDivisionRemainders"
        setRef.ListName = "Advanced Division - Remainders"
        setRef.ListCategory = "Advanced Number Operations"
        Items.Add(setRef)

        setRef = New SetReference
        setRef.ClassName = "AdvancedDivisionNoRemainders"
        setRef.ListName = "Advanced Division - No Remainders"
        setRef.ListCategory = "Advanced Number Operations"
        Items.Add(setRef)

        setRef = New SetReference
        setRef.ClassName = "AdvancedMultiplication"
        setRef.ListName = "Advanced Multiplication"
        setRef.ListCategory = "Advanced Number Operations"
        Items.Add(setRef)

        setRef = New SetReference
        setRef.ClassName = "AdvancedMultiplicationPowers"
        ' The ListName adds "of Ten", which the ClassName does not carry. A ListName can therefore
        ' never be derived from its ClassName, and the two strings have to be kept in step by
        ' hand.
        setRef.ListName = "Advanced Multiplication - Powers of Ten"
        setRef.ListCategory = "Advanced Number Operations"
        Items.Add(setRef)

        setRef = New SetReference
        setRef.ClassName = "AdvancedSubtraction"
        setRef.ListName = "Advanced Subtraction"
        setRef.ListCategory = "Advanced Number Operations"
        Items.Add(setRef)

        ' BasicSet does not follow ListCategory: this entry is in the basic grouping although its
        ' category is Advanced Number Operations, and entries left without the flag stay False and
        ' are in neither grouping.
        setRef = New SetReference
        setRef.ClassName = "MultipleAddends"
        setRef.ListName = "Multiple Addends"
        setRef.ListCategory = "Advanced Number Operations"
        setRef.BasicSet = True
        Items.Add(setRef)

        setRef = New SetReference
        ' ClassName is stored exactly as written, some values with a dotted prefix and some bare.
        ' No entry sets SubCategory, so it stays empty on every item.
        setRef.ClassName = "AdvancedOps.MultipleOperations"
        setRef.ListName = "Multiple Operations"
        setRef.ListCategory = "Advanced Number Operations"
        Items.Add(setRef)

        setRef = New SetReference
        ' Algebra has four entries, all with the Algebra prefix. Only PreAlgebraEquations1Side
        ' sets BasicSet. This ListName, "Equations - Single Variable (One Side)", shares only the
        ' word Equations with the last part of its ClassName.
        setRef.ClassName = "Algebra.EquationsI"
        setRef.ListName = "Equations - Single Variable (One Side)"
        setRef.ListCategory = "Algebra"
        Items.Add(setRef)

        setRef = New SetReference
        ' The ListName follows the same base-then-variant form, with Defined Variable after the
        ' hyphen, while the ClassName joins the words with no separator.
        setRef.ClassName = "Algebra.EquationsDefinedVariable"
        setRef.ListName = "Equations - Defined Variable"
        setRef.ListCategory = "Algebra"
        Items.Add(setRef)

        setRef = New SetReference
        setRef.ClassName = "Algebra.PreAlgebraEquations1Side"
        setRef.ListName = "Pre-Algebra Equations (One Side)"
        setRef.ListCategory = "Algebra"
        setRef.BasicSet = True
        Items.Add(setRef)

        setRef = New SetReference
        setRef.ClassName = "Algebra.NumberProblems"
        setRef.ListName = "Number Problems"
        setRef.ListCategory = "Algebra"
        Items.Add(setRef)

        setRef = New SetReference
        ' Basic Number Operations has 15 entries, as many as Numeration, which ties them as the
        ' largest blocks, and every one of the 15 sets BasicSet. The basic grouping is still wider
        ' than this category: it holds 48 entries in all, spread over most blocks.
        setRef.ClassName = "BasicAddition"
        setRef.ListName = "Basic Addition"
        setRef.ListCategory = "Basic Number Operations"
        setRef.BasicSet = True
        Items.Add(setRef)

        setRef = New SetReference
        ' Regrouping and Doubles sit right after BasicAddition. The block then runs
        ' Multiplication, Division, Subtraction, which is not alphabetical, so a search that stops
        ' early on sorted input would miss entries.
        setRef.ClassName = "BasicAdditionRegrouping"
        setRef.ListName = "Basic Addition and Regrouping"
        setRef.ListCategory = "Basic Number Operations"
        setRef.BasicSet = True
        Items.Add(setRef)

        setRef = New SetReference
        setRef.ClassName = "BasicAdditionDoubles"
        setRef.ListName = "Basic Addition - Doubles"
        setRef.ListCategory = "Basic Number Operations"
        setRef.BasicSet = True
        Items.Add(setRef)

        setRef = New SetReference
        setRef.ClassName = "BasicMultiplication"
        setRef.ListName = "Basic Multiplication"
        setRef.ListCategory = "Basic Number Operations"
        setRef.BasicSet = True
        Items.Add(setRef)

        setRef = New SetReference
        setRef.ClassName = "BasicDivision"
        setRef.ListName = "Basic Division"
        setRef.ListCategory = "Basic Number Operations"
        setRef.BasicSet = True
        Items.Add(setRef)

        setRef = New SetReference
        setRef.ClassName = "BasicSubtraction"
        setRef.ListName = "Basic Subtraction"
        setRef.ListCategory = "Basic Number Operations"
        setRef.BasicSet = True
        Items.Add(setRef)

        setRef = New SetReference
        ' Subtraction and Regrouping follows its base entry in the same way Addition and
        ' Regrouping does, which keeps each operation's variants together.
        setRef.ClassName = "BasicSubtractionRegrouping"
        setRef.ListName = "Basic Subtraction and Regrouping"
        setRef.ListCategory = "Basic Number Operations"
        setRef.BasicSet = True
        Items.Add(setRef)

        setRef = New SetReference
        ' MakeSum is bare while MatchUp below carries a prefix. Both forms sit in the same
        ' category, so the prefix cannot be used to find an entry's block.
        setRef.ClassName = "MakeSum"
        setRef.ListName = "Make Sum"
        setRef.ListCategory = "Basic Number Operations"
        setRef.BasicSet = True
        Items.Add(setRef)

        setRef = New SetReference
        setRef.ClassName = "BasicNumberOperations.MatchUp"
        setRef.ListName = "Match-Ups"
        setRef.ListCategory = "Basic Number Operations"
        setRef.BasicSet = True
        Items.Add(setRef)

        ' Every entry in this list that sets FactsSet also sets BasicSet, so the facts grouping is
        ' a subset of the basic grouping; a new facts entry should set both flags to keep that
        ' rule.
        setRef = New SetReference
        setRef.ClassName = "PictorialAddition"
        setRef.ListName = "Pictorial Addition"
        setRef.ListCategory = "Basic Number Operations"
        setRef.BasicSet = True
        setRef.FactsSet = True
        Items.Add(setRef)

        setRef = New SetReference
        ' InputOutput sits between PictorialAddition and QuickFacts but sets only BasicSet. The
        ' three facts entries of this block are therefore not contiguous, and a facts list built
        ' from Items by walking it in order picks them out one by one rather than as a run.
        setRef.ClassName = "InputOutput"
        setRef.ListName = "Input Output"
        setRef.ListCategory = "Basic Number Operations"
        setRef.BasicSet = True
        Items.Add(setRef)

        setRef = New SetReference
        setRef.ClassName = "QuickFacts"
        setRef.ListName = "Quick Facts"
        setRef.ListCategory = "Basic Number Operations"
        setRef.FactsSet = True
        setRef.BasicSet = True
        Items.Add(setRef)

        setRef = New SetReference
        ' FactFamilies is the last facts entry in this category. The only other facts entries are
        ' the nine in Tables and Drills, which makes 12 in the constructor.
        setRef.ClassName = "BasicNumberOperations.FactFamilies"
        setRef.ListName = "Fact Families"
        setRef.ListCategory = "Basic Number Operations"
        setRef.BasicSet = True
        setRef.FactsSet = True
        Items.Add(setRef)

        setRef = New SetReference
        ' Both word problem entries share the WordProblems prefix and the category Basic Number
        ' Operations. Their ListNames use the base-then-variant form, with the operation after the
        ' hyphen.
        setRef.ClassName = "WordProblems.ProblemsAddition"
        setRef.ListName = "Word Problems - Addition"
        setRef.ListCategory = "Basic Number Operations"
        setRef.BasicSet = True
        Items.Add(setRef)

        setRef = New SetReference
        setRef.ClassName = "WordProblems.ProblemsSubtraction"
        setRef.ListName = "Word Problems - Subtraction"
        setRef.ListCategory = "Basic Number Operations"
        setRef.BasicSet = True
        Items.Add(setRef)

        ' Money and ConsumerMath entries share the Consumer Math category; the ClassName prefix
        ' does not decide the category.
        setRef = New SetReference
        ' Consumer Math has six entries, and the flag splits by prefix here: the three Money
        ' entries set BasicSet and the three ConsumerMath entries set neither flag.
        setRef.ClassName = "Money.MoneyInWords"
        setRef.ListName = "Money in Words"
        setRef.ListCategory = "Consumer Math"
        setRef.BasicSet = True
        Items.Add(setRef)

        setRef = New SetReference
        setRef.ClassName = "Money.CountingMoney"
        setRef.ListName = "Counting Money"
        setRef.ListCategory = "Consumer Math"
        setRef.BasicSet = True
        Items.Add(setRef)

        setRef = New SetReference
        setRef.ClassName = "Money.ShoppingProblems"
        setRef.ListName = "Shopping Problems"
        setRef.ListCategory = "Consumer Math"
        setRef.BasicSet = True
        Items.Add(setRef)

        setRef = New SetReference
        ' Simple Interest is added before Compound Interest, with Wages last, again showing that
        ' order within a block is not by name.
        setRef.ClassName = "ConsumerMath.SimpleInterest"
        setRef.ListName = "Simple Interest"
        setRef.ListCategory = "Consumer Math"
        Items.Add(setRef)

        setRef = New SetReference
        setRef.ClassName = "ConsumerMath.CompoundInterest"
        setRef.ListName = "Compound Interest"
        setRef.ListCategory = "Consumer Math"
        Items.Add(setRef)

        setRef = New SetReference
        setRef.ClassName = "ConsumerMath.Wages"
        setRef.ListName = "Wages"
        setRef.ListCategory = "Consumer Math"
        Items.Add(setRef)

        setRef = New SetReference
        ' The ClassName uses Rectangular while the ListName uses Cartesian. A text search on one
        ' word will not match the other, so lookups must use the exact stored string of the field
        ' they target.
        setRef.ClassName = "Coordinates.RectangularCoordinates"
        setRef.ListName = "Cartesian Coordinates - Four Quadrants"
        setRef.ListCategory = "Coordinates"
        Items.Add(setRef)

        setRef = New SetReference
        ' The Single variant puts Single before the base in its ClassName, but puts the quadrant
        ' count after the hyphen in its ListName, so the two fields order their parts differently.
        setRef.ClassName = "Coordinates.SingleRectangularCoordinates"
        setRef.ListName = "Cartesian Coordinates - Single Quadrant"
        setRef.ListCategory = "Coordinates"
        Items.Add(setRef)

        setRef = New SetReference
        ' Fractions has 14 entries. The first four are bare ClassNames with ListNames starting
        ' with Fractions, and the remaining ten carry the Fractions prefix.
        setRef.ClassName = "FractionsAddition"
        setRef.ListName = "Fractions Addition"
        setRef.ListCategory = "Fractions"
        Items.Add(setRef)

        setRef = New SetReference
        setRef.ClassName = "FractionsDivision"
        setRef.ListName = "Fractions Division"
        setRef.ListCategory = "Fractions"
        Items.Add(setRef)

        setRef = New SetReference
        setRef.ClassName = "FractionsMultiplication"
        setRef.ListName = "Fractions Multiplication"
        setRef.ListCategory = "Fractions"
        Items.Add(setRef)

        setRef = New SetReference
        setRef.ClassName = "FractionsSubtraction"
        setRef.ListName = "Fractions Subtraction"
        setRef.ListCategory = "Fractions"
        Items.Add(setRef)

        setRef = New SetReference
        setRef.ClassName = "Fractions.ComparingFractions"
        setRef.ListName = "Comparing Fractions"
        setRef.ListCategory = "Fractions"
        Items.Add(setRef)

        setRef = New SetReference
        setRef.ClassName = "Fractions.SimplifyingFractions"
        setRef.ListName = "Simplifying Fractions"
        setRef.ListCategory = "Fractions"
        Items.Add(setRef)

        setRef = New SetReference
        setRef.ClassName = "Fractions.MixedToImproper"
        setRef.ListName = "Mixed Numbers and Improper Fractions"
        setRef.ListCategory = "Fractions"
        Items.Add(setRef)

        setRef = New SetReference
        setRef.ClassName = "Fractions.FractionsDecimals"
        setRef.ListName = "Fractions and Decimals"
        setRef.ListCategory = "Fractions"
        Items.Add(setRef)

        setRef = New SetReference
        ' Rectangles and Grids are the only Fractions entries in the basic grouping, and they are
        ' added next to each other, so the basic subset of this block is one run of two.
        setRef.ClassName = "Fractions.FractionRectangles"
        setRef.ListName = "Fraction Identification - Rectangles"
        setRef.ListCategory = "Fractions"
        setRef.BasicSet = True
        Items.Add(setRef)

        setRef = New SetReference
        setRef.ClassName = "Fractions.FractionGrids"
        setRef.ListName = "Fraction Identification - Grids"
        setRef.ListCategory = "Fractions"
        setRef.BasicSet = True
        Items.Add(setRef)

        setRef = New SetReference
        ' This ClassName and DivisionWholeNumbers below do not follow one pattern, though their
        ' ListNames do, "Multiplication with Whole Numbers" and "Division with Whole Numbers". One
        ' ClassName cannot be made from the other by swapping the operation word.
        setRef.ClassName = "Fractions.MultiplicationXWholeNumbers"
        setRef.ListName = "Multiplication with Whole Numbers"
        setRef.ListCategory = "Fractions"
        Items.Add(setRef)

        setRef = New SetReference
        setRef.ClassName = "Fractions.DivisionWholeNumbers"
        setRef.ListName = "Division with Whole Numbers"
        setRef.ListCategory = "Fractions"
        Items.Add(setRef)

        setRef = New SetReference
        setRef.ClassName = "Fractions.EquivalentFractions"
        setRef.ListName = "Equivalent Fractions"
        setRef.ListCategory = "Fractions"
        Items.Add(setRef)

        setRef = New SetReference
        ' Mixed Operations with Fractions is the last Fractions entry, and Geometry begins after
        ' it.
        setRef.ClassName = "Fractions.MixedOperations"
        setRef.ListName = "Mixed Operations with Fractions"
        setRef.ListCategory = "Fractions"
        Items.Add(setRef)

        setRef = New SetReference
        ' Geometry has seven entries. Angles and Circles are bare and the other five carry the
        ' Geometry prefix. Of these, only Polygons and MeasuringLines set BasicSet.
        setRef.ClassName = "Angles"
        setRef.ListName = "Angles"
        setRef.ListCategory = "Geometry"
        Items.Add(setRef)

        setRef = New SetReference
        setRef.ClassName = "Circles"
        setRef.ListName = "Circles"
        setRef.ListCategory = "Geometry"
        Items.Add(setRef)

        setRef = New SetReference
        setRef.ClassName = "Geometry.Polygons"
        setRef.ListName = "Polygons"
        setRef.ListCategory = "Geometry"
        setRef.BasicSet = True
        Items.Add(setRef)

        setRef = New SetReference
        setRef.ClassName = "Geometry.MeasuringLines"
        setRef.ListName = "Measuring Lines"
        setRef.ListCategory = "Geometry"
        setRef.BasicSet = True
        Items.Add(setRef)

        setRef = New SetReference
        setRef.ClassName = "Geometry.MeasuringRectangles"
        setRef.ListName = "Measuring Rectangles"
        setRef.ListCategory = "Geometry"
        Items.Add(setRef)

        setRef = New SetReference
        setRef.ClassName = "Geometry.PerimeterArea"
        setRef.ListName = "Perimeter and Area"
        setRef.ListCategory = "Geometry"
        Items.Add(setRef)

        setRef = New SetReference
        ' This is the only ClassName with three dot-separated parts. Code that splits ClassName on
        ' dots cannot assume at most two parts.
        setRef.ClassName = "Geometry.Pythagorean.PythagoreanTheorem"
        setRef.ListName = "Pythagorean Theorem"
        setRef.ListCategory = "Geometry"
        Items.Add(setRef)

        setRef = New SetReference
        ' GraphPaper.BarGraphs and MakeABarGraph.BarGraphs end in the same name, as do the two
        ' LineGraphs entries, so a ClassName must be matched as the whole string, never by its
        ' last part.
        setRef.ClassName = "GraphPaper.BarGraphs"
        setRef.ListName = "Bar Graphs"
        setRef.ListCategory = "Graph Paper"
        Items.Add(setRef)

        setRef = New SetReference
        setRef.ClassName = "GraphPaper.LineGraphs"
        setRef.ListName = "Line Graphs"
        setRef.ListCategory = "Graph Paper"
        Items.Add(setRef)

        setRef = New SetReference
        ' XYGraphs has no counterpart under Graphing, unlike the bar and line entries, so Graph
        ' Paper holds three entries against Graphing's two.
        setRef.ClassName = "GraphPaper.XYGraphs"
        setRef.ListName = "XY Graphs"
        setRef.ListCategory = "Graph Paper"
        Items.Add(setRef)

        setRef = New SetReference
        ' Graphing is its own category, separate from Graph Paper, so these two entries form a
        ' block after the Graph Paper block. Each has a different prefix, and neither prefix is
        ' the category name.
        setRef.ClassName = "MakeABarGraph.BarGraphs"
        setRef.ListName = "Make a Bar Graph"
        setRef.ListCategory = "Graphing"
        Items.Add(setRef)

        setRef = New SetReference
        setRef.ClassName = "MakeALineGraph.LineGraphs"
        setRef.ListName = "Make a Line Graph"
        setRef.ListCategory = "Graphing"
        Items.Add(setRef)

        setRef = New SetReference
        ' Measurement has three entries and none sets a flag. MetricMeasure and USMeasure are bare
        ' while the third carries a prefix.
        setRef.ClassName = "MetricMeasure"
        setRef.ListName = "Metric Weights and Measures"
        setRef.ListCategory = "Measurement"
        Items.Add(setRef)

        setRef = New SetReference
        setRef.ClassName = "USMeasure"
        setRef.ListName = "US Weights and Measures"
        setRef.ListCategory = "Measurement"
        Items.Add(setRef)

        setRef = New SetReference
        ' The prefix here equals the last part, so splitting this ClassName on its dot gives
        ' MetricConversion twice.
        setRef.ClassName = "MetricConversion.MetricConversion"
        setRef.ListName = "Metric Conversion"
        setRef.ListCategory = "Measurement"
        Items.Add(setRef)

        setRef = New SetReference
        ' Number Concepts has five entries. RomanNumerals is the only one in the basic grouping,
        ' and the block stands apart from Numeration, which follows it.
        setRef.ClassName = "RomanNumerals"
        setRef.ListName = "Roman Numerals"
        setRef.ListCategory = "Number Concepts"
        setRef.BasicSet = True
        Items.Add(setRef)

        setRef = New SetReference
        setRef.ClassName = "Exponents"
        setRef.ListName = "Exponents"
        setRef.ListCategory = "Number Concepts"
        Items.Add(setRef)

        setRef = New SetReference
        setRef.ClassName = "Roots"
        setRef.ListName = "Roots"
        setRef.ListCategory = "Number Concepts"
        Items.Add(setRef)

        setRef = New SetReference
        setRef.ClassName = "ScientificNotation"
        setRef.ListName = "Scientific Notation"
        setRef.ListCategory = "Number Concepts"
        Items.Add(setRef)

        setRef = New SetReference
        setRef.ClassName = "MeanMedianMode"
        ' The ListName adds Range, which is not in the ClassName MeanMedianMode, another case
        ' where the display name carries more than the class name.
        setRef.ListName = "Mean Median Mode Range"
        setRef.ListCategory = "Number Concepts"
        Items.Add(setRef)

        setRef = New SetReference
        ' Numeration has 15 entries and nine of them set BasicSet. The six left out are Rounding,
        ' the prime, factor and multiple entries, and the two common-factor and common-multiple
        ' entries.
        setRef.ClassName = "ComparingNumbers"
        setRef.ListName = "Comparing Numbers"
        setRef.ListCategory = "Numeration"
        setRef.BasicSet = True
        Items.Add(setRef)

        setRef = New SetReference
        setRef.ClassName = "Numeration.CountingPatterns"
        setRef.ListName = "Counting Patterns"
        setRef.ListCategory = "Numeration"
        setRef.BasicSet = True
        Items.Add(setRef)

        setRef = New SetReference
        setRef.ClassName = "Numeration.CountUpDown"
        setRef.ListName = "Count Up and Down"
        setRef.ListCategory = "Numeration"
        setRef.BasicSet = True
        Items.Add(setRef)

        setRef = New SetReference
        setRef.ClassName = "RoundingNumbers"
        setRef.ListName = "Rounding Numbers"
        setRef.ListCategory = "Numeration"
        Items.Add(setRef)

        setRef = New SetReference
        setRef.ClassName = "BeforeAfterBetween"
        setRef.ListName = "Before After Between"
        setRef.ListCategory = "Numeration"
        setRef.BasicSet = True
        Items.Add(setRef)

        setRef = New SetReference
        setRef.ClassName = "PrimeNumbers"
        setRef.ListName = "Prime Numbers"
        setRef.ListCategory = "Numeration"
        Items.Add(setRef)

        setRef = New SetReference
        ' Factors is followed by Greatest Common Factor, and Multiples by Lowest Common Multiple.
        ' In each pair the first ClassName is bare and the second has the Numeration prefix.
        setRef.ClassName = "Factors"
        setRef.ListName = "Factors"
        setRef.ListCategory = "Numeration"
        Items.Add(setRef)

        setRef = New SetReference
        setRef.ClassName = "Numeration.GreatestCommonFactor"
        setRef.ListName = "Greatest Common Factor"
        setRef.ListCategory = "Numeration"
        Items.Add(setRef)

        setRef = New SetReference
        setRef.ClassName = "Multiples"
        setRef.ListName = "Multiples"
        setRef.ListCategory = "Numeration"
        Items.Add(setRef)

        setRef = New SetReference
        setRef.ClassName = "Numeration.LowestCommonMultiple"
        setRef.ListName = "Lowest Common Multiple"
        setRef.ListCategory = "Numeration"
        Items.Add(setRef)

        setRef = New SetReference
        ' The last five Numeration entries, from CountHowMany to CircleNumbers, all set BasicSet
        ' and are bare ClassNames.
        setRef.ClassName = "CountHowMany"
        setRef.ListName = "Count How Many"
        setRef.ListCategory = "Numeration"
        setRef.BasicSet = True
        Items.Add(setRef)

        setRef = New SetReference
        setRef.ClassName = "PlaceValue"
        setRef.ListName = "Place Value"
        setRef.ListCategory = "Numeration"
        setRef.BasicSet = True
        Items.Add(setRef)

        setRef = New SetReference
        setRef.ClassName = "ExpandedNotation"
        setRef.ListName = "Expanded Notation"
        setRef.ListCategory = "Numeration"
        setRef.BasicSet = True
        Items.Add(setRef)

        setRef = New SetReference
        setRef.ClassName = "OrderingNumbers"
        setRef.ListName = "Ordering Numbers"
        setRef.ListCategory = "Numeration"
        setRef.BasicSet = True
        Items.Add(setRef)

        setRef = New SetReference
        setRef.ClassName = "CircleNumbers"
        setRef.ListName = "Circle the Numbers"
        setRef.ListCategory = "Numeration"
        setRef.BasicSet = True
        Items.Add(setRef)

        setRef = New SetReference
        ' Puzzles has six entries. AcrossDowns and AdditionBox set BasicSet, while
        ' MultiplicationBox, paired by name with AdditionBox, sets no flag.
        setRef.ClassName = "NumberPatterns"
        setRef.ListName = "Number Patterns"
        setRef.ListCategory = "Puzzles"
        Items.Add(setRef)

        setRef = New SetReference
        setRef.ClassName = "MagicSquares"
        setRef.ListName = "Magic Squares"
        setRef.ListCategory = "Puzzles"
        Items.Add(setRef)

        setRef = New SetReference
        setRef.ClassName = "Puzzles.SecretTrails"
        setRef.ListName = "Secret Trails"
        setRef.ListCategory = "Puzzles"
        Items.Add(setRef)

        setRef = New SetReference
        setRef.ClassName = "Puzzles.AcrossDowns"
        setRef.ListName = "Across-Downs"
        setRef.ListCategory = "Puzzles"
        setRef.BasicSet = True
        Items.Add(setRef)

        setRef = New SetReference
        setRef.ClassName = "Puzzles.AdditionBox"
        setRef.ListName = "Addition Box"
        setRef.ListCategory = "Puzzles"
        setRef.BasicSet = True
        Items.Add(setRef)

        setRef = New SetReference
        setRef.ClassName = "Puzzles.MultiplicationBox"
        setRef.ListName = "Multiplication Box"
        setRef.ListCategory = "Puzzles"
        Items.Add(setRef)

        setRef = New SetReference
        ' Ratio and Percent has four entries and only PercentBasic is in the basic grouping.
        ' PercentAdvanced, its paired variant, is in neither.
        setRef.ClassName = "PercentBasic"
        setRef.ListName = "Percent of Numbers - Basic"
        setRef.ListCategory = "Ratio and Percent"
        setRef.BasicSet = True
        Items.Add(setRef)

        setRef = New SetReference
        setRef.ClassName = "PercentAdvanced"
        setRef.ListName = "Percent of Numbers - Advanced"
        setRef.ListCategory = "Ratio and Percent"
        Items.Add(setRef)

        setRef = New SetReference
        setRef.ClassName = "RatioPercent.RatioConversions"
        setRef.ListName = "Ratio Conversions"
        setRef.ListCategory = "Ratio and Percent"
        Items.Add(setRef)

        setRef = New SetReference
        setRef.ClassName = "PercentDecimals"
        setRef.ListName = "Percent and Decimals"
        setRef.ListCategory = "Ratio and Percent"
        Items.Add(setRef)

        ' These drill entries set FactsSet before BasicSet while earlier entries use the reverse
        ' order; the order of the two assignments has no effect.
        setRef = New SetReference
        ' Tables and Drills has nine entries, and every one sets both flags. It is the only block
        ' whose entries are all in the facts grouping, and it supplies nine of the 12 facts
        ' entries.
        setRef.ClassName = "TableDrillAddition"
        setRef.ListName = "Table Drill Addition"
        setRef.ListCategory = "Tables and Drills"
        setRef.FactsSet = True
        setRef.BasicSet = True
        Items.Add(setRef)

        setRef = New SetReference
        setRef.ClassName = "TableDrillDivision"
        setRef.ListName = "Table Drill Division"
        setRef.ListCategory = "Tables and Drills"
        setRef.FactsSet = True
        setRef.BasicSet = True
        Items.Add(setRef)

        setRef = New SetReference
        setRef.ClassName = "TableDrillMultiplication"
        setRef.ListName = "Table Drill Multiplication"
        setRef.ListCategory = "Tables and Drills"
        setRef.FactsSet = True
        setRef.BasicSet = True
        Items.Add(setRef)

        setRef = New SetReference
        setRef.ClassName = "TableDrillSubtraction"
        setRef.ListName = "Table Drill Subtraction"
        setRef.ListCategory = "Tables and Drills"
        setRef.FactsSet = True
        setRef.BasicSet = True
        Items.Add(setRef)

        setRef = New SetReference
        ' The four circle drills share one prefix and run Addition, Subtraction, Multiplication,
        ' Division. The table drills above run Addition, Division, Multiplication, Subtraction, so
        ' the two sets are not in the same order.
        setRef.ClassName = "CircleDrills.CircleDrillAddition"
        setRef.ListName = "Circle Drill Addition"
        setRef.ListCategory = "Tables and Drills"
        setRef.FactsSet = True
        setRef.BasicSet = True
        Items.Add(setRef)

        setRef = New SetReference
        setRef.ClassName = "CircleDrills.CircleDrillSubtraction"
        setRef.ListName = "Circle Drill Subtraction"
        setRef.ListCategory = "Tables and Drills"
        setRef.FactsSet = True
        setRef.BasicSet = True
        Items.Add(setRef)

        setRef = New SetReference
        setRef.ClassName = "CircleDrills.CircleDrillMultiplication"
        setRef.ListName = "Circle Drill Multiplication"
        setRef.ListCategory = "Tables and Drills"
        setRef.FactsSet = True
        setRef.BasicSet = True
        Items.Add(setRef)

        setRef = New SetReference
        setRef.ClassName = "CircleDrills.CircleDrillDivision"
        setRef.ListName = "Circle Drill Division"
        setRef.ListCategory = "Tables and Drills"
        setRef.FactsSet = True
        setRef.BasicSet = True
        Items.Add(setRef)

        setRef = New SetReference
        ' CountingTable is bare, unlike the CircleDrills entries before it, and closes the Tables
        ' and Drills block.
        setRef.ClassName = "CountingTable"
        setRef.ListName = "Counting Table"
        setRef.ListCategory = "Tables and Drills"
        setRef.FactsSet = True
        setRef.BasicSet = True
        Items.Add(setRef)

        setRef = New SetReference
        ' Time is the last block and both of its entries set BasicSet. A category that sorts after
        ' Time would be added after TimePassages.
        setRef.ClassName = "TellingTime"
        setRef.ListName = "Telling Time"
        setRef.ListCategory = "Time"
        setRef.BasicSet = True
        Items.Add(setRef)

        setRef = New SetReference
        setRef.ClassName = "TimePassages"
        setRef.ListName = "Time Passages"
        setRef.ListCategory = "Time"
        setRef.BasicSet = True
        Items.Add(setRef)

    End Sub

    ''' <summary>
    ''' Items is released only when disposing is True. This class declares no finalizer, so only the
    ''' public Dispose reaches this, and a second call changes nothing because disposedValue is
    ''' already set.
    ''' </summary>
    Protected Overridable Overloads Sub Dispose(ByVal disposing As Boolean)

        ' A second call finds disposedValue already True and skips the body, so Items.Dispose runs
        ' at most once.
        If Not disposedValue Then
            If disposing Then
                ' Items is ReadOnly and is not cleared here, so after disposal the property still
                ' returns the same collection object. No member other than Dispose reads
                ' disposedValue.
                Items.Dispose()
            End If
        End If
        ' This assignment sits outside both Ifs, so any call marks the object as disposed,
        ' whatever the value of disposing. After a call with False, a later call with True no
        ' longer reaches Items.Dispose.
        disposedValue = True
    End Sub

#Region " IDisposable Support "
    ''' <summary>
    ''' disposedValue starts as False by default, which lets the first Dispose call do its work.
    ''' </summary>
    Private disposedValue As Boolean   ' To detect redundant calls

    ''' <summary>
    ''' The catalog owns Items, so it should be disposed once the list is no longer needed.
    ''' </summary>
    Public Overloads Sub Dispose() Implements IDisposable.Dispose
        ' Passing True is what lets the overload release Items, because that call happens only
        ' inside the disposing branch.
        Dispose(True)
        ' SuppressFinalize has nothing to suppress in this class, which declares no finalizer. It
        ' matters only for a derived class that adds one, which is possible because the class is
        ' not NotInheritable and Dispose(Boolean) is Overridable.
        GC.SuppressFinalize(Me)
    End Sub
#End Region

End Class
