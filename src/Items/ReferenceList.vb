' Abstract Item base for reference lists: it tags the item type, carries a font and colour, and
' positions itself by writing or shifting Left and Top directly.
Namespace Items

    Public MustInherit Class ReferenceList
        Inherits Item

        Public Const Spacing1 As Integer = 1
        Public Const Spacing2 As Integer = 2
        Public Const Spacing3 As Integer = 3
        Public Const Spacing4 As Integer = 4

        Protected Sub New()
            Me.ItemType = Enumerations.ItemTypeEnumeration.ReferenceList
        End Sub

        Public Property Font As Font
        Public Property Color As Color

        ''' <summary>
        ''' Both hooks do nothing here; subclasses override them to size themselves and recolour.
        ''' </summary>
        Overridable Sub CalculateDimensions()

        End Sub
        Overridable Sub ApplyFontColorChange(ByVal newColor As Color)

        End Sub

        Overrides Sub SetLocationLeft(ByVal left As Integer, ByVal columnWidth As Integer)
            Me.Left = left
        End Sub

        Overrides Sub SetLocationTop(ByVal top As Integer)
            Me.Top = top
        End Sub

        ''' <summary>
        ''' Adjust methods add a signed offset, so a negative value moves the item left.
        ''' </summary>
        Overrides Sub AdjustLocationLeft(ByVal leftAdjustment As Integer)
            Me.Left += leftAdjustment
        End Sub

        Overrides Sub AdjustLocationTop(ByVal topAdjustment As Integer)
            Me.Top += topAdjustment
        End Sub

    End Class

End Namespace
