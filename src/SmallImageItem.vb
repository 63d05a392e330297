''' <summary>
''' Index, active flag and image; Clone is a shallow MemberwiseClone, so copies share one Image.
''' </summary>
Public Class SmallImageItem
    Implements ICloneable

    Public Property Index As Integer
    Public Property Active As Boolean
    Public Property MyImage As Image

    Public Function Clone() As Object Implements ICloneable.Clone

        Return MemberwiseClone()

    End Function

End Class
