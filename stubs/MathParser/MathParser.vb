' Stand-in for the Bestcode MathParser library (namespace Bestcode.MathParser): evaluates the
' arithmetic expressions whose answers the worksheets print. Numbers use "." as the decimal point
' in every culture; + - * / ^ and the brackets () [] {} are understood; unary minus binds looser
' than ^. Division by zero gives Infinity or NaN, as plain double arithmetic does.
Imports System.Globalization

Namespace Global.Bestcode.MathParser

    Public Class ParserException
        Inherits Exception

        Public Sub New(message As String)
            MyBase.New(message)
        End Sub
    End Class

    Public Class MathParser
        Private _text As String
        Private _pos As Integer

        Public Property Expression As String = String.Empty

        Public ReadOnly Property CultureInfo As CultureInfo
            Get
                Return System.Globalization.CultureInfo.CurrentCulture
            End Get
        End Property

        Public ReadOnly Property ValueAsDouble As Double
            Get
                Return Evaluate()
            End Get
        End Property

        ' Double.ToString in the current culture, e.g. "0.5", "0,5" or "1E-05".
        Public ReadOnly Property ValueAsString As String
            Get
                Return Evaluate().ToString()
            End Get
        End Property

        Public Function Evaluate() As Double
            _text = If(Expression, String.Empty)
            _pos = 0
            SkipSpaces()
            If _pos >= _text.Length Then Throw New ParserException("The expression is empty.")
            Dim value As Double = ParseSum()
            If _pos < _text.Length Then Throw Unexpected()
            Return value
        End Function

        ' sum := product (("+" | "-") product)*
        Private Function ParseSum() As Double
            Dim value As Double = ParseProduct()
            Do While Peek() = "+"c OrElse Peek() = "-"c
                Dim op As Char = Take()
                Dim right As Double = ParseProduct()
                value = If(op = "+"c, value + right, value - right)
            Loop
            Return value
        End Function

        ' product := signed (("*" | "/") signed)*
        Private Function ParseProduct() As Double
            Dim value As Double = ParseSigned()
            Do While Peek() = "*"c OrElse Peek() = "/"c
                Dim op As Char = Take()
                Dim right As Double = ParseSigned()
                value = If(op = "*"c, value * right, value / right)
            Loop
            Return value
        End Function

        ' signed := ("-" | "+") signed | power, so -3^2 is -(3^2).
        Private Function ParseSigned() As Double
            If Peek() = "-"c Then
                Take()
                Return -ParseSigned()
            End If
            If Peek() = "+"c Then
                Take()
                Return ParseSigned()
            End If
            Return ParsePower()
        End Function

        ' power := primary ("^" signed)?, right-associative.
        Private Function ParsePower() As Double
            Dim value As Double = ParsePrimary()
            If Peek() = "^"c Then
                Take()
                value = Math.Pow(value, ParseSigned())
            End If
            Return value
        End Function

        ''' <summary>
        ''' Only numbers, brackets and the operators + - * / ^ are understood in this stub. A
        ''' letter, as in a function name or variable, ends here with the "Unexpected" error,
        ''' whereas the Bestcode MathParser evaluates its built-in functions and named variables.
        ''' </summary>
        Private Function ParsePrimary() As Double
            Dim c As Char = Peek()
            Dim closing As Char = ChrW(0)
            Select Case c
                Case "("c : closing = ")"c
                Case "["c : closing = "]"c
                Case "{"c : closing = "}"c
            End Select
            If closing <> ChrW(0) Then
                Take()
                Dim value As Double = ParseSum()
                If Peek() <> closing Then
                    If _pos >= _text.Length Then Throw New ParserException("Missing closing bracket '" & closing & "'.")
                    Throw Unexpected()
                End If
                Take()
                Return value
            End If
            If Char.IsDigit(c) OrElse c = "."c Then Return ParseNumber()
            Throw Unexpected()
        End Function

        Private Function ParseNumber() As Double
            Dim start As Integer = _pos
            Do While _pos < _text.Length AndAlso (Char.IsDigit(_text(_pos)) OrElse _text(_pos) = "."c)
                _pos += 1
            Loop
            ' Exponent part, as in 1E-05.
            If _pos < _text.Length AndAlso (_text(_pos) = "E"c OrElse _text(_pos) = "e"c) Then
                Dim p As Integer = _pos + 1
                If p < _text.Length AndAlso (_text(p) = "+"c OrElse _text(p) = "-"c) Then p += 1
                If p < _text.Length AndAlso Char.IsDigit(_text(p)) Then
                    Do While p < _text.Length AndAlso Char.IsDigit(_text(p))
                        p += 1
                    Loop
                    _pos = p
                End If
            End If
            Dim number As String = _text.Substring(start, _pos - start)
            Dim value As Double
            If Not Double.TryParse(number, NumberStyles.AllowDecimalPoint Or NumberStyles.AllowExponent, System.Globalization.CultureInfo.InvariantCulture, value) Then
                Throw New ParserException("'" & number & "' is not a valid number.")
            End If
            SkipSpaces()
            Return value
        End Function

        Private Function Peek() As Char
            If _pos < _text.Length Then Return _text(_pos)
            Return ChrW(0)
        End Function

        Private Function Take() As Char
            Dim c As Char = _text(_pos)
            _pos += 1
            SkipSpaces()
            Return c
        End Function

        Private Sub SkipSpaces()
            Do While _pos < _text.Length AndAlso Char.IsWhiteSpace(_text(_pos))
                _pos += 1
            Loop
        End Sub

        Private Function Unexpected() As ParserException
            If _pos >= _text.Length Then Return New ParserException("The expression ends unexpectedly.")
            Return New ParserException("Unexpected '" & _text(_pos) & "' at position " & (_pos + 1) & ".")
        End Function
    End Class

End Namespace
