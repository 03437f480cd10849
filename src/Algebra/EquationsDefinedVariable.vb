' Builds worksheets of "evaluate each expression when the variable equals a value" exercises from
' text patterns such as "n + v", where each character of a pattern becomes a number, variable,
' exponent or symbol component. Patterns come from a patterns file, from the saved worksheet or
' from the built-in defaults, and generation draws only from active ones. GenerateNewData picks
' one variable value for the whole set, expands a random pattern for each exercise, and retries to
' meet the solution limits and avoid repeats. CreateExercises then wraps each expression in an
' exercise item. Expressions and Items are kept in the same order, and LoadExpressionsDisplay and
' RefreshStructure must run after the items exist.
Imports System.ComponentModel
Imports System.Drawing.Design
Imports System.Globalization
Imports System.IO
Imports System.Xml
Imports System.Xml.XPath
Imports ZallaLor.MathResourceStudio7.DocData
Imports ZallaLor.MathResourceStudio7.Enumerations
Imports ZallaLor.MathResourceStudio7.Items
Imports ZallaLor.MathResourceStudio7.MyCollections
Imports ZallaLor.MathResourceStudio7.MyMath
Imports ZallaLor.MathResourceStudio7.Properties
Imports ZallaLor.MathResourceStudio7.Properties.Editors
Imports ZallaLor.MathResourceStudio7.Properties.TypeConverters
Imports VisualHint.SmartPropertyGrid

Namespace Algebra
Public Class EquationsDefinedVariable
    Inherits ExerciseSet

#Region " Properties "

#Region " Fields "

    ''' <summary>
    ''' One expression per exercise, in the same order as Items. LoadExpressionsDisplay pairs them
    ''' by position, and ReadExercises appends to this collection without clearing it.
    ''' </summary>
    Private _expressions As New TCollection(Of EquationsDefinedVariableExpression)
    ''' <summary>
    ''' Each entry carries an Active flag and a pattern string, and GenerateNewData draws only from
    ''' active entries.
    ''' </summary>
    Private _patterns As New TCollection(Of PatternItem)
    ''' <summary>
    ''' Empty means no external file is in use. LoadDefaultPatterns and EditElement1 reset it to
    ''' empty when they fall back to defaults.
    ''' </summary>
    Private _patternsFilePath As String = String.Empty
    ''' <summary>
    ''' With _rangeLow, sets the inclusive range for random numbers, because draws use Next(low,
    ''' high + 1). The defaults give values 1 through 9.
    ''' </summary>
    Private _rangeHigh As Integer = 9
    Private _rangeLow As Integer = 1
    ''' <summary>
    ''' Kept as text and turned into an array by Utilities.GetDecimalPlaces in GenerateNewData.
    ''' </summary>
    Private _decimalPlaces As String = CStr(0)
    ''' <summary>
    ''' Solutions with more decimal places than this are rounded to it, and the value is also handed
    ''' to every expression.
    ''' </summary>
    Private _maxDecimalPlaces As Integer = 3
    ''' <summary>
    ''' Kept as text and turned into an array by Utilities.GetExponents in GenerateNewData.
    ''' </summary>
    Private _exponents As String = CStr(2)
    ''' <summary>
    ''' Label shown on the Edit Patterns row: either the patterns file name without its extension or
    ''' a default-patterns text.
    ''' </summary>
    Private _editPatterns As String = String.Empty
    ''' <summary>
    ''' Appended to the instructions with the chosen value, and copied into every expression by
    ''' UpdateExerciseValues.
    ''' </summary>
    Private _variableLetter As String = "y"

#End Region ' Fields

#Region " Public "

    ''' <summary>
    ''' There is no setter. GenerateNewData clears and refills this same collection, so code holding
    ''' a reference sees the new expressions.
    ''' </summary>
    Public ReadOnly Property Expressions() As TCollection(Of EquationsDefinedVariableExpression)
        Get
            Return _expressions
        End Get
    End Property

    ''' <summary>
    ''' The setter swaps in a whole new collection, as LoadDefaultPatterns and EditElement1 do.
    ''' LoadPatternsCollection and ReadPatternsCollection instead add to the existing one.
    ''' </summary>
    Public Property Patterns() As TCollection(Of PatternItem)
        Get
            Return _patterns
        End Get
        Set
            _patterns = Value
        End Set
    End Property

    <Browsable(True)>
    Public Property PatternsFilePath() As String
        Get
            Return _patternsFilePath
        End Get
        Set
            _patternsFilePath = Value
        End Set
    End Property

    ''' <summary>
    ''' The validator bounds this to -99 through 99, the same range quoted in the grid comment built
    ''' in GetProperties.
    ''' </summary>
    <Browsable(True)>
    <PropertyValidator(GetType(PropertyValidatorMinMax), -99, 99)>
    Public Property RangeHigh() As Integer
        Get
            Return _rangeHigh
        End Get
        Set
            _rangeHigh = Value
        End Set
    End Property

    <Browsable(True)>
    <PropertyValidator(GetType(PropertyValidatorMinMax), -99, 99)>
    Public Property RangeLow() As Integer
        Get
            Return _rangeLow
        End Get
        Set
            _rangeLow = Value
        End Set
    End Property

    <Browsable(True)>
    <TypeConverter(GetType(ConverterGeneric))>
    <Editor(GetType(EditorDecimalPlaces), GetType(UITypeEditor))>
    Public Property DecimalPlaces() As String
        Get
            Return _decimalPlaces
        End Get
        Set
            _decimalPlaces = Value
        End Set
    End Property

    ''' <summary>
    ''' The validator bounds this to 1 through 9, matching the comment text of the up-down row.
    ''' </summary>
    <Browsable(True)>
    <PropertyValidator(GetType(PropertyValidatorMinMax), 1, 9)>
    Public Property MaxDecimalPlaces() As Integer
        Get
            Return _maxDecimalPlaces
        End Get
        Set
            _maxDecimalPlaces = Value
        End Set
    End Property

    <Browsable(True)>
    <TypeConverter(GetType(ConverterGeneric))>
    <Editor(GetType(EditorExponents), GetType(UITypeEditor))>
    Public Property Exponents() As String
        Get
            Return _exponents
        End Get
        Set
            _exponents = Value
        End Set
    End Property


    <TypeConverter(GetType(ConverterGeneric))>
    Public Property EditPatterns() As String
        Get
            Return _editPatterns
        End Get
        Set
            _editPatterns = Value
        End Set
    End Property

    ''' <summary>
    ''' Auto-implemented and False by default. When True, GenerateNewData rejects an attempt with a
    ''' negative solution and tries again, up to its retry limit.
    ''' </summary>
    <Browsable(True)>
    <PropertyValueDisplayedAs("", "")>
    Public Property LimitNegativeSolutions() As Boolean

    ''' <summary>
    ''' When True, solutions with a fractional part are rejected in the same retry loop. A solution
    ''' counts as whole when it equals Math.Truncate of itself.
    ''' </summary>
    <Browsable(True)>
    <PropertyValueDisplayedAs("", "")>
    Public Property LimitFractionalSolutions() As Boolean

    ''' <summary>
    ''' Used for the instructions text and copied to expressions. Inside patterns the variable is
    ''' always the character "v", whatever letter is chosen here.
    ''' </summary>
    <Browsable(True)>
    <PropertyValueDisplayedAs("a", "b", "k", "n", "x", "y", "z")>
    Public Property VariableLetter() As String
        Get
            Return _variableLetter
        End Get
        Set
            _variableLetter = Value
        End Set
    End Property

    ''' <summary>
    ''' Copied onto existing expressions by UpdateExerciseValues, so a change needs only
    ''' ExerciseSetUpdate, not new numbers.
    ''' </summary>
    <Browsable(True)>
    <PropertyValueDisplayedAs("", "")>
    Public Property DotForMultiplication() As Boolean

    ''' <summary>
    ''' Like DotForMultiplication, this is a display flag that UpdateExerciseValues copies onto each
    ''' expression.
    ''' </summary>
    <Browsable(True)>
    <PropertyValueDisplayedAs("", "")>
    Public Property PreventConsecutiveSymbols() As Boolean

#End Region ' Public

#End Region ' Properties

#Region " Methods "

    ''' <summary>
    ''' Builds the grid rows between GetInitialProperties and GetFinalProperties, in display order.
    ''' Rows tagged ExerciseSetGenerate hold values that GenerateNewData reads. The two
    ''' ExerciseSetUpdate rows are flags that UpdateExerciseValues only copies onto existing
    ''' expressions. Edit Patterns is tagged Refresh. A null grid throws ArgumentNullException.
    ''' </summary>
    Public Overrides Sub GetProperties(propGrid As PropertyGrid)
        If propGrid Is Nothing Then Throw New ArgumentNullException("propGrid")

        Dim pe0 As PropertyEnumerator = Nothing
        Dim pe1 As PropertyEnumerator = Nothing

        pe0 = GetInitialProperties(propGrid)

        ' The shown value of this row is the EditPatterns label, which the load and edit code keep
        ' in step with the pattern source.
        pe1 = propGrid.AppendProperty(pe0, PropertyBuilderTypeEnumeration.Edit, "Edit Patterns", Me, "EditPatterns", "")
        pe1.Property.Feel = propGrid.GetRegisteredFeel("editbutton")
        pe1.Property.ImageIndex = 0
        pe1.Property.Tag = PropertyTagEnumeration.Refresh
        pe1.Property.Comment = "Opens the patterns editor."

        ' Formatted in the current culture with N0 and shared by both range rows, for example "-99
        ' to 99" in a culture that uses a plain minus sign.
        Dim validValues As String = (-99).ToString("N0", CultureInfo.CurrentCulture) _
            & " to " _
            & (99).ToString("N0", CultureInfo.CurrentCulture)

        pe1 = propGrid.AppendProperty(pe0, PropertyBuilderTypeEnumeration.Integer, "Range High", Me, "RangeHigh", "")
        pe1.Property.Comment = "Sets the high end of the value range. Valid values: " & validValues
        pe1.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate

        pe1 = propGrid.AppendProperty(pe0, PropertyBuilderTypeEnumeration.Integer, "Range Low", Me, "RangeLow", "")
        pe1.Property.Comment = "Sets the low end of the value range. Valid values: " & validValues
        pe1.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate

        pe1 = propGrid.AppendProperty(pe0, PropertyBuilderTypeEnumeration.EditDecimal, "Decimals", Me, "DecimalPlaces", "")
        pe1.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate
        pe1.Property.Comment = "Sets the number of decimal places in the decimal values."

        pe1 = propGrid.AppendProperty(pe0, PropertyBuilderTypeEnumeration.EditUpDown, "Decimals in Solution", Me, "MaxDecimalPlaces", "")
        pe1.Property.Feel = propGrid.GetRegisteredFeel("editupdown")
        pe1.Property.Comment = "Limits the number of decimal places appearing in the solution. Valid values: 1 to 9"
        pe1.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate

        pe1 = propGrid.AppendProperty(pe0, PropertyBuilderTypeEnumeration.Integer, "Exponents", Me, "Exponents", "")
        pe1.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate
        pe1.Property.Comment = "Sets the number of exponents."

        pe1 = propGrid.AppendProperty(pe0, PropertyBuilderTypeEnumeration.Checkbox, "Limit Negative Solutions", Me, "LimitNegativeSolutions", "")
        pe1.Property.Feel = propGrid.GetRegisteredFeel("checkbox")
        pe1.Property.Value.Look = New PropertyCheckboxLook()
        pe1.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate
        pe1.Property.Comment = "Limits negative solutions where possible."

        pe1 = propGrid.AppendProperty(pe0, PropertyBuilderTypeEnumeration.Checkbox, "Limit Fractional Solutions", Me, "LimitFractionalSolutions", "")
        pe1.Property.Feel = propGrid.GetRegisteredFeel("checkbox")
        pe1.Property.Value.Look = New PropertyCheckboxLook()
        pe1.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate
        pe1.Property.Comment = "Limits fractional solutions where possible."

        ' The "list" feel offers a choice of letters instead of free text.
        pe1 = propGrid.AppendProperty(pe0, PropertyBuilderTypeEnumeration.Integer, "Variable Letter", Me, "VariableLetter", "")
        pe1.Property.Feel = propGrid.GetRegisteredFeel("list")
        pe1.Property.Comment = "Sets the letter to represent the variable."
        pe1.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate

        pe1 = propGrid.AppendProperty(pe0, PropertyBuilderTypeEnumeration.Checkbox, "Use Dot for Multiplication", Me, "DotForMultiplication", "")
        pe1.Property.Feel = propGrid.GetRegisteredFeel("checkbox")
        pe1.Property.Value.Look = New PropertyCheckboxLook()
        pe1.Property.Tag = PropertyTagEnumeration.ExerciseSetUpdate
        pe1.Property.Comment = "Determines whether a dot is used rather than the common multiplication symbol to indicate multiplication."

        pe1 = propGrid.AppendProperty(pe0, PropertyBuilderTypeEnumeration.Checkbox, "Prevent Consecutive Symbols", Me, "PreventConsecutiveSymbols", "")
        pe1.Property.Feel = propGrid.GetRegisteredFeel("checkbox")
        pe1.Property.Value.Look = New PropertyCheckboxLook()
        pe1.Property.Tag = PropertyTagEnumeration.ExerciseSetUpdate
        pe1.Property.Comment = "If checked, negative values are automatically enclosed in parentheses to prevent consecutive symbols. Example: y+-5 becomes y+(-5)"

        GetFinalProperties(propGrid)
    End Sub

    ''' <summary>
    ''' Sets the fixed identity. ElementName becomes the root element name written by WriteElement.
    ''' </summary>
    Public Sub New()
        ElementName = "Algebra.EquationsDefinedVariable"
        Name = "Equations - Defined Variable"
        ' GenerateNewData adds the variable and its value to this text through
        ' Instructions.AppendText, for example " y = 4".
        Instructions.Text = "Evaluate each expression when:"
        Title.Text = Name
        HasAnswerBank = True
        Instructions.Visible = True
    End Sub

    ''' <summary>
    ''' Loading touches only the pattern collection; Expressions and Items are built by other
    ''' methods of this class.
    ''' </summary>
    Public Overrides Sub Load()
        LoadPatternsCollection()
    End Sub

    ''' <summary>
    ''' Chooses the pattern source in this order: a usable file path, then the patterns already
    ''' present, then the defaults. When the file loads, EditPatterns shows the file name.
    ''' </summary>
    Private Sub LoadPatternsCollection()
        'Validate file path
        Dim filePath As String = EquationsIUtilities.VerifyFilePath(PatternsFilePath)
        ' No usable path keeps the patterns read from the worksheet, if any. The other early exits
        ' (unreadable XML, wrong data file type) and an empty result fall back to the defaults.
        If filePath = String.Empty Then
            ' A worksheet that already has patterns keeps them under the default-patterns label.
            ' Only an empty collection is replaced.
            If Patterns.Count = 0 Then LoadDefaultPatterns() Else EditPatterns = "default patterns"

            Exit Sub
        End If

        'Load the selected file
        Dim xd As XmlDocument = New XmlDocument()
        ' The newly constructed document is replaced by the helper's result. A Nothing result
        ' means the file could not be read as XML.
        xd = EquationsIUtilities.GetXmlDocument(filePath)
        If xd Is Nothing Then
            LoadDefaultPatterns()

            Exit Sub
        End If

        'Validate file type
        Dim xn As XPathNavigator = xd.CreateNavigator()
        ' Rejects XML files not marked as an EquationsIPatterns data file, so another data type is
        ' never read as patterns.
        If Not XmlUtilities.DataFileTypeIsMatch(xn, "EquationsIPatterns") Then
            LoadDefaultPatterns()

            Exit Sub
        End If

        'Load patterns
        Dim pattern As PatternItem
        ' Only the first Patterns element found is used, and its element children are the
        ' individual patterns.
        Dim ssPatterns As XPathNodeIterator = xn.SelectDescendants("Patterns", "http://www.zallalor.com", True)
        ssPatterns.MoveNext()
        Dim patternsIterator As XPathNodeIterator = ssPatterns.Current.SelectChildren(XPathNodeType.Element)

        ' Patterns read here are added to whatever the collection already holds; the collection is
        ' not cleared first.
        If patternsIterator.Count > 0 Then
            Do While patternsIterator.MoveNext
                Try
                    pattern = New PatternItem()

                    ' Relies on attribute order: the first attribute is the active flag and the
                    ' second is the pattern text, the order WritePatternsCollection writes them
                    ' in.
                    patternsIterator.Current.MoveToFirstAttribute()
                    ' CBool accepts the "True" or "False" text that CStr writes. Any other text
                    ' throws InvalidCastException, and the Catch below drops that entry.
                    pattern.Active = CBool(patternsIterator.Current.Value)

                    patternsIterator.Current.MoveToNextAttribute()
                    pattern.Value = patternsIterator.Current.Value

                    Patterns.Add(pattern)
                Catch ex As InvalidCastException
                    'Incorrect data types - skip item
                End Try

                ' The navigator was left on an attribute. Moving it back to the element lets the
                ' next MoveNext step to the following sibling, and this runs even after a dropped
                ' entry.
                patternsIterator.Current.MoveToParent()
            Loop
        End If

        ' If no entry survived, the defaults replace the empty result. For example, a file
        ' "MyPatterns.xml" is labelled "MyPatterns".
        If Patterns.Count > 0 Then
            EditPatterns = Path.GetFileNameWithoutExtension(PatternsFilePath)
        Else
            LoadDefaultPatterns()
        End If
    End Sub

    ''' <summary>
    ''' Clearing the file path means a later Load takes the no-path branch and keeps these patterns
    ''' rather than rereading a file.
    ''' </summary>
    Private Sub LoadDefaultPatterns()
        Patterns = EquationsIUtilities.GetDefaultPatterns()
        EditPatterns = "default patterns"
        PatternsFilePath = String.Empty
    End Sub

    ''' <summary>
    ''' Order matters. New expressions must exist before items wrap them, and display flags must be
    ''' copied before SetDisplayValue renders. The base class runs last.
    ''' </summary>
    Public Overrides Sub ExerciseSetGenerate()
        GenerateNewData()
        CreateExercises()
        UpdateExerciseValues()
        LoadExpressionsDisplay()

        MyBase.ExerciseSetGenerate()
    End Sub

    ''' <summary>
    ''' Keeps the current numbers and answers; it only reapplies the display flags and renders
    ''' again.
    ''' </summary>
    Public Overrides Sub ExerciseSetUpdate()
        UpdateExerciseValues()
        LoadExpressionsDisplay()

        MyBase.ExerciseSetUpdate()
    End Sub

    ''' <summary>
    ''' Rebuilds items around the existing Expressions, such as those filled by ReadExercises,
    ''' without generating new numbers. Layout runs before the base class receives the width.
    ''' </summary>
    Public Overrides Sub SetupAfterOpen(ByVal width As Integer)
        CreateExercises()
        LoadExpressionsDisplay()
        RefreshStructure()

        MyBase.SetupAfterOpen(width)
    End Sub

    ''' <summary>
    ''' Fills Expressions with NumberOfExercises new expressions. One variable value is drawn for
    ''' the whole set. Each pattern is then expanded character by character into ParseComponents,
    ''' solved, checked against the solution limits, rounded, and compared with earlier expressions
    ''' to avoid repeats.
    ''' </summary>
    Public Overrides Sub GenerateNewData()
        Dim low As Integer = RangeLow
        Dim high As Integer = RangeHigh

        'Set low value to minimum for range positive to positive and negative to negative
        low = Utilities.CheckMinValue(low, high)

        '***************************************************************************

        Dim activePatterns As New ArrayList()

        ' Inactive patterns are skipped. If none are active, the fixed pattern "n + v" is used so
        ' generation can still go ahead.
        For Each pattern As PatternItem In Patterns
            If pattern.Active Then
                activePatterns.Add(pattern.Value)
            End If
        Next

        If activePatterns.Count = 0 Then
            activePatterns.Add("n + v")
        End If

        '***************************************************************************

        Dim tempExpression As EquationsDefinedVariableExpression

        ' Expressions is rebuilt from empty, so earlier expressions are discarded.
        Expressions.Clear()

        For i As Integer = 0 To NumberOfExercises - 1
            tempExpression = New EquationsDefinedVariableExpression()
            tempExpression.MaxDecimalPlaces = MaxDecimalPlaces

            ' Next(count) returns 0 to count - 1, so any active pattern can be picked, and the
            ' same pattern may be picked for several exercises.
            Dim index As Integer = My.Forms.FormWorkspace.MyRandom.Next(activePatterns.Count)
            tempExpression.Pattern = CStr(activePatterns(index))

            Expressions.Add(tempExpression)
        Next

        'Get exponents and decimal places
        Dim arExponents() As Integer = Utilities.GetExponents(Me.Exponents, 100)
        Dim arDecimalPlaces() As Integer = Utilities.GetDecimalPlaces(Me.DecimalPlaces, 100)

        'Instantiate variables
        Dim p As String = String.Empty
        Dim valueDecimal As String = String.Empty
        Dim valueExponent As String = String.Empty
        Dim lastSymbol As String = String.Empty
        Dim remainingText As String = String.Empty
        Dim hasFraction As Boolean

        ' Counts expressions that could not be made unique. A non-zero count sets ShowDuplicates
        ' at the end.
        DuplicateCount = 0

        'Generate new variable value
        Dim multiplier As Decimal = 0.6D
        Dim valueVariable As Integer
        Dim cycleCount As Integer = 0

        Do
            multiplier += 0.1D
            valueVariable = CInt(high * multiplier) + 1

            If valueVariable >= low Then
                valueVariable = My.Forms.FormWorkspace.MyRandom.Next(low, valueVariable)

                If valueVariable <> 0 Then
                    Exit Do
                Else
                    cycleCount += 1

                    If cycleCount > 10 Then
                        Exit Do
                    End If
                End If
            End If
        Loop

        ' The letter appears only in the instructions; inside patterns the variable is always "v".
        Instructions.AppendText = " " & VariableLetter & " = " & CStr(valueVariable)

        For i As Integer = 0 To Expressions.Count - 1
            tempExpression = Expressions(i)

            'Strip spaces from the first expression
            tempExpression.Pattern = StringUtilities.StripSpaces(tempExpression.Pattern)
            ' Any "/" marks the pattern as a fraction. That turns on zero avoidance and the factor
            ' or multiple choices for "n" below.
            If tempExpression.Pattern.IndexOf("/", StringComparison.Ordinal) > -1 Then
                hasFraction = True
            Else
                hasFraction = False
            End If

            'Loop until finding an expression that is unique
            For a As Integer = 0 To 20

                'Loop to handle negative/fractional solutions
                For b As Integer = 0 To 20
                    ' Each inner attempt (at most 21, inside at most 21 uniqueness attempts)
                    ' rebuilds the components from scratch, so nothing from a rejected attempt
                    ' carries over.
                    tempExpression.ParseComponents.Clear()
                    lastSymbol = String.Empty
                    ' remainingText loses one character per step, so at each character it holds
                    ' only the text after it. lastSymbol holds up to four characters before it.
                    remainingText = tempExpression.Pattern

                    'Continue parsing while characters remain
                    For e As Integer = 0 To tempExpression.Pattern.Length() - 1
                        'Get current character
                        p = tempExpression.Pattern.Substring(e, 1)

                        'Remove current character from string
                        remainingText = remainingText.Substring(1)

                        'Check current character for special component type
                        Select Case p

                            ' Every "v" gets the same value drawn above, so all expressions in the
                            ' set share one variable value.
                            Case "v"
                                Dim cpt As New ParseComponent(AlgebraComponentTypeEnumeration.Variable, CStr(valueVariable))
                                tempExpression.ParseComponents.Add(cpt)

                            Case "n"
                                Dim valueNumber As Integer
                                Dim cycleLimit As Integer = 0

                                ' In a fractional pattern a zero number is redrawn, up to eleven
                                ' times, and then kept.
                                If hasFraction Then
                                    Do
                                        ' Spaces were stripped, so adjacency can be matched
                                        ' exactly. In "{v}/{n}" the four characters before n are
                                        ' "v}/{", so n uses GetRandomFactor of the variable. In
                                        ' "{n}/{v}" the text after n starts with "}/{v", so n uses
                                        ' GetRandomMultiple with high * 5.
                                        If lastSymbol.StartsWith("v}/{") Then
                                            valueNumber = Utilities.GetRandomFactor(valueVariable)
                                        ElseIf remainingText.StartsWith("}/{v") Then
                                            valueNumber = Utilities.GetRandomMultiple(valueVariable, high * 5)
                                        Else
                                            ' Other positions in a fractional pattern draw from
                                            ' the normal inclusive range.
                                            valueNumber = My.Forms.FormWorkspace.MyRandom.Next(low, high + 1)
                                        End If

                                        If valueNumber <> 0 Then
                                            Exit Do
                                        Else
                                            cycleLimit += 1

                                            If cycleLimit > 10 Then
                                                Exit Do
                                            End If
                                        End If
                                    Loop
                                Else
                                    ' Without a fraction zero is allowed; for example, a range of
                                    ' -5 to 5 can yield 0.
                                    valueNumber = My.Forms.FormWorkspace.MyRandom.Next(low, high + 1)
                                End If

                                Dim cpt As New ParseComponent(AlgebraComponentTypeEnumeration.NumberInteger, CStr(valueNumber))
                                tempExpression.ParseComponents.Add(cpt)

                            ' Draws an integer in the range and scales it to a decimal with
                            ' GetDecimalValue. In fractional patterns a zero base is avoided the
                            ' same way as for "n".
                            Case "d"
                                Dim valueDecimalBase As Integer
                                Dim cycleLimit As Integer = 0

                                If hasFraction Then
                                    Do
                                        valueDecimalBase = My.Forms.FormWorkspace.MyRandom.Next(low, high + 1)

                                        If valueDecimalBase <> 0 Then
                                            Exit Do
                                        Else
                                            cycleLimit += 1

                                            If cycleLimit > 10 Then
                                                Exit Do
                                            End If
                                        End If
                                    Loop
                                Else
                                    valueDecimalBase = My.Forms.FormWorkspace.MyRandom.Next(low, high + 1)
                                End If

                                ' The number of decimal places for this component comes from the
                                ' array built before the loop.
                                Dim dpc As Integer = arDecimalPlaces(Utilities.GetDecimalCounter)
                                valueDecimal = GetDecimalValue(valueDecimalBase, dpc)

                                Dim cpt As New ParseComponent(AlgebraComponentTypeEnumeration.NumberDecimal, valueDecimal)
                                tempExpression.ParseComponents.Add(cpt)

                            Case "e"
                                valueExponent = CStr(arExponents(Utilities.GetDecimalCounter))

                                Dim cpt As New ParseComponent(AlgebraComponentTypeEnumeration.Exponent, valueExponent)
                                tempExpression.ParseComponents.Add(cpt)

                            ' Brackets and operator characters become components whose value is
                            ' the character itself.
                            Case "("
                                Dim cpt As New ParseComponent(AlgebraComponentTypeEnumeration.LeftParenthesis, p)
                                tempExpression.ParseComponents.Add(cpt)

                            Case ")"
                                Dim cpt As New ParseComponent(AlgebraComponentTypeEnumeration.RightParenthesis, p)
                                tempExpression.ParseComponents.Add(cpt)

                            Case "*"
                                Dim cpt As New ParseComponent(AlgebraComponentTypeEnumeration.SymbolMultiply, p)
                                tempExpression.ParseComponents.Add(cpt)

                            Case "/"
                                Dim cpt As New ParseComponent(AlgebraComponentTypeEnumeration.SymbolDivision, p)
                                tempExpression.ParseComponents.Add(cpt)

                            Case "+"
                                Dim cpt As New ParseComponent(AlgebraComponentTypeEnumeration.SymbolAddition, p)
                                tempExpression.ParseComponents.Add(cpt)

                            Case "-"
                                Dim cpt As New ParseComponent(AlgebraComponentTypeEnumeration.SymbolSubtraction, p)
                                tempExpression.ParseComponents.Add(cpt)

                            Case "["
                                Dim cpt As New ParseComponent(AlgebraComponentTypeEnumeration.LeftBracket, p)
                                tempExpression.ParseComponents.Add(cpt)

                            Case "]"
                                Dim cpt As New ParseComponent(AlgebraComponentTypeEnumeration.RightBracket, p)
                                tempExpression.ParseComponents.Add(cpt)

                            Case "{"
                                Dim cpt As New ParseComponent(AlgebraComponentTypeEnumeration.LeftCurlyBrace, p)
                                tempExpression.ParseComponents.Add(cpt)

                            Case "}"
                                Dim cpt As New ParseComponent(AlgebraComponentTypeEnumeration.RightCurlyBrace, p)
                                tempExpression.ParseComponents.Add(cpt)

                            ' "=" and spaces add no component, and characters outside these cases
                            ' are ignored as well, but all of them still enter lastSymbol below.
                            Case "="

                            Case " "

                        End Select

                        'Add character to last symbol indicator
                        lastSymbol &= p

                        'Remove any extra characters when over 4 characters
                        If lastSymbol.Length > 4 Then
                            ' Keeps a sliding window of the last four characters; for example,
                            ' "{v}/{" becomes "v}/{".
                            lastSymbol = lastSymbol.Substring(1)
                        End If
                    Next

                    'Set the ParseValue property
                    tempExpression.SetParseValue()

                    ' A failed calculation also leads to another attempt. If all 21 attempts are
                    ' rejected, the last one is kept as it stands.
                    If tempExpression.CalculateSolution() Then
                        If LimitNegativeSolutions AndAlso tempExpression.SolutionValue < 0.0D Then
                            'Value is NOT valid

                        ElseIf LimitFractionalSolutions AndAlso tempExpression.SolutionValue <> Math.Truncate(tempExpression.SolutionValue) Then
                            'Value is NOT valid

                        Else
                            'Value is valid
                            Exit For
                        End If
                    End If
                Next
                '----------------------------------------------------------------------------------

                'Fix number of decimal composite values in the solution
                If Utilities.GetNumberOfDecimalPlaces(tempExpression.SolutionValue) > MaxDecimalPlaces Then
                    ' With MaxDecimalPlaces = 3, 0.33333 becomes 0.333. Math.Round on a Decimal
                    ' rounds midpoints to even.
                    tempExpression.SolutionValue = Math.Round(tempExpression.SolutionValue, MaxDecimalPlaces)
                End If

                'FINALLY set the solution member formatted for the current culture
                tempExpression.Solution = Utilities.NumberToCurrentCultureFormat(tempExpression.SolutionValue)

                '***************************************************************************

                'Check for existence of current expression and break if it is unique
                Dim duplicate As Boolean

                ' Compares only with expressions already accepted (indexes below i). Two
                ' expressions are duplicates when they have the same number of components and
                ' equal Value text at every position.
                For j As Integer = 0 To i - 1
                    If tempExpression.ParseComponents.Count = Expressions(j).ParseComponents.Count Then
                        duplicate = True

                        For k As Integer = 0 To tempExpression.ParseComponents.Count - 1

                            ' Only the Value text is compared; component types take no part.
                            If tempExpression.ParseComponents(k).Value <> Expressions(j).ParseComponents(k).Value Then
                                duplicate = False
                                Exit For
                            End If
                        Next

                        If duplicate Then Exit For
                    Else
                        duplicate = False
                    End If
                Next

                ' A unique expression ends the uniqueness attempts for this exercise.
                If Not duplicate Then Exit For

                ' When low equals high every drawn number is the same, so repeats cannot be
                ' avoided. Retries stop at attempt 10 and the expression is counted as a
                ' duplicate.
                If low = high And a = 10 Then
                    DuplicateCount += 1
                    Exit For
                End If

                ' The last allowed attempt keeps the duplicate and counts it. Earlier attempts
                ' clear the components and try again.
                If a = 20 Then
                    DuplicateCount += 1
                Else
                    tempExpression.ParseComponents.Clear()
                End If
            Next
        Next

        If DuplicateCount > 0 Then
            ShowDuplicates = True
        End If
    End Sub

    ''' <summary>
    ''' Scales an integer down by 10 to the power of decimalPlace and formats it with that many
    ''' places. Example: 37 with 2 places gives 0.37, and with 0 places it stays 37.
    ''' </summary>
    Private Shared Function GetDecimalValue(ByVal value As Integer, ByVal decimalPlace As Integer) As String

        Dim pwr As Double = 0.1 ^ decimalPlace
        Dim d As Decimal = value * CDec(pwr)
        Return Utilities.FormatNumber(d, decimalPlace, False)
    End Function

    ''' <summary>
    ''' Clears Items and adds one exercise per expression in the same order, the pairing that
    ''' LoadExpressionsDisplay depends on.
    ''' </summary>
    Private Sub CreateExercises()
        Items.Clear()

        Dim exerciseItem As EquationsDefinedVariableExercise

        For Each expression As EquationsDefinedVariableExpression In Expressions
            exerciseItem = New EquationsDefinedVariableExercise(expression)
            Items.Add(exerciseItem)
        Next
    End Sub

    ''' <summary>
    ''' The base refresh runs first, then this class's layout.
    ''' </summary>
    Public Overrides Sub Refresh()
        MyBase.Refresh()
        RefreshStructure()
    End Sub

    ''' <summary>
    ''' Copies only the display flags, which change neither the numbers nor the solutions.
    ''' </summary>
    Private Sub UpdateExerciseValues()
        For Each expression As EquationsDefinedVariableExpression In Expressions
            expression.VariableLetter = VariableLetter
            expression.DotForMultiplication = DotForMultiplication
            expression.PreventConsecutiveSymbols = PreventConsecutiveSymbols
        Next
    End Sub

    ''' <summary>
    ''' Renders each expression, then points each item at the expression with the same index. There
    ''' must be at least as many expressions as items, and every item must be an
    ''' EquationsDefinedVariableExercise for the CType to succeed.
    ''' </summary>
    Private Sub LoadExpressionsDisplay()
        For Each expression As EquationsDefinedVariableExpression In Expressions
            expression.MaxDecimalPlaces = MaxDecimalPlaces
            expression.SetDisplayValue()
        Next

        ' i starts at 0, the default for an Integer, and tracks the item's position.
        Dim i As Integer
        Dim exerciseItem As EquationsDefinedVariableExercise

        For Each currentItem As Item In Items
            exerciseItem = CType(currentItem, EquationsDefinedVariableExercise)

            exerciseItem.Expression = Expressions(i)
            i += 1
        Next
    End Sub

    ''' <summary>
    ''' Applies fonts and colours and sets the shared answer lines. Each item's dimensions are
    ''' calculated in a separate pass afterwards, so sizes reflect the final answer-line width.
    ''' </summary>
    Private Sub RefreshStructure()
        Dim exerciseItem As EquationsDefinedVariableExercise

        For Each currentItem As Item In Items
            exerciseItem = CType(currentItem, EquationsDefinedVariableExercise)

            exerciseItem.RefreshStructureFormat(Appearance.MyFont, Appearance.MyColor, Appearance.MyKeyColor)
            exerciseItem.RefreshExerciseNumber(Numbering.MyFont, Numbering.MyColor)
        Next

        SetAnswerLines()

        For Each currentItem As Item In Items
            exerciseItem = CType(currentItem, EquationsDefinedVariableExercise)
            exerciseItem.CalculateDimensions()
        Next
    End Sub

    ''' <summary>
    ''' Works in two passes: find the widest answer label, then give every exercise that width.
    ''' Example: label widths 40, 55 and 48 give all three lines a width of 55.
    ''' </summary>
    Private Sub SetAnswerLines()
        Dim ex As Exercise
        Dim maxWidth As Integer
        Dim w As Integer

        For Each currentItem As Item In Items
            ex = CType(currentItem, Exercise)

            w = ex.AcquireAnswerLabelWidth
            If w > maxWidth Then maxWidth = w
        Next

        For Each currentItem As Item In Items
            ex = CType(currentItem, Exercise)

            ex.AnswerLineWidth = maxWidth
            ex.SetAnswerLineOptions(Appearance.AnswerLines)
        Next
    End Sub


#Region " Xml "

    ''' <summary>
    ''' Writes the root element named by ElementName, then the general properties, the pattern
    ''' collection, the base appearance and numbering data, and an Exercises element holding each
    ''' item's own XML. ReadElement finds Patterns and Exercises as descendants of this root.
    ''' </summary>
    Public Overrides Function WriteElement(ByVal writer As XmlWriter) As XmlWriter
        If writer Is Nothing Then Throw New ArgumentNullException("writer")

        writer.WriteStartElement(ElementName, "http://www.zallalor.com")

        'General properties
        writer = XmlUtilities.WriteProperties(writer, Me, "General")
        'Patterns collection
        writer = WritePatternsCollection(writer)
        'Appearance & numbering properites
        writer = MyBase.WriteElement(writer)

        'Exercises
        writer.WriteStartElement("Exercises", "http://www.zallalor.com")
        Dim exerciseItem As EquationsDefinedVariableExercise

        For Each currentItem As Item In Items
            exerciseItem = CType(currentItem, EquationsDefinedVariableExercise)
            writer = exerciseItem.WriteXml(writer)
        Next

        writer.WriteEndElement()  'Exercises
        writer.WriteEndElement()  'ElementName
        Return writer
    End Function

    ''' <summary>
    ''' Writes settings only, with no patterns and no exercises.
    ''' </summary>
    Public Overrides Function WriteOptions(ByVal writer As XmlWriter) As XmlWriter
        If writer Is Nothing Then Throw New ArgumentNullException("writer")

        'General properties
        writer = XmlUtilities.WriteProperties(writer, Me, "General")
        'Answer bank properties
        writer = MyBase.WriteOptions(writer)

        Return writer
    End Function

    ''' <summary>
    ''' Reads the general properties first, so MaxDecimalPlaces is already restored when
    ''' ReadExercises hands it to each expression. Saved patterns replace the current ones, while
    ''' expressions are appended.
    ''' </summary>
    Public Overrides Sub ReadElement(ByVal iterator As XPathNodeIterator)
        'Exit if there are no options to read or no data type
        If iterator Is Nothing Then Exit Sub

        'General properties
        XmlUtilities.ReadProperties(iterator, Me, "General", False)
        'Patterns selected in PatternsEditor
        Dim ssPatterns As XPathNodeIterator = iterator.Current.SelectDescendants("Patterns", "http://www.zallalor.com", True)
        ReadPatternsCollection(ssPatterns)
        'ExerciseSet items
        Dim ssExercises As XPathNodeIterator = iterator.Current.SelectDescendants("Exercises", "http://www.zallalor.com", True)
        ReadExercises(ssExercises)
        'Appearance & numbering properites
        MyBase.ReadElement(iterator)
    End Sub

    Public Overrides Sub ReadOptions(ByVal iterator As XPathNodeIterator)
        'Exit if there are no options to read or no data type
        If iterator Is Nothing Then Exit Sub

        'General properties
        XmlUtilities.ReadProperties(iterator, Me, "General", False)
        'Answer bank properties
        MyBase.ReadOptions(iterator)
    End Sub

    ''' <summary>
    ''' Each Pattern element carries "active" and then "value", and both readers depend on that
    ''' attribute order. CStr writes the flag as "True" or "False", which CBool reads back.
    ''' </summary>
    Private Function WritePatternsCollection(ByVal writer As XmlWriter) As XmlWriter
        writer.WriteStartElement("Patterns", "http://www.zallalor.com")

        For Each p As PatternItem In Patterns
            writer.WriteStartElement("Pattern")

            writer.WriteAttributeString("active", CStr(p.Active))
            writer.WriteAttributeString("value", p.Value)

            writer.WriteEndElement()  'PatternItem
        Next

        writer.WriteEndElement()  'PatternsCollection
        Return writer
    End Function

    ''' <summary>
    ''' Clears the patterns, then reads each child of the first Patterns element, taking the first
    ''' attribute as the active flag and the second as the text. There is no Catch here, unlike
    ''' LoadPatternsCollection, so a non-Boolean active value throws out of this method.
    ''' </summary>
    Private Sub ReadPatternsCollection(ByVal iteratorPatterns As XPathNodeIterator)
        'Exit if there is no iterator
        If iteratorPatterns Is Nothing Then Exit Sub

        Patterns.Clear()

        'Load latest templates design
        iteratorPatterns.MoveNext()

        'Traverse all "properties" elements in the saved file
        iteratorPatterns = iteratorPatterns.Current.SelectChildren(XPathNodeType.Element)

        If iteratorPatterns.Count > 0 Then
            Dim pattern As PatternItem
            Dim patternsIterator As XPathNodeIterator

            Do While iteratorPatterns.MoveNext
                pattern = New PatternItem()
                patternsIterator = iteratorPatterns.Current.SelectChildren(XPathNodeType.Element)

                patternsIterator.Current.MoveToFirstAttribute()
                pattern.Active = CBool(patternsIterator.Current.Value)

                patternsIterator.Current.MoveToNextAttribute()
                pattern.Value = patternsIterator.Current.Value

                Patterns.Add(pattern)
            Loop
        End If
    End Sub

    ''' <summary>
    ''' The saved layout is two levels deep: each child of the Exercises element has its own
    ''' children, and each of those is read into one new expression. MaxDecimalPlaces is set before
    ''' ReadXml runs.
    ''' </summary>
    Private Sub ReadExercises(ByVal iteratorExercises As XPathNodeIterator)
        iteratorExercises.MoveNext()

        'Traverse all "Exercise" elements in the saved file
        iteratorExercises = iteratorExercises.Current.SelectChildren(XPathNodeType.Element)

        If iteratorExercises.Count > 0 Then
            Dim exercises As XPathNodeIterator
            Dim expression As EquationsDefinedVariableExpression

            Do While iteratorExercises.MoveNext
                exercises = iteratorExercises.Current.SelectChildren(XPathNodeType.Element)

                Do While exercises.MoveNext
                    expression = New EquationsDefinedVariableExpression()
                    expression.MaxDecimalPlaces = MaxDecimalPlaces
                    expression.ReadXml(exercises)

                    Expressions.Add(expression)
                Loop
            Loop
        End If
    End Sub

#End Region ' Xml

#Region " Item Edit "

    ''' <summary>
    ''' Accepts only exercise items of this class. When Edit returns True, the answer bank entry at
    ''' the exercise's index is replaced with the expression's current Solution and True is
    ''' returned.
    ''' </summary>
    Public Overrides Function EditItem(ByVal item As Item) As Boolean
        If item Is Nothing Then Return False
        If item.ItemType <> ItemTypeEnumeration.Exercise Then Return False

        Dim ex As EquationsDefinedVariableExercise = TryCast(item, EquationsDefinedVariableExercise)

        If ex IsNot Nothing Then
            If ex.Edit Then
                AnswerBank.ChangeAnswerBank(ex.ExerciseIndex, ex.Expression.Solution)
                Return True
            Else
                Return False
            End If
        Else
            Return False
        End If
    End Function

#End Region ' Item Edit

#Region " Element Edit "

    Public Overrides Function EditElement1() As Boolean
        ' The editor works on a clone of the patterns, so cancelling leaves Patterns unchanged. On
        ' OK the editor's patterns are cloned back, the label and path are set, and the set is
        ' regenerated. True is returned only on OK, and the Using block disposes the editor either
        ' way.
        Using pe As New PatternsEditor(CType(Patterns.Clone(), TCollection(Of PatternItem)), PatternsFilePath)
            'Set patterns-specific properties
            pe.RangeHigh = RangeHigh
            pe.RangeLow = RangeLow
            pe.DecimalPlaces = DecimalPlaces
            pe.MaxDecimalPlaces = MaxDecimalPlaces
            pe.Exponents = Exponents

            pe.LimitFractionalSolutions = LimitFractionalSolutions
            pe.LimitNegativeSolutions = LimitNegativeSolutions
            pe.VariableLetter = VariableLetter
            pe.PreventConsecutiveSymbols = PreventConsecutiveSymbols
            pe.DotForMultiplication = DotForMultiplication

            Dim result As DialogResult = pe.ShowDialog()

            If result = DialogResult.OK Then
                'Update patterns
                Patterns = CType(pe.Patterns.Clone(), TCollection(Of PatternItem))
                PatternsFilePath = pe.PatternsFilePath

                ' An empty path, or one that does not exist, falls back to the default label and
                ' clears the path.
                If File.Exists(PatternsFilePath) Then
                    EditPatterns = Path.GetFileNameWithoutExtension(PatternsFilePath)
                Else
                    EditPatterns = "default templates"
                    PatternsFilePath = String.Empty
                End If

                'Regenerate exercise set
                ExerciseSetGenerate()

                Return True
            End If
        End Using

        Return False
    End Function

#End Region ' Element Edit

#Region " Cloning "

    ''' <summary>
    ''' MemberwiseClone copies only references, so the expression and pattern collections are
    ''' replaced with the results of their own Clone methods. MyBase.Clone(es) then completes the
    ''' base part of the copy.
    ''' </summary>
    Public Overrides Function Clone() As Object
        Dim es As EquationsDefinedVariable = CType(Me.MemberwiseClone(), EquationsDefinedVariable)

        es._expressions = CType(Expressions.Clone(), TCollection(Of EquationsDefinedVariableExpression))
        es._patterns = CType(Patterns.Clone(), TCollection(Of PatternItem))

        es = CType(MyBase.Clone(es), EquationsDefinedVariable)

        Return es
    End Function

#End Region ' Cloning

#End Region ' Methods

End Class
End Namespace
