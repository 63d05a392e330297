' Holds a single word entry that can write itself to XML, read itself back and copy itself.
' XmlUtilities does both directions: writing uses the "NumberWord" prefix, while reading passes no
' prefix.
Imports System.ComponentModel

Public Class NumberWord
    Implements IWriteRead
    Implements ICloneable

    Private _Word As String
    Public Sub New()
        ' Starts Word as an empty string, so an entry that is never read or set holds an empty
        ' string rather than Nothing.
        Me.Word = String.Empty
    End Sub

    <Browsable(True)> _
        Public Property Word() As String
        Get
            Return _Word
        End Get
        Set(ByVal Value As String)
            _Word = Value
        End Set
    End Property

    Public Function WriteXml(ByVal myWriter As System.Xml.XmlTextWriter) As System.Xml.XmlTextWriter Implements IWriteRead.WriteXml

        If Not (myWriter Is Nothing) Then
            ' A Nothing writer is returned unchanged. Otherwise the writer that XmlUtilities
            ' returns replaces the argument, so callers can keep chaining.
            myWriter = XmlUtilities.WriteProperties(myWriter, Me, "NumberWord")
        End If

        Return myWriter

    End Function
    ''' <summary>
    ''' Reads in values stored in the Xml and sets the class's values.
    ''' </summary>
    Public Sub ReadXml(ByVal myIterator As System.Xml.XPath.XPathNodeIterator) Implements IWriteRead.ReadXml

        If Not (myIterator Is Nothing) Then
            XmlUtilities.ReadProperties(myIterator, Me)
        End If

    End Sub

    Public Function Clone() As Object Implements System.ICloneable.Clone

        ' MemberwiseClone copies the single String field, and strings are immutable, so changing
        ' the copy's Word never alters the original.
        Return DirectCast(Me.MemberwiseClone(), NumberWord)

    End Function

End Class
