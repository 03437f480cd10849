Option Strict On
Option Explicit On

Imports ZallaLor.MathResourceStudio7.MyMath
Imports ZallaLor.MathResourceStudio7.MyCollections

Namespace AdvancedOps
Public Class MultipleOperationsEditor

    ' ==================================
    ' ==        Private Fields        ==
    ' ==================================

    Private _parseComponents As TCollection(Of ParseComponent) = New TCollection(Of ParseComponent)

    ' ==================================
    ' ==          Public API          ==
    ' ==================================

    Public ReadOnly Property ParseComponents() As TCollection(Of ParseComponent)
        Get
            ' Returns the live field, which is replaced only when the dialog closes with OK. Read
            ' it after ShowDialog returns OK; until then it is the empty collection created with
            ' the form.
            Return _parseComponents
        End Get
    End Property

    ' ==================================
    ' ==         Constructor          ==
    ' ==================================

    Public Sub New()
        InitializeComponent()

        ' set the font on the form so it inherits into the buttons and menus
        Dim msgFont As Font = System.Drawing.SystemFonts.MessageBoxFont
        ' Uses the message box font family at 9 points, keeping its style.
        Me.Font = New Drawing.Font(msgFont.Name, 9, msgFont.Style)
    End Sub

    ' ==================================
    ' ==        Public methods        ==
    ' ==================================


    ' ==================================
    ' ==        Event handlers        ==
    ' ==================================

    ' Make sure the textbox gets focus and position the cursor at the beginning of the text.
    Private Sub MyEditor_Activated(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Activated
        ' Runs on every activation, not only the first, so the caret returns to the start whenever
        ' the dialog regains focus.
        TextBox1.Focus()
        TextBox1.SelectionStart = 0
        TextBox1.SelectionLength = 0
    End Sub

    ''' <summary>
    ''' Ctrl+V arrives here as a control character and is kept, so pasted text is not filtered by
    ''' this handler.
    ''' </summary>
    Private Sub TextBox1_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox1.KeyPress
        Const KeepIt As Boolean = True
        If char.IsNumber(e.KeyChar) = KeepIt Then
            e.Handled = False
        ElseIf char.IsControl(e.KeyChar) = KeepIt Then
            e.Handled = False
        ElseIf Utilities.IsDecimalSeparator(e.KeyChar) = KeepIt Then
            e.Handled = False
        ElseIf (CStr(e.KeyChar) = "-") = KeepIt Then
            e.Handled = False
        ElseIf (CStr(e.KeyChar) = "+") = KeepIt Then
            e.Handled = False
        ElseIf (CStr(e.KeyChar) = "*") = KeepIt Then
            e.Handled = False
        ElseIf (CStr(e.KeyChar) = "/") = KeepIt Then
            e.Handled = False
        ElseIf (CStr(e.KeyChar) = "(") = KeepIt Then
            e.Handled = False
        ElseIf (CStr(e.KeyChar) = ")") = KeepIt Then
            e.Handled = False
        ElseIf (CStr(e.KeyChar) = "[") = KeepIt Then
            e.Handled = False
        ElseIf (CStr(e.KeyChar) = "]") = KeepIt Then
            e.Handled = False
        ElseIf (CStr(e.KeyChar) = "{") = KeepIt Then
            e.Handled = False
        ElseIf (CStr(e.KeyChar) = "}") = KeepIt Then
            e.Handled = False
        ElseIf (CStr(e.KeyChar) = "^") = KeepIt Then
            e.Handled = False
        ElseIf (CStr(e.KeyChar) = " ") = KeepIt Then
            e.Handled = False
        Else
            e.Handled = True  ' throw it away and beep
        End If
    End Sub

    Private Function IsValidEdit(ByVal expression As String) As Boolean

        Dim PrevCharNum As Boolean ' Keeps track of whether the previous character is a number
        Dim PrevCharRParenth As Boolean ' Keeps track of whether the previous character is a closing parenthesis ")"
        Dim PrevCharRBracket As Boolean ' Keeps track of whether the previous character is a close bracket "]"
        Dim PrevCharRCurlyBrace As Boolean ' Keeps track of whether the previous character is a closing curly brace "}"

        ' Nothing fails without a message. Empty or blank text shows a warning.
        If expression Is Nothing Then Return False

        If expression.Trim = String.Empty Then
            Utilities.ShowWarningMessage("Not a valid expression.")
            Return False
        End If

        ' parse answer into individual string components prior to checking it
        Dim ParseComponents As New TCollection(Of ParseComponent)
        ' The collection created on the line above is replaced at once by the one this returns.
        ParseComponents = LoadParseComponents(expression)

        ' Loop thru the collection to recreate the expression text
        Dim NewExpression As String = String.Empty
        For Each oParseComponent As ParseComponent In ParseComponents

            Select Case oParseComponent.ParseType
                Case AdvancedOpsComponentTypeEnumeration.Exponent
                    NewExpression &= "^"
                    NewExpression &= oParseComponent.Value
                    PrevCharNum = False
                    PrevCharRParenth = False
                    PrevCharRBracket = False
                    PrevCharRCurlyBrace = False

                Case AdvancedOpsComponentTypeEnumeration.RightParenthesis
                    PrevCharRParenth = True
                    PrevCharRBracket = False
                    PrevCharRCurlyBrace = False

                    NewExpression &= oParseComponent.Value

                Case AdvancedOpsComponentTypeEnumeration.RightBracket
                    PrevCharRBracket = True
                    PrevCharRParenth = False
                    PrevCharRCurlyBrace = False

                    NewExpression &= oParseComponent.Value

                Case AdvancedOpsComponentTypeEnumeration.RightCurlyBrace
                    PrevCharRCurlyBrace = True
                    PrevCharRParenth = False
                    PrevCharRBracket = False

                    NewExpression &= oParseComponent.Value

                Case AdvancedOpsComponentTypeEnumeration.LeftParenthesis
                    ' An opening parenthesis gets "*" after a number, ")", "]" or "}". "2(3+1)"
                    ' becomes "2*(3+1)" and "(1)(2)" becomes "(1)*(2)".
                    If PrevCharRParenth = True Or PrevCharRBracket = True Or PrevCharRCurlyBrace = True Or PrevCharNum = True Then
                        NewExpression &= "*"
                        NewExpression &= oParseComponent.Value
                    Else
                        NewExpression &= oParseComponent.Value
                    End If
                    PrevCharNum = False
                    PrevCharRParenth = False
                    PrevCharRBracket = False
                    PrevCharRCurlyBrace = False

                Case AdvancedOpsComponentTypeEnumeration.LeftBracket
                    If PrevCharRBracket = True Or PrevCharNum = True Then
                        NewExpression &= "*"
                        NewExpression &= oParseComponent.Value
                    Else
                        NewExpression &= oParseComponent.Value
                    End If
                    PrevCharNum = False
                    PrevCharRParenth = False
                    PrevCharRBracket = False
                    PrevCharRCurlyBrace = False

                Case AdvancedOpsComponentTypeEnumeration.LeftCurlyBrace
                    If PrevCharRCurlyBrace = True Or PrevCharNum = True Then
                        NewExpression &= "*"
                        NewExpression &= oParseComponent.Value
                    Else
                        NewExpression &= oParseComponent.Value
                    End If
                    PrevCharNum = False
                    PrevCharRParenth = False
                    PrevCharRBracket = False
                    PrevCharRCurlyBrace = False

                Case Else
                    Select Case oParseComponent.ParseType
                        Case AdvancedOpsComponentTypeEnumeration.NumberInteger, AdvancedOpsComponentTypeEnumeration.NumberDecimal

                            ' If the type is a number, then check the previous character
                            ' If either a closing bracket or a number, then this value must be preceded by a multiplication sign in order to work
                            If PrevCharNum = True Or PrevCharRParenth = True Or PrevCharRBracket = True Or PrevCharRCurlyBrace = True Then
                                ' add a multiplication sign before adding the number to the expression
                                NewExpression &= "*"
                                ' For example, "(2)3" becomes "(2)*3".
                                NewExpression &= oParseComponent.Value
                                PrevCharNum = True
                            Else
                                NewExpression &= oParseComponent.Value
                                PrevCharNum = True
                            End If

                        Case Else
                            ' All other character types

                            NewExpression &= oParseComponent.Value
                            PrevCharNum = False
                    End Select
                    PrevCharRParenth = False
                    PrevCharRBracket = False
                    PrevCharRCurlyBrace = False
            End Select
        Next

        ' parse the value, format it, and display in textbox2

        Dim NewValue As Decimal
        Dim parser As New Bestcode.MathParser.MathParser
        parser.Expression = NewExpression
        Try
            ' A result outside the Decimal range, or an infinite or NaN double, makes CDec throw
            ' OverflowException, so it is reported like a parse error.
            NewValue = CDec(parser.ValueAsDouble)
        Catch mpEx As Bestcode.MathParser.ParserException
            Utilities.ShowWarningMessage("Not a valid expression: " & mpEx.Message)
            Return False
        Catch exOverflow As OverflowException
            Utilities.ShowWarningMessage("Not a valid expression: " & exOverflow.Message)
            Return False
        End Try

        ' format the decimal places
        If Utilities.GetNumberOfDecimalPlaces(NewValue) > 0 Then
            ' Shows at least one and up to ten decimal places with CurrentCulture separators:
            ' 1234.5 shows as "1,234.5" under en-US.
            TextBox2.Text = NewValue.ToString("###,##0.0#########", Globalization.CultureInfo.CurrentCulture)
        Else
            ' Whole results get group separators only: 12345 shows as "12,345" under en-US.
            TextBox2.Text = NewValue.ToString("###,##0", Globalization.CultureInfo.CurrentCulture)
        End If

        ' numeric value passes validation
        Return True
    End Function

    ''' <summary>
    ''' Shared and free of form state, so the same parsing serves both the check and the parts
    ''' stored on OK.
    ''' </summary>
    Public Shared Function LoadParseComponents(ByVal expression As String) As TCollection(Of ParseComponent)

        Dim Expressioncopy As String = String.Empty
        Dim ch As String = String.Empty
        Dim component As ParseComponent
        Dim ParseComponents As New TCollection(Of ParseComponent)
        Dim isExponent As Boolean
        Dim isNumber As Boolean
        Dim NumberString As String = String.Empty  ' for assembling integer numbers

        ' Do a preliminary fix to the expression to remove any redundant symbols.
        ' Loop thru the expression string and make a copy, deleting any extra spaces.
        For i As Integer = 0 To expression.Length - 1
            ' Spaces are removed before tokenizing, so digits split by spaces join into one
            ' number: "1 2+3" becomes "12+3".
            ch = expression.Substring(i, 1)
            If ch = " " Then
                ' skip the extra spaces
            Else
                Expressioncopy &= ch
            End If
        Next

        ' parse the text into individual elements and assign each to a parse type
        For i As Integer = 0 To Expressioncopy.Length - 1
            ch = Expressioncopy.Substring(i, 1)

            ' Only the one character right after "^" becomes the exponent, whatever it is, and the
            ' "^" itself is not stored. "2^10" gives Number "2", Exponent "1", Number "0". The
            ' check still rebuilds "2^10" because an exponent clears PrevCharNum.
            If isExponent = True Then
                ' This current character is an exponent and is placed into the parseComponents collection
                component = New ParseComponent(AdvancedOpsComponentTypeEnumeration.Exponent, ch)
                ParseComponents.Add(component)
                isExponent = False

            ElseIf IsNumeric(ch) = True Or Utilities.IsDecimalSeparator(CChar(ch)) = True Then

                ' This char is the start of (a part of) a number.
                ' Add the char to a running string of chars that represent the entire number - integer or decimal.

                isNumber = True
                NumberString &= ch

                ' check if the current character is also the last character in the expression 
                ' and if so close out the current number and add it to the parse components collection
                If i = Expressioncopy.Length - 1 Then
                    ' The last number has no following character to flush it, so it is closed
                    ' here. Numbers are always stored as NumberInteger, with or without a decimal
                    ' separator.
                    component = New ParseComponent(AdvancedOpsComponentTypeEnumeration.NumberInteger, NumberString)
                    ParseComponents.Add(component)
                Else
                    ' continue adding to accumulate characters that represent numbers
                End If
            Else
                ' This char is not a number, but could be an exponent or operator.

                ' If a accumulated number sequence exists, then add it as a parse component.
                If isNumber = True Then
                    ' The pending number is stored before the operator so the parts keep the order
                    ' of the text.
                    component = New ParseComponent(AdvancedOpsComponentTypeEnumeration.NumberInteger, NumberString)
                    ParseComponents.Add(component)

                    ' Clear out the number collection string
                    NumberString = String.Empty

                    ' cancel the number marker
                    isNumber = False
                End If

                ' A character with no case here, such as a pasted letter or "=", is dropped
                ' without adding a component.
                Select Case ch
                    Case "^"
                        isExponent = True

                    Case "("
                        component = New ParseComponent(AdvancedOpsComponentTypeEnumeration.LeftParenthesis, ch)
                        ParseComponents.Add(component)
                    Case ")"
                        component = New ParseComponent(AdvancedOpsComponentTypeEnumeration.RightParenthesis, ch)
                        ParseComponents.Add(component)

                    Case "*"
                        component = New ParseComponent(AdvancedOpsComponentTypeEnumeration.SymbolMultiply, ch)
                        ParseComponents.Add(component)
                    Case "/"
                        component = New ParseComponent(AdvancedOpsComponentTypeEnumeration.SymbolDivision, ch)
                        ParseComponents.Add(component)
                    Case "+"
                        component = New ParseComponent(AdvancedOpsComponentTypeEnumeration.SymbolAddition, ch)
                        ParseComponents.Add(component)
                    Case "-"
                        component = New ParseComponent(AdvancedOpsComponentTypeEnumeration.SymbolSubtraction, ch)
                        ParseComponents.Add(component)

                    Case "["
                        component = New ParseComponent(AdvancedOpsComponentTypeEnumeration.LeftBracket, ch)
                        ParseComponents.Add(component)
                    Case "]"
                        component = New ParseComponent(AdvancedOpsComponentTypeEnumeration.RightBracket, ch)
                        ParseComponents.Add(component)
                    Case "{"
                        component = New ParseComponent(AdvancedOpsComponentTypeEnumeration.LeftCurlyBrace, ch)
                        ParseComponents.Add(component)
                    Case "}"
                        component = New ParseComponent(AdvancedOpsComponentTypeEnumeration.RightCurlyBrace, ch)
                        ParseComponents.Add(component)

                    Case "=", " "
                        ' add nothing, these need not be stored in the collection
                End Select
            End If
        Next

        Return ParseComponents
    End Function

    Private Sub MyEditor_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles MyBase.FormClosing
        ' DialogResult is OK only through ButtonOk or Enter via AcceptButton. Cancel, Esc and the
        ' close box skip validation and leave the stored parts unchanged.
        If DialogResult = Windows.Forms.DialogResult.OK Then

            If IsValidEdit(TextBox1.Text.Trim) = False Then
                ' Cancelling the close keeps the dialog open so the text can be corrected after
                ' the warning.
                e.Cancel = True

            Else
                ' clear old value and set the new expression collection
                _parseComponents.Clear()
                ' The stored parts come from the raw text, not from the rebuilt string checked in
                ' IsValidEdit, so implied multiplications are not stored. For example, "2(3)" is
                ' kept as Number "2", "(", Number "3", ")".
                _parseComponents = LoadParseComponents(TextBox1.Text.Trim)
            End If
            ' if cancelled, then do nothing with the expression
        End If
    End Sub

    Private Sub btnCheck_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCheck.Click
        ' The result is ignored. The click only shows the value or a warning.
        IsValidEdit(TextBox1.Text.Trim)
    End Sub
End Class
End Namespace
