' Options of the exercise sets whose files name them without importing Enumerations. The
' comment of each enum gives the strings its property shows, which follow the declaration
' order. Values are saved as numbers, so a member keeps its value once files use it.

''' <summary>
''' "Inside", "Outside", "Inside and Outside".
''' </summary>
Public Enum AnglesEnumeration
    Inside
    Outside
    InsideAndOutside
End Enum

''' <summary>
''' "1 Degree", "5 Degrees", "10 Degrees", "15 Degrees".
''' </summary>
Public Enum AnglesIncrementEnumeration
    Degrees1
    Degrees5
    Degrees10
    Degrees15
End Enum

''' <summary>
''' "Classify", "Measure", "Classify and Measure".
''' </summary>
Public Enum AnglesTaskEnumeration
    Classify
    Measure
    ClassifyAndMeasure
End Enum

''' <summary>
''' "Circle Smallest", "Circle Biggest", "Circle Smallest and Biggest", "Circle Odd",
''' "Circle Even".
''' </summary>
Public Enum CircleNumbersEnumeration
    Smallest
    Biggest
    SmallestBiggest
    Odd
    Even
End Enum

''' <summary>
''' "Mixed", "Matched".
''' </summary>
Public Enum CircleNumbersGroupingEnumeration
    Mixed = 0
    Matched = 1
End Enum

''' <summary>
''' "Radius", "Diameter", "Radius and Diameter".
''' </summary>
Public Enum CirclesDisplayedValuesEnumeration
    Radius
    Diameter
    RadiusAndDiameter
End Enum

''' <summary>
''' "Circumference", "Area", "Circumference and Area".
''' </summary>
Public Enum CirclesTaskEnumeration
    Circumference
    Area
    CircumferenceAndArea
End Enum

''' <summary>
''' The single operation of one input/output table.
''' </summary>
Public Enum InputOutputOperationEnumeration
    Addition
    Subtraction
    Multiplication
    Division
End Enum

''' <summary>
''' "3 x 3", "4 x 4".
''' </summary>
Public Enum MagicSquaresSizeEnumeration
    ThreeXThree
    FourXFour
End Enum

''' <summary>
''' The operation of one value set, on the codes GetSelectedOperationArray builds: 1 mean,
''' 2 median, 3 mode, 4 range.
''' </summary>
Public Enum MeanMedianModeOperations
    Mean = 1
    Median = 2
    Mode = 3
    Range = 4
End Enum

''' <summary>
''' "1000", "100", "10", ".1", ".01", ".001": one check box bit each.
''' </summary>
<Flags()> _
Public Enum MultiplierEnumerations
    OneThousand = 1
    OneHundred = 2
    Ten = 4
    OneTenth = 8
    OneHundredth = 16
    OneThousandth = 32
End Enum

''' <summary>
''' "Mixed", "Matched".
''' </summary>
Public Enum OrderingNumbersGroupingEnumeration
    Mixed = 0
    Matched = 1
End Enum

''' <summary>
''' "Least to Greatest", "Greatest to Least".
''' </summary>
Public Enum OrderingNumbersOrderEnumeration
    LeastToGreatest
    GreatestToLeast
End Enum

''' <summary>
''' Property grid row ids used by CountHowMany: 1 a plain value, 12 the EditElement1 button.
''' </summary>
Public Enum PropertyType
    List = 1
    Text = 12
End Enum

''' <summary>
''' The single operation of one quick facts value set.
''' </summary>
Public Enum QuickFactsOperationEnumeration
    Addition
    Subtraction
    Multiplication
    Division
End Enum

''' <summary>
''' Task of a scientific notation value set. No task is named yet.
''' </summary>
Public Enum ScientificNotationTaskEnumeration
    None
End Enum

''' <summary>
''' "12 Hour", "24 Hour".
''' </summary>
Public Enum TimeClockEnumeration
    Hour12
    Hour24
End Enum

''' <summary>
''' "12:00", "1200".
''' </summary>
Public Enum TimeFormat24HourEnumeration
    Colon
    NoColon
End Enum

''' <summary>
''' "Standard", "Minimal", "Roman Numeral", "No Minute Ticks": one check box bit each.
''' </summary>
<Flags()> _
Public Enum TimePassagesClockFaceEnumerations
    Standard = 1
    Minimal = 2
    RomanNumeral = 4
    NoMinuteTicks = 8
End Enum

''' <summary>
''' "1 Minute", "5 Minutes", "10 Minutes", "15 Minutes", "30 Minutes", "60 Minutes".
''' </summary>
Public Enum TimePassagesIncrementEnumeration
    Minute1
    Minutes5
    Minutes10
    Minutes15
    Minutes30
    Minutes60
End Enum

''' <summary>
''' "What time will it be?", "What time was it?", "Mixed". Mixed draws 0 or 1 and casts it to
''' this type, so the two single tasks are 0 and 1.
''' </summary>
Public Enum TimePassagesTaskEnumeration
    TimeFuture = 0
    TimePast = 1
    Mixed = 2
End Enum

''' <summary>
''' "Remainders", "No Remainders", "Decimal Remainders".
''' </summary>
Public Enum USMeasureRemaindersEnumeration
    Remainders
    NoRemainders
    DecimalRemainders
End Enum

''' <summary>
''' The number-word sets of the options, in the order of their combo box (the selected index is
''' stored as the number).
''' </summary>
Public Enum NumberWordSet
    English
    French
    Spanish
    Alternate1
    Alternate2
    Alternate3
End Enum
