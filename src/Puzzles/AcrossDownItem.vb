' Holds one cell of an across-downs grid: a number, the text shown for it, and a flag marking
' cells that hold a computed result. Setting NumericValue also rewrites StringValue, so 12 becomes
' "12". Setting StringValue leaves NumericValue untouched, so symbol cells keep 0.
Namespace Puzzles
Public Class AcrossDownItem

#Region " Variables "
#Region " Truth Variables "
    Private _numericValue As Int32
    Private _stringValue As String
    Private _answer As Boolean
#End Region
#End Region

#Region " Properties "
#Region " Truth Property Declarations "
    Public Property NumericValue() As Int32
        Get
            Return _numericValue
        End Get

        Set(ByVal newValue As Int32)
            _numericValue = newValue
            _stringValue = CStr(newValue)
        End Set
    End Property

    Public Property StringValue() As String
        Get
            Return _stringValue
        End Get

        Set(ByVal newValue As String)
            _stringValue = newValue
        End Set
    End Property

    Public Property Answer() As Boolean
        Get
            Return _answer
        End Get

        Set(ByVal newValue As Boolean)
            _answer = newValue
        End Set
    End Property
#End Region
#End Region

#Region " Methods "
#End Region
End Class
End Namespace
