Imports ZallaLor.MathResourceStudio5.MyCollections

''' <summary>
''' The laid-out form of a document: one DisplaySection per data section, rebuilt by every
''' BuildDocument before pagination.
''' </summary>
Public Class DocumentDisplay
    Implements IDisposable


    Public ReadOnly Property Sections As New TCollection(Of DisplaySection)


#Region "IDisposable Support"
    Private disposedValue As Boolean ' To detect redundant calls

    ' IDisposable
    Protected Overridable Sub Dispose(disposing As Boolean)
        If Not Me.disposedValue Then
            If disposing Then
                ' Only the references are dropped: the items shown belong to the data model.
                Me.Sections.Clear()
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
