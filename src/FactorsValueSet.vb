Imports System.Xml
Imports System.Xml.Schema
Imports System.Xml.XPath
Imports System.Globalization

Public Class FactorsValueSet
    Implements ICloneable

    Private _numericValue As Integer
    Public Property NumericValue() As Integer
        Get
            Return _numericValue
        End Get
        Set(ByVal value As Integer)
            _numericValue = value
        End Set
    End Property

    Private _solution As String
    Public Property Solution() As String
        Get
            Return _solution
        End Get
        Set(ByVal value As String)
            _solution = value
        End Set
    End Property

    ''' <summary>
    ''' If true, then show all factors of n including 1 and n.
    ''' If false, then show prime factors of n.
    ''' </summary>
    Private _includeOneAndNumber As Boolean
    Public Property IncludeOneAndNumber() As Boolean
        Get
            Return _includeOneAndNumber
        End Get
        Set(ByVal value As Boolean)
            _includeOneAndNumber = value
        End Set
    End Property

    Public Sub CalculateSolution()
        ' IncludeOneAndNumber defaults to False, so unless it is set this takes the
        ' prime-factor branch.
        Solution = MyMath.Utilities.GetFactors(NumericValue, IncludeOneAndNumber)
    End Sub

    ''' <summary>
    ''' Writes the XML code for the FactorsValueSet class.
    ''' </summary>
    Public Function WriteXml(ByVal writer As System.Xml.XmlTextWriter) As System.Xml.XmlTextWriter
        If writer IsNot Nothing Then
            writer.WriteStartElement("valueSet")
            ' Only the number is saved; Solution and IncludeOneAndNumber are not, so a loaded
            ' set needs CalculateSolution before Solution is used.
            writer.WriteAttributeString("numericValue", NumericValue.ToString(CultureInfo.InvariantCulture))
            writer.WriteEndElement()
        End If

        Return writer
    End Function

    ''' <summary>
    ''' Reads XML and possibly sets the MathResourceStudio5.FactorsValueSet object based upon the values in the file.
    ''' </summary>
    ''' <remarks>
    ''' Use this method to read a pre-existing .MRSML file.
    ''' </remarks>
    Public Sub ReadXml(ByVal iterator As XPathNodeIterator)
        If iterator IsNot Nothing Then
            ' This assumes numericValue is the element's first attribute, as WriteXml writes
            ' it.
            iterator.Current.MoveToFirstAttribute()
            NumericValue = MyMath.Utilities.IntegerStringToInvariantInteger(iterator.Current.Value)
        End If
    End Sub

    Public Function Clone() As Object Implements System.ICloneable.Clone
        ' A shallow copy is enough: the fields are value types and a string.
        Return Me.MemberwiseClone()
    End Function
End Class
