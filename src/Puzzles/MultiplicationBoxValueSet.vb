' Pairs a box size with its values table and moves both to and from a valueSet XML element.
' ReadXml rebuilds the table from the stored size, loads the saved cells and recomputes the answer
' products, which are not stored; Clone deep-copies the table so copies never share cells.
Imports System.Xml
Imports System.Xml.XPath

Namespace Puzzles
Public Class MultiplicationBoxValueSet
    Implements ICloneable

    Public Sub New()
        MyBase.New()
    End Sub


#Region " Declarations "

    Private _valuesTable As New MultiplicationBoxValuesTable
    ''' <summary>
    ''' The default of 4 gives Build a 6-by-6 grid.
    ''' </summary>
    Private _boxSize As Integer = 4

#End Region

#Region " Properties "

    Public Property ValuesTable() As MultiplicationBoxValuesTable
        Get
            Return _valuesTable
        End Get
        Set(ByVal value As MultiplicationBoxValuesTable)
            _valuesTable = value
        End Set
    End Property

    Public Property BoxSize() As Integer
        Get
            Return _boxSize
        End Get
        Set(ByVal value As Integer)
            _boxSize = value
        End Set
    End Property

#End Region

#Region " XML "

    Public Function WriteXml(ByVal writer As XmlTextWriter) As XmlTextWriter

        If Not writer Is Nothing Then

            writer.WriteStartElement("valueSet")
            writer.WriteAttributeString("boxSize", BoxSize)
            writer = ValuesTable.WriteXml(writer)
            writer.WriteEndElement()

        End If

        Return writer

    End Function

    Public Sub ReadXml(ByVal iterator As XPathNodeIterator)

        If Not iterator Is Nothing Then

            'Get boxSize attribute:
            iterator.Current.MoveToFirstAttribute()
            ' Box size is taken from the first attribute, as WriteXml writes it, and the string is
            ' converted implicitly to Integer.
            Me.BoxSize = iterator.Current.Value

            'Get boxsize children...
            iterator.Current.MoveToParent()
            Dim myIterator As XPathNodeIterator = iterator.Current.SelectChildren(XPathNodeType.Element)
            ' Moves myIterator onto the first child element, the valuesTable element, before it is
            ' handed to the table.
            myIterator.MoveNext()
            If myIterator.Count > 0 Then
                ' Order matters: Build creates the cells ReadXml fills, and CalculateAnswers
                ' derives the answer products from those loaded values.
                Me.ValuesTable.Build(Me.BoxSize)
                Me.ValuesTable.ReadXml(myIterator)
                Me.ValuesTable.CalculateAnswers()
            End If

        End If

    End Sub

#End Region

#Region " ICloneable Members "

    Public Function Clone() As Object Implements System.ICloneable.Clone

        Dim newValueSet As MultiplicationBoxValueSet
        newValueSet = MyBase.MemberwiseClone

        ' Without this the copy would keep a reference to the same table and share its cells.
        newValueSet.ValuesTable = CType(Me.ValuesTable.Clone, MultiplicationBoxValuesTable)

        Return newValueSet

    End Function

#End Region

End Class
End Namespace
