Namespace Enumerations

    ' Options of the exercise sets. The comment of each enum gives the strings its property
    ' shows, which follow the declaration order. Where the code computes with the number, the
    ' values are written out. The plural ...Enumerations types are flags: one bit for each
    ' check box, in the order of the strings.

#Region "Flags"

    ''' <summary>
    ''' "Annually", "Semiannually", "Quarterly", "Monthly", "Weekly", "Daily".
    ''' </summary>
    <Flags()> _
    Public Enum CompoundingRatesEnumerations
        Annually = 1
        Semiannually = 2
        Quarterly = 4
        Monthly = 8
        Weekly = 16
        Daily = 32
    End Enum

    ''' <summary>
    ''' "Proper Fractions", "Improper Fractions", "Improper Fractions - No Remainder".
    ''' </summary>
    <Flags()> _
    Public Enum FractionFormatEnumerations
        Proper = 1
        Improper = 2
        ImproperNoRemainder = 4
    End Enum

    ''' <summary>
    ''' "Proper Fractions", "Improper Fractions", "Equivalent Fractions", "Whole Numbers".
    ''' </summary>
    <Flags()> _
    Public Enum IncludeEnumerations
        Proper = 1
        Improper = 2
        Equivalent = 4
        WholeNumbers = 8
    End Enum

    ''' <summary>
    ''' "Addition", "Subtraction", "Multiplication", "Division".
    ''' </summary>
    <Flags()> _
    Public Enum InputOutputOperationEnumerations
        Addition = 1
        Subtraction = 2
        Multiplication = 4
        Division = 8
    End Enum

    ''' <summary>
    ''' "Mean", "Median", "Mode", "Range".
    ''' </summary>
    <Flags()> _
    Public Enum MeanMedianModeEnumerations
        Mean = 1
        Median = 2
        Mode = 4
        Range = 8
    End Enum

    ''' <summary>
    ''' "Addition", "Subtraction", "Multiplication", "Division", "Multiplication and Addition",
    ''' "Multiplication and Subtraction". Properties offering only the four operations show the
    ''' first four strings.
    ''' </summary>
    <Flags()> _
    Public Enum OperationEnumerations
        Addition = 1
        Subtraction = 2
        Multiplication = 4
        Division = 8
        MultiplicationAddition = 16
        MultiplicationSubtraction = 32
    End Enum

    ''' <summary>
    ''' "Rectangles", "Right Triangles", "Equilateral Triangles", "Isosceles Triangles",
    ''' "Scalene Triangles", "L Shapes", "Parallelograms", "Trapezoids".
    ''' </summary>
    <Flags()> _
    Public Enum PerimeterAreaPolygonEnumerations
        Rectangles = 1
        RightTriangles = 2
        EquilateralTriangles = 4
        IsoscelesTriangles = 8
        ScaleneTriangles = 16
        LShapes = 32
        Parallelograms = 64
        Trapezoids = 128
    End Enum

    ''' <summary>
    ''' "Addition", "Subtraction", "Multiplication", "Division".
    ''' </summary>
    <Flags()> _
    Public Enum QuickFactsOperationEnumerations
        Addition = 1
        Subtraction = 2
        Multiplication = 4
        Division = 8
    End Enum

    ''' <summary>
    ''' "2 - Square", "3 - Cube", "4", "5", "6".
    ''' </summary>
    <Flags()> _
    Public Enum RootTypeEnumerations
        Two = 1
        Three = 2
        Four = 4
        Five = 8
        Six = 16
    End Enum

    ''' <summary>
    ''' "Tens (10)", "Hundreds (100)", "Thousands (1000)", "Ten Thousands (10000)". No bit set
    ''' (0) gives no rounding.
    ''' </summary>
    <Flags()> _
    Public Enum RoundingEnumerations
        Tens = 1
        Hundreds = 2
        Thousands = 4
        TenThousands = 8
    End Enum

    ''' <summary>
    ''' "Standard", "Minimal", "Roman Numeral", "No Minute Ticks".
    ''' </summary>
    <Flags()> _
    Public Enum TellingTimeClockFaceEnumerations
        Standard = 1
        Minimal = 2
        RomanNumeral = 4
        NoMinuteTicks = 8
    End Enum

#End Region

#Region "Numbers and rounding"

    ''' <summary>
    ''' "1 Decimal" to "6 Decimals": the number of decimal places is the value + 1.
    ''' </summary>
    Public Enum DecimalRoundingEnumeration
        RoundTo1 = 0
        RoundTo2 = 1
        RoundTo3 = 2
        RoundTo4 = 3
        RoundTo5 = 4
        RoundTo6 = 5
    End Enum

    ''' <summary>
    ''' "2 Decimals" to "6 Decimals": the number of decimal places is the value + 2.
    ''' </summary>
    Public Enum DecimalRoundingPercentEnumeration
        RoundTo2 = 0
        RoundTo3 = 1
        RoundTo4 = 2
        RoundTo5 = 3
        RoundTo6 = 4
    End Enum

    ''' <summary>
    ''' "None", "Decimals", "Mixed". None and Decimals are used as 0 and 1 decimal places.
    ''' </summary>
    Public Enum DecimalsEnumeration
        None = 0
        Decimals = 1
        Mixed = 2
    End Enum

    ''' <summary>
    ''' Common rounds the midpoint away from zero; Unbiased rounds it to the nearest even number.
    ''' </summary>
    Public Enum RoundingMethodEnumeration
        Common = 0
        Unbiased = 1
    End Enum

    ''' <summary>
    ''' "No Decimals", "Decimals", "Mixed".
    ''' </summary>
    Public Enum NumberPatternsDecimalsEnumeration
        NoDecimals
        Decimals
        Mixed
    End Enum

    ''' <summary>
    ''' "Easy Patterns", "Difficult Patterns", "Mixed".
    ''' </summary>
    Public Enum NumberPatternsDifficultyEnumeration
        Easy
        Difficult
        Mixed
    End Enum

    ''' <summary>
    ''' "None", "10%", "20%", "25%", "33%", "50%", "100%".
    ''' </summary>
    Public Enum HintsEnumeration
        None
        Ten
        Twenty
        TwentyFive
        ThirtyThree
        Fifty
        Hundred
    End Enum

    ''' <summary>
    ''' "Consecutive 2", "Consecutive 3", "Consecutive 4", "Random 2", "Random 3", "Random 4".
    ''' </summary>
    Public Enum CountingHintsEnumeration
        Consecutive2
        Consecutive3
        Consecutive4
        Random2
        Random3
        Random4
    End Enum

    ''' <summary>
    ''' "Arabic to Roman", "Roman to Arabic", "Mixed".
    ''' </summary>
    Public Enum RomanNumeralsConversionType
        ArabicToRoman
        RomanToArabic
        Mixed
    End Enum

    ''' <summary>
    ''' "X-Small", "Small", "Medium", "Large", "X-Large".
    ''' </summary>
    Public Enum ImageSizeEnumeration
        XSmall
        Small
        Medium
        Large
        XLarge
    End Enum

#End Region

#Region "Hidden values"

    ''' <summary>
    ''' "Value 1", "Value 2", "Answer", "Random". The exercise reads 0 and 1 as the two values and
    ''' 2 as the answer.
    ''' </summary>
    Public Enum HiddenValueEnumeration
        Value1 = 0
        Value2 = 1
        Answer = 2
        Random = 3
    End Enum

    ''' <summary>
    ''' "Line", "Box", "Blank": drawn as 0 underline, 1 frame, 2 nothing.
    ''' </summary>
    Public Enum HiddenStyleEnumeration
        Line = 0
        Box = 1
        Blank = 2
    End Enum

    ''' <summary>
    ''' "Line", "Box", "Blank": drawn as 0 underline, 1 frame, 2 nothing.
    ''' </summary>
    Public Enum HiddenValueDisplayStyleEnumeration
        Line = 0
        Box = 1
        Blank = 2
    End Enum

    ''' <summary>
    ''' "Percent", "Number", "Answer", "Random". The exercise reads 0 percent, 1 number, 2 answer.
    ''' </summary>
    Public Enum PercentAdvancedHiddenValueType
        Percent = 0
        Number = 1
        Answer = 2
        Random = 3
    End Enum

    ''' <summary>
    ''' "Percent", "Number", "Answer", "Random". The exercise reads 0 percent, 1 number, 2 answer.
    ''' </summary>
    Public Enum PercentBasicHiddenValueType
        Percent = 0
        Number = 1
        Answer = 2
        Random = 3
    End Enum

    ''' <summary>
    ''' "Percent to Decimal", "Decimal to Percent", "Mixed".
    ''' </summary>
    Public Enum PercentDecimalConversionType
        FractionToDecimal
        DecimalToFraction
        Mixed
    End Enum

#End Region

#Region "Fractions"

    ''' <summary>
    ''' "Fraction to Decimal", "Decimal to Fraction", "Mixed"; MixedToImproper shows these as
    ''' "Mixed to Improper", "Improper to Mixed", "Mixed Task".
    ''' </summary>
    Public Enum ConversionType
        FractionToDecimal
        DecimalToFraction
        Mixed
    End Enum

    ''' <summary>
    ''' "Mixed Number", "Improper Fraction", "Stand Alone".
    ''' </summary>
    Public Enum FractionStyleEnumerationExpanded
        MixedNumber
        ImproperFraction
        StandAlone
    End Enum

    ''' <summary>
    ''' "Identify Fraction", "Shade Fraction": 0 asks to identify the fraction.
    ''' </summary>
    Public Enum FractionGridsTaskEnumeration
        IdentifyFraction = 0
        ShadeFraction = 1
    End Enum

    ''' <summary>
    ''' "Numerators", "Denominators", "Mixed": 0 hides numerators, 1 denominators, 2 either.
    ''' </summary>
    Public Enum HiddenValuesEnumeration
        Numerators = 0
        Denominators = 1
        Mixed = 2
    End Enum

    ''' <summary>
    ''' "1 Fraction", "2 Fractions", "3 Fractions": the value + 1 equivalents are shown.
    ''' </summary>
    Public Enum NumberOfFractionsEnumeration
        One = 0
        Two = 1
        Three = 2
    End Enum

    ''' <summary>
    ''' "Fractions of Whole Numbers", "Whole Numbers by Fractions", "Mixed".
    ''' </summary>
    Public Enum MultiplicationTaskEnumeration
        FractionsOfWholeNumbers
        WholeNumbersXFractions
        Mixed
    End Enum

#End Region

#Region "Algebra"

    ''' <summary>
    ''' "Left Side", "Right Side", "Mixed": Mixed draws 0 or 1 for the two sides.
    ''' </summary>
    Public Enum VariableSideEnumeration
        LeftSide = 0
        RightSide = 1
        Mixed = 2
    End Enum

    ''' <summary>
    ''' "Left", "Right", "Mixed": Mixed draws 0 or 1 for the two sides.
    ''' </summary>
    Public Enum PreAlgebraVariableSideEnumeration
        Left = 0
        Right = 1
        Mixed = 2
    End Enum

#End Region

#Region "Geometry, graphs and coordinates"

    ''' <summary>
    ''' "Small", "Medium", "Large".
    ''' </summary>
    Public Enum PerimeterAreaUnitSizeEnumeration
        Small
        Medium
        Large
    End Enum

    ''' <summary>
    ''' "Small", "Medium", "Large".
    ''' </summary>
    Public Enum UnitSizeEnumeration
        Small
        Medium
        Large
    End Enum

    ''' <summary>
    ''' "Identify Points", "Plot Points": 0 is the identify task.
    ''' </summary>
    Public Enum SingleRectangularCoordinatesTaskEnumeration
        IdentifyPoints = 0
        PlotPoints = 1
    End Enum

#End Region

#Region "Measurement and time"

    ''' <summary>
    ''' Metric unit categories. The member names are matched as text against the category names,
    ''' so they keep this spelling.
    ''' </summary>
    Public Enum MetricCategoryEnumeration
        Length
        Mass
        Capacity
    End Enum

    ''' <summary>
    ''' "Small to Large", "Small to Largest", "Large to Small", "Large to Smallest", "Mixed".
    ''' </summary>
    Public Enum MetricConversionDirectionEnumeration
        SmallToLarge
        SmallToLargest
        LargeToSmall
        LargeToSmallest
        Mixed
    End Enum

    ''' <summary>
    ''' "Lowercase", "Uppercase".
    ''' </summary>
    Public Enum MetricLiterFormatEnumeration
        Lowercase
        Uppercase
    End Enum

    ''' <summary>
    ''' "Small to Large", "Large to Small", "Mixed". A drawn direction 0 or 1 is cast back to
    ''' this type, so SmallLarge is 0 and LargeSmall is 1.
    ''' </summary>
    Public Enum USMeasureConversionDirectionEnumeration
        SmallLarge = 0
        LargeSmall = 1
        Mixed = 2
    End Enum

    ''' <summary>
    ''' "Digital to Analog", "Analog to Digital", "Mixed".
    ''' </summary>
    Public Enum TellingTimeConversionEnumeration
        DigitalToAnalog
        AnalogToDigital
        Mixed
    End Enum

    ''' <summary>
    ''' "1 Minute", "5 Minutes", "10 Minutes", "15 Minutes", "30 Minutes", "60 Minutes".
    ''' </summary>
    Public Enum TellingTimeIncrementEnumeration
        Minute1
        Minutes5
        Minutes10
        Minutes15
        Minutes30
        Minutes60
    End Enum

#End Region

#Region "Puzzles and money"

    ''' <summary>
    ''' "Addition", "Subtraction", "Addition and Subtraction".
    ''' </summary>
    Public Enum AcrossDownsOperationEnumeration
        Addition
        Subtraction
        AdditionSubtraction
    End Enum

    ''' <summary>
    ''' "2 x 2" to "10 x 10": the box has value + 2 rows and columns.
    ''' </summary>
    Public Enum AdditionBoxSizeEnumeration
        TwoX = 0
        ThreeX = 1
        FourX = 2
        FiveX = 3
        SixX = 4
        SevenX = 5
        EightX = 6
        NineX = 7
        TenX = 8
    End Enum

    ''' <summary>
    ''' "10%" to "80%": the share of hidden cells, 0 for 10% up to 7 for 80%.
    ''' </summary>
    Public Enum AdditionBoxHiddenEnumeration
        Ten = 0
        Twenty = 1
        Thirty = 2
        Forty = 3
        Fifty = 4
        Sixty = 5
        Seventy = 6
        Eighty = 7
    End Enum

    ''' <summary>
    ''' "Descending", "Ascending", "Random".
    ''' </summary>
    Public Enum CountingMoneyUnitOrderEnumeration
        Descending
        Ascending
        Random
    End Enum

    ''' <summary>
    ''' "Obverse", "Reverse", "Mixed": a coin or note draws side 0 as the obverse and 1 as the
    ''' reverse.
    ''' </summary>
    Public Enum CountingMoneyUnitSideEnumeration
        Obverse = 0
        Reverse = 1
        Mixed = 2
    End Enum

#End Region

End Namespace
