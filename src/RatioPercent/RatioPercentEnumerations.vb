Namespace RatioPercent

    ''' <summary>
    ''' "Percent", "Decimal", "Fraction", "Ratio", "Mixed".
    ''' </summary>
    Public Enum RatioConversionsDisplayedValuesEnumeration
        Percent
        Decimals
        Fraction
        Ratio
        Mixed
    End Enum

    ''' <summary>
    ''' "Part to Whole", "Part to Part".
    ''' </summary>
    Public Enum RatioConversionsRatioAsEnumeration
        PartToWhole
        PartToPart
    End Enum

End Namespace
