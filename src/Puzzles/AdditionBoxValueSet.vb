' Pairs a box size with its values table, and saves or restores both as one valueSet XML element.
' On load, the size attribute is read first and the table is rebuilt to that size. The saved cells
' are then filled in by order, and the row, column and diagonal sums are recomputed, because only
' cell values and Answer flags are stored.
Namespace Puzzles
Public Class AdditionBoxValueSet
    Implements ICloneable, IDisposable

#Region " Properties "

    Public Property ValuesTable() As New AdditionBoxValuesTable
#End Region

    ''' <summary>
    ''' The default of 4 gives a 6 by 6 table, because Build adds two to the size.
    ''' </summary>
    Public Property BoxSize() As Integer = 4

#Region " File Functionality "
    Public Function WriteXml(ByVal writer As System.Xml.XmlTextWriter) As System.Xml.XmlTextWriter
        If writer IsNot Nothing Then
            writer.WriteStartElement("valueSet")
            writer.WriteAttributeString("boxSize", CStr(BoxSize))
            writer = Me.ValuesTable.WriteXml(writer)
            writer.WriteEndElement()
        End If
        Return writer
    End Function
    Public Sub ReadXml(ByVal iterator As System.Xml.XPath.XPathNodeIterator)
        If iterator IsNot Nothing Then
            iterator.Current.MoveToFirstAttribute()
            ' Reads the first attribute as the size, so boxSize must stay the first attribute that
            ' WriteXml writes.
            BoxSize = CInt(iterator.Current.Value)
            iterator.Current.MoveToParent()

            Dim iteratorCurrent = iterator.Current.SelectChildren(System.Xml.XPath.XPathNodeType.Element)
            ' Steps onto the valuesTable element, whose children ValuesTable.ReadXml reads as
            ' cells.
            iteratorCurrent.MoveNext()
            If iteratorCurrent.Count > 0 Then
                ValuesTable.Build(BoxSize)
                ValuesTable.ReadXml(iteratorCurrent)
                ValuesTable.CalculateAnswers()
            End If
        End If
    End Sub
#End Region

#Region " IClonable Interface "
    Public Function Clone() As Object Implements System.ICloneable.Clone
        Dim newObject As AdditionBoxValueSet = CType(MemberwiseClone(), AdditionBoxValueSet)
        ' Deep-copies the table, so the clone's cells can change without affecting this set.
        newObject.ValuesTable = CType(Me.ValuesTable.Clone(), AdditionBoxValuesTable)
        Return newObject
    End Function
#End Region

#Region " IDisposable Interface "
    Private disposedValue As Boolean = False        ' To detect redundant calls
    Protected Overridable Sub Dispose(ByVal disposing As Boolean)
        If Not Me.disposedValue Then
            If disposing Then
                Me._valuesTable.Dispose()
            End If
        End If
        Me.disposedValue = True
    End Sub
    Public Sub Dispose() Implements IDisposable.Dispose
        Dispose(True)
        GC.SuppressFinalize(Me)
    End Sub
#End Region

End Class
End Namespace
