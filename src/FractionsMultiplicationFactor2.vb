' Holds the generation settings for the second factor of a fraction multiplication exercise:
' allowed denominators, a lowest-terms flag and nested cardinal number settings. GetProperties
' shows them in a property grid. WriteProperties and ReadProperties save and load them under a
' Factor2 XML element. Clone gives a copy whose nested settings are separate from this one's.
Imports System
Imports System.ComponentModel
Imports System.Drawing.Design
Imports VisualHint.SmartPropertyGrid
Imports System.Xml.XPath

Public Class FractionsMultiplicationFactor2
    Implements ICloneable

    ''' <summary>
    ''' Allowed denominators kept as one string separated by the pipe character; the default offers
    ''' 3, 4, 5, 6 and 8.
    ''' </summary>
    Private _denominators As String = "3|4|5|6|8"
    Private _lowestTerms As Boolean
    Private _cardinalNumbers As New FractionsCardinalNumberProperties


    ''' <summary>
    ''' MemberwiseClone is shallow, so the CardinalNumbers object is copied separately to keep the
    ''' copy's settings independent of the original's.
    ''' </summary>
    Public Function Clone() As Object Implements System.ICloneable.Clone

        Dim copy As FractionsMultiplicationFactor2 = CType(MemberwiseClone(), FractionsMultiplicationFactor2)
        copy._cardinalNumbers = CType(_cardinalNumbers.Clone, FractionsCardinalNumberProperties)
        Return copy

    End Function

    'Properties
    <Browsable(True), Editor(GetType(Properties.Editors.EditorOperationsDenominators), GetType(UITypeEditor)), TypeConverter(GetType(Properties.TypeConverters.ConverterGeneric))> Public Property Denominators() As String
        Get
            Return _denominators
        End Get
        Set(ByVal Value As String)
            _denominators = Value
        End Set
    End Property


    <Browsable(True), PropertyValueDisplayedAs("", "")> Public Property LowestTerms() As Boolean
        Get
            Return _lowestTerms
        End Get
        Set(ByVal Value As Boolean)
            _lowestTerms = Value
        End Set
    End Property

    Public Property CardinalNumbers() As FractionsCardinalNumberProperties
        Get
            Return _cardinalNumbers
        End Get
        Set(ByVal Value As FractionsCardinalNumberProperties)
            _cardinalNumbers = Value
        End Set
    End Property


    Public Sub GetProperties(ByVal propGrid As PropertyGrid, ByVal categoryEnum As PropertyEnumerator, ByVal subcategoryName As String)

        If propGrid Is Nothing Then Throw New ArgumentNullException("propGrid")
        Dim subcategoryEnum As PropertyEnumerator = Nothing
        Dim propEnum As PropertyEnumerator = Nothing

        ' Every property below, including the cardinal number properties added last, goes under
        ' this new subcategory.
        subcategoryEnum = propGrid.AppendSubCategory(categoryEnum, 1, subcategoryName)

        propEnum = propGrid.AppendProperty(subcategoryEnum, 1, "Denominators", Me, "Denominators", "")
        ' Both editable properties here carry the same ExerciseSetGenerate tag.
        propEnum.Property.Tag = Enumerations.PropertyTagEnumeration.ExerciseSetGenerate
        propEnum.Property.Comment = "Sets the possible denominator values."

        propEnum = propGrid.AppendProperty(subcategoryEnum, 2, "Lowest Terms", Me, "LowestTerms", "")
        ' Shows LowestTerms as a checkbox instead of a text value.
        propEnum.Property.Feel = propGrid.GetRegisteredFeel("checkbox")
        propEnum.Property.Value.Look = New PropertyCheckboxLook()
        propEnum.Property.Tag = Enumerations.PropertyTagEnumeration.ExerciseSetGenerate
        propEnum.Property.Comment = "Specifies whether fractions are in lowest terms."

        CardinalNumbers.GetProperties(propGrid, subcategoryEnum, "Cardinal Numbers")

    End Sub

    Public Function WriteProperties(ByVal writer As Xml.XmlTextWriter) As Xml.XmlTextWriter

        ' A missing writer writes nothing and returns Nothing.
        If writer Is Nothing Then Return Nothing
        writer.WriteStartElement("Factor2")
        ' General properties are written first and the cardinal number properties second, both
        ' inside the Factor2 element closed below.
        writer = XmlUtilities.WriteProperties(writer, Me, "General")

        writer = CardinalNumbers.WriteProperties(writer)
        writer.WriteEndElement()

        Return writer

    End Function

    Public Function ReadProperties(ByVal iterator As XPathNodeIterator) As Boolean

        Dim nodeNavigator As XPathNodeIterator = Nothing

        ' Searches the current node and its descendants for the first Factor2 element in the given
        ' namespace.
        nodeNavigator = iterator.Current.SelectDescendants("Factor2", "http://www.zallalor.com", True)

        ' With no Factor2 element the settings keep their current values; every path of this
        ' method returns True.
        If Not nodeNavigator.MoveNext() Then Return True
        nodeNavigator = nodeNavigator.Current.SelectChildren(XPathNodeType.Element)
        ' Only element children are read, and only when at least one exists, so an empty Factor2
        ' element also leaves the settings unchanged.
        If nodeNavigator.Count > 0 Then
            XmlUtilities.ReadProperties(nodeNavigator, Me, "General")
            CardinalNumbers.ReadProperties(nodeNavigator)
        End If

        Return True
    End Function
End Class
