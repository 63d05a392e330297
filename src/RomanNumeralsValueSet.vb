' Holds one exercise's data: the number, its question and answer text, and whether it is shown as
' an Arabic-to-Roman conversion.
Imports ZallaLor.MathResourceStudio5.MyCollections

Public Class RomanNumeralsValueSet
    Implements ICloneable

    Private _numericValue As Integer
    Public Property NumericValue() As Integer
        Get
            Return _numericValue
        End Get
        Set(ByVal value As Integer)
            _numericValue = value
        End Set
    End Property

    Private _question As String
    Public Property Question() As String
        Get
            Return _question
        End Get
        Set(ByVal value As String)
            _question = value
        End Set
    End Property

    Private _answer As String
    Public Property Answer() As String
        Get
            Return _answer
        End Get
        Set(ByVal value As String)
            _answer = value
        End Set
    End Property

    Private _arabicToRoman As Boolean
    Public Property ArabicToRoman() As Boolean
        Get
            Return _arabicToRoman
        End Get
        Set(ByVal value As Boolean)
            _arabicToRoman = value
        End Set
    End Property

    ''' <summary>
    ''' A shallow copy is enough because every field is an Integer, Boolean or String, so the copy
    ''' shares nothing that can change.
    ''' </summary>
    Public Function Clone() As Object Implements System.ICloneable.Clone
        Return MemberwiseClone
    End Function

End Class
