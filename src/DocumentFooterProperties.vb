''' <summary>
''' Keeps a document footer's visibility, first page and padding together with nested field and line
''' settings, and moves them to and from XML. WriteProperties opens a DocumentFooter element in the
''' same namespace the reader selects, writes this object's own properties into it, then lets Fields
''' and Line append theirs before closing it, so all three end up inside one element. ReadProperties
''' follows the same order. Clone gives the copy its own Fields and Line, because Dispose releases
''' both nested objects and a shared instance would be released out from under the other copy.
''' </summary>
Public Class DocumentFooterProperties
    Implements ICloneable
    Implements IDisposable

#Region "Properties"

    <System.ComponentModel.Browsable(True)> _
    Public Property Visible() As Boolean = True

    <System.ComponentModel.Browsable(True)> _
    Public Property StartPage() As Integer = 1

    <System.ComponentModel.Browsable(True)> _
    Public Property Padding() As Integer = 5

    Public Property Fields() As New FieldProperties

    Public Property Line() As New LineProperties

#End Region

    Public Function WriteProperties(writer As Xml.XmlTextWriter) As Xml.XmlTextWriter
        If writer IsNot Nothing Then
            writer.WriteStartElement("DocumentFooter", "http://www.zallalor.com")
            writer = XmlUtilities.WriteProperties(writer, Me, String.Empty)
            writer = Me.Fields.WriteProperties(writer)
            writer = Me.Line.WriteProperties(writer)
            writer.WriteEndElement()
        End If
        Return writer
    End Function

    Public Function ReadProperties(iterator As Xml.XPath.XPathNodeIterator) As Boolean

        ' read document descriptors
        XmlUtilities.ReadProperties(iterator.Clone(), Me, "DocumentFooter")

        Dim docIterator As Xml.XPath.XPathNodeIterator = iterator.Current.SelectChildren("DocumentFooter", "http://www.zallalor.com")
        ' Moves the child iterator onto the first DocumentFooter element so the nested readers
        ' start from that node.
        docIterator.MoveNext()

        ' Fields and Line are both handed this one clone, so each reads from the same footer node.
        Dim i As Xml.XPath.XPathNodeIterator = docIterator.Clone()
        Me.Fields.ReadProperties(i)
        Me.Line.ReadProperties(i)

        Return True

    End Function

#Region "ICloneable Members"

    Public Function Clone() As Object Implements System.ICloneable.Clone
        Dim p As DocumentFooterProperties = MemberwiseClone()
        p.Fields = Me.Fields.Clone
        p.Line = Me.Line.Clone
        Return p
    End Function

#End Region

#Region "IDisposable Members"

    Private disposedValue As Boolean    ' To detect redundant calls

    ' IDisposable
    Protected Overridable Sub Dispose(disposing As Boolean)
        If Not Me.disposedValue Then
            If disposing Then
                If _fields IsNot Nothing Then
                    _fields.Dispose()
                End If
                If _line IsNot Nothing Then
                    _line.Dispose()
                End If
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
