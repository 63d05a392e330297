Namespace BasicNumberOperations

    ''' <summary>
    ''' How questions are matched to answers: "Letters", "Lines", "Letters and Lines".
    ''' </summary>
    Public Enum MatchingEnumeration
        Letters
        Lines
        LettersAndLines
    End Enum

    ''' <summary>
    ''' The single operation of one match-up question.
    ''' </summary>
    Public Enum OperationEnumeration
        Addition
        Subtraction
        Multiplication
        Division
    End Enum

End Namespace
