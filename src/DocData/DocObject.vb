' Abstract base for document objects, carrying an index, a key, object and element types, and a
' PropertyExpansion that is saved and restored with the object. Both Write methods emit that
' expansion as a PropertyExpansion element, and both Read methods load it from the given iterator,
' so overrides can call the base to keep it. Subclasses must supply Clone and can pass their copy
' to CloneBase so it gets its own expansion. Dispose disposes the expansion held at that moment.
Imports System.Xml
Imports VisualHint.Common.Win.Printing
Imports VisualHint.SmartPropertyGrid
Imports System.ComponentModel

Namespace DocData

''' <summary>
''' This is the base class for just about every object in the document.
''' </summary>
<TypeConverter(GetType(ExpandableObjectConverter))> _
Public MustInherit Class DocObject
    Implements ICloneable, IDisposable

    Protected Sub New()
        ' Sets the Key backing field, so Key starts as an empty string instead of Nothing.
        _key = String.Empty

    End Sub

    Public MustOverride Function Clone() As Object Implements ICloneable.Clone

    Public Property ElementPropertyExpansion As New PropertyExpansion

    Public Overridable Sub GetProperties(ByVal propGrid As PropertyGrid)
    End Sub

    Public Sub AddPropertyExpansionInfo(ByVal propertyExpansion As PropertyExpansion)
        'Only used when loading
        Me.ElementPropertyExpansion = propertyExpansion
    End Sub

    Public Overridable Function WriteElement(ByVal writer As XmlTextWriter) As XmlTextWriter
        Me.ElementPropertyExpansion.WriteProperties(writer, "PropertyExpansion")
        Return writer
    End Function

    Public Overridable Function WriteOptions(ByVal writer As XmlTextWriter) As XmlTextWriter
        Me.ElementPropertyExpansion.WriteProperties(writer, "PropertyExpansion")
        Return writer
    End Function

    Public Overridable Sub ReadElement(ByVal iterator As XPath.XPathNodeIterator)
        Me.ElementPropertyExpansion.ReadProperties(iterator)
    End Sub

    Public Overridable Sub ReadOptions(ByVal iterator As XPath.XPathNodeIterator)
        Me.ElementPropertyExpansion.ReadProperties(iterator)
    End Sub

    Public Property Index As Integer
    Public Property Key As String

    Public Property ObjectType As Enumerations.ObjectTypeEnumeration

    Public Property ElementType As Enumerations.ElementTypeEnumeration

    Public Function CloneBase(ByVal clonedDocObject As DocObject) As Object

        ' Gives the copy a clone of this object's expansion in place of whatever it held, and
        ' returns that same copy typed as Object.
        clonedDocObject.ElementPropertyExpansion = DirectCast(Me.ElementPropertyExpansion.Clone, PropertyExpansion)

        Return clonedDocObject

    End Function

#Region "IDisposable Support"

    Private disposedValue As Boolean  ' To detect redundant calls

    Protected Overridable Sub Dispose(disposing As Boolean)
        If Not Me.disposedValue Then
            If disposing Then
                Me._elementPropertyExpansion.Dispose()

            End If

        End If
        Me.disposedValue = True
    End Sub

    ' This code added by Visual Basic to correctly implement the disposable pattern.
    Public Sub Dispose() Implements IDisposable.Dispose
        ' Do not change this code.  Put cleanup code in Dispose(disposing As Boolean) above.
        Me.Dispose(True)
        GC.SuppressFinalize(Me)
    End Sub

#End Region

End Class

End Namespace
