' Holds the numbers, names, object words, template and number format for one subtraction word
' problem, and turns them into a problem text and a solution string. Callers fill the properties,
' then call CreateQuestion, which derives Solution from the template's tags and builds ProblemText
' through ProblemsSubtractionUtilities.GetProblemText. WriteXml and ReadXml store the inputs as
' attributes of a single valueSet element. They do not store ProblemText or Solution, so those
' must be rebuilt with CreateQuestion after loading. Clone gives an independent copy because every
' field is a value type or an immutable string.
Imports System.Globalization
Imports ZallaLor.MathResourceStudio5.MyMath
Imports System.Xml
Imports System.Xml.XPath

Namespace WordProblems

    Public Class ProblemsSubtractionValueSet
        Implements ICloneable

#Region "Class Members"

#Region "Values"
        Private _itemIndex As Integer
        Private _value1 As Integer
        Private _value2 As Integer
        Private _result As Integer
#End Region

#End Region

        Public Sub New()
        End Sub

        ''' <summary>
        ''' Gets/Sets row index in problem list.
        ''' </summary>
        Public Property ItemIndex() As Integer
            Get
                Return _itemIndex
            End Get
            Set(ByVal value As Integer)
                _itemIndex = value
            End Set
        End Property

        ''' <summary>
        ''' Gets/Sets the first number used to form the question.
        ''' </summary>
        Public Property Value1() As Integer
            Get
                Return _value1
            End Get
            Set(ByVal value As Integer)
                _value1 = value
            End Set
        End Property

        ''' <summary>
        ''' Gets/Sets the second number used to form the question.
        ''' </summary>
        Public Property Value2() As Integer
            Get
                Return _value2
            End Get
            Set(ByVal value As Integer)
                _value2 = value
            End Set
        End Property

        ''' <summary>
        ''' Gets/Sets the result used to form the question.
        ''' </summary>
        Public Property Result() As Integer
            Get
                Return _result
            End Get
            Set(ByVal value As Integer)
                _result = value
            End Set
        End Property

        ''' <summary>
        ''' CreateQuestion or a caller sets this. WriteXml does not persist it, so a freshly read
        ''' instance has it empty until CreateQuestion runs.
        ''' </summary>
        Private _problemText As String = String.Empty

        Public Property ProblemText() As String
            Get
                Return _problemText
            End Get
            Set(ByVal value As String)
                _problemText = value
            End Set
        End Property

        Private _problemTemplate As String = String.Empty

        ''' <summary>
        ''' Gets/Sets the template to create the problem from.
        ''' </summary>
        Public Property ProblemTemplate() As String
            Get
                Return _problemTemplate
            End Get
            Set(ByVal value As String)
                _problemTemplate = value
            End Set
        End Property

        ''' <summary>
        ''' CreateQuestion fills this from the template's tag. Like ProblemText, it is not written
        ''' to XML and must be regenerated after ReadXml.
        ''' </summary>
        Private _solution As String = String.Empty

        Public Property Solution() As String
            Get
                Return _solution
            End Get
            Set(ByVal value As String)
                _solution = value
            End Set
        End Property

        Private _singularObject As String = String.Empty

        ''' <summary>
        ''' Gets/Sets the singular object to display in the problem text.
        ''' </summary>
        Public Property SingularObject() As String
            Get
                Return _singularObject
            End Get
            Set(ByVal value As String)
                _singularObject = value
            End Set
        End Property

        Private _pluralObject As String = String.Empty
        ''' <summary>
        ''' Gets/Sets the plural object to display in the problem text.
        ''' </summary>
        Public Property PluralObject() As String
            Get
                Return _pluralObject
            End Get
            Set(ByVal value As String)
                _pluralObject = value
            End Set
        End Property

        Private _name1 As String = String.Empty
        ''' <summary>
        ''' Gets/Sets the name to display in the problem text.
        ''' </summary>
        Public Property Name1() As String
            Get
                Return _name1
            End Get
            Set(ByVal value As String)
                _name1 = value
            End Set
        End Property

        Private _name2 As String = String.Empty
        ''' <summary>
        ''' Gets/Sets the name to display in the problem text.
        ''' </summary>
        Public Property Name2() As String
            Get
                Return _name2
            End Get
            Set(ByVal value As String)
                _name2 = value
            End Set
        End Property

        ''' <summary>
        ''' ReadXml keeps this default when the XML has no numberFormat attribute, since it only
        ''' overwrites attributes it actually finds.
        ''' </summary>
        Private _numberFormat As NumberFormatType = NumberFormatType.NumbersLessThanTenAsWords
        Public Property NumberFormat() As NumberFormatType
            Get
                Return _numberFormat
            End Get
            Set(ByVal value As NumberFormatType)
                _numberFormat = value
            End Set
        End Property

        ''' <summary>
        ''' Both outputs are built from the current numbers, names, object words, format and
        ''' ProblemTemplate, so set all of those first. Calling again after a change overwrites the
        ''' previous text and solution.
        ''' </summary>
        Public Sub CreateQuestion()
            ' Throws if ProblemTemplate was set to Nothing, because CalculateSolution calls
            ' Contains on it.
            Me.Solution = CalculateSolution(ProblemTemplate)
            Me.ProblemText = ProblemsSubtractionUtilities.GetProblemText(_value1, _value2, _result, ProblemTemplate, _name1, _name2, _singularObject, _pluralObject, _numberFormat)
        End Sub

        ''' <summary>
        ''' Calculates the solution based on the specified template.
        ''' </summary>
        Private Function CalculateSolution(ByVal template As String) As String
            ' The result is one of the three numbers in current-culture format, chosen by the
            ' first test in the If chain that succeeds. Later tests are skipped once one matches,
            ' and this empty string is returned when none does.
            Dim result As String = String.Empty
            Dim iFalse As Boolean = False

            If iFalse = template.Contains("<min>") Then
                result = Utilities.NumberToCurrentCultureFormat(_value1)
            ElseIf (iFalse = template.Contains("<sub>")) Then
                result = Utilities.NumberToCurrentCultureFormat(_value2)
            ElseIf (iFalse = template.Contains("<dif>")) Then
                result = Utilities.NumberToCurrentCultureFormat(_result)
            End If

            Return result
        End Function


        ''' <summary>
        ''' Writes one valueSet element with every input as an attribute and returns the same writer
        ''' so calls can be chained. If the writer is Nothing, it is returned as is and nothing is
        ''' written.
        ''' </summary>
        Public Function WriteXml(ByVal writer As XmlTextWriter) As XmlTextWriter
            If Not writer Is Nothing Then
                writer.WriteStartElement("valueSet")
                ' itemIndex must stay the first attribute, because ReadXml takes the first
                ' attribute as the index by position without checking its name.
                writer.WriteAttributeString("itemIndex", _itemIndex.ToString(CultureInfo.InvariantCulture))
                writer.WriteAttributeString("value1", _value1)
                writer.WriteAttributeString("value2", _value2)
                writer.WriteAttributeString("result", _result)
                writer.WriteAttributeString("problemTemplate", ProblemTemplate)
                writer.WriteAttributeString("singularObject", SingularObject)
                writer.WriteAttributeString("pluralObject", PluralObject)
                writer.WriteAttributeString("name1", Name1)
                writer.WriteAttributeString("name2", Name2)
                ' The enum passes through VB's implicit conversion to String, which writes its
                ' underlying number. ReadXml turns that number back into the enum with CType.
                writer.WriteAttributeString("numberFormat", NumberFormat)
                writer.WriteEndElement()
            End If
            Return writer
        End Function


        ''' <summary>
        ''' Expects iterator.Current to sit on a valueSet element in the layout WriteXml produces.
        ''' Name matching ignores case, unknown attributes are skipped, and properties whose
        ''' attributes are absent keep their current values.
        ''' </summary>
        Public Sub ReadXml(ByVal iterator As XPathNodeIterator)
            If Not iterator Is Nothing Then
                ' The first attribute is read as ItemIndex by position, which matches the order
                ' WriteXml uses.
                iterator.Current.MoveToFirstAttribute()
                ItemIndex = Utilities.IntegerStringToInvariantInteger(iterator.Current.Value)
                ' MoveToNextAttribute returns False after the last attribute, which ends the loop.
                While iterator.Current.MoveToNextAttribute
                    Select Case iterator.Current.Name.ToLowerInvariant()
                        Case "value1".ToLowerInvariant()
                            ' CType throws InvalidCastException on a non-numeric string, so a
                            ' malformed value stops the read. Properties already assigned keep
                            ' their new values.
                            Value1 = CType(iterator.Current.Value, Integer)
                        Case "value2".ToLowerInvariant()
                            Value2 = CType(iterator.Current.Value, Integer)
                        Case "result".ToLowerInvariant()
                            Result = CType(iterator.Current.Value, Integer)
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
                            ' The attribute holds the enum's underlying number as text. For
                            ' example, "0" converts to the member whose value is 0.
                            NumberFormat = CType(iterator.Current.Value, NumberFormatType)
                    End Select
                End While
            End If
        End Sub

        ''' <summary>
        ''' MemberwiseClone copies fields shallowly. That yields an independent copy here, because
        ''' every field is an Integer, an enum or an immutable String, so changing the clone's
        ''' properties leaves the original untouched.
        ''' </summary>
        Public Function Clone() As Object Implements System.ICloneable.Clone
            Dim newValueSet As ProblemsSubtractionValueSet
            newValueSet = CType(MemberwiseClone(), ProblemsSubtractionValueSet)
            Return newValueSet
        End Function
    End Class

End Namespace
