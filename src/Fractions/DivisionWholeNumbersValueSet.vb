' Holds the two operands, the answer and a task number for one division exercise, and computes the
' answer as Fraction1 divided by Fraction2. WriteXml and ReadXml store and load all four values in
' a fixed order. ReadXml expects the shape that WriteXml produces: a task attribute followed by
' three child elements in the order Fraction1, Fraction2, Solution. CalculateSolution,
' AcquireFormattedSolution, WriteXml and Clone all read the fractions directly, so the set must be
' filled before any of them is called.
Namespace Fractions

    Public Class DivisionWholeNumbersValueSet
        Implements ICloneable

        Private _fraction1 As Fraction
        Private _fraction2 As Fraction
        Private _solution As Fraction
        ''' <summary>
        ''' Edit reads this value to decide which operand's whole number is passed to the editor and
        ''' in which order the edited fractions are stored back.
        ''' </summary>
        Private _task As Integer

        Public Sub New()
        End Sub

        Public Property Fraction1() As Fraction
            Get
                Return _fraction1
            End Get
            Set(ByVal value As Fraction)
                _fraction1 = value
            End Set
        End Property

        Public Property Fraction2() As Fraction
            Get
                Return _fraction2
            End Get
            Set(ByVal value As Fraction)
                _fraction2 = value
            End Set
        End Property

        Public Property Solution() As Fraction
            Get
                Return _solution
            End Get
            Set(ByVal value As Fraction)
                _solution = value
            End Set
        End Property

        Public Property Task() As Integer
            Get
                Return _task
            End Get
            Set(ByVal value As Integer)
                _task = value
            End Set
        End Property

        ''' <summary>
        ''' Calculates the solution which is Fraction1 / Fraction2.  Sets the <see cref="Solution" /> to be the normalized result.
        ''' </summary>
        Public Sub CalculateSolution()
            ' Relies on Fraction's division operator. Both operands must be set before this runs,
            ' and the result replaces any Solution that was stored earlier.
            Dim s As Fraction = Fraction1 / Fraction2
            s.Normalize(True)
            Solution = s
        End Sub

        ''' <summary>
        ''' Gets a string representation of the <see cref="Solution" />
        ''' </summary>
        ''' <returns>A string for the solution</returns>
        Public Function AcquireFormattedSolution() As String
            ' Solution must be set first, either by CalculateSolution or by ReadXml. Otherwise
            ' there is no object to format.
            Return Solution.ToString()
        End Function

        ''' <summary>
        ''' Write the structure to the xml textwriter
        ''' </summary>
        ''' <param name="writer">textwriter to write to</param>
        Public Function WriteXml(ByVal writer As System.Xml.XmlTextWriter) As System.Xml.XmlTextWriter
            If writer IsNot Nothing Then
                writer.WriteStartElement("valueSet")
                writer.WriteAttributeString("task", CStr(Task))

                ' Each fraction writes its own element inside valueSet, in the order that ReadXml
                ' reads them back.
                writer = Fraction1.WriteXml(writer)

                writer = Fraction2.WriteXml(writer)

                writer = Solution.WriteXml(writer)

                writer.WriteEndElement()
            End If
            Return writer
        End Function

        ''' <summary>
        ''' Assumes the iterator is already on a valueSet element. Its first attribute is read as
        ''' the task, then the navigator moves back to the element so that its children can be
        ''' selected.
        ''' </summary>
        Public Sub ReadXml(ByVal iterator As System.Xml.XPath.XPathNodeIterator)
            If iterator Is Nothing Then
                Return
            End If
            Dim fraction As Fraction

            iterator.Current.MoveToFirstAttribute()
            Task = MyMath.Utilities.IntegerStringToInvariantInteger(iterator.Current.Value)
            iterator.Current.MoveToParent()

            Dim childElements As System.Xml.XPath.XPathNodeIterator = iterator.Current.SelectChildren(System.Xml.XPath.XPathNodeType.Element)

            ' Children are read by position, not by name, so the first three child elements become
            ' Fraction1, Fraction2 and Solution in that order.
            childElements.MoveNext()
            fraction = ReadFraction(childElements)
            Fraction1 = fraction

            childElements.MoveNext()
            fraction = ReadFraction(childElements)
            Fraction2 = fraction

            childElements.MoveNext()
            fraction = ReadFraction(childElements)
            Solution = fraction
        End Sub

        ''' <summary>
        ''' Reads the attributes by position as whole, denominator and numerator. This works only if
        ''' the stored element lists its attributes in that order.
        ''' </summary>
        Private Shared Function ReadFraction(ByVal iterator As System.Xml.XPath.XPathNodeIterator) As Fraction
            Dim numerator, denominator, whole As Integer

            iterator.Current.MoveToFirstAttribute()
            whole = MyMath.Utilities.IntegerStringToInvariantInteger(iterator.Current.Value)
            iterator.Current.MoveToNextAttribute()
            denominator = MyMath.Utilities.IntegerStringToInvariantInteger(iterator.Current.Value)
            iterator.Current.MoveToNextAttribute()
            numerator = MyMath.Utilities.IntegerStringToInvariantInteger(iterator.Current.Value)

            iterator.Current.MoveToParent()
            ' The Fraction constructor takes the denominator first, then the numerator, then the
            ' whole number.
            Dim retval As New Fraction(denominator, numerator, whole)
            Return retval
        End Function

        ''' <summary>
        ''' Clones each fraction so that editing or recalculating the copy leaves the original
        ''' unchanged. The task value is copied along with the rest by MemberwiseClone.
        ''' </summary>
        Public Function Clone() As Object Implements ICloneable.Clone
            Dim copy As DivisionWholeNumbersValueSet = CType(Me.MemberwiseClone(), DivisionWholeNumbersValueSet)

            copy.Fraction1 = CType(Me.Fraction1.Clone(), Fraction)
            copy.Fraction2 = CType(Me.Fraction2.Clone(), Fraction)
            copy.Solution = CType(Me.Solution.Clone(), Fraction)
            Return copy
        End Function
    End Class

End Namespace
