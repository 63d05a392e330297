Imports System.Xml
Imports System.Xml.XPath
Imports ZallaLor.MathResourceStudio5.MyCollections

''' <summary>
''' One category of units of measure and its units, smallest first. Checked and IsExpanded mirror
''' the category node of the selector tree.
''' </summary>
Public MustInherit Class MeasuresCategoryBase(Of TUnit As MeasuresUnitBase)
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

    Private _checked As Boolean
    Public Property Checked() As Boolean
        Get
            Return _checked
        End Get
        Set(ByVal value As Boolean)
            _checked = value
        End Set
    End Property

    Private _isExpanded As Boolean
    Public Property IsExpanded() As Boolean
        Get
            Return _isExpanded
        End Get
        Set(ByVal value As Boolean)
            _isExpanded = value
        End Set
    End Property

    Private _units As New TCollection(Of TUnit)
    Public ReadOnly Property Units() As TCollection(Of TUnit)
        Get
            Return _units
        End Get
    End Property

    ''' <summary>
    ''' Writes one category element holding its units in order.
    ''' </summary>
    Public Function WriteXml(ByVal writer As XmlTextWriter) As XmlTextWriter
        If writer IsNot Nothing Then
            writer.WriteStartElement("category")
            writer.WriteAttributeString("name", Name)
            writer.WriteAttributeString("checked", CStr(Checked))
            writer.WriteAttributeString("isExpanded", CStr(IsExpanded))
            For Each unit As TUnit In Units
                writer = unit.WriteXml(writer)
            Next
            writer.WriteEndElement()
        End If
        Return writer
    End Function

    ''' <summary>
    ''' The iterator is positioned on a category element. The saved units are applied to Units by
    ''' position; saved units beyond Units are ignored and missing ones leave the defaults.
    ''' </summary>
    Protected Sub ReadCategory(ByVal iterator As XPathNodeIterator)
        If iterator Is Nothing OrElse iterator.Current Is Nothing Then Exit Sub

        Dim text As String = iterator.Current.GetAttribute("checked", String.Empty)
        If text <> String.Empty Then Checked = Boolean.Parse(text)
        text = iterator.Current.GetAttribute("isExpanded", String.Empty)
        If text <> String.Empty Then IsExpanded = Boolean.Parse(text)

        Dim unitIterator As XPathNodeIterator = iterator.Current.SelectChildren(XPathNodeType.Element)
        For Each unit As TUnit In Units
            If Not unitIterator.MoveNext() Then Exit For
            unit.ReadXml(unitIterator)
        Next
    End Sub

    Public Function Clone() As Object Implements ICloneable.Clone
        Dim copy As MeasuresCategoryBase(Of TUnit) = CType(MemberwiseClone(), MeasuresCategoryBase(Of TUnit))
        copy._units = CType(_units.Clone(), TCollection(Of TUnit))
        Return copy
    End Function

End Class
