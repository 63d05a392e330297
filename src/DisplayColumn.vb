' Holds one column of DisplayElement objects with integer size and position values and a white
' default background; Dispose releases the element collection.
Imports ZallaLor.MathResourceStudio5.MyCollections

Public Class DisplayColumn
    Implements IDisposable


    Public ReadOnly Property Elements As New TCollection(Of DisplayElement)
    Public Property SectionIndex As Integer
    Public Property Width As Integer
    Public Property Height As Integer
    Public Property Left As Integer
    Public Property CurrentTop As Integer
    Public Property CurrentLeft As Integer
    Public Property BackgroundColor As Color = Color.White


#Region "IDisposable Support"
    Private disposedValue As Boolean ' To detect redundant calls

    ' IDisposable
    Protected Overridable Sub Dispose(disposing As Boolean)
        ' Guards against repeated calls, so Elements is disposed at most once.
        If Not Me.disposedValue Then
            ' Only an explicit Dispose call passes True; with False the managed collection is left
            ' alone.
            If disposing Then
                Me.Elements.Dispose()
            End If

        End If
        Me.disposedValue = True
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        ' Do not change this code.  Put cleanup code in Dispose(disposing As Boolean) above.
        Dispose(True)
        GC.SuppressFinalize(Me)
    End Sub
#End Region
End Class
