Imports System.Globalization
Imports System.Xml
Imports System.Xml.Serialization
Imports System.Xml.XPath

Namespace Money
''' <summary>
''' Represents the object that contains the moneyImage and its pertinent information.
''' </summary>
''' <remarks></remarks>
Public Class MoneyImage
    Implements ICloneable

#Region "Properties"
    ''' <summary>
    ''' Holds the value of the coin or bill.
    ''' </summary>
    ''' <remarks></remarks>
    Public Property Value() As Decimal

    ''' <summary>
    ''' Holds a numeric representitive for sorting
    ''' </summary>
    ''' <remarks></remarks>
    Public Property Index() As Integer

    ''' <summary>
    ''' Holds the active state of the coin or bill.
    ''' </summary>
    ''' <value></value>
    ''' <remarks></remarks>
    Public Property Active() As Boolean

    ''' <summary>
    ''' Gets or sets the obverse picture used by the money..
    ''' </summary>
    ''' <value></value>
    ''' <remarks></remarks>
    Public Property ObverseImage() As System.Drawing.Image

    ''' <summary>
    ''' Gets or sets the reverse picture used by the money.
    ''' </summary>
    ''' <value></value>
    ''' <remarks></remarks>
    Public Property ReverseImage() As System.Drawing.Image

#End Region

#Region "Constructors"
    ''' <summary>
    ''' Creates an instance of this class.
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub New()
        MyBase.New()
    End Sub

#End Region

#Region "IO"
    ''' <summary>
    ''' Writes the object to an Xml stream.
    ''' </summary>
    ''' <param name="writer"></param>
    ''' <remarks></remarks>
    Public Function WriteXml(ByVal writer As System.Xml.XmlTextWriter) As XmlTextWriter
        If writer IsNot Nothing Then
            writer.WriteStartElement("moneyUnit")
            ' The invariant culture lets values round-trip on machines with other decimal
            ' separators.
            writer.WriteAttributeString("value", Me.Value.ToString(CultureInfo.InvariantCulture))
            writer.WriteAttributeString("index", Me.Index.ToString(CultureInfo.InvariantCulture))
            ' CStr gives "True" or "False", which CBool in ReadXml reads back.
            writer.WriteAttributeString("active", CStr(Me.Active))
            writer.WriteEndElement()
        End If

        Return writer
    End Function

    ''' <summary>
    ''' Reads the object from an Xml stream.
    ''' </summary>
    ''' <param name="iterator"></param>
    ''' <remarks></remarks>
    Public Sub ReadXml(ByVal iterator As XPathNodeIterator)
        If iterator IsNot Nothing Then
            ' Attributes are read by position, so their order must match WriteXml: value, index,
            ' active.
            iterator.Current.MoveToFirstAttribute()
            Me.Value = MyMath.Utilities.DecimalStringToInvariantDecimal(iterator.Current.Value)
            iterator.Current.MoveToNextAttribute()
            Me.Index = MyMath.Utilities.IntegerStringToInvariantInteger(iterator.Current.Value)
            iterator.Current.MoveToNextAttribute()
            Me.Active = CBool(iterator.Current.Value)
            ' Leaves the navigator back on the element.
            iterator.Current.MoveToParent()
        End If
    End Sub
#End Region

#Region "Clone"
    ''' <summary>
    ''' Performs a deep clone of the object.
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function Clone() As Object Implements System.ICloneable.Clone
        Dim clonedItem As MoneyImage

        'do shallow clone
        clonedItem = MyBase.MemberwiseClone()

        ' Copies every property, so both instances share the same images.
        Return clonedItem
    End Function
#End Region

End Class
End Namespace
