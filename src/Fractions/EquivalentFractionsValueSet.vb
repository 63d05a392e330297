Imports System.Xml
Imports System.Xml.XPath
Imports ZallaLor.MathResourceStudio5.MyMath.Utilities

Namespace Fractions
''' <summary>
''' Holds the base fraction, its scaled equivalents, which part of each to hide, and their XML form.
''' </summary>
Public Class EquivalentFractionsValueSet
    Implements ICloneable

#Region " Variables and Properties "

    Private _baseFraction As Fraction
    Private _fractions As New MyCollections.TCollection(Of Fraction)
    Private _numberOfEquivalents As Integer
    Private _hiddenValues As Integer

    ''' <summary>
    ''' The base fraction upon which the others are built
    ''' </summary>
    Public Property BaseFraction() As Fraction
        Get
            Return _baseFraction
        End Get
        Set(ByVal value As Fraction)
            _baseFraction = value
        End Set
    End Property

    ''' <summary>
    ''' The list of fractions that will be displayed
    ''' </summary>
    Public ReadOnly Property Fractions() As MyCollections.TCollection(Of Fraction)
        Get
            Return _fractions
        End Get
    End Property

    ''' <summary>
    ''' The number of additional equivalent fractions to add to the base fraction
    ''' </summary>
    Public Property NumberOfEquivalents() As Integer
        Get
            Return _numberOfEquivalents
        End Get
        Set(ByVal value As Integer)
            _numberOfEquivalents = value
        End Set
    End Property

    ''' <summary>
    ''' Which value will be hidden in the equation.
    ''' 0 = numerator hidden, 1 = denominator hidden, 2 = random
    ''' </summary>
    Public Property HiddenValues() As Integer
        Get
            Return _hiddenValues
        End Get
        Set(ByVal value As Integer)
            _hiddenValues = value
        End Set
    End Property

#End Region

#Region " Value Creation "

    ''' <summary>
    ''' Computes and adds equivalent fractions to the base fraction.
    ''' </summary>
    Public Sub AddEquivalents()
        Dim numerator As Integer = BaseFraction.Numerator
        Dim denominator As Integer = BaseFraction.Denominator
        Dim newFraction As Fraction
        Dim lastFactor As Integer
        Dim newFactor As Integer
        Dim newNumerator As Integer
        Dim newDenominator As Integer

        ' Clear all previous values
        Fractions.Clear()

        newFraction = New Fraction(numerator, denominator, Nothing)
        Fractions.Add(newFraction)

        ' Runs NumberOfEquivalents + 1 times, so Fractions ends with NumberOfEquivalents + 2
        ' entries including the base.
        For count As Integer = 0 To NumberOfEquivalents
            ' Acquire new factor
            Do While newFactor = lastFactor
                newFactor = GetRandomInteger(2, 11)
            Loop
            lastFactor = newFactor

            ' Calculate new numerator and denominator
            newNumerator = numerator * newFactor
            ' Example: base 2/3 with factor 4 gives 8/12.
            newDenominator = denominator * newFactor

            ' Create new fraction
            newFraction = New Fraction(newNumerator, newDenominator, Nothing)
            Fractions.Add(newFraction)
        Next
    End Sub

    ''' <summary>
    ''' Flags are cleared first so none carry over from an earlier call.
    ''' </summary>
    Public Sub SetHiddenValues()
        Dim fraction As Fraction

        ' Reset hidden values
        For Each fraction In Fractions
            fraction.HiddenNumerator = False
            fraction.HiddenDenominator = False
        Next

        ' If the valueset contains only two fractions, hide a value in one of them.
        If Fractions.Count = 2 Then
            ' Randomly select one of these two options:
            If GetRandomInteger(0, 2) = 0 Then
                SetHiddenValue(Fractions(0))
            Else
                SetHiddenValue(Fractions(1))
            End If
        Else
            ' Loop beginning at #1 since we never want to change the base fraction.
            For count As Integer = 1 To (Fractions.Count - 1)
                ' Set hidden value
                SetHiddenValue(Fractions(count))
            Next
        End If
    End Sub

    Private Sub SetHiddenValue(ByVal fraction As Fraction)
        Dim hiddenValue As Integer

        ' Determine which value to hide
        If HiddenValues = 2 Then
            hiddenValue = GetRandomInteger(0, 2)
        Else
            hiddenValue = HiddenValues
        End If

        ' Hide value
        Select Case hiddenValue
            Case 0
                fraction.HiddenNumerator = True
            Case 1
                fraction.HiddenDenominator = True
        End Select
    End Sub

#End Region

    ''' <summary>
    ''' Acquires a formatted solution listing the hidden values.
    ''' </summary>
    ''' <returns>A formatted string.</returns>
    ''' <remarks>
    ''' A formatted solution separates each answer with a comma.
    ''' </remarks>
    Public Function AcquireFormattedSolution() As String
        Dim solution As String = String.Empty

        ' Format the solution
        For Each fraction As Fraction In Fractions
            ' Checked before the denominator, so a fraction flagged for both lists only its
            ' numerator.
            If fraction.HiddenNumerator Then
                solution &= fraction.Numerator & ", "
            ElseIf fraction.HiddenDenominator Then
                solution &= fraction.Denominator & ", "
            End If
        Next

        ' Removes the trailing ", ", e.g. "8, 15, " becomes "8, 15". An empty solution stays
        ' empty.
        If solution.Length > 1 Then
            solution = solution.Substring(0, solution.Length - 2)
        End If

        Return solution
    End Function


#Region " XML "

    ''' <summary>
    ''' The attribute order and the base-then-list child order must match what ReadXml reads by
    ''' position.
    ''' </summary>
    Public Function WriteXml(ByVal writer As XmlTextWriter) As XmlTextWriter
        If Not writer Is Nothing Then
            writer.WriteStartElement("valueSet")
            writer.WriteAttributeString("numberOfEquivalents", NumberOfEquivalents.ToString(Globalization.CultureInfo.InvariantCulture))
            writer.WriteAttributeString("hiddenValues", HiddenValues.ToString(Globalization.CultureInfo.InvariantCulture))

            writer = BaseFraction.WriteXml(writer)

            For Each fraction As Fraction In Fractions
                writer = fraction.WriteXml(writer)
            Next

            writer.WriteEndElement()
        End If
        Return writer
    End Function

    Public Sub ReadXml(ByVal iterator As XPathNodeIterator)
        If Not iterator Is Nothing Then
            ' Store object attributes
            iterator.Current.MoveToFirstAttribute()
            ' Attributes are read by position: numberOfEquivalents first, then hiddenValues.
            NumberOfEquivalents = IntegerStringToInvariantInteger(iterator.Current.Value)
            iterator.Current.MoveToNextAttribute()
            HiddenValues = IntegerStringToInvariantInteger(iterator.Current.Value)

            ' Move to iterator element
            iterator.Current.MoveToParent()

            ' Load values
            Dim childIterator As XPathNodeIterator = iterator.Current.SelectChildren(XPathNodeType.Element)
            childIterator.MoveNext()
            ' The first child element is taken as the base, and all later ones as the displayed
            ' fractions.
            BaseFraction = ReadFraction(childIterator)
            While childIterator.MoveNext
                ' Appends to Fractions without clearing it, so any entries already there are kept.
                Fractions.Add(ReadFraction(childIterator))
            End While
        End If
    End Sub

    ''' <summary>
    ''' Reads the attributes by position in the order Fraction.WriteXml writes them: cardinal number,
    ''' numerator, denominator, hidden denominator, hidden numerator. CBool needs the last two to be
    ''' Boolean text.
    ''' </summary>
    Private Shared Function ReadFraction(ByVal iterator As XPathNodeIterator) As Fraction
        ' Load fraction from XML
        iterator.Current.MoveToFirstAttribute()
        Dim cardinalNumber As Integer = IntegerStringToInvariantInteger(iterator.Current.Value)
        iterator.Current.MoveToNextAttribute()
        Dim numerator As Integer = IntegerStringToInvariantInteger(iterator.Current.Value)
        iterator.Current.MoveToNextAttribute()
        Dim denominator As Integer = IntegerStringToInvariantInteger(iterator.Current.Value)
        iterator.Current.MoveToNextAttribute()
        Dim hiddenDenominator As Boolean = CBool(iterator.Current.Value)
        iterator.Current.MoveToNextAttribute()
        Dim hiddenNumerator As Boolean = CBool(iterator.Current.Value)

        ' Return the newly created fraction
        iterator.Current.MoveToParent()
        Dim fraction As New Fraction(numerator, denominator, cardinalNumber)
        fraction.HiddenNumerator = hiddenNumerator
        fraction.HiddenDenominator = hiddenDenominator
        Return fraction
    End Function

#End Region

    Public Function Clone() As Object Implements System.ICloneable.Clone
        Dim clonedObject As EquivalentFractionsValueSet = DirectCast(MemberwiseClone(), EquivalentFractionsValueSet)
        ' Replaces the collection reference that MemberwiseClone copied with the result of
        ' Fractions.Clone.
        clonedObject._fractions = DirectCast(Fractions.Clone, MyCollections.TCollection(Of Fraction))
        Return clonedObject
    End Function

End Class
End Namespace
