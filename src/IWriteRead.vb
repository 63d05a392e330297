''' <summary>
''' Objects that save themselves to and load themselves from a document. TCollection looks this
''' interface up by name to write and read its items.
''' </summary>
Public Interface IWriteRead

    Function WriteXml(ByVal writer As System.Xml.XmlTextWriter) As System.Xml.XmlTextWriter

    Sub ReadXml(ByVal iterator As System.Xml.XPath.XPathNodeIterator)

End Interface
