''' <summary>
''' Holds Boolean flags and a path string that are shared across the assembly through Friend fields.
''' </summary>
Friend Module MyGlobalVariables

    Friend Evaluation As Boolean
    Friend Professional As Boolean
    Friend Basic As Boolean
    Friend Facts As Boolean

    Friend OpenWithFilePath As String = String.Empty

End Module
