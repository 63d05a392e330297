Namespace Geometry

    ''' <summary>
    ''' "None", "Decimal", "Common".
    ''' </summary>
    Public Enum PerimeterAreaFractionalEnumeration
        None
        Decimals
        Common
    End Enum

    ''' <summary>
    ''' "Perimeter", "Area", "Perimeter and Area".
    ''' </summary>
    Public Enum PerimeterAreaTaskEnumeration
        Perimeter
        Area
        PerimeterArea
    End Enum

    ''' <summary>
    ''' "Identify", "Identify, Sides, Vertices".
    ''' </summary>
    Public Enum PolygonsTaskEnumeration
        Identify
        IdentifySidesVertices
    End Enum

End Namespace
