' A small stand-in for the Bestcode MathParser library, written from this program's callers.
' It evaluates the arithmetic expressions that the Multiple Operations and Algebra Equations
' worksheets build: numbers with "." as decimal point, + - * / ^, unary signs, and grouping with
' ( ), [ ] and { }.
Imports System.Globalization

Namespace Bestcode.MathParser

    ''' <summary>
    ''' Thrown when the expression is malformed; the message says what is wrong and where.
    ''' </summary>
    Public Class ParserException
        Inherits Exception

        Public Sub New(ByVal message As String)
            MyBase.New(message)
        End Sub
    End Class

    ''' <summary>
    ''' Evaluates Expression when a value is read. Precedence, highest first: ^ (right to left),
    ''' unary + and -, * and /, + and -.
    ''' </summary>
    Public Class MathParser
        Private _expression As String = String.Empty
        Private _text As String
        Private _pos As Integer

        Public Property Expression As String
            Get
                Return _expression
            End Get
            Set(ByVal value As String)
                _expression = If(value, String.Empty)
            End Set
        End Property

        ''' <summary>
        ''' The culture the results are written in; its decimal separator tells callers whether
        ''' they must turn commas into points before setting Expression.
        ''' </summary>
        Public ReadOnly Property CultureInfo As CultureInfo
            Get
                Return Globalization.CultureInfo.CurrentCulture
            End Get
        End Property

        Public ReadOnly Property ValueAsDouble As Double
            Get
                Return Evaluate()
            End Get
        End Property

        ''' <summary>
        ''' The value written in CultureInfo, so that it reads back with CDec or Decimal.TryParse.
        ''' </summary>
        Public ReadOnly Property ValueAsString As String
            Get
                Return Evaluate().ToString(CultureInfo)
            End Get
        End Property

        Private Function Evaluate() As Double
            _text = _expression
            _pos = 0
            SkipSpaces()
            If _pos >= _text.Length Then Throw New ParserException("The expression is empty.")
            Dim value As Double = ParseSum()
            If _pos < _text.Length Then
                Throw New ParserException(String.Format("Unexpected ""{0}"" at position {1}.", _text(_pos), _pos + 1))
            End If
            Return value
        End Function

        Private Function ParseSum() As Double
            Dim value As Double = ParseProduct()
            Do
                If Accept("+"c) Then
                    value += ParseProduct()
                ElseIf Accept("-"c) Then
                    value -= ParseProduct()
                Else
                    Return value
                End If
            Loop
        End Function

        Private Function ParseProduct() As Double
            Dim value As Double = ParseUnary()
            Do
                If Accept("*"c) Then
                    value *= ParseUnary()
                ElseIf Accept("/"c) Then
                    Dim divisor As Double = ParseUnary()
                    If divisor = 0 Then Throw New ParserException("Division by zero.")
                    value /= divisor
                Else
                    Return value
                End If
            Loop
        End Function

        Private Function ParseUnary() As Double
            If Accept("-"c) Then Return -ParseUnary()
            If Accept("+"c) Then Return ParseUnary()
            Return ParsePower()
        End Function

        Private Function ParsePower() As Double
            Dim value As Double = ParsePrimary()
            If Accept("^"c) Then
                ' The exponent may carry its own sign: 2^-1 = 0.5; 2^3^2 = 2^9.
                Return Math.Pow(value, ParseUnary())
            End If
            Return value
        End Function

        Private Function ParsePrimary() As Double
            If _pos >= _text.Length Then Throw New ParserException("The expression ends too early.")
            Dim c As Char = _text(_pos)
            Dim closer As Char = ControlChars.NullChar
            Select Case c
                Case "("c : closer = ")"c
                Case "["c : closer = "]"c
                Case "{"c : closer = "}"c
            End Select
            If closer <> ControlChars.NullChar Then
                Accept(c)
                Dim value As Double = ParseSum()
                If Not Accept(closer) Then
                    Throw New ParserException(String.Format("""{0}"" expected at position {1}.", closer, _pos + 1))
                End If
                Return value
            End If
            If Char.IsDigit(c) OrElse c = "."c Then Return ParseNumber()
            Throw New ParserException(String.Format("Unexpected ""{0}"" at position {1}.", c, _pos + 1))
        End Function

        Private Function ParseNumber() As Double
            Dim start As Integer = _pos
            While _pos < _text.Length AndAlso (Char.IsDigit(_text(_pos)) OrElse _text(_pos) = "."c)
                _pos += 1
            End While
            Dim number As String = _text.Substring(start, _pos - start)
            Dim value As Double
            If Not Double.TryParse(number, NumberStyles.AllowDecimalPoint, Globalization.CultureInfo.InvariantCulture, value) Then
                Throw New ParserException(String.Format("""{0}"" is not a number.", number))
            End If
            SkipSpaces()
            Return value
        End Function

        Private Function Accept(ByVal c As Char) As Boolean
            If _pos < _text.Length AndAlso _text(_pos) = c Then
                _pos += 1
                SkipSpaces()
                Return True
            End If
            Return False
        End Function

        Private Sub SkipSpaces()
            While _pos < _text.Length AndAlso Char.IsWhiteSpace(_text(_pos))
                _pos += 1
            End While
        End Sub
    End Class

End Namespace
