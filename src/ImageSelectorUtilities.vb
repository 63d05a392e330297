' Builds collections of SmallImageItem from XML, taken either from an embedded resource or from a
' file on disk. Each child element of the first "ImageItems" element in the namespace supplies an
' active flag and a Base64 image through its first two attributes. The file loader first checks
' that the file exists, loads it through GetNewXmlDocumentForRead, and confirms the data file type
' with DataFileTypeIsMatch. It returns an empty collection if any of these steps fails.
' GetSafetyImageItem builds a single active item from a built-in Base64 image and does not read
' any XML.
Option Strict On
Option Explicit On
Imports System.Xml.XPath
Imports ZallaLor.MathResourceStudio5.MyCollections

Module ImageSelectorUtilities

    Public Function GetDefaultImageCollection() As TCollection(Of SmallImageItem)
        ' this function returns the collection of images that we can use
        ' add them as system images if you wish

        Dim result As New TCollection(Of SmallImageItem)

        Dim mydoc As Xml.XmlDocument = GetEmbeddedXml()
        If mydoc Is Nothing Then Return result

        Dim mynav As XPathNavigator = mydoc.CreateNavigator

        Dim myIterator As XPathNodeIterator
        Dim newImageItem As SmallImageItem

        mynav = mydoc.CreateNavigator()
        ' With matchSelf set to True, the root element itself can match. Only the first match is
        ' used, and its child elements become the items.
        myIterator = mynav.SelectDescendants("ImageItems", "http://www.zallalor.com", True)
        myIterator.MoveNext()

        myIterator = myIterator.Current.SelectChildren(XPathNodeType.Element)

        Dim tempBool As Boolean

        If myIterator.Count > 0 Then

            While myIterator.MoveNext

                newImageItem = New SmallImageItem

                ' Elements without attributes are skipped. The first attribute is read as the
                ' Active flag whatever its name; text that does not parse as a Boolean leaves
                ' Active at its default. The second attribute is decoded as the image.
                If myIterator.Current.HasAttributes Then
                    myIterator.Current.MoveToFirstAttribute()
                    If Boolean.TryParse(myIterator.Current.Value, tempBool) Then newImageItem.Active = tempBool
                    myIterator.Current.MoveToNextAttribute()
                    newImageItem.MyImage = ImageFromBase64String(myIterator.Current.Value)
                    result.Add(newImageItem)
                    ' Current is moved back from the attribute to the element before the iterator
                    ' advances to the next sibling.
                    myIterator.Current.MoveToParent()
                End If

            End While

        End If

        Return result

    End Function

    ''' <summary>
    ''' Parses the same way as the embedded loader, but only after the file exists, loads, and
    ''' passes the type check.
    ''' </summary>
    Public Function GetImageCollection(ByVal filePath As String) As TCollection(Of SmallImageItem)
        ' this function returns the collection of images that we can use
        ' add them as system images if you wish

        Dim result As New TCollection(Of SmallImageItem)

        If IO.File.Exists(filePath) = False Then Return result

        Dim mydoc As New Xml.XmlDocument
        ' The loader's result replaces the new document created on the line above. A Nothing
        ' result ends the method with an empty collection.
        mydoc = GetNewXmlDocumentForRead(filePath)
        If mydoc Is Nothing Then Return result

        Dim mynav As XPathNavigator = mydoc.CreateNavigator

        ' check that this is actually the right data file
        If DataFileTypeIsMatch(mynav, "ImageItemCollection") = False Then Return result

        Dim myIterator As XPathNodeIterator
        Dim newImageItem As SmallImageItem

        ' A fresh navigator starts at the document root, wherever the type check may have left the
        ' earlier one.
        mynav = mydoc.CreateNavigator()
        myIterator = mynav.SelectDescendants("ImageItems", "http://www.zallalor.com", True)
        myIterator.MoveNext()

        myIterator = myIterator.Current.SelectChildren(XPathNodeType.Element)

        Dim tempBool As Boolean

        If myIterator.Count > 0 Then

            While myIterator.MoveNext

                newImageItem = New SmallImageItem

                If myIterator.Current.HasAttributes Then
                    myIterator.Current.MoveToFirstAttribute()
                    If Boolean.TryParse(myIterator.Current.Value, tempBool) Then newImageItem.Active = tempBool
                    myIterator.Current.MoveToNextAttribute()
                    newImageItem.MyImage = ImageFromBase64String(myIterator.Current.Value)
                    result.Add(newImageItem)
                    myIterator.Current.MoveToParent()
                End If

            End While

        End If

        Return result

    End Function

    ''' <summary>
    ''' The resource name is the assembly's root namespace followed by the file name, and it must
    ''' match exactly. The XmlResolver is cleared so external DTDs and entities are not fetched
    ''' during the load.
    ''' </summary>
    Private Function GetEmbeddedXml() As Xml.XmlDocument
        Dim sFilename As String = "ZallaLor.MathResourceStudio5.DefaultSmallImageCollection.xml"
        Using s As IO.Stream = _
            [Reflection].Assembly.GetExecutingAssembly().GetManifestResourceStream(sFilename)
            Using xtr As Xml.XmlTextReader = New Xml.XmlTextReader(s)
                xtr.XmlResolver = Nothing
                Dim xd As Xml.XmlDocument = New Xml.XmlDocument()
                ' The document is fully loaded into memory here, so it can be returned while the
                ' Using blocks dispose the reader and the stream.
                xd.Load(xtr)
                Return xd
            End Using
        End Using
    End Function

    ''' <summary>
    ''' Returns one active fallback item whose image comes from a Base64 string embedded in code, so
    ''' it needs neither a file nor a resource.
    ''' </summary>
    Public Function GetSafetyImageItem() As SmallImageItem

        Dim imstring As String = "iVBORw0KGgoAAAANSUhEUgAAACAAAAAgCAYAAABzenr0AAAAAXNSR0IArs4c6QAAAARnQU1BAACxjwv8YQUAAAAJcEhZcwAADsMAAA7DAcdvqGQAAALmSURBVFhHnZYvrjJBEMT3FCgUDo3C4pFoHFfAojgCCe6J7wScgAPgUSgcjhPsl9+E2tT2zOxjXyWdDPOnu7q6Z5am/SPu93u73++TMf4rRhN4vV4p6HQ6bZumScb4cDh8dozDaAKn06kL7DaZTNrr9frZ9T2qBB6PR3u5XDJ5j8fjVwTe73c6i4/n8/mZzZER4CBBJHGU93a7pWCRwGw26wLhY7vddj7m83nyyXxERqCUIY6kBE4Wi0W2Z7fbpXVA1nEdYz6iRwDZxToajScwjus/P//SGgRXq1W2jjEfVegRqDHHXAVq7WVgDfJgyAdntE/oESBATQFMKnAVvQzr9TrND2WPcYazjqwHaLgaCVfBy0DfgKHsaUSVyZERAASJj41MKqgMGDejlr1uQO0qFgkIJSJSAYdcPckas/8tsJAIsIkXjgPKxhGJSAWuHmPPvhYYkqhGic/nc9cLiQCPhpgjKVnhmAPeNCLCOmPWMbJnLgZmzBpEWfeboyQa1VILbpGMnKsEgv/2oJSo5BfTy9l49kMGGQ7hmAAOSoCsm81mMGi09GEju9JitKiG9wll4oop65qi0RIB5CtdN4x5mkvNSSACo4BIMKffAFkZ02ycrZGhWVMJOMRmNrrMZMSzqUwVGKcowWFkZx8BIUsJRARwBuJkyhp7FIc50L0DKBGbC3hgsUcRgFPIaswaziMRgYQUR6g+RKXAmKTTl1PdTECCa98QEUdGoBZYpuzZw28CKYhUcPuNSI8AwUtOZMoeIL3m9Y8pquDGvPY5egSGHGDKHhJ+31EL8mAoAZXL0SMgWUvm2cd9kKbbwVAS9MzgHxICEKh0WNkDl1+mawVqKvDqRmRNSHYxA8+eh6dEkqBCSQXO+PUTMgIAB9SVQ8vlsvdPpiZxlJeG48HCB5mXgoMiAUBTyRw4jsFlqOconY+oEqiB57cU3BtxDEYToAf4Ivo1RGZvwjEYTUCgKZEci3f7e7TtfyvE5hPrE4y5AAAAAElFTkSuQmCC"

        Dim sit As New SmallImageItem
        sit.Active = True
        sit.MyImage = ImageFromBase64String(imstring)
        Return sit

    End Function

End Module
