''' <summary>
''' Range and distribution settings for the sum of a Make a Sum exercise, shown in the Smart
''' PropertyGrid.
''' </summary>
Public Class MakeSumProperties
    Inherits MakeSumRangeProperties

    ''' <summary>
    ''' Defaults give sums from 11 to 20.
    ''' </summary>
    Public Sub New()
        MyBase.New(11, 20)
    End Sub

End Class
