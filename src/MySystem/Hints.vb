' Keeps an ordered list of Hint flags and decides which ones are active. Both Get methods clear
' Items, create itemCount inactive hints, then activate a number of them set by the option, using
' either a scrambled index list from MyMath.Utilities or a random starting point for an adjacent
' run. WriteDataToXml saves the flags as hint elements under one Hints element, and
' ReadDataFromXml appends hints read back from such nodes.
Imports System.Xml.XPath
Imports System.Xml
Namespace MySystem
Public Class Hints : Implements ICloneable
    Private _items As New MyCollections.TCollection(Of Hint)
    Public ReadOnly Property Items() As MyCollections.TCollection(Of Hint)
        Get
            Return _items
        End Get
    End Property
    Public Sub GetRandomHints(ByVal itemCount As Integer, ByVal hints As Enumerations.HintsEnumeration)
        Dim hint As Hint
        Dim activeCount As Integer
        ' Integer division truncates: with 23 items, Ten gives 2, Twenty 4, TwentyFive 5,
        ' ThirtyThree 7, Fifty 11 and Hundred 23; an unlisted value leaves the count at 0.
        Select Case hints
            Case Enumerations.HintsEnumeration.None
                activeCount = itemCount
            Case Enumerations.HintsEnumeration.Ten
                activeCount = itemCount \ 10
            Case Enumerations.HintsEnumeration.Twenty
                activeCount = itemCount \ 5
            Case Enumerations.HintsEnumeration.TwentyFive
                activeCount = itemCount \ 4
            Case Enumerations.HintsEnumeration.ThirtyThree
                activeCount = itemCount \ 3
            Case Enumerations.HintsEnumeration.Fifty
                activeCount = itemCount \ 2
            Case Enumerations.HintsEnumeration.Hundred
                activeCount = itemCount
        End Select
        Items.Clear()
        For i As Integer = 0 To itemCount - 1
            hint = New Hint
            Items.Add(hint)
        Next
        ' None still fills Items, but skips activation, so every hint stays inactive.
        If hints <> Enumerations.HintsEnumeration.None Then
            ' The first activeCount entries of the list returned for itemCount are used as
            ' positions in Items, so that list must hold at least activeCount valid indexes.
            Dim shuffledIndexes As MyCollections.TCollection(Of Integer) = MyMath.Utilities.GetScrambledIntegers(itemCount)
            For i As Integer = 0 To activeCount - 1
                Items.Item(shuffledIndexes.Item(i)).Active = True
            Next
        End If
    End Sub

    ''' <summary>
    ''' Rebuilds Items, then activates 2, 3 or 4 hints. The Consecutive options use an adjacent run, for
    ''' example 10 items with Consecutive3 gives three neighbouring hints. The Random options use
    ''' scattered positions.
    ''' </summary>
    Public Sub GetRandomCountingHints(ByVal itemCount As Integer, ByVal hints As Enumerations.CountingHintsEnumeration)
        Dim hint As Hint
        Dim activeCount As Integer
        ' An unlisted value leaves activeCount at 0, which falls to the scattered branch and
        ' activates nothing.
        Select Case hints
            Case Enumerations.CountingHintsEnumeration.Consecutive2
                activeCount = 2
            Case Enumerations.CountingHintsEnumeration.Consecutive3
                activeCount = 3
            Case Enumerations.CountingHintsEnumeration.Consecutive4
                activeCount = 4
            Case Enumerations.CountingHintsEnumeration.Random2
                activeCount = 2
            Case Enumerations.CountingHintsEnumeration.Random3
                activeCount = 3
            Case Enumerations.CountingHintsEnumeration.Random4
                activeCount = 4
        End Select
        Items.Clear()
        For i As Integer = 0 To itemCount - 1
            hint = New Hint
            Items.Add(hint)
        Next

        ' All three comparisons are evaluated, with no side effects, so this acts the same as
        ' OrElse.
        If hints = Enumerations.CountingHintsEnumeration.Consecutive2 Or hints = Enumerations.CountingHintsEnumeration.Consecutive3 Or hints = Enumerations.CountingHintsEnumeration.Consecutive4 Then
            ' The run ends at start + activeCount - 1, so start must not exceed itemCount - activeCount.
            Dim start As Integer = MyMath.Utilities.GetRandomInteger(0, itemCount - activeCount)
            ' With 10 items and Consecutive3, a start of 7 marks indexes 7, 8 and 9, the last run
            ' that fits.
            For i As Integer = start To start + activeCount - 1
                Items.Item(i).Active = True
            Next
        Else
            Dim shuffledIndexes As MyCollections.TCollection(Of Integer) = MyMath.Utilities.GetScrambledIntegers(itemCount)
            For i As Integer = 0 To activeCount - 1
                Items.Item(shuffledIndexes.Item(i)).Active = True
            Next
        End If
    End Sub
    ''' <summary>
    ''' Produces one hint element per item with index set to its list position and value set to True
    ''' or False, all inside a Hints element; a Nothing writer gets nothing written. Both caught
    ''' exception types go to Exceptions.Handle, and the same writer is still returned in whatever
    ''' state the failure left it.
    ''' </summary>
    Public Function WriteDataToXml(ByVal writer As Xml.XmlTextWriter) As Xml.XmlTextWriter
        Dim i As Integer
        Try
            If Not writer Is Nothing Then
                writer.WriteStartElement("Hints")
                For Each hint As Hint In Items
                    writer.WriteStartElement("hint")
                    writer.WriteAttributeString("index", CStr(i))
                    writer.WriteAttributeString("value", CStr(hint.Active))
                    writer.WriteEndElement()
                    i += 1
                Next
                writer.WriteEndElement()
            End If
            Return writer
        Catch invOp As InvalidOperationException
            Exceptions.Handle(invOp)
            Return writer
        Catch argEx As ArgumentException
            Exceptions.Handle(argEx)
            Return writer
        End Try
    End Function

    ''' <summary>
    ''' Adds to Items without clearing it, so reading into a filled Hints keeps the old hints and
    ''' appends the new ones after them.
    ''' </summary>
    Public Sub ReadDataFromXml(ByVal iterator As XPathNodeIterator)
        If Not iterator Is Nothing Then
            If iterator.Count > 0 Then
                While iterator.MoveNext
                    Dim attributes As XPathNodeIterator
                    attributes = iterator.Current.SelectChildren(XPathNodeType.Element)
                    ' Moving to the first and then the next attribute relies on value following
                    ' index, the order WriteDataToXml writes them in.
                    attributes.Current.MoveToFirstAttribute()
                    attributes.Current.MoveToNextAttribute()
                    Dim hint As New Hint
                    ' CBool accepts "True" or "False"; any other text throws InvalidCastException,
                    ' which is not caught here.
                    hint.Active = CBool(attributes.Current.Value)
                    Me.Items.Add(hint)
                End While
            End If
        End If
    End Sub

#Region "ICloneable"
    ''' <summary>
    ''' The memberwise copy would share _items, so the copy is given the result of _items.Clone
    ''' instead of the original reference.
    ''' </summary>
    Public Function Clone() As Object Implements System.ICloneable.Clone
        Dim newObj As Hints = CType(MemberwiseClone(), Hints)
        newObj._items = CType(_items.Clone, MyCollections.TCollection(Of Hint))
        Return newObj
    End Function

#End Region

End Class
End Namespace
