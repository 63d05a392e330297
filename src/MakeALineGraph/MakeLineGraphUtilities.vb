Option Strict On

Namespace MakeALineGraph
    ''' <summary>
    ''' Members of a Visual Basic module are shared and can be called without naming the module, so
    ''' code elsewhere in this namespace can call GetDefaultItems directly.
    ''' </summary>
    Module MakeLineGraphUtilities
        ''' <summary>
        ''' Returns a new collection on every call, holding twelve labels from January to December
        ''' in calendar order, so callers can change their copy without affecting others. The names
        ''' are fixed English strings.
        ''' </summary>
        Public Function GetDefaultItems() As MyCollections.TCollection(Of DataLabel)
            ' One variable is reused, but each month gets a label made with New just before its
            ' Name is set, so the twelve Add calls receive freshly created labels.
            Dim monthLabel As DataLabel
            ' The order of the Add calls below is the order of the returned collection, so January
            ' comes first.
            Dim months As MyCollections.TCollection(Of DataLabel) = New MyCollections.TCollection(Of DataLabel)
            monthLabel = New DataLabel
            monthLabel.Name = "January"
            months.Add(monthLabel)
            monthLabel = New DataLabel
            monthLabel.Name = "February"
            months.Add(monthLabel)
            monthLabel = New DataLabel
            monthLabel.Name = "March"
            months.Add(monthLabel)
            monthLabel = New DataLabel
            monthLabel.Name = "April"
            months.Add(monthLabel)
            monthLabel = New DataLabel
            monthLabel.Name = "May"
            months.Add(monthLabel)
            monthLabel = New DataLabel
            monthLabel.Name = "June"
            months.Add(monthLabel)
            monthLabel = New DataLabel
            monthLabel.Name = "July"
            months.Add(monthLabel)
            monthLabel = New DataLabel
            monthLabel.Name = "August"
            months.Add(monthLabel)
            monthLabel = New DataLabel
            monthLabel.Name = "September"
            months.Add(monthLabel)
            monthLabel = New DataLabel
            monthLabel.Name = "October"
            months.Add(monthLabel)
            monthLabel = New DataLabel
            monthLabel.Name = "November"
            months.Add(monthLabel)
            ' December is added last, so it ends the sequence.
            monthLabel = New DataLabel
            monthLabel.Name = "December"
            months.Add(monthLabel)
            ' Only Name is set on each label; any other DataLabel members keep whatever values
            ' construction gave them.
            Return months
        End Function
    End Module

End Namespace
