' Holds one addition word problem: its three numbers, template, object words, names and number
' format, plus the derived question text and answer. CreateQuestion derives Solution from
' whichever placeholder the template omits, and ProblemText from
' ProblemsAdditionUtilities.GetProblemText, so the inputs must be set first. WriteXml and ReadXml
' store only the inputs as attributes of a valueSet element. ProblemText and Solution are not
' written, so they need CreateQuestion again after reading.
Imports System.Xml
Imports System.Globalization
Imports System.Xml.XPath
Imports ZallaLor.MathResourceStudio5.MyMath

Namespace WordProblems
Public Class ProblemsAdditionValueSet
    Implements ICloneable

#Region "  Private Variables  "

    Private _itemIndex As Integer
    Private _value1 As Integer
    Private _value2 As Integer
    Private _result As Integer
    Private _problemText As String = String.Empty
    Private _problemTemplate As String = String.Empty
    Private _solution As String = String.Empty
    Private _singularObject As String = String.Empty
    Private _pluralObject As String = String.Empty
    Private _name1 As String = String.Empty
    Private _name2 As String = String.Empty
    ''' <summary>
    ''' Default until NumberFormat is set or read from XML: only numbers below ten go through the
    ''' word conversion.
    ''' </summary>
    Private _numberFormat As NumberFormatType = NumberFormatType.NumbersLessThanTenAsWords

#End Region

#Region "  Public Properties  "

    Public Property ItemIndex() As Integer
        Get
            Return _itemIndex
        End Get
        Set(ByVal Value As Integer)
            _itemIndex = Value
        End Set
    End Property

    Public Property Value1() As Integer
        Get
            Return _value1
        End Get
        Set(ByVal Value As Integer)
            _value1 = Value
        End Set
    End Property

    Public Property Value2() As Integer
        Get
            Return _value2
        End Get
        Set(ByVal Value As Integer)
            _value2 = Value
        End Set
    End Property

    ''' <summary>
    ''' Nothing here checks that Result equals Value1 + Value2. CalculateSolution and GetProblemText
    ''' both use whatever is stored.
    ''' </summary>
    Public Property Result() As Integer
        Get
            Return _result
        End Get
        Set(ByVal Value As Integer)
            _result = Value
        End Set
    End Property

    Public Property ProblemText() As String
        Get
            Return _problemText
        End Get
        Set(ByVal Value As String)
            _problemText = Value
        End Set
    End Property

    Public Property ProblemTemplate() As String
        Get
            Return _problemTemplate
        End Get
        Set(ByVal Value As String)
            _problemTemplate = Value
        End Set
    End Property

    Public Property Solution() As String
        Get
            Return _solution
        End Get
        Set(ByVal Value As String)
            _solution = Value
        End Set
    End Property

    Public Property SingularObject() As String
        Get
            Return _singularObject
        End Get
        Set(ByVal Value As String)
            _singularObject = Value
        End Set
    End Property

    Public Property PluralObject() As String
        Get
            Return _pluralObject
        End Get
        Set(ByVal Value As String)
            _pluralObject = Value
        End Set
    End Property

    Public Property Name1() As String
        Get
            Return _name1
        End Get
        Set(ByVal Value As String)
            _name1 = Value
        End Set
    End Property

    Public Property Name2() As String
        Get
            Return _name2
        End Get
        Set(ByVal Value As String)
            _name2 = Value
        End Set
    End Property

    Public Property NumberFormat() As NumberFormatType
        Get
            Return _numberFormat
        End Get
        Set(ByVal Value As NumberFormatType)
            _numberFormat = Value
        End Set
    End Property

#End Region

#Region "  Public Subs  "

    ''' <summary>
    ''' Both steps read the current property values. Changing any input afterwards leaves
    ''' ProblemText and Solution stale until this runs again.
    ''' </summary>
    Public Sub CreateQuestion()
        ' Calculate Solution
        Solution = CalculateSolution(ProblemTemplate)
        ' Create Problem Text
        ProblemText = ProblemsAdditionUtilities.GetProblemText(Value1, Value2, Result, ProblemTemplate, Name1, Name2, SingularObject, PluralObject, NumberFormat)
    End Sub

#End Region

#Region "  Private Subs  "
    ''' <summary>
    ''' The answer is the value whose placeholder is missing, checked in the order &lt;a1&gt;,
    ''' &lt;a2&gt;, &lt;s&gt;, so the first missing one wins. Example: "&lt;s&gt; &lt;obj&gt; were
    ''' in the basket. &lt;a1&gt; are red..." has &lt;a1&gt; and &lt;s&gt; but no &lt;a2&gt;, so
    ''' Value2 is returned. If all three appear, the result is an empty string. The answer always
    ''' goes through NumberToCurrentCultureFormat, regardless of NumberFormat.
    ''' </summary>
    Private Function CalculateSolution(ByVal template As String) As String
        Dim solutionString As String = String.Empty
        If template.Contains("<a1>") = False Then
            solutionString = Utilities.NumberToCurrentCultureFormat(Value1)
        ElseIf template.Contains("<a2>") = False Then
            solutionString = Utilities.NumberToCurrentCultureFormat(Value2)
        ElseIf template.Contains("<s>") = False Then
            solutionString = Utilities.NumberToCurrentCultureFormat(Result)
        End If
        Return solutionString
    End Function
#End Region

#Region "  Public Function  "

    ''' <summary>
    ''' Writes one valueSet element with an attribute for each input. NumberFormat goes out as the
    ''' enum's integer value, which ReadXml casts back. A Nothing writer is returned unchanged with
    ''' nothing written.
    ''' </summary>
    Public Function WriteXml(ByVal writer As XmlTextWriter) As XmlTextWriter
        If writer Is Nothing = False Then
            writer.WriteStartElement("valueSet")
            writer.WriteAttributeString("itemIndex", ItemIndex.ToString(CultureInfo.InvariantCulture))
            writer.WriteAttributeString("value1", CStr(Value1))
            writer.WriteAttributeString("value2", CStr(Value2))
            writer.WriteAttributeString("result", CStr(Result))
            writer.WriteAttributeString("problemTemplate", ProblemTemplate)
            writer.WriteAttributeString("singularObject", SingularObject)
            writer.WriteAttributeString("pluralObject", PluralObject)
            writer.WriteAttributeString("name1", Name1)
            writer.WriteAttributeString("name2", Name2)
            writer.WriteAttributeString("numberFormat", CStr(NumberFormat))
            writer.WriteEndElement()
        End If
        Return writer
    End Function

    ''' <summary>
    ''' Expects the iterator's current node to be a valueSet element. The first attribute is taken
    ''' as itemIndex without checking its name, which matches the order WriteXml uses. Properties
    ''' whose attributes are absent keep their current values.
    ''' </summary>
    Public Sub ReadXml(ByVal iterator As XPathNodeIterator)
        If iterator Is Nothing = False Then
            'the current node is valueSet
            'read all attributes
            iterator.Current.MoveToFirstAttribute()
            ItemIndex = Utilities.IntegerStringToInvariantInteger(iterator.Current.Value)
            While iterator.Current.MoveToNextAttribute()
                ' Names are lowercased before comparing, so matching ignores case, and unknown
                ' attributes fall through. When MoveToNextAttribute returns False, the navigator
                ' stays on the last attribute rather than returning to the element.
                Select Case iterator.Current.Name.ToLowerInvariant
                    Case "value1".ToLowerInvariant()
                        Value1 = CInt(iterator.Current.Value)
                    Case "value2".ToLowerInvariant()
                        Value2 = CInt(iterator.Current.Value)
                    Case "result".ToLowerInvariant()
                        Result = CInt(iterator.Current.Value)
                    Case "problemtemplate".ToLowerInvariant()
                        ProblemTemplate = iterator.Current.Value
                    Case "singularobject".ToLowerInvariant()
                        SingularObject = iterator.Current.Value
                    Case "pluralobject".ToLowerInvariant()
                        PluralObject = iterator.Current.Value
                    Case "name1".ToLowerInvariant()
                        Name1 = iterator.Current.Value
                    Case "name2".ToLowerInvariant()
                        Name2 = iterator.Current.Value
                    Case "numberformat".ToLowerInvariant()
                        ' The stored integer is cast straight to the enum. CInt throws on text
                        ' that is not numeric.
                        NumberFormat = CType(CInt(iterator.Current.Value), NumberFormatType)
                End Select
            End While
        End If
    End Sub

#End Region

#Region "  ICloneable Implementation  "

    ''' <summary>
    ''' MemberwiseClone is enough here because every field is an integer, an enum or an immutable
    ''' string, so the copy shares nothing that can change.
    ''' </summary>
    Public Function Clone() As Object Implements ICloneable.Clone
        Dim clonedValue As ProblemsAdditionValueSet = CType(MemberwiseClone(), ProblemsAdditionValueSet)
        'nothing else to clone
        Return clonedValue
    End Function

#End Region

End Class
End Namespace
