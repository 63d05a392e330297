Imports System.Collections.ObjectModel
Imports ZallaLor.MathResourceStudio5.MyCollections

Namespace MyCollections
#Region "Document Collection Class"
    ''' -----------------------------------------------------------------------------
    ''' Project	 : MathResourceStudio5
    ''' Class	 : Classes.Collections.DocumentCollection
    '''
    ''' Purpose	 : A collection class to hold the documents (undefined).
    ''' -----------------------------------------------------------------------------
    Public Class DocumentCollection
        Inherits Collection(Of UDocument)
        Implements IDisposable

        ''' <summary>
        ''' Adds a document to the collection.
        ''' </summary>
        ''' <param name="item">The document to be added to the collection.</param>
        ''' <exception cref="System.ArgumentNullException">
        ''' The item provided is a null reference (Nothing in Visual Basic).
        ''' </exception>
        Public Shadows Sub Add(ByVal item As UDocument)
            ' This check runs only when Add is called through a DocumentCollection reference.
            ' Because Add is shadowed, calling it through Collection(Of UDocument) or IList uses
            ' the base Add, which accepts Nothing. That is why Dispose skips Nothing items.
            If item Is Nothing Then
                Throw New ArgumentNullException("item")
            End If

            MyBase.Add(item)
        End Sub

        ''' <summary>
        ''' Gets a document from the collection based on the document's ID,
        ''' or Nothing if no document with that ID is found.
        ''' </summary>
        Default Public Overloads ReadOnly Property Item(ByVal id As Int64) As UDocument
            Get
                ' This is a linear search. If IDs repeat, the first match in collection order is
                ' returned.
                For Each document As UDocument In Me
                    If document.ID = id Then Return document
                Next

                Return Nothing
            End Get
        End Property

#Region " IDisposable Support "
        'Track whether Dispose has been called.
        Private disposedValue As Boolean = False

        ' IDisposable
        Protected Overridable Overloads Sub Dispose(ByVal disposing As Boolean)
            If Not Me.disposedValue Then
                If disposing Then
                    ' Documents are disposed first and then removed, so the collection is empty
                    ' afterwards. Later calls do nothing.
                    For Each item As UDocument In Me
                        If Not item Is Nothing Then
                            item.Dispose()
                        End If
                    Next
                    Me.Clear()
                End If
            End If
            Me.disposedValue = True
        End Sub

        ' do not change or add Overridable to these methods.
        ' put cleanup code in Dispose(ByVal disposing As Boolean) above.
        Public Overloads Sub Dispose() Implements IDisposable.Dispose
            Dispose(True)
            GC.SuppressFinalize(Me)
        End Sub
#End Region

    End Class
#End Region

End Namespace
