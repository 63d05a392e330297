' Stores a target and its values for one spinner exercise and derives one solution per value
' according to Operation. Values come from AddValues during generation or from ReadXml on load.
' CalculateSolution fills the solutions from them, and WriteXml and ReadXml persist the target and
' values.
Imports System.Globalization

Namespace Probability
Public Class ProbabilitySpinner4ValueSet
    Implements ICloneable

    ''' <summary>
    ''' Both arrays start with 11 slots, indices 0 to 10. AddValues and ReadXml replace _values, but
    ''' _solutions keeps 11 slots, so CalculateSolution needs no more than 11 values.
    ''' </summary>
    Private _values(10) As Decimal
    Private _solutions(10) As Decimal
    Private _target As Decimal
    Private _operation As Integer

    Public Sub New()
    End Sub

#Region "Properties"
    Public Property Target() As Decimal
        Get
            Return Me._target
        End Get
        Set(ByVal value As Decimal)
            Me._target = value
        End Set
    End Property

    Public Property Operation() As Integer
        Get
            Return Me._operation
        End Get
        Set(ByVal value As Integer)
            Me._operation = value
        End Set
    End Property
#End Region

#Region "Methods"

    ''' <summary>
    ''' Stores the caller's array itself, not a copy.
    ''' </summary>
    Public Sub AddValues(ByVal values() As Decimal)
        Me._values = values
    End Sub

    Public Sub CalculateSolution()
        Select Case Me.Operation
            Case 0 'Addition
                Dim value As Decimal
                For i As Integer = 0 To Me._values.Length - 1
                    value = Me.Target + Me._values(i)
                    Me._solutions(i) = value
                Next
            Case 1 'Subtraction
                Dim value As Decimal
                For i As Integer = 0 To Me._values.Length - 1
                    value = Me.Target - Me._values(i)
                    Me._solutions(i) = value
                Next
            Case 2 'Multiplication
                Dim value As Decimal
                For i As Integer = 0 To Me._values.Length - 1
                    value = Me.Target * Me._values(i)
                    Me._solutions(i) = value
                Next
            ' Keeps each original value as the solution and replaces the value with value times
            ' Target, so value divided by Target gives the solution: value 4 with Target 10
            ' becomes 40 with solution 4. Running this case again multiplies the values again.
            Case 3 'Division
                'First, create a Target * multiplier 
                'calculating dividend. Result is the value.
                'Second, create the value by (new value dividend / multiplier).
                'Result is the solution.
                For i As Integer = 0 To Me._values.Length - 1
                    Me._solutions(i) = Me._values(i)
                Next
                Dim value As Decimal
                For i As Integer = 0 To Me._values.Length - 1
                    value = Me._solutions(i)
                    Me._values(i) = value * Me.Target
                Next
        End Select
    End Sub

    Public Function AcquireSolution(ByVal index As Integer) As Decimal
        Return Me._solutions(index)
    End Function

    Public Function AcquireValue(ByVal index As Integer) As Decimal
        Return Me._values(index)
    End Function
#End Region

#Region "Read and Write"

    Public Function WriteXml(ByVal writer As System.Xml.XmlTextWriter) As System.Xml.XmlTextWriter
        If writer Is Nothing = False Then
            writer.WriteStartElement("valueSet")
            writer.WriteAttributeString("target", Me.Target.ToString(CultureInfo.InvariantCulture))
            ' For division the stored values are already multiplied, so the unmultiplied factors
            ' in _solutions are written instead.
            If Me.Operation = 3 Then 'division
                For i As Integer = 0 To Me._values.Length - 1
                    writer.WriteElementString("value", Me._solutions(i).ToString(CultureInfo.InvariantCulture))
                Next
            Else
                For i As Integer = 0 To Me._values.Length - 1
                    writer.WriteElementString("value", Me._values(i).ToString(CultureInfo.InvariantCulture))
                Next
            End If
            writer.WriteEndElement()
        End If

        Return writer
    End Function

    Public Sub ReadXml(ByVal iterator As System.Xml.XPath.XPathNodeIterator)
        If iterator Is Nothing = False Then
            Dim i As Integer
            Dim localValues As Decimal
            ' Reads the target from the first attribute of the element at Current, which WriteXml
            ' writes as its only attribute. It then returns to the element to read its child value
            ' elements.
            iterator.Current.MoveToFirstAttribute()
            Me.Target = MyMath.Utilities.DecimalStringToInvariantDecimal(iterator.Current.Value)
            iterator.Current.MoveToParent()
            Dim localIterator As System.Xml.XPath.XPathNodeIterator = iterator.Current.SelectChildren(Xml.XPath.XPathNodeType.Element)
            While localIterator.MoveNext()
                localValues = MyMath.Utilities.DecimalStringToInvariantDecimal(localIterator.Current.Value)
                ' The first ReDim Preserve shrinks the default array to one slot and each later
                ' one grows it, so _values ends with one entry per value element. Operation is not
                ' read and keeps its current value.
                ReDim Preserve Me._values(i)
                Me._values(i) = localValues
                i += 1
            End While
        End If
    End Sub

    ''' <summary>
    ''' MemberwiseClone copies the array references, so a clone and its source share _values and
    ''' _solutions.
    ''' </summary>
    Public Function Clone() As Object Implements System.ICloneable.Clone
        Return Me.MemberwiseClone()
    End Function

#End Region

End Class
End Namespace
