' Supplies a starter list of five labels, Peaches, Apples, Pears, Oranges and Plums in that order,
' each a new DataLabel with only Name set.
Imports ZallaLor.MathResourceStudio5.MyCollections

Namespace MakeABarGraph

    Friend Module MakeBarGraphUtilities

        ''' <summary>
        ''' Every call builds new objects, so callers may change the returned list without affecting
        ''' later calls.
        ''' </summary>
        Public Function GetDefaultItems() As TCollection(Of DataLabel)
            Dim newTCollection As New TCollection(Of DataLabel)

            Dim newDataLabel As DataLabel

            newDataLabel = New DataLabel
            newDataLabel.Name = "Peaches"
            newTCollection.Add(newDataLabel)

            newDataLabel = New DataLabel
            newDataLabel.Name = "Apples"
            newTCollection.Add(newDataLabel)

            newDataLabel = New DataLabel
            newDataLabel.Name = "Pears"
            newTCollection.Add(newDataLabel)

            newDataLabel = New DataLabel
            newDataLabel.Name = "Oranges"
            newTCollection.Add(newDataLabel)

            newDataLabel = New DataLabel
            newDataLabel.Name = "Plums"
            newTCollection.Add(newDataLabel)

            Return newTCollection

        End Function

    End Module

End Namespace
