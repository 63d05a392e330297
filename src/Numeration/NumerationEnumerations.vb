Namespace Numeration

    ''' <summary>
    ''' "Ascending", "Descending".
    ''' </summary>
    Public Enum CountingPatternsDirectionEnumeration
        Ascend
        Descend
    End Enum

End Namespace
