Imports System.Xml
Imports System.Xml.XPath

''' <summary>
''' One entry of the recent documents list: the full path, the file name and the folder text
''' shown to the user.
''' </summary>
Public Class RecentDocument
    Implements IDisposable

    Private _filePath As String = String.Empty
    Public Property FilePath() As String
        Get
            Return _filePath
        End Get
        Set(ByVal value As String)
            _filePath = value
        End Set
    End Property

    Private _fileName As String = String.Empty
    Public Property FileName() As String
        Get
            Return _fileName
        End Get
        Set(ByVal value As String)
            _fileName = value
        End Set
    End Property

    Private _fileFolder As String = String.Empty
    Public Property FileFolder() As String
        Get
            Return _fileFolder
        End Get
        Set(ByVal value As String)
            _fileFolder = value
        End Set
    End Property

    ''' <summary>
    ''' Writes one element with the three values as attributes.
    ''' </summary>
    Public Function WriteProperties(ByVal writer As XmlTextWriter) As XmlTextWriter
        If writer IsNot Nothing Then
            writer.WriteStartElement("RecentDocument")
            writer.WriteAttributeString("filePath", FilePath)
            writer.WriteAttributeString("fileName", FileName)
            writer.WriteAttributeString("fileFolder", FileFolder)
            writer.WriteEndElement()
        End If
        Return writer
    End Function

    ''' <summary>
    ''' The iterator is positioned on the element WriteProperties wrote. A missing attribute
    ''' leaves an empty string.
    ''' </summary>
    Public Sub ReadProperties(ByVal iterator As XPathNodeIterator)
        If iterator IsNot Nothing Then
            FilePath = iterator.Current.GetAttribute("filePath", String.Empty)
            FileName = iterator.Current.GetAttribute("fileName", String.Empty)
            FileFolder = iterator.Current.GetAttribute("fileFolder", String.Empty)
        End If
    End Sub

#Region " IDisposable Support "

    Private disposedValue As Boolean

    ''' <summary>
    ''' The entry holds only strings, so Dispose only marks it as disposed.
    ''' </summary>
    Protected Overridable Sub Dispose(ByVal disposing As Boolean)
        Me.disposedValue = True
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        Dispose(True)
        GC.SuppressFinalize(Me)
    End Sub

#End Region

End Class
