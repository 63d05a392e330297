''' <summary>
''' One catalog entry holding data only, with no validation; any text property that is never
''' assigned keeps an empty string.
''' </summary>
Friend Class SetReference
    Implements IDisposable

    ' The fully qualified class name
    Friend Property ClassName() As String = String.Empty

    ' The name of the worksheet set
    Friend Property ListName() As String = String.Empty

    ' The main category.
    Friend Property ListCategory() As String = String.Empty

    ' The subcategory
    Public Property SubCategory() As String = String.Empty

    ' Flag to determine if part of the Basic Set
    Public Property BasicSet() As Boolean

    ' Flag to determine if part of the Facts Set
    Public Property FactsSet() As Boolean

#Region " IDisposable Support "

    ''' <summary>
    ''' Holds no resources, so disposing only sets the flag.
    ''' </summary>
    Protected Overridable Overloads Sub Dispose(ByVal disposing As Boolean)

        If Not disposedValue Then
            If disposing Then
            End If
        End If
        disposedValue = True
    End Sub

    Private disposedValue As Boolean   ' To detect redundant calls

    ''' <summary>
    ''' Standard Implementation of IDisposable
    ''' </summary>
    Public Overloads Sub Dispose() Implements IDisposable.Dispose
        Dispose(True)
        GC.SuppressFinalize(Me)
    End Sub
#End Region

End Class
