' Holds one mixed-operations problem: two operand fractions, an operation keyword and the
' resulting fraction. CalculateSolution derives Solution from the operands using the Fraction
' operator that matches Operation, and AcquireFormattedSolution renders it as text. WriteXml and
' ReadXml store and restore all four values as a valueSet element. That element carries an
' operation attribute followed by three fraction child elements, so both sides depend on the same
' order: first operand, second operand, solution. Clone returns a copy that holds its own Fraction
' objects.
Imports ZallaLor.MathResourceStudio5.MyMath

Namespace Fractions
    ''' <summary>
    ''' Value Set for <see cref="MixedOperations">Mixed Operations</see> exercises. 
    ''' </summary>
    Public Class MixedOperationsValueSet
        Implements ICloneable

#Region "Private Members"
        ''' <summary>
        ''' Each of these starts as Nothing on a new instance and is filled only by the property
        ''' setters, ReadXml or CalculateSolution.
        ''' </summary>
        Private _fraction1, _fraction2, _solution As Fraction
        ''' <summary>
        ''' Must be one of the four lowercase keywords matched in CalculateSolution for a solution
        ''' to be produced.
        ''' </summary>
        Private _operation As String
#End Region

#Region "Public Properties"
        ''' <summary>Gets or sets the first fraction.</summary>
        Public Property Fraction1() As Fraction
            Get
                Return _fraction1
            End Get
            Set(ByVal Value As Fraction)
                _fraction1 = Value
            End Set
        End Property

        ''' <summary>Gets or sets the second fraction.</summary>
        Public Property Fraction2() As Fraction
            Get
                Return _fraction2
            End Get
            Set(ByVal Value As Fraction)
                _fraction2 = Value
            End Set
        End Property

        ''' <summary>Gets or sets the solution to the problem.</summary>
        Public Property Solution() As Fraction
            Get
                Return _solution
            End Get
            Set(ByVal Value As Fraction)
                _solution = Value
            End Set
        End Property

        ''' <summary>Gets or sets the operation.</summary>
        Public Property Operation() As String
            Get
                Return _operation
            End Get
            Set(ByVal Value As String)
                _operation = Value
            End Set
        End Property

#End Region

        ''' <summary>
        ''' Calculates the solution. 
        ''' </summary>
        Public Sub CalculateSolution()
            ' Stays Nothing when Operation matches none of the four keywords, so Solution is then
            ' cleared rather than left at its old value.
            Dim result As Fraction = Nothing
            Select Case Operation
                Case "addition"
                    result = Fraction1 + Fraction2
                    ' Each branch normalizes its own result before storing it, so a Solution
                    ' produced here is in Normalize(True) form.
                    result.Normalize(True)
                Case "subtraction"
                    result = Fraction1 - Fraction2
                    result.Normalize(True)
                Case "multiplication"
                    result = Fraction1 * Fraction2
                    result.Normalize(True)
                Case "division"
                    result = Fraction1 / Fraction2
                    result.Normalize(True)
            End Select
            Solution = result
        End Sub

        ''' <summary>
        ''' Returns the formatted solution. <c>1/2</c> 
        ''' </summary>
        Public Function AcquireFormattedSolution() As String
            ' Depends on Solution having been set beforehand by CalculateSolution, ReadXml or the
            ' Solution property.
            Return Solution.ToString()
        End Function

        ''' <summary>
        ''' Stores the <see cref="MixedOperationsValueSet" /> data. 
        ''' </summary>
        ''' <param name="writer">The XmlTextWriter.</param>
        ''' <returns>The XmlTextWriter.</returns>
        Public Function WriteXml(ByVal writer As System.Xml.XmlTextWriter) As System.Xml.XmlTextWriter
            ' A missing writer writes nothing and is returned unchanged.
            If writer Is Nothing Then Return writer
            writer.WriteStartElement("valueSet")
            writer.WriteAttributeString("operation", Operation)
            ' Each Fraction writes its own child element inside valueSet, and ReadXml reads them
            ' back in this same order.
            writer = Fraction1.WriteXml(writer)
            writer = Fraction2.WriteXml(writer)
            writer = Solution.WriteXml(writer)
            writer.WriteEndElement()
            Return writer
        End Function

        ''' <summary>
        ''' Reads the <see cref="MixedOperationsValueSet" /> data. 
        ''' </summary>
        ''' <param name="iterator">The XPathNodeIterator.</param>
        Public Sub ReadXml(ByVal iterator As System.Xml.XPath.XPathNodeIterator)

            If iterator Is Nothing Then Exit Sub

            ' The iterator's current node is expected to be the valueSet element. Its first
            ' attribute is taken as the operation, so operation must stay the first attribute that
            ' WriteXml writes.
            iterator.Current.MoveToFirstAttribute()
            Operation = iterator.Current.Value
            ' The iterator has to return to the element before selecting children, because an
            ' attribute node has no element children.
            iterator.Current.MoveToParent()
            Dim xIter As System.Xml.XPath.XPathNodeIterator = iterator.Current.SelectChildren(System.Xml.XPath.XPathNodeType.Element)

            ' Each MoveNext advances to the next fraction element, following the write order:
            ' first operand, second operand, solution.
            xIter.MoveNext()
            Fraction1 = ReadFraction(xIter)
            xIter.MoveNext()
            Fraction2 = ReadFraction(xIter)

            xIter.MoveNext()
            Solution = ReadFraction(xIter)

        End Sub

        ''' <summary>
        ''' Reads the fraction data. 
        ''' </summary>
        ''' <param name="iterator">The XPathNodeIterator.</param>
        ''' <returns>The <see cref="Fraction" />.</returns>
        Private Shared Function ReadFraction(ByVal iterator As System.Xml.XPath.XPathNodeIterator) As Fraction
            Dim f As Fraction
            Dim d As Integer

            ' Attributes are read by position, not by name: first the whole part, then the
            ' numerator, then the denominator, each converted by
            ' Utilities.IntegerStringToInvariantInteger.
            iterator.Current.MoveToFirstAttribute()
            Dim whl As Integer = Utilities.IntegerStringToInvariantInteger(iterator.Current.Value)

            iterator.Current.MoveToNextAttribute()
            Dim num As Integer = Utilities.IntegerStringToInvariantInteger(iterator.Current.Value)

            iterator.Current.MoveToNextAttribute()
            d = Utilities.IntegerStringToInvariantInteger(iterator.Current.Value)

            ' Moving back to the element leaves the shared iterator on an element node for the
            ' caller's next MoveNext.
            iterator.Current.MoveToParent()
            ' The constructor takes numerator, denominator and whole part in that order, which
            ' differs from the attribute order read above.
            f = New Fraction(num, d, whl)
            Return f

        End Function

        ''' <summary>
        ''' Creates a new instance as a copy of this instance.
        ''' </summary>
        ''' <returns>A new instance.</returns>
        Public Function Clone() As Object Implements System.ICloneable.Clone
            ' MemberwiseClone copies the operation string reference, and since strings cannot be
            ' changed in place, sharing it has no effect. It would also share the three Fraction
            ' references, so each is then replaced with its own clone.
            Dim m As MixedOperationsValueSet = CType(Me.MemberwiseClone(), MixedOperationsValueSet)
            m.Fraction1 = CType(Fraction1.Clone(), Fraction)
            m.Fraction2 = CType(Fraction2.Clone(), Fraction)
            m.Solution = CType(Solution.Clone(), Fraction)
            Return m
        End Function
    End Class
End Namespace
