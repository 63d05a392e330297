''' <summary>
''' Holds one grid cell's value and whether that cell is a hint.
''' </summary>
Public Class MagicSquaresNumber
    Property Value As Integer
    Property IsHint As Boolean
End Class
