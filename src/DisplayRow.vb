Imports ZallaLor.MathResourceStudio5.MyCollections

''' <summary>
''' One row of a display element: the unit that is never split across pages. CurrentLeft starts at
''' the left given to the constructor; CurrentTop and Height start at 0 and grow as items are
''' placed. The items belong to the data model, so the row never disposes or renumbers them.
''' </summary>
Public Class DisplayRow


    Public Property Width As Integer
    Public Property CurrentLeft As Integer
    Public Property CurrentTop As Integer
    Public Property Height As Integer
    Public Property SectionIndex As Integer
    Public ReadOnly Property MyItems As New TCollection(Of Items.Item)

    Public Sub New(ByVal width As Integer, ByVal left As Integer)
        Me.Width = width
        Me.CurrentLeft = left
    End Sub

End Class
