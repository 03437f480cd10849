' Holds one arithmetic expression as a list of typed parse components and turns it into a string
' to evaluate, a formatted answer, and a row of drawable display components. Process builds
' ParseValue from ParseComponents, putting in '*' where multiplication is implied, and then
' evaluates it into the Solution text. SetDisplayValue or SetDisplayValueExtended then rebuild
' DisplayComponents from the parse components plus '=' and the solution, and the extended form can
' hide random operators. Refresh sizes those components for a font, and after that CalculateWidth,
' SetLocationLeft/Top and Draw lay them out and paint them. The XML read methods rebuild the parse
' components and call Process themselves.
Option Explicit On
Option Strict On
Imports System.Drawing.Drawing2D
Imports ZallaLor.MathResourceStudio7.MyCollections
Imports ZallaLor.MathResourceStudio7.MyMath
Imports System.Drawing.Printing

Namespace AdvancedOps

    ''' <summary>
    ''' IsFindOperatorsFormat switches most display methods between two layouts: in one the solution
    ''' is the key and is drawn only with drawKey, and in the other the operators are the key and
    ''' the solution is always shown.
    ''' </summary>
    Public Class MultipleOperationsExpression
        Implements ICloneable
        Private m_componentColor As Color = Color.Black
        Private m_actualMultiplicationSymbolDotWidth As Integer

        Public Sub New()
        End Sub

        Public Property Pattern As String

        ''' <summary>
        ''' SetParseValue rebuilds this from scratch, and CalculateSolution may then rewrite it with
        ''' commas replaced by dots, so after evaluation it can differ from what SetParseValue
        ''' produced.
        ''' </summary>
        Public Property ParseValue As String

        Public Property DisplayValue As String

        ''' <summary>
        ''' The ordered input tokens, from which every other value here is derived. The property is
        ''' read-only, but AddParseComponents and Clone replace its backing field.
        ''' </summary>
        Public ReadOnly Property ParseComponents As New TCollection(Of ParseComponent)

        ''' <summary>
        ''' Rebuilt by the SetDisplayValue methods; Refresh and the location methods later set the
        ''' sizes and positions of its items.
        ''' </summary>
        Public ReadOnly Property DisplayComponents As New TCollection(Of DisplayComponent)

        ''' <summary>
        ''' Holds either the formatted number from CalculateSolution or the text "Invalid
        ''' Expression". It stays Nothing until CalculateSolution runs, and the display methods copy
        ''' whatever it holds into the last component.
        ''' </summary>
        Public ReadOnly Property Solution As String

        ''' <summary>
        ''' Upper limit on the decimals shown in Solution; a result with more places is rounded to
        ''' this many.
        ''' </summary>
        Public Property MaxDecimalPlaces As Integer

        ''' <summary>
        ''' Passed to GetMultiplicationFormat to choose the times symbol; the value 1 also marks the
        ''' operator as the dot form, which Refresh sizes specially.
        ''' </summary>
        Public Property MultiplicationFormat As Integer

        <ComponentModel.Browsable(True)>
        Public Property IsFindOperatorsFormat As Boolean

        ''' <summary>
        ''' The number of operators SetDisplayValueExtended marks hidden.
        ''' </summary>
        Public Property HiddenOperators As Integer

        ''' <summary>
        ''' SetParseValue must run first because CalculateSolution evaluates ParseValue. Display
        ''' components are not touched here, so a SetDisplayValue method must follow for the new
        ''' Solution to appear.
        ''' </summary>
        Public Sub Process()
            SetParseValue()
            CalculateSolution()
        End Sub

        Public Sub AddParseComponents(parseComponents As TCollection(Of ParseComponent))
            ' Stores the caller's collection itself rather than a copy, so later changes through
            ' either reference are seen by both; ParseValue and Solution are not recomputed until
            ' Process runs.
            _ParseComponents = parseComponents
        End Sub

        ''' <summary>
        ''' Joins the component values into one string for the parser, putting in '*' where two
        ''' terms touch. Trace for 2 ( 3 + 4 ) 5: '2' sets the number flag, '(' follows it and gets
        ''' '*', '+' clears the flags, '4' sets the number flag, ')' sets the right-paren flag but
        ''' leaves the number flag set, and '5' gets '*'. The result is "2*(3+4)*5".
        ''' </summary>
        Public Sub SetParseValue()
            'i.e. 2 10.5% 5*7-5 5C 32.123
            'build up from original parse components
            _ParseValue = String.Empty
            'after exponent, 2 ^ 5, no need for implied multiplication
            Dim lastComponentExponent As Boolean
            'after right parentheses, (2 + 3)7, needs multiplication
            Dim lastComponentRightParen As Boolean
            'after right bracket, [2 + 3]7, needs multiplication
            Dim lastComponentRightBracket As Boolean
            'after right curly brace, {2 + 3}7, needs multiplication
            Dim lastComponentRightBrace As Boolean
            'number after number, after right parentheses, after right bracket, after right curly brace,
            'needs implied multiplication
            For i As Integer = 0 To ParseComponents.Count - 1
                ' Each component appends its value once; the flags only decide whether a '*' goes
                ' in front of it.
                Dim currentComponent = ParseComponents(i)
                Select Case currentComponent.ParseType
                    ' The exponent value is written right after a '^'. Because every flag is
                    ' cleared, a number or opening mark straight after it gets no '*'.
                    Case AdvancedOpsComponentTypeEnumeration.Exponent
                        _ParseValue &= "^"
                        _ParseValue &= currentComponent.Value
                        lastComponentExponent = False
                        lastComponentRightParen = False
                        lastComponentRightBracket = False
                        lastComponentRightBrace = False
                    ' A closing parenthesis sets its own flag but leaves lastComponentExponent as
                    ' it was, so after "(3+4" the number flag still holds when ')' arrives, and
                    ' either flag can trigger the '*' that follows.
                    Case AdvancedOpsComponentTypeEnumeration.RightParenthesis
                        lastComponentRightParen = True
                        lastComponentRightBracket = False
                        lastComponentRightBrace = False
                        _ParseValue &= currentComponent.Value
                    Case AdvancedOpsComponentTypeEnumeration.RightBracket
                        lastComponentRightBracket = True
                        lastComponentRightParen = False
                        lastComponentRightBrace = False
                        _ParseValue &= currentComponent.Value
                    Case AdvancedOpsComponentTypeEnumeration.RightCurlyBrace
                        lastComponentRightBrace = True
                        lastComponentRightParen = False
                        lastComponentRightBracket = False
                        _ParseValue &= currentComponent.Value
                    Case AdvancedOpsComponentTypeEnumeration.LeftParenthesis
                        ' An opening parenthesis gets '*' after a closing mark or a number, so
                        ' "(2+3)(4)" becomes "(2+3)*(4)".
                        If lastComponentRightParen OrElse lastComponentRightBracket OrElse lastComponentRightBrace OrElse lastComponentExponent Then
                            _ParseValue &= "*"
                            _ParseValue &= currentComponent.Value
                        Else
                            _ParseValue &= currentComponent.Value
                        End If
                        lastComponentExponent = False
                        lastComponentRightParen = False
                        lastComponentRightBracket = False
                        lastComponentRightBrace = False
                    ' A bracket gets '*' only after a closing bracket or a number. After ')' or
                    ' '}' it is appended as is, so ")[" stays ")[".
                    Case AdvancedOpsComponentTypeEnumeration.LeftBracket
                        If lastComponentRightBracket OrElse lastComponentExponent Then
                            _ParseValue &= "*"
                            _ParseValue &= currentComponent.Value
                        Else
                            _ParseValue &= currentComponent.Value
                        End If
                        lastComponentExponent = False
                        lastComponentRightParen = False
                        lastComponentRightBracket = False
                        lastComponentRightBrace = False
                    ' A brace gets '*' only after a closing brace or a number; after ')' or ']' it
                    ' is appended with no '*'.
                    Case AdvancedOpsComponentTypeEnumeration.LeftCurlyBrace
                        If lastComponentRightBrace OrElse lastComponentExponent Then
                            _ParseValue &= "*"
                            _ParseValue &= currentComponent.Value
                        Else
                            _ParseValue &= currentComponent.Value
                        End If
                        lastComponentExponent = False
                        lastComponentRightParen = False
                        lastComponentRightBracket = False
                        lastComponentRightBrace = False
                    ' Both branches set lastComponentExponent after every number, and that flag is
                    ' what makes a following number or opening mark take a '*'. For example,
                    ' "(2+3)" then 7 becomes "(2+3)*7", and two adjacent numbers 2 and 5 become
                    ' "2*5".
                    Case AdvancedOpsComponentTypeEnumeration.NumberInteger, AdvancedOpsComponentTypeEnumeration.NumberDecimal
                        If lastComponentExponent OrElse lastComponentRightParen OrElse lastComponentRightBracket OrElse lastComponentRightBrace Then
                            _ParseValue &= "*"
                            _ParseValue &= currentComponent.Value
                            lastComponentExponent = True
                        Else
                            _ParseValue &= currentComponent.Value
                            lastComponentExponent = True
                        End If
                        lastComponentRightParen = False
                        lastComponentRightBracket = False
                        lastComponentRightBrace = False
                    ' ExpSymbol is appended and clears all flags, so a number right after it joins
                    ' with no '*'.
                    Case AdvancedOpsComponentTypeEnumeration.ExpSymbol
                        _ParseValue &= currentComponent.Value
                        lastComponentExponent = False
                        lastComponentRightParen = False
                        lastComponentRightBracket = False
                        lastComponentRightBrace = False
                    ' Operators and any other types are appended as is. Clearing the flags keeps a
                    ' '*' from being placed after them, so "3+(" stays "3+(".
                    Case Else
                        _ParseValue &= currentComponent.Value
                        lastComponentExponent = False
                        lastComponentRightParen = False
                        lastComponentRightBracket = False
                        lastComponentRightBrace = False
                End Select
            Next
        End Sub

        ''' <summary>
        ''' Rebuilds DisplayComponents from the current ParseComponents and ends with '=' and the
        ''' Solution text. Process or CalculateSolution must have run first, or the last component
        ''' shows a stale or empty answer. Operator tokens take their display symbol from global
        ''' settings or Utilities instead of their parse value, and they carry over the hidden flag.
        ''' </summary>
        Public Sub SetDisplayValue()
            'i.e. 2 10.5% 32.123 = 
            'build up from original parse components
            'what parse components to put in - all
            _DisplayComponents.Clear()
            For Each sourceComponent As ParseComponent In ParseComponents
                Dim newComponent As DisplayComponent
                Select Case sourceComponent.ParseType
                    ' ExpSymbol components produce no display component, so the display row can
                    ' hold fewer items than ParseComponents.
                    Case AdvancedOpsComponentTypeEnumeration.ExpSymbol
                    Case AdvancedOpsComponentTypeEnumeration.SymbolAddition
                        newComponent = New DisplayComponent(sourceComponent.ParseType, MyGlobalVariables.AdditionSymbol)
                        newComponent.IsOperator = True
                        newComponent.IsHiddenOperator = sourceComponent.IsHiddenOperator
                        _DisplayComponents.Add(newComponent)
                    Case AdvancedOpsComponentTypeEnumeration.SymbolSubtraction
                        newComponent = New DisplayComponent(sourceComponent.ParseType, MyGlobalVariables.SubtractionSymbol)
                        newComponent.IsOperator = True
                        newComponent.IsHiddenOperator = sourceComponent.IsHiddenOperator
                        _DisplayComponents.Add(newComponent)
                    Case AdvancedOpsComponentTypeEnumeration.SymbolDivision
                        ' The division glyph comes from GetHorizontalDivisionFormat, not from the
                        ' component's own value.
                        newComponent = New DisplayComponent(sourceComponent.ParseType, MyMath.Utilities.GetHorizontalDivisionFormat())
                        newComponent.IsOperator = True
                        newComponent.IsHiddenOperator = sourceComponent.IsHiddenOperator
                        _DisplayComponents.Add(newComponent)
                    Case AdvancedOpsComponentTypeEnumeration.SymbolMultiply
                        newComponent = New DisplayComponent(sourceComponent.ParseType, MyMath.Utilities.GetMultiplicationFormat(MultiplicationFormat))
                        newComponent.IsOperator = True
                        newComponent.IsHiddenOperator = sourceComponent.IsHiddenOperator
                        ' Only format 1 is flagged as the dot; when this operator is hidden,
                        ' Refresh later replaces its measured width.
                        If MultiplicationFormat = 1 Then newComponent.IsMultiplicationDotOperator = True
                        _DisplayComponents.Add(newComponent)
                    ' Numbers, brackets and exponents keep their parse value. They are not marked
                    ' as operators, so the later steps that act only on operators skip them.
                    Case Else
                        newComponent = New DisplayComponent(sourceComponent.ParseType, sourceComponent.Value)
                        _DisplayComponents.Add(newComponent)
                End Select
            Next
            ' '=' is flagged Symbol, which gives it the extra spacing in CalculateWidth and
            ' SetLocationLeft.
            Dim displayEquivalent As New DisplayComponent(AdvancedOpsComponentTypeEnumeration.SymbolEquivalent, "=")
            displayEquivalent.Symbol = True
            _DisplayComponents.Add(displayEquivalent)
            ' AcquireSolutionLeft/Bottom/Width, RefreshKeyColor and Draw find this component by
            ' its Solution type.
            Dim displaySolution As New DisplayComponent(AdvancedOpsComponentTypeEnumeration.Solution, Solution)
            _DisplayComponents.Add(displaySolution)
        End Sub

        ''' <summary>
        ''' Builds the same components as SetDisplayValue, with one extra step before '=' and the
        ''' answer are appended. In find-operators mode, operators are picked at random and hidden
        ''' until HiddenOperators of them are marked. Operators already hidden by their parse
        ''' component stay hidden.
        ''' </summary>
        Public Sub SetDisplayValueExtended()
            'i.e. 2 10.5% 32.123 =
            'build up from original parse components
            'what parse components to put in - all
            _DisplayComponents.Clear()
            For Each sourceComponent As ParseComponent In ParseComponents
                Dim newComponent As DisplayComponent
                Select Case sourceComponent.ParseType
                    Case AdvancedOpsComponentTypeEnumeration.ExpSymbol
                    Case AdvancedOpsComponentTypeEnumeration.SymbolAddition
                        newComponent = New DisplayComponent(sourceComponent.ParseType, MyGlobalVariables.AdditionSymbol)
                        newComponent.IsOperator = True
                        newComponent.IsHiddenOperator = sourceComponent.IsHiddenOperator
                        _DisplayComponents.Add(newComponent)
                    Case AdvancedOpsComponentTypeEnumeration.SymbolSubtraction
                        newComponent = New DisplayComponent(sourceComponent.ParseType, MyGlobalVariables.SubtractionSymbol)
                        newComponent.IsOperator = True
                        newComponent.IsHiddenOperator = sourceComponent.IsHiddenOperator
                        _DisplayComponents.Add(newComponent)
                    Case AdvancedOpsComponentTypeEnumeration.SymbolDivision
                        newComponent = New DisplayComponent(sourceComponent.ParseType, MyMath.Utilities.GetHorizontalDivisionFormat())
                        newComponent.IsOperator = True
                        newComponent.IsHiddenOperator = sourceComponent.IsHiddenOperator
                        _DisplayComponents.Add(newComponent)
                    Case AdvancedOpsComponentTypeEnumeration.SymbolMultiply
                        newComponent = New DisplayComponent(sourceComponent.ParseType, MyMath.Utilities.GetMultiplicationFormat(MultiplicationFormat))
                        newComponent.IsOperator = True
                        newComponent.IsHiddenOperator = sourceComponent.IsHiddenOperator
                        If MultiplicationFormat = 1 Then newComponent.IsMultiplicationDotOperator = True
                        _DisplayComponents.Add(newComponent)
                    Case Else
                        newComponent = New DisplayComponent(sourceComponent.ParseType, sourceComponent.Value)
                        _DisplayComponents.Add(newComponent)
                End Select
            Next
            Dim i As Integer
            Dim hiddenCount As Integer
            ' Only the display components change here; the IsHiddenOperator values of the parse
            ' components stay as they were.
            If IsFindOperatorsFormat Then
                ' Holds references to the operator items, so setting IsHiddenOperator through this
                ' list changes the items in DisplayComponents.
                Dim operatorComponents As New TCollection(Of DisplayComponent)
                For j As Integer = 0 To DisplayComponents.Count - 1
                    If DisplayComponents(j).IsOperator Then
                        operatorComponents.Add(DisplayComponents(j))
                    End If
                Next
                ' Each scrambled value is used as an index into operatorComponents. With 4
                ' operators and HiddenOperators = 2, the loop marks the operators at the first two
                ' scrambled indices and exits.
                Dim scrambledIntegers = MyMath.Utilities.GetScrambledIntegers(operatorComponents.Count)
                For j As Integer = 0 To scrambledIntegers.Count - 1
                    i = scrambledIntegers(j)
                    operatorComponents(i).IsHiddenOperator = True
                    hiddenCount += 1
                    ' The equality test stops the loop at exactly HiddenOperators. If
                    ' HiddenOperators is 0, negative or larger than the operator count, the test
                    ' never matches and every operator is hidden.
                    If hiddenCount = HiddenOperators Then Exit For
                Next
                If scrambledIntegers IsNot Nothing Then scrambledIntegers.Dispose()
            End If
            Dim displayEquivalent As New DisplayComponent(AdvancedOpsComponentTypeEnumeration.SymbolEquivalent, "=")
            displayEquivalent.Symbol = True
            _DisplayComponents.Add(displayEquivalent)
            Dim displaySolution As New DisplayComponent(AdvancedOpsComponentTypeEnumeration.Solution, Solution)
            _DisplayComponents.Add(displaySolution)
        End Sub

        ''' <summary>
        ''' Evaluates ParseValue with the math parser and stores the result as formatted text in
        ''' Solution. Any caught parse, overflow or conversion failure sets "Invalid Expression" and
        ''' returns early, so the rounding and formatting below run only for a value that converted
        ''' to Decimal.
        ''' </summary>
        Public Sub CalculateSolution()
            Dim mp As Bestcode.MathParser.MathParser = New Bestcode.MathParser.MathParser
            'handle German or French culture
            Dim calculatedNumber As Decimal
            Try
                ' When the parser's culture uses ',' for decimals, commas in ParseValue are
                ' swapped for '.', and the property keeps the changed text.
                If (mp.CultureInfo.NumberFormat.NumberDecimalSeparator = ",") Then
                    ParseValue = ParseValue.Replace(",", ".")
                End If
                mp.Expression = ParseValue
                ' The parser's answer is read as a string and converted with CDec. An answer
                ' outside Decimal's range raises OverflowException, and a non-numeric string
                ' raises InvalidCastException; both are caught below.
                calculatedNumber = CDec(mp.ValueAsString)
            Catch pEx As Bestcode.MathParser.ParserException
                _Solution = "Invalid Expression"
                Return
            Catch ex As OverflowException
                _Solution = "Invalid Expression"
                Return
            Catch ex As InvalidCastException
                _Solution = "Invalid Expression"
                Return
            Catch ex As OutOfMemoryException
                ' After an out-of-memory failure, the result is read once more following a
                ' collection and a short pause; a second failure of any caught kind gives "Invalid
                ' Expression".
                GC.Collect()
                Utilities.PauseForEvents(50)
                Try
                    calculatedNumber = CDec(mp.ValueAsString)
                Catch pyEx As Bestcode.MathParser.ParserException
                    _Solution = "Invalid Expression"
                    Return
                Catch exy As OverflowException
                    _Solution = "Invalid Expression"
                    Return
                Catch exvy As InvalidCastException
                    _Solution = "Invalid Expression"
                    Return
                Catch exiy As OutOfMemoryException
                    _Solution = "Invalid Expression"
                    Return
                End Try
            End Try
            ' Math.Round on a Decimal rounds half to even. For example, 2/3 with MaxDecimalPlaces
            ' 3 becomes 0.667, and 0.1245 with 3 places becomes 0.124.
            If MyMath.Utilities.GetNumberOfDecimalPlaces(calculatedNumber) > MaxDecimalPlaces Then
                calculatedNumber = Math.Round(calculatedNumber, MaxDecimalPlaces)
            End If
            ' This format shows one to ten decimals with the current culture's grouping, so 1234.5
            ' gives "1,234.5" where ',' groups digits, and a MaxDecimalPlaces above 10 is still
            ' cut to ten places. Whole numbers use the integer format, so 12345 gives "12,345".
            If MyMath.Utilities.GetNumberOfDecimalPlaces(calculatedNumber) > 0 Then
                _Solution = calculatedNumber.ToString("###,##0.0#########", Globalization.CultureInfo.CurrentCulture)
            Else
                _Solution = calculatedNumber.ToString("###,##0", Globalization.CultureInfo.CurrentCulture)
            End If
        End Sub

        ''' <summary>
        ''' Measures and colors every display component for the given font. It must follow a
        ''' SetDisplayValue method and come before CalculateWidth and the location methods, which
        ''' read the widths set here. Exponents use a font at 60% of the size, so 20 pt becomes 12
        ''' pt.
        ''' </summary>
        Public Sub Refresh(font As Font, color As Color, keyColor As Color)
            'refresh the displayComponents after color/font changes
            Dim multiplicationSymbol As String = MyMath.Utilities.GetMultiplicationFormat(0)
            ' Width of the format-0 multiplication symbol; a hidden dot-style operator takes this
            ' width instead of its own measured width.
            Dim actualMultiplicationDotIncrement As Integer = Utilities.GetStringWidthExact(multiplicationSymbol, font)
            Dim smallSize As Single = CSng(font.Size * 0.6)
            Dim smallFont As Font = New Font(font.Name, smallSize, font.Style)
            ' In find-operators mode, hidden operators get keyColor and are then all widened to
            ' one common width, so every blank is as wide as the others whatever operator it
            ' holds.
            If IsFindOperatorsFormat Then
                'each component will have a width of the widest operator
                Dim largestWidth As Decimal
                For Each component In DisplayComponents
                    Select Case True
                        Case component.IsHiddenOperator
                            component.Refresh(font, keyColor)
                            If component.IsMultiplicationDotOperator Then
                                component.Width = actualMultiplicationDotIncrement
                            End If
                            If component.Width > largestWidth Then
                                largestWidth = component.Width
                            End If
                        Case component.DisplayType = AdvancedOpsComponentTypeEnumeration.Exponent
                            component.Refresh(smallFont, color)
                        Case Else
                            component.Refresh(font, color)
                    End Select
                Next
                'double it to give some space
                largestWidth *= 2
                For Each component In DisplayComponents
                    If component.IsOperator AndAlso component.IsHiddenOperator Then
                        component.Width = largestWidth
                    End If
                Next
            Else
                ' In this mode only the Solution takes keyColor, which matches its answer-key role
                ' in Draw.
                For Each component In DisplayComponents
                    Select Case component.DisplayType
                        Case AdvancedOpsComponentTypeEnumeration.Exponent
                            component.Refresh(smallFont, color)
                        Case AdvancedOpsComponentTypeEnumeration.Solution
                            component.Refresh(font, keyColor)
                        Case Else
                            component.Refresh(font, color)
                    End Select
                Next
            End If
        End Sub

        ''' <summary>
        ''' Adds up the component widths plus fixed padding: 10 for '=' and other Symbol items, 10
        ''' per operator (20 in find-operators mode), and 2 for an exponent. In normal mode, "2 + 3
        ''' = 5" with digits 12 wide and '+' and '=' 10 wide gives 12+20+12+20+12 = 76. Refresh must
        ''' have set the widths first.
        ''' </summary>
        Public Function CalculateWidth() As Decimal
            Dim width As Decimal
            For Each component In DisplayComponents
                ' Select Case True takes the first branch that matches, so an item flagged both
                ' Symbol and operator is counted as a symbol.
                Select Case True
                    Case component.Symbol
                        width += component.Width + 10
                    Case component.IsOperator
                        If IsFindOperatorsFormat Then
                            width += component.Width + 20
                        Else
                            width += component.Width + 10
                        End If

                    Case component.DisplayType = AdvancedOpsComponentTypeEnumeration.Exponent
                        width += component.Width + 2
                    Case Else
                        width += component.Width
                End Select
            Next
            Return width
        End Function

        ''' <summary>
        ''' Uses only the first component's height, so all items are taken to share one height. The
        ''' list is not empty after a SetDisplayValue method, because '=' and the solution are
        ''' always added.
        ''' </summary>
        Public Function CalculateHeight() As Decimal
            Return DisplayComponents(0).Height
        End Function

        ''' <summary>
        ''' Places the components left to right from the given position, moving a running cursor by
        ''' each width plus padding. Example: with left 100, a '2' 12 wide goes at 100; a '+' 10
        ''' wide gets 5 before it, so it sits at 117 and the cursor moves to 132; the next '3' sits
        ''' at 132. '=' gets 8 on each side instead of 5.
        ''' </summary>
        Public Sub SetLocationLeft(left As Decimal)
            Dim currentLeft As Decimal = left
            For Each component In DisplayComponents
                Select Case True
                    Case component.Symbol
                        'larger space to left of = sign
                        If component.Value = "=" Then
                            currentLeft += 8
                            component.Left = currentLeft
                            currentLeft += component.Width
                            currentLeft += 8
                        Else
                            currentLeft += 5
                            component.Left = currentLeft
                            currentLeft += component.Width
                            currentLeft += 5
                        End If
                    Case component.IsOperator
                        If IsFindOperatorsFormat Then
                            ' A hidden operator gets 10 before it instead of 5, which leaves more
                            ' room in front of the blank.
                            If component.IsHiddenOperator Then
                                currentLeft += 10
                                component.Left = currentLeft
                                currentLeft += component.Width
                                currentLeft += 5
                            Else
                                currentLeft += 5
                                component.Left = currentLeft
                                currentLeft += component.Width
                                currentLeft += 5
                            End If
                        Else
                            currentLeft += 5
                            component.Left = currentLeft
                            currentLeft += component.Width
                            currentLeft += 5
                        End If
                    ' An exponent sits 2 units right of the item before it, with no gap after.
                    Case component.DisplayType = AdvancedOpsComponentTypeEnumeration.Exponent
                        currentLeft += 2
                        component.Left = currentLeft
                        currentLeft += component.Width
                    Case Else
                        component.Left = currentLeft
                        currentLeft += component.Width
                End Select
            Next
        End Sub

        ''' <summary>
        ''' Sets one common top for every component; exponents are not raised here.
        ''' </summary>
        Public Sub SetLocationTop(top As Integer)
            For Each component In DisplayComponents
                component.Top = top
            Next
        End Sub

        ''' <summary>
        ''' Shifts every component by the same amount, so the spacing set by SetLocationLeft is
        ''' kept.
        ''' </summary>
        Public Sub AdjustLocationLeft(leftAdjustment As Integer)
            For Each component In DisplayComponents
                component.Left += leftAdjustment
            Next
        End Sub

        Public Sub AdjustLocationTop(topAdjustment As Integer)
            For Each component In DisplayComponents
                component.Top += topAdjustment
            Next
        End Sub

        ''' <summary>
        ''' Recolors only the key items: in find-operators mode every operator by type, hidden or
        ''' not, and otherwise the Solution. Unlike Refresh, this also recolors the operators that
        ''' are shown.
        ''' </summary>
        Public Sub RefreshKeyColor(keyColor As Color)
            For Each component In DisplayComponents
                If IsFindOperatorsFormat Then
                    Select Case component.DisplayType
                        Case AdvancedOpsComponentTypeEnumeration.SymbolMultiply,
                             AdvancedOpsComponentTypeEnumeration.SymbolDivision,
                             AdvancedOpsComponentTypeEnumeration.SymbolAddition,
                             AdvancedOpsComponentTypeEnumeration.SymbolSubtraction
                            component.Color = keyColor
                    End Select
                Else
                    If component.DisplayType = AdvancedOpsComponentTypeEnumeration.Solution Then
                        component.Color = keyColor
                    End If
                End If
            Next
        End Sub

        ''' <summary>
        ''' Returns the left edge of the first Solution component. Return Nothing on a Decimal gives
        ''' 0, so callers get 0 when no Solution component exists, such as before a SetDisplayValue
        ''' method has run.
        ''' </summary>
        Public Function AcquireSolutionLeft() As Decimal
            For Each component In DisplayComponents
                If component.DisplayType = AdvancedOpsComponentTypeEnumeration.Solution Then
                    Return component.Left
                End If
            Next
            Return Nothing
        End Function

        ''' <summary>
        ''' The bottom edge is Top plus Height of the Solution component, or 0 when there is none.
        ''' </summary>
        Public Function AcquireSolutionBottom() As Decimal
            For Each component In DisplayComponents
                If component.DisplayType = AdvancedOpsComponentTypeEnumeration.Solution Then
                    Return component.Top + component.Height
                End If
            Next
            Return Nothing
        End Function

        ''' <summary>
        ''' The width set by Refresh, or 0 when there is no Solution component.
        ''' </summary>
        Public Function AcquireSolutionWidth() As Decimal
            For Each component In DisplayComponents
                If component.DisplayType = AdvancedOpsComponentTypeEnumeration.Solution Then
                    Return component.Width
                End If
            Next
            Return Nothing
        End Function

        ''' <summary>
        ''' MemberwiseClone copies every field, including the collection references, so both
        ''' collections are replaced with their own clones; adding or removing items in the copy
        ''' then leaves the original's lists alone. Whether the components inside are copied depends
        ''' on TCollection.Clone.
        ''' </summary>
        Public Function Clone() As Object Implements ICloneable.Clone
            Dim funcExpression As MultipleOperationsExpression = CType(MemberwiseClone(), MultipleOperationsExpression)
            funcExpression._ParseComponents = CType(ParseComponents.Clone(), TCollection(Of ParseComponent))
            funcExpression._DisplayComponents = CType(DisplayComponents.Clone(), TCollection(Of DisplayComponent))
            Return funcExpression
        End Function

        ''' <summary>
        ''' Paints each component except the hidden key: hidden operators in find-operators mode, or
        ''' the Solution otherwise, are drawn only when drawKey is True. Every component gets the
        ''' same offsets, zoom and string format.
        ''' </summary>
        Public Sub Draw(graphics As Graphics, offsetLeft As Integer, offsetTop As Integer, zoom As Single, myStringFormat As StringFormat,
                        drawKey As Boolean, toPrinter As Boolean)
            If IsFindOperatorsFormat Then
                For Each component In DisplayComponents
                    Select Case component.IsHiddenOperator
                        Case True
                            If drawKey Then
                                component.Draw(graphics, offsetLeft, offsetTop, zoom, myStringFormat, drawKey, toPrinter)
                            End If
                        Case Else
                            component.Draw(graphics, offsetLeft, offsetTop, zoom, myStringFormat, drawKey, toPrinter)
                    End Select
                Next
            Else
                For Each component In DisplayComponents
                    Select Case component.DisplayType
                        Case AdvancedOpsComponentTypeEnumeration.Solution
                            If drawKey Then
                                component.Draw(graphics, offsetLeft, offsetTop, zoom, myStringFormat, drawKey, toPrinter)
                            End If
                        Case Else
                            component.Draw(graphics, offsetLeft, offsetTop, zoom, myStringFormat, drawKey, toPrinter)
                    End Select
                Next
            End If
        End Sub

        ''' <summary>
        ''' Writes an Expression element with one ParseComponent child per component, each holding
        ''' value and then type. ReadXmlForMultipleOperations reads the attributes by position, so
        ''' this order must stay. The type is written as the enum's numeric value in text. Returns
        ''' the same writer, and writes nothing when the writer is Nothing.
        ''' </summary>
        Public Function WriteXmlForMultipleOperations(ByVal writer As Xml.XmlWriter) As Xml.XmlWriter
            If writer IsNot Nothing Then
                writer.WriteStartElement("Expression")
                For i As Integer = 0 To ParseComponents.Count - 1
                    writer.WriteStartElement("ParseComponent")
                    If ParseComponents(i).ParseType = AdvancedOpsComponentTypeEnumeration.NumberDecimal Then
                        ' CDec reads Value in the current culture, and the number is then written
                        ' in invariant form with '.' as the separator.
                        writer.WriteAttributeString("value", CDec(ParseComponents(i).Value).ToString(Globalization.CultureInfo.InvariantCulture))
                    ElseIf ParseComponents(i).ParseType = AdvancedOpsComponentTypeEnumeration.NumberInteger Then
                        writer.WriteAttributeString("value", CInt(ParseComponents(i).Value).ToString(Globalization.CultureInfo.InvariantCulture))
                    Else
                        writer.WriteAttributeString("value", ParseComponents(i).Value)
                    End If
                    writer.WriteAttributeString("type", CStr(ParseComponents(i).ParseType))
                    writer.WriteEndElement()
                Next
                writer.WriteEndElement()
            End If
            Return writer
        End Function

        ''' <summary>
        ''' Find-operators form: the Expression element first holds the object's properties under
        ''' "General", then a ParseComponents element with the components, each with an added
        ''' isHiddenOperator attribute. ReadXmlForFindOperators expects the properties as the first
        ''' child and the components as the second.
        ''' </summary>
        Public Function WriteXmlForFindOperators(ByVal writer As Xml.XmlWriter) As Xml.XmlWriter
            If writer IsNot Nothing Then
                writer.WriteStartElement("Expression")
                writer = XmlUtilities.WriteProperties(writer, Me, "General")
                writer.WriteStartElement("ParseComponents")
                For i As Integer = 0 To ParseComponents.Count - 1
                    writer.WriteStartElement("ParseComponent")
                    If ParseComponents(i).ParseType = AdvancedOpsComponentTypeEnumeration.NumberDecimal Then
                        writer.WriteAttributeString("value", CDec(ParseComponents(i).Value).ToString(Globalization.CultureInfo.InvariantCulture))
                    ElseIf ParseComponents(i).ParseType = AdvancedOpsComponentTypeEnumeration.NumberInteger Then
                        writer.WriteAttributeString("value", CInt(ParseComponents(i).Value).ToString(Globalization.CultureInfo.InvariantCulture))
                    Else
                        writer.WriteAttributeString("value", ParseComponents(i).Value)
                    End If
                    writer.WriteAttributeString("type", CStr(ParseComponents(i).ParseType))
                    ' CStr of a Boolean gives "True" or "False", which CBool reads back in
                    ' ReadXmlForFindOperators.
                    writer.WriteAttributeString("isHiddenOperator", CStr(ParseComponents(i).IsHiddenOperator))
                    writer.WriteEndElement()
                Next
                writer.WriteEndElement()
                writer.WriteEndElement()
            End If
            Return writer
        End Function

        ''' <summary>
        ''' Moves to the first node of the iterator and turns each of its element children into a
        ''' ParseComponent. The new components are appended to the existing list, which is not
        ''' cleared first, and Process runs only when at least one child was found.
        ''' </summary>
        Public Sub ReadXmlForMultipleOperations(ByVal myIterator As Xml.XPath.XPathNodeIterator)
            If myIterator IsNot Nothing Then
                Dim levelIterator As Xml.XPath.XPathNodeIterator
                Dim childIterator As Xml.XPath.XPathNodeIterator
                Dim newComponent As ParseComponent
                Dim value As String = String.Empty
                Dim decimalValue As String = String.Empty
                myIterator.MoveNext()
                levelIterator = myIterator.Current.SelectChildren(Xml.XPath.XPathNodeType.Element)

                If levelIterator.Count > 0 Then
                    While levelIterator.MoveNext
                        ' childIterator is never advanced, so its Current stays on the
                        ' ParseComponent element itself. The first attribute is read as the value
                        ' and the second as the type code, in the writer's order.
                        childIterator = levelIterator.Current.SelectChildren(Xml.XPath.XPathNodeType.Element)
                        childIterator.Current.MoveToFirstAttribute()
                        value = childIterator.Current.Value
                        childIterator.Current.MoveToNextAttribute()
                        decimalValue = childIterator.Current.Value
                        newComponent = New ParseComponent
                        ' Values with type code "1" go through DecimalStringToInvariantDecimal
                        ' before they are stored back as text.
                        If decimalValue = "1" Then
                            newComponent.Value = CStr(MyMath.Utilities.DecimalStringToInvariantDecimal(value))
                        Else
                            newComponent.Value = value
                        End If
                        ' The type attribute holds the enum's numeric value, so CInt followed by
                        ' CType restores it; a non-numeric attribute raises InvalidCastException
                        ' here.
                        newComponent.ParseType = CType(CInt(decimalValue), AdvancedOpsComponentTypeEnumeration)
                        Me.ParseComponents.Add(newComponent)
                    End While
                    Me.Process()
                End If
            End If
        End Sub

        ''' <summary>
        ''' Reads what WriteXmlForFindOperators writes: first the properties through ReadProperties,
        ''' then the components under the second child element, hidden flags included. As in the
        ''' other reader, components are appended to the list and Process runs only if any were
        ''' found.
        ''' </summary>
        Public Sub ReadXmlForFindOperators(ByVal myIterator As Xml.XPath.XPathNodeIterator)
            If myIterator IsNot Nothing Then
                XmlUtilities.ReadProperties(myIterator, Me, "General", False)
                Dim levelIterator As Xml.XPath.XPathNodeIterator
                Dim childIterator As Xml.XPath.XPathNodeIterator
                Dim newComponent As ParseComponent
                Dim value As String = String.Empty
                Dim decimalValue As String = String.Empty
                ' The two MoveNext calls pass the first child, the properties block, and stop on
                ' the second, the ParseComponents element.
                myIterator = myIterator.Current.SelectChildren(Xml.XPath.XPathNodeType.Element)
                myIterator.MoveNext()
                myIterator.MoveNext()
                levelIterator = myIterator.Current.SelectChildren(Xml.XPath.XPathNodeType.Element)

                If levelIterator.Count > 0 Then
                    While levelIterator.MoveNext
                        Dim isHiddenOperator As Boolean = False
                        childIterator = levelIterator.Current.SelectChildren(Xml.XPath.XPathNodeType.Element)
                        ' Each MoveTo call returns False when the attribute is absent, and the
                        ' read is skipped then.
                        If childIterator.Current.MoveToFirstAttribute() Then
                            value = childIterator.Current.Value
                        End If
                        If childIterator.Current.MoveToNextAttribute() Then
                            decimalValue = childIterator.Current.Value
                            ' An operator comes back hidden unless its third attribute says it is shown.
                            If TypeIsOperator(decimalValue) Then
                                ' With OrElse, CBool runs only when a third attribute exists, and
                                ' it expects "True" or "False" there.
                                isHiddenOperator = Not childIterator.Current.MoveToNextAttribute() OrElse CBool(childIterator.Current.Value)
                            End If
                        End If
                        newComponent = New ParseComponent
                        If decimalValue = "1" Then
                            newComponent.Value = CStr(MyMath.Utilities.DecimalStringToInvariantDecimal(value))
                        Else
                            newComponent.Value = value
                        End If
                        newComponent.ParseType = CType(CInt(decimalValue), AdvancedOpsComponentTypeEnumeration)
                        ' The flag is set on the parse component; the SetDisplayValue methods copy
                        ' it to the operator display components.
                        newComponent.IsHiddenOperator = isHiddenOperator
                        Me.ParseComponents.Add(newComponent)
                    End While
                    Me.Process()
                End If
            End If
        End Sub

        ''' <summary>
        ''' Compares the type code as text, exactly as CStr wrote it, so only the four codes below
        ''' count; a padded code such as "06" would not match.
        ''' </summary>
        Private Function TypeIsOperator(type As String) As Boolean
            Select Case type
                'AdditionSymbol, SubtractionSymbol, DivisionSymbol, MultiplicationSymbol
                Case "6", "7", "8", "9"
                    Return True
            End Select
            Return False
        End Function
    End Class
End Namespace
