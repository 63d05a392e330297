''' <summary>
''' Holds one exercise's number, question text and answer text. Clone makes a member-wise copy.
''' </summary>
Public Class BaseTenBlocksValueSet
    Implements System.ICloneable

    Public Property NumericValue As Integer
    Public Property Question As String
    Public Property Answer As String

    Public Function Clone() As Object Implements System.ICloneable.Clone
        Dim myClone As BaseTenBlocksValueSet = Me.MemberwiseClone
        Return myClone
    End Function
End Class
