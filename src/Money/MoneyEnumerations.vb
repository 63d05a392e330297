Namespace Money

    ''' <summary>
    ''' "AUD", "CAD", "EUR", "GBP", "NZD", "USD", "Generic", "Custom".
    ''' </summary>
    Public Enum CountingMoneyCurrencyEnumeration
        Australian
        Canadian
        European
        GreatBritain
        NewZealand
        UnitedStates
        Generic
        Custom
    End Enum

    ''' <summary>
    ''' "Dollar", "Pound", "Euro".
    ''' </summary>
    Public Enum MoneyInWordsCurrencyEnumeration
        Dollar
        Pound
        Euro
    End Enum

    ''' <summary>
    ''' "Standard to Words", "Words to Standard": task 0 asks for the words.
    ''' </summary>
    Public Enum MoneyInWordsTaskEnumeration
        StandardToWords = 0
        WordsToStandard = 1
    End Enum

End Namespace
