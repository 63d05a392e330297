Namespace Geometry.Pythagorean

    ''' <summary>
    ''' The side a Pythagorean value set asks for, on the numbers its MissingSide holds: 0 base,
    ''' 1 side, 2 hypotenuse.
    ''' </summary>
    Public Enum PythagoreanTheoremMissingSide
        Base = 0
        Side = 1
        Hypotenuse = 2
    End Enum

End Namespace
