' Groups the document-wide settings (key colour, numbering system and numbering style) with the
' header and footer settings, and moves them all to and from XML as named sections through
' XmlUtilities. WriteProperties writes General, then Header, Header.Fields, Header.Line, Footer,
' Footer.Fields and Footer.Line. The three Write...Properties methods write the same sections in
' separate pieces, and the Read methods read them back section by section. Clone copies the header
' and footer as well, so replacing or editing a clone's header or footer object leaves the
' original's alone.
Imports System.ComponentModel

Public Class MyDocumentProperties
    Implements ICloneable

    'Primary properties Group
    Private _myKeyColor As Color = Color.Red
    Private _numbering As Enumerations.NumberingSystemEnumeration = Enumerations.NumberingSystemEnumeration.Document
    Private _numberingStyle As Enumerations.NumberingStyle = Enumerations.NumberingStyle.Period

    ''' <summary>
    ''' Each instance starts with its own header and footer objects, so Header and Footer are not
    ''' Nothing unless a setter assigns Nothing.
    ''' </summary>
    Private _header As DocumentHeaderProperties = New DocumentHeaderProperties
    Private _footer As DocumentFooterProperties = New DocumentFooterProperties

    <Browsable(True)> _
    Public Property MyKeyColor() As Color
        Get
            Return _myKeyColor
        End Get
        Set(ByVal value As Color)
            _myKeyColor = value
        End Set
    End Property
    <Browsable(True)> _
    Public Property Numbering() As Enumerations.NumberingSystemEnumeration
        Get
            Return _numbering
        End Get
        Set(ByVal value As Enumerations.NumberingSystemEnumeration)
            _numbering = value
        End Set
    End Property
    <Browsable(True)> _
    Public Property NumberingStyle() As Enumerations.NumberingStyle
        Get
            Return _numberingStyle
        End Get
        Set(ByVal value As Enumerations.NumberingStyle)
            _numberingStyle = value
        End Set
    End Property

    Public Property Header() As DocumentHeaderProperties
        Get
            Return _header
        End Get
        Set(ByVal value As DocumentHeaderProperties)
            _header = value
        End Set
    End Property
    Public Property Footer() As DocumentFooterProperties
        Get
            Return _footer
        End Get
        Set(ByVal value As DocumentFooterProperties)
            _footer = value
        End Set
    End Property

    ''' <summary>
    ''' Only the writer returned by the General write is kept; the other six calls write to that
    ''' same writer, and their return values are dropped. Calling WriteGeneralProperties,
    ''' WriteHeaderProperties and WriteFooterProperties in that order gives the same output.
    ''' </summary>
    Public Function WriteProperties(ByVal writer As Xml.XmlTextWriter) As Xml.XmlTextWriter
        writer = XmlUtilities.WriteProperties(writer, Me, "General")
        XmlUtilities.WriteProperties(writer, Header, "Header")
        XmlUtilities.WriteProperties(writer, Header.Fields, "Header.Fields")
        XmlUtilities.WriteProperties(writer, Header.Line, "Header.Line")
        XmlUtilities.WriteProperties(writer, Footer, "Footer")
        XmlUtilities.WriteProperties(writer, Footer.Fields, "Footer.Fields")
        XmlUtilities.WriteProperties(writer, Footer.Line, "Footer.Line")
        Return writer
    End Function
    Public Function WriteGeneralProperties(ByVal writer As Xml.XmlTextWriter) As Xml.XmlTextWriter
        writer = XmlUtilities.WriteProperties(writer, Me, "General")
        Return writer
    End Function
    Public Function WriteHeaderProperties(ByVal writer As Xml.XmlTextWriter) As Xml.XmlTextWriter
        XmlUtilities.WriteProperties(writer, Header, "Header")
        XmlUtilities.WriteProperties(writer, Header.Fields, "Header.Fields")
        XmlUtilities.WriteProperties(writer, Header.Line, "Header.Line")
        Return writer
    End Function
    Public Function WriteFooterProperties(ByVal writer As Xml.XmlTextWriter) As Xml.XmlTextWriter
        XmlUtilities.WriteProperties(writer, Footer, "Footer")
        XmlUtilities.WriteProperties(writer, Footer.Fields, "Footer.Fields")
        XmlUtilities.WriteProperties(writer, Footer.Line, "Footer.Line")
        Return writer
    End Function

    ''' <summary>
    ''' A Nothing iterator reads nothing and leaves the current values in place; otherwise General
    ''' is read first, then the header and footer sections from the same iterator.
    ''' </summary>
    Sub ReadProperties(ByVal iterator As Xml.XPath.XPathNodeIterator)
        If (iterator Is Nothing = False) Then
            XmlUtilities.ReadProperties(iterator, Me, "General")
            ReadHeaderProperties(iterator)
            ReadFooterProperties(iterator)
        End If
    End Sub
    Sub ReadHeaderProperties(ByVal iterator As Xml.XPath.XPathNodeIterator)
        If (iterator Is Nothing = False) Then
            ' The header object is read before its Fields and Line children, the same order in
            ' which WriteHeaderProperties writes them.
            XmlUtilities.ReadProperties(iterator, Header, "Header", "MyHeaderProperties")
            XmlUtilities.ReadProperties(iterator, Header.Fields, "Header.Fields", "HeaderFieldProperties")
            XmlUtilities.ReadProperties(iterator, Header.Line, "Header.Line", "HeaderLineProperties")
        End If
    End Sub
    Sub ReadFooterProperties(ByVal iterator As Xml.XPath.XPathNodeIterator)
        If (iterator Is Nothing = False) Then
            XmlUtilities.ReadProperties(iterator, Footer, "Footer", "MyFooterProperties")
            XmlUtilities.ReadProperties(iterator, Footer.Fields, "Footer.Fields", "FooterFieldProperties")
            XmlUtilities.ReadProperties(iterator, Footer.Line, "Footer.Line", "FooterLineProperties")
        End If
    End Sub

    ''' <summary>
    ''' MemberwiseClone copies the colour and enum fields by value but would leave Header and Footer
    ''' shared with the original, so both are replaced by their own clones.
    ''' </summary>
    Function Clone() As Object Implements System.ICloneable.Clone
        Dim retProps As MyDocumentProperties = Me.MemberwiseClone
        retProps.Header = Header.Clone
        retProps.Footer = Footer.Clone
        Return retProps
    End Function
End Class
