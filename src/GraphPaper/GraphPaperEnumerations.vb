Namespace GraphPaper

    ''' <summary>
    ''' Axis labels: "Numeric", "Alphabetic".
    ''' </summary>
    Public Enum GraphingCoordinateStyleEnumeration
        Numbers
        Letters
    End Enum

    ''' <summary>
    ''' Grid lines: "Solid", "Dots".
    ''' </summary>
    Public Enum GraphingLineStyleEnumeration
        Solid
        Dots
    End Enum

    ''' <summary>
    ''' Axis order: "Ascending", "Descending".
    ''' </summary>
    Public Enum GraphingOrderEnumeration
        Ascending
        Descending
    End Enum

End Namespace
