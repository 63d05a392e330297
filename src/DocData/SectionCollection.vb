Imports System.Collections.ObjectModel

Namespace DocData
    ''' <summary>
    ''' Keeps each section's Index equal to its position. Every insert and removal here renumbers
    ''' all sections.
    ''' </summary>
    Public Class SectionCollection : Inherits Collection(Of Section)
        Implements IDisposable, ICloneable

        Public Overloads Function Clone() As Object Implements System.ICloneable.Clone
            Dim clonedCollection As New SectionCollection
            For i As Integer = 0 To Count - 1
                Dim sourceSection As Section = Item(i)
                ' Each section is deep-copied through its own Clone, and Add numbers the copies
                ' from 0 upward.
                clonedCollection.Add(DirectCast(sourceSection.Clone, Section))
            Next
            Return clonedCollection
        End Function

        ''' <summary>
        ''' This hides the base Add, so Index is set only when the call goes through a
        ''' SectionCollection reference.
        ''' </summary>
        Public Overloads Sub Add(ByVal item As Section)
            If item Is Nothing Then Throw New ArgumentNullException("item")
            MyBase.Add(item)
            item.Index = MyBase.Count - 1
        End Sub

        ''' <summary>
        ''' shortcut to remove object at specified index
        ''' </summary>
        Public Shadows Sub RemoveItemAt(ByVal index As Integer)
            MyBase.RemoveItem(index)
            ' For example, removing 1 from three sections renumbers the remaining two as 0 and 1.
            Me.ResetIndexing()
        End Sub

        ''' <summary>
        ''' shortcut to insert object before specified index
        ''' </summary>
        Public Shadows Sub InsertBefore(ByVal index As Integer, ByVal item As Section)
            MyBase.InsertItem(index, item)
            Me.ResetIndexing()
        End Sub

        ''' <summary>
        ''' shortcut to insert object after object at specified index
        ''' </summary>
        Public Overloads Sub InsertAfter(ByVal index As Integer, ByVal item As Section)
            ' When index + 1 equals Count this appends, and an index of -1 inserts at the front.
            MyBase.Insert(index + 1, item)
            Me.ResetIndexing()
        End Sub

        ''' <summary>
        ''' updates collection indexing
        ''' </summary>
        Private Sub ResetIndexing()
            For i As Integer = 0 To MyBase.Count - 1
                MyBase.Items(i).Index = i
            Next
        End Sub

#Region "IDisposable Support"

        Private disposedValue As Boolean ' To detect redundant calls

        ' IDisposable
        Protected Overridable Sub Dispose(disposing As Boolean)
            If Not Me.disposedValue Then
                If disposing Then
                    For Each d As Section In Me
                        If d IsNot Nothing Then d.Dispose()
                    Next
                    ' The collection is cleared after disposing, so no disposed section stays
                    ' reachable through it.
                    Me.Clear()
                End If
            End If
            ' This flag is set even when disposing is False.
            Me.disposedValue = True
        End Sub

        ' This code added by Visual Basic to correctly implement the disposable pattern.
        Public Sub Dispose() Implements IDisposable.Dispose
            ' Do not change this code.  Put cleanup code in Dispose(disposing As Boolean) above.
            Dispose(True)
            GC.SuppressFinalize(Me)
        End Sub

#End Region

    End Class
End Namespace
