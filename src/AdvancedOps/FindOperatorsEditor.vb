' Backs a Windows Forms dialog where the user types an arithmetic expression made of numbers, + -
' * / ^, parentheses, square brackets and curly braces, with typed keys filtered as they arrive.
' LoadParseComponents splits the text into a flat list of ParseComponent tokens. IsValidEdit
' rejoins those tokens, inserting "*" where multiplication is implied, evaluates the result with
' the Bestcode MathParser and writes the formatted value to TextBox2. The Check button runs that
' validation only as a preview. Closing with DialogResult.OK runs it again, keeps the form open if
' it fails, and otherwise stores the tokens of the typed text in ParseComponents.
Option Strict On

Imports Bestcode.MathParser
Imports ZallaLor.MathResourceStudio7.MyCollections

Namespace AdvancedOps


''' <summary>
''' ParseComponents changes only when the form closes with DialogResult.OK after a passing check;
''' any other close leaves it as it was.
''' </summary>
Public Class FindOperatorsEditor

    ''' <summary>
    ''' Starts empty and is replaced by a new collection on each successful OK close, rather than
    ''' being refilled in place.
    ''' </summary>
    Private _parseComponents As New MyCollections.TCollection(Of ParseComponent)

#Region "Properties"
    ''' <summary>
    ''' Returns whichever instance the field holds now, so a reference taken before an OK close
    ''' keeps pointing at the old collection, which that close empties.
    ''' </summary>
    Public ReadOnly Property ParseComponents() As TCollection(Of ParseComponent)
        Get
            Return _parseComponents
        End Get
    End Property
#End Region

#Region "Constructors"


    Public Sub New()

        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        Dim normalfont As Font = System.Drawing.SystemFonts.MessageBoxFont
        ' Takes the face and style of the system message box font but fixes the size at 9 points,
        ' so the dialog's text size does not follow that font's size.
        Me.Font = New Font(normalfont.Name, 9, normalfont.Style)

    End Sub

#End Region

    Private Sub MyEditor_Activated( _
      ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Activated

        ' Runs on every activation, so returning to the dialog puts focus back in the expression
        ' box with the caret at the start and nothing selected.
        TextBox1.Focus()
        TextBox1.SelectionStart = 0
        TextBox1.SelectionLength = 0

    End Sub

    ''' <summary>
    ''' Filters typed keys only; setting Handled to True drops the key. Pasted text is not checked
    ''' here and reaches LoadParseComponents, which drops characters it does not recognise.
    ''' </summary>
    Private Sub TextBox1_KeyPress(ByVal sender As Object, ByVal e As KeyPressEventArgs) Handles TextBox1.KeyPress

        Const AllowedOnly As Boolean = True

        ' Each branch compares True with a test, so a branch is taken exactly when its test holds.
        ' Digits, control keys such as Backspace, the decimal separator, the four operators, ^,
        ' the three bracket kinds and space pass; anything else, "=" included, falls to the final
        ' Else.
        If AllowedOnly = Char.IsNumber(e.KeyChar) Then
            ''OK
            e.Handled = False

        ElseIf AllowedOnly = Char.IsControl(e.KeyChar) Then
            ''OK
            e.Handled = False

        ElseIf AllowedOnly = MyMath.Utilities.IsDecimalSeparator(e.KeyChar) Then
            ''OK
            e.Handled = False

        ElseIf AllowedOnly = (e.KeyChar = "-") Then
            ''OK
            e.Handled = False

        ElseIf AllowedOnly = (e.KeyChar = "+") Then
            ''OK
            e.Handled = False

        ElseIf AllowedOnly = (e.KeyChar = "*") Then
            ''OK
            e.Handled = False

        ElseIf AllowedOnly = (e.KeyChar = "/") Then
            ''OK
            e.Handled = False

        ElseIf AllowedOnly = (e.KeyChar = "(") Then
            ''OK
            e.Handled = False

        ElseIf AllowedOnly = (e.KeyChar = ")") Then
            ''OK
            e.Handled = False

        ElseIf AllowedOnly = (e.KeyChar = "[") Then
            ''OK
            e.Handled = False

        ElseIf AllowedOnly = (e.KeyChar = "]") Then
            ''OK
            e.Handled = False

        ElseIf AllowedOnly = (e.KeyChar = "{") Then
            ''OK
            e.Handled = False

        ElseIf AllowedOnly = (e.KeyChar = "}") Then
            ''OK
            e.Handled = False

        ElseIf AllowedOnly = (e.KeyChar = "^") Then
            ''OK
            e.Handled = False

        ElseIf AllowedOnly = (e.KeyChar = " ") Then
            ''OK
            e.Handled = False

        Else
            ''Invalid key pressed
            e.Handled = True
        End If

    End Sub

    ''' <summary>
    ''' Returns False silently for Nothing, and shows a warning and returns False for blank or
    ''' unevaluable input. On success it writes the value to TextBox2 as a side effect. The check
    ''' runs on a rebuilt string, so the "*" signs it inserts serve only evaluation.
    ''' </summary>
    Private Function IsValidEdit(ByVal expression As String) As Boolean

        ''Checks for any problems and resolves some automatically (e.g. adding the * multiplication sign in implied multiplication)

        If expression Is Nothing Then Return False
        If expression.Trim = String.Empty Then
            Utilities.ShowWarningMessage("Not a valid expression.")
            Return False
        End If


        Dim components As New TCollection(Of ParseComponent)
        ' By this point spaces and unrecognised characters are gone, and each exponent token holds
        ' a single character.
        components = LoadParseComponents(expression)

        ' These flags describe the token just written, either a number or a kind of closer, and
        ' decide whether an opener or number needs a "*" in front.
        Dim lastNumberInteger As Boolean
        Dim lastParenthesis As Boolean
        Dim lastBracket As Boolean
        Dim lastCurlyBrace As Boolean

        Dim reserializedString As String = String.Empty
        For Each c As ParseComponent In components
            Select Case c.ParseType
                ' With single-character exponents, "2^10" arrives as Number 2, Exponent 1, Number
                ' 0. Clearing the flags keeps the trailing 0 from getting a "*", so the string
                ' comes back as "2^10".
                Case AdvancedOpsComponentTypeEnumeration.Exponent
                    reserializedString &= "^"
                    reserializedString &= c.Value
                    lastNumberInteger = False
                    lastParenthesis = False
                    lastBracket = False
                    lastCurlyBrace = False

                ' Closers set their own flag but leave lastNumberInteger as it was, so a closer
                ' after a number still counts as following a number. For example, "(2)[3]" becomes
                ' "(2)*[3]" because "[" still sees lastNumberInteger True.
                Case AdvancedOpsComponentTypeEnumeration.RightParenthesis
                    ''If a number integer or decimal immediately precedes or follows, then a multiplication sign * should be added
                    lastParenthesis = True
                    lastBracket = False
                    lastCurlyBrace = False
                    reserializedString &= c.Value

                Case AdvancedOpsComponentTypeEnumeration.RightBracket
                    ''If a number integer or decimal immediately precedes or follows, then a multiplication sign * should be added
                    lastBracket = True
                    lastParenthesis = False
                    lastCurlyBrace = False
                    reserializedString &= c.Value

                Case AdvancedOpsComponentTypeEnumeration.RightCurlyBrace
                    ''If a number integer or decimal immediately precedes or follows, then a multiplication sign * should be added
                    lastCurlyBrace = True
                    lastParenthesis = False
                    lastBracket = False
                    reserializedString &= c.Value

                ' A parenthesis opens with "*" after a number, ")", "]" or "}", so "2(3)" becomes
                ' "2*(3)".
                Case AdvancedOpsComponentTypeEnumeration.LeftParenthesis
                    ''If C. add multiplication sign * between numbers preceding or following
                    If lastParenthesis Or lastBracket Or lastCurlyBrace Or lastNumberInteger Then
                        reserializedString &= "*"
                        reserializedString &= c.Value
                    Else
                        reserializedString &= c.Value
                    End If
                    lastNumberInteger = False
                    lastParenthesis = False
                    lastBracket = False
                    lastCurlyBrace = False

                Case AdvancedOpsComponentTypeEnumeration.LeftBracket
                    ''If C. add multiplication sign * between numbers preceding or following
                    If lastBracket Or lastNumberInteger Then
                        ' A square bracket checks only lastBracket and lastNumberInteger. So
                        ' "2[3]" and "[1][2]" get a "*", while a ")" or "}" just before it adds
                        ' one only if a number preceded that closer.
                        reserializedString &= "*"
                        reserializedString &= c.Value
                    Else
                        reserializedString &= c.Value
                    End If
                    lastNumberInteger = False
                    lastParenthesis = False
                    lastBracket = False
                    lastCurlyBrace = False

                Case AdvancedOpsComponentTypeEnumeration.LeftCurlyBrace
                    ''If C. add multiplication sign * between numbers preceding or following
                    If lastCurlyBrace Or lastNumberInteger Then
                        ' Likewise a curly brace checks only lastCurlyBrace and lastNumberInteger,
                        ' so "2{3}" becomes "2*{3}" and "{1}{2}" becomes "{1}*{2}".
                        reserializedString &= "*"
                        reserializedString &= c.Value
                    Else
                        reserializedString &= c.Value
                    End If
                    lastNumberInteger = False
                    lastParenthesis = False
                    lastBracket = False
                    lastCurlyBrace = False

                ' A number right after a closing parenthesis, bracket or brace gets a "*" in
                ' front, so ")3" becomes ")*3". After that "*", lastNumberInteger is set to True.
                Case AdvancedOpsComponentTypeEnumeration.NumberInteger, _
                  AdvancedOpsComponentTypeEnumeration.NumberDecimal

                    ''If A. add multiplication sign * between numbers preceding or following
                    If lastNumberInteger Or lastParenthesis Or lastBracket Or lastCurlyBrace Then
                        reserializedString &= "*"
                        reserializedString &= c.Value
                        lastNumberInteger = True
                    Else
                        reserializedString &= c.Value
                        lastNumberInteger = True
                    End If
                    lastParenthesis = False
                    lastBracket = False
                    lastCurlyBrace = False


                ' Operators and any other token types are copied unchanged and clear every flag,
                ' so "2*(3)" keeps its single "*".
                Case Else
                    reserializedString &= c.Value
                    lastNumberInteger = False
                    lastParenthesis = False
                    lastBracket = False
                    lastCurlyBrace = False

            End Select

        Next

        ''Test mathematical expressions for viability
        Dim mp As New MathParser
        mp.Expression = reserializedString
        Dim result As Decimal
        Try
            ' A parse failure raises ParserException. Converting to Decimal raises
            ' OverflowException when the double is outside Decimal's range or is NaN or infinity.
            ' Both show a warning; other exceptions propagate to the caller.
            result = New Decimal(mp.ValueAsDouble)
        Catch ex As ParserException
            Utilities.ShowWarningMessage("Not a valid expression: " & ex.Message)
            Return False
        Catch ex As OverflowException
            Utilities.ShowWarningMessage("Not a valid expression: " & ex.Message)
            Return False
        End Try

        ' A value with a fractional part shows group separators and one to ten decimals, e.g.
        ' 1234.5 as "1,234.5" where "," groups digits. A whole value such as 1234 shows as
        ' "1,234".
        If MyMath.Utilities.GetNumberOfDecimalPlaces(result) > 0 Then
            Me.TextBox2.Text = result.ToString("###,##0.0#########", System.Globalization.CultureInfo.CurrentCulture)
        Else
            Me.TextBox2.Text = result.ToString("###,##0", System.Globalization.CultureInfo.CurrentCulture)
        End If

        Return True

    End Function

    ''' <summary>
    ''' Strips spaces, then scans one character at a time. Runs of digits and decimal separators
    ''' collect in numberString, which becomes one NumberInteger token when a non-number character
    ''' arrives or the text ends. Each recognised symbol becomes its own token. Empty text gives an
    ''' empty collection, and callers pass non-Nothing text.
    ''' </summary>
    Public Shared Function LoadParseComponents(ByVal expression As String) As TCollection(Of ParseComponent)

        ' True while numberString holds characters not yet emitted; any digit or separator sets
        ' it.
        Dim lastNumberIsDecimal As Boolean
        ' Set by "^" so the very next character, whatever it is, becomes an Exponent token on its
        ' own.
        Dim lastIsExponent As Boolean

        Dim tempString As String = String.Empty
        Dim c As String = String.Empty
        Dim pc As ParseComponent
        Dim pcc As New TCollection(Of ParseComponent)
        Dim numberString As String = String.Empty

        For i As Integer = 0 To expression.Length - 1
            c = expression.Substring(i, 1)
            If c <> " " Then tempString &= c
        Next

        For i As Integer = 0 To tempString.Length - 1

            c = tempString.Substring(i, 1)

            ' For example, "2^-3" gives Number 2, Exponent "-", Number 3, and IsValidEdit rebuilds
            ' it as "2^-3".
            If lastIsExponent Then
                pc = New ParseComponent(AdvancedOpsComponentTypeEnumeration.Exponent, c)
                pcc.Add(pc)
                lastIsExponent = False
                Continue For
            End If

            If IsNumeric(c) Or MyMath.Utilities.IsDecimalSeparator(CChar(c)) Then
                lastNumberIsDecimal = True 'default value; if not actually a decimal number then will be set to false below
                numberString &= c
                ' Emits here because no later character will do it when the text ends in a digit.
                If i = tempString.Length - 1 Then
                    pc = New ParseComponent(AdvancedOpsComponentTypeEnumeration.NumberInteger, numberString)
                    pcc.Add(pc)
                End If

            Else

                ' The pending number goes in before the symbol, so tokens keep the order of the
                ' text.
                If lastNumberIsDecimal Then
                    pc = New ParseComponent(AdvancedOpsComponentTypeEnumeration.NumberInteger, numberString)
                    pcc.Add(pc)
                    numberString = String.Empty
                    lastNumberIsDecimal = False
                End If

                Select Case c

                    ' No token is added yet. A trailing "^" has no next character, so "2^" yields
                    ' only Number 2.
                    Case "^"
                        ''Exponent is special case
                        lastIsExponent = True

                    Case "("
                        pc = New ParseComponent(AdvancedOpsComponentTypeEnumeration.LeftParenthesis, c)
                        pcc.Add(pc)

                    Case ")"
                        pc = New ParseComponent(AdvancedOpsComponentTypeEnumeration.RightParenthesis, c)
                        pcc.Add(pc)

                    ' The four arithmetic operators are the only tokens marked IsHiddenOperator.
                    Case "*"
                        pc = New ParseComponent(AdvancedOpsComponentTypeEnumeration.SymbolMultiply, c)
                        pc.IsHiddenOperator = True
                        pcc.Add(pc)

                    Case "/"
                        pc = New ParseComponent(AdvancedOpsComponentTypeEnumeration.SymbolDivision, c)
                        pc.IsHiddenOperator = True
                        pcc.Add(pc)

                    Case "+"
                        pc = New ParseComponent(AdvancedOpsComponentTypeEnumeration.SymbolAddition, c)
                        pc.IsHiddenOperator = True
                        pcc.Add(pc)

                    Case "-"
                        pc = New ParseComponent(AdvancedOpsComponentTypeEnumeration.SymbolSubtraction, c)
                        pc.IsHiddenOperator = True
                        pcc.Add(pc)

                    Case "["
                        pc = New ParseComponent(AdvancedOpsComponentTypeEnumeration.LeftBracket, c)
                        pcc.Add(pc)

                    Case "]"
                        pc = New ParseComponent(AdvancedOpsComponentTypeEnumeration.RightBracket, c)
                        pcc.Add(pc)

                    Case "{"
                        pc = New ParseComponent(AdvancedOpsComponentTypeEnumeration.LeftCurlyBrace, c)
                        pcc.Add(pc)

                    Case "}"
                        pc = New ParseComponent(AdvancedOpsComponentTypeEnumeration.RightCurlyBrace, c)
                        pcc.Add(pc)

                    ' "=" is dropped like any unmatched character. The Case " " below cannot be
                    ' reached because spaces were stripped first.
                    Case "="
                        'Do nothing

                    Case " "
                        'Do nothing


                End Select
            End If

        Next

        Return pcc

    End Function

    Private Sub MyEditor_FormClosing _
      (ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) _
      Handles Me.FormClosing

        ' Validation runs only for an OK close; any other result skips it and leaves
        ' ParseComponents unchanged.
        If Me.DialogResult = DialogResult.OK Then

            ' A failed check cancels the close, so the dialog stays open behind the warning
            ' IsValidEdit already showed.
            If Not IsValidEdit(Me.TextBox1.Text.Trim) Then
                e.Cancel = True
                Return
            Else
                ' Clear empties the old instance before it is replaced, so earlier references see
                ' an empty collection. The stored tokens come from the typed text, without the "*"
                ' signs IsValidEdit added.
                _parseComponents.Clear()
                _parseComponents = LoadParseComponents(Me.TextBox1.Text.Trim)
            End If

        End If

    End Sub

    Private Sub btnCheck_Click( _
      ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCheck.Click

        Dim exp As String = Me.TextBox1.Text.Trim
        ' Only previews the value in TextBox2; the Boolean result is ignored and ParseComponents
        ' is not touched.
        IsValidEdit(exp)

    End Sub
End Class

End Namespace
