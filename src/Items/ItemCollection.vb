Namespace Items
    ''' <summary>
    ''' The items of an element. Clone returns an ItemCollection of cloned items, where the
    ''' inherited TCollection.Clone would return a plain TCollection.
    ''' </summary>
    Public Class ItemCollection
        Inherits MyCollections.TCollection(Of Item)
        Implements ICloneable

        ''' <summary>
        ''' Each item is copied through its own Clone, so the copy shares no item with this
        ''' collection.
        ''' </summary>
        Public Shadows Function Clone() As Object Implements ICloneable.Clone
            Dim newCollection As New ItemCollection
            For Each item As Item In Me
                newCollection.Add(CType(item.Clone(), Item))
            Next
            Return newCollection
        End Function

    End Class
End Namespace
