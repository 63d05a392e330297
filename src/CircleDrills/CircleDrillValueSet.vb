' Holds one circle drill's numbers: a target, the ring values and their solutions, plus the
' operation and subtraction direction codes. CalculateSolution fills the solutions from the values
' and target. WriteXml and ReadXml store the target and values, so the solutions can be rebuilt
' after loading.
Imports System.Globalization
Imports System.Xml
Imports System.Xml.XPath
Imports ZallaLor.MathResourceStudio5.Enumerations

Namespace CircleDrills
Public Class CircleDrillValueSet
    Implements ICloneable

    ''' <summary>
    ''' Arrays declared with upper bound 10 hold eleven entries, and the exercise reads indices 0 to
    ''' 9.
    ''' </summary>
    Public Sub New()
        _values = New Decimal(10) {}
        _solutions = New Decimal(10) {}
    End Sub

    Private _values As Decimal()
    Private _solutions As Decimal()

    Public Property Target() As Decimal
        Get
            Return _target
        End Get
        Set(ByVal value As Decimal)
            _target = value
        End Set
    End Property
    Private _target As Decimal

    Public Property SubractionDirection() As Int32
        Get
            Return _subtractionDirection
        End Get
        Set(ByVal value As Int32)
            _subtractionDirection = value
        End Set
    End Property
    Private _subtractionDirection As Int32

    Public Property Operation() As Int32
        Get
            Return _operation
        End Get
        Set(ByVal value As Int32)
            _operation = value
        End Set
    End Property
    Private _operation As Int32

    ''' <summary>
    ''' Stores the caller's array itself. CalculateSolution writes one solution per entry, so this
    ''' array must be no longer than the eleven-slot solutions array.
    ''' </summary>
    Public Sub AddValues(ByVal values As Decimal())
        _values = values
    End Sub

    ''' <summary>
    ''' With target 5 and value 3, addition gives 8, Random subtraction gives 5 - 3 = 2, any other
    ''' direction gives 3 - 5 = -2, and multiplication gives 15. Unknown operation codes leave the
    ''' solutions unchanged.
    ''' </summary>
    Public Sub CalculateSolution()
        Dim index As Int32
        Select Case Operation
            Case ProblemOperation.Addition
                For index = 0 To _values.Length - 1
                    _solutions(index) = Target + _values(index)
                Next
            Case ProblemOperation.Subtraction
                If SubractionDirection = ProblemSubtractionDirection.Random Then
                    For index = 0 To _values.Length - 1
                        _solutions(index) = Target - _values(index)
                    Next
                Else
                    For index = 0 To _values.Length - 1
                        _solutions(index) = _values(index) - Target
                    Next
                End If
            Case ProblemOperation.Multiplication
                For index = 0 To _values.Length - 1
                    _solutions(index) = Target * _values(index)
                Next
            ' Division treats the stored values as quotients. They become the solutions, and each
            ' value is replaced by quotient times target, so target 4 and value 7 yield the
            ' problem 28 ÷ 4 with solution 7.
            Case ProblemOperation.HorizontalDivision
                For index = 0 To _values.Length - 1
                    _solutions(index) = _values(index)
                Next
                For index = 0 To _values.Length - 1
                    _values(index) = _solutions(index) * Target
                Next
        End Select
    End Sub

    Public Function AcquireSolution(ByVal index As Int32) As Decimal
        Return _solutions(index)
    End Function

    Public Function AcquireValue(ByVal index As Int32) As Decimal
        Return _values(index)
    End Function

    ''' <summary>
    ''' A null writer writes nothing and is returned as it came. Numbers are written in invariant
    ''' culture.
    ''' </summary>
    Public Function WriteXml(ByVal writer As XmlTextWriter) As XmlTextWriter
        If Not writer Is Nothing Then
            writer.WriteStartElement("valueSet")
            writer.WriteAttributeString("target", Target.ToString(CultureInfo.InvariantCulture))
            Dim index As Int32
            ' For division the quotients are saved rather than the rebuilt dividends, because
            ' those quotients are what CalculateSolution expects as input.
            If Operation = ProblemOperation.HorizontalDivision Then
                For index = 0 To _values.Length - 1
                    writer.WriteElementString("value", _solutions(index).ToString(CultureInfo.InvariantCulture))
                Next
            Else
                For index = 0 To _values.Length - 1
                    writer.WriteElementString("value", _values(index).ToString(CultureInfo.InvariantCulture))
                Next
            End If
            writer.WriteEndElement()
        End If
        Return (writer)
    End Function

    ''' <summary>
    ''' Takes the target from the element's first attribute, then reads each child element as one
    ''' value. Solutions are not touched here, so CalculateSolution has to follow.
    ''' </summary>
    Public Sub ReadXml(ByVal iterator As XPathNodeIterator)
        Dim index As Int32
        If Not iterator Is Nothing Then
            iterator.Current.MoveToFirstAttribute()
            Target = MyMath.Utilities.DecimalStringToInvariantDecimal(iterator.Current.Value)
            iterator.Current.MoveToParent()
            Dim nodeIterator As XPathNodeIterator = iterator.Current.SelectChildren(XPathNodeType.Element)
            Dim value As Decimal
            While nodeIterator.MoveNext()
                value = MyMath.Utilities.DecimalStringToInvariantDecimal(nodeIterator.Current.Value)
                ' Redimensioning to the current index while preserving keeps earlier entries. The
                ' first pass cuts the array to one slot, so it ends up exactly as long as the
                ' number of children.
                ReDim Preserve _values(index)
                _values(index) = value
                index += 1
            End While
        End If
    End Sub

    ''' <summary>
    ''' The arrays are cloned so the copy gets its own values and solutions. Decimal entries are
    ''' value types, so those arrays are independent of the original's.
    ''' </summary>
    Public Function Clone() As Object Implements ICloneable.Clone
        Dim cloned As CircleDrillValueSet = Me.MemberwiseClone
        If _values IsNot Nothing Then
            cloned._values = CType(_values.Clone(), Decimal())
        End If
        If _solutions IsNot Nothing Then
            cloned._solutions = CType(_solutions.Clone(), Decimal())
        End If
        Return (cloned)
    End Function

End Class
End Namespace
