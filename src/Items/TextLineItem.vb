Imports ZallaLor.MathResourceStudio5.Enumerations

Namespace Items

''' <summary>
''' One line of wrapped text, drawn across a fixed width with its alignment. Text elements,
''' quotes and set instructions put one in each row.
''' </summary>
Public Class TextLineItem
    Inherits TextItem

    ''' <summary>
    ''' ItemType is TextLine; set instructions change it to Instructions.
    ''' </summary>
    Sub New(ByVal text As String, ByVal font As Font, ByVal color As Color, ByVal width As Integer, ByVal alignment As AlignmentEnumeration)

        MyBase.New(text, font, color)
        Me.ItemType = ItemTypeEnumeration.TextLine
        Me.Width = width
        Me.TextLabel.Width = width
        Me.TextLabel.Alignment = ToStringAlignment(alignment)
        Me.Height = Me.TextLabel.CalculateHeight

    End Sub

    ''' <summary>
    ''' Only Left is named elsewhere in the code, so the other alignments are matched by member
    ''' name; anything else is drawn left-aligned.
    ''' </summary>
    Friend Shared Function ToStringAlignment(ByVal alignment As AlignmentEnumeration) As StringAlignment
        Select Case alignment.ToString()
            Case "Center", "Centre"
                Return StringAlignment.Center
            Case "Right"
                Return StringAlignment.Far
            Case Else
                Return StringAlignment.Near
        End Select
    End Function

End Class

End Namespace
