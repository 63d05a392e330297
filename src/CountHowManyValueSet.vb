''' <summary>
''' Holds the count and picture for a counting exercise and moves them to and from XML. WriteXml
''' stores the count and the picture, as a base64 string, inside a valueSet element. ReadXml reads
''' that layout back and also accepts a picture chosen by index from the built-in images. Clone
''' gives a shallow copy that shares the picture.
''' </summary>
Public Class CountHowManyValueSet
    Implements System.ICloneable

    Public Sub New()

    End Sub

#Region "PROPERTIES"

    Private _countHowManyValue As Integer
    Public Property CountHowManyValue() As Integer
        Get
            Return Me._countHowManyValue
        End Get
        Set(ByVal value As Integer)
            Me._countHowManyValue = value
        End Set
    End Property

    Private _myImage As Image
    Public Property MyImage() As Image
        Get
            Return Me._myImage
        End Get
        Set(ByVal value As Image)
            Me._myImage = value
        End Set
    End Property

#End Region

#Region "READ/WRITE XML"

    Public Function WriteXml(ByVal writer As System.Xml.XmlTextWriter) As System.Xml.XmlTextWriter
        'Begin writing xml
        If Not writer Is Nothing Then
            ' Writes valueSet containing one countHowManyValue element with the value and image
            ' attributes in that order, which ReadXml relies on. A null writer writes nothing and
            ' is returned unchanged.
            writer.WriteStartElement("valueSet")

            writer.WriteStartElement("countHowManyValue")
            writer.WriteAttributeString("value", CStr(Me.CountHowManyValue))
            'We now store images as base64 string
            writer.WriteAttributeString("image", ImageUtilities.ImageToBase64String(Me.MyImage))
            writer.WriteEndElement()

            'End writing xml
            writer.WriteEndElement()
        End If
        Return writer
    End Function

    Public Sub ReadXml(ByVal iterator As System.Xml.XPath.XPathNodeIterator)
        If Not iterator Is Nothing Then
            ' The iterator's current node must be the valueSet element; this moves to its first
            ' child element and reads attributes by position. The first attribute must therefore
            ' be the count, and CInt throws if it is not numeric. The second attribute is matched
            ' by name: image holds base64 data, imageIndex picks a built-in picture, and any other
            ' name leaves MyImage unchanged.
            iterator = iterator.Current.SelectChildren(System.Xml.XPath.XPathNodeType.Element)
            iterator.MoveNext()
            If Not iterator Is Nothing Then
                iterator.Current.MoveToFirstAttribute()
                Me.CountHowManyValue = CInt(iterator.Current.Value)
                iterator.Current.MoveToNextAttribute()
                If iterator.Current.Name = "image" Then
                    Me.MyImage = ImageUtilities.ImageFromBase64String(iterator.Current.Value)
                ElseIf iterator.Current.Name = "imageIndex" Then
                    Me.MyImage = AcquireSelectedImage(CInt(iterator.Current.Value))
                End If
            End If
        End If
    End Sub

    Private Function AcquireSelectedImage(ByVal selectedImageIndex As Integer) As Image
        ' Indices 1 through 8 pick the matching resource image; any other index, including 0 and
        ' negative values, falls back to the first.
        Select Case selectedImageIndex
            Case 1
                Return My.Resources.Star1
            Case 2
                Return My.Resources.Star2
            Case 3
                Return My.Resources.Star3
            Case 4
                Return My.Resources.Star4
            Case 5
                Return My.Resources.Star5
            Case 6
                Return My.Resources.Star6
            Case 7
                Return My.Resources.Star7
            Case 8
                Return My.Resources.Star8
            Case Else
                Return My.Resources.Star1
        End Select
    End Function
#End Region

    Public Function Clone() As Object Implements System.ICloneable.Clone
        Dim clonedObj As CountHowManyValueSet
        ' The copy gets the count and the same Image object, so both value sets draw one shared
        ' picture.
        clonedObj = CType(MemberwiseClone(), CountHowManyValueSet)
        Return clonedObj
    End Function

End Class
