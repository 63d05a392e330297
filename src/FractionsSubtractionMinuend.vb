' Holds the editable generation settings for the two operands of a fraction subtraction exercise
' and their cardinal-number options. FractionsSubtractionMinuend and
' FractionsSubtractionSubtrahend carry the same settings, a denominator list and a lowest-terms
' flag, and each owns a FractionsCardinalNumberProperties. Each class follows the same cycle:
' GetProperties shows its values in a SmartPropertyGrid, WriteProperties saves them as an XML
' element, ReadProperties restores them, and Clone yields an independent copy. Every step handles
' its own fields and then passes on to the nested cardinal-number object, so that object must not
' be Nothing.
Imports System.Xml
Imports System.Xml.XPath
Imports VisualHint.SmartPropertyGrid

Public Class FractionsSubtractionMinuend
    Implements ICloneable

    ''' <summary>
    ''' The denominators are kept as one string with values separated by "|", here 3, 4, 5, 6 and 8;
    ''' this class stores and saves the string as is without checking its format.
    ''' </summary>
    Private _denominators As String = "3|4|5|6|8"
    Private _lowestTerms As Boolean
    ''' <summary>
    ''' Created with each instance so that CardinalNumbers starts non-null; GetProperties,
    ''' WriteProperties and ReadProperties call into it without a null check, so assigning Nothing
    ''' through the property makes them throw.
    ''' </summary>
    Private _cardinalNumbers As New FractionsCardinalNumberProperties

#Region "Constructors"
    Public Sub New()
    End Sub
#End Region

#Region "Methods"
    ''' <summary>
    ''' The clone gets its own copy of the CardinalNumbers object, so a range or style change made
    ''' through either does not show in the other.
    ''' </summary>
    Public Function Clone() As Object Implements System.ICloneable.Clone
        ' The shallow copy is enough for the String and Boolean fields, because a String cannot be
        ' changed in place; only the reference field below needs an extra step.
        Dim instance As FractionsSubtractionMinuend = DirectCast(Me.MemberwiseClone, FractionsSubtractionMinuend)
        If _cardinalNumbers IsNot Nothing Then instance._cardinalNumbers = DirectCast(_cardinalNumbers.Clone, FractionsCardinalNumberProperties)

        Return instance
    End Function

#End Region

#Region "Accessors"
    <ComponentModel.Editor(GetType(Properties.Editors.EditorOperationsDenominators), GetType(Drawing.Design.UITypeEditor)), ComponentModel.TypeConverter(GetType(Properties.TypeConverters.ConverterGeneric)), ComponentModel.Browsable(True)>
    Public Property Denominators() As String
        Get
            Return _denominators
        End Get
        Set(ByVal Value As String)
            _denominators = Value
        End Set
    End Property

    <ComponentModel.Browsable(True),
    PropertyValueDisplayedAs("", "")>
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

#Region "Property Grid Methods"
    Public Sub GetProperties(ByVal propGrid As VisualHint.SmartPropertyGrid.PropertyGrid, ByVal categoryEnum As PropertyEnumerator, ByVal subcategoryName As String)
        ' Only propGrid is checked; categoryEnum and subcategoryName go straight to
        ' AppendSubCategory.
        If propGrid Is Nothing Then Throw New ArgumentNullException("propGrid")

        Dim operandCategory As PropertyEnumerator = Nothing
        Dim propEnum As PropertyEnumerator = Nothing

        ' Both properties and the nested cardinal-number group go under this new subcategory, so
        ' the minuend and subtrahend each get their own group when the caller passes different
        ' names.
        operandCategory = propGrid.AppendSubCategory(categoryEnum, 1, subcategoryName)

        propEnum = propGrid.AppendProperty(operandCategory, 1, "Denominators", Me, "Denominators", "")
        ' Every property added here and in the nested cardinal-number group carries
        ' ExerciseSetGenerate, so code that reacts to that tag treats them all alike.
        propEnum.Property.Tag = Enumerations.PropertyTagEnumeration.ExerciseSetGenerate
        propEnum.Property.Comment = "Sets the possible denominator values."

        propEnum = propGrid.AppendProperty(operandCategory, 2, "Lowest Terms", Me, "LowestTerms", "")
        ' The checkbox feel and look replace the default editor, so the Boolean is toggled by a
        ' click.
        propEnum.Property.Feel = propGrid.GetRegisteredFeel("checkbox")
        propEnum.Property.Value.Look = New PropertyCheckboxLook
        propEnum.Property.Tag = Enumerations.PropertyTagEnumeration.ExerciseSetGenerate
        propEnum.Property.Comment = "Specifies whether fractions are in lowest terms."

        Me.CardinalNumbers.GetProperties(propGrid, operandCategory, "Cardinal Numbers")
    End Sub

    Public Function WriteProperties(ByVal writer As XmlTextWriter) As XmlTextWriter
        ' With a null writer nothing is written and Nothing is returned, so a caller that chains
        ' the returned writer must check it.
        If writer IsNot Nothing Then
            'Start element
            writer.WriteStartElement("Minuend")

            'Write attributes
            writer = XmlUtilities.WriteProperties(writer, Me, "General")

            'Write children
            writer = CardinalNumbers.WriteProperties(writer)

            'End element
            writer.WriteEndElement()
        End If

        ' Each helper's returned writer is the one passed on, so later writes go to whatever
        ' writer the helpers hand back.
        Return writer
    End Function

    Public Function ReadProperties(ByVal iterator As XPathNodeIterator) As Boolean
        ' Searches all descendants of the current node, not only its direct children, for a
        ' Minuend element in the document's namespace; only the first match is read.
        Dim matches As XPathNodeIterator = iterator.Current.SelectDescendants("Minuend", "http://www.zallalor.com", True)
        ' When no Minuend element exists, the method still returns True and leaves every setting
        ' at its current value.
        If Not matches.MoveNext() Then Return True

        'Change context
        matches = matches.Current.SelectChildren(XPathNodeType.Element)

        ' Both readers get the same iterator over the element's children, each with its own
        ' section name: "General" here and "CardinalNumbers" in the nested object. An element with
        ' no children changes nothing.
        If matches.Count > 0 Then
            XmlUtilities.ReadProperties(matches, Me, "General")
            CardinalNumbers.ReadProperties(matches)
        End If

        ' The result is always True, so callers cannot tell from it whether anything was found or
        ' read.
        Return True
    End Function
#End Region
End Class

''' <summary>
''' Same settings and behavior as FractionsSubtractionMinuend, differing only in the element name
''' Subtrahend used for writing and reading; the two bodies otherwise match line for line.
''' </summary>
Public Class FractionsSubtractionSubtrahend
    Implements ICloneable

    Private _denominators As String = "3|4|5|6|8"
    Private _lowestTerms As Boolean
    ''' <summary>
    ''' As in the minuend, this object is created up front, and the grid, XML and clone methods rely
    ''' on it being non-null.
    ''' </summary>
    Private _cardinalNumbers As New FractionsCardinalNumberProperties

#Region "Constructors"
    Public Sub New()
    End Sub
#End Region

#Region "Methods"
    ''' <summary>
    ''' The clone also gets its own copy of the CardinalNumbers object.
    ''' </summary>
    Public Function Clone() As Object Implements System.ICloneable.Clone
        Dim instance As FractionsSubtractionSubtrahend = DirectCast(Me.MemberwiseClone, FractionsSubtractionSubtrahend)
        ' Without this step, the clone and the original would share one cardinal-number object,
        ' and a range change through either would show in both.
        If _cardinalNumbers IsNot Nothing Then instance._cardinalNumbers = DirectCast(_cardinalNumbers.Clone, FractionsCardinalNumberProperties)

        Return instance
    End Function
#End Region

#Region "Accessors"
    <ComponentModel.Editor(GetType(Properties.Editors.EditorOperationsDenominators), GetType(Drawing.Design.UITypeEditor)), ComponentModel.Browsable(True), ComponentModel.TypeConverter(GetType(Properties.TypeConverters.ConverterGeneric))>
    Public Property Denominators() As String
        Get
            Return _denominators
        End Get
        Set(ByVal Value As String)
            _denominators = Value
        End Set
    End Property

    <PropertyValueDisplayedAs("", ""), ComponentModel.Browsable(True)>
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

#Region "Property Grid Methods"
    Public Sub GetProperties(ByVal propGrid As VisualHint.SmartPropertyGrid.PropertyGrid, ByVal categoryEnum As PropertyEnumerator, ByVal subcategoryName As String)
        If propGrid Is Nothing Then Throw New ArgumentNullException("propGrid")

        Dim operandCategory As PropertyEnumerator = Nothing
        Dim propEnum As PropertyEnumerator = Nothing

        ' The grid groups for the two operands differ only by the subcategoryName the caller
        ' passes in.
        operandCategory = propGrid.AppendSubCategory(categoryEnum, 1, subcategoryName)

        propEnum = propGrid.AppendProperty(operandCategory, 1, "Denominators", Me, "Denominators", "")
        propEnum.Property.Tag = Enumerations.PropertyTagEnumeration.ExerciseSetGenerate
        propEnum.Property.Comment = "Sets the possible denominator values."

        propEnum = propGrid.AppendProperty(operandCategory, 2, "Lowest Terms", Me, "LowestTerms", "")
        propEnum.Property.Feel = propGrid.GetRegisteredFeel("checkbox")
        propEnum.Property.Value.Look = New PropertyCheckboxLook
        propEnum.Property.Tag = Enumerations.PropertyTagEnumeration.ExerciseSetGenerate
        propEnum.Property.Comment = "Specifies whether fractions are in lowest terms."

        Me.CardinalNumbers.GetProperties(propGrid, operandCategory, "Cardinal Numbers")
    End Sub

    Public Function WriteProperties(ByVal writer As XmlTextWriter) As XmlTextWriter
        ' A null writer is returned unchanged and nothing is written.
        If writer IsNot Nothing Then
            'Start element
            writer.WriteStartElement("Subtrahend")

            'Write attributes
            writer = XmlUtilities.WriteProperties(writer, Me, "General")

            'Write children
            writer = CardinalNumbers.WriteProperties(writer)

            'End element
            writer.WriteEndElement()
        End If

        Return writer
    End Function

    Public Function ReadProperties(ByVal iterator As XPathNodeIterator) As Boolean
        ' Matches any descendant named Subtrahend in the document's namespace, not only a direct
        ' child; a missing element leaves the settings as they are and still returns True.
        Dim matches As XPathNodeIterator = iterator.Current.SelectDescendants("Subtrahend", "http://www.zallalor.com", True)
        If Not matches.MoveNext() Then Return True

        'Change context
        matches = matches.Current.SelectChildren(XPathNodeType.Element)

        If matches.Count > 0 Then
            XmlUtilities.ReadProperties(matches, Me, "General")
            ' The cardinal-number settings are read from the same child iterator, inside the
            ' Subtrahend element.
            CardinalNumbers.ReadProperties(matches)
        End If

        Return True
    End Function
#End Region

End Class

''' <summary>
''' Range and display settings for cardinal numbers, nested by both operand classes; it writes no
''' element of its own, only a CardinalNumbers section inside its parent's open element.
''' </summary>
Public Class FractionsCardinalNumberProperties
    Implements ICloneable

    Private _useCardinalNumbers As Boolean
    ''' <summary>
    ''' The three labels in the DisplayAs attribute are what the grid shows in place of the enum
    ''' names.
    ''' </summary>
    Private _displayAs As Enumerations.FractionStyleEnumerationExpanded = Enumerations.FractionStyleEnumerationExpanded.MixedNumber
    ''' <summary>
    ''' The default range is 1 to 9. The 1-to-99 limits on RangeHigh and RangeLow are applied by the
    ''' grid's validator; the setters store any Integer, and nothing here keeps RangeLow at or below
    ''' RangeHigh.
    ''' </summary>
    Private _rangeHigh As Integer = 9
    Private _rangeLow As Integer = 1

#Region "Constructors"
    Public Sub New()
    End Sub
#End Region

#Region "Methods"
    Public Function Clone() As Object Implements System.ICloneable.Clone
        ' A shallow copy is complete here because every field is a Boolean, an enum or an Integer.
        Return Me.MemberwiseClone()
    End Function
#End Region

#Region "Accessors"
    <ComponentModel.Browsable(True), PropertyValueDisplayedAs("", "")>
    Public Property UseCardinalNumbers() As Boolean
        Get
            Return _useCardinalNumbers
        End Get
        Set(ByVal Value As Boolean)
            _useCardinalNumbers = Value
        End Set
    End Property

    <PropertyValueDisplayedAs("Mixed Number", "Improper Fraction", "Stand Alone"), ComponentModel.Browsable(True)>
    Public Property DisplayAs() As Enumerations.FractionStyleEnumerationExpanded
        Get
            Return _displayAs
        End Get
        Set(ByVal Value As Enumerations.FractionStyleEnumerationExpanded)
            _displayAs = Value
        End Set
    End Property

    <ComponentModel.Browsable(True), PropertyValidator(GetType(PropertyValidatorMinMax), 1, 99)>
    Public Property RangeHigh() As Integer
        Get
            Return _rangeHigh
        End Get
        Set(ByVal Value As Integer)
            _rangeHigh = Value
        End Set
    End Property

    <ComponentModel.Browsable(True), PropertyValidator(GetType(PropertyValidatorMinMax), 1, 99)>
    Public Property RangeLow() As Integer
        Get
            Return _rangeLow
        End Get
        Set(ByVal Value As Integer)
            _rangeLow = Value
        End Set
    End Property


#End Region

#Region "Property Grid Methods"
    Public Sub GetProperties(ByVal propGrid As VisualHint.SmartPropertyGrid.PropertyGrid, ByVal categoryEnum As PropertyEnumerator, ByVal subcategoryName As String)
        If propGrid Is Nothing Then Throw New ArgumentNullException("propGrid")

        Dim cardinalNumberCategory As PropertyEnumerator = Nothing
        Dim propEnum As PropertyEnumerator = Nothing

        cardinalNumberCategory = propGrid.AppendSubCategory(categoryEnum, 1, subcategoryName)

        propEnum = propGrid.AppendProperty(cardinalNumberCategory, 2, "Use Cardinal Numbers", Me, "UseCardinalNumbers", "")
        propEnum.Property.Feel = propGrid.GetRegisteredFeel("checkbox")
        propEnum.Property.Value.Look = New PropertyCheckboxLook
        propEnum.Property.Tag = Enumerations.PropertyTagEnumeration.ExerciseSetGenerate
        propEnum.Property.Comment = "Specifies whether cardinal numbers are used to generate mixed numbers."

        propEnum = propGrid.AppendProperty(cardinalNumberCategory, 3, "Display As", Me, "DisplayAs", "")
        propEnum.Property.Feel = propGrid.GetRegisteredFeel("radiobutton")
        propEnum.Property.Value.Look = New PropertyRadioButtonLook
        ' The row is made as tall as the number of displayed values, so each radio button gets its
        ' own line; with the three DisplayAs labels, that is three rows.
        propEnum.Property.HeightMultiplier = propEnum.Property.Value.GetDisplayedValues.Length
        propEnum.Property.Tag = Enumerations.PropertyTagEnumeration.ExerciseSetGenerate
        propEnum.Property.Comment = "Determines whether cardinal number values are displayed as mixed numbers or improper fractions."

        ' The range properties get no custom feel, so the grid's default editor and the min/max
        ' validator from their attributes apply.
        propEnum = propGrid.AppendProperty(cardinalNumberCategory, 1, "Range High", Me, "RangeHigh", "")
        propEnum.Property.Comment = "Sets the high end of the value range. Valid values: 1 to 99."
        propEnum.Property.Tag = Enumerations.PropertyTagEnumeration.ExerciseSetGenerate
        propEnum = propGrid.AppendProperty(cardinalNumberCategory, 1, "Range Low", Me, "RangeLow", "")
        propEnum.Property.Comment = "Sets the low end of the value range. Valid values: 1 to 99."
        propEnum.Property.Tag = Enumerations.PropertyTagEnumeration.ExerciseSetGenerate
    End Sub

    ''' <summary>
    ''' Writes into whatever element the writer has open, so it must be called between the parent's
    ''' WriteStartElement and WriteEndElement, as both operand classes do.
    ''' </summary>
    Public Function WriteProperties(ByVal writer As XmlTextWriter) As XmlTextWriter
        If writer IsNot Nothing Then
            'Write attributes
            writer = XmlUtilities.WriteProperties(writer, Me, "CardinalNumbers")
        End If

        Return writer
    End Function

    Public Function ReadProperties(ByVal iterator As XPathNodeIterator) As Boolean
        ' Unlike the operand readers, this one does not search: it expects the iterator its parent
        ' has already moved onto the parent element's children, and it always returns True.
        XmlUtilities.ReadProperties(iterator, Me, "CardinalNumbers")
        Return True
    End Function
#End Region
End Class
