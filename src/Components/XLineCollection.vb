' Keeps lines in the order they were added, with insertion by key, lookup by key, and cloning or
' disposing of the whole collection.
Imports System.Collections.ObjectModel

Namespace Components
  Public Class XLineCollection
    Inherits Collection(Of XLine)
    Implements ICloneable
    Implements IDisposable

    ''' <summary>
    ''' Each line is copied with XLine.Clone, so the new collection's lines can be edited without
    ''' touching the originals.
    ''' </summary>
    Public Function Clone() As Object Implements System.ICloneable.Clone
      Dim col As New XLineCollection
      Dim item As XLine
      For i As Integer = 0 To Me.Count - 1
        item = Me.Items(i)
        col.Add(CType(item.Clone, XLine))
      Next
      Return col
    End Function

    ''' <summary>
    ''' The key is set after adding and is not checked for uniqueness.
    ''' </summary>
    Public Overloads Sub Add(ByVal item As XLine, ByVal key As String)
      If item Is Nothing Then
        Throw New ArgumentNullException("item")
      End If

      MyBase.Add(item)
      item.Key = key
    End Sub

    ''' <summary>
    ''' Linear search that returns the first line with a matching key, or Nothing when none matches.
    ''' </summary>
    Default Public Overloads ReadOnly Property Item(ByVal key As String) As XLine
      Get
        Dim line As XLine
        For Each line In Me
          If line.Key = key Then
            Return line
          End If
        Next line
        Return Nothing
      End Get
    End Property

    ''' <summary>
    ''' Disposes each line and then empties the collection.
    ''' </summary>
    Protected Overridable Sub Dispose(ByVal disposing As Boolean)
      If Not Me.disposedValue Then
        If disposing Then
          Dim item As XLine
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
