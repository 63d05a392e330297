' Describes one laid-out block: two integer indexes, its DisplayRow collection, size, padding,
' border and background, plus answer-bank styling and two printing flags; Dispose releases the row
' collection.
Imports ZallaLor.MathResourceStudio5.MyCollections
Imports ZallaLor.MathResourceStudio5.Properties.Common

Public Class DisplayElement
    Implements IDisposable


    Public Property DataSectionIndex As Integer
    Public Property DataElementIndex As Integer
    Public ReadOnly Property Rows As New TCollection(Of DisplayRow)
    Public Property Width As Integer
    Public Property Height As Integer
    Public Property Padding As New PaddingProperties
    Public Property BackgroundColor As Color = Color.White
    Public Property Border As New BorderProperties
    Public Property AnswerBankBackgroundColor As Color = Color.White
    ''' <summary>
    ''' Unlike Border and Padding, the two answer-bank style properties start as Nothing, so code
    ''' reading them must assign them first or check for Nothing.
    ''' </summary>
    Public Property AnswerBankBorder As BorderProperties
    Public Property AnswerBankPadding As PaddingProperties
    Public Property ForceToNextPage As Boolean
    Public Property OkToPrintForLimited As Boolean


#Region "IDisposable Support"
    Private disposedValue As Boolean ' To detect redundant calls

    ' IDisposable
    Protected Overridable Sub Dispose(disposing As Boolean)
        ' Repeat calls are ignored, so Rows is disposed at most once.
        If Not Me.disposedValue Then
            If disposing Then
                Me.Rows.Dispose()
            End If

        End If
        Me.disposedValue = True
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        ' Do not change this code.  Put cleanup code in Dispose(disposing As Boolean) above.
        Dispose(True)
        GC.SuppressFinalize(Me)
    End Sub
#End Region
End Class
