''' <summary>
''' Holds one clipart entry as a plain data holder: a file name, a file path and an image index,
''' with no validation on any setter.
''' </summary>
Public Class ClipartItem

    ''' <summary>
    ''' Both strings start as String.Empty rather than Nothing, so reading FileName or FilePath
    ''' before either is set returns an empty string.
    ''' </summary>
    Private _fileName As String = String.Empty
    Private _filePath As String = String.Empty
    Private _imageIndex As Integer


    Public Property FileName() As String
        Get
            Return _fileName
        End Get
        Set(ByVal Value As String)
            _fileName = Value
        End Set
    End Property

    Public Property FilePath() As String
        Get
            Return _filePath
        End Get
        Set(ByVal Value As String)
            _filePath = Value
        End Set
    End Property

    Public Property ImageIndex() As Integer
        'Index of the image in the listview's image collection for display purposes.
        Get
            Return _imageIndex
        End Get
        Set(ByVal Value As Integer)
            _imageIndex = Value
        End Set
    End Property


End Class
