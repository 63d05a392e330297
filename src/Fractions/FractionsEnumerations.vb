Namespace Fractions

    ''' <summary>
    ''' "Identify Fraction", "Shade Fraction".
    ''' </summary>
    Public Enum FractionRectanglesTaskEnumeration
        IdentifyFraction
        ShadeFraction
    End Enum

    ''' <summary>
    ''' "Whole Numbers by Fractions", "Fractions by Whole Numbers", "Mixed".
    ''' </summary>
    Public Enum TaskEnumeration
        WholeNumbersByFractions
        FractionsByWholeNumbers
        Mixed
    End Enum

End Namespace
