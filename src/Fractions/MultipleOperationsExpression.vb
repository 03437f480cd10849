' Models one arithmetic expression built from fractions and numbers, from its raw parse components
' to a drawn, laid-out row of display components ending in "=" and the solution. Process joins the
' parse components into one string and evaluates it into a Fraction; SetDisplayValue then turns
' the parse components plus that Solution into display components. Refresh applies fonts and
' colors, the location methods place the components left to right, and Draw paints them. The XML
' methods save and restore only the parse components and rebuild the solution by calling Process
' after reading.
Imports System.Drawing
Imports System.Xml

Namespace Fractions
Public Class MultipleOperationsExpression
    Implements System.ICloneable

    ''' <summary>
    ''' Holds the expression text built by Process and fed to the math parser by CalculateSolution,
    ''' which may first rewrite its commas.
    ''' </summary>
    Private m_parseValue As String = String.Empty

    'multiple operations expression properties
    Public Property Pattern As String

    Private _parseComponents As New MyCollections.TCollection(Of ParseComponent)()
    Public ReadOnly Property ParseComponents As MyCollections.TCollection(Of ParseComponent)
        Get
            Return _parseComponents
        End Get
    End Property

    Private _displayComponents As New MyCollections.TCollection(Of DisplayComponent)()
    Public ReadOnly Property DisplayComponents As MyCollections.TCollection(Of DisplayComponent)
        Get
            Return _displayComponents
        End Get
    End Property

    Private _solution As Fraction
    Public ReadOnly Property Solution As Fraction
        Get
            Return _solution
        End Get
    End Property

    ''' <summary>
    ''' Passed to GetMultiplicationFormat to choose the multiply sign; the value 1 also marks
    ''' multiply components as dot operators in SetDisplayValue.
    ''' </summary>
    Public Property MultiplicationFormat As Integer

    ''' <summary>
    ''' Must run before SetDisplayValue, because the trailing solution display component is made
    ''' from Solution.
    ''' </summary>
    Public Sub Process()
        'process the parse components into a single parse value
        'parse the parse value to get the solution
        m_parseValue = MultipleOperationsUtilities.GetParseValue(ParseComponents)

        CalculateSolution()
    End Sub

    Public Sub AddParseComponents(parseComponents As MyCollections.TCollection(Of ParseComponent))
        ' Replaces the held collection with the one passed rather than adding to it; call Process
        ' again afterwards so Solution matches.
        Me._parseComponents = parseComponents
    End Sub

    ''' <summary>
    ''' Rebuilds the display list from scratch on each call, so repeated calls do not pile up
    ''' components.
    ''' </summary>
    Public Sub SetDisplayValue()
        Dim displayComponent As DisplayComponent

        'clear display set
        Me.DisplayComponents.Clear()

        ' Each parse component yields one display component in the same order, so the display row
        ' mirrors the expression as parsed.
        For Each parseComponent As ParseComponent In Me.ParseComponents
            Select Case parseComponent.ParseType
                Case MultipleOpsComponentTypeEnumeration.SymbolAddition
                    displayComponent = New DisplayComponent(parseComponent.ParseType,
                        MyGlobalVariables.AdditionSymbol)
                    displayComponent.IsOperator = True
                    Me.DisplayComponents.Add(displayComponent)

                Case MultipleOpsComponentTypeEnumeration.SymbolSubtraction
                    displayComponent = New DisplayComponent(parseComponent.ParseType,
                        MyGlobalVariables.SubtractionSymbol)
                    displayComponent.IsOperator = True
                    Me.DisplayComponents.Add(displayComponent)

                ' Division is shown in horizontal form regardless of MultiplicationFormat.
                Case MultipleOpsComponentTypeEnumeration.SymbolDivision
                    displayComponent = New DisplayComponent(parseComponent.ParseType,
                        MyMath.Utilities.GetHorizontalDivisionFormat)
                    displayComponent.IsOperator = True
                    Me.DisplayComponents.Add(displayComponent)

                Case MultipleOpsComponentTypeEnumeration.SymbolMultiply
                    displayComponent = New DisplayComponent(parseComponent.ParseType,
                        MyMath.Utilities.GetMultiplicationFormat(Me.MultiplicationFormat))
                    displayComponent.IsOperator = True
                    ' Hidden multiply operators keep that flag so an implied product can be drawn
                    ' without a visible sign.
                    displayComponent.IsHiddenOperator = parseComponent.IsHiddenOperator
                    If Me.MultiplicationFormat = 1 Then displayComponent.IsMultiplicationDotOperator = True
                    Me.DisplayComponents.Add(displayComponent)

                Case MultipleOpsComponentTypeEnumeration.Fraction
                    ' Fractions get the fraction-specific display type, which Refresh later casts
                    ' back to and sizes with two fonts.
                    displayComponent = New DisplayFractionComponent(parseComponent.ParseType,
                        parseComponent.MyFraction)
                    Me.DisplayComponents.Add(displayComponent)

                Case Else
                    displayComponent = New DisplayComponent(parseComponent.ParseType,
                        parseComponent.Value)
                    Me.DisplayComponents.Add(displayComponent)
            End Select
        Next

        ' The "=" is flagged as a symbol rather than an operator, which gives it the wider spacing
        ' in CalculateWidth.
        displayComponent = New DisplayComponent(MultipleOpsComponentTypeEnumeration.SymbolEquivalent,
                                                "=")
        displayComponent.IsSymbol = True
        Me.DisplayComponents.Add(displayComponent)

        ' The solution always comes last; RefreshKeyColor, Draw and the Acquire methods find it by
        ' its Solution display type.
        displayComponent = New DisplayFractionComponent(MultipleOpsComponentTypeEnumeration.Solution,
            Me.Solution)
        Me.DisplayComponents.Add(displayComponent)
    End Sub

    ''' <summary>
    ''' Evaluates m_parseValue as a decimal, then splits it into a whole part and a fractional
    ''' remainder for the Fraction. For 2.75 the whole part is 2 and 0.75 goes to
    ''' Decimal_to_Fraction; for -2.75 Truncate gives -2 and the remainder is -0.75, so the sign
    ''' stays on both parts.
    ''' </summary>
    Public Sub CalculateSolution()
        Dim myMathParser = New Bestcode.MathParser.MathParser()
        Dim errorMessage As String = String.Empty

        Dim myDecimal As Decimal
        Dim TempNumerator As Long
        Dim TempDenominator As Long
        Dim TempInteger As Long
        Dim TempDecimal As Decimal
        Dim myExpression As String

        Try
            'determine decimal separator        
            If myMathParser.CultureInfo.NumberFormat.NumberDecimalSeparator = "," Then
                'must replace , with . if using , as decimal separator
                m_parseValue = m_parseValue.Replace(",", ".")
            End If

            'convert the mathParser.Value from string to decimal
            myMathParser.Expression = m_parseValue
            ' The parser's result comes back as text and is converted with CDec, so an
            ' unconvertible or oversized result lands in the InvalidCastException or
            ' OverflowException handlers below.
            myDecimal = CDec(myMathParser.ValueAsString)

        Catch ex As Bestcode.MathParser.ParserException
            errorMessage = "Invalid Expression"

        Catch ex As OverflowException
            errorMessage = "Invalid Expression"

        Catch ex As InvalidCastException
            errorMessage = "Invalid Expression"

        End Try

        'if error set the solution to zero
        If errorMessage = "Invalid Expression" Then
            Me._solution = New Fraction(0, 0, 0)
        End If

        'convert the decimal to a whole number
        TempInteger = System.Convert.ToInt64(System.Math.Truncate(myDecimal))

        'get the decimal part
        TempDecimal = myDecimal - TempInteger
        myExpression = TempDecimal.ToString
        If myExpression.Length > 28 Then
            'not possible to convert a decimal to fraction when string length > 28
            'number is too large
        End If

        ' When the value is a whole number the remainder is zero, the conversion is skipped, and
        ' numerator and denominator keep their default 0, giving Fraction(0, 0, whole).
        If TempDecimal <> 0 Then
            'convert the decimal to a fraction
            MyMath.Utilities.Decimal_to_Fraction(TempDecimal,
                                                 TempNumerator,
                                                 TempDenominator,
                                                 0.000000000001D)
        End If

        ' Numerator and denominator come back through Decimal_to_Fraction's ByRef-style arguments,
        ' matched to within 0.000000000001.
        Me._solution = New Fraction(TempNumerator, TempDenominator, TempInteger)
    End Sub

    ''' <summary>
    ''' Fraction and solution components get both the full font and a second font at 70 percent of
    ''' its size, so a 20 pt font gives 14 pt for their parts; every other component uses only the
    ''' full font and the plain color.
    ''' </summary>
    Public Sub Refresh(myFont As Font, color As Color, keyColor As Color)
        'determine component font sizes based on operator size
        'size = operatorSize
        Dim size As Single = CSng(myFont.Size * 0.7)
        Dim myFont2 As New Font(myFont.FontFamily, size, myFont.Style)
        Dim displayFractionComponent As DisplayFractionComponent

        'set all expression font and color
        'set solution font and color
        For Each displayComponent As DisplayComponent In Me.DisplayComponents
            Select Case displayComponent.DisplayType
                Case MultipleOpsComponentTypeEnumeration.Fraction
                    displayFractionComponent = CType(displayComponent, DisplayFractionComponent)
                    displayFractionComponent.Refresh(myFont, myFont2, color, keyColor)

                Case MultipleOpsComponentTypeEnumeration.Solution
                    displayFractionComponent = CType(displayComponent, DisplayFractionComponent)
                    displayFractionComponent.Refresh(myFont, myFont2, color, keyColor)

                Case Else
                    displayComponent.Refresh(myFont, color)
            End Select
        Next
    End Sub

    ''' <summary>
    ''' Sums component widths plus fixed padding, with Select Case True taking the first matching
    ''' branch, so parentheses are tested before the symbol and operator flags. For fraction 40,
    ''' operator 12, fraction 40, "=" 10 and solution 40 the result is 40+20+40+20+40 = 160.
    ''' </summary>
    Public Function CalculateWidth() As Integer
        Dim width As Integer

        For Each displayComponent As DisplayComponent In Me.DisplayComponents
            Select Case True
                Case displayComponent.DisplayType = MultipleOpsComponentTypeEnumeration.LeftParenthesis
                    '4=2 for separator before left paren, 2 space character
                    width += displayComponent.Width + 4
                Case displayComponent.DisplayType = MultipleOpsComponentTypeEnumeration.RightParenthesis
                    '2 for 1 space character
                    width += displayComponent.Width + 2
                Case displayComponent.IsSymbol
                    '10=8+2 operator+2 input text boxes+2 spaces
                    width += displayComponent.Width + 10
                Case displayComponent.IsOperator
                    '8=6 (with 2 spaces before/ after) + 2 empty text box
                    width += displayComponent.Width + 8
                Case Else
                    'not sure at this time what else the default would be
                    width += displayComponent.Width
            End Select
        Next
        Return width
    End Function

    Public Function CalculateHeight() As Integer
        ' Reads the first display component, so SetDisplayValue must have run, which always
        ' appends at least the "=" and solution components.
        Return Me.DisplayComponents(0).Height
    End Function

    ''' <summary>
    ''' Places components left to right from the given start, adding gaps for the group enclosure
    ''' color. Starting at 10 with a 40-wide fraction then a 12-wide operator, the fraction sits at
    ''' 10, the operator at 10+40+3 = 53, and the next component at 53+12+5 = 70.
    ''' </summary>
    Public Sub SetLocationLeft(left As Integer)
        Dim displayLeft As Integer = left

        For Each displayComponent As DisplayComponent In Me.DisplayComponents
            Select Case True
                Case displayComponent.IsSymbol, displayComponent.IsOperator
                    displayLeft += 3 'groupEnclosure color needs space on both sides to draw
                    displayComponent.SetLocationLeft(displayLeft)
                    displayLeft += displayComponent.Width
                    displayLeft += 5 'spacer and groupEnclosure color space

                Case displayComponent.DisplayType = MultipleOpsComponentTypeEnumeration.LeftParenthesis
                    displayComponent.SetLocationLeft(displayLeft)
                    displayLeft += displayComponent.Width
                    displayLeft += 4 'groupEnclosure adjustment

                Case displayComponent.DisplayType = MultipleOpsComponentTypeEnumeration.RightParenthesis
                    displayComponent.SetLocationLeft(displayLeft)
                    displayLeft += 2 'groupEnclosure adjustment
                    displayLeft += displayComponent.Width

                Case Else
                    displayComponent.SetLocationLeft(displayLeft)
                    displayLeft += displayComponent.Width
            End Select
        Next
    End Sub

    Public Sub SetLocationTop(top As Integer)
        For Each displayComponent As DisplayComponent In Me.DisplayComponents
            displayComponent.SetLocationTop(top)
        Next
    End Sub

    Public Sub AdjustLocationLeft(leftAdjustment As Integer)
        For Each displayComponent As DisplayComponent In Me.DisplayComponents
            displayComponent.AdjustLocationLeft(leftAdjustment)
        Next
    End Sub

    Public Sub AdjustLocationTop(topAdjustment As Integer)
        For Each displayComponent As DisplayComponent In Me.DisplayComponents
            displayComponent.AdjustLocationTop(topAdjustment)
        Next
    End Sub

    ''' <summary>
    ''' Only the solution's color changes, so the key can be recolored without rebuilding or
    ''' refreshing the rest of the expression.
    ''' </summary>
    Public Sub RefreshKeyColor(keyColor As Color)
        For Each displayComponent As DisplayComponent In Me.DisplayComponents
            If displayComponent.DisplayType = MultipleOpsComponentTypeEnumeration.Solution Then
                displayComponent.Color = keyColor
            End If
        Next
    End Sub

    ''' <summary>
    ''' Returns 0 when no solution component exists yet, which happens before SetDisplayValue;
    ''' AcquireSolutionBottom and AcquireSolutionWidth fall back the same way.
    ''' </summary>
    Public Function AcquireSolutionLeft() As Integer
        For Each displayComponent As DisplayComponent In Me.DisplayComponents
            If displayComponent.DisplayType = MultipleOpsComponentTypeEnumeration.Solution Then
                Return displayComponent.Left
            End If
        Next
        Return 0    'default value
    End Function

    Public Function AcquireSolutionBottom() As Integer
        For Each displayComponent As DisplayComponent In Me.DisplayComponents
            If displayComponent.DisplayType = MultipleOpsComponentTypeEnumeration.Solution Then
                Return (displayComponent.Top + displayComponent.Height)
            End If
        Next
        Return 0    'default value
    End Function

    Public Function AcquireSolutionWidth() As Integer
        For Each displayComponent As DisplayComponent In Me.DisplayComponents
            If displayComponent.DisplayType = MultipleOpsComponentTypeEnumeration.Solution Then
                Return displayComponent.Width
            End If
        Next
        Return 0    'default value
    End Function

    Public Function Clone() As Object Implements ICloneable.Clone
        ' MemberwiseClone shares the collection references, so both collections are replaced with
        ' their own Clone results to keep the copy's lists apart from this instance's.
        Dim myClone As MultipleOperationsExpression = CType(Me.MemberwiseClone(), MultipleOperationsExpression)

        'clone collections
        myClone._parseComponents = CType(Me.ParseComponents.Clone, MyCollections.TCollection(Of ParseComponent))
        myClone._displayComponents = CType(Me.DisplayComponents.Clone, MyCollections.TCollection(Of DisplayComponent))

        Return myClone
    End Function

    Public Overloads Sub Draw(graphics As Graphics,
                                offsetLeft As Integer,
                                offsetTop As Integer,
                                zoom As Single,
                                myStringFormat As StringFormat,
                                drawKey As Boolean,
                                toPrinter As Boolean)
        For Each displayComponent As DisplayComponent In Me.DisplayComponents
            Select Case displayComponent.DisplayType
                ' Skipping the solution when drawKey is False lets the same expression render as a
                ' worksheet problem or as its answer key.
                Case MultipleOpsComponentTypeEnumeration.Solution
                    'don't draw solution in template pattern
                    'draw solution only if drawKey is true
                    If drawKey = True Then
                        displayComponent.Draw(graphics,
                                              offsetLeft, offsetTop, zoom, myStringFormat,
                                              drawKey, toPrinter)
                    End If
                Case Else
                    displayComponent.Draw(graphics,
                                          offsetLeft, offsetTop, zoom, myStringFormat,
                                          drawKey, toPrinter)
            End Select
        Next
    End Sub

    ''' <summary>
    ''' Writes an Expression element holding one ParseComponent per item with type and value
    ''' children, plus the fraction's own XML for fraction items; ReadXmlForMultipleOperations tells
    ''' the two shapes apart by that child count. Returns the same writer, and writes nothing when
    ''' it is Nothing.
    ''' </summary>
    Public Function WriteXmlForMultipleOperations(myWriter As XmlWriter) As XmlWriter
        If myWriter IsNot Nothing Then
            myWriter.WriteStartElement("Expression")
            For counter As Integer = 0 To (Me.ParseComponents.Count - 1)
                myWriter.WriteStartElement("ParseComponent")

                myWriter.WriteElementString("type", CStr(CInt(Me.ParseComponents(counter).ParseType)))
                Select Case Me.ParseComponents(counter).ParseType
                    Case MultipleOpsComponentTypeEnumeration.NumberDecimal
                        ' Decimal and fraction values are written with the invariant culture so a
                        ' file saved under a comma-decimal culture still reads back under another
                        ' culture.
                        myWriter.WriteElementString("value", CDec(Me.ParseComponents(counter).Value).ToString(System.Globalization.CultureInfo.InvariantCulture))
                    Case MultipleOpsComponentTypeEnumeration.NumberInteger
                        myWriter.WriteElementString("value", CInt(Me.ParseComponents(counter).Value).ToString(System.Globalization.CultureInfo.InvariantCulture))
                    Case MultipleOpsComponentTypeEnumeration.Fraction
                        myWriter.WriteElementString("value", CDec(Me.ParseComponents(counter).Value).ToString(System.Globalization.CultureInfo.InvariantCulture))
                        Me.ParseComponents(counter).MyFraction.WriteXml(myWriter)
                    Case Else
                        myWriter.WriteElementString("value", Me.ParseComponents(counter).Value)
                End Select
                myWriter.WriteEndElement()
            Next
            myWriter.WriteEndElement()
        End If

        Return myWriter
    End Function

    ''' <summary>
    ''' Appends to the current ParseComponents without clearing them first, then runs Process so
    ''' Solution is recomputed; display components are not rebuilt here.
    ''' </summary>
    Public Sub ReadXmlForMultipleOperations(myIterator As XPath.XPathNodeIterator)
        If myIterator IsNot Nothing Then
            myIterator.MoveNext()

            Dim parseComponentsIterator As XPath.XPathNodeIterator = myIterator.Current.SelectChildren(XPath.XPathNodeType.Element)
            If parseComponentsIterator.Count > 0 Then
                While parseComponentsIterator.MoveNext()
                    Dim iterator As XPath.XPathNodeIterator = parseComponentsIterator.Current.SelectChildren(XPath.XPathNodeType.Element)

                    ' A ParseComponent with two child elements is type plus value, one with three
                    ' also carries a fraction; any other count is skipped silently.
                    If iterator.Count = 2 Then
                        Dim parseComponent As New ParseComponent

                        'type
                        iterator = iterator.Current.SelectChildren(XPath.XPathNodeType.Element)
                        iterator.MoveNext()
                        ' The type element holds the enumeration's integer value as written by
                        ' WriteXmlForMultipleOperations.
                        parseComponent.ParseType = CType(CInt(iterator.Current.Value), MultipleOpsComponentTypeEnumeration)

                        'value
                        iterator.MoveNext()
                        Select Case parseComponent.ParseType
                            Case MultipleOpsComponentTypeEnumeration.NumberDecimal
                                ' Only decimal values are normalized through
                                ' DecimalStringToInvariantDecimal in the two-child case; every
                                ' other type keeps its stored text as is.
                                parseComponent.Value = CStr(MyMath.Utilities.DecimalStringToInvariantDecimal(iterator.Current.Value))
                            Case Else
                                parseComponent.Value = iterator.Current.Value
                        End Select
                        Me.ParseComponents.Add(parseComponent)

                    ElseIf iterator.Count = 3 Then
                        Dim parseComponent As New ParseComponent

                        'type
                        iterator = iterator.Current.SelectChildren(XPath.XPathNodeType.Element)
                        iterator.MoveNext()
                        parseComponent.ParseType = CType(CInt(iterator.Current.Value), MultipleOpsComponentTypeEnumeration)

                        'value
                        iterator.MoveNext()
                        ' In the three-child case the value is always treated as a decimal string,
                        ' matching how fraction values are written.
                        parseComponent.Value = CStr(MyMath.Utilities.DecimalStringToInvariantDecimal(iterator.Current.Value))

                        'fraction
                        iterator.MoveNext()
                        parseComponent.MyFraction = New Fraction()
                        ' ReadXml receives the iterator positioned on the fraction element, the
                        ' third child.
                        parseComponent.MyFraction.ReadXml(iterator)
                        Me.ParseComponents.Add(parseComponent)
                    End If
                End While

                'process ParseComponents to get the ParseValue
                'calculate solution with parse value
                Me.Process()
            End If
        End If
    End Sub

End Class
End Namespace
