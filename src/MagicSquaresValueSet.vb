Imports System.Xml
Imports System.Xml.XPath
Imports ZallaLor.MathResourceStudio5.MyCollections

''' <summary>
''' The numbers of one grid, which cells are hints, and the magic sum for the key.
''' </summary>
Public Class MagicSquaresValueSet
    Implements ICloneable

#Region "Properties"

    Private _numbers As New TCollection(Of MagicSquaresNumber)

    Public Property SquareSize As MagicSquaresSizeEnumeration

    Public ReadOnly Property Numbers As TCollection(Of MagicSquaresNumber)
        Get
            Return _numbers
        End Get
    End Property

    Public Property MagicNumber As Integer

#End Region

#Region "Methods"

    Public Sub AddNumbers(ByVal numbers As TCollection(Of MagicSquaresNumber))
        ' Keeps the passed collection itself rather than a copy, so later changes by the caller
        ' show up here.
        Me._numbers = numbers
    End Sub

    Public Sub CalculateSolution()
        Select Case SquareSize
            Case MagicSquaresSizeEnumeration.ThreeXThree
                ' In a 3×3 magic square the sum is three times the centre cell: centre 5 gives 15.
                MagicNumber = Numbers.Item(4).Value * 3
            Case MagicSquaresSizeEnumeration.FourXFour
                ' Sum of the first four numbers, e.g. 16 + 3 + 2 + 13 = 34. Any other SquareSize
                ' leaves MagicNumber unchanged.
                MagicNumber = Numbers.Item(0).Value + Numbers.Item(1).Value + Numbers.Item(2).Value + Numbers.Item(3).Value
        End Select
    End Sub

    Public Sub SetHints(ByVal numberOfHints As Integer)
        Dim unique As TCollection(Of Integer) = New TCollection(Of Integer)
        Dim uniqueNumber As Integer

        ' Cleared first so hints from an earlier call never remain.
        For i As Integer = 0 To Numbers.Count - 1
            Numbers.Item(i).IsHint = False
        Next

        Select Case SquareSize
            Case MagicSquaresSizeEnumeration.ThreeXThree
                unique = MyMath.Utilities.GetScrambledIntegers(9)

                ' Hints take the first numberOfHints scrambled positions; zero or less gives none.
                For i As Integer = 0 To numberOfHints - 1
                    uniqueNumber = unique.Item(i)
                    Numbers.Item(uniqueNumber).IsHint = True
                Next

            Case MagicSquaresSizeEnumeration.FourXFour
                unique = MyMath.Utilities.GetScrambledIntegers(16)

                For i As Integer = 0 To numberOfHints - 1
                    uniqueNumber = unique.Item(i)
                    Numbers.Item(uniqueNumber).IsHint = True
                Next
        End Select
    End Sub

    ''' <summary>
    ''' Compares values position by position; hint flags are ignored.
    ''' </summary>
    Public Function IsEqual(ByVal target As TCollection(Of MagicSquaresNumber)) As Boolean
        ' Make sure number collections are of the same count
        If target.Count <> Numbers.Count Then Return False

        ' Determine if collections are equal
        For i As Integer = 0 To target.Count - 1
            If Numbers.Item(i).Value <> target.Item(i).Value Then Return False
        Next

        Return True
    End Function

    Public Function WriteXml(ByVal writer As XmlTextWriter) As XmlTextWriter
        If writer IsNot Nothing Then
            ' Write starting valueSet element
            writer.WriteStartElement("valueSet")

            ' Write square size
            writer.WriteAttributeString("squareSize", CStr(CInt(SquareSize)))

            ' Write numbers
            For i As Integer = 0 To Numbers.Count - 1
                ' Write start number element
                writer.WriteStartElement("number")

                ' Invariant culture so the file reads back the same under any locale. MagicNumber is
                ' not written; the hint flag is, so a reopened square shows the same clues.
                writer.WriteAttributeString("value", Numbers.Item(i).Value.ToString(System.Globalization.CultureInfo.InvariantCulture))
                writer.WriteAttributeString("isHint", CStr(Numbers.Item(i).IsHint))

                ' Write close number element
                writer.WriteEndElement()
            Next

            ' Write close valueSet element
            writer.WriteEndElement()
        End If

        ' Return the XmlTextWriter 
        Return writer
    End Function

    Public Sub ReadXml(ByVal iterator As XPathNodeIterator)
        If iterator IsNot Nothing Then
            ' Determine the square size
            iterator.Current.MoveToFirstAttribute()
            ' Reads the first attribute, so squareSize must stay the first one written and hold
            ' the enum's integer.
            SquareSize = CType(iterator.Current.Value, MagicSquaresSizeEnumeration)
            iterator.Current.MoveToParent()

            ' Add numbers
            While iterator.MoveNext
                ' Get the metadata 
                Dim number As MagicSquaresNumber = New MagicSquaresNumber

                ' Get the number from the attribute 
                number.IsHint = (iterator.Current.GetAttribute("isHint", String.Empty) = "True")
                iterator.Current.MoveToFirstAttribute()
                number.Value = MyMath.Utilities.IntegerStringToInvariantInteger(iterator.Current.Value)
                ' Appended rather than replacing, so reading into a set that already has numbers
                ' keeps the old ones first.
                Numbers.Add(number)
                iterator.Current.MoveToParent()
            End While
        End If
    End Sub

    ''' <summary>
    ''' The copy shares the same Numbers collection, so SetHints on either changes both.
    ''' </summary>
    Public Function Clone() As Object Implements System.ICloneable.Clone
        'Assign a shallow copy of the object
        Return MemberwiseClone()
    End Function

#End Region

End Class
