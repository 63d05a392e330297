''' <summary>
''' Wraps a typed collection of NumberWord entries and hands XML writing and reading to that
''' collection under a caller-given prefix, reading each item as "NumberWord". Clone makes a shallow
''' copy, then puts the result of Numbers.Clone in place of the reference MemberwiseClone shared.
''' </summary>
Public Class NumberWords : Implements ICloneable

    Public Numbers As New MyCollections.TCollection(Of NumberWord)

    Public Function WriteProperties(ByVal myWriter As System.Xml.XmlTextWriter, ByVal prefix As String) As System.Xml.XmlTextWriter
        If Not (myWriter Is Nothing) Then
            myWriter = Me.Numbers.WriteXml(myWriter, prefix)
        End If
        Return myWriter
    End Function

    Public Sub ReadProperties(ByVal myIterator As System.Xml.XPath.XPathNodeIterator, ByVal prefix As String)
        If Not (myIterator Is Nothing) Then
            Me.Numbers.ReadXml(myIterator, prefix, "NumberWord")
        End If
    End Sub

    Public Function Clone() As Object Implements System.ICloneable.Clone

        Dim newNumberSet As NumberWords
        newNumberSet = DirectCast(Me.MemberwiseClone(), NumberWords)
        newNumberSet.Numbers = DirectCast(Me.Numbers.Clone(), MyCollections.TCollection(Of NumberWord))
        Return newNumberSet

    End Function

End Class
