''' <summary>
''' A checklist entry that pairs a text value with a checked flag and can copy itself for editing.
''' </summary>
Public Class EditorChecklistItem
    Implements ICloneable
    Public Property Value() As String
        Get
            Return _value
        End Get
        Set(ByVal value As String)
            _value = value
        End Set
    End Property
    Private _value As String

    Public Property Checked() As Boolean
        Get
            Return _checked
        End Get
        Set(ByVal value As Boolean)
            _checked = value
        End Set
    End Property
    Private _checked As Boolean

    Public Function Clone() As Object Implements ICloneable.Clone
        ' This is a shallow copy of both fields, and sharing the string reference is harmless
        ' because strings are immutable.
        Return DirectCast(MyBase.MemberwiseClone, EditorChecklistItem)
    End Function
End Class
