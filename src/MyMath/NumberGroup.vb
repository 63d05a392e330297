' Groups a collection of Number objects with one Solution and an orientation flag. Clone copies
' the group so the collection and solution are not shared with the original.
Imports ZallaLor.MathResourceStudio5.MyCollections

Namespace MyMath
Public Class NumberGroup
    Implements ICloneable

#Region "FIELDS"

    Private _numbers As New TCollection(Of Number)
    Public ReadOnly Property Numbers() As TCollection(Of Number)
        Get
            Return Me._numbers
        End Get
    End Property

    ''' <summary>
    ''' Starts as a new Solution, so Clone has an object to copy unless the setter has been given
    ''' Nothing.
    ''' </summary>
    Private _solution As New Solution()
    ' in an equation
    Public Property Solution() As Solution
        Get
            Return Me._solution
        End Get
        Set(ByVal value As Solution)
            Me._solution = value
        End Set
    End Property

    ''' <summary>
    ''' Stored and copied by Clone; nothing in this class reads it.
    ''' </summary>
    Private _verticalOrientation As Boolean
    Public Property VerticalOrientation() As Boolean
        Get
            Return Me._verticalOrientation
        End Get
        Set(ByVal value As Boolean)
            Me._verticalOrientation = value
        End Set
    End Property

#End Region

#Region "CONSTRUCTORS"

    Public Sub New()
    End Sub

#End Region

#Region "Cloneable Interface"
    Public Function Clone() As Object Implements System.ICloneable.Clone

        Dim newNumberGroup As NumberGroup
        newNumberGroup = CType(Me.MemberwiseClone(), NumberGroup)
        ' Replaces the shared references that MemberwiseClone copied with the collection's own
        ' Clone and with Solution.Clone. If Solution has been set to Nothing, this call throws.
        newNumberGroup._numbers = CType(Me.Numbers.Clone(), TCollection(Of Number))
        newNumberGroup.Solution = CType(Me.Solution.Clone(), Solution)
        Return newNumberGroup

    End Function
#End Region

End Class
End Namespace
