Namespace Puzzles

    ''' <summary>
    ''' "2 x 2", "3 x 3", "4 x 4", "5 x 5": the box has value + 2 rows and columns.
    ''' </summary>
    Public Enum MultiplicationBoxSizeEnumeration
        TwoX = 0
        ThreeX = 1
        FourX = 2
        FiveX = 3
    End Enum

    ''' <summary>
    ''' "10%" to "80%": the share of hidden cells, 0 for 10% up to 7 for 80%.
    ''' </summary>
    Public Enum MultiplicationBoxHiddenEnumeration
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
    ''' "Addition", "Subtraction".
    ''' </summary>
    Public Enum SecretTrailsOperationEnumeration
        Addition
        Subtraction
    End Enum

    ''' <summary>
    ''' "3 x 3", "4 x 4".
    ''' </summary>
    Public Enum SecretTrailsTrailSizeEnumeration
        ThreeXThree
        FourXFour
    End Enum

End Namespace
