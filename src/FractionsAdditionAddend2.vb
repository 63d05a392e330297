' Keeps the second addend's settings for a fraction addition exercise set: which denominators may
' appear, whether fractions are in lowest terms, and a nested cardinal number settings object. The
' same instance feeds three paths: grid rows built by GetProperties, an Addend2 XML element
' written by WriteProperties, and that element parsed back by ReadProperties. CardinalNumbers
' handles its own share in each path.
Imports System.ComponentModel
Imports System.Xml.XPath
Imports System.Xml
Imports ZallaLor.MathResourceStudio5.Properties
Public Class FractionsAdditionAddend2
    Implements ICloneable

    ''' <summary>
    ''' Pipe-separated default list; the grid's custom editor and generic type converter both work
    ''' on this single string.
    ''' </summary>
    Private _denominators As String = "3|4|5|6|8"
    Private _lowestTerms As Boolean
    Private _cardinalNumbers As New FractionsCardinalNumberProperties

    ''' <summary>
    ''' MemberwiseClone is shallow, so the CardinalNumbers object is copied separately to keep the
    ''' copy's settings independent of the original's.
    ''' </summary>
    Public Function Clone() As Object Implements ICloneable.Clone
        Dim newInstance As FractionsAdditionAddend2 = CType(Me.MemberwiseClone, FractionsAdditionAddend2)
        newInstance._cardinalNumbers = CType(_cardinalNumbers.Clone, FractionsCardinalNumberProperties)
        Return newInstance
    End Function

    <Browsable(True), Editor(GetType(Editors.EditorOperationsDenominators), GetType(Drawing.Design.UITypeEditor)), TypeConverter(GetType(Properties.TypeConverters.ConverterGeneric))> _
        Public Property Denominators() As String
        Get
            Return _denominators
        End Get
        Set(ByVal value As String)
            _denominators = value
        End Set
    End Property

    <Browsable(True), VisualHint.SmartPropertyGrid.PropertyValueDisplayedAs("", "")> _
    Public Property LowestTerms() As Boolean
        Get
            Return _lowestTerms
        End Get
        Set(ByVal value As Boolean)
            _lowestTerms = value
        End Set
    End Property

    Public Property CardinalNumbers() As FractionsCardinalNumberProperties
        Get
            Return _cardinalNumbers
        End Get
        Set(ByVal value As FractionsCardinalNumberProperties)
            _cardinalNumbers = value
        End Set
    End Property

    Public Sub GetProperties(ByVal propGrid As VisualHint.SmartPropertyGrid.PropertyGrid, ByVal categoryEnum As VisualHint.SmartPropertyGrid.PropertyEnumerator, ByVal subcategoryName As String)
        If propGrid Is Nothing Then
            Throw New ArgumentNullException("propGrid")
        End If
        Dim subCategoryEnum As VisualHint.SmartPropertyGrid.PropertyEnumerator = Nothing
        Dim propEnum As VisualHint.SmartPropertyGrid.PropertyEnumerator = Nothing

        ' Rows are appended in order: the subcategory at position 1 under categoryEnum, then
        ' Denominators at 1 and Lowest Terms at 2 within it, then the cardinal number subcategory.
        subCategoryEnum = propGrid.AppendSubCategory(categoryEnum, 1, subcategoryName)

        propEnum = propGrid.AppendProperty(subCategoryEnum, 1, "Denominators", Me, "Denominators", "")
        propEnum.Property.Tag = Enumerations.PropertyTagEnumeration.ExerciseSetGenerate
        propEnum.Property.Comment = "Sets the possible denominator values."
        propEnum = propGrid.AppendProperty(subCategoryEnum, 2, "Lowest Terms", Me, "LowestTerms", "")
        ' Swapping in the checkbox feel and look is what presents the Boolean as a checkbox row.
        propEnum.Property.Feel = propGrid.GetRegisteredFeel("checkbox")
        propEnum.Property.Value.Look = New VisualHint.SmartPropertyGrid.PropertyCheckboxLook
        propEnum.Property.Tag = Enumerations.PropertyTagEnumeration.ExerciseSetGenerate
        propEnum.Property.Comment = "Specifies whether fractions are in lowest terms."
        Me.CardinalNumbers.GetProperties(propGrid, subCategoryEnum, "Cardinal Numbers")
    End Sub

    Public Function WriteProperties(ByVal writer As XmlTextWriter) As XmlTextWriter
        ' When writer is Nothing, that same Nothing comes back and no XML is produced.
        If Not writer Is Nothing Then
            ' ReadProperties matches this exact name, which differs from the first addend's, so
            ' both blocks can sit under one parent.
            writer.WriteStartElement("Addend2")
            writer = XmlUtilities.WriteProperties(writer, Me, "General")
            writer = Me.CardinalNumbers.WriteProperties(writer)
            ' Addend2 is closed only after the nested cardinal number settings are written, which
            ' keeps them inside it.
            writer.WriteEndElement()
        End If
        Return writer
    End Function

    Public Function ReadProperties(ByVal iterator As XPathNodeIterator) As Boolean
        ' matchSelf is True, so the current node counts if it is itself Addend2; otherwise the
        ' first Addend2 descendant in the given namespace is used.
        Dim iterator2 As XPathNodeIterator = iterator.Current.SelectDescendants("Addend2", "http://www.zallalor.com", True)
        ' A missing Addend2 element is not treated as an error: True is returned and nothing
        ' changes.
        If Not iterator2.MoveNext() Then
            Return True
        End If
        iterator2 = iterator2.Current.SelectChildren(Xml.XPath.XPathNodeType.Element)
        ' If Addend2 has no element children, neither reader runs and the existing values stay.
        If iterator2.Count > 0 Then
            XmlUtilities.ReadProperties(iterator2, Me, "General")
            Me.CardinalNumbers.ReadProperties(iterator2)
        End If
        Return True
    End Function
End Class
