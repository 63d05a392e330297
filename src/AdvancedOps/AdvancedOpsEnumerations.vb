Namespace AdvancedOps

    ''' <summary>
    ''' The kind of a component of a multiple-operations expression. Expressions are saved with
    ''' these numbers, so a member keeps its value once files use it.
    ''' </summary>
    Public Enum AdvancedOpsComponentTypeEnumeration
        NumberInteger
        NumberDecimal
        Exponent
        ExpSymbol
        LeftParenthesis
        RightParenthesis
        LeftBracket
        RightBracket
        SymbolMultiply
        SymbolDivision
        SymbolAddition
        SymbolSubtraction
        LeftCurlyBrace
        RightCurlyBrace
        SymbolEquivalent
        Solution
    End Enum

End Namespace
