Imports ZallaLor.MathResourceStudio7.MyCollections

Namespace Fractions
''' <summary>
''' Edits a fractions expression typed as text, fractions in braces: "{1 1/2} + {3/4} ÷ 2". On OK
''' the text is split into ParseComponents; text that does not parse keeps the dialog open.
''' </summary>
Public Class FractionsOperationsEditor

    ''' <summary>
    ''' Replaced only when OK closes the dialog with a valid expression; otherwise it keeps the last
    ''' accepted value.
    ''' </summary>
    Private _parseComponents As New TCollection(Of ParseComponent)

    Public ReadOnly Property ParseComponents() As TCollection(Of ParseComponent)
        Get
            Return _parseComponents
        End Get
    End Property

    Public Sub New()
        InitializeComponent()
        Dim msgFont As Font = System.Drawing.SystemFonts.MessageBoxFont
        ' Uses the message box font's family and style at 9 points.
        Me.Font = New Drawing.Font(msgFont.Name, 9, msgFont.Style)
    End Sub

    Private Sub MyEditor_Activated(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Activated
        ' Each activation puts the caret at the start of the text with nothing selected.
        TextBox1.Focus()
        TextBox1.SelectionStart = 0
        TextBox1.SelectionLength = 0
    End Sub

    ''' <summary>Nothing when the text holds anything but numbers, fractions in braces, operators and parentheses.</summary>
    Public Shared Function LoadParseComponents(ByVal expression As String) As TCollection(Of ParseComponent)
        Dim components As New TCollection(Of ParseComponent)
        Dim i As Integer = 0
        ' Scans one character at a time. Each branch leaves i on the last character it used, and
        ' the increment at the end of the loop moves past it.
        Do While i < expression.Length
            Dim c As Char = expression(i)
            Select Case c
                Case " "c
                Case "{"c
                    ' Example: in "{1 1/2} + 2" the text "1 1/2" between the braces is read, and i
                    ' is left on "}" so the scan resumes after it. A missing closing brace or an
                    ' unreadable fraction rejects the whole text.
                    Dim close As Integer = expression.IndexOf("}"c, i)
                    If close < 0 Then Return Nothing
                    Dim value As Fraction = ReadFraction(expression.Substring(i + 1, close - i - 1))
                    If value Is Nothing Then Return Nothing
                    ' The fraction is stored together with the text of its decimal value.
                    components.Add(New ParseComponent(MultipleOpsComponentTypeEnumeration.Fraction, value, CStr(value.ToDecimal)))
                    i = close
                Case "("c
                    components.Add(New ParseComponent(MultipleOpsComponentTypeEnumeration.LeftParenthesis, "("))
                Case ")"c
                    components.Add(New ParseComponent(MultipleOpsComponentTypeEnumeration.RightParenthesis, ")"))
                Case "+"c
                    components.Add(New ParseComponent(MultipleOpsComponentTypeEnumeration.SymbolAddition, "+"))
                ' The ASCII sign and the typographic sign map to the same ASCII component text.
                Case "-"c, "−"c
                    components.Add(New ParseComponent(MultipleOpsComponentTypeEnumeration.SymbolSubtraction, "-"))
                Case "*"c, "×"c
                    components.Add(New ParseComponent(MultipleOpsComponentTypeEnumeration.SymbolMultiply, "*"))
                Case "/"c, "÷"c
                    components.Add(New ParseComponent(MultipleOpsComponentTypeEnumeration.SymbolDivision, "/"))
                Case Else
                    ' Digits outside braces become one NumberInteger component per run, so "12" is
                    ' a single number. A decimal point or a letter rejects the text.
                    If Not Char.IsDigit(c) Then Return Nothing
                    Dim start As Integer = i
                    Do While i + 1 < expression.Length AndAlso Char.IsDigit(expression(i + 1))
                        i += 1
                    Loop
                    components.Add(New ParseComponent(MultipleOpsComponentTypeEnumeration.NumberInteger, expression.Substring(start, i - start + 1)))
            End Select
            i += 1
        Loop
        Return components
    End Function

    ''' <summary>"3/4", "1 1/2" or "2"; Nothing when it is none of these or has a zero denominator.</summary>
    Private Shared Function ReadFraction(ByVal text As String) As Fraction
        ' Splitting on spaces and slashes, with empty entries removed, gives 1, 2 or 3 numbers: "1
        ' 1/2" gives 1, 1 and 2, and "3/4" gives 3 and 4. Empty braces give no numbers and fall
        ' through to Nothing.
        Dim parts() As String = text.Trim.Split(New Char() {" "c, "/"c}, StringSplitOptions.RemoveEmptyEntries)
        Dim values(parts.Length - 1) As Long
        For k As Integer = 0 To parts.Length - 1
            If Not Long.TryParse(parts(k), values(k)) Then Return Nothing
        Next
        Select Case parts.Length
            Case 1
                Return New Fraction(0, 0, values(0))
            Case 2
                ' Two numbers must be separated by a slash, so "3 4" is rejected rather than read
                ' as a fraction.
                If values(1) = 0 OrElse Not text.Contains("/") Then Return Nothing
                Return New Fraction(values(0), values(1), 0)
            Case 3
                If values(2) = 0 Then Return Nothing
                ' With three numbers, the first is the cardinal number.
                Return New Fraction(values(1), values(2), values(0))
        End Select
        Return Nothing
    End Function

    Private Shared Function IsValidEdit(ByVal components As TCollection(Of ParseComponent)) As Boolean
        ' Nothing means LoadParseComponents rejected the text; an empty collection comes from
        ' blank text.
        If components Is Nothing OrElse components.Count = 0 Then
            MyMath.Utilities.ShowWarningMessage("Not a valid expression.")
            Return False
        End If
        Dim parser As New Bestcode.MathParser.MathParser
        ' Evaluating only checks that the parser accepts the expression, and the value is
        ' discarded. Only ParserException is caught; any other exception passes to the caller.
        parser.Expression = MultipleOperationsUtilities.GetParseValue(components)
        Try
            parser.Evaluate()
        Catch exception As Bestcode.MathParser.ParserException
            MyMath.Utilities.ShowWarningMessage(exception.Message)
            Return False
        End Try
        Return True
    End Function

    Private Sub MyEditor_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles MyBase.FormClosing
        ' Parsing happens only when the dialog closes with OK; any other close leaves
        ' ParseComponents unchanged.
        If DialogResult = Windows.Forms.DialogResult.OK Then
            Dim components As TCollection(Of ParseComponent) = LoadParseComponents(TextBox1.Text.Trim)
            If IsValidEdit(components) Then
                _parseComponents = components
            Else
                ' Cancelling the close keeps the dialog open so the text can be corrected.
                e.Cancel = True
            End If
        End If
    End Sub

End Class
End Namespace
