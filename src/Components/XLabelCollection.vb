' Keeps labels in the order they were added. It adds insertion with a key, lookup by key, and
' cloning or disposing of all labels together.
Imports System.Collections.ObjectModel

Namespace Components
  Public Class XLabelCollection
    Inherits Collection(Of XLabel)
    Implements IDisposable
    Implements ICloneable

    ''' <summary>
    ''' Each label is copied with XLabel.Clone, a shallow copy, so the labels in the new collection
    ''' share fonts with the originals.
    ''' </summary>
    Public Function Clone() As Object Implements System.ICloneable.Clone
      Dim col As New XLabelCollection
      Dim item As XLabel
      For i As Integer = 0 To Me.Count - 1
        item = Me.Items(i)
        col.Add(CType(item.Clone, XLabel))
      Next
      Return col
    End Function

    ''' <summary>
    ''' Keys are not checked for uniqueness, so a duplicate key is stored and lookup returns the
    ''' earlier label.
    ''' </summary>
    Public Overloads Sub Add(ByVal item As XLabel, ByVal key As String)
      If item Is Nothing Then
        Throw New ArgumentNullException("item")
      End If

      MyBase.Add(item)
      item.Key = key
    End Sub

    Public Overloads Sub Add(ByVal item As XLabel, ByVal key As String, ByVal type As String)
      If item Is Nothing Then
        Throw New ArgumentNullException("item")
      End If

      MyBase.Add(item)
      item.Key = key
      item.LabelType = type
    End Sub

    ''' <summary>
    ''' Linear search that returns the first label with a matching key, or Nothing when none
    ''' matches.
    ''' </summary>
    Default Public Overloads ReadOnly Property Item(ByVal key As String) As XLabel
      Get
        Dim lbl As XLabel
        For Each lbl In Me
          If lbl.Key = key Then
            Return lbl
          End If
        Next lbl
        Return Nothing
      End Get
    End Property

    ''' <summary>
    ''' Disposes every label, and with it each label's font, then empties the collection.
    ''' </summary>
    Protected Overridable Sub Dispose(ByVal disposing As Boolean)
      If Not Me.disposedValue Then
        If disposing Then
          Dim item As XLabel
          For Each item In Me
            If item IsNot Nothing Then
              item.Dispose()
            End If
          Next
          Me.Clear()
        End If
      End If
      Me.disposedValue = True
    End Sub

#Region " IDisposable Support "
    Private disposedValue As Boolean = False        ' To detect redundant calls

    ' This code added by Visual Basic to correctly implement the disposable pattern.
    Public Sub Dispose() Implements IDisposable.Dispose
      ' Do not change this code.  Put cleanup code in Dispose(ByVal disposing As Boolean) above.
      Dispose(True)
      GC.SuppressFinalize(Me)
    End Sub
#End Region

  End Class
End Namespace
