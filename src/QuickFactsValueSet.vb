' Holds the two operands, the operation and the integer solution for one quick-facts exercise, and
' saves or loads them as a "valueSet" XML element. The solution is not stored in XML; callers
' rebuild it through CalculateSolution after loading or after changing a value.
Imports System.Xml
Imports System.Xml.XPath
Imports ZallaLor.MathResourceStudio5.MyMath
Imports System.Globalization
Public Class QuickFactsValueSet
    Implements ICloneable

    Private _operation As QuickFactsOperationEnumeration
    Private _firstValue As Integer
    Private _secondValue As Integer
    Private _solution As Integer

    'Properties *****************************************************************************

    Public Property Operation() As QuickFactsOperationEnumeration
        Get
            Return _operation
        End Get
        Set(ByVal value As QuickFactsOperationEnumeration)
            _operation = value
        End Set
    End Property

    Public Property FirstValue() As Integer
        Get
            Return _firstValue
        End Get
        Set(ByVal value As Integer)
            _firstValue = value
        End Set
    End Property

    Public Property SecondValue() As Integer
        Get
            Return _secondValue
        End Get
        Set(ByVal value As Integer)
            _secondValue = value
        End Set
    End Property

    Public Property Solution() As Integer
        Get
            Return _solution
        End Get
        Set(ByVal value As Integer)
            _solution = value
        End Set
    End Property

    'Calculate the solution
    Public Sub CalculateSolution()
        ' Any operation without a case leaves the previous solution unchanged.
        Select Case Me.Operation
            Case QuickFactsOperationEnumeration.Addition
                Me.Solution = Me.FirstValue + Me.SecondValue
            Case QuickFactsOperationEnumeration.Subtraction
                Me.Solution = Me.FirstValue - Me.SecondValue
            Case QuickFactsOperationEnumeration.Multiplication
                Me.Solution = Me.FirstValue * Me.SecondValue
            Case QuickFactsOperationEnumeration.Division
                'trap for a divide-by-zero scenario to avoid run-time errors
                If Me.FirstValue = 0 Or Me.SecondValue = 0 Then
                    Me.Solution = 0
                Else
                    ' Integer division truncates, so 7 and 2 give 3.
                    Me.Solution = Me.FirstValue \ Me.SecondValue
                End If
        End Select
    End Sub

    'Write this object to XML
    Public Function WriteXml(ByVal writer As XmlTextWriter) As XmlTextWriter
        If writer IsNot Nothing Then

            writer.WriteStartElement("valueSet")
            writer.WriteAttributeString("firstValue", Me.FirstValue.ToString(CultureInfo.InvariantCulture))
            writer.WriteAttributeString("secondValue", Me.SecondValue.ToString(CultureInfo.InvariantCulture))
            ' The operation is written as its integer value, which ReadXml converts back to the
            ' enumeration.
            writer.WriteAttributeString("operation", CInt(Me.Operation))
            writer.WriteEndElement()
        End If
        Return writer
    End Function

    'Read this object from XML
    Public Sub ReadXml(ByVal iterator As XPathNodeIterator)
        If iterator IsNot Nothing Then

            ' Attributes are read by position, not by name, so they must appear in the order
            ' WriteXml writes them: firstValue, secondValue, operation.
            iterator.Current.MoveToFirstAttribute()
            Me.FirstValue = Utilities.IntegerStringToInvariantInteger(iterator.Current.Value)
            iterator.Current.MoveToNextAttribute()
            Me.SecondValue = Utilities.IntegerStringToInvariantInteger(iterator.Current.Value)
            iterator.Current.MoveToNextAttribute()
            Me.Operation = CType(CInt(iterator.Current.Value), QuickFactsOperationEnumeration)
        End If
    End Sub

    'Clone object
    Public Function Clone() As Object Implements System.ICloneable.Clone
        ' Every field is a value type, so a memberwise copy yields an independent set.
        Return Me.MemberwiseClone()
    End Function
End Class
