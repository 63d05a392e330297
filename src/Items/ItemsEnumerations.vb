Namespace Items

    ''' <summary>
    ''' Format style of an exercise item. No style is named yet.
    ''' </summary>
    Public Enum ExerciseFormatStyleEnumeration
        None
    End Enum

End Namespace
