Option Explicit On
Option Strict On
Option Infer Off

Imports ZallaLor.MathResourceStudio5.MyCollections

Namespace Fractions
''' <summary>
''' Holds a collection of fractions. The constructor always creates it, so Fractions is never
''' Nothing on a new group.
''' </summary>
Public Class FractionGroup
    Implements ICloneable


#Region "Initialization"

    ' Preferred constructor
    Public Sub New()

        MyBase.New()

        Me._fractions = New TCollection(Of Fraction)

    End Sub

#End Region

    Private Const M_ModuleName As String = "FractionGroup"

    Private _fractions As TCollection(Of Fraction)

    Public ReadOnly Property Fractions() As TCollection(Of Fraction)
        Get
            Return _fractions
        End Get
    End Property


#Region "ICloneable"

    ''' <summary>
    ''' Returns a memberwise clone of the instance with a cloned collection of fractions.
    ''' </summary>
    Public Function Clone() As Object Implements System.ICloneable.Clone

        ' MemberwiseClone copies only the reference to the collection. Without replacing it below,
        ' both groups would share one list.
        Dim m_NewFractionGroup As FractionGroup = _
            CType(Me.MemberwiseClone(), FractionGroup)

        ' Clone the collections of fractions
        m_NewFractionGroup._fractions = _
            CType(Me.Fractions.Clone(), TCollection(Of Fraction))

        Return m_NewFractionGroup

    End Function

#End Region

End Class
End Namespace
