' Represents one hint position with an Active flag; Clone's memberwise copy is complete, since a
' Boolean is its only state.
Imports System.Xml.XPath

Namespace MySystem
Public Class Hint : Implements ICloneable
    Private _active As Boolean
    Public Property Active() As Boolean
        Get
            Return _active
        End Get
        Set(ByVal Value As Boolean)
            _active = Value
        End Set
    End Property

#Region "ICloneable"

    Public Function Clone() As Object Implements System.ICloneable.Clone
        Return MemberwiseClone()
    End Function

#End Region

End Class
End Namespace
