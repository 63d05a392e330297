' Extends Collection(Of T) with in-place sorting, XML persistence, cloning and disposal, each
' acting only on the items that implement the matching interface. WriteXml and ReadXml work as a
' pair. WriteXml wraps each IWriteRead item's own output in one element, named by the caller, in a
' fixed namespace. ReadXml finds that element again and rebuilds one item per child element. An
' item lacking IWriteRead, ICloneable or IDisposable is passed over by the method concerned rather
' than raising an error.
Imports System.Collections.ObjectModel
Imports System.Xml.XPath

Namespace MyCollections
#Region "TCollection Class"
    ''' -----------------------------------------------------------------------------
    ''' Project	 : MathResourceStudio5
    ''' Class	 : Classes.Collections.TCollection
    '''
    ''' Purpose	 : A recyclable base collection class.
    ''' -----------------------------------------------------------------------------
    Public Class TCollection(Of TGenericType)
        Inherits ObjectModel.Collection(Of TGenericType)
        Implements ICloneable, IDisposable

#Region " Collection Methods "
        Public Overloads Sub Sort()
            ' The parameterless Collection(Of T) constructor wraps a new List(Of T), so this cast
            ' succeeds and the sort reorders the stored items in place, here with the item type's
            ' default comparer.
            CType(Items, List(Of TGenericType)).Sort()
        End Sub

        Public Overloads Sub Sort(ByVal comparer As IComparer(Of TGenericType))
            CType(Items, List(Of TGenericType)).Sort(comparer)
        End Sub

        Public Overloads Sub Sort(ByVal index As Integer, ByVal count As Integer, ByVal comparer As IComparer(Of TGenericType))
            ' index and count select a sub-range to sort, and List.Sort throws if that range runs
            ' past the last item.
            CType(Items, List(Of TGenericType)).Sort(index, count, comparer)
        End Sub

        Public Overloads Sub Sort(ByVal comparison As Comparison(Of TGenericType))
            CType(Items, List(Of TGenericType)).Sort(comparison)
        End Sub

#End Region

#Region "IWriteRead"

        Public Function WriteXml(ByVal writer As System.Xml.XmlTextWriter, ByVal name As String) As System.Xml.XmlTextWriter
            ' With no writer, nothing is written and Nothing is returned.
            If writer Is Nothing Then Return writer

            Dim xIWriteRead As IWriteRead
            Dim theType As System.Type
            Dim TObject As TGenericType

            'Write collection element and its descendants.
            writer.WriteStartElement(name, "http://www.worksheetpublisher.example")
            For Each TObject In Me
                ' The interface is found by name, ignoring case, so an item without IWriteRead is
                ' left out of the output instead of failing on the cast.
                theType = TObject.GetType.GetInterface("IWriteRead", True)
                If Not theType Is Nothing Then
                    xIWriteRead = CType(TObject, IWriteRead)
                    ' Each item returns the writer it used, and that writer is carried to the next
                    ' item and finally returned to the caller.
                    writer = xIWriteRead.WriteXml(writer)
                End If
            Next
            writer.WriteEndElement()

            Return writer
        End Function

        Public Sub ReadXml(ByVal myIterator As XPathNodeIterator, ByVal name As String, ByVal className As String)
            If myIterator Is Nothing Then Exit Sub

            Dim xIterator As XPathNodeIterator
            Dim xIteratorSub As XPathNodeIterator
            Dim theType As System.Type

            Try
                'Select node for this collection and get its descendants
                xIterator = myIterator.Current.SelectDescendants(name, "http://www.worksheetpublisher.example", True)
                ' Because matchSelf is True, the current node itself can match; if no element of
                ' this name exists, the collection is left unchanged.
                If xIterator.Count = 0 Then Exit Sub
                ' Only the first match is read. Each of its element children becomes one item of
                ' the className type, whatever that child element is called.
                xIterator.MoveNext()

                'Select next descendant nodes to be added
                xIteratorSub = xIterator.Current.SelectChildren(XPathNodeType.Element)

                Do While xIteratorSub.MoveNext
                    'Assign a New() item for this object
                    Dim myType As String = "ZallaLor.MathResourceStudio5." & className
                    ' The type name is the fixed namespace prefix plus className. For example,
                    ' className "XLabel" gives "ZallaLor.MathResourceStudio5.XLabel".
                    Dim item As Object = Utilities.CreateInstance(myType)

                    'Cast item to an interface to access properties
                    theType = item.GetType.GetInterface("IWriteRead", True)
                    If Not theType Is Nothing Then
                        Dim xIWriteRead As IWriteRead = CType(item, IWriteRead)
                        ' The item gets a clone of the child iterator, so it can move its copy
                        ' freely without shifting this loop's position.
                        xIWriteRead.ReadXml(xIteratorSub.Clone)
                        ' Items.Add appends straight to the inner list, skipping InsertItem.
                        ' Existing items are kept, so reading twice adds a second set.
                        Me.Items.Add(CType(xIWriteRead, TGenericType))
                    End If
                Loop

            Finally
            End Try
        End Sub

#End Region '/ IWriteRead

        Public Overloads Function Clone() As Object Implements ICloneable.Clone
            ' The copy is always a plain TCollection of the same item type, even when Me is a
            ' derived class.
            Dim theCollection As New TCollection(Of TGenericType)
            Dim theType As System.Type
            Dim TObject As TGenericType
            For Each TObject In Me
                ' Only ICloneable items are copied, in their original order, so the copy can hold
                ' fewer items. How deep each copy goes depends on that item's own Clone.
                theType = TObject.GetType.GetInterface("ICloneable", True)
                If Not theType Is Nothing Then
                    Dim xICloneable As ICloneable = CType(TObject, ICloneable)
                    theCollection.Add(xICloneable.Clone)
                End If
            Next
            Return theCollection
        End Function

#Region " IDisposable Support "
        'Track whether Dispose has been called.
        Private disposedValue As Boolean = False

        ' IDisposable
        Protected Overridable Overloads Sub Dispose(ByVal disposing As Boolean)
            If Not Me.disposedValue Then
                If disposing Then
                    Dim theType As System.Type
                    Dim TObject As TGenericType
                    ' Every item that implements IDisposable is disposed, but all items remain in
                    ' the collection afterwards.
                    For Each TObject In Me
                        theType = TObject.GetType.GetInterface("IDisposable", True)
                        If Not theType Is Nothing Then
                            Dim xIDisposable As IDisposable = CType(TObject, IDisposable)
                            xIDisposable.Dispose()
                        End If
                    Next
                End If
            End If
            ' This flag is set even when disposing is False, so any later call does nothing.
            Me.disposedValue = True
        End Sub

#Region " IDisposable Support "
        ' Do not change or add Overridable to these methods.
        ' Put cleanup code in Dispose(ByVal disposing As Boolean) above.
        Public Overloads Sub Dispose() Implements IDisposable.Dispose
            ' Dispose(True) releases the items, and SuppressFinalize then tells the runtime that
            ' no finalizer needs to run for this instance.
            Dispose(True)
            GC.SuppressFinalize(Me)
        End Sub
#End Region

#End Region


    End Class
#End Region

End Namespace
