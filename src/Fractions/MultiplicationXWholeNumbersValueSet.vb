' Holds the two factors, their product and the Task code for one exercise. It computes the product
' and reads and writes all of them as XML. CalculateSolution multiplies Fraction1 by Fraction2 and
' normalizes the result; the exercise calls it after each edit. WriteXml writes a valueSet element
' with a task attribute and then the three fractions, and ReadXml reads them back by position in
' that same order.
Imports System.Xml, System.Xml.XPath
Imports ZallaLor.MathResourceStudio5.MyMath

Namespace Fractions
Public Class MultiplicationXWholeNumbersValueSet : Implements ICloneable

#Region "Properties"

    Public Property Fraction1 As Fraction
    Public Property Fraction2 As Fraction
    Public Property Solution As Fraction
    Public Property Task As Integer

#End Region

#Region "CalculateSolution Methods"

    Public Sub CalculateSolution()

        ' Uses the Fraction multiplication operator, then applies Normalize(True) to the product
        ' before storing it as Solution.
        Dim solution As Fraction = Me.Fraction1 * Me.Fraction2
        solution.Normalize(True)
        Me.Solution = solution

    End Sub

#End Region

    Public Function AcquireFormattedSolution() As String

        Return Me.Solution.ToString

    End Function

#Region "IO Methods"

    Public Function WriteXml(ByVal writer As XmlTextWriter) As XmlTextWriter

        If Not writer Is Nothing Then
            writer.WriteStartElement("valueSet") 'Start of value set.
            ' ReadXml takes the first attribute as the task, so task must stay the first attribute
            ' written.
            writer.WriteAttributeString("task", Me.Task)
            'Write fractions.
            writer = Me.Fraction1.WriteXml(writer)
            writer = Me.Fraction2.WriteXml(writer)
            ' The order Fraction1, Fraction2, Solution is what ReadXml relies on, because it
            ' assigns the child elements by position.
            writer = Me.Solution.WriteXml(writer)
            writer.WriteEndElement() 'End of value set.
        End If
        Return writer

    End Function

    Public Sub ReadXml(ByVal iterator As XPathNodeIterator)

        If iterator Is Nothing = False Then

            'VSet attributes.
            iterator.Current.MoveToFirstAttribute() 'Move to first attribute (_task).
            'Set value.
            Me.Task = Utilities.IntegerStringToInvariantInteger(iterator.Current.Value)

            'Move onto value set children, get fractions.
            iterator.Current.MoveToParent()
            ' Each MoveNext steps to the next child element, so the first three children become
            ' Fraction1, Fraction2 and Solution in that order.
            Dim fractionIterator As XPathNodeIterator = iterator.Current.SelectChildren(XPathNodeType.Element)
            fractionIterator.MoveNext()
            Me.Fraction1 = ReadFraction(fractionIterator)
            fractionIterator.MoveNext()
            Me.Fraction2 = ReadFraction(fractionIterator)
            fractionIterator.MoveNext()
            Me.Solution = ReadFraction(fractionIterator)

        End If

    End Sub

    ''' <summary>
    ''' Reads the attributes by position as whole part, numerator and denominator, then moves back
    ''' to the element. Note that the constructor takes them in the order numerator, denominator,
    ''' whole part.
    ''' </summary>
    Private Shared Function ReadFraction(ByVal iterator As XPathNodeIterator) As Fraction

        Dim fraction As Fraction
        Dim w, n, d As Integer
        'One fraction on this iterator: 1. (w/1, n/1, d/1).

        iterator.Current.MoveToFirstAttribute()
        w = Utilities.IntegerStringToInvariantInteger(iterator.Current.Value)
        iterator.Current.MoveToNextAttribute()
        n = Utilities.IntegerStringToInvariantInteger(iterator.Current.Value)
        iterator.Current.MoveToNextAttribute()
        d = Utilities.IntegerStringToInvariantInteger(iterator.Current.Value)
        iterator.Current.MoveToParent()

        'Create fraction with whole number.
        fraction = New Fraction(n, d, w)
        Return fraction

    End Function

#End Region

#Region "ICloneable Methods and New"

    Public Function Clone() As Object Implements System.ICloneable.Clone

        ' MemberwiseClone copies Task. Each fraction is replaced by its own clone so that edits to
        ' the copy leave the original unchanged, and all three fractions must be set for this to
        ' work.
        Dim valueSet As MultiplicationXWholeNumbersValueSet = CType(Me.MemberwiseClone, MultiplicationXWholeNumbersValueSet)
        'Clone fractions.
        valueSet.Fraction1 = CType(Me.Fraction1.Clone, Fraction)
        valueSet.Fraction2 = CType(Me.Fraction2.Clone, Fraction)
        valueSet.Solution = CType(Me.Solution.Clone, Fraction)
        Return valueSet

    End Function

#End Region

End Class
End Namespace
