' Holds the settings for the divisor and the dividend of a fractions division exercise set, in two
' classes that differ only in the XML element name they use. Each class keeps a delimited list of
' candidate denominators, a lowest-terms flag and a nested cardinal-number settings object.
' GetProperties adds a subcategory with two grid entries and then has the cardinal-number object
' add its own entries under the same subcategory. WriteProperties writes the general properties
' and the cardinal-number properties inside one element, and ReadProperties finds the first such
' element and reads both back from its child elements.
Imports VisualHint.SmartPropertyGrid
Imports ZallaLor.MathResourceStudio5.Enumerations

Public Class FractionsDivisionDivisor
    Implements ICloneable

    ''' <summary>
    ''' Candidate denominators are kept as one delimited string, five values by default, and are
    ''' edited in the grid through the custom editor and converter on Denominators.
    ''' </summary>
    Dim _denominators As String = "3|4|5|6|8"
    Dim _lowestTerms As Boolean
    ''' <summary>
    ''' Created with the object because GetProperties, WriteProperties and ReadProperties call into
    ''' it without a null check; only Clone tolerates a CardinalNumbers of Nothing.
    ''' </summary>
    Dim _cardinalNumbers As New FractionsCardinalNumberProperties

    Public Function Clone() As Object Implements System.ICloneable.Clone
        Dim fdd As FractionsDivisionDivisor

        ' MemberwiseClone is shallow, so the CardinalNumbers object is copied separately to keep
        ' the clone's ranges independent of the original's.
        fdd = CType(MemberwiseClone(), FractionsDivisionDivisor)
        If _cardinalNumbers IsNot Nothing Then
            fdd._cardinalNumbers = CType(_cardinalNumbers.Clone(), FractionsCardinalNumberProperties)
        End If

        Return fdd
    End Function

#Region " Properties "

    <System.ComponentModel.TypeConverter(GetType(Properties.TypeConverters.ConverterGeneric))> _
    <System.ComponentModel.Editor(GetType(Properties.Editors.EditorOperationsDenominators), GetType(System.Drawing.Design.UITypeEditor))> _
    <System.ComponentModel.Browsable(True)> _
    Public Property Denominators() As String
        Get
            Return _denominators
        End Get
        Set(ByVal Value As String)
            _denominators = Value
        End Set
    End Property

    <PropertyValueDisplayedAs("", "")> _
    <System.ComponentModel.Browsable(True)> _
    Public Property LowestTerms() As Boolean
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

#End Region

#Region " Property Grid Methods "

    ''' <summary>
    ''' Appends one subcategory at sort index 1 under categoryEnum and adds Denominators (index 1)
    ''' and Lowest Terms (index 2) to it, both bound by name to properties of this object.
    ''' </summary>
    Public Sub GetProperties(ByVal propGrid As PropertyGrid, ByVal categoryEnum As PropertyEnumerator, ByVal subcategoryName As String)
        If propGrid Is Nothing Then Throw New ArgumentNullException("propGrid")

        Dim e_Main As PropertyEnumerator = Nothing
        Dim p_Prop As PropertyEnumerator = Nothing

        e_Main = propGrid.AppendSubCategory(categoryEnum, 1, subcategoryName)

        '// Denominators //
        p_Prop = propGrid.AppendProperty(e_Main, 1, "Denominators", Me, "Denominators", "")
        ' Both grid entries get the same ExerciseSetGenerate tag, so any code that reads the tag
        ' treats edits to either of them alike.
        p_Prop.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate
        p_Prop.Property.Comment = "Sets the possible denominator values."

        '// Lowest Terms //
        p_Prop = propGrid.AppendProperty(e_Main, 2, "Lowest Terms", Me, "LowestTerms", "")
        ' The registered checkbox feel, together with the checkbox look, lets the Boolean be
        ' edited by clicking a box in the grid.
        p_Prop.Property.Feel = propGrid.GetRegisteredFeel("checkbox")
        p_Prop.Property.Value.Look = New PropertyCheckboxLook
        p_Prop.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate
        p_Prop.Property.Comment = "Specifies whether fractions are in lowest terms."

        '// Cardinal Numbers //
        Me.CardinalNumbers.GetProperties(propGrid, e_Main, "Cardinal Numbers")

    End Sub

#End Region

#Region " XML Write/Read "

    ''' <summary>
    ''' A writer of Nothing is returned unchanged. Otherwise the start and end calls stay paired, so
    ''' the caller's writer ends at the same nesting depth it had on entry.
    ''' </summary>
    Public Function WriteProperties(ByVal writer As System.Xml.XmlTextWriter) As System.Xml.XmlTextWriter
        If writer Is Nothing = False Then
            writer.WriteStartElement("Divisor")
            ' The writer is reassigned from each helper's return value, so later writes go to
            ' whichever writer the helper hands back.
            writer = XmlUtilities.WriteProperties(writer, Me, "General")

            writer = Me.CardinalNumbers.WriteProperties(writer)
            writer.WriteEndElement()
        End If
        Return writer
    End Function

    ''' <summary>
    ''' Always returns True. When no Divisor element exists, the current values are kept. The
    ''' iterator must not be Nothing, because its Current node is used directly.
    ''' </summary>
    Public Function ReadProperties(ByVal iterator As System.Xml.XPath.XPathNodeIterator) As Boolean
        Dim iter As System.Xml.XPath.XPathNodeIterator

        ' The search covers every descendant of the current node, and includes the node itself, in
        ' the given namespace. Only the first match is read.
        iter = iterator.Current.SelectDescendants("Divisor", "http://www.zallalor.com", True)

        If Not iter.MoveNext() Then Return True

        ' Count does not move the iterator, so the helpers below still receive it positioned
        ' before the first child element. With no child elements, nothing is read.
        iter = iter.Current.SelectChildren(System.Xml.XPath.XPathNodeType.Element)

        If iter.Count > 0 Then
            Call XmlUtilities.ReadProperties(iter, Me, "General")

            Me.CardinalNumbers.ReadProperties(iter)

        End If

        Return True
    End Function
#End Region

End Class

''' <summary>
''' Mirrors FractionsDivisionDivisor in every member. Only the element name Dividend differs, and
''' that name keeps the two objects from reading each other's data when they are stored under the
''' same parent.
''' </summary>
Public Class FractionsDivisionDividend
    Implements ICloneable

    Dim _denominators As String = "3|4|5|6|8"
    Dim _lowestTerms As Boolean
    ''' <summary>
    ''' Created eagerly for the same reason as in the divisor class: the grid and XML methods call
    ''' into it without checking for Nothing.
    ''' </summary>
    Dim _cardinalNumbers As New FractionsCardinalNumberProperties

    Public Function Clone() As Object Implements System.ICloneable.Clone
        Dim fdd2 As FractionsDivisionDividend

        ' Shallow copy, then CardinalNumbers is copied separately so it is not shared.
        fdd2 = CType(MemberwiseClone(), FractionsDivisionDividend)
        If _cardinalNumbers IsNot Nothing Then
            fdd2._cardinalNumbers = CType(_cardinalNumbers.Clone(), FractionsCardinalNumberProperties)
        End If

        Return fdd2
    End Function

#Region " Properties "

    <System.ComponentModel.Editor(GetType(Properties.Editors.EditorOperationsDenominators), GetType(System.Drawing.Design.UITypeEditor))> _
    <System.ComponentModel.TypeConverter(GetType(Properties.TypeConverters.ConverterGeneric))> _
    <System.ComponentModel.Browsable(True)> _
    Public Property Denominators() As String
        Get
            Return _denominators
        End Get
        Set(ByVal Value As String)
            _denominators = Value
        End Set
    End Property

    <System.ComponentModel.Browsable(True)> _
    <PropertyValueDisplayedAs("", "")> _
    Public Property LowestTerms() As Boolean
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

#End Region

#Region " Property Grid Methods "

    Public Sub GetProperties(ByVal propGrid As PropertyGrid, ByVal categoryEnum As PropertyEnumerator, ByVal subcategoryName As String)
        If propGrid Is Nothing Then Throw New ArgumentNullException("propGrid")

        Dim e_Main As PropertyEnumerator = Nothing
        Dim p_Prop As PropertyEnumerator = Nothing

        e_Main = propGrid.AppendSubCategory(categoryEnum, 1, subcategoryName)

        p_Prop = propGrid.AppendProperty(e_Main, 1, "Denominators", Me, "Denominators", "")
        p_Prop.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate
        p_Prop.Property.Comment = "Sets the possible denominator values."

        p_Prop = propGrid.AppendProperty(e_Main, 2, "Lowest Terms", Me, "LowestTerms", "")
        p_Prop.Property.Feel = propGrid.GetRegisteredFeel("checkbox")
        p_Prop.Property.Value.Look = New PropertyCheckboxLook
        p_Prop.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate
        p_Prop.Property.Comment = "Specifies whether fractions are in lowest terms."

        '// Cardinal Numbers //
        Me.CardinalNumbers.GetProperties(propGrid, e_Main, "Cardinal Numbers")
    End Sub

#End Region

#Region " XML Write/Read "

    Public Function WriteProperties(ByVal writer As System.Xml.XmlTextWriter) As System.Xml.XmlTextWriter
        ' Keeps the start and end calls paired, so a Dividend element always closes before the
        ' writer is returned.
        If writer Is Nothing = False Then
            writer.WriteStartElement("Dividend")
            writer = XmlUtilities.WriteProperties(writer, Me, "General")

            writer = Me.CardinalNumbers.WriteProperties(writer)

            writer.WriteEndElement()
        End If
        Return writer
    End Function

    Public Function ReadProperties(ByVal iterator As System.Xml.XPath.XPathNodeIterator) As Boolean
        Dim iter As System.Xml.XPath.XPathNodeIterator

        ' Because the search looks for Dividend, a Divisor element stored next to it is never
        ' picked up here.
        iter = iterator.Current.SelectDescendants("Dividend", "http://www.zallalor.com", True)

        If Not iter.MoveNext() Then Return True

        iter = iter.Current.SelectChildren(System.Xml.XPath.XPathNodeType.Element)

        If iter.Count > 0 Then
            Call XmlUtilities.ReadProperties(iter, Me, "General")

            Me.CardinalNumbers.ReadProperties(iter)

        End If

        Return True
    End Function
#End Region

End Class
