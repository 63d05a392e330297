Imports ZallaLor.MathResourceStudio5.MyCollections

Namespace Algebra
''' <summary>
''' Pattern editor of the Equations - Single Variable (One Side) set, on the shared PatternListEditor form. The rows
''' start as copies of the patterns passed in; Patterns returns new pattern items built from the
''' rows, in list order.
''' </summary>
Public Class EquationsIPatternsEditor
    Inherits PatternListEditor

    Public Sub New(ByVal patterns As TCollection(Of PatternItem))
        MyBase.New()
        If patterns Is Nothing Then Exit Sub
        For Each pattern As PatternItem In patterns
            AddPattern(pattern.Value, pattern.Active)
        Next
    End Sub

    Public ReadOnly Property Patterns() As TCollection(Of PatternItem)
        Get
            Dim list As New TCollection(Of PatternItem)
            For i As Integer = 0 To PatternCount - 1
                Dim pattern As New PatternItem
                pattern.Value = PatternValue(i)
                pattern.Active = PatternActive(i)
                list.Add(pattern)
            Next
            Return list
        End Get
    End Property

End Class
End Namespace
