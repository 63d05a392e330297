Namespace WordProblems

    ''' <summary>
    ''' "All Numbers as Numerals", "Numbers Less than Ten as Words", "Numbers to Twenty as Words",
    ''' "All Numbers as Words". Saved as numbers, so a member keeps its value once files use it.
    ''' </summary>
    Public Enum NumberFormatType
        AllNumbersAsNumerals
        NumbersLessThanTenAsWords
        NumbersToTwentyAsWords
        AllNumbersAsWords
    End Enum

End Namespace
