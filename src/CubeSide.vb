''' <summary>
''' Holds position and size only. Cube.Draw never draws it.
''' </summary>
Public Class CubeSide
#Region "Public Public Input Properties"
    Public Property Top As Integer
    Public Property Left As Integer
    Public Property Width As Integer
    Public Property Height As Integer
#End Region

End Class
