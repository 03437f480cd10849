' Generates, displays, edits and stores a worksheet of single-variable equation exercises built
' from character patterns. Patterns come from a patterns file, from the saved worksheet, or from
' the EquationsIUtilities defaults. GenerateNewData picks an active pattern for each exercise and
' fills it with random values until the solution passes the solution limits, while trying to keep
' it different from earlier exercises; the results go into Expressions. CreateExercises then wraps
' each expression in an EquationsIExercise item in the same order. UpdateExerciseValues applies
' the letter, side and symbol settings, and LoadExpressionsDisplay renders the text and reattaches
' each item to the expression at its position. WriteElement and ReadElement save and restore the
' settings, patterns and expressions, after which SetupAfterOpen rebuilds the items from the
' restored expressions.
Imports ZallaLor.MathResourceStudio7.MyCollections

Imports System.Drawing.Design
Imports System.ComponentModel
Imports VisualHint.SmartPropertyGrid

Imports ZallaLor.MathResourceStudio7.Enumerations
Imports ZallaLor.MathResourceStudio7.Items


Namespace Algebra
    ''' <summary>
    ''' Expressions and the base class Items are kept in step by position, so any code that adds or
    ''' removes expressions must rebuild Items through CreateExercises before LoadExpressionsDisplay
    ''' runs.
    ''' </summary>
    Public Class EquationsI
        Inherits DocData.ExerciseSet

#Region " Member Variables, Properties "

        ''' <summary>
        ''' Holds one generated equation per exercise. Items holds an EquationsIExercise for each,
        ''' in the same order, and LoadExpressionsDisplay relies on that order to reconnect them.
        ''' </summary>
        Private _expressions As New TCollection(Of EquationsExpression)
        Public ReadOnly Property Expressions() As TCollection(Of EquationsExpression)
            Get
                Return _expressions
            End Get
        End Property

        ''' <summary>
        ''' Each PatternItem pairs an Active flag with a pattern string. GenerateNewData turns v
        ''' into a variable, n into an integer, d into a decimal and e into an exponent, and copies
        ''' the symbols ( ) [ ] { } * / + -; any other character adds no component.
        ''' </summary>
        Private _patterns As New TCollection(Of PatternItem)
        Public Property Patterns() As TCollection(Of PatternItem)
            Get
                Return _patterns
            End Get
            Set(ByVal Value As TCollection(Of PatternItem))
                _patterns = Value
            End Set
        End Property

        ''' <summary>
        ''' Empty means the patterns did not come from a file. LoadDefaultPatterns and EditElement1
        ''' both reset it to empty when falling back to defaults.
        ''' </summary>
        Private _patternsFilePath As String = String.Empty
        <Browsable(True)>
        Public Property PatternsFilePath() As String
            Get
                Return _patternsFilePath
            End Get
            Set(ByVal Value As String)
                _patternsFilePath = Value
            End Set
        End Property

        ''' <summary>
        ''' Upper end of the random draws in GenerateNewData. It is inclusive because each draw uses
        ''' Next(low, high + 1), so the defaults 1 and 9 give values 1 to 9.
        ''' </summary>
        Private _rangeHigh As Integer = 9
        <Browsable(True),
        PropertyValidator(GetType(PropertyValidatorMinMax), -99, 99)>
        Public Property RangeHigh() As Integer
            Get
                Return _rangeHigh
            End Get
            Set(ByVal Value As Integer)
                _rangeHigh = Value
            End Set
        End Property

        ''' <summary>
        ''' Lower end of the same inclusive draw range. Random.Next needs its lower bound not above
        ''' its upper bound, so GenerateNewData passes the pair through CheckMinValue before using
        ''' them.
        ''' </summary>
        Private _rangeLow As Integer = 1
        <Browsable(True),
        PropertyValidator(GetType(PropertyValidatorMinMax), -99, 99)>
        Public Property RangeLow() As Integer
            Get
                Return _rangeLow
            End Get
            Set(ByVal Value As Integer)
                _rangeLow = Value
            End Set
        End Property

        ''' <summary>
        ''' Held as a string and handed to MyMath.Utilities.GetDecimalPlaces. The Integer array that
        ''' call returns supplies the decimal place count for each d in a pattern.
        ''' </summary>
        Private _decimalPlaces As String = 0
        <Browsable(True),
        TypeConverter(GetType(Properties.TypeConverters.ConverterGeneric)),
        Editor(GetType(Properties.Editors.EditorDecimalPlaces), GetType(UITypeEditor))>
        Public Property DecimalPlaces() As String
            Get
                Return _decimalPlaces
            End Get
            Set(ByVal Value As String)
                _decimalPlaces = Value
            End Set
        End Property

        ''' <summary>
        ''' Cap on decimal places in a solution. A solution with more places is rounded to this
        ''' many, and each expression also receives this value before display.
        ''' </summary>
        Private _maxDecimalPlaces As Integer = 3
        <Browsable(True),
        PropertyValidator(GetType(PropertyValidatorMinMax), 1, 9)>
        Public Property MaxDecimalPlaces() As Integer
            Get
                Return _maxDecimalPlaces
            End Get
            Set(ByVal Value As Integer)
                _maxDecimalPlaces = Value
            End Set
        End Property

        ''' <summary>
        ''' Held as a string and handed to MyMath.Utilities.GetExponents. The resulting array
        ''' supplies the value for each e in a pattern.
        ''' </summary>
        Private _exponents As String = 2
        <Browsable(True),
        TypeConverter(GetType(Properties.TypeConverters.ConverterGeneric)),
        Editor(GetType(Properties.Editors.EditorExponents), GetType(UITypeEditor))>
        Public Property Exponents() As String
            Get
                Return _exponents
            End Get
            Set(ByVal Value As String)
                _exponents = Value
            End Set
        End Property

        ''' <summary>
        ''' Label shown on the Edit Patterns grid row. It holds either the patterns file name
        ''' without extension or a default-patterns text when no file is in use.
        ''' </summary>
        Private _editPatterns As String = String.Empty
        <TypeConverter(GetType(Properties.TypeConverters.ConverterGeneric))>
        Public Property EditPatterns() As String
            Get
                Return _editPatterns
            End Get
            Set(ByVal Value As String)
                _editPatterns = Value
            End Set
        End Property

        ''' <summary>
        ''' Mixed lets UpdateExerciseValues pick left or right separately for each expression.
        ''' </summary>
        Private _variableSide As VariableSideEnumeration = VariableSideEnumeration.LeftSide
        <Browsable(True),
        PropertyValueDisplayedAs("Left Side", "Right Side", "Mixed")>
        Public Property VariableSide() As VariableSideEnumeration
            Get
                Return _variableSide
            End Get
            Set(ByVal Value As VariableSideEnumeration)
                _variableSide = Value
            End Set
        End Property

        ''' <summary>
        ''' When set, GenerateNewData redraws an expression whose solution is below zero, up to its
        ''' retry limit.
        ''' </summary>
        Private _limitNegativeSolutions As Boolean
        <Browsable(True),
        PropertyValueDisplayedAs("", "")>
        Public Property LimitNegativeSolutions() As Boolean
            Get
                Return _limitNegativeSolutions
            End Get
            Set(ByVal Value As Boolean)
                _limitNegativeSolutions = Value
            End Set
        End Property

        ''' <summary>
        ''' When set, GenerateNewData redraws a solution with a nonzero part after the decimal
        ''' point, up to the same retry limit.
        ''' </summary>
        Private _limitFractionalSolutions As Boolean
        <Browsable(True),
        PropertyValueDisplayedAs("", "")>
        Public Property LimitFractionalSolutions() As Boolean
            Get
                Return _limitFractionalSolutions
            End Get
            Set(ByVal Value As Boolean)
                _limitFractionalSolutions = Value
            End Set
        End Property

        ''' <summary>
        ''' Holds one or more letters separated by '|'. UpdateExerciseValues picks one at random per
        ''' expression, so "x|y" gives each equation either x or y.
        ''' </summary>
        Private _variableLetters As String = "y"
        <Browsable(True),
        TypeConverter(GetType(Properties.TypeConverters.ConverterGeneric)),
        Editor(GetType(Properties.Editors.EditorVariableLetters), GetType(UITypeEditor))>
        Public Property VariableLetters() As String
            Get
                Return _variableLetters
            End Get
            Set(ByVal Value As String)
                _variableLetters = Value
            End Set
        End Property

        ''' <summary>
        ''' Copied to each expression by UpdateExerciseValues, so changing it needs no regeneration.
        ''' </summary>
        Private _dotForMultiplication As Boolean
        <Browsable(True),
        PropertyValueDisplayedAs("", "")>
        Public Property DotForMultiplication() As Boolean
            Get
                Return _dotForMultiplication
            End Get
            Set(ByVal Value As Boolean)
                _dotForMultiplication = Value
            End Set
        End Property

        ''' <summary>
        ''' Also copied per expression by UpdateExerciseValues; the grid comment shows its effect,
        ''' y+-5 shown as y+(-5).
        ''' </summary>
        Private _preventConsecutiveSymbols As Boolean
        <Browsable(True),
        PropertyValueDisplayedAs("", "")>
        Public Property PreventConsecutiveSymbols() As Boolean
            Get
                Return _preventConsecutiveSymbols
            End Get
            Set(ByVal Value As Boolean)
                _preventConsecutiveSymbols = Value
            End Set
        End Property

#End Region

        ''' <summary>
        ''' Builds this set's property grid rows between the shared rows from GetInitialProperties
        ''' and GetFinalProperties. Rows tagged ExerciseSetGenerate hold settings read by
        ''' GenerateNewData. Rows tagged ExerciseSetUpdate hold settings read only by
        ''' UpdateExerciseValues. The tag therefore tells which refresh path a change needs.
        ''' </summary>
        Public Overrides Sub GetProperties(ByVal propGrid As PropertyGrid)
            If propGrid Is Nothing Then
                Throw New ArgumentNullException("propGrid")
            End If

            Dim itmInit As PropertyEnumerator
            Dim itm As PropertyEnumerator

            itmInit = GetInitialProperties(propGrid)

            ' The Edit Patterns row is an edit button bound to EditPatterns, so it shows the
            ' current patterns label; it carries the ButtonEditElement1 id and the Refresh tag.
            itm = propGrid.AppendProperty(itmInit, PropertyIdEnumeration.ButtonEditElement1, "Edit Patterns", Me, "EditPatterns", "")
            itm.Property.Feel = propGrid.GetRegisteredFeel("editbutton")
            itm.Property.ImageIndex = 0
            itm.Property.Tag = PropertyTagEnumeration.Refresh
            itm.Property.Comment = "Opens the patterns editor."

            ' Formatted with N0 in the current culture so the text matches the -99 to 99 validator
            ' on both range properties, for example "-99 to 99" in an English culture.
            Dim validRangesString As String =
                (-99).ToString("N0", System.Globalization.CultureInfo.CurrentCulture) & " to " &
                99.ToString("N0", System.Globalization.CultureInfo.CurrentCulture)

            itm = propGrid.AppendProperty(itmInit, 1, "Range High", Me, "RangeHigh", "")
            itm.Property.Comment =
                "Sets the high end of the value range. " & _
                "Valid values: " & validRangesString
            itm.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate

            itm = propGrid.AppendProperty(itmInit, 1, "Range Low", Me, "RangeLow", "")
            itm.Property.Comment =
                "Sets the low end of the value range. " & _
                "Valid values: " & validRangesString
            itm.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate

            itm = propGrid.AppendProperty(itmInit, 8001, "Decimals", Me, "DecimalPlaces", "")
            itm.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate
            itm.Property.Comment = "Sets the number of decimal places in the decimal values."

            ' The up-down feel pairs with the 1 to 9 validator on MaxDecimalPlaces.
            itm = propGrid.AppendProperty(itmInit, 4, "Decimals in Solution", Me, "MaxDecimalPlaces", "")
            itm.Property.Feel = propGrid.GetRegisteredFeel("editupdown")
            itm.Property.Comment = "Limits the number of decimal places appearing in the solution. Valid values: 1 to 9"
            itm.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate

            itm = propGrid.AppendProperty(itmInit, 1, "Exponents", Me, "Exponents", "")
            itm.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate
            itm.Property.Comment = "Sets the number of exponents."

            itm = propGrid.AppendProperty(itmInit, 1, "Variable Side", Me, "VariableSide", "")
            itm.Property.Tag = PropertyTagEnumeration.ExerciseSetUpdate
            itm.Property.Comment = "Sets the side of the equation that the variable will be placed."

            itm = propGrid.AppendProperty(itmInit, 2, "Limit Negative Solutions", Me, "LimitNegativeSolutions", "")
            ' Boolean rows get both the checkbox feel and the checkbox look so they display and
            ' edit as a tick box.
            itm.Property.Feel = propGrid.GetRegisteredFeel("checkbox")
            itm.Property.Value.Look = New VisualHint.SmartPropertyGrid.PropertyCheckboxLook()
            itm.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate
            itm.Property.Comment = "Limits negative solutions where possible."

            itm = propGrid.AppendProperty(itmInit, 2, "Limit Fractional Solutions", Me, "LimitFractionalSolutions", "")
            itm.Property.Feel = propGrid.GetRegisteredFeel("checkbox")
            itm.Property.Value.Look = New VisualHint.SmartPropertyGrid.PropertyCheckboxLook()
            itm.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate
            itm.Property.Comment = "Limits fractional solutions where possible."

            itm = propGrid.AppendProperty(itmInit, 1, "Variable Letters", Me, "VariableLetters", "")
            itm.Property.Tag = PropertyTagEnumeration.ExerciseSetUpdate
            itm.Property.Comment = "Sets the letters to represent the variables."

            itm = propGrid.AppendProperty(itmInit, 2, "Use Dot for Multiplication", Me, "DotForMultiplication", "")
            itm.Property.Feel = propGrid.GetRegisteredFeel("checkbox")
            itm.Property.Value.Look = New VisualHint.SmartPropertyGrid.PropertyCheckboxLook()
            itm.Property.Tag = PropertyTagEnumeration.ExerciseSetUpdate
            itm.Property.Comment = "Determines whether a dot is used rather than the common multiplication symbol to indicate multiplication."

            itm = propGrid.AppendProperty(itmInit, 2, "Prevent Consecutive Symbols", Me, "PreventConsecutiveSymbols", "")
            itm.Property.Feel = propGrid.GetRegisteredFeel("checkbox")
            itm.Property.Value.Look = New VisualHint.SmartPropertyGrid.PropertyCheckboxLook()
            itm.Property.Tag = PropertyTagEnumeration.ExerciseSetUpdate
            itm.Property.Comment = "If checked, negative values are automatically enclosed in parentheses to prevent consecutive symbols. Example: y+-5 becomes y+(-5)"

            GetFinalProperties(propGrid)
        End Sub

#Region " C'tor "

        ''' <summary>
        ''' Sets the element name that WriteElement uses as the XML start tag, along with the
        ''' display name and the default instructions. The answer bank is turned on so EditItem can
        ''' update it.
        ''' </summary>
        Public Sub New()
            MyBase.New()

            ElementName = "Algebra.EquationsI"
            Name = "Equations - Single Variable (One Side)"

            Instructions.Text = "Solve for the variable."
            ' The title starts out equal to the display name set just above.
            Title.Text = Name
            HasAnswerBank = True
        End Sub

#End Region

#Region " Methods "

        ''' <summary>
        ''' Loading only covers the patterns here. Expressions and items are produced later by
        ''' ExerciseSetGenerate or, for an opened worksheet, by SetupAfterOpen.
        ''' </summary>
        Public Overrides Sub Load()
            LoadPatternsCollection()
        End Sub

        ''' <summary>
        ''' A bad path keeps the patterns read from the worksheet, if any. Every other failure path
        ''' (unreadable XML, wrong file type, no usable patterns) ends in LoadDefaultPatterns.
        ''' </summary>
        Private Sub LoadPatternsCollection()
            'ERROR CHECK - This verifies the path and creates it if it doesn't exist.
            Dim verifiedPath As String = EquationsIUtilities.VerifyFilePath(Me.PatternsFilePath)
            ' An empty result from VerifyFilePath keeps any patterns already present. This matters
            ' when ReadElement has already filled Patterns from a saved worksheet.
            If (verifiedPath = String.Empty) Then
                If Patterns.Count = 0 Then LoadDefaultPatterns() Else EditPatterns = "default patterns"
                Exit Sub
            End If

            'GetXmlDocument returns nothing in the event of an exception.
            Dim doc As New Xml.XmlDocument()
            doc = EquationsIUtilities.GetXmlDocument(verifiedPath)
            ' A Nothing document means the file could not be read as XML, so the defaults take
            ' over.
            If (doc Is Nothing) Then
                LoadDefaultPatterns()
                Exit Sub
            End If

            Dim navigator As Xml.XPath.XPathNavigator = doc.CreateNavigator()


            ' The root must identify itself as an EquationsIPatterns data file; any other XML file
            ' falls back to the defaults.
            If (XmlUtilities.DataFileTypeIsMatch(navigator, "EquationsIPatterns") = False) Then
                LoadDefaultPatterns()
                Exit Sub
            End If

            Dim iterator As Xml.XPath.XPathNodeIterator
            Dim item As PatternItem

            ' Positions on the first Patterns element, counting the starting node itself if it is
            ' one. The next step takes that element's children, one per pattern.
            iterator = navigator.SelectDescendants("Patterns", "http://www.zallalor.com", True)
            iterator.MoveNext()

            iterator = iterator.Current.SelectChildren(Xml.XPath.XPathNodeType.Element)
            If (iterator.Count > 0) Then
                ' Entries are appended to whatever Patterns already holds. The first attribute is
                ' read as Active and the second as Value, matching the order
                ' WritePatternsCollection writes them. A first attribute that CBool cannot read
                ' raises InvalidCastException, and that element is skipped.
                Do While iterator.MoveNext()
                    Try
                        item = New PatternItem()
                        iterator.Current.MoveToFirstAttribute()
                        item.Active = CBool(iterator.Current.Value)
                        iterator.Current.MoveToNextAttribute()
                        item.Value = iterator.Current.Value
                        Patterns.Add(item)
                    Catch ex As InvalidCastException
                        'Just ignore the exception on this one.
                    End Try

                    ' Sits outside the Try so that the iterator's navigator goes back from the
                    ' attribute to its element even for a skipped element, before MoveNext moves
                    ' to the next sibling.
                    iterator.Current.MoveToParent()
                Loop
            End If

            If (Patterns.Count > 0) Then
                ' The label is the file name without its extension; for a file named
                ' MyPatterns.xml it becomes MyPatterns.
                EditPatterns = IO.Path.GetFileNameWithoutExtension(Me.PatternsFilePath)
            Else
                LoadDefaultPatterns()
            End If
        End Sub

        ''' <summary>
        ''' Replaces the collection rather than appending to it. It also clears the path so a later
        ''' Load does not try the file again.
        ''' </summary>
        Private Sub LoadDefaultPatterns()
            Patterns = EquationsIUtilities.GetDefaultPatterns()
            EditPatterns = "default patterns"
            PatternsFilePath = String.Empty
        End Sub

        ''' <summary>
        ''' Performs a full regeneration: new random data, then new items, then letters and sides,
        ''' then display text. The order matters because each step reads what the previous one
        ''' built.
        ''' </summary>
        Public Overrides Sub ExerciseSetGenerate()
            GenerateNewData()
            CreateExercises()
            UpdateExerciseValues()
            LoadExpressionsDisplay()

            MyBase.ExerciseSetGenerate()
        End Sub

        ''' <summary>
        ''' Keeps the numbers and only reapplies the settings read by UpdateExerciseValues. That
        ''' call draws a fresh letter for every expression, and a fresh side as well when the side
        ''' is Mixed.
        ''' </summary>
        Public Overrides Sub ExerciseSetUpdate()
            UpdateExerciseValues()
            LoadExpressionsDisplay()

            MyBase.ExerciseSetUpdate()
        End Sub

        ''' <summary>
        ''' Called by the Open Storage event to create dynamic content stored in memory but not 
        ''' (or incorrectly) serialized.
        ''' </summary>
        Public Overrides Sub SetupAfterOpen(ByVal width As Integer)
            ' Items are rebuilt from the Expressions restored by ReadElement. UpdateExerciseValues
            ' is not called, so no new letter or side is drawn on open.
            CreateExercises()
            LoadExpressionsDisplay()

            'Important that this comes AFTER LoadExpressionsDisplay(), as RefreshStructure
            'requires content - the code being rendered - to determine rendered width.
            RefreshStructure()

            MyBase.SetupAfterOpen(width)
        End Sub

        '#####################################
        '#  The real work on this exercise.  #
        '#####################################

        Public Overrides Sub GenerateNewData()
            'ERROR CHECK - Validate the range settings...
            Dim lowValue As Integer = RangeLow
            ' GenerateNewData works in two passes. First each exercise gets a random active
            ' pattern. Then each pattern is filled with random values up to 31 times to avoid
            ' duplicates, and each of those attempts makes up to 51 draws to meet the solution
            ' limits.
            Dim highValue As Integer = RangeHigh
            ' Both bounds feed Random.Next(lowValue, highValue + 1), which throws if its first
            ' argument exceeds its second.
            lowValue = MyMath.Utilities.CheckMinValue(lowValue, highValue)

            'Tracks whether the current expression was already generated.
            Dim isMatch As Boolean

            'Loop counter.
            Dim loops As Integer

            'Tracks the pattern for each exercise.
            Dim activePatterns As New ArrayList()

            'Tracks a random index for the pattern collection.
            Dim patternsIndex As Integer

            'Loads the patterns collection with all Active patterns.
            For Each item As PatternItem In Me.Patterns
                ' Only active patterns enter the pool, so an inactive pattern is never chosen.
                If (item.Active = True) Then
                    activePatterns.Add(item.Value)
                End If
            Next

            If (activePatterns.Count = 0) Then
                ' Fallback used when no pattern is active, so every exercise still gets a pattern;
                ' StripSpaces later turns it into n+v.
                activePatterns.Add("n + v")
            End If

            Dim expression As EquationsExpression
            Dim componentIndex As Integer,
                factors() As Integer,
                decimalPlaceValues() As Integer,
                componentValue As ParseComponent,
                lowFactor As Integer,
                highFactor As Integer,
                valueNumerator As Integer,
                valueDenominator As Integer

            'Tracks whether the pattern contains a fraction.
            Dim hasFraction As Boolean


            'Controlled by the patterns placed in the collection above.
            Expressions.Clear()
            ' Each exercise draws its pattern independently, so a pattern may repeat while another
            ' goes unused.
            For loops = 0 To NumberOfExercises - 1
                expression = New EquationsExpression()
                expression.MaxDecimalPlaces = MaxDecimalPlaces
                ' Next(count) returns 0 to count - 1, which is always a valid index into
                ' activePatterns.
                patternsIndex = FormWorkspace.MyRandom.Next(activePatterns.Count)
                expression.Pattern = CType(activePatterns(patternsIndex), String)
                Expressions.Add(expression)
            Next

            'Setup our exponent and decimal place handlers.
            factors = MyMath.Utilities.GetExponents(Me.Exponents, 100)
            decimalPlaceValues = MyMath.Utilities.GetDecimalPlaces(Me.DecimalPlaces, 100)

            Dim stringComponent As String = String.Empty,
                valueDecimal As String = String.Empty,
                valueExponent As String = String.Empty,
                previousPattern As String = String.Empty

            ' Counts expressions accepted even though they match an earlier one. It is reset here
            ' so each generation reports only its own duplicates.
            DuplicateCount = 0

            'Loop thgough the collection.
            For exerciseIndex As Integer = 0 To Expressions.Count - 1
                expression = Expressions(exerciseIndex)
                expression.Pattern = StringUtilities.StripSpaces(expression.Pattern)

                'Use variable as domain.
                If expression.Pattern.IndexOf("/", StringComparison.Ordinal) > -1 Then
                    ' Any '/' anywhere in the pattern turns on the fraction rules for every v, n
                    ' and d in it, as in {n}/{v}+n.
                    hasFraction = True
                Else
                    hasFraction = False
                End If

                ' Makes up to 31 attempts to find an expression unlike the earlier ones. The inner
                ' loop makes up to 51 attempts to meet the solution limits, and if all 51 fail the
                ' last attempt is kept.
                For loops = 0 To 30
                    For innerloop As Integer = 0 To 50
                        'Reset the collection.
                        expression.ParseComponents.Clear()
                        previousPattern = String.Empty
                        ' Reset for each attempt. Once the first v is drawn, every later v in the
                        ' same pattern reuses that value, so v+v gives the same number twice.
                        Dim isAssigned As Boolean = False

                        'Loop through the pattern this exercise is supposed to follow.
                        For componentIndex = 0 To expression.Pattern.Length - 1
                            ' previousPattern holds the last four pattern characters read before
                            ' this one. For {n}/{v} it holds n}/{ when the v is reached, which is
                            ' what the StartsWith tests look for.
                            stringComponent = expression.Pattern.Substring(componentIndex, 1)
                            Select Case stringComponent

                                Case "v"
                                    If Not isAssigned Then
                                        If hasFraction Then
                                            'EXCEPTION - When writing fractions where numerator is the variable we do not 
                                            'want a common factor. Get a non-prime random factor and exclude dividing by 0...
                                            For innerWhileLoops As Integer = 0 To 10
                                                ' Here the variable is the denominator under an {n}
                                                ' numerator, so its value is taken from
                                                ' GetRandomFactor of the most recent n value.
                                                If previousPattern.StartsWith("n}/{") Then
                                                    valueDenominator = MyMath.Utilities.GetRandomFactor(valueNumerator)
                                                    'EXCEPTION - When writing fractions where denominator is the variable we do not 
                                                    'want a factor of numerator. Get a non-prime random denominator.
                                                Else
                                                    ' Makes up to 11 draws looking for a non-prime
                                                    ' value; if every draw is prime, the last one is
                                                    ' kept.
                                                    For denomLoops As Integer = 0 To 10
                                                        valueDenominator = FormWorkspace.MyRandom.Next(lowValue, highValue + 1)
                                                        If Not MyMath.Utilities.IsNumberPrime(valueDenominator) Then
                                                            Exit For
                                                        End If
                                                    Next
                                                End If
                                                ' A zero value is redrawn up to 11 times. If all of
                                                ' them are zero, isAssigned stays False and the next
                                                ' v in the pattern draws again.
                                                If Not valueDenominator = 0 Then
                                                    isAssigned = True
                                                    Exit For
                                                End If
                                            Next
                                        Else
                                            valueDenominator = FormWorkspace.MyRandom.Next(lowValue, highValue + 1)
                                            isAssigned = True
                                        End If
                                    End If
                                    ' valueDenominator holds the variable's value for every v,
                                    ' whatever its place in a fraction.
                                    componentValue = New ParseComponent(AlgebraComponentTypeEnumeration.Variable, CStr(valueDenominator))
                                    expression.ParseComponents.Add(componentValue)

                                Case "n"
                                    If hasFraction Then
                                        'EXCEPTION - When writing fractions where denominator is the variable we do not 
                                        'want a factor of numerator. Get a non-prime random denominator and exclude dividing by 0...
                                        For innerWhileLoops As Integer = 0 To 10
                                            ' Here the integer is the denominator under a {v}
                                            ' numerator, so it comes from GetRandomFactor of the
                                            ' variable's value.
                                            If previousPattern.StartsWith("v}/{") Then
                                                valueNumerator = MyMath.Utilities.GetRandomFactor(valueDenominator)
                                            Else
                                                For numLoops As Integer = 0 To 10
                                                    valueNumerator = FormWorkspace.MyRandom.Next(lowValue, highValue + 1)
                                                    If Not MyMath.Utilities.IsNumberPrime(valueNumerator) Then
                                                        Exit For
                                                    End If
                                                Next
                                            End If
                                            ' A zero is redrawn up to 11 times; after that the
                                            ' last value is used.
                                            If Not valueNumerator = 0 Then
                                                Exit For
                                            End If
                                        Next
                                    Else
                                        ' Outside fraction mode any value in the range may be
                                        ' used, including zero.
                                        valueNumerator = FormWorkspace.MyRandom.Next(lowValue, highValue + 1)
                                    End If
                                    componentValue = New ParseComponent(AlgebraComponentTypeEnumeration.NumberInteger, CStr(valueNumerator))
                                    expression.ParseComponents.Add(componentValue)

                                Case "d"
                                    'EXCEPTION - avoid components that evaluate to 0
                                    If hasFraction Then
                                        ' In fraction mode a zero base is rejected up to 11 times;
                                        ' outside fraction mode zero may be used.
                                        For innerWhileLoops As Integer = 0 To 10
                                            lowFactor = FormWorkspace.MyRandom.Next(lowValue, highValue + 1)
                                            If Not lowFactor = 0 Then
                                                Exit For
                                            End If
                                        Next
                                    Else
                                        lowFactor = FormWorkspace.MyRandom.Next(lowValue, highValue + 1)
                                    End If

                                    'Use a collection to manage decimals and give an object to exercise.
                                    highFactor = decimalPlaceValues(MyMath.Utilities.GetDecimalCounter())
                                    valueDecimal = GetDecimalValue(lowFactor, highFactor)

                                    'Use the Maths Assembly to properly format the exercise object.
                                    componentValue = New ParseComponent(AlgebraComponentTypeEnumeration.NumberDecimal, valueDecimal)
                                    expression.ParseComponents.Add(componentValue)

                                Case "e"
                                    'Use a collection to manage exponents and give an object to exercise.
                                    valueExponent = CStr(factors(MyMath.Utilities.GetDecimalCounter()))
                                    ' Exponent values are picked with the same GetDecimalCounter
                                    ' index helper as the decimals.
                                    componentValue = New ParseComponent(AlgebraComponentTypeEnumeration.Exponent, valueExponent)
                                    expression.ParseComponents.Add(componentValue)

                                Case "("
                                    componentValue = New ParseComponent(AlgebraComponentTypeEnumeration.LeftParenthesis, stringComponent)
                                    expression.ParseComponents.Add(componentValue)

                                Case ")"
                                    componentValue = New ParseComponent(AlgebraComponentTypeEnumeration.RightParenthesis, stringComponent)
                                    expression.ParseComponents.Add(componentValue)

                                Case "*"
                                    componentValue = New ParseComponent(AlgebraComponentTypeEnumeration.SymbolMultiply, stringComponent)
                                    expression.ParseComponents.Add(componentValue)

                                Case "/"
                                    componentValue = New ParseComponent(AlgebraComponentTypeEnumeration.SymbolDivision, stringComponent)
                                    expression.ParseComponents.Add(componentValue)

                                Case "+"
                                    componentValue = New ParseComponent(AlgebraComponentTypeEnumeration.SymbolAddition, stringComponent)
                                    expression.ParseComponents.Add(componentValue)

                                Case "-"
                                    componentValue = New ParseComponent(AlgebraComponentTypeEnumeration.SymbolSubtraction, stringComponent)
                                    expression.ParseComponents.Add(componentValue)

                                Case "["
                                    componentValue = New ParseComponent(AlgebraComponentTypeEnumeration.LeftBracket, stringComponent)
                                    expression.ParseComponents.Add(componentValue)

                                Case "]"
                                    componentValue = New ParseComponent(AlgebraComponentTypeEnumeration.RightBracket, stringComponent)
                                    expression.ParseComponents.Add(componentValue)

                                Case "{"
                                    componentValue = New ParseComponent(AlgebraComponentTypeEnumeration.LeftCurlyBrace, stringComponent)
                                    expression.ParseComponents.Add(componentValue)

                                Case "}"
                                    componentValue = New ParseComponent(AlgebraComponentTypeEnumeration.RightCurlyBrace, stringComponent)
                                    expression.ParseComponents.Add(componentValue)

                                ' The characters '=' and space add no component, but they still
                                ' enter the previousPattern window.
                                Case "="
                                Case " "
                                Case Else
                            End Select
                            previousPattern = previousPattern & stringComponent
                            ' Dropping the first character keeps the window at four characters, so
                            ' {n}/{ becomes n}/{.
                            If previousPattern.Length > 4 Then previousPattern = previousPattern.Substring(1)
                        Next

                        'Parse the components collection to correctly treat unary and duplicate symbols.
                        expression.SetParseValue()

                        'Get the solution: Must have a value.
                        If Not expression.CalculateSolution Then
                            ' An expression with no solution is redrawn.
                            Continue For
                        End If

                        'EXCEPTION - If the solution is negative and the property LimitNegativeSolutions is true...
                        If Me.LimitNegativeSolutions AndAlso expression.SolutionValue < 0 Then
                            ' With the limit on, a negative solution is redrawn.
                            Continue For
                        End If

                        'EXCEPTION - If the solution is fractional where the property LimitFractionalSolutions is true...
                        If Me.LimitFractionalSolutions Then
                            ' Truncate drops the fraction. For 2.5 it gives 2, leaving 0.5, so the
                            ' draw is rejected; for 3 the difference is 0 and it passes.
                            Dim value As Decimal = Decimal.Truncate(expression.SolutionValue)
                            If (expression.SolutionValue - value) <> 0 Then Continue For
                        End If

                        'Again, the point here is to relieve the problem of obtuse numbers.
                        Exit For
                    Next

                    'EXCEPTION - If the solution has too many decimal places according to the property MaxDecimalPlaces...
                    If MyMath.Utilities.GetNumberOfDecimalPlaces(expression.SolutionValue) > Me.MaxDecimalPlaces Then
                        ' Rounds away from zero, so 1.23456 with MaxDecimalPlaces 3 becomes 1.235.
                        ' This also applies when the inner loop ran out of attempts.
                        expression.SolutionValue = Math.Round(expression.SolutionValue, Me.MaxDecimalPlaces, MidpointRounding.AwayFromZero)
                    End If

                    'EXCEPTION - This is an integer solution.
                    If Not MyMath.Utilities.IsFractional(expression.SolutionValue) Then
                        ' Rounding to 0 places also drops the trailing zeros of the decimal scale,
                        ' so 4.000 becomes 4 before formatting.
                        expression.SolutionValue = Decimal.Round(expression.SolutionValue, 0)
                    End If

                    'Assign the final solution.
                    expression.Solution = MyMath.Utilities.NumberToCurrentCultureFormat(expression.SolutionValue)

                    'Check if this expression was already generated (is already in the collection).
                    For collectionIndex As Integer = 0 To exerciseIndex - 1
                        'Are the two constants equal?
                        If expression.ParseComponents.Count = Expressions(collectionIndex).ParseComponents.Count Then
                            'Until proven otherwise, the two equations IS a match.
                            isMatch = True

                            'The two constants match, but are the actual operands?
                            For componentIndex = 0 To expression.ParseComponents.Count - 1
                                'NOTE: ParseComponent.value is always a string, so this works.
                                If Not expression.ParseComponents(componentIndex).Value = Expressions(collectionIndex).ParseComponents(componentIndex).Value Then
                                    ' Expressions are compared only with exercises already
                                    ' finished. Two expressions match when they have the same
                                    ' number of components and every component value string is
                                    ' equal, in order.
                                    isMatch = False
                                    Exit For
                                End If
                            Next

                            'If every ParseComponent of one is the same as its counterpart in the other...
                            If isMatch = True Then
                                'This drives the looping...
                                Exit For
                            End If
                        Else
                            'If the two expressions contain a diferent number of component parts, automatically not a match.
                            isMatch = False
                        End If
                    Next

                    ' The generated expression is NOT already in the collection.
                    If Not isMatch Then
                        Exit For

                        ' The generated expression IS already in the collection, and we CAN'T account for another possiblilty.
                    ElseIf (lowValue = highValue) And loops = 10 Then
                        ' With a one-value range, repeats are likely. On the 11th attempt the
                        ' duplicate is therefore accepted and counted instead of trying all 31.
                        DuplicateCount += 1
                        Exit For

                        ' If the generated expression IS already in the collection, account for it as a duplicate...
                    Else
                        ' On the last of the 31 attempts the duplicate is kept and counted.
                        ' Otherwise its components are cleared and the outer loop draws again.
                        If loops = 30 Then
                            'Increment the counter to let the user know that duplicates were generated...
                            DuplicateCount += 1
                        Else
                            expression.ParseComponents.Clear()
                        End If
                    End If

                Next
            Next

            If DuplicateCount > 0 Then
                ' Set only when duplicates occurred; this method never sets it back to False.
                ShowDuplicates = True
            End If

        End Sub

        ''' <summary>
        ''' Turns an integer into a decimal by shifting it decimalPlace places: value 7 with
        ''' decimalPlace 2 gives 0.07, which is passed with 2 to FormatNumber. The factor is
        ''' computed as a Double power and then converted with CDec.
        ''' </summary>
        Private Shared Function GetDecimalValue(ByVal value As Integer, ByVal decimalPlace As Integer) As String
            Dim factor As Decimal = CDec((0.1) ^ decimalPlace)
            Dim wholeNumber As Decimal = CDec(value)
            Dim firstNumber As Decimal = wholeNumber * factor
            Return MyMath.Utilities.FormatNumber(firstNumber, decimalPlace, False)
        End Function

        Private Sub CreateExercises()
            ' Items is cleared first, so it ends with one EquationsIExercise per expression, in
            ' the same order as Expressions.
            Me.Items.Clear()

            For Each expression As EquationsExpression In Expressions
                Dim exercise As New EquationsIExercise(expression)
                Me.Items.Add(exercise)
            Next
        End Sub

        ''' <summary>
        ''' Reapplies formatting, answer-line widths and sizes after the base refresh, without
        ''' touching the generated values.
        ''' </summary>
        Public Overrides Sub Refresh()
            MyBase.Refresh()
            RefreshStructure()
        End Sub

        ''' <summary>
        ''' For each expression in the collection, selects the variable value and initializes values based on the
        ''' user's property requirements.
        ''' </summary>
        Private Sub UpdateExerciseValues()
            ' Split always returns at least one element, so Next(letterCount) always has a letter
            ' to return; "x|y|z" gives 3 choices.
            Dim arr() As String = VariableLetters.Split("|"c)
            Dim letterCount As Integer = arr.Length
            Dim positionIndex As Integer

            For Each expression As EquationsExpression In Expressions
                positionIndex = FormWorkspace.MyRandom.Next(letterCount)
                expression.VariableLetter = arr(positionIndex)
                expression.DotForMultiplication = DotForMultiplication
                expression.PreventConsecutiveSymbols = PreventConsecutiveSymbols
                Select Case VariableSide
                    Case VariableSideEnumeration.LeftSide
                        expression.VariableSide = VariableSideEnumeration.LeftSide
                    Case VariableSideEnumeration.RightSide
                        expression.VariableSide = VariableSideEnumeration.RightSide
                    Case VariableSideEnumeration.Mixed
                        ' Next(2) yields 0 or 1, which is converted to a side for each expression
                        ' separately.
                        expression.VariableSide = FormWorkspace.MyRandom.Next(2)
                End Select
            Next
        End Sub

        Private Sub LoadExpressionsDisplay()
            Dim exerciseIndex As Integer

            For Each expression As EquationsExpression In Expressions
                ' Copied before SetDisplayValue so the display uses the current MaxDecimalPlaces.
                ' This includes the ExerciseSetUpdate path, where GenerateNewData did not run.
                expression.MaxDecimalPlaces = MaxDecimalPlaces
                expression.SetDisplayValue()
            Next

            ' Items and Expressions are paired by position, which needs at least as many
            ' expressions as items, as CreateExercises provides. Every item must be an
            ' EquationsIExercise, or the For Each conversion fails.
            For Each exercise As EquationsIExercise In Me.Items
                exercise.Expression = Expressions(exerciseIndex)
                exerciseIndex += 1
            Next
        End Sub

        ''' <summary>
        ''' Fonts, colors and numbering go first, the shared answer-line width second, and sizes
        ''' last, so CalculateDimensions sees the final width.
        ''' </summary>
        Private Overloads Sub RefreshStructure()
            For Each itm As Item In Me.Items
                Dim exercise As EquationsIExercise = CType(itm, EquationsIExercise)
                exercise.RefreshStructureFormat(Appearance.MyFont, Appearance.MyColor, Appearance.MyKeyColor)
                exercise.RefreshExerciseNumber(Numbering.MyFont, Numbering.MyColor)
            Next

            SetAnswerLines()

            For Each itm As Item In Me.Items
                Dim exercise As EquationsIExercise = CType(itm, EquationsIExercise)
                exercise.CalculateDimensions()
            Next
        End Sub

        Private Sub SetAnswerLines()
            Dim currentExercise As Exercise
            Dim localMax As Integer = 0
            Dim localValue As Integer

            For Each itm As Item In Me.Items
                currentExercise = CType(itm, Exercise)

                ' The first pass finds the widest answer label among all items. With widths 40, 55
                ' and 30, the maximum is 55; with no items it stays 0 and the second pass sets
                ' nothing.
                localValue = currentExercise.AcquireAnswerLabelWidth()

                If localValue > localMax Then
                    localMax = localValue
                End If
            Next

            For Each itm As Item In Me.Items
                currentExercise = CType(itm, Exercise)

                ' set the answer line width
                currentExercise.AnswerLineWidth = localMax

                ' The line style options come from the set's Appearance.
                currentExercise.SetAnswerLineOptions(Appearance.AnswerLines)
            Next
        End Sub

#End Region

#Region " IXmlSerialize "

        Public Overrides Function WriteElement(writer As Xml.XmlWriter) As Xml.XmlWriter
            If (writer Is Nothing) Then
                Throw New ArgumentNullException("writer")
            End If

            ' Writes the set as an element named ElementName. It holds the General properties, a
            ' Patterns element, the base content, and an Exercises element with one child per
            ' item. ReadElement finds Patterns and Exercises by name in the same namespace.
            writer.WriteStartElement(ElementName, "http://www.zallalor.com")

            writer = XmlUtilities.WriteProperties(writer, Me, "General")
            writer = WritePatternsCollection(writer)
            writer = MyBase.WriteElement(writer)

            'Write all exercises.
            writer.WriteStartElement("Exercises", "http://www.zallalor.com")
            Dim exercise As EquationsIExercise

            For Each itm As Item In Me.Items
                exercise = CType(itm, EquationsIExercise)
                writer = exercise.WriteXml(writer)
            Next

            writer.WriteEndElement()
            writer.WriteEndElement()

            Return writer
        End Function

        ''' <summary>
        ''' Writes only the settings and the base options, without patterns or exercises;
        ''' ReadOptions reads back the same General properties.
        ''' </summary>
        Public Overrides Function WriteOptions(writer As Xml.XmlWriter) As Xml.XmlWriter
            If (writer Is Nothing) Then
                Throw New ArgumentNullException("writer")
            End If

            writer = XmlUtilities.WriteProperties(writer, Me, "General")
            writer = MyBase.WriteOptions(writer)

            Return writer
        End Function

        Public Overrides Sub ReadElement(ByVal iterator As Xml.XPath.XPathNodeIterator)
            ' A Nothing iterator is ignored without error. Patterns are replaced and expressions
            ' appended, but no items are built here; SetupAfterOpen builds them from Expressions.
            If iterator Is Nothing Then
                Exit Sub
            End If

            'Read the properties.
            XmlUtilities.ReadProperties(iterator, Me, "General", False)

            'Read the patterns.
            Dim iteratorPatterns As Xml.XPath.XPathNodeIterator = iterator.Current.SelectDescendants("Patterns", "http://www.zallalor.com", True)
            ReadPatternsCollection(iteratorPatterns)

            'Read the exercises.
            Dim iteratorExercises As Xml.XPath.XPathNodeIterator = iterator.Current.SelectDescendants("Exercises", "http://www.zallalor.com", True)
            ReadExercises(iteratorExercises)

            MyBase.ReadElement(iterator)
        End Sub

        Public Overrides Sub ReadOptions(ByVal iterator As Xml.XPath.XPathNodeIterator)
            If iterator Is Nothing Then Exit Sub

            'Read the properties.
            XmlUtilities.ReadProperties(iterator, Me, "General", False)

            MyBase.ReadOptions(iterator)
        End Sub

        Private Function WritePatternsCollection(ByVal writer As Xml.XmlWriter) As Xml.XmlWriter
            ' Attributes are written active first and value second. LoadPatternsCollection reads
            ' them by position, so this order must not change. CStr(True) writes "True", which
            ' CBool reads back.
            writer.WriteStartElement("Patterns", "http://www.zallalor.com")
            For Each item As PatternItem In Patterns
                writer.WriteStartElement("Pattern")
                writer.WriteAttributeString("active", CStr(item.Active))
                writer.WriteAttributeString("value", item.Value)
                writer.WriteEndElement()
            Next
            writer.WriteEndElement()

            Return writer
        End Function

        Private Sub ReadPatternsCollection(ByVal iteratorPatterns As Xml.XPath.XPathNodeIterator)
            If (iteratorPatterns Is Nothing) Then
                Exit Sub
            End If

            ' Clears Patterns before reading, unlike LoadPatternsCollection, so the saved
            ' worksheet's list replaces any earlier one.
            Me.Patterns.Clear()

            iteratorPatterns.MoveNext()

            iteratorPatterns = iteratorPatterns.Current.SelectChildren(Xml.XPath.XPathNodeType.Element)
            If (iteratorPatterns.Count > 0) Then
                Dim item As PatternItem
                Dim iteratorPattern As Xml.XPath.XPathNodeIterator

                Do While (iteratorPatterns.MoveNext())
                    item = New PatternItem()

                    iteratorPattern = iteratorPatterns.Current.SelectChildren(Xml.XPath.XPathNodeType.Element)

                    iteratorPattern.Current.MoveToFirstAttribute()
                    item.Active = CBool(iteratorPattern.Current.Value)

                    iteratorPattern.Current.MoveToNextAttribute()
                    item.Value = iteratorPattern.Current.Value

                    Me.Patterns.Add(item)
                Loop
            End If
        End Sub

        Private Sub ReadExercises(ByVal iteratorExercises As Xml.XPath.XPathNodeIterator)
            ' Each child of Exercises may hold several element children. Each of those becomes one
            ' expression, appended to Expressions with the current MaxDecimalPlaces.
            iteratorExercises.MoveNext()
            iteratorExercises = iteratorExercises.Current.SelectChildren(Xml.XPath.XPathNodeType.Element)
            If (iteratorExercises.Count > 0) Then
                Dim expression As EquationsExpression
                Dim iteratorExpression As Xml.XPath.XPathNodeIterator

                Do While (iteratorExercises.MoveNext())
                    iteratorExpression = iteratorExercises.Current.SelectChildren(Xml.XPath.XPathNodeType.Element)

                    Do While iteratorExpression.MoveNext()
                        expression = New EquationsExpression()
                        expression.MaxDecimalPlaces = Me.MaxDecimalPlaces
                        expression.ReadXml(iteratorExpression)
                        Expressions.Add(expression)
                    Loop
                Loop

            End If
        End Sub

#End Region

#Region " IEditable "

        Public Overrides Function EditItem(ByVal item As Items.Item) As Boolean
            ' Returns True only when the item is an EquationsIExercise of exercise type and its
            ' Edit returns True. In that case the answer bank entry at the exercise's index takes
            ' the edited expression's solution.
            If Not (item Is Nothing) Then
                If (item.ItemType = Enumerations.ItemTypeEnumeration.Exercise) Then
                    Dim exercise As EquationsIExercise = TryCast(item, EquationsIExercise)
                    If Not (exercise Is Nothing) Then
                        If exercise.Edit() = True Then
                            AnswerBank.ChangeAnswerBank(exercise.ExerciseIndex, exercise.Expression.Solution)
                            Return True
                        End If
                    End If
                End If
            End If

            Return False
        End Function

        Public Overrides Function EditElement1() As Boolean
            ' The editor works on a clone of Patterns, so cancelling leaves the set untouched. It
            ' also receives the current settings.
            Using dlg As New EquationsIPatternsEditor(CType((Patterns.Clone()), TCollection(Of PatternItem)), PatternsFilePath)
                dlg.RangeHigh = RangeHigh
                dlg.RangeLow = RangeLow
                dlg.DecimalPlaces = DecimalPlaces
                dlg.MaxDecimalPlaces = MaxDecimalPlaces
                dlg.Exponents = Exponents
                dlg.LimitFractionalSolutions = LimitFractionalSolutions
                dlg.LimitNegativeSolutions = LimitNegativeSolutions
                dlg.VariableLetter = VariableLetters
                dlg.VariableSide = VariableSide
                dlg.PreventConsecutiveSymbols = PreventConsecutiveSymbols
                dlg.DotForMultiplication = DotForMultiplication

                Dim temp As DialogResult = dlg.ShowDialog()
                If temp = Windows.Forms.DialogResult.OK Then
                    'BUG ALERT - .Clone must be CTYPEd or it throws an error.
                    Patterns = CType(dlg.Patterns.Clone(), TCollection(Of PatternItem))
                    PatternsFilePath = dlg.PatternsFilePath 'MAY BE AN EMPTY STRING!

                    ' If the returned path is empty or names no existing file, the path is cleared
                    ' and a default label is shown instead of a file name.
                    If IO.File.Exists(PatternsFilePath) Then
                        EditPatterns = IO.Path.GetFileNameWithoutExtension(PatternsFilePath)
                    Else
                        EditPatterns = "default templates"
                        PatternsFilePath = String.Empty
                    End If

                    ' Accepting new patterns regenerates every exercise at once.
                    ExerciseSetGenerate()

                    Return True
                End If
            End Using
            Return False
        End Function

#End Region

#Region " ICloneable "
        Public Overrides Function Clone() As Object
            ' MemberwiseClone copies field references. The two collection fields are therefore
            ' replaced with the results of their own Clone calls before MyBase.Clone(clonedData)
            ' finishes the copy.
            Dim clonedData As EquationsI = CType(MemberwiseClone(), EquationsI)

            'BUG ALERT: Clone MUST be CTYPED to return the correct type.
            clonedData._expressions = CType(Expressions.Clone(), TCollection(Of EquationsExpression))
            clonedData._patterns = CType(Patterns.Clone(), TCollection(Of PatternItem))

            clonedData = CType(MyBase.Clone(clonedData), EquationsI)
            Return clonedData
        End Function
#End Region

    End Class
End Namespace
