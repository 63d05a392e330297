Imports ZallaLor.MathResourceStudio5.MyCollections
Imports ZallaLor.MathResourceStudio5.Enumerations
Imports System.Xml
Imports System.Xml.XPath

''' <summary>
''' Base for exercise sets that keep one value set per exercise in ValueSets. It saves the
''' General properties and an Exercises element holding each exercise's valueSet, reads them back
''' in order, keeps the answer bank in step after an edit and gives a clone its own ValueSets.
''' </summary>
Public MustInherit Class ValueSetOperations(Of TValueSet)
    Inherits GeneralOperations

    ''' <summary>
    ''' Reads one saved value set from the valueSet element the iterator stands on.
    ''' </summary>
    Protected MustOverride Function ReadValueSet(ByVal iterator As XPathNodeIterator) As TValueSet

    Public Overrides Function WriteElement(ByVal writer As XmlTextWriter) As XmlTextWriter

        If writer Is Nothing Then Throw New ArgumentNullException("writer")

        writer.WriteStartElement(ElementName, "http://www.zallalor.com")
        writer = XmlUtilities.WriteProperties(writer, Me, "General")
        writer = MyBase.WriteElement(writer)

        ' Each exercise writes an exercise element holding its valueSet; ReadElement reads them
        ' back in order.
        writer.WriteStartElement("Exercises", "http://www.zallalor.com")
        For Each exercise As GeneralExercise In Items
            writer = exercise.WriteXml(writer)
        Next
        writer.WriteEndElement()

        writer.WriteEndElement()

        Return writer

    End Function
    Public Overrides Function WriteOptions(ByVal writer As XmlTextWriter) As XmlTextWriter

        If writer Is Nothing Then Throw New ArgumentNullException("writer")

        writer = XmlUtilities.WriteProperties(writer, Me, "General")
        writer = MyBase.WriteOptions(writer)

        Return writer

    End Function
    Public Overrides Sub ReadElement(ByVal iterator As XPathNodeIterator)

        If iterator Is Nothing Then Exit Sub

        XmlUtilities.ReadProperties(iterator, Me, "General")
        MyBase.ReadElement(iterator)

        Dim exercisesIterator As XPathNodeIterator = iterator.Current.SelectDescendants("Exercises", "http://www.zallalor.com", True)
        If exercisesIterator.MoveNext() Then
            Dim exerciseIterator As XPathNodeIterator = exercisesIterator.Current.SelectChildren(XPathNodeType.Element)
            Do While exerciseIterator.MoveNext()
                Dim valueSetIterator As XPathNodeIterator = exerciseIterator.Current.SelectChildren(XPathNodeType.Element)
                If valueSetIterator.MoveNext() Then
                    ValueSets.Add(ReadValueSet(valueSetIterator))
                End If
            Loop
        End If

    End Sub
    Public Overrides Sub ReadOptions(ByVal iterator As XPathNodeIterator)

        If iterator Is Nothing Then Exit Sub

        XmlUtilities.ReadProperties(iterator, Me, "General")
        MyBase.ReadOptions(iterator)

    End Sub

    Public Overrides Function EditItem(ByVal item As Items.Item) As Boolean

        Dim exercise As GeneralExercise
        Dim rtnValue As Boolean

        If Not item Is Nothing AndAlso item.ItemType = ItemTypeEnumeration.Exercise Then
            exercise = TryCast(item, GeneralExercise)
            If Not exercise Is Nothing AndAlso exercise.Edit Then
                AnswerBank.ChangeAnswerBank(exercise.ExerciseIndex, exercise.AcquireFormattedSolution())
                rtnValue = True
            End If
        End If

        Return rtnValue

    End Function
    Public Overrides Function Clone() As Object
        Dim op As ValueSetOperations(Of TValueSet) = CType(MemberwiseClone(), ValueSetOperations(Of TValueSet))
        op._valueSets = CType(ValueSets.Clone, TCollection(Of TValueSet))
        op = MyBase.Clone(op)
        Return op
    End Function

    Private _valueSets As TCollection(Of TValueSet) = New TCollection(Of TValueSet)
    Public ReadOnly Property ValueSets() As TCollection(Of TValueSet)
        Get
            Return _valueSets
        End Get
    End Property

End Class
