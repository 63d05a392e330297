Namespace Algebra

    ''' <summary>
    ''' The kind of a component of an equation. Equations are saved with these numbers, so a
    ''' member keeps its value once files use it.
    ''' </summary>
    Public Enum AlgebraComponentTypeEnumeration
        Variable
        NumberInteger
        NumberDecimal
        Exponent
        LeftParenthesis
        RightParenthesis
        SymbolMultiply
        SymbolDivision
        SymbolAddition
        SymbolSubtraction
        LeftBracket
        RightBracket
        LeftCurlyBrace
        RightCurlyBrace
        SymbolEquivalent
        Solution
        Answer
    End Enum

End Namespace
