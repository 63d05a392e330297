''' <summary>
''' Keeps a cloned snapshot of the current document plus undo and redo lists, each used as a stack
''' whose top is the last item. AddToStack records a new state, and UndoPull and RedoPull step back
''' and forward by swapping CurrentDocData with a stack top. Every value coming in or going out is
''' cloned, so later edits by the caller do not alter stored snapshots.
''' </summary>
Public Class UndoRedo
    Private _currentDocData As MathResourceStudio5.DocData.DocumentData
    Public Property CurrentDocData() As MathResourceStudio5.DocData.DocumentData
        Get
            Return _currentDocData
        End Get
        Set(ByVal value As MathResourceStudio5.DocData.DocumentData)
            _currentDocData = value
        End Set
    End Property

    Private _undoStack As New MyCollections.TCollection(Of MathResourceStudio5.DocData.DocumentData)
    Public ReadOnly Property UndoStack() As MyCollections.TCollection(Of MathResourceStudio5.DocData.DocumentData)
        Get
            Return _undoStack
        End Get
    End Property

    Private _redoStack As New MyCollections.TCollection(Of MathResourceStudio5.DocData.DocumentData)
    Public ReadOnly Property RedoStack() As MyCollections.TCollection(Of MathResourceStudio5.DocData.DocumentData)
        Get
            Return _redoStack
        End Get
    End Property

    Public Sub SetCurrent(ByVal docData As MathResourceStudio5.DocData.DocumentData)
        If docData Is Nothing Then
            Throw New System.ArgumentNullException("docData")
        End If
        Dim newDocumentData As MathResourceStudio5.DocData.DocumentData = DirectCast(docData.Clone(), MathResourceStudio5.DocData.DocumentData)
        Me.CurrentDocData = newDocumentData
    End Sub

    ''' <summary>
    ''' Any new state clears the redo history. If CurrentDocData is still Nothing, nothing is pushed
    ''' and the new state simply becomes current.
    ''' </summary>
    Public Sub AddToStack(ByVal docData As MathResourceStudio5.DocData.DocumentData)
        RedoStack.Clear()

        If Not (CurrentDocData Is Nothing) Then
            UndoStack.Add(CurrentDocData)
        End If

        Dim newDocumentData As MathResourceStudio5.DocData.DocumentData = DirectCast(docData.Clone(), MathResourceStudio5.DocData.DocumentData)
        Me.CurrentDocData = newDocumentData

        RemoveStackBottom()
    End Sub

    Public Function UndoPull() As MathResourceStudio5.DocData.DocumentData
        If UndoStack.Count = 0 Then
            Return Nothing
        End If

        ' The state being undone moves to the redo list, the undo top becomes current, and the
        ' caller receives a clone of it.
        RedoStack.Add(CurrentDocData)

        Dim MostRecentItem As MathResourceStudio5.DocData.DocumentData = UndoStack.Item(UndoStack.Count - 1)
        Me.CurrentDocData = MostRecentItem

        Dim newDocumentData As MathResourceStudio5.DocData.DocumentData = DirectCast(MostRecentItem.Clone(), MathResourceStudio5.DocData.DocumentData)

        UndoStack.Remove(MostRecentItem)
        Return newDocumentData
    End Function

    Public Function RedoPull() As MathResourceStudio5.DocData.DocumentData
        ' Needs at least one redo entry, because the top is read at index Count - 1.
        Dim MostRecentItem As MathResourceStudio5.DocData.DocumentData = RedoStack.Item(RedoStack.Count - 1)
        UndoStack.Add(CurrentDocData)

        Me.CurrentDocData = MostRecentItem

        Dim newDocumentData As MathResourceStudio5.DocData.DocumentData = DirectCast(MostRecentItem.Clone(), MathResourceStudio5.DocData.DocumentData)

        RedoStack.Remove(MostRecentItem)
        Return newDocumentData
    End Function


    Private Sub RemoveStackBottom()
        ' When AddToStack pushes a sixth snapshot, the oldest one at index 0 is dropped, which
        ' keeps five undo steps.
        If UndoStack.Count > 5 Then
            UndoStack.RemoveAt(0)
        End If
    End Sub

    ''' <summary>
    ''' After Close both lists are Nothing, so this instance cannot be used again.
    ''' </summary>
    Public Sub Close()
        UndoStack.Clear()
        Me._undoStack = Nothing

        RedoStack.Clear()
        Me._redoStack = Nothing

        CurrentDocData = Nothing
    End Sub
End Class
