' Holds one secret-trails puzzle: a list of values, a trail of positions into that list, an
' operation and a solution. CalculateSolution derives the solution from the values along the
' trail, and for subtraction it changes which value is shown as the result. WriteXml and ReadXml
' store and restore the same fields. The trail must be set through AddTrail or ReadXml before
' CalculateSolution or WriteXml runs.
Imports ZallaLor.MathResourceStudio5.MyMath
Imports System.Globalization
Imports ZallaLor.MathResourceStudio5.MyCollections

Namespace Puzzles
Public Class SecretTrailsValueSet
    Implements ICloneable

#Region "Variables"
    ''' <summary>
    ''' Indices into Values in trail order; CalculateSolution leaves the last entry out of the sum.
    ''' </summary>
    Private _trail() As Integer
    Private _operation As SecretTrailsOperationEnumeration
    Private _trailSize As SecretTrailsTrailSizeEnumeration
    Private _values As TCollection(Of Decimal) = New TCollection(Of Decimal)
    Private _solution As Decimal
#End Region

#Region "Subs, Functions, Properties and MustOverrides"
    Public Property Operation() As SecretTrailsOperationEnumeration
        Get
            Return _operation
        End Get
        Set(ByVal value As SecretTrailsOperationEnumeration)
            _operation = value
        End Set
    End Property

    Public Property TrailSize() As SecretTrailsTrailSizeEnumeration
        Get
            Return _trailSize
        End Get
        Set(ByVal value As SecretTrailsTrailSizeEnumeration)
            _trailSize = value
        End Set
    End Property

    Public ReadOnly Property Values() As TCollection(Of Decimal)
        Get
            Return _values
        End Get
    End Property

    Public Property Solution() As Decimal
        Get
            Return _solution
        End Get
        Set(ByVal value As Decimal)
            _solution = value
        End Set
    End Property

    ''' <summary>
    ''' Keeps the caller's array itself rather than a copy, so later changes to that array show up
    ''' here; AcquireTrail hands out the same array.
    ''' </summary>
    Public Sub AddTrail(ByVal trail() As Integer)
        _trail = trail
    End Sub

    Public Function AcquireTrail() As Integer()
        Return _trail
    End Function

    ''' <summary>
    ''' Adds the values at every trail position except the last. Example: trail 2, 0, 3 with
    ''' Values(2)=5 and Values(0)=7 gives 12. For Subtraction, the first trail value and the sum
    ''' trade places: Values(2) becomes 12 and Solution becomes 5, so 12 minus 7 gives 5. Values is
    ''' changed in place, so a second call under Subtraction starts from the swapped values.
    ''' </summary>
    Public Sub CalculateSolution()
        Dim sumCount As Integer
        Dim sumTotal As Decimal
        Dim swap As Decimal

        For sumCount = 0 To _trail.Length - 2
            sumTotal += Values.Item(_trail(sumCount))
        Next

        Solution = sumTotal

        If Operation = SecretTrailsOperationEnumeration.Subtraction Then
            swap = Values(_trail(0))
            Values(_trail(0)) = Solution
            Solution = swap
        End If
    End Sub

    Public Function WriteXml(ByVal writer As System.Xml.XmlTextWriter) As System.Xml.XmlTextWriter
        If writer IsNot Nothing Then
            Dim trailCount As Integer
            Dim value As Decimal

            writer.WriteStartElement("valueSet")

            ' Enumerations are written as integer codes and decimals in invariant culture, so the
            ' text reads back the same under any regional setting.
            writer.WriteAttributeString("operation", CStr(CInt(Operation)))
            writer.WriteAttributeString("trailSize", CStr(CInt(TrailSize)))
            writer.WriteAttributeString("solution", Solution.ToString(Globalization.CultureInfo.InvariantCulture))

            writer.WriteStartElement("values")
            For Each value In Values
                writer.WriteElementString("value", value.ToString(Globalization.CultureInfo.InvariantCulture))
            Next
            writer.WriteEndElement()

            writer.WriteStartElement("trail")
            For trailCount = 0 To _trail.Length - 1
                writer.WriteElementString("value", _trail(trailCount).ToString(Globalization.CultureInfo.InvariantCulture))
            Next
            writer.WriteEndElement()

            writer.WriteEndElement()
        End If

        Return writer
    End Function

    ''' <summary>
    ''' Attributes are read by position, so they must stay in the order WriteXml writes them:
    ''' operation, trailSize, solution. The values list is cleared before it is filled, and the
    ''' trail array grows by one slot per element read.
    ''' </summary>
    Public Sub ReadXml(ByVal iterator As System.Xml.XPath.XPathNodeIterator)
        Dim iterator1 As System.Xml.XPath.XPathNodeIterator
        Dim iterator2 As System.Xml.XPath.XPathNodeIterator
        Dim trailCount As Integer
        Dim trailValue As Integer
        Dim value As Decimal

        If iterator IsNot Nothing Then

            iterator.Current.MoveToFirstAttribute()
            ' Converts the stored integer text to the enumeration value with that number.
            Operation = CType(iterator.Current.Value, SecretTrailsOperationEnumeration)
            iterator.Current.MoveToNextAttribute()
            TrailSize = CType(iterator.Current.Value, SecretTrailsTrailSizeEnumeration)
            iterator.Current.MoveToNextAttribute()
            Solution = Utilities.DecimalStringToInvariantDecimal(iterator.Current.Value)
            iterator.Current.MoveToParent()

            iterator.MoveNext()

            Values.Clear()
            iterator1 = iterator.Current.SelectChildren(Xml.XPath.XPathNodeType.Element)
            If iterator1.Count > 0 Then
                While iterator1.MoveNext
                    value = Utilities.DecimalStringToInvariantDecimal(iterator1.Current.Value)
                    Values.Add(value)
                End While
            End If

            iterator.MoveNext()

            iterator2 = iterator.Current.SelectChildren(Xml.XPath.XPathNodeType.Element)
            If iterator2.Count > 0 Then
                While iterator2.MoveNext
                    trailValue = Utilities.IntegerStringToInvariantInteger(iterator2.Current.Value)
                    ' Preserve keeps earlier entries while adding one slot. When there are no
                    ' trail elements, _trail keeps its previous array.
                    ReDim Preserve _trail(trailCount)
                    _trail(trailCount) = trailValue
                    trailCount += 1
                End While
            End If
        End If
    End Sub

    ''' <summary>
    ''' MemberwiseClone copies references, so the clone shares the Values collection and the trail
    ''' array with the original.
    ''' </summary>
    Public Function Clone() As Object Implements System.ICloneable.Clone
        Dim valueSet As SecretTrailsValueSet

        valueSet = CType(MemberwiseClone, SecretTrailsValueSet)

        Return valueSet
    End Function
#End Region

End Class
End Namespace
