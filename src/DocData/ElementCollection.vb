' Keeps an ordered list of document elements whose Index property matches their list position. Add
' sets Index for the new last element, and RemoveItemAt, InsertBefore and InsertAfter renumber
' every element after changing the list. Clone copies each element, and Dispose disposes each one.
Imports System
Imports Microsoft.VisualBasic

Namespace DocData
Public Class ElementCollection
    Inherits System.Collections.ObjectModel.Collection(Of Element)
    Implements ICloneable, IDisposable

    Public Function Clone() As Object Implements ICloneable.Clone
        Dim clonedCollection As ElementCollection = New ElementCollection()
        Dim tempElement As Element
        Dim i As Integer

        For i = 0 To Count - 1
            tempElement = Items(i)
            ' Goes through Add, so the copies get fresh indexes 0 to Count - 1.
            clonedCollection.Add(CType(tempElement.Clone(), Element))
        Next

        Return clonedCollection

    End Function
    Public Overloads Sub Add(ByVal item As Element)
        If item Is Nothing Then
            Throw New ArgumentNullException("item")
        End If
        MyBase.Add(item)
        ' Set after the add, so the first element gets 0. Declared Overloads, so Add called
        ' through a base Collection(Of Element) reference does not set Index.
        item.Index = Count - 1
    End Sub
    Public Sub RemoveItemAt(ByVal index As Integer)
        MyBase.RemoveItem(index)
        ResetIndexing()
    End Sub
    Public Sub InsertBefore(ByVal index As Integer, ByVal item As Element)
        Insert(index, item)
        ResetIndexing()
    End Sub
    Public Sub InsertAfter(ByVal index As Integer, ByVal item As Element)
        ' For example, with 3 elements, InsertAfter(2, e) inserts at 3, appending e with Index 3.
        Insert(index + 1, item)
        ResetIndexing()
    End Sub
    Private Sub ResetIndexing()
        Dim i As Integer
        For i = 0 To Count - 1
            Items(i).Index = i
        Next
    End Sub
#Region "Dispose"
    Private disposedValue As Boolean
    Protected Overridable Sub Dispose(ByVal disposing As Boolean)
        If Not Me.disposedValue Then
            If disposing Then
                With Me.GetEnumerator()
                    Dim e As Element
                    Do While (.MoveNext = True)
                        e = .Current
                        e.Dispose()
                    Loop
                End With
            End If
        End If
        Me.disposedValue = True
    End Sub
#Region " IDisposable Support "
    Public Sub Dispose() Implements IDisposable.Dispose
        ' Do not change this code. Put cleanup code in the above Dispose(disposing As Boolean) method
        Dispose(True)
        GC.SuppressFinalize(Me)
    End Sub
#End Region
#End Region
End Class
End Namespace
