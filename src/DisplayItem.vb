' Holds one Item; its Dispose only drops that reference.
Imports ZallaLor.MathResourceStudio5.Items

Public Class DisplayItem


    Public Property MyDataItem As Item

    Public Sub Dispose()

        MyDataItem = Nothing

    End Sub

End Class
