Imports ZallaLor.MathResourceStudio5.MyCollections

''' <summary>
''' One column of a section segment on a page, in page coordinates (1/100 inch, margins
''' included). ElementSegments are in top-to-bottom order.
''' </summary>
Public Class PageSectionColumn


    Public Property Left As Integer
    Public Property Top As Integer
    Public Property Width As Integer
    Public Property Height As Integer
    Public ReadOnly Property ElementSegments As New TCollection(Of PageElementSegment)

    ''' <summary>
    ''' The top of the free space below the last element segment.
    ''' </summary>
    Friend ReadOnly Property Bottom As Integer
        Get
            If ElementSegments.Count = 0 Then Return Top
            Dim last As PageElementSegment = ElementSegments(ElementSegments.Count - 1)
            Return last.Top + last.Height
        End Get
    End Property

End Class
