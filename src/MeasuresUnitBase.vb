Imports System.Globalization
Imports System.Xml
Imports System.Xml.XPath

''' <summary>
''' One unit of measure: its name in the selector, its symbol, whether it is selected, its level
''' and, in a value set, the amount. The derived unit says what the level means.
''' </summary>
Public MustInherit Class MeasuresUnitBase
    Implements ICloneable

    Private _name As String = String.Empty
    Public Property Name() As String
        Get
            Return _name
        End Get
        Set(ByVal value As String)
            _name = value
        End Set
    End Property

    Private _abbreviation As String = String.Empty
    Public Property Abbreviation() As String
        Get
            Return _abbreviation
        End Get
        Set(ByVal value As String)
            _abbreviation = value
        End Set
    End Property

    Private _checked As Boolean
    Public Property Checked() As Boolean
        Get
            Return _checked
        End Get
        Set(ByVal value As Boolean)
            _checked = value
        End Set
    End Property

    Private _level As Integer
    Public Property Level() As Integer
        Get
            Return _level
        End Get
        Set(ByVal value As Integer)
            _level = value
        End Set
    End Property

    Private _value As Decimal
    Public Property Value() As Decimal
        Get
            Return _value
        End Get
        Set(ByVal value As Decimal)
            _value = value
        End Set
    End Property

    ''' <summary>
    ''' Writes one unit element. Numbers use the invariant culture.
    ''' </summary>
    Public Function WriteXml(ByVal writer As XmlTextWriter) As XmlTextWriter
        If writer IsNot Nothing Then
            writer.WriteStartElement("unit")
            writer.WriteAttributeString("name", Name)
            writer.WriteAttributeString("abbreviation", Abbreviation)
            writer.WriteAttributeString("checked", CStr(Checked))
            writer.WriteAttributeString("level", Level.ToString(CultureInfo.InvariantCulture))
            WriteMoreAttributes(writer)
            writer.WriteAttributeString("value", Value.ToString(CultureInfo.InvariantCulture))
            writer.WriteEndElement()
        End If
        Return writer
    End Function

    ''' <summary>
    ''' The iterator is positioned on a unit element. Attributes are read by name without moving
    ''' it; a missing number or flag leaves its property as it was.
    ''' </summary>
    Public Sub ReadXml(ByVal iterator As XPathNodeIterator)
        If iterator Is Nothing OrElse iterator.Current Is Nothing Then Exit Sub

        Dim navigator As XPathNavigator = iterator.Current
        Dim text As String

        Name = navigator.GetAttribute("name", String.Empty)
        Abbreviation = navigator.GetAttribute("abbreviation", String.Empty)
        ReadMoreAttributes(navigator)
        text = navigator.GetAttribute("checked", String.Empty)
        If text <> String.Empty Then Checked = Boolean.Parse(text)
        text = navigator.GetAttribute("level", String.Empty)
        If text <> String.Empty Then Level = MyMath.Utilities.IntegerStringToInvariantInteger(text)
        text = navigator.GetAttribute("value", String.Empty)
        If text <> String.Empty Then Value = MyMath.Utilities.DecimalStringToInvariantDecimal(text)
    End Sub

    ''' <summary>
    ''' Writes the attributes a derived unit adds, between level and value.
    ''' </summary>
    Protected Overridable Sub WriteMoreAttributes(ByVal writer As XmlTextWriter)
    End Sub

    ''' <summary>
    ''' Reads the attributes that WriteMoreAttributes writes.
    ''' </summary>
    Protected Overridable Sub ReadMoreAttributes(ByVal navigator As XPathNavigator)
    End Sub

    Public Function Clone() As Object Implements ICloneable.Clone
        ' Every field is a value or an immutable string.
        Return MemberwiseClone()
    End Function

End Class
