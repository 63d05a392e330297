''' <summary>
''' Range and distribution settings for the first addend of a Make a Sum exercise, shown in the Smart
''' PropertyGrid.
''' </summary>
Public Class MakeFirstAddendProperties
    Inherits MakeSumRangeProperties

    ''' <summary>
    ''' Defaults give first addends from 1 to 10.
    ''' </summary>
    Public Sub New()
        MyBase.New(1, 10)
    End Sub

End Class
