' Turns a list of parsed algebra components into an evaluable expression, collects like terms into
' a variable coefficient plus a constant, and evaluates the expression to a number. It also
' searches small integers for other variable values that give the same result, then lays out and
' draws the expression with its answer. SetParseValue must run before CalculateSolution, which
' reads ParseValue, ParseTrial and VariableValue. Simplify must run before SetDisplayValue, which
' turns the m_ fields that Simplify fills into answer text. Both CalculateSolution and
' SetDisplayValue write Answer, so the later call decides its text. AddDisplayComponents splits
' the components into plain and brace-fraction ComponentGroups, which the sizing, positioning and
' drawing methods handle together with the answer group and answer line.
Imports System.Xml
Imports System.Xml.XPath
Imports System.Globalization
Imports ZallaLor.MathResourceStudio7.Components
Imports ZallaLor.MathResourceStudio7.MyMath

Namespace Algebra
Public Class SimplifyExpression
    Implements ICloneable
    Dim _pattern As String
    ''' <summary>
    ''' Evaluable form of the expression built by SetParseValue: '*' is inserted where factors are
    ''' written side by side, and each variable appears as its numeric value.
    ''' </summary>
    Dim _parseValue As String
    ''' <summary>
    ''' Same text as _parseValue except that each variable is written as 'x', so CalculateSolution
    ''' can substitute trial values for it.
    ''' </summary>
    Dim _parseTrial As String
    ''' <summary>
    ''' Ordered components of the expression; the parsing, term-collecting and display methods all
    ''' walk this list by index.
    ''' </summary>
    Dim _parseComponents As New MyCollections.TCollection(Of ParseComponent)
    ''' <summary>
    ''' Groups built by AddDisplayComponents and laid out left to right; AddDisplayComponents clears
    ''' and rebuilds this list on every call.
    ''' </summary>
    Dim _displayGroups As New MyCollections.TCollection(Of ComponentGroup)
    ''' <summary>
    ''' Holds the answer component made by SetDisplayValue; layout places it 10 units below the
    ''' tallest expression group.
    ''' </summary>
    Dim _answerGroup As New ComponentGroup
    ''' <summary>
    ''' Result of evaluating ParseValue in CalculateSolution; it is set to 0 whenever evaluation
    ''' fails.
    ''' </summary>
    Dim _solutionValue As Decimal
    Dim _solution As String
    ''' <summary>
    ''' Most decimal places kept in SolutionValue; extra places are rounded away from zero in
    ''' CalculateSolution.
    ''' </summary>
    Dim _maxDecimalPlaces As Integer
    Dim _answer As String
    ''' <summary>
    ''' Net coefficient of the variable after Simplify collects like terms; for a term with node
    ''' text '-n(nv-n)' and numbers 2, 3, 4 it ends as -6.
    ''' </summary>
    Dim m_variableValue As Integer
    ''' <summary>
    ''' Net constant after Simplify; for the same '-2(3x-4)' input it ends as 8.
    ''' </summary>
    Dim m_numericValue As Integer
    ''' <summary>
    ''' Sign that joins the constant to the variable part: Simplify sets "-" or "+", and
    ''' SetDisplayValue replaces it with the matching resource symbol.
    ''' </summary>
    Dim m_operation As String = String.Empty
    ''' <summary>
    ''' Line drawn under the answer group; its Y follows the answer group's bottom edge and its X
    ''' runs to the column's right edge.
    ''' </summary>
    Dim m_answerLine As New XLine
    ''' <summary>
    ''' SetLocationLeft places the groups only when this is 0 or 1.
    ''' </summary>
    Dim _variableSide As Integer
    Dim _variableLetter As String
    ''' <summary>
    ''' Numeric value of the variable, taken from the last Variable component in SetParseValue.
    ''' CalculateSolution lists it first and skips it in its trial search.
    ''' </summary>
    Dim _variableValue As Decimal
    ''' <summary>
    ''' Chooses the dot or the cross multiplication glyph in GetDisplayComponent; the dot is the
    ''' default.
    ''' </summary>
    Dim _dotForMultiplication As Boolean = True
    ''' <summary>
    ''' When True, AddComponents wraps a negative number that directly follows an operator symbol in
    ''' parentheses.
    ''' </summary>
    Dim _preventConsecutiveSymbols As Boolean

#Region " Properties "

    Public Property Pattern() As String
        Get
            Return _pattern
        End Get
        Set(ByVal Value As String)
            _pattern = Value
        End Set
    End Property

    Public Property ParseValue() As String
        Get
            Return _parseValue
        End Get
        Set(ByVal Value As String)
            _parseValue = Value
        End Set
    End Property

    Public Property ParseTrial() As String
        Get
            Return _parseTrial
        End Get
        Set(ByVal Value As String)
            _parseTrial = Value
        End Set
    End Property

    ''' <summary>
    ''' Returns the live list, so every method here sees any component added through this property.
    ''' </summary>
    Public ReadOnly Property ParseComponents() As MyCollections.TCollection(Of ParseComponent)
        Get
            Return (_parseComponents)
        End Get
    End Property

    Public ReadOnly Property DisplayGroups() As MyCollections.TCollection(Of ComponentGroup)
        Get
            Return (_displayGroups)
        End Get
    End Property

    Public Property AnswerGroup() As ComponentGroup
        Get
            Return (_answerGroup)
        End Get
        Set(ByVal Value As ComponentGroup)
            _answerGroup = Value
        End Set
    End Property

    Public Property SolutionValue() As Decimal
        Get
            Return _solutionValue
        End Get
        Set(ByVal Value As Decimal)
            _solutionValue = Value
        End Set
    End Property

    Public Property Solution() As String
        Get
            Return _solution
        End Get
        Set(ByVal Value As String)
            _solution = Value
        End Set
    End Property

    Public Property MaxDecimalPlaces() As Integer
        Get
            Return _maxDecimalPlaces
        End Get
        Set(ByVal Value As Integer)
            _maxDecimalPlaces = Value
        End Set
    End Property

    Public Property Answer() As String
        Get
            Return _answer
        End Get
        Set(ByVal Value As String)
            _answer = Value
        End Set
    End Property

    Public Property VariableSide() As Integer
        Get
            Return _variableSide
        End Get
        Set(ByVal Value As Integer)
            _variableSide = Value
        End Set
    End Property

    Public Property VariableLetter() As String
        Get
            Return _variableLetter
        End Get
        Set(ByVal Value As String)
            _variableLetter = Value
        End Set
    End Property

    Public Property VariableValue() As Decimal
        Get
            Return _variableValue
        End Get
        Set(ByVal Value As Decimal)
            _variableValue = Value
        End Set
    End Property

    Public Property DotForMultiplication() As Boolean
        Get
            Return _dotForMultiplication
        End Get
        Set(ByVal Value As Boolean)
            _dotForMultiplication = Value
        End Set
    End Property

    Public Property PreventConsecutiveSymbols() As Boolean
        Get
            Return _preventConsecutiveSymbols
        End Get
        Set(ByVal value As Boolean)
            _preventConsecutiveSymbols = value
        End Set
    End Property

#End Region

    ''' <summary>
    ''' Builds ParseValue and ParseTrial in one pass over ParseComponents, inserting '*' wherever
    ''' two factors sit side by side. For the components 3, variable 5, +, 2 the result is
    ''' ParseValue '3*5+2', ParseTrial '3*x+2' and VariableValue 5. The four flags remember what the
    ''' previous component was, because that decides whether the current one needs a leading '*'.
    ''' </summary>
    Public Sub SetParseValue()
        ParseValue = String.Empty
        ParseTrial = String.Empty
        ' Set only after a number or variable that was not itself joined with an inserted '*'; a
        ' value that gets the '*' clears it. So the flag is true after '3' in '3x', but false
        ' after the 'x'.
        Dim MultiplyTerm As Boolean
        Dim isRightParenthesis As Boolean
        Dim isRightBracket As Boolean
        Dim isRightCurlyBrace As Boolean
        Dim isExponent As Boolean
        For Each myComponent As ParseComponent In ParseComponents
            Select Case myComponent.ParseType
                ' The exponent's value follows '^' directly, and the flags record that the next
                ' variable must be joined with '*' (for example '2^2*x').
                Case AlgebraComponentTypeEnumeration.Exponent
                    ParseValue &= "^"
                    ParseValue &= myComponent.Value
                    ParseTrial &= "^"
                    ParseTrial &= myComponent.Value
                    isExponent = True
                    MultiplyTerm = False
                    isRightParenthesis = False
                    isRightBracket = False
                    isRightCurlyBrace = False
                ' A closing parenthesis marks that a following number, variable or '(' must be
                ' multiplied, as in ')(' becoming ')*('.
                Case AlgebraComponentTypeEnumeration.RightParenthesis
                    isRightParenthesis = True
                    isRightBracket = False
                    isRightCurlyBrace = False
                    isExponent = False
                    ParseValue &= "" & myComponent.Value
                    ParseTrial &= "" & myComponent.Value
                Case AlgebraComponentTypeEnumeration.RightBracket
                    isRightBracket = True
                    isRightParenthesis = False
                    isRightCurlyBrace = False
                    isExponent = False
                    ParseValue &= myComponent.Value
                    ParseTrial &= myComponent.Value
                Case AlgebraComponentTypeEnumeration.RightCurlyBrace
                    isRightCurlyBrace = True
                    isRightParenthesis = False
                    isRightBracket = False
                    isExponent = False
                    ParseValue &= myComponent.Value
                    ParseTrial &= myComponent.Value
                ' An opening parenthesis gets '*' only after a number, or after a closing
                ' delimiter of the same kind. A ']' followed by '(' gets none.
                Case AlgebraComponentTypeEnumeration.LeftParenthesis
                    If isRightParenthesis OrElse MultiplyTerm Then
                        ParseValue &= "*"
                        ParseValue &= myComponent.Value
                        ParseTrial &= "*"
                        ParseTrial &= myComponent.Value
                    Else
                        ParseValue &= myComponent.Value
                        ParseTrial &= myComponent.Value
                    End If
                    MultiplyTerm = False
                    isRightParenthesis = False
                    isRightBracket = False
                    isRightCurlyBrace = False
                    isExponent = False
                Case AlgebraComponentTypeEnumeration.LeftBracket
                    If isRightBracket OrElse MultiplyTerm Then
                        ParseValue &= "*"
                        ParseValue &= myComponent.Value
                        ParseTrial &= "*"
                        ParseTrial &= myComponent.Value
                    Else
                        ParseValue &= myComponent.Value
                        ParseTrial &= myComponent.Value
                    End If
                    MultiplyTerm = False
                    isRightParenthesis = False
                    isRightBracket = False
                    isRightCurlyBrace = False
                    isExponent = False
                Case AlgebraComponentTypeEnumeration.LeftCurlyBrace
                    If isRightCurlyBrace OrElse MultiplyTerm Then
                        ParseValue &= "*"
                        ParseValue &= myComponent.Value
                        ParseTrial &= "*"
                        ParseTrial &= myComponent.Value
                    Else
                        ParseValue &= myComponent.Value
                        ParseTrial &= myComponent.Value
                    End If
                    MultiplyTerm = False
                    isRightParenthesis = False
                    isRightBracket = False
                    isRightCurlyBrace = False
                    isExponent = False
                ' A number that follows a number, or any closing delimiter, is a new factor and is
                ' joined with '*'. Otherwise the number starts a factor and sets MultiplyTerm.
                Case AlgebraComponentTypeEnumeration.NumberInteger,
                        AlgebraComponentTypeEnumeration.NumberDecimal
                    If MultiplyTerm OrElse isRightParenthesis OrElse isRightBracket OrElse isRightCurlyBrace Then
                        ParseValue &= "*"
                        ParseTrial &= "*"
                        ' CDec requires Value to be numeric text; a non-numeric value throws
                        ' InvalidCastException here.
                        Dim myNumber As Decimal = CDec(myComponent.Value)
                        ParseValue &= myComponent.Value
                        ParseTrial &= myComponent.Value
                        MultiplyTerm = False
                    Else
                        Dim myNumber As Decimal = CDec(myComponent.Value)
                        ParseValue &= myComponent.Value
                        ParseTrial &= myComponent.Value
                        MultiplyTerm = True
                    End If
                    isRightParenthesis = False
                    isRightBracket = False
                    isRightCurlyBrace = False
                    isExponent = False
                ' A variable component's Value holds the variable's numeric value: ParseValue gets
                ' that number while ParseTrial gets 'x'. The same '*' rules apply as for numbers,
                ' and also after an exponent.
                Case AlgebraComponentTypeEnumeration.Variable
                    If isExponent Then
                        ParseValue &= "*"
                        ParseTrial &= "*"
                        Dim myNumber As Decimal = CDec(myComponent.Value)
                        ParseValue &= myComponent.Value
                        ParseTrial &= "x"
                        MultiplyTerm = False
                    ElseIf MultiplyTerm OrElse isRightParenthesis OrElse isRightBracket OrElse isRightCurlyBrace Then
                        ParseValue &= "*"
                        ParseTrial &= "*"
                        Dim myNumber As Decimal = CDec(myComponent.Value)
                        ParseValue &= myComponent.Value
                        ParseTrial &= "x"
                        MultiplyTerm = False
                    Else
                        Dim myNumber As Decimal = CDec(myComponent.Value)
                        ParseValue &= myComponent.Value
                        ParseTrial &= "x"
                        MultiplyTerm = True
                    End If
                    ' Each variable overwrites this, so the last Variable component decides
                    ' VariableValue.
                    VariableValue = CDec(myComponent.Value)
                    isRightParenthesis = False
                    isRightBracket = False
                    isRightCurlyBrace = False
                    isExponent = False
                ' Operators and any other component are copied through unchanged and reset every
                ' flag, so no '*' is inserted after them.
                Case Else
                    ParseValue &= myComponent.Value
                    ParseTrial &= myComponent.Value
                    MultiplyTerm = False
                    isRightParenthesis = False
                    isRightBracket = False
                    isRightCurlyBrace = False
                    isExponent = False
            End Select
        Next myComponent
    End Sub

    ''' <summary>
    ''' Collects like terms without evaluating anything. IdentifyTerms splits the components into
    ''' signed terms. Parenthesised terms are expanded and multiplied out, and the remaining terms
    ''' are copied. The variable terms are then summed into m_variableValue and the constant terms
    ''' into m_numericValue. The tree node texts are built from pattern characters in which 'v'
    ''' marks the variable and 'n' a number. For '-n(nv-n)' with numbers 2, 3, 4, the combined terms
    ''' are 'nv' named -6 and '-n' named -8, giving -6 and 8.
    ''' </summary>
    Public Sub Simplify()
        Dim myPattern As String = Pattern
        Dim myParseValue As String = ParseValue
        Dim displayTreeView As New TreeView
        Dim newTreeNode As TreeNode
        Dim termsTreeNode As TreeNode = IdentifyTerms()
        Dim expandedTermsTreeNode As TreeNode
        Dim combinedTermsTreeNode As TreeNode
        ' A term containing '(' is replaced by the terms of its multiplied-out contents; other
        ' terms are cloned as they are.
        For Each termTreeNode As TreeNode In termsTreeNode.Nodes
            If termTreeNode.Text.Contains("(") Then
                expandedTermsTreeNode = GetExpandedParentheticalTerms(termTreeNode)
                combinedTermsTreeNode = GetCombinedParentheticalTerms(expandedTermsTreeNode)
                For Each newNode As TreeNode In combinedTermsTreeNode.Nodes
                    newTreeNode = CType(newNode.Clone(), TreeNode)
                    displayTreeView.Nodes.Add(newTreeNode)
                Next newNode
            Else
                newTreeNode = CType(termTreeNode.Clone(), TreeNode)
                displayTreeView.Nodes.Add(newTreeNode)
            End If
        Next termTreeNode
        ' Variable terms are copied first, then terms ending in a number, so the later sums see
        ' the terms in that order.
        Dim sortedTreeView As New TreeView
        Dim myNewTreeNode As New TreeNode
        For Each displayNode As TreeNode In displayTreeView.Nodes
            myNewTreeNode = New TreeNode
            If displayNode.Text.Contains("v") Then
                myNewTreeNode = CType(displayNode.Clone(), TreeNode)
                sortedTreeView.Nodes.Add(myNewTreeNode)
            End If
        Next displayNode
        For Each displayNode As TreeNode In displayTreeView.Nodes
            myNewTreeNode = New TreeNode
            If displayNode.Text.EndsWith("n") Then
                myNewTreeNode = CType(displayNode.Clone(), TreeNode)
                sortedTreeView.Nodes.Add(myNewTreeNode)
            End If
        Next displayNode
        Dim variableSum As Integer
        Dim numericValue As Integer
        For Each myNode As TreeNode In sortedTreeView.Nodes
            ' A term with a coefficient ('n*v' or 'nv') adds or subtracts that number by its sign.
            ' A bare variable counts as 1. An unsigned 'nv' from expansion already carries its
            ' sign inside the number, so it is added.
            If myNode.Text.Contains("v") Then
                If myNode.Text.Contains("n*v") OrElse myNode.Text.Contains("nv") Then
                    If myNode.Text.Contains("+") Then
                        variableSum += GetNumericValue(myNode)
                    ElseIf myNode.Text.Contains("-") Then
                        variableSum -= GetNumericValue(myNode)
                    Else
                        variableSum += GetNumericValue(myNode)
                    End If
                Else
                    If myNode.Text.Contains("+") Then
                        variableSum += 1
                    ElseIf myNode.Text.Contains("-") Then
                        variableSum -= 1
                    End If
                End If
            End If
        Next myNode
        ' Only number terms without the variable feed the constant. The sign in the text picks add
        ' or subtract, so a '-n' named -8 adds 8.
        For Each myNode As TreeNode In sortedTreeView.Nodes
            If myNode.Text.Contains("n") AndAlso Not myNode.Text.Contains("v") Then
                If myNode.Text.Contains("+") Then
                    numericValue += GetNumericValue(myNode)
                ElseIf myNode.Text.Contains("-") Then
                    numericValue -= GetNumericValue(myNode)
                End If
            End If
        Next myNode
        m_variableValue = variableSum
        m_numericValue = numericValue
        ' The constant's sign becomes the joining operator that SetDisplayValue shows between the
        ' variable part and the constant.
        If MyMath.Utilities.IsNegative(m_numericValue) Then
            m_operation = "-"
        Else
            m_operation = "+"
        End If
    End Sub

    ''' <summary>
    ''' Groups ParseComponents into terms, with one child node per term. Each term node's text
    ''' concatenates its components' PatternValue, and each component node keeps Value in Name and
    ''' the ParseType in Tag. A new term starts at every '+' or '-' outside parentheses and ends at
    ''' ')'. Everything between parentheses stays in one term, so 'n(nv-n)' becomes a single term.
    ''' </summary>
    Private Function IdentifyTerms() As TreeNode
        Dim superTermsTreeNode As New TreeNode
        Dim termsTreeNode As New TreeNode
        Dim myNewTreeNode As TreeNode
        Dim parenthesesIndicator As Boolean
        Dim myPattern As String = Pattern
        Dim myParseValue As String = ParseValue
        ' An unsigned first term gets a leading '+' node. This keeps every top-level term signed,
        ' and it puts a parenthesis multiplier at positions 0 and 1, which
        ' GetExpandedParentheticalTerms relies on.
        If ParseComponents.Count > 0 Then
            Select Case ParseComponents.Item(0).ParseType
                Case AlgebraComponentTypeEnumeration.SymbolAddition,
                        AlgebraComponentTypeEnumeration.SymbolSubtraction
                    'do nothing
                Case Else
                    myNewTreeNode = New TreeNode
                    myNewTreeNode.Name = "+"
                    myNewTreeNode.Text = "+"
                    myNewTreeNode.Tag = AlgebraComponentTypeEnumeration.SymbolAddition
                    termsTreeNode.Text += myNewTreeNode.Text
                    termsTreeNode.Nodes.Add(myNewTreeNode)
            End Select
        End If
        For columnIndex As Integer = 0 To ParseComponents.Count - 1
            Select Case ParseComponents.Item(columnIndex).ParseType
                Case AlgebraComponentTypeEnumeration.LeftParenthesis
                    myNewTreeNode = New TreeNode
                    myNewTreeNode.Name = ParseComponents.Item(columnIndex).Value
                    myNewTreeNode.Text = ParseComponents.Item(columnIndex).PatternValue
                    myNewTreeNode.Tag = ParseComponents.Item(columnIndex).ParseType
                    termsTreeNode.Text += myNewTreeNode.Text
                    termsTreeNode.Nodes.Add(myNewTreeNode)
                    parenthesesIndicator = True
                ' A closing parenthesis always ends the current term, even when more factors
                ' follow.
                Case AlgebraComponentTypeEnumeration.RightParenthesis
                    myNewTreeNode = New TreeNode
                    myNewTreeNode.Name = ParseComponents.Item(columnIndex).Value
                    myNewTreeNode.Text = ParseComponents.Item(columnIndex).PatternValue
                    myNewTreeNode.Tag = ParseComponents.Item(columnIndex).ParseType
                    termsTreeNode.Text += myNewTreeNode.Text
                    termsTreeNode.Nodes.Add(myNewTreeNode)
                    superTermsTreeNode.Text += termsTreeNode.Text
                    superTermsTreeNode.Nodes.Add(termsTreeNode)
                    termsTreeNode = New TreeNode
                    parenthesesIndicator = False
                Case AlgebraComponentTypeEnumeration.SymbolAddition,
                        AlgebraComponentTypeEnumeration.SymbolSubtraction
                    ' Inside parentheses a sign does not split the term; outside, it closes the
                    ' previous term and opens a new one.
                    If columnIndex > 0 Then
                        If Not parenthesesIndicator Then
                            superTermsTreeNode.Text += termsTreeNode.Text
                            superTermsTreeNode.Nodes.Add(termsTreeNode)
                            termsTreeNode = New TreeNode
                        End If
                    End If
                    myNewTreeNode = New TreeNode
                    myNewTreeNode.Name = ParseComponents.Item(columnIndex).Value
                    myNewTreeNode.Text = ParseComponents.Item(columnIndex).PatternValue
                    myNewTreeNode.Tag = ParseComponents.Item(columnIndex).ParseType
                    termsTreeNode.Text += myNewTreeNode.Text
                    termsTreeNode.Nodes.Add(myNewTreeNode)
                Case Else
                    myNewTreeNode = New TreeNode
                    myNewTreeNode.Name = ParseComponents.Item(columnIndex).Value
                    myNewTreeNode.Text = ParseComponents.Item(columnIndex).PatternValue
                    myNewTreeNode.Tag = ParseComponents.Item(columnIndex).ParseType
                    termsTreeNode.Text += myNewTreeNode.Text
                    termsTreeNode.Nodes.Add(myNewTreeNode)
                    ' The last component closes the final term. A term that ends with ')' was
                    ' already closed above.
                    If columnIndex = ParseComponents.Count - 1 Then
                        superTermsTreeNode.Text += termsTreeNode.Text
                        superTermsTreeNode.Nodes.Add(termsTreeNode)
                    End If
            End Select
        Next
        Return superTermsTreeNode
    End Function

    ''' <summary>
    ''' Splits one parenthesised term into a multiplier term named 'parentheticalMultiplier' and the
    ''' signed terms inside the parentheses. Character positions in the term text are used as child
    ''' node indexes, which holds only while every child's text is one character long. For
    ''' '-n(nv-n)' the results are '-n' (multiplier), 'nv' and '-n'.
    ''' </summary>
    Private Function GetExpandedParentheticalTerms(myNode As TreeNode) As TreeNode
        Dim superTermsTreeNode As New TreeNode
        Dim termsTreeNode As New TreeNode
        Dim basePosition, topPosition, bottomPosition As Integer
        Dim includeSign As Boolean
        Dim dataTreeNode As TreeNode
        ' A multiplier exists only when '(' is at position 2 or later, meaning a sign and a number
        ' come before it; otherwise no multiplier term is made.
        If myNode.Text.IndexOf("(") > 1 Then
            bottomPosition = myNode.Text.IndexOf("(") - 1
            topPosition = bottomPosition
            For columnIndex As Integer = 0 To topPosition
                dataTreeNode = CType(myNode.Nodes(columnIndex).Clone(), TreeNode)
                termsTreeNode.Text += dataTreeNode.Text
                termsTreeNode.Name = "parentheticalMultiplier"
                termsTreeNode.Nodes.Add(dataTreeNode)
                If columnIndex = bottomPosition Then
                    superTermsTreeNode.Nodes.Add(termsTreeNode)
                End If
            Next
        End If
        ' includeSign stays True until the first non-sign inside the parentheses. A leading sign
        ' therefore starts the first inner term instead of closing an empty one.
        includeSign = True
        termsTreeNode = New TreeNode
        ' The scan covers only the nodes between '(' and ')'; the delimiters themselves are left
        ' out.
        basePosition = myNode.Text.IndexOf("(") + 1
        bottomPosition = myNode.Text.IndexOf(")") - 1
        For columnIndex As Integer = basePosition To bottomPosition
            Select Case myNode.Nodes(columnIndex).Text
                Case "+", "-"
                    If Not includeSign Then
                        superTermsTreeNode.Text += termsTreeNode.Text
                        superTermsTreeNode.Nodes.Add(termsTreeNode)
                        termsTreeNode = New TreeNode
                    End If
                    dataTreeNode = CType(myNode.Nodes(columnIndex).Clone(), TreeNode)
                    ' The sign replaces the text of the new term, so each inner term's text begins
                    ' with its sign.
                    termsTreeNode.Text = dataTreeNode.Text
                    termsTreeNode.Nodes.Add(dataTreeNode)
                Case Else
                    includeSign = False
                    dataTreeNode = CType(myNode.Nodes(columnIndex).Clone(), TreeNode)
                    termsTreeNode.Text += dataTreeNode.Text
                    termsTreeNode.Nodes.Add(dataTreeNode)
                    ' The component just before ')' closes the last inner term.
                    If columnIndex = bottomPosition Then
                        superTermsTreeNode.Text += termsTreeNode.Text
                        superTermsTreeNode.Nodes.Add(termsTreeNode)
                    End If
            End Select
        Next
        Return superTermsTreeNode
    End Function

    ''' <summary>
    ''' Multiplies each inner term by the multiplier taken from the 'parentheticalMultiplier' term
    ''' and returns new terms. A coefficient-and-variable term becomes an unsigned 'nv' whose number
    ''' node carries the signed product, and a number term becomes '+n' or '-n' holding the product.
    ''' For multiplier -2: 'nv' with 3 gives 'nv' named -6, and '-n' with 4 gives '-n' named -8.
    ''' </summary>
    Private Function GetCombinedParentheticalTerms(parentheticalTermsNode As TreeNode) As TreeNode
        ' Stays 0 until a multiplier term is seen, so inner terms processed before one are
        ' multiplied by 0.
        Dim multiplier As Integer
        Dim termsTreeNode As New TreeNode
        Dim myNewTreeNode As TreeNode
        Dim dataTreeNode As TreeNode
        Dim operation As String = String.Empty
        For Each innerNode As TreeNode In parentheticalTermsNode.Nodes
            ' Only '+n' and '-n' multipliers are recognised; for '-n' the number is made negative
            ' so the products carry the sign.
            If innerNode.Name = "parentheticalMultiplier" Then
                Select Case innerNode.Text
                    Case "+n"
                        multiplier = CType(innerNode.Nodes(1).Name, Integer)
                        operation = "+"
                    Case "-n"
                        multiplier = CType(innerNode.Nodes(1).Name, Integer)
                        multiplier = Utilities.ChangePositiveToNegative(multiplier)
                        operation = "-"
                End Select
                Continue For
            End If
            Dim variableAndMultiplier As Integer
            Dim value1 As Integer
            Select Case innerNode.Text
                ' For '-nv' the coefficient is the second node and is negated; for 'nv' it is the
                ' first node. A failed parse leaves value1 at 0.
                Case "nv", "-nv"
                    If innerNode.Text.StartsWith("-") Then
                        Integer.TryParse(innerNode.Nodes(1).Name, value1)
                        value1 = Utilities.ChangePositiveToNegative(value1)
                    Else
                        Integer.TryParse(innerNode.Nodes(0).Name, value1)
                    End If
                    variableAndMultiplier = multiplier * value1
                    myNewTreeNode = New TreeNode
                    dataTreeNode = New TreeNode
                    dataTreeNode.Name = CType(variableAndMultiplier, String)
                    dataTreeNode.Text = "n"
                    ' Tags here are strings, while IdentifyTerms stores enum values;
                    ' GetNumericValue compares Tag.ToString, which matches both forms.
                    dataTreeNode.Tag = "NumberInteger"
                    myNewTreeNode.Text += dataTreeNode.Text
                    myNewTreeNode.Nodes.Add(dataTreeNode)
                    dataTreeNode = New TreeNode
                    dataTreeNode.Name = "v"
                    dataTreeNode.Text = "v"
                    dataTreeNode.Tag = "Variable"
                    myNewTreeNode.Text += dataTreeNode.Text
                    myNewTreeNode.Nodes.Add(dataTreeNode)
                    termsTreeNode.Text += myNewTreeNode.Text
                    termsTreeNode.Nodes.Add(myNewTreeNode)
                ' The term's own sign is kept as its first node, and the product keeps the
                ' multiplier's sign. Simplify then subtracts a negative product under '-', so '-n'
                ' named -8 adds 8.
                Case "+n", "-n"
                    If Integer.TryParse(innerNode.Nodes(1).Name, value1) Then
                        operation = innerNode.Nodes(0).Text
                        variableAndMultiplier = multiplier * value1
                        myNewTreeNode = New TreeNode
                        dataTreeNode = New TreeNode
                        dataTreeNode.Name = operation
                        dataTreeNode.Text = operation
                        dataTreeNode.Tag = "Operation"
                        myNewTreeNode.Text += dataTreeNode.Text
                        myNewTreeNode.Nodes.Add(dataTreeNode)
                        dataTreeNode = New TreeNode
                        dataTreeNode.Name = CType(variableAndMultiplier, String)
                        dataTreeNode.Text = "n"
                        dataTreeNode.Tag = "NumberInteger"
                        myNewTreeNode.Text += dataTreeNode.Text
                        myNewTreeNode.Nodes.Add(dataTreeNode)
                        termsTreeNode.Text += myNewTreeNode.Text
                        termsTreeNode.Nodes.Add(myNewTreeNode)
                    End If
            End Select
        Next innerNode
        Return termsTreeNode
    End Function

    ''' <summary>
    ''' Returns the number held in the Name of the term's node tagged NumberInteger, or 0 when there
    ''' is none. If several nodes match, the last one wins. A NumberDecimal node is not read.
    ''' </summary>
    Private Function GetNumericValue(myNode As TreeNode) As Integer
        Dim number As Integer
        For Each variableNode As TreeNode In myNode.Nodes
            If variableNode.Tag.ToString = "NumberInteger" Then
                Integer.TryParse(variableNode.Name, number)
            End If
        Next variableNode
        Return number
    End Function

    ''' <summary>
    ''' Evaluates ParseValue with the math parser and stores the number in SolutionValue. It then
    ''' tries every integer from -199 to 200 as the variable in ParseTrial and lists those that give
    ''' the same value. Answer gets the stored variable value first, then the matches joined with '
    ''' or '. On a parse, overflow or cast failure it sets Solution to 'Invalid Expression' and
    ''' SolutionValue to 0, and returns False. Example: ParseTrial 'x^2' with VariableValue 3 and
    ''' value 9 gives Answer '3 or -3'.
    ''' </summary>
    Public Function CalculateSolution() As Boolean
        Dim myParser As New Bestcode.MathParser.MathParser
        Dim myParseTrial As String = ParseTrial
        Dim equationValue As String
        Dim answerAsDecimal As Decimal
        Dim myValue As Decimal
        Try
            ' When the parser's culture uses a comma as decimal separator, commas become dots.
            ' This rewrites ParseValue itself, not a copy.
            If myParser.CultureInfo.NumberFormat.NumberDecimalSeparator = "," Then
                ParseValue = ParseValue.Replace(",", ".")
            End If
            myParser.Expression = ParseValue
            equationValue = myParser.ValueAsString
            ' The parser's text result must parse as a Decimal; anything else counts as an invalid
            ' expression.
            If Not Decimal.TryParse(equationValue, answerAsDecimal) Then
                Solution = "Invalid Expression"
                SolutionValue = 0
                Return False
            Else
                SolutionValue = answerAsDecimal
            End If
        Catch pEx As Bestcode.MathParser.ParserException
            Solution = "Invalid Expression"
            SolutionValue = 0
            Return False
        Catch ex As OverflowException
            Solution = "Invalid Expression"
            SolutionValue = 0
            Return False
        Catch ex2 As InvalidCastException
            Solution = "Invalid Expression"
            SolutionValue = 0
            Return False
        End Try
        Dim newValue As String = String.Empty
        Dim variables As New ArrayList
        variables.Add(VariableValue)
        For unknownValue As Integer = -199 To 200
            ' The known value is already first in the list, so it is not tested again.
            If unknownValue = _variableValue Then
                Continue For
            End If
            ' A negative trial value is parenthesised so that '3*x' becomes '3*(-4)', not '3*-4'.
            If unknownValue < 0 Then
                newValue = myParseTrial.Replace("x", "(" & unknownValue & ")")
            Else
                newValue = myParseTrial.Replace("x", CStr(unknownValue))
            End If
            If myParser.CultureInfo.NumberFormat.NumberDecimalSeparator = "," Then
                newValue = newValue.Replace(",", ".")
            End If
            myParser.Expression = newValue
            ' A trial that fails to parse or overflows is skipped, not treated as a failure of the
            ' whole method.
            Try
                myValue = CDec(myParser.ValueAsDouble)
            Catch pEx As Bestcode.MathParser.ParserException
                Continue For
            Catch ex As OverflowException
                Continue For
            End Try
            If myValue = SolutionValue Then
                variables.Add(unknownValue)
                ' The search stops once the list holds four values: the known value plus three
                ' matches.
                If variables.Count > 3 Then
                    Exit For
                End If
            End If
        Next unknownValue
        Answer = String.Empty
        For itemIndex As Integer = 0 To variables.Count - 1
            If itemIndex = variables.Count - 1 Then
                Answer &= variables.Item(itemIndex).ToString
            Else
                Answer &= variables.Item(itemIndex).ToString & " or "
            End If
        Next itemIndex
        ' With four values the list was cut short, so ' or...' marks that more may exist.
        If variables.Count > 3 Then
            Answer &= " or..."
        End If
        ' Rounding happens only after the trial comparisons, so they use the unrounded value. With
        ' MaxDecimalPlaces 2, 2.34567 becomes 2.35.
        If Utilities.GetNumberOfDecimalPlaces(SolutionValue) > MaxDecimalPlaces Then
            SolutionValue = Math.Round(SolutionValue, MaxDecimalPlaces, MidpointRounding.AwayFromZero)
        End If
        ' Rounding a whole value to zero places also drops a Decimal's stored trailing zeros, so
        ' 4.00 is shown as 4.
        If Not Utilities.IsFractional(SolutionValue) Then
            SolutionValue = Decimal.Round(SolutionValue, 0)
        End If
        Solution = Utilities.NumberToCurrentCultureFormat(SolutionValue)
        Return True
    End Function

    ''' <summary>
    ''' Builds the answer text from Simplify's results, such as '-6x + 8', and makes it the single
    ''' component of a new AnswerGroup. It first rebuilds DisplayGroups through
    ''' AddDisplayComponents. m_variableValue, m_numericValue and m_operation are changed in place,
    ''' so a second call without a new Simplify sees the already-converted values.
    ''' </summary>
    Public Sub SetDisplayValue()
        AnswerGroup = New ComponentGroup
        AddDisplayComponents()
        Dim variableText As String = String.Empty
        Dim numericValue As String = String.Empty
        Dim myAnswer As String = String.Empty
        ' A coefficient of 1 or -1 shows only the letter, with its sign for -1. A coefficient of 0
        ' shows no variable part. Other coefficients show the absolute number after a resource
        ' minus symbol when negative.
        Select Case m_variableValue
            Case 0
            Case 1
                variableText = VariableLetter
            Case -1
                variableText = My.Resources.SymbolSubtraction & VariableLetter
            Case Else
                If Utilities.IsNegative(m_variableValue) Then
                    m_variableValue = Utilities.ChangeNegativeToPositive(m_variableValue)
                    variableText = My.Resources.SymbolSubtraction & m_variableValue & VariableLetter
                Else
                    variableText = m_variableValue & VariableLetter
                End If
        End Select
        If Not m_numericValue = 0 Then
            ' Without a variable part, the constant is shown alone through CStr, keeping its own
            ' '-' character.
            If m_variableValue = 0 Then
                numericValue = CStr(m_numericValue)
            Else
                ' Under a '-' operator the constant's magnitude is shown, so -8 appears as ' - 8'
                ' and not as ' - -8'.
                If Utilities.IsNegative(m_numericValue) AndAlso m_operation = "-" Then
                    m_numericValue = Utilities.ChangeNegativeToPositive(m_numericValue)
                End If
                If m_operation = "-" Then
                    m_operation = My.Resources.SymbolSubtraction
                ElseIf m_operation = "+" Then
                    m_operation = My.Resources.SymbolAddition
                End If
                numericValue = " " & m_operation & " " & m_numericValue
            End If
        End If
        ' When both parts are zero, the answer is '0' rather than empty text.
        If m_numericValue = 0 AndAlso m_variableValue = 0 Then
            myAnswer = "0"
        Else
            myAnswer = variableText & numericValue
        End If
        Answer = myAnswer
        Dim answerComponent As New DisplayComponent(AlgebraComponentTypeEnumeration.Answer, myAnswer)
        AnswerGroup.NonFractionalComponents.Add(answerComponent)
    End Sub

    ''' <summary>
    ''' Rebuilds DisplayGroups from ParseComponents. A division counts as a fraction only when it
    ''' directly follows '}'. If any such division exists, each one is turned into groups by
    ''' ProcessFractionalComponents. Otherwise all components go into one plain group. A division
    ''' that does not follow '}' adds no groups of its own when fractions are present.
    ''' </summary>
    Public Sub AddDisplayComponents()
        Dim dividersIndices() As Integer = Nothing
        Dim indexCounter As Integer
        Dim dividerIndex As Integer
        Dim dividerFound As Boolean
        Dim fractionalDivision As Boolean
        DisplayGroups.Clear()
        For parseIndex As Integer = 0 To ParseComponents.Count - 1
            If ParseComponents(parseIndex).ParseType = AlgebraComponentTypeEnumeration.SymbolDivision Then
                dividerFound = True
                ' The array grows by one per division found and stays Nothing when there is none,
                ' which is why dividerFound guards its use.
                ReDim Preserve dividersIndices(indexCounter)
                dividersIndices(indexCounter) = parseIndex
                indexCounter += 1
            End If
        Next parseIndex
        If dividerFound Then
            For i As Integer = 0 To dividersIndices.Length - 1
                dividerIndex = dividersIndices(i)
                If dividerIndex > 0 Then
                    If ParseComponents(dividerIndex - 1).ParseType = AlgebraComponentTypeEnumeration.RightCurlyBrace Then
                        fractionalDivision = True
                        Exit For
                    End If
                End If
            Next i
        End If
        If fractionalDivision Then
            For dividerCounter As Integer = 0 To dividersIndices.Length - 1
                dividerIndex = dividersIndices(dividerCounter)
                If dividerIndex > 0 Then
                    If ParseComponents(dividerIndex - 1).ParseType = AlgebraComponentTypeEnumeration.RightCurlyBrace Then
                        ProcessFractionalComponents(dividerIndex)
                    End If
                End If
            Next dividerCounter
        Else
            ProcessNonFractionalComponents()
        End If
    End Sub

    ''' <summary>
    ''' Puts every component into the non-fractional part of one group.
    ''' </summary>
    Private Sub ProcessNonFractionalComponents()
        Dim myGroup As New ComponentGroup
        AddComponents(0, ParseComponents.Count - 1, myGroup.NonFractionalComponents)
        DisplayGroups.Add(myGroup)
    End Sub

    ''' <summary>
    ''' Builds up to three groups around the brace fraction whose division is at divisionIndex.
    ''' These are the plain components before its numerator, the fraction itself, and, for the last
    ''' fraction only, the components after it. For 3, +, {, 1, }, /, {, 2, } with divisionIndex 5,
    ''' the groups are the components 0–1, then a fraction with numerator 3–3 and denominator 7–7,
    ''' and no trailing group.
    ''' </summary>
    Private Sub ProcessFractionalComponents(divisionIndex As Integer)
        Dim numeratorStartIndex, numeratorEndIndex, denominatorStartIndex, denominatorEndIndex As Integer
        Dim nonFractionalStartIndex As Integer
        Dim afterFraction As Boolean
        Dim isLastFraction As Boolean = True
        ' The scan before the division keeps the last braced group as the numerator. Doubled
        ' braces are stepped over, so the innermost content is used.
        For parseIndex As Integer = 0 To divisionIndex - 1
            Select Case ParseComponents(parseIndex).ParseType
                Case AlgebraComponentTypeEnumeration.LeftCurlyBrace
                    If ParseComponents.Count - 1 >= parseIndex + 1 Then
                        If ParseComponents(parseIndex + 1).ParseType = AlgebraComponentTypeEnumeration.LeftCurlyBrace Then
                            'do nothing
                        Else
                            numeratorStartIndex = parseIndex + 1
                        End If
                    Else
                        numeratorStartIndex = parseIndex + 1
                    End If
                Case AlgebraComponentTypeEnumeration.RightCurlyBrace
                    If parseIndex > 0 Then
                        If ParseComponents(parseIndex - 1).ParseType = AlgebraComponentTypeEnumeration.RightCurlyBrace Then
                            'do nothing
                        Else
                            numeratorEndIndex = parseIndex - 1
                            ' A '}' seen after an earlier fraction's division closes that
                            ' fraction's denominator. This fraction's leading plain run therefore
                            ' starts just after that brace.
                            If afterFraction Then nonFractionalStartIndex = parseIndex + 1 : afterFraction = False
                        End If
                    Else
                        numeratorEndIndex = parseIndex - 1
                        Exit For
                    End If
                Case AlgebraComponentTypeEnumeration.SymbolDivision
                    If parseIndex > 0 AndAlso ParseComponents(parseIndex - 1).ParseType = AlgebraComponentTypeEnumeration.RightCurlyBrace Then afterFraction = True
            End Select
        Next parseIndex
        ' After the division, the first braced group is the denominator, and the scan stops at its
        ' closing brace.
        For parseIndex As Integer = divisionIndex + 1 To ParseComponents.Count - 1
            Select Case ParseComponents(parseIndex).ParseType
                Case AlgebraComponentTypeEnumeration.LeftCurlyBrace
                    If ParseComponents.Count - 1 >= parseIndex + 1 Then
                        If ParseComponents(parseIndex + 1).ParseType = AlgebraComponentTypeEnumeration.LeftCurlyBrace Then
                            'do nothing
                        Else
                            denominatorStartIndex = parseIndex + 1
                        End If
                    Else
                        denominatorStartIndex = parseIndex + 1
                    End If
                Case AlgebraComponentTypeEnumeration.RightCurlyBrace
                    If parseIndex > 0 Then
                        If ParseComponents(parseIndex - 1).ParseType = AlgebraComponentTypeEnumeration.RightCurlyBrace Then
                            'do nothing
                        Else
                            denominatorEndIndex = parseIndex - 1
                            Exit For
                        End If
                    Else
                        denominatorEndIndex = parseIndex - 1
                        Exit For
                    End If
            End Select
        Next parseIndex
        ' Starts past the denominator's closing brace. Any later division that follows '}' means
        ' another fraction will take the trailing components.
        For parseIndex As Integer = denominatorEndIndex + 2 To ParseComponents.Count - 1
            If ParseComponents(parseIndex).ParseType = AlgebraComponentTypeEnumeration.SymbolDivision AndAlso ParseComponents(parseIndex - 1).ParseType = AlgebraComponentTypeEnumeration.RightCurlyBrace Then isLastFraction = False
        Next parseIndex
        ' numeratorStartIndex - 1 is the opening brace, so the plain run ends one index before it.
        ' The run is added only when it is not empty.
        If numeratorStartIndex - 2 >= nonFractionalStartIndex Then
            Dim whole_startIndex As Integer = nonFractionalStartIndex
            Dim whole_endIndex As Integer = numeratorStartIndex - 2
            Dim nonFractionalGroup As New ComponentGroup
            AddComponents(whole_startIndex, whole_endIndex, nonFractionalGroup.NonFractionalComponents)
            DisplayGroups.Add(nonFractionalGroup)
        End If
        ' numeratorStartIndex stays 0 when no opening brace was found, and then no fraction group
        ' is added.
        If numeratorStartIndex > 0 Then
            Dim fractionalGroup As New ComponentGroup
            AddComponents(numeratorStartIndex, numeratorEndIndex, fractionalGroup.NumeratorComponents)
            AddComponents(denominatorStartIndex, denominatorEndIndex, fractionalGroup.DenominatorComponents)
            DisplayGroups.Add(fractionalGroup)
        End If
        ' A trailing group is added only when at least one component follows the denominator's
        ' closing brace at denominatorEndIndex + 1.
        If isLastFraction AndAlso denominatorEndIndex < ParseComponents.Count - 2 Then
            Dim remainderStartIndex As Integer = denominatorEndIndex + 2
            Dim remainderEndIndex As Integer = ParseComponents.Count - 1
            Dim nonFractionalGroup As New ComponentGroup
            AddComponents(remainderStartIndex, remainderEndIndex, nonFractionalGroup.NonFractionalComponents)
            DisplayGroups.Add(nonFractionalGroup)
        End If
    End Sub

    ''' <summary>
    ''' Converts ParseComponents from startIndex to endIndex, inclusive, into display components and
    ''' appends them to the given list.
    ''' </summary>
    Private Sub AddComponents(startIndex As Integer, endIndex As Integer, components As MyCollections.TCollection(Of DisplayComponent))
        Dim newComponent As DisplayComponent
        Dim currentComponent As ParseComponent
        Dim wrapComponents As Boolean
        For i As Integer = startIndex To endIndex
            currentComponent = ParseComponents(i)
            ' A coefficient of exactly '1' directly before a variable is left out, so '1x' is
            ' shown as 'x'.
            If currentComponent.ParseType = AlgebraComponentTypeEnumeration.NumberInteger Or currentComponent.ParseType = AlgebraComponentTypeEnumeration.NumberDecimal Then
                If currentComponent.Value = "1" Then
                    If i < ParseComponents.Count - 1 Then
                        If ParseComponents(i + 1).ParseType = AlgebraComponentTypeEnumeration.Variable Then
                            Continue For
                        End If
                    End If
                End If
            End If
            ' A negative number right after +, -, × or ÷ gets '(' before it and ')' after it, as
            ' in '3 + (-2)'. The ')' is added right after that single number.
            If PreventConsecutiveSymbols Then
                If i > 0 Then
                    If currentComponent.ParseType = AlgebraComponentTypeEnumeration.NumberDecimal Or currentComponent.ParseType = AlgebraComponentTypeEnumeration.NumberInteger Then
                        If currentComponent.Value.Substring(0, 1) = "-" Then
                            If ParseComponents(i - 1).ParseType = AlgebraComponentTypeEnumeration.SymbolAddition Or ParseComponents(i - 1).ParseType = AlgebraComponentTypeEnumeration.SymbolDivision Or ParseComponents(i - 1).ParseType = AlgebraComponentTypeEnumeration.SymbolMultiply Or ParseComponents(i - 1).ParseType = AlgebraComponentTypeEnumeration.SymbolSubtraction Then
                                newComponent = New DisplayComponent(AlgebraComponentTypeEnumeration.LeftParenthesis, "(")
                                components.Add(newComponent)
                                wrapComponents = True
                            End If
                        End If
                    End If
                End If
            End If
            newComponent = GetDisplayComponent(currentComponent)
            components.Add(newComponent)
            If wrapComponents Then
                newComponent = New DisplayComponent(AlgebraComponentTypeEnumeration.RightParenthesis, ")")
                components.Add(newComponent)
                wrapComponents = False
            End If
        Next
    End Sub

    ''' <summary>
    ''' Maps one parse component to its display form. A variable shows VariableLetter, since its
    ''' Value holds a number. Operators use resource glyphs and are flagged Symbol, and division
    ''' uses the horizontal division format. Everything else shows its Value as is.
    ''' </summary>
    Private Function GetDisplayComponent(component As ParseComponent) As DisplayComponent
        Dim myDisplayComponent As DisplayComponent
        Select Case component.ParseType
            Case AlgebraComponentTypeEnumeration.Variable
                myDisplayComponent = New DisplayComponent(component.ParseType, VariableLetter)
            Case AlgebraComponentTypeEnumeration.SymbolAddition
                myDisplayComponent = New DisplayComponent(component.ParseType, My.Resources.SymbolAddition)
                myDisplayComponent.Symbol = True
            Case AlgebraComponentTypeEnumeration.SymbolSubtraction
                myDisplayComponent = New DisplayComponent(component.ParseType, My.Resources.SymbolSubtraction)
                myDisplayComponent.Symbol = True
            Case AlgebraComponentTypeEnumeration.SymbolDivision
                myDisplayComponent = New DisplayComponent(component.ParseType, Utilities.GetHorizontalDivisionFormat)
                myDisplayComponent.Symbol = True
            Case AlgebraComponentTypeEnumeration.SymbolMultiply
                If DotForMultiplication Then
                    myDisplayComponent = New DisplayComponent(component.ParseType, My.Resources.SymbolMultiplicationDot)
                Else
                    myDisplayComponent = New DisplayComponent(component.ParseType, My.Resources.SymbolMultiplication)
                End If
                myDisplayComponent.Symbol = True
            Case Else
                myDisplayComponent = New DisplayComponent(component.ParseType, component.Value)
        End Select
        Return myDisplayComponent
    End Function

    ''' <summary>
    ''' The expression groups use the normal color and the answer group uses the key color.
    ''' </summary>
    Public Sub Refresh(font As System.Drawing.Font, color As System.Drawing.Color, keyColor As System.Drawing.Color)
        For Each myGroup As ComponentGroup In DisplayGroups
            myGroup.Refresh(font, color)
        Next
        AnswerGroup.Refresh(font, keyColor)
    End Sub

    ''' <summary>
    ''' The result is the sum of the expression group widths laid side by side. The answer group's
    ''' width is not included and is read separately through AcquireAnswerWidth.
    ''' </summary>
    Public Function CalculateWidth() As Integer
        Dim width As Integer
        For Each myComponentGroup As ComponentGroup In DisplayGroups
            width += myComponentGroup.CalculateWidth()
        Next myComponentGroup
        AnswerGroup.CalculateWidth()
        Return width
    End Function

    ''' <summary>
    ''' The height is the tallest expression group, plus a gap of 10, plus the answer group's
    ''' height. SetLocationTop uses the same gap. With groups of 20 and 34 and an answer of 18, the
    ''' result is 62.
    ''' </summary>
    Public Function CalculateHeight() As Integer
        Dim height As Integer
        Dim myHeight As Integer
        For Each myComponentGroup As ComponentGroup In DisplayGroups
            myHeight = myComponentGroup.CalculateHeight()
            If myHeight > height Then
                height = myHeight
            End If
        Next myComponentGroup
        height += 10
        height += AnswerGroup.CalculateHeight
        Return height
    End Function

    ''' <summary>
    ''' Places the groups left to right starting after the numbering width and spacing, with 2 units
    ''' between groups, and flags the first group. With left 10, numbering 20 and spacing 5, the
    ''' first group sits at 35, and a 40-wide first group puts the second at 77. The answer group
    ''' shares the first group's left edge, and the answer line runs to left + columnWidth.
    ''' </summary>
    Public Sub SetLocationLeft(left As Integer, numberingWidth As Integer, spacing As Integer, columnWidth As Integer)
        Dim myGroupLeft As Integer = left + numberingWidth + spacing
        AnswerGroup.SetLocationLeft(myGroupLeft)
        m_answerLine.X1 = myGroupLeft
        m_answerLine.X2 = left + columnWidth
        Dim componentIndex As Integer
        Select Case VariableSide
            Case 0
                For Each myComponentGroup As ComponentGroup In DisplayGroups
                    If componentIndex = 0 Then
                        myComponentGroup.IsFirstGroup = True
                    End If
                    myComponentGroup.SetLocationLeft(myGroupLeft)
                    myGroupLeft += myComponentGroup.Width
                    myGroupLeft += 2
                    componentIndex += 1
                Next myComponentGroup
            Case 1
                For Each myComponentGroup As ComponentGroup In DisplayGroups
                    If componentIndex = 0 Then
                        myComponentGroup.IsFirstGroup = True
                    End If
                    myComponentGroup.SetLocationLeft(myGroupLeft)
                    myGroupLeft += myComponentGroup.Width
                    myGroupLeft += 2
                    componentIndex += 1
                Next myComponentGroup
        End Select
    End Sub

    ''' <summary>
    ''' Every expression group gets the same top, and the answer group goes 10 below the tallest
    ''' one. The answer line is horizontal along the answer group's bottom, so SetLocationTop must
    ''' run after the answer group's height is known.
    ''' </summary>
    Public Sub SetLocationTop(top As Integer)
        Dim defaultHeight As Integer
        For Each myComponentGroup As ComponentGroup In DisplayGroups
            myComponentGroup.SetLocationTop(top)
            If myComponentGroup.Height > defaultHeight Then
                defaultHeight = myComponentGroup.Height
            End If
        Next myComponentGroup
        AnswerGroup.SetLocationTop(top + defaultHeight + 10)
        m_answerLine.Y1 = AnswerGroup.Top + AnswerGroup.Height
        m_answerLine.Y2 = AnswerGroup.Top + AnswerGroup.Height
    End Sub

    ''' <summary>
    ''' Shifts the groups, the answer group and both ends of the answer line by the same amount,
    ''' keeping their relative layout.
    ''' </summary>
    Public Sub AdjustLocationLeft(leftAdjustment As Integer)
        For Each myComponentGroup As ComponentGroup In DisplayGroups
            myComponentGroup.AdjustLocationLeft(leftAdjustment)
        Next myComponentGroup
        AnswerGroup.AdjustLocationLeft(leftAdjustment)
        m_answerLine.X1 += leftAdjustment
        m_answerLine.X2 += leftAdjustment
    End Sub

    ''' <summary>
    ''' Same as AdjustLocationLeft, applied vertically.
    ''' </summary>
    Public Sub AdjustLocationTop(topAdjustment As Integer)
        For Each myComponentGroup As ComponentGroup In DisplayGroups
            myComponentGroup.AdjustLocationTop(topAdjustment)
        Next myComponentGroup
        AnswerGroup.AdjustLocationTop(topAdjustment)
        m_answerLine.Y1 += topAdjustment
        m_answerLine.Y2 += topAdjustment
    End Sub

    Public Function AcquireAnswerWidth() As Integer
        Return AnswerGroup.Width
    End Function

    ''' <summary>
    ''' Applies the color to every group, the answer group and the answer line. RefreshKeyColor can
    ''' later recolor the answer alone.
    ''' </summary>
    Public Sub ApplyFontColorChange(ByVal color As System.Drawing.Color)
        For Each myGroup As ComponentGroup In DisplayGroups
            myGroup.ApplyFontColorChange(color)
        Next
        AnswerGroup.ApplyFontColorChange(color)
        m_answerLine.Color = color
    End Sub

    ''' <summary>
    ''' Recolors only the answer components; the expression groups and the answer line keep their
    ''' color.
    ''' </summary>
    Public Sub RefreshKeyColor(ByVal keyColor As System.Drawing.Color)
        For Each myComponent As DisplayComponent In AnswerGroup.NonFractionalComponents
            myComponent.Color = keyColor
        Next
    End Sub

    Public Sub SetAnswerLineOptions(ByVal answerLineOptions As ZallaLor.MathResourceStudio7.Properties.Common.AnswerLineProperties)
        m_answerLine.Visible = answerLineOptions.MyAnswerLineVisibility
        m_answerLine.Color = answerLineOptions.MyAnswerLineColor
        m_answerLine.DashStyle = answerLineOptions.MyAnswerLineDashStyle
        m_answerLine.Width = answerLineOptions.MyAnswerLineWidth
    End Sub

    Public Sub SetAnswerLineVisibility(ByVal visible As Boolean)
        m_answerLine.Visible = visible
    End Sub

    ''' <summary>
    ''' MemberwiseClone copies every field. The component list, the display groups, the answer group
    ''' and the answer line are then replaced with the results of their own Clone calls, so the copy
    ''' does not hold the same collection objects as the original.
    ''' </summary>
    Public Function Clone() As Object Implements System.ICloneable.Clone
        Dim myExpression As SimplifyExpression = CType(MemberwiseClone(), SimplifyExpression)
        myExpression._parseComponents = CType(ParseComponents.Clone, MyCollections.TCollection(Of ParseComponent))
        myExpression._displayGroups = CType(DisplayGroups.Clone, MyCollections.TCollection(Of ComponentGroup))
        myExpression.AnswerGroup = CType(AnswerGroup.Clone(), ComponentGroup)
        myExpression.m_answerLine = CType(m_answerLine.Clone(), XLine)
        Return myExpression
    End Function

    ''' <summary>
    ''' The groups and the answer line are always drawn; the answer group is drawn only when drawKey
    ''' is True.
    ''' </summary>
    Public Sub Draw(graphics As System.Drawing.Graphics, offsetLeft As Integer, offsetTop As Integer, zoom As Single, myStringFormat As System.Drawing.StringFormat, drawKey As Boolean, toPrinter As Boolean)
        For Each myComponentGroup As ComponentGroup In DisplayGroups
            myComponentGroup.Draw(graphics, offsetLeft, offsetTop, zoom, myStringFormat, drawKey, toPrinter)
        Next
        m_answerLine.Draw(graphics, offsetLeft, offsetTop, zoom)
        If drawKey Then
            AnswerGroup.Draw(graphics, offsetLeft, offsetTop, zoom, myStringFormat, drawKey, toPrinter)
        End If
    End Sub

    ''' <summary>
    ''' Writes one 'Expression' element with five attributes, then a child element per component.
    ''' ReadXml reads these attributes by position, so their order must stay the same in both
    ''' methods. Numbers are written with the invariant culture, so files read the same under any
    ''' culture. A writer of Nothing is returned unchanged.
    ''' </summary>
    Public Function WriteXml(writer As XmlWriter) As XmlWriter
        If writer Is Nothing Then
            Return writer
        End If
        writer.WriteStartElement("Expression")
        writer.WriteAttributeString("parseValue", ParseValue)
        writer.WriteAttributeString("solution", Solution)
        writer.WriteAttributeString("variableLetter", VariableLetter)
        writer.WriteAttributeString("variableSide", CType(VariableSide, String))
        writer.WriteAttributeString("answer", Answer)
        For parseComponentIndex As Integer = 0 To ParseComponents.Count - 1
            writer.WriteStartElement("ParseComponent")
            If ParseComponents(parseComponentIndex).ParseType = AlgebraComponentTypeEnumeration.NumberDecimal Then
                writer.WriteAttributeString("value", CType(ParseComponents(parseComponentIndex).Value, Decimal).ToString(CultureInfo.InvariantCulture))
            ElseIf ParseComponents(parseComponentIndex).ParseType = AlgebraComponentTypeEnumeration.NumberInteger Then
                writer.WriteAttributeString("value", CType(ParseComponents(parseComponentIndex).Value, Integer).ToString(CultureInfo.InvariantCulture))
            Else
                writer.WriteAttributeString("value", ParseComponents(parseComponentIndex).Value)
            End If
            ' The type is stored as the enum's integer value, which ReadXml converts back with
            ' CType.
            writer.WriteAttributeString("type", CStr(CInt(ParseComponents(parseComponentIndex).ParseType)))
            writer.WriteAttributeString("pattern", ParseComponents(parseComponentIndex).PatternValue)
            writer.WriteEndElement()
        Next
        writer.WriteEndElement()
        Return writer
    End Function

    ''' <summary>
    ''' Restores the state written by WriteXml, reading the five attributes in order: parseValue,
    ''' solution, variableLetter, variableSide, answer. Each child element's attributes are read in
    ''' the order value, type, pattern. Components are appended to whatever ParseComponents already
    ''' holds. Simplify runs at the end so the collected terms match the loaded components. An
    ''' iterator of Nothing leaves everything unchanged.
    ''' </summary>
    Public Sub ReadXml(iterator As XPathNodeIterator)
        If iterator Is Nothing Then
            Exit Sub
        End If
        iterator.Current.MoveToFirstAttribute()
        ParseValue = iterator.Current.Value
        iterator.Current.MoveToNextAttribute()
        Solution = iterator.Current.Value
        iterator.Current.MoveToNextAttribute()
        VariableLetter = iterator.Current.Value
        iterator.Current.MoveToNextAttribute()
        VariableSide = Utilities.IntegerStringToInvariantInteger(iterator.Current.Value)
        iterator.Current.MoveToNextAttribute()
        Answer = iterator.Current.Value
        iterator.Current.MoveToParent()
        Dim myNodes As XPathNodeIterator
        Dim myLists As XPathNodeIterator
        Dim myComponent As ParseComponent
        Dim TempValue As String = String.Empty
        Dim TempType As String = String.Empty
        iterator.MoveNext()
        myNodes = iterator.Current.SelectChildren(XPathNodeType.Element)
        If myNodes.Count > 0 Then
            Do While myNodes.MoveNext
                myLists = myNodes.Current.SelectChildren(XPathNodeType.Element)
                myLists.Current.MoveToFirstAttribute()
                TempValue = myLists.Current.Value
                myLists.Current.MoveToNextAttribute()
                TempType = myLists.Current.Value
                myComponent = New ParseComponent
                ' For type code 1, the value is read as an invariant-culture decimal and turned
                ' back into text with CStr, which uses the current culture.
                If TempType = "1" Then
                    myComponent.Value = CStr(Utilities.DecimalStringToInvariantDecimal(TempValue))
                Else
                    myComponent.Value = TempValue
                End If
                myComponent.ParseType = CType(CInt(TempType), AlgebraComponentTypeEnumeration)
                myLists.Current.MoveToNextAttribute()
                myComponent.PatternValue = myLists.Current.Value
                ParseComponents.Add(myComponent)
            Loop
        End If
        ' Only Simplify runs here; ParseValue comes from the stored attribute, and display groups
        ' are built later by AddDisplayComponents or SetDisplayValue.
        Simplify()
    End Sub

End Class
End Namespace
