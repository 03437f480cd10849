' Holds one box entry as a number, its display text and whether it is an answer. Setting the
' number also resets the text. Setting the text leaves the number unchanged.
Imports ZallaLor.MathResourceStudio7.MyStrings
Imports System.Xml.XPath

Namespace Puzzles
Public Class MultiplicationBoxItem
    Private _numericValue As Integer
    Private _stringValue As String
    Private _answer As Boolean

    Public Sub New()

    End Sub

    Public Property NumericValue() As Integer
        Set(ByVal Value As Integer)
            _numericValue = Value
            ' Overwrites any text set earlier. Setting NumericValue to 12, for example, makes
            ' StringValue "12".
            _stringValue = CStr(Value)
        End Set
        Get
            Return _numericValue
        End Get
    End Property

    Public Property StringValue() As String
        Set(ByVal Value As String)
            _stringValue = Value
        End Set
        Get
            Return _stringValue
        End Get
    End Property

    Public Property Answer() As Boolean
        Set(ByVal Value As Boolean)
            _answer = Value
        End Set
        Get
            Return _answer
        End Get
    End Property

End Class
End Namespace
