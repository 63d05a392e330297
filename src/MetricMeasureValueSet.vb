' Holds one metric conversion item: an original unit, a converted unit, and the question and
' answer text shown for it. CalculateSolution derives the converted value from the difference
' between the two units' levels and then calls FormatValues, so the formatted strings are current
' only after it has run. WriteXml and ReadXml store the two units as a pair in a fixed order,
' original first.
Imports System
Imports System.Xml.XPath
Imports System.Xml
Imports ZallaLor.MathResourceStudio5.MyMath
Imports ZallaLor.MathResourceStudio5.MyTools


Public Class MetricMeasureValueSet
    Implements ICloneable
    ''' <summary>
    ''' Both units start as new objects, so CalculateSolution and ReadXml can use them without first
    ''' assigning them, unless a setter replaces one with Nothing.
    ''' </summary>
    Private _originalUnit As New MetricMeasuresUnit
    Private _convertedUnit As New MetricMeasuresUnit
    Private _formattedSolution As String
    Private _formattedQuestion As String

    Public Property OriginalUnit() As MetricMeasuresUnit
        Get
            Return _originalUnit
        End Get
        Set(ByVal value As MetricMeasuresUnit)
            _originalUnit = value
        End Set
    End Property

    Public Property ConvertedUnit() As MetricMeasuresUnit
        Get
            Return _convertedUnit
        End Get
        Set(ByVal value As MetricMeasuresUnit)
            _convertedUnit = value
        End Set
    End Property

    Public Property FormattedSolution() As String
        Get
            Return _formattedSolution
        End Get
        Set(ByVal value As String)
            _formattedSolution = value
        End Set
    End Property

    Public Property FormattedQuestion() As String
        Get
            Return _formattedQuestion
        End Get
        Set(ByVal value As String)
            _formattedQuestion = value
        End Set
    End Property

    ''' <summary>
    ''' Converts by the level difference as a power of ten; for example, original level 3 and
    ''' converted level 0 give a difference of 3 and a multiplier of 1000, so an original value of 2
    ''' becomes 2000.
    ''' </summary>
    Public Sub CalculateSolution()

        ' An empty original abbreviation marks an unset item: both texts become "No Unit" and the
        ' converted value is left as it was.
        If OriginalUnit.Abbreviation = String.Empty Then
            FormattedSolution = "No Unit"
            FormattedQuestion = "No Unit"

        Else

            '-----------------------------------------------------------------------------------
            'Find difference between level of original unit and level of converted unit - 9,-6,-3,-2,-1,0,1,2,3,6,9
            Dim difference As Integer = OriginalUnit.Level - ConvertedUnit.Level

            'Convert the difference to a multiplier
            Dim decMultiplier As Decimal = GetMultiplier(difference)

            ' Calculate values for conversion unit
            ConvertedUnit.Value = OriginalUnit.Value * decMultiplier

            ' Formatting runs after the converted value is assigned, so the solution text shows
            ' the new value.
            FormatValues()


        End If
    End Sub

    Public Sub FormatValues()

        'Format and return the values for the answer key
        FormattedQuestion = MyMath.Utilities.NumberToCurrentCultureFormat(OriginalUnit.Value) & " " & OriginalUnit.Abbreviation
        Dim dec As Decimal = MyMath.Utilities.RemoveTrailingZerosInDecimal(ConvertedUnit.Value)
        ' The solution text is the number alone, while the question text also carries the original
        ' unit's abbreviation.
        FormattedSolution = MyMath.Utilities.NumberToCurrentCultureFormat(dec)

    End Sub

    ''' <summary>
    ''' Maps a level difference to its power of ten. Any difference outside -9 to 9 returns 0, which
    ''' makes the converted value 0.
    ''' </summary>
    Private Shared Function GetMultiplier(ByVal steps As Integer) As Decimal
        Select Case steps
            Case -9
                Return 0.000000001D
            Case -8
                Return 0.00000001D
            Case -7
                Return 0.0000001D
            Case -6
                Return 0.000001D
            Case -5
                Return 0.00001D
            Case -4
                Return 0.0001D
            Case -3
                Return 0.001D
            Case -2
                Return 0.01D
            Case -1
                Return 0.1D
            Case 0
                Return 1D
            Case 1
                Return 10D
            Case 2
                Return 100D
            Case 3
                Return 1000D
            Case 4
                Return 10000D
            Case 5
                Return 100000D
            Case 6
                Return 1000000D
            Case 7
                Return 10000000D
            Case 8
                Return 100000000D
            Case 9
                Return 1000000000D
            Case Else
                Return 0D
        End Select
    End Function

    'Write to the xmlfile passed by the user.
    Public Function WriteXml(ByVal writer As XmlTextWriter) As XmlTextWriter
        ' A Nothing writer is returned unchanged, with nothing written.
        If writer IsNot Nothing Then
            writer.WriteStartElement("valueSet")
            ' The original unit is written before the converted unit, and ReadXml reads them back
            ' in that same order.
            writer = OriginalUnit.WriteXml(writer)
            writer = ConvertedUnit.WriteXml(writer)
            writer.WriteEndElement()
        End If
        Return writer
    End Function

    Public Sub ReadXml(ByVal iterator As XPathNodeIterator)
        If iterator IsNot Nothing Then
            ' The iterator is advanced before each unit reads from it, and the result of MoveNext
            ' is not checked.
            iterator.MoveNext()
            OriginalUnit.ReadXml(iterator)
            iterator.MoveNext()
            ConvertedUnit.ReadXml(iterator)
        End If
    End Sub

    Public Function Clone() As Object Implements ICloneable.Clone
        ' MemberwiseClone copies only the field references, so the clone shares both unit objects
        ' with its source until a setter replaces them.
        Return MemberwiseClone()
    End Function

End Class
