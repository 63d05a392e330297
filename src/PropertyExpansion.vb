' Stores which property-grid rows are expanded as a tree of named items, and writes it to or reads
' it from XML. PropertyExpansion is the root; each PropertyExpansionItem holds a display name, an
' expanded flag and its own children; ChildrenCollection holds the items at each level. Writing
' nests one item element per node under the root element, and reading walks the same nesting
' recursively. Disposing the root disposes every item below it.
Imports System.Collections.ObjectModel

Public Class PropertyExpansion
    Implements IDisposable

    Private _children As ChildrenCollection = New ChildrenCollection
    Public ReadOnly Property Children() As ChildrenCollection
        Get
            Return _children
        End Get
    End Property


    ''' <summary>
    ''' Each item writes itself and its whole subtree, so the root element, named by prefix, ends up
    ''' holding the complete nested tree.
    ''' </summary>
    Function WriteProperties(ByVal writer As Xml.XmlTextWriter, ByVal prefix As String) As Xml.XmlTextWriter
        writer.WriteStartElement(prefix, "http://www.zallalor.com")
        For Each pei As PropertyExpansionItem In Children
            writer = pei.WritePropertyExpansion(writer)
        Next
        writer.WriteEndElement()
        Return writer
    End Function
    Sub ReadProperties(ByVal iterator As Xml.XPath.XPathNodeIterator)
        ' The search includes the current node itself and takes the first PropertyExpansion
        ' element in that namespace; its element children become the top-level items. Items are
        ' appended to Children, which is not cleared first.
        Dim iter As Xml.XPath.XPathNodeIterator = iterator.Current.SelectDescendants("PropertyExpansion", "http://www.zallalor.com", True)
        iter.MoveNext()
        iter = iter.Current.SelectChildren(Xml.XPath.XPathNodeType.Element)
        If iter.Count > 0 Then
            Do While (iter.MoveNext())
                Dim pei As PropertyExpansionItem = New PropertyExpansionItem
                pei.ReadFromXml(iter)
                Children.Add(pei)
            Loop
        End If

    End Sub

    ''' <summary>
    ''' MemberwiseClone copies the reference to the children collection, so a clone shares its items
    ''' with the original.
    ''' </summary>
    Public Function Clone() As Object
        Clone = Me.MemberwiseClone()
    End Function

    Private disposedValue As Boolean = False        ' To detect redundant calls

    ' IDisposable
    Protected Overridable Sub Dispose(ByVal disposing As Boolean)
        If Not Me.disposedValue Then
            If disposing Then
                If Not (_children Is Nothing) Then
                    _children.Dispose()
                End If
            End If
        End If
        Me.disposedValue = True
    End Sub

#Region " IDisposable Support "
    ' Do not change this code.  Put cleanup code in Dispose(ByVal disposing As Boolean) above.
    Public Sub Dispose() Implements IDisposable.Dispose
        Dispose(True)
        GC.SuppressFinalize(Me)
    End Sub
#End Region
End Class

Public Class PropertyExpansionItem
    Implements IDisposable

    Private _displayName As String = String.Empty
    Public Property DisplayName() As String
        Get
            Return _displayName
        End Get
        Set(ByVal value As String)
            _displayName = value
        End Set
    End Property

    Private _expanded As Boolean
    Public Property Expanded() As Boolean
        Get
            Return _expanded
        End Get
        Set(ByVal value As Boolean)
            _expanded = value
        End Set
    End Property


    Private _children As ChildrenCollection = New ChildrenCollection
    Public ReadOnly Property Children() As ChildrenCollection
        Get
            Return _children
        End Get
    End Property

    ''' <summary>
    ''' Attributes are written in the order name, type, value, with Expanded written as "True" or
    ''' "False"; ReadFromXml depends on that order.
    ''' </summary>
    Function WritePropertyExpansion(ByVal writer As Xml.XmlTextWriter) As Xml.XmlTextWriter
        writer.WriteStartElement("item")
        writer.WriteAttributeString("name", DisplayName)
        writer.WriteAttributeString("type", "String")
        writer.WriteAttributeString("value", CStr(Expanded))
        For Each pei As PropertyExpansionItem In Children
            writer = pei.WritePropertyExpansion(writer)
        Next
        writer.WriteEndElement()
        Return writer
    End Function
    Sub ReadFromXml(ByVal iterator As Xml.XPath.XPathNodeIterator)
        ' Attributes are read by position: the first is taken as the name, the second is skipped,
        ' and the third is taken as the expanded flag.
        iterator.Current.MoveToFirstAttribute()
        DisplayName = iterator.Current.Value
        iterator.Current.MoveToNextAttribute()
        iterator.Current.MoveToNextAttribute()
        Try
            ' A value that CBool can't convert leaves Expanded at its earlier value, which is
            ' False for a new item.
            Expanded = CBool(iterator.Current.Value)
        Catch ex As InvalidCastException
            'don't worry about it
        End Try

        ' The navigator is moved back to the element before child elements are selected; selecting
        ' from an attribute would find none.
        iterator.Current.MoveToParent()
        Dim iter As Xml.XPath.XPathNodeIterator = iterator.Current.SelectChildren(Xml.XPath.XPathNodeType.Element)
        If iter.Count > 0 Then
            Do While (iter.MoveNext())
                Dim pei As PropertyExpansionItem = New PropertyExpansionItem
                pei.ReadFromXml(iter)
                Children.Add(pei)
            Loop
        End If

    End Sub

    ''' <summary>
    ''' A shallow copy, so the clone shares this item's children collection.
    ''' </summary>
    Public Function Clone() As Object
        Clone = Me.MemberwiseClone()
    End Function

    Private disposedValue As Boolean = False                ' To detect redundant calls

    ' IDisposable
    Protected Overridable Sub Dispose(ByVal disposing As Boolean)
        If Not Me.disposedValue Then
            If disposing Then
                If Not (_children Is Nothing) Then
                    _children.Dispose()
                End If
            End If
        End If
        Me.disposedValue = True
    End Sub

#Region " IDisposable Support "
    ' Do not change this code.  Put cleanup code in Dispose(ByVal disposing As Boolean) above.
    Public Sub Dispose() Implements IDisposable.Dispose
        Dispose(True)
        GC.SuppressFinalize(Me)
    End Sub
#End Region

End Class

Public Class ChildrenCollection
    Inherits Collection(Of PropertyExpansionItem)
    Implements IDisposable

#Region " IDisposable Support "
    Private disposedValue As Boolean = False        ' To detect redundant calls

    ' IDisposable
    Protected Overridable Sub Dispose(ByVal disposing As Boolean)
        ' Each item disposes its own children in turn, so the whole subtree below this level is
        ' released before the list is cleared.
        If Not Me.disposedValue Then
            If disposing Then
                For Each pei As PropertyExpansionItem In Me
                    If (pei Is Nothing = False) Then
                        pei.Dispose()
                    End If
                Next
                Me.Clear()
            End If
        End If
        Me.disposedValue = True
    End Sub

    ' This code added by Visual Basic to correctly implement the disposable pattern.
    Public Sub Dispose() Implements IDisposable.Dispose
        ' Do not change this code.  Put cleanup code in Dispose(ByVal disposing As Boolean) above.
        Dispose(True)
        GC.SuppressFinalize(Me)
    End Sub
#End Region

End Class
