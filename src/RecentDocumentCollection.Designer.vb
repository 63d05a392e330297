Public Class RecentDocumentCollection
    Inherits ObjectModel.Collection(Of RecentDocument)
    Implements IDisposable

    Public Function WriteProperties(ByVal writer As Xml.XmlTextWriter) As Xml.XmlTextWriter

        If writer IsNot Nothing AndAlso Me.Count > 0 Then

            writer.WriteStartElement("RecentDocuments", "http://www.zallalor.com")

            Dim itemCount As Integer

            For Each item As RecentDocument In Me
                item.WriteProperties(writer)
                itemCount += 1
            Next

            writer.WriteEndElement()

        End If

        Return writer

    End Function

    Public Sub ReadProperties(ByVal iterator As Xml.XPath.XPathNodeIterator)

        If iterator IsNot Nothing Then

            Dim nodeSelectionIterator As Xml.XPath.XPathNodeIterator

            nodeSelectionIterator = iterator.Current.SelectDescendants("RecentDocuments", "http://www.zallalor.com", True)

            If nodeSelectionIterator.Count = 0 Then Return

            nodeSelectionIterator.MoveNext()

            nodeSelectionIterator = nodeSelectionIterator.Current.SelectChildren(Xml.XPath.XPathNodeType.Element)

            While nodeSelectionIterator.MoveNext

                Dim item As New RecentDocument
                item.ReadProperties(nodeSelectionIterator)
                Me.Items.Add(item)

            End While

        End If

    End Sub

#Region " IDisposable Support "

    Protected Overridable Overloads Sub Dispose(ByVal disposing As Boolean)

        If Not disposedValue Then
            If disposing Then

                ' Enumerate each ListItem and Dispose
                For Each item As RecentDocument In Me
                    If item IsNot Nothing Then item.Dispose()
                Next

                ' Then, clear the collection
                Me.Clear()

            End If
        End If
        disposedValue = True
    End Sub

    Private disposedValue As Boolean   ' To detect redundant calls

    ''' <summary>
    ''' Standard Implementation of IDisposable
    ''' </summary>
    Public Overloads Sub Dispose() Implements IDisposable.Dispose
        Dispose(True)
        GC.SuppressFinalize(Me)
    End Sub

#End Region

End Class
