' Builds a set of "simplify the expression" exercises from pattern strings such as "nv + v".
' GenerateNewData picks an active pattern for each exercise, turns each pattern character into a
' ParseComponent with random values from the inclusive range RangeLow..RangeHigh, and retries to
' avoid repeating an earlier expression. CreateExercises wraps each SimplifyExpression in a
' SimplifyExpressionsExercise in the same order, and UpdateExerciseValues and
' LoadExpressionsDisplay then letter, simplify and format them. Expressions and Items are matched
' by position, so anything that rebuilds one must keep the other in step. The same expressions and
' patterns are written to and read back from XML under the element named by ElementName.
Imports System.ComponentModel
Imports System.Xml
Imports System.Xml.XPath
Imports System.Globalization
Imports System.Drawing
Imports System.Drawing.Drawing2D
Imports System.Drawing.Design
Imports System.Windows.Forms
Imports System.Windows.Forms.Design

Imports ZallaLor.MathResourceStudio7.MyMath
Imports ZallaLor.MathResourceStudio7.DrawingRoutines
Imports ZallaLor.MathResourceStudio7.Enumerations
Imports ZallaLor.MathResourceStudio7.Properties
Imports ZallaLor.MathResourceStudio7.MyCollections
Imports ZallaLor.MathResourceStudio7.Printing
Imports ZallaLor.MathResourceStudio7.Properties.Editors
Imports ZallaLor.MathResourceStudio7.Properties.TypeConverters
Imports ZallaLor.MathResourceStudio7.DocData
Imports ZallaLor.MathResourceStudio7.Items

Imports VisualHint.SmartPropertyGrid

Namespace Algebra

    Public Class SimplifyExpressions

        Inherits ExerciseSet


#Region "Declarations"
        ''' <summary>
        ''' Generated or loaded expressions, one per exercise and kept in the same order as Items;
        ''' LoadExpressionsDisplay pairs the two collections by index.
        ''' </summary>
        Private _expressions As New TCollection(Of SimplifyExpression)
        Private _selectPatterns As String = String.Empty
        Private _patterns As New TCollection(Of PatternItem)
        Private _patternsFilePath As String = String.Empty
        ''' <summary>
        ''' Inclusive upper bound for every random coefficient and number; draws use Random.Next(lo,
        ''' hi + 1), so with the defaults 1 and 9 each value falls in 1..9.
        ''' </summary>
        Private _rangeHigh As Integer = 9
        Private _rangeLow As Integer = 1
        ''' <summary>
        ''' Setting string that Utilities.GetDecimalPlaces turns into the integer list used when a
        ''' "d" pattern character is expanded.
        ''' </summary>
        Private _decimalPlaces As String = 0
        Private _maxDecimalPlaces As Integer = 3
        ''' <summary>
        ''' Setting string that Utilities.GetExponents turns into the integer list used for each "e"
        ''' pattern character.
        ''' </summary>
        Private _exponents As String = 2
        Private _editPatterns As String = String.Empty
        ''' <summary>
        ''' Pipe-separated letters, for example "x|y|z"; UpdateExerciseValues picks one at random
        ''' for each expression, so the default "y" always gives y.
        ''' </summary>
        Private _variableLetters As String = "y"
        Private _dotForMultiplication As Boolean
        Private _preventConsecutiveSymbols As Boolean
#End Region

#Region "Properties"
        ''' <summary>
        ''' Read-only reference to the expression list; callers clear and fill it in place rather
        ''' than replace it, which keeps Clone's field swap the only point where a new collection is
        ''' attached.
        ''' </summary>
        Public ReadOnly Property Expressions() As TCollection(Of SimplifyExpression)
            Get
                Return _expressions
            End Get
        End Property

        <TypeConverter(GetType(ConverterGeneric))>
        Public Property SelectPatterns() As String
            Get
                Return _selectPatterns
            End Get
            Set(ByVal value As String)
                value = String.Empty
                _selectPatterns = value
            End Set
        End Property

        ''' <summary>
        ''' Pattern pool that generation draws from; only entries with Active set are used, and an
        ''' empty pool is refilled with the defaults on the next generation.
        ''' </summary>
        Public Property Patterns() As TCollection(Of PatternItem)
            Get
                Return _patterns
            End Get
            Set(ByVal value As TCollection(Of PatternItem))
                _patterns = value
            End Set
        End Property

        <Browsable(True)>
        Public Property PatternsFilePath() As String
            Get
                Return _patternsFilePath
            End Get
            Set(ByVal value As String)
                _patternsFilePath = value
            End Set
        End Property

        ''' <summary>
        ''' The grid validator limits this to 1..99, the same limits quoted in the row comment that
        ''' GetProperties builds.
        ''' </summary>
        <Browsable(True), PropertyValidator(GetType(PropertyValidatorMinMax), 1, 99)>
        Public Property RangeHigh() As Integer
            Get
                Return _rangeHigh
            End Get
            Set(ByVal value As Integer)
                _rangeHigh = value
            End Set
        End Property

        <Browsable(True), PropertyValidator(GetType(PropertyValidatorMinMax), 1, 99)>
        Public Property RangeLow() As Integer
            Get
                Return _rangeLow
            End Get
            Set(ByVal value As Integer)
                _rangeLow = value
            End Set
        End Property

        <Browsable(True),
        TypeConverter(GetType(ConverterGeneric)),
        Editor(GetType(EditorDecimalPlaces), GetType(UITypeEditor))>
        Public Property DecimalPlaces() As String
            Get
                Return _decimalPlaces
            End Get
            Set(ByVal value As String)
                _decimalPlaces = value
            End Set
        End Property

        ''' <summary>
        ''' Limited to 1..9 by the grid validator; copied onto every expression before display and
        ''' before XML reading so formatting uses the current setting.
        ''' </summary>
        <Browsable(True), PropertyValidator(GetType(PropertyValidatorMinMax), 1, 9)>
        Public Property MaxDecimalPlaces() As Integer
            Get
                Return _maxDecimalPlaces
            End Get
            Set(ByVal value As Integer)
                _maxDecimalPlaces = value
            End Set
        End Property

        <Browsable(True),
        TypeConverter(GetType(ConverterGeneric)),
        Editor(GetType(EditorExponents), GetType(UITypeEditor))>
        Public Property Exponents() As String
            Get
                Return _exponents
            End Get
            Set(ByVal value As String)
                _exponents = value
            End Set
        End Property

        <TypeConverter(GetType(ConverterGeneric))>
        Public Property EditPatterns() As String
            Get
                Return _editPatterns
            End Get
            Set(ByVal value As String)
                _editPatterns = value
            End Set
        End Property

        ''' <summary>
        ''' Parsed by splitting on "|" in UpdateExerciseValues; a value with no pipe yields a single
        ''' letter choice.
        ''' </summary>
        <Browsable(True),
        TypeConverter(GetType(ConverterGeneric)),
        Editor(GetType(EditorVariableLetters), GetType(UITypeEditor))>
        Public Property VariableLetters() As String
            Get
                Return _variableLetters
            End Get
            Set(ByVal value As String)
                _variableLetters = value
            End Set
        End Property

        <Browsable(True), PropertyValueDisplayedAs(New String() {"", ""})>
        Public Property DotForMultiplication() As Boolean
            Get
                Return _dotForMultiplication
            End Get
            Set(ByVal value As Boolean)
                _dotForMultiplication = value
            End Set
        End Property

        <Browsable(True), PropertyValueDisplayedAs(New String() {"", ""})>
        Public Property PreventConsecutiveSymbols() As Boolean
            Get
                Return _preventConsecutiveSymbols
            End Get
            Set(ByVal value As Boolean)
                _preventConsecutiveSymbols = value
            End Set
        End Property
#End Region

#Region "Methods"
        ''' <summary>
        ''' Builds this set's property-grid rows between the shared rows from GetInitialProperties
        ''' and GetFinalProperties, appending each row under the enumerator returned by
        ''' GetInitialProperties so they group together.
        ''' </summary>
        Public Overrides Sub GetProperties(propGrid As VisualHint.SmartPropertyGrid.PropertyGrid)
            If propGrid Is Nothing Then Throw New ArgumentNullException("propGrid")

            Dim ptyEnumFirst As PropertyEnumerator = Nothing
            Dim ptyEnumLast As PropertyEnumerator = Nothing

            ptyEnumFirst = Me.GetInitialProperties(propGrid)
            ' The "Select Patterns" row is an edit-button row registered as ButtonEditElement1;
            ' the button leads to EditElement1, which opens the pattern selector.
            ptyEnumLast = propGrid.AppendProperty(ptyEnumFirst, PropertyIdEnumeration.ButtonEditElement1, "Select Patterns", Me,
                                                  "SelectPatterns", "")
            ptyEnumLast.Property.Feel = propGrid.GetRegisteredFeel("editbutton")
            ptyEnumLast.Property.ImageIndex = 0
            ptyEnumLast.Property.Tag = PropertyTagEnumeration.Refresh
            ptyEnumLast.Property.Comment = "Opens the patterns selector."

            ' Formats the 1 and 99 validator limits for the current culture, for example "1 to
            ' 99", so the help text matches the PropertyValidatorMinMax attributes.
            Dim rangeLimit As String = 1.ToString("N0", CultureInfo.CurrentCulture) & " to " & 99.ToString("N0", CultureInfo.CurrentCulture)

            ' Both range rows carry the ExerciseSetGenerate tag while the letters row carries
            ' ExerciseSetUpdate, matching the two paths: a new range needs new numbers, but new
            ' letters only need relettering.
            ptyEnumLast = propGrid.AppendProperty(ptyEnumFirst, 1, "Range High", Me,
                                                      "RangeHigh", "")
            ptyEnumLast.Property.Comment = "Sets the high end of the value range. Valid values: " & rangeLimit
            ptyEnumLast.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate

            ptyEnumLast = propGrid.AppendProperty(ptyEnumFirst, 1, "Range Low", Me,
                                                      "RangeLow", "")
            ptyEnumLast.Property.Comment = "Sets the low end of the value range. Valid values: " & rangeLimit
            ptyEnumLast.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate

            ' Tagged ExerciseSetUpdate so changing the letters can keep the existing numbers;
            ' ExerciseSetUpdate only reruns lettering, simplifying and display.
            ptyEnumLast = propGrid.AppendProperty(ptyEnumFirst, 1, "Variable Letters", Me,
                                                          "VariableLetters", "")
            ptyEnumLast.Property.Tag = PropertyTagEnumeration.ExerciseSetUpdate
            ptyEnumLast.Property.Comment = "Sets the letters to represent the variables."

            Me.GetFinalProperties(propGrid)
        End Sub

        ''' <summary>
        ''' ElementName becomes the XML element name in WriteElement, and HasAnswerBank is turned on
        ''' so EditItem can push edited solutions into AnswerBank.
        ''' </summary>
        Public Sub New()
            ElementName = "Algebra.SimplifyExpressions"
            Name = "Simplifying Expressions"
            Instructions.Text = "Simplify the expressions."
            Title.Text = Name
            HasAnswerBank = True
        End Sub

        Public Overrides Sub Load()
        End Sub

        Private Sub LoadPatternsCollection()
        End Sub

        Private Sub LoadDefaultPatterns()
            Patterns = SimplifyExpressionsUtilities.GetDefaultPatterns()
            EditPatterns = "default patterns"
            PatternsFilePath = String.Empty
        End Sub

        ''' <summary>
        ''' The order matters: data must exist before CreateExercises wraps it, and lettering and
        ''' Simplify run before LoadExpressionsDisplay calls SetDisplayValue on each expression.
        ''' </summary>
        Public Overrides Sub ExerciseSetGenerate()
            GenerateNewData()
            CreateExercises()
            UpdateExerciseValues()
            LoadExpressionsDisplay()
            MyBase.ExerciseSetGenerate()
        End Sub

        ''' <summary>
        ''' Keeps the current expressions and their numbers; only variable letters are drawn again,
        ''' then each expression is simplified and displayed anew.
        ''' </summary>
        Public Overrides Sub ExerciseSetUpdate()
            UpdateExerciseValues()
            LoadExpressionsDisplay()
            MyBase.ExerciseSetUpdate()
        End Sub

        ''' <summary>
        ''' After a file is read, Items is rebuilt from the loaded Expressions without generating
        ''' new values, then display text and layout are refreshed before the base setup runs.
        ''' </summary>
        Public Overrides Sub SetupAfterOpen(ByVal width As Integer)
            CreateExercises()
            LoadExpressionsDisplay()
            RefreshStructure()
            MyBase.SetupAfterOpen(Width)
        End Sub

        ''' <summary>
        ''' Fills Expressions with NumberOfExercises new expressions, then draws values for each one
        ''' and retries up to 31 times to avoid matching an earlier expression; duplicates that
        ''' remain are counted in DuplicateCount and flag ShowDuplicates.
        ''' </summary>
        Public Overrides Sub GenerateNewData()
            ' An empty pool is filled with the default patterns, which also sets EditPatterns to
            ' "default patterns" and clears PatternsFilePath.
            If Patterns.Count = 0 Then LoadDefaultPatterns()

            Dim rangeLo As Integer = RangeLow
            Dim rangeHi As Integer = RangeHigh
            ' All draws below use this adjusted low bound; the RangeLow property itself is left
            ' unchanged.
            rangeLo = Utilities.CheckMinValue(rangeLo, rangeHi)

            Dim var, value As Integer, patternList As New ArrayList
            Dim expression As SimplifyExpression
            ' Only active patterns are collected; if none are active, the later fallback supplies
            ' the single pattern "nv + v" so generation still has something to draw from.
            For Each patternEntry As PatternItem In Patterns
                If patternEntry.Active Then
                    patternList.Add(patternEntry.Value)
                End If
            Next

            'Check if an empty list
            If patternList.Count = 0 Then patternList.Add("nv + v")

            'Clear old data
            Expressions.Clear()

            'Create the random expression data
            For i As Integer = 0 To NumberOfExercises - 1
                expression = New SimplifyExpression()
                expression.MaxDecimalPlaces = MaxDecimalPlaces
                ' Each exercise picks a pattern independently and with replacement, so one pattern
                ' can serve several exercises; for example, with 3 active patterns, Next(3)
                ' returns 0, 1 or 2.
                var = My.Forms.FormWorkspace.MyRandom.Next(patternList.Count)
                expression.Pattern = CType(patternList.Item(var), String)
                Expressions.Add(expression)
            Next

            ' Both lists are indexed by Utilities.GetDecimalCounter() in the "d" and "e" cases
            ' below, so exponents and decimal places come from whatever position that counter
            ' gives at each call.
            Dim powers As Integer() = Utilities.GetExponents(Exponents, 100)
            Dim decimalPlacesList As Integer() = Utilities.GetDecimalPlaces(DecimalPlaces, 100)
            Dim pattern As String = String.Empty
            Dim dValue As String = String.Empty
            Dim xValue As Integer
            Dim count As Integer
            Dim item As ParseComponent
            Dim decimalPlace As Integer
            Dim isDuplicate As Boolean
            Dim altered As Boolean
            Dim isFraction As Boolean

            'Reset the values
            DuplicateCount = 0

            'Create the simplify expression questions
            For i As Integer = 0 To Expressions.Count - 1
                expression = Expressions(i)
                ' A pattern containing "/" is treated as a fraction, which makes the draws below
                ' retry to avoid a zero value.
                If expression.Pattern.IndexOf("/", StringComparison.Ordinal) > -1 Then
                    isFraction = True
                Else
                    isFraction = False
                End If

                'Loop to check for duplicate questions, add some randomness, and 
                'prevents infinite loops that may hang the software.
                For counter As Integer = 0 To 30
                    'Set counter to zero
                    count = 0
                    'Clear the intermediary parsing
                    expression.ParseComponents.Clear()
                    'Initialize for this loop
                    altered = False

                    ' Walks the pattern one character at a time and appends a component for each
                    ' recognized character; any character not listed in the Select Case is dropped
                    ' without a component.
                    For index As Integer = 0 To expression.Pattern.Length - 1
                        pattern = expression.Pattern.Substring(index, 1)
                        Select Case pattern
                            Case "v"
                                'Do not show a "1" coefficient as in "1y"
                                'Exception is if the expression is a fraction as in 1x/5 - 1x/3
                                If altered = False Then
                                    ' Every "v" in one attempt shares one value: the first "v"
                                    ' draws it and sets altered, and later "v" characters reuse
                                    ' var. For example, "nv + v" might give components 4, 7, +, 7.
                                    If isFraction = True Then
                                        For intCount As Integer = 0 To 10
                                            ' In fractions up to 11 draws are tried to get a
                                            ' nonzero value; if all of them are zero, altered
                                            ' stays False and the next "v" draws again.
                                            var = My.Forms.FormWorkspace.MyRandom.Next(rangeLo, rangeHi + 1)
                                            If var <> 0 Then
                                                altered = True
                                                Exit For
                                            End If
                                        Next
                                    Else
                                        var = My.Forms.FormWorkspace.MyRandom.Next(rangeLo, rangeHi + 1)
                                        altered = True
                                    End If
                                End If
                                item = New ParseComponent(AlgebraComponentTypeEnumeration.Variable,
                                                           CStr(var))
                                item.PatternValue = "v"
                                expression.ParseComponents.Add(item)
                            Case "n"
                                ' Each "n" draws its own value, unlike "v"; in fractions up to 11
                                ' draws avoid zero, and if all of them are zero the last draw is
                                ' kept.
                                If isFraction = True Then
                                    For intCount As Integer = 0 To 10
                                        value = My.Forms.FormWorkspace.MyRandom.Next(rangeLo, rangeHi + 1)
                                        If value <> 0 Then Exit For
                                    Next
                                Else
                                    value = My.Forms.FormWorkspace.MyRandom.Next(rangeLo, rangeHi + 1)
                                End If
                                item = New ParseComponent(AlgebraComponentTypeEnumeration.NumberInteger,
                                                          CStr(value))
                                item.PatternValue = "n"
                                expression.ParseComponents.Add(item)
                            Case "d"
                                If isFraction = True Then
                                    For intCount As Integer = 0 To 10
                                        xValue = My.Forms.FormWorkspace.MyRandom.Next(rangeLo, rangeHi + 1)
                                        If xValue <> 0 Then Exit For
                                    Next
                                Else
                                    xValue = My.Forms.FormWorkspace.MyRandom.Next(rangeLo, rangeHi + 1)
                                End If
                                ' A "d" character scales an integer draw down by the chosen number
                                ' of decimal places, so 7 with 2 places becomes the text value
                                ' from GetDecimalValue, 0.07.
                                decimalPlace = decimalPlacesList(Utilities.GetDecimalCounter())
                                dValue = GetDecimalValue(xValue, decimalPlace)
                                item = New ParseComponent(AlgebraComponentTypeEnumeration.NumberDecimal, dValue)
                                expression.ParseComponents.Add(item)
                            Case "e"
                                ' An "e" character takes its exponent from the powers list and
                                ' draws no random value of its own.
                                dValue = CType(powers(Utilities.GetDecimalCounter()), String)
                                item = New ParseComponent(AlgebraComponentTypeEnumeration.Exponent, dValue)
                                expression.ParseComponents.Add(item)
                            Case "("
                                item = New ParseComponent(AlgebraComponentTypeEnumeration.LeftParenthesis, pattern)
                                item.PatternValue = "("
                                expression.ParseComponents.Add(item)
                            Case ")"
                                item = New ParseComponent(AlgebraComponentTypeEnumeration.RightParenthesis, pattern)
                                item.PatternValue = ")"
                                expression.ParseComponents.Add(item)
                            Case "*"
                                item = New ParseComponent(AlgebraComponentTypeEnumeration.SymbolMultiply, pattern)
                                item.PatternValue = "*"
                                expression.ParseComponents.Add(item)
                            Case "/"
                                item = New ParseComponent(AlgebraComponentTypeEnumeration.SymbolDivision, pattern)
                                item.PatternValue = "/"
                                expression.ParseComponents.Add(item)
                            Case "+"
                                item = New ParseComponent(AlgebraComponentTypeEnumeration.SymbolAddition, pattern)
                                item.PatternValue = "+"
                                expression.ParseComponents.Add(item)
                            Case "-"
                                item = New ParseComponent(AlgebraComponentTypeEnumeration.SymbolSubtraction, pattern)
                                item.PatternValue = "-"
                                expression.ParseComponents.Add(item)
                            Case "["
                                item = New ParseComponent(AlgebraComponentTypeEnumeration.LeftBracket, pattern)
                                expression.ParseComponents.Add(item)
                            Case "]"
                                item = New ParseComponent(AlgebraComponentTypeEnumeration.RightBracket, pattern)
                                expression.ParseComponents.Add(item)
                            Case "{"
                                item = New ParseComponent(AlgebraComponentTypeEnumeration.LeftCurlyBrace, pattern)
                                expression.ParseComponents.Add(item)
                            Case "}"
                                item = New ParseComponent(AlgebraComponentTypeEnumeration.RightCurlyBrace, pattern)
                                expression.ParseComponents.Add(item)
                            ' "=" and spaces add no component, so "nv + v" and "nv+v" produce the
                            ' same component list.
                            Case "="
                                'Ignore the = signs
                            Case " "
                                'Ignore spaces
                        End Select
                    Next

                    ' The parse value is set before the duplicate check, but the check itself
                    ' compares component Value strings rather than this parse value.
                    expression.SetParseValue()

                    'Check if the expression is a duplicate of previous expressions
                    For index As Integer = 0 To i - 1
                        ' Two expressions are duplicates only if they have the same component
                        ' count and every component Value matches in order; a count mismatch rules
                        ' out a duplicate at once.
                        If expression.ParseComponents.Count = Expressions.Item(index).ParseComponents.Count Then
                            isDuplicate = True
                            For jndex As Integer = 0 To expression.ParseComponents.Count - 1
                                If expression.ParseComponents.Item(jndex).Value <>
                                    Expressions.Item(index).ParseComponents.Item(jndex).Value Then
                                    isDuplicate = False
                                    Exit For
                                End If
                            Next
                            If isDuplicate = True Then Exit For
                        Else
                            isDuplicate = False
                        End If
                    Next
                    ' A new expression ends the retry loop. With a one-value range (rangeLo =
                    ' rangeHi) a duplicate is accepted at the 11th attempt, since retrying cannot
                    ' help; otherwise the loop tries up to attempt 31.
                    If isDuplicate = False Then
                        Exit For
                    ElseIf rangeLo = rangeHi And counter = 10 Then 'When the expression range is small, accept a duplicate problem
                        ' The accepted duplicate keeps its components and is counted so the set
                        ' can report duplicates.
                        DuplicateCount += 1
                        Exit For
                    ElseIf counter = 30 Then 'Counter is set to prevent infinite loop, so add to duplicate count
                        ' On the last attempt the duplicate is kept and counted, and the For loop
                        ' ends on its own.
                        DuplicateCount += 1
                    Else
                        ' The components are discarded before the next attempt draws fresh values
                        ' for the same pattern.
                        expression.ParseComponents.Clear()
                    End If
                Next
            Next
            ' ShowDuplicates is only ever set here, when at least one duplicate was kept during
            ' this run.
            If DuplicateCount > 0 Then
                ShowDuplicates = True
            End If
        End Sub

        ''' <summary>
        ''' Multiplies by 0.1 raised to the number of places and formats with that many places; for
        ''' example, value 7 and 2 places give 7 × 0.01 = 0.07, and with 0 places the value stays 7.
        ''' </summary>
        Private Shared Function GetDecimalValue(ByVal value As Integer, ByVal decimalPlace As Integer) As String
            Dim dValue As Decimal = Decimal.Multiply(value, (0.1 ^ decimalPlace))
            GetDecimalValue = Utilities.FormatNumber(dValue, decimalPlace, False)
        End Function

        ''' <summary>
        ''' Rebuilds Items from scratch with one exercise per expression in the same order, which
        ''' LoadExpressionsDisplay's index pairing depends on.
        ''' </summary>
        Private Sub CreateExercises()
            Items.Clear()
            Dim newExercise As SimplifyExpressionsExercise
            For Each item As SimplifyExpression In Expressions
                newExercise = New SimplifyExpressionsExercise(item)
                Items.Add(newExercise)
            Next
        End Sub

        ''' <summary>
        ''' The base refresh runs first, then fonts, numbering, answer lines and sizes are reapplied
        ''' to every exercise.
        ''' </summary>
        Public Overrides Sub Refresh()
            MyBase.Refresh()
            RefreshStructure()
        End Sub

        ''' <summary>
        ''' Gives each expression a random letter from VariableLetters and runs Simplify; the
        ''' multiplication-dot and consecutive-symbol flags are copied afterward, ahead of the
        ''' display step that follows in both callers.
        ''' </summary>
        Private Sub UpdateExerciseValues()
            Dim variables() As String
            Dim ch As Char = Microsoft.VisualBasic.ChrW(124)
            Dim variablesLength As Integer
            Dim index As Integer

            ' ChrW(124) is the "|" character, so "a|b|c" splits into three choices and Next(3)
            ' picks index 0, 1 or 2.
            variables = VariableLetters.Split(New Char() {ch})
            variablesLength = variables.Length

            For Each item As SimplifyExpression In Expressions
                index = My.Forms.FormWorkspace.MyRandom.Next(variablesLength)
                item.VariableLetter = variables(index)
                ' The letter is assigned before Simplify so the simplified result is built with
                ' the letter that will be shown.
                item.Simplify()
                item.DotForMultiplication = DotForMultiplication
                item.PreventConsecutiveSymbols = PreventConsecutiveSymbols
            Next
        End Sub

        ''' <summary>
        ''' Copies MaxDecimalPlaces onto each expression and sets its display value, then reattaches
        ''' each exercise to the expression at the same index; this assumes Items holds only
        ''' SimplifyExpressionsExercise entries matching Expressions in count and order.
        ''' </summary>
        Private Sub LoadExpressionsDisplay()
            Dim counter As Integer

            For Each expression As SimplifyExpression In Expressions
                expression.MaxDecimalPlaces = MaxDecimalPlaces
                expression.SetDisplayValue()
            Next

            ' The typed For Each casts every item, so any item of another type in Items would fail
            ' the cast here.
            For Each expressionExercise As SimplifyExpressionsExercise In Items
                expressionExercise.Expression = Expressions(counter)
                counter += 1
            Next
        End Sub

        ''' <summary>
        ''' Applies appearance and numbering fonts first, then sets a shared answer-line width, and
        ''' only then calculates dimensions, so sizes include the final answer-line settings.
        ''' </summary>
        Private Sub RefreshStructure()
            For Each expressionExercise As SimplifyExpressionsExercise In Items
                expressionExercise.RefreshStructureFormat(Appearance.MyFont, Appearance.MyColor, Appearance.MyKeyColor)
                expressionExercise.RefreshExerciseNumber(Numbering.MyFont, Numbering.MyColor)
            Next
            ' This must come between formatting and CalculateDimensions: the label widths it
            ' measures depend on the fonts just applied, and the dimensions depend on the width it
            ' sets.
            SetAnswerLines()
            For Each expressionExercise As SimplifyExpressionsExercise In Items
                expressionExercise.CalculateDimensions()
            Next
        End Sub

        ''' <summary>
        ''' Two passes give every exercise the width of the widest answer label so the lines align;
        ''' for example, widths 40, 65 and 52 all become 65. With no items nothing is set, and the
        ''' width never drops below 0 because largest starts there.
        ''' </summary>
        Private Sub SetAnswerLines()
            Dim answerExercise As Exercise
            Dim largest As Integer
            Dim value As Integer

            For Each answerExercise In Items
                value = answerExercise.AcquireAnswerLabelWidth()
                If value > largest Then largest = value
            Next

            ' The second pass runs only after the maximum is known, so every exercise gets the
            ' same final width and answer-line options.
            For Each answerExercise In Items
                answerExercise.AnswerLineWidth = largest
                answerExercise.SetAnswerLineOptions(Me.Appearance.AnswerLines)
            Next
        End Sub

        ''' <summary>
        ''' Writes one element named by ElementName that holds the "General" properties, the base
        ''' content, an Exercises block and a Patterns block; ReadElement looks for those same two
        ''' block names.
        ''' </summary>
        Public Overrides Function WriteElement(ByVal writer As XmlWriter) As XmlWriter
            If writer Is Nothing Then Throw New ArgumentNullException("writer")

            writer.WriteStartElement(ElementName, "http://www.zallalor.com")
            writer = XmlUtilities.WriteProperties(writer, Me, "General")

            writer = MyBase.WriteElement(writer)

            'Write the exercises
            writer.WriteStartElement("Exercises", "http://www.zallalor.com")
            Dim expressionExercise As SimplifyExpressionsExercise
            ' Every item is cast to SimplifyExpressionsExercise, so Items must contain only that
            ' type when saving.
            For Each listItem As Item In Items
                expressionExercise = CType(listItem, SimplifyExpressionsExercise)
                writer = expressionExercise.WriteXml(writer)
            Next
            writer.WriteEndElement()

            'Write the patterns
            writer.WriteStartElement("Patterns", "http://www.zallalor.com")
            ' The whole pattern pool, active or not, is saved so the Active choices survive a
            ' reload.
            For Each item As PatternItem In Patterns
                writer = item.WriteXml(writer)
            Next
            writer.WriteEndElement()

            'Close the element
            writer.WriteEndElement()

            Return writer
        End Function

        ''' <summary>
        ''' Writes options without an enclosing element and without exercises: only the "General"
        ''' properties, the base options and the pattern pool.
        ''' </summary>
        Public Overrides Function WriteOptions(ByVal writer As XmlWriter) As XmlWriter
            If writer Is Nothing Then Throw New ArgumentNullException("writer")

            writer = XmlUtilities.WriteProperties(writer, Me, "General")
            writer = MyBase.WriteOptions(writer)

            'Write the patterns
            writer.WriteStartElement("Patterns", "http://www.zallalor.com")
            For Each item As PatternItem In Patterns
                writer = item.WriteXml(writer)
            Next
            writer.WriteEndElement()

            Return writer
        End Function

        ''' <summary>
        ''' Reads properties and base content, then appends expressions from the first Exercises
        ''' block and patterns from the first Patterns block; neither collection is cleared first,
        ''' so reading into a filled instance adds to what it already holds.
        ''' </summary>
        Public Overrides Sub ReadElement(ByVal iterator As XPathNodeIterator)
            If iterator Is Nothing Then Exit Sub

            XmlUtilities.ReadProperties(iterator, Me, "General", False)

            MyBase.ReadElement(iterator)

            Dim iteratorExercises As XPathNodeIterator =
                iterator.Current.SelectDescendants("Exercises", "http://www.zallalor.com", True)
            ReadExercises(iteratorExercises)

            Dim iteratorPatterns As XPathNodeIterator =
                iterator.Current.SelectDescendants("Patterns", "http://www.zallalor.com", True)
            ' Each child element of the first Patterns block becomes one PatternItem, read from
            ' that child's own child elements.
            If iteratorPatterns.Count > 0 Then
                iteratorPatterns.MoveNext()
                iteratorPatterns = iteratorPatterns.Current.SelectChildren(XPathNodeType.Element)
                If iteratorPatterns.Count > 0 Then
                    While iteratorPatterns.MoveNext()
                        Dim newPattern As New PatternItem
                        Dim data As XPathNodeIterator
                        data = iteratorPatterns.Current.SelectChildren(XPathNodeType.Element)
                        newPattern.ReadXml(data)
                        ' New patterns are appended, so an existing pool is kept and added to.
                        Patterns.Add(newPattern)
                    End While
                End If
            End If
        End Sub

        ''' <summary>
        ''' Same pattern reading as ReadElement but with no exercises; unlike ReadElement, the base
        ''' options are read last, after the patterns.
        ''' </summary>
        Public Overrides Sub ReadOptions(ByVal iterator As XPathNodeIterator)
            If iterator Is Nothing Then Exit Sub

            XmlUtilities.ReadProperties(iterator, Me, "General", False)

            Dim iteratorPatterns As XPathNodeIterator =
                iterator.Current.SelectDescendants("Patterns", "http://www.zallalor.com", True)
            If iteratorPatterns.Count > 0 Then
                iteratorPatterns.MoveNext()
                iteratorPatterns = iteratorPatterns.Current.SelectChildren(XPathNodeType.Element)
                If iteratorPatterns.Count > 0 Then
                    While iteratorPatterns.MoveNext()
                        Dim newPattern As New PatternItem
                        Dim data As XPathNodeIterator
                        data = iteratorPatterns.Current.SelectChildren(XPathNodeType.Element)
                        newPattern.ReadXml(data)
                        Patterns.Add(newPattern)
                    End While
                End If
            End If

            ' The base reads its options from the same iterator after this class's properties and
            ' patterns are loaded.
            MyBase.ReadOptions(iterator)
        End Sub

        ''' <summary>
        ''' Moves to the first Exercises match, then treats each child element as an exercise and
        ''' each of that exercise's child elements as one SimplifyExpression to read.
        ''' </summary>
        Private Sub ReadExercises(ByVal iteratorExercises As XPathNodeIterator)
            iteratorExercises.MoveNext()
            iteratorExercises = iteratorExercises.Current.SelectChildren(XPathNodeType.Element)
            If iteratorExercises.Count > 0 Then
                While iteratorExercises.MoveNext()
                    Dim examples As XPathNodeIterator = iteratorExercises.Current.SelectChildren(XPathNodeType.Element)
                    ' MaxDecimalPlaces is set before ReadXml so each loaded expression formats
                    ' with the current setting; expressions are appended in document order, which
                    ' is the order CreateExercises later follows.
                    While examples.MoveNext()
                        Dim expression As New SimplifyExpression
                        expression.MaxDecimalPlaces = Me.MaxDecimalPlaces
                        expression.ReadXml(examples)
                        Expressions.Add(expression)
                    End While
                End While
            End If
        End Sub

        ''' <summary>
        ''' Handles only exercise items of type SimplifyExpressionsExercise; after a confirmed edit
        ''' the answer bank entry at that exercise's index is replaced with the new solution. It
        ''' returns True only in that case.
        ''' </summary>
        Public Overrides Function EditItem(item As Item) As Boolean
            If item IsNot Nothing Then
                If item.ItemType = ItemTypeEnumeration.Exercise Then
                    Dim itemExercise As SimplifyExpressionsExercise = TryCast(item, SimplifyExpressionsExercise)
                    If itemExercise IsNot Nothing Then
                        If itemExercise.Edit() Then
                            ' Keeps the answer bank in step with the edited exercise, using the
                            ' index stored on the exercise rather than its position in Items.
                            Me.AnswerBank.ChangeAnswerBank(itemExercise.ExerciseIndex, itemExercise.Expression.Solution)
                            Return True
                        End If
                    End If
                End If
            End If
            Return False
        End Function

        ''' <summary>
        ''' Opened from the "Select Patterns" grid button; on OK the selector's pattern list
        ''' replaces Patterns and the whole set is regenerated, and it returns False with no change
        ''' if the dialog is cancelled.
        ''' </summary>
        Public Overrides Function EditElement1() As Boolean
            Using frm As New ExpressionSelector(Patterns)
                Dim result As DialogResult = frm.ShowDialog()
                If result = DialogResult.OK Then
                    ' The selector's collection is attached directly, then ExerciseSetGenerate
                    ' draws new expressions from it.
                    Patterns = frm.Patterns
                    ExerciseSetGenerate()
                    Return True
                Else
                    Return False
                End If
            End Using
        End Function

        ''' <summary>
        ''' Starts from a memberwise copy, which would share both collections, so the copy's
        ''' collection fields are replaced with clones before the base class finishes the copy.
        ''' </summary>
        Public Overrides Function Clone() As Object
            Dim instance As SimplifyExpressions =
                CType(MemberwiseClone(), SimplifyExpressions)
            ' Assigns the fields directly because Expressions is read-only, giving the copy its
            ' own expression and pattern collections.
            instance._expressions = CType(Expressions.Clone(), TCollection(Of SimplifyExpression))
            instance._patterns = CType(Patterns.Clone, TCollection(Of PatternItem))
            ' The base Clone receives the partly built copy and returns the instance that is
            ' handed back.
            instance = CType(MyBase.Clone(instance), SimplifyExpressions)
            Return instance
        End Function


#End Region

    End Class

End Namespace
