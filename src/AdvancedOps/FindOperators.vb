' Builds worksheets of multi-operation arithmetic exercises in which some operators are hidden and
' the student must supply them. Pattern strings come from a patterns XML file or from built-in
' defaults. GenerateNewData picks an active pattern for each exercise, fills its n, d and e
' placeholders with random values, retries repeats, hides operators and processes each expression.
' The Expressions collection is the shared state: CreateExercises wraps each expression in an
' exercise item, LoadExpressionsDisplay pairs them back up by position, and CreateStructure and
' RefreshStructure lay them out. The set, its patterns and its expressions round-trip through XML
' in WriteElement and ReadElement.
Imports System.ComponentModel
Imports System.Globalization
Imports System.Xml
Imports System.Xml.XPath

Imports VisualHint.SmartPropertyGrid

Imports ZallaLor.MathResourceStudio7.Enumerations
Imports ZallaLor.MathResourceStudio7.MyCollections

Namespace AdvancedOps
    ''' <summary>
    ''' Exercise set whose grid settings feed the generator; the property setters only store values.
    ''' Whether a change regenerates numbers or only reformats is decided by the tags given in
    ''' GetProperties and carried out by the ExerciseSet overrides.
    ''' </summary>
    Public Class FindOperators
        Inherits DocData.ExerciseSet

#Region "Properties"

        ''' <summary>
        ''' Generated expressions in exercise order; Items is rebuilt from this list, so an
        ''' expression's position is also its exercise index.
        ''' </summary>
        Private _expressions As New TCollection(Of MultipleOperationsExpression)
        Public ReadOnly Property Expressions As TCollection(Of MultipleOperationsExpression)
            Get
                Return _expressions
            End Get
        End Property

        ''' <summary>
        ''' Pattern strings with an active flag; only active ones are candidates in GenerateNewData.
        ''' LoadDefaultPatterns and EditElement1 replace it wholesale, and ReadPatternsCollection
        ''' clears and refills it.
        ''' </summary>
        Private _patterns As New TCollection(Of PatternItem)
        Public Property Patterns As TCollection(Of PatternItem)
            Get
                Return _patterns
            End Get
            Set(value As TCollection(Of PatternItem))
                _patterns = value
            End Set
        End Property

        ''' <summary>
        ''' Empty means the default patterns are in use; LoadDefaultPatterns and EditElement1 reset
        ''' it to empty whenever no usable file is chosen.
        ''' </summary>
        Private _patternsFilePath As String = String.Empty
        <Browsable(True)>
        Public Property PatternsFilePath As String
            Get
                Return _patternsFilePath
            End Get
            Set(value As String)
                _patternsFilePath = value
            End Set
        End Property

        ''' <summary>
        ''' Stored as text so the grid can show it as a list; GenerateNewData and HideOperators
        ''' convert it with CInt, so it must stay a whole number such as "2".
        ''' </summary>
        Private _hiddenOperators As String = "2"
        <Browsable(True)>
        <PropertyValueDisplayedAs("1", "2", "3", "4", "5")>
        Public Property HiddenOperators() As String
            Get
                Return _hiddenOperators
            End Get
            Set(ByVal value As String)
                _hiddenOperators = value
            End Set
        End Property

        ''' <summary>
        ''' Upper end of the random operands; GenerateNewData passes RangeHigh + 1 to Random.Next so
        ''' the value itself can be drawn, e.g. the defaults 1 and 9 yield 1 through 9.
        ''' </summary>
        Private _rangeHigh As Integer = 9
        <Browsable(True)>
        <PropertyValidatorAttribute(GetType(PropertyValidatorMinMax), -999, 999)>
        Public Property RangeHigh() As Integer
            Get
                Return _rangeHigh
            End Get
            Set(ByVal value As Integer)
                _rangeHigh = value
            End Set
        End Property

        ''' <summary>
        ''' Lower end of the operands; it goes through CheckMinValue together with RangeHigh before
        ''' any numbers are drawn.
        ''' </summary>
        Private _rangeLow As Integer = 1
        <Browsable(True)>
        <PropertyValidatorAttribute(GetType(PropertyValidatorMinMax), -999, 999)>
        Public Property RangeLow() As Integer
            Get
                Return _rangeLow
            End Get
            Set(ByVal value As Integer)
                _rangeLow = value
            End Set
        End Property

        ''' <summary>
        ''' Text spec of decimal places handed to GetDecimalPlaces, which turns it into the array
        ''' used for each d placeholder.
        ''' </summary>
        Private _decimalPlaces As String = 0
        <Browsable(True)>
        <TypeConverter(GetType(Properties.TypeConverters.ConverterGeneric))>
        <Editor(GetType(Properties.Editors.EditorDecimalPlaces), GetType(Drawing.Design.UITypeEditor))>
        Public Property DecimalPlaces() As String
            Get
                Return _decimalPlaces
            End Get
            Set(ByVal value As String)
                _decimalPlaces = value
            End Set
        End Property

        ''' <summary>
        ''' Only the first character is used, through Substring(0, 1) and CInt, so "3 decimals"
        ''' means rounding to 3 places; every listed choice starts with its digit.
        ''' </summary>
        Private _maxDecimalPlaces As String = "3 decimals"
        <Browsable(True)>
        <PropertyValueDisplayedAs("1 decimal", "2 decimals", "3 decimals", "4 decimals", "5 decimals", "6 decimals")>
        Public Property MaxDecimalPlaces As String
            Get
                Return _maxDecimalPlaces
            End Get
            Set(value As String)
                _maxDecimalPlaces = value
            End Set
        End Property

        ''' <summary>
        ''' Text spec handed to GetExponents; the resulting array supplies the value for each e
        ''' placeholder.
        ''' </summary>
        Private _exponents As String = 2
        <Browsable(True)>
        <TypeConverter(GetType(Properties.TypeConverters.ConverterGeneric))>
        <Editor(GetType(Properties.Editors.EditorExponents), GetType(Drawing.Design.UITypeEditor))>
        Public Property Exponents() As String
            Get
                Return _exponents
            End Get
            Set(ByVal value As String)
                _exponents = value
            End Set
        End Property

        ''' <summary>
        ''' Display text of the patterns button row: the patterns file name without extension, or a
        ''' default label when no file is in use.
        ''' </summary>
        Private _editPatterns As String = String.Empty
        <TypeConverter(GetType(Properties.TypeConverters.ConverterGeneric))>
        Public Property EditPatterns As String
            Get
                Return _editPatterns
            End Get
            Set(value As String)
                _editPatterns = value
            End Set
        End Property

        ''' <summary>
        ''' Converted with BooleanToInteger into each expression's MultiplicationFormat, both when
        ''' generating and when updating.
        ''' </summary>
        Private _useDotForMultiplication As Boolean
        <Browsable(True)>
        <PropertyValueDisplayedAsAttribute("", "")>
        Public Property UseDotForMultiplication As Boolean
            Get
                Return _useDotForMultiplication
            End Get
            Set(value As Boolean)
                _useDotForMultiplication = value
            End Set
        End Property
#End Region

#Region "Methods"
        ''' <summary>
        ''' Gets properties from the subclass
        ''' </summary>
        ''' <param name="propGrid"></param>
        ''' <remarks></remarks>
        Public Overrides Sub GetProperties(ByVal propGrid As PropertyGrid)

            'Variables
            Dim itemEnumerator As PropertyEnumerator = Nothing
            ' Rows are appended in display order after the base class's initial rows and before
            ' its final rows.
            Dim propertyEnumerator As PropertyEnumerator = Nothing
            'Validate parameters
            If propGrid Is Nothing Then Throw New ArgumentNullException("propGrid")

            'Code
            itemEnumerator = MyBase.GetInitialProperties(propGrid)

            'Add properties
            propertyEnumerator = propGrid.AppendProperty(itemEnumerator, 1, "Hidden Operators", Me, "HiddenOperators", "")
            ' The list feel offers the values from the PropertyValueDisplayedAs attribute on
            ' HiddenOperators.
            propertyEnumerator.Property.Feel = propGrid.GetRegisteredFeel("list")
            ' Hidden count, range, decimals and exponents are tagged for regeneration because they
            ' are read while drawing new expressions, not while reprocessing existing ones.
            propertyEnumerator.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate
            propertyEnumerator.Property.Comment = "Sets the number of operators to hide."

            ' Edit button row with id ButtonEditElement1, tagged for refresh; EditElement1 opens
            ' the patterns editor and regenerates on OK.
            propertyEnumerator = propGrid.AppendProperty(itemEnumerator, PropertyIdEnumeration.ButtonEditElement1, "Edit Patterns", Me, "EditPatterns", "")
            propertyEnumerator.Property.Feel = propGrid.GetRegisteredFeel("editbutton")
            propertyEnumerator.Property.ImageIndex = 0
            propertyEnumerator.Property.Tag = PropertyTagEnumeration.Refresh
            propertyEnumerator.Property.Comment = "Opens the patterns editor."

            ' Current-culture N0 text of the validator bounds, e.g. "-999 to 999" under an English
            ' culture; the same bounds sit in the validator attributes on RangeHigh and RangeLow.
            Dim rangeValid As String = (-999).ToString("N0", CultureInfo.CurrentCulture) _
            + " to " _
            + 999.ToString("N0", CultureInfo.CurrentCulture)

            propertyEnumerator = propGrid.AppendProperty(itemEnumerator, 1, "Range High", Me, "RangeHigh", "")
            propertyEnumerator.Property.Comment = "Sets the high end of the value range. Valid values: " + rangeValid
            propertyEnumerator.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate


            propertyEnumerator = propGrid.AppendProperty(itemEnumerator, 1, "Range Low", Me, "RangeLow", "")
            propertyEnumerator.Property.Comment = "Sets the low end of the value range. Valid values: " + rangeValid
            propertyEnumerator.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate

            propertyEnumerator = propGrid.AppendProperty(itemEnumerator, 8001, "Decimals", Me, "DecimalPlaces", "")
            propertyEnumerator.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate
            propertyEnumerator.Property.Comment = "Sets the number of decimal places in the decimal values."


            ' Rounding and the multiplication sign are tagged for update because
            ' ProcessExpressions reapplies exactly these two settings to the existing expressions
            ' without drawing new numbers.
            propertyEnumerator = propGrid.AppendProperty(itemEnumerator, 1, "Round Fractional Answers", Me, "MaxDecimalPlaces", "")
            propertyEnumerator.Property.Feel = propGrid.GetRegisteredFeel("list")
            propertyEnumerator.Property.Tag = PropertyTagEnumeration.ExerciseSetUpdate
            propertyEnumerator.Property.Comment = "Sets the number of decimal places to round fractional answers to."

            propertyEnumerator = propGrid.AppendProperty(itemEnumerator, 1, "Exponents", Me, "Exponents", "")
            propertyEnumerator.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate
            propertyEnumerator.Property.Comment = "Sets the number of exponents."


            ' The checkbox feel and the checkbox look together render the Boolean as a tick box.
            propertyEnumerator = propGrid.AppendProperty(itemEnumerator, 2, "Use Dot for Multiplication", Me, "UseDotForMultiplication", "")
            propertyEnumerator.Property.Feel = propGrid.GetRegisteredFeel("checkbox")
            propertyEnumerator.Property.Value.Look = New PropertyCheckboxLook()
            propertyEnumerator.Property.Comment = "Determines whether the dot operator is used to denote multiplication rather than the multiplication sign."
            propertyEnumerator.Property.Tag = PropertyTagEnumeration.ExerciseSetUpdate
            ' Called last so the base class's trailing rows follow these.
            MyBase.GetFinalProperties(propGrid)
        End Sub

        Public Sub New()
            MyBase.New()
            ElementName = "AdvancedOps.FindOperators"
            Name = "Multiple Operations: Missing Operators"
            ' ElementName must already be set here, because the workspace looks up the active
            ' state by that key.
            IsActiveActivity = My.Forms.FormWorkspace.GetSetReferenceIsActive(ElementName)
            Instructions.Text = "Supply the missing operators to make the solution true."
            Title.Text = Name
            HasAnswerBank = False
        End Sub
        ''' <summary>
        ''' Only loads patterns; exercises themselves come from generation or from ReadElement.
        ''' </summary>
        Public Overrides Sub Load()
            LoadPatternsCollection()
        End Sub
        ''' <summary>
        ''' Falls back to the defaults in four cases: VerifyFilePath returns empty, GetXmlDocument
        ''' returns Nothing, the data file type is not MultipleOperationsPatterns, or no pattern
        ''' could be read.
        ''' </summary>
        Private Sub LoadPatternsCollection()
            'Code
            Dim notSingleFilePath As String = MultipleOperationsUtilities.VerifyFilePath(PatternsFilePath)
            If notSingleFilePath = String.Empty Then
                LoadDefaultPatterns()
            Else
                Dim patternsXmlDoc As New XmlDocument()
                patternsXmlDoc = MultipleOperationsUtilities.GetXmlDocument(notSingleFilePath)
                If patternsXmlDoc Is Nothing Then
                    LoadDefaultPatterns()
                Else
                    'Create a Navigator that is bound to our XMLDocument
                    Dim patternsNavigator As XPathNavigator = patternsXmlDoc.CreateNavigator()
                    Dim expectedFileType As String = "MultipleOperationsPatterns"
                    If XmlUtilities.DataFileTypeIsMatch(patternsNavigator, expectedFileType) = False Then
                        LoadDefaultPatterns()
                        Exit Sub
                    End If
                    'Locate the start of data in the template file
                    Dim patternEnumNode As XPathNodeIterator = patternsNavigator.SelectDescendants("Patterns", "http://www.zallalor.com", True)
                    ' Moves onto the first Patterns element; its element children are the
                    ' individual patterns.
                    patternEnumNode.MoveNext()
                    'Now we will descend to the next level
                    Dim patternIterator As XPathNodeIterator = patternEnumNode.Current.SelectChildren(XPathNodeType.Element)
                    'Now enumerate the patterns to get the data into the collection
                    If patternIterator.Count > 0 Then 'We make sure there is atleast 1
                        Dim aPattern As PatternItem
                        ' Each child is read positionally: its first attribute becomes Active and
                        ' its second becomes Value, so the file must keep that attribute order, as
                        ' WritePatternsCollection does.
                        Do While patternIterator.MoveNext
                            ' A child whose first attribute cannot be converted for Active throws
                            ' InvalidCastException; it is skipped, because Add is never reached.
                            Try
                                aPattern = New PatternItem
                                patternIterator.Current.MoveToFirstAttribute()
                                aPattern.Active = patternIterator.Current.Value
                                patternIterator.Current.MoveToNextAttribute()
                                aPattern.Value = patternIterator.Current.Value
                                Patterns.Add(aPattern)
                            Catch ex As InvalidCastException

                            End Try
                            ' Returns from the attribute to the element so the next MoveNext steps
                            ' to the following sibling pattern; this also runs after a skipped
                            ' child.
                            patternIterator.Current.MoveToParent()
                        Loop
                    End If
                    ' A file that yielded no patterns falls back to the defaults rather than
                    ' leaving the set with none.
                    If Patterns.Count > 0 Then
                        ' Shows the file name without extension in the Edit Patterns row, e.g.
                        ' "mine.xml" shows as "mine".
                        EditPatterns = IO.Path.GetFileNameWithoutExtension(PatternsFilePath)
                    Else
                        LoadDefaultPatterns()
                    End If
                End If
            End If
        End Sub
        ''' <summary>
        ''' Resets to the built-in patterns and clears the file path, so later saves and loads treat
        ''' the set as using defaults.
        ''' </summary>
        Private Sub LoadDefaultPatterns()
            Patterns = MultipleOperationsUtilities.GetDefaultPatterns()
            EditPatterns = "default patterns"
            PatternsFilePath = String.Empty
        End Sub
        ''' <summary>
        ''' Full regeneration in this order: new data, exercise items wrapping it, display values,
        ''' layout, then the base class; each step reads what the previous one produced.
        ''' </summary>
        Public Overrides Sub ExerciseSetGenerate()
            GenerateNewData()
            CreateExercises()
            LoadExpressionsDisplay()
            CreateStructure()
            MyBase.ExerciseSetGenerate()
        End Sub
        ''' <summary>
        ''' Reformats the existing expressions for rounding and the multiplication sign without
        ''' drawing new numbers; the items keep their expressions.
        ''' </summary>
        Public Overrides Sub ExerciseSetUpdate()
            ProcessExpressions()
            LoadExpressionsDisplay()
            MyBase.ExerciseSetUpdate()
        End Sub
        ''' <summary>
        ''' Runs once ReadElement has filled Expressions: rebuilds the items from them, lays them
        ''' out and applies fonts and answer-line widths, with no new data.
        ''' </summary>
        Public Overrides Sub SetupAfterOpen(width As Integer)
            CreateExercises()
            LoadExpressionsDisplay()
            CreateStructure()
            RefreshStructure()
            MyBase.SetupAfterOpen(width)
        End Sub
        Public Overrides Sub GenerateNewData()
            Dim minValue, maxValue As Integer
            minValue = Me.RangeLow
            maxValue = Me.RangeHigh
            minValue = MyMath.Utilities.CheckMinValue(minValue, maxValue)
            ' Collects the Value of every active pattern; if none is active the single pattern "n
            ' + n" is used instead, so there is always at least one to choose from.
            Dim activePatternsList As New ArrayList()
            For Each pattern As PatternItem In Patterns
                If pattern.Active Then
                    activePatternsList.Add(pattern.Value)
                End If
            Next
            If activePatternsList.Count = 0 Then activePatternsList.Add("n + n")
            Dim expression As MultipleOperationsExpression
            Dim index As Integer

            ' Cleared before refilling, so NumberOfExercises alone sets the new count.
            Expressions.Clear()
            ' One expression per exercise; its pattern is chosen now and its numbers are drawn in
            ' the loop below.
            For exercise As Integer = 0 To NumberOfExercises - 1
                expression = New MultipleOperationsExpression
                expression.IsFindOperatorsFormat = True
                ' Hidden count and rounding digit are copied into each expression; the digit is
                ' the first character of MaxDecimalPlaces.
                expression.HiddenOperators = CInt(Me.HiddenOperators)
                expression.MaxDecimalPlaces = CInt(MaxDecimalPlaces.Substring(0, 1))
                ' Random.Next(count) returns 0 to count - 1, so every active pattern can be
                ' picked, and the same one may be picked repeatedly.
                index = My.Forms.FormWorkspace.MyRandom.Next(activePatternsList.Count)
                expression.Pattern = activePatternsList.Item(index)
                expression.MultiplicationFormat = Utilities.BooleanToInteger(UseDotForMultiplication)
                Expressions.Add(expression)
            Next

            'Now we process our expressions

            'Variables
            Dim exponentsArray As Integer() = MyMath.Utilities.GetExponents(Me.Exponents, 100)
            ' Both arrays are indexed through GetDecimalCounter inside the loop, once for each d
            ' or e placeholder.
            Dim decimalPlacesArray As Integer() = MyMath.Utilities.GetDecimalPlaces(Me.DecimalPlaces, 100)
            Dim parseStringChar As String = String.Empty
            Dim parseStringNumber As String = String.Empty
            Dim numberInteger As Integer
            Dim decimalPlaceCount As Integer
            Dim parseStringDecimal As String = String.Empty
            Dim parseStringExponent As String = String.Empty
            Dim component As ParseComponent
            Dim isDuplicateExpression As Boolean
            ' Counts expressions that stayed duplicates after every retry; it is reset for each
            ' generation.
            DuplicateCount = 0
            For index1 As Integer = 0 To Expressions.Count - 1
                ' Each expression gets up to 1001 attempts (count 0 through 1000) to produce
                ' component values not already used by an earlier expression.
                expression = Expressions.Item(index1)
                'Construction of a valid expression
                For count As Integer = 0 To 1000
                    'This where we parse our expression
                    For patternChar As Integer = 0 To expression.Pattern.Length - 1
                        'Evaluate character in pattern to construct parse object
                        parseStringChar = expression.Pattern.Substring(patternChar, 1)

                        ' The pattern is read one character at a time: n, d and e become random
                        ' operands, brackets and ^ are copied as structure, and the four
                        ' arithmetic signs become operator components that can be hidden; =,
                        ' spaces and any other character add nothing.
                        Select Case parseStringChar
                            ' Random.Next(min, max + 1) includes the high end, so with the
                            ' defaults the value is 1 to 9.
                            Case "n" 'We encountered an integer variable
                                'Need to process the integer and add to the parse array
                                parseStringNumber = My.Forms.FormWorkspace.MyRandom.Next(minValue, maxValue + 1).ToString()
                                component = New ParseComponent(AdvancedOpsComponentTypeEnumeration.NumberInteger, parseStringNumber)
                                expression.ParseComponents.Add(component)
                            ' A d placeholder draws a whole number from the same range and turns
                            ' it into a decimal with GetDecimalValue, using the next entry of the
                            ' decimal-places array.
                            Case "d" 'We encountered a decimal variable

                                'Need to procress the decimal and add to the parse array
                                'Need to create our number
                                numberInteger = My.Forms.FormWorkspace.MyRandom.Next(minValue, maxValue + 1)
                                'Get the decimal places increment
                                decimalPlaceCount = decimalPlacesArray(MyMath.Utilities.GetDecimalCounter)
                                'Now assemble the components of our decimal number
                                parseStringDecimal = MyMath.Utilities.GetDecimalValue(numberInteger, decimalPlaceCount)
                                'Create the parse component and add to the array
                                component = New ParseComponent(AdvancedOpsComponentTypeEnumeration.NumberDecimal, parseStringDecimal)
                                expression.ParseComponents.Add(component)

                            ' An e placeholder takes its value from the exponents array, not from
                            ' the operand range.
                            Case "e" 'We encountered an exponent variable
                                'Need to process the exponent and add to the parse array
                                parseStringExponent = exponentsArray(MyMath.Utilities.GetDecimalCounter).ToString()
                                component = New ParseComponent(AdvancedOpsComponentTypeEnumeration.Exponent, parseStringExponent)
                                expression.ParseComponents.Add(component)
                            Case "^" 'We encountered an exponent symbol
                                component = New ParseComponent(AdvancedOpsComponentTypeEnumeration.ExpSymbol, parseStringChar)
                                expression.ParseComponents.Add(component)
                            Case "(" 'We encountered a left parenthesis
                                component = New ParseComponent(AdvancedOpsComponentTypeEnumeration.LeftParenthesis, parseStringChar)
                                expression.ParseComponents.Add(component)
                            Case ")" 'We encountered a right parenthesis
                                component = New ParseComponent(AdvancedOpsComponentTypeEnumeration.RightParenthesis, parseStringChar)
                                expression.ParseComponents.Add(component)
                            Case "[" 'We encountered a left bracket
                                component = New ParseComponent(AdvancedOpsComponentTypeEnumeration.LeftBracket, parseStringChar)
                                expression.ParseComponents.Add(component)
                            Case "]" 'We encountered a right bracket
                                component = New ParseComponent(AdvancedOpsComponentTypeEnumeration.RightBracket, parseStringChar)
                                expression.ParseComponents.Add(component)
                            ' Only these four signs set IsOperator, which is what HideOperators
                            ' selects from.
                            Case "*" 'We encountered a mulitplication symbol
                                component = New ParseComponent(AdvancedOpsComponentTypeEnumeration.SymbolMultiply, parseStringChar)
                                component.IsOperator = True
                                expression.ParseComponents.Add(component)
                            Case "/" 'We encountered a division symbol
                                component = New ParseComponent(AdvancedOpsComponentTypeEnumeration.SymbolDivision, parseStringChar)
                                component.IsOperator = True
                                expression.ParseComponents.Add(component)
                            Case "+" 'We encountered an addtion symbol
                                component = New ParseComponent(AdvancedOpsComponentTypeEnumeration.SymbolAddition, parseStringChar)
                                component.IsOperator = True
                                expression.ParseComponents.Add(component)
                            Case "-" 'We encountered a subtraction symbol
                                component = New ParseComponent(AdvancedOpsComponentTypeEnumeration.SymbolSubtraction, parseStringChar)
                                component.IsOperator = True
                                expression.ParseComponents.Add(component)
                            ' Equals signs and spaces produce no component, so "n + n" and "n+n"
                            ' yield the same component layout.
                            Case "=" 'We encountered an equals sign
                            Case " " 'We encountered a space
                        End Select
                    Next
                    ' This is where we determine if this is a unique expression
                    For index2 As Integer = 0 To index1 - 1
                        ' An expression is a duplicate of an earlier one only when both have the
                        ' same number of components and every component Value matches in order;
                        ' hidden flags play no part because operators are hidden only after this
                        ' check.
                        If expression.ParseComponents.Count = Expressions.Item(index2).ParseComponents.Count Then
                            isDuplicateExpression = True
                            For parseComponentCount As Integer = 0 To expression.ParseComponents.Count - 1
                                If expression.ParseComponents.Item(parseComponentCount).Value <> Expressions.Item(index2).ParseComponents.Item(parseComponentCount).Value Then
                                    isDuplicateExpression = False
                                End If
                            Next
                            ' Stops at the first earlier match, so a later mismatch cannot clear
                            ' the flag again.
                            If isDuplicateExpression Then Exit For
                        Else
                            isDuplicateExpression = False
                        End If
                    Next
                    ' Unique: hide operators, process the expression and stop retrying.
                    If isDuplicateExpression = False Then
                        HideOperators(expression)
                        expression.Process()
                        Exit For
                    Else
                        ' On the last attempt the duplicate is kept anyway and counted, so
                        ' generation always ends with NumberOfExercises expressions.
                        If count = 1000 Then
                            HideOperators(expression)
                            expression.Process()
                            DuplicateCount += 1
                        Else
                            ' Clears the components so the next attempt starts from an empty list
                            ' rather than appending to this one.
                            expression.ParseComponents.Clear()
                        End If
                    End If
                Next
            Next
            ' Sets the flag only when at least one duplicate had to be kept.
            If DuplicateCount > 0 Then ShowDuplicates = True
        End Sub
        ''' <summary>
        ''' Marks operator components as hidden in scrambled order. The loop stops once
        ''' HiddenOperators of them are marked or the scrambled indexes run out, e.g. with "3"
        ''' requested it exits right after the third mark.
        ''' </summary>
        Private Sub HideOperators(expression As MultipleOperationsExpression)
            Dim operators As New TCollection(Of ParseComponent)
            For Each component As ParseComponent In expression.ParseComponents
                If component.IsOperator Then operators.Add(component)
            Next
            Dim scrambledIndex As TCollection(Of Integer) = MyMath.Utilities.GetScrambledIntegers(operators.Count)
            Dim randomIndex As Integer
            Dim hideCount As Integer
            For counter As Integer = 0 To scrambledIndex.Count - 1
                randomIndex = scrambledIndex.Item(counter)
                operators(randomIndex).IsHiddenOperator = True
                hideCount += 1
                If hideCount = CInt(HiddenOperators) Then Exit For
            Next
            ' Releases the scrambled index collection once marking is done.
            If scrambledIndex IsNot Nothing Then scrambledIndex.Dispose()
        End Sub
        ''' <summary>
        ''' Reapplies the multiplication format and rounding digit to each existing expression and
        ''' processes it again, without drawing new components.
        ''' </summary>
        Private Sub ProcessExpressions()
            For Each expression As MultipleOperationsExpression In Expressions
                expression.MultiplicationFormat = Utilities.BooleanToInteger(UseDotForMultiplication)
                expression.MaxDecimalPlaces = CInt(MaxDecimalPlaces.Substring(0, 1))
                expression.Process()
            Next
        End Sub
        ''' <summary>
        ''' Rebuilds Items as one exercise per expression in the same order, with ExerciseIndex
        ''' equal to that position, starting at 0.
        ''' </summary>
        Private Sub CreateExercises()
            Items.Clear()
            Dim exercise As FindOperatorsExercise
            Dim counter As Integer
            For Each Expression As MultipleOperationsExpression In Expressions
                exercise = New FindOperatorsExercise(Expression)
                exercise.ExerciseIndex = counter
                Items.Add(exercise)
                counter += 1
            Next
        End Sub
        ''' <summary>
        ''' Every item comes from CreateExercises, so each is a FindOperatorsExercise.
        ''' </summary>
        Private Sub CreateStructure()
            For Each exercise As FindOperatorsExercise In Items
                exercise.CreateStructure()
            Next
        End Sub
        ''' <summary>
        ''' Base refresh first, then fonts, answer-line widths and dimensions.
        ''' </summary>
        Public Overrides Sub Refresh()
            MyBase.Refresh()
            RefreshStructure()
        End Sub
        ''' <summary>
        ''' Sets display values with the current rounding, then hands each item the expression at
        ''' its own position; this pairing relies on CreateExercises having built Items from
        ''' Expressions in the same order.
        ''' </summary>
        Private Sub LoadExpressionsDisplay()
            Dim expressionIndex As Integer
            For Each expression As MultipleOperationsExpression In Expressions
                expression.MaxDecimalPlaces = CInt(MaxDecimalPlaces.Substring(0, 1))
                expression.SetDisplayValue()
            Next
            For Each exercise As FindOperatorsExercise In Items
                exercise.Expression = Expressions.Item(expressionIndex)
                expressionIndex += 1
            Next
        End Sub
        ''' <summary>
        ''' Formatting must come before SetAnswerLines, which measures the answer labels, and
        ''' dimensions are calculated last, once the widths are known.
        ''' </summary>
        Private Sub RefreshStructure()
            'Set the font /color / line thickness
            For Each exercise As FindOperatorsExercise In Items
                exercise.RefreshStructureFormat(MyBase.Appearance.MyFont, MyBase.Appearance.MyColor, MyBase.Appearance.MyKeyColor)
                exercise.RefreshExerciseNumber(MyBase.Numbering.MyFont, MyBase.Numbering.MyColor)
            Next
            'Set the width of the answer area so that all answers are justified
            SetAnswerLines()
            For Each exercise As FindOperatorsExercise In Items
                exercise.CalculateDimensions()
            Next
        End Sub
        ''' <summary>
        ''' Gives every exercise the widest answer-label width, e.g. widths 40, 55 and 48 all become
        ''' 55, so the answers line up; with no items the maximum stays 0.
        ''' </summary>
        Private Sub SetAnswerLines()
            Dim exercise As Items.Exercise
            Dim maxValue As Integer
            Dim currentValue As Integer
            For Each exercise In Items
                currentValue = exercise.AcquireAnswerLabelWidth()
                If currentValue > maxValue Then maxValue = currentValue
            Next
            For Each exercise In Items
                exercise.AnswerLineWidth = maxValue
                exercise.SetAnswerLineOptions(MyBase.Appearance.AnswerLines)
            Next
        End Sub

        ''' <summary>
        ''' Writes the set element with its properties, patterns and base content, then one child
        ''' per exercise inside Exercises; ReadElement finds Patterns and Exercises by name.
        ''' </summary>
        Public Overrides Function WriteElement(ByVal writer As System.Xml.XmlWriter) As System.Xml.XmlWriter
            'Validate paramters
            If writer Is Nothing Then Throw New ArgumentNullException("writer")
            'Start element
            writer.WriteStartElement(ElementName, "http://www.zallalor.com")
            'Write properties
            writer = XmlUtilities.WriteProperties(writer, Me, "General")
            'Write path to patterns file
            writer = WritePatternsCollection(writer)
            'Write the element for the underlying exercises
            writer = MyBase.WriteElement(writer)
            'Begin exercises element
            writer.WriteStartElement("Exercises", "http://www.zallalor.com")
            'Write each exercise object
            For Each exercise As FindOperatorsExercise In Items
                ' Each exercise writes itself; ReadExercises later rebuilds expressions from these
                ' elements.
                writer = exercise.WriteXml(writer)
            Next
            'End exercises element
            writer.WriteEndElement()
            'End element
            writer.WriteEndElement()
            'Return output;
            Return writer
        End Function
        ''' <summary>
        ''' Options only: the settings and the base options, without patterns or exercises.
        ''' </summary>
        Public Overrides Function WriteOptions(writer As XmlWriter) As XmlWriter
            'Validate paramters
            If writer Is Nothing Then Throw New ArgumentNullException(NameOf(writer))
            'Write properties
            writer = XmlUtilities.WriteProperties(writer, Me, "General")
            'Write the element for the underlying exercises
            writer = MyBase.WriteOptions(writer)
            'Return output;
            Return writer
        End Function
        ''' <summary>
        ''' Reads properties first so that MaxDecimalPlaces is already loaded when ReadExercises
        ''' applies it to each expression; the base class reads last.
        ''' </summary>
        Public Overrides Sub ReadElement(ByVal iterator As System.Xml.XPath.XPathNodeIterator)
            If iterator IsNot Nothing Then
                XmlUtilities.ReadProperties(iterator, Me, "General", False)
                Dim patternsIterator As XPathNodeIterator
                ' SelectDescendants searches the whole subtree of the current node, so Patterns is
                ' found at any depth below the set element.
                patternsIterator = iterator.Current.SelectDescendants("Patterns", "http://www.zallalor.com", True)
                ReadPatternsCollection(patternsIterator)
                'Re use iterator to read exercises collection
                Dim exercisesIterator As XPathNodeIterator
                exercisesIterator = iterator.Current.SelectDescendants("Exercises", "http://www.zallalor.com", True)
                ReadExercises(exercisesIterator)
                MyBase.ReadElement(iterator)
            End If
        End Sub
        ''' <summary>
        ''' Counterpart of WriteOptions: settings and base options only.
        ''' </summary>
        Public Overrides Sub ReadOptions(iterator As XPathNodeIterator)
            If iterator IsNot Nothing Then
                XmlUtilities.ReadProperties(iterator, Me, "General", False)
                MyBase.ReadOptions(iterator)
            End If
        End Sub
        ''' <summary>
        ''' One Pattern element per item, with active written before value; both readers take the
        ''' first attribute as Active and the second as Value, so this order must be kept.
        ''' </summary>
        Private Function WritePatternsCollection(writer As XmlWriter) As XmlWriter
            'Start Patterns element
            writer.WriteStartElement("Patterns", "http://www.zallalor.com")
            'Add each pattern
            For Each pattern As PatternItem In Patterns
                'Start Pattern element
                writer.WriteStartElement("Pattern")
                writer.WriteAttributeString("active", pattern.Active)
                writer.WriteAttributeString("value", pattern.Value)
                'End Pattern element
                writer.WriteEndElement()
            Next
            'End Patterns element
            writer.WriteEndElement()
            'Return output
            Return writer
        End Function
        ''' <summary>
        ''' Clears Patterns and refills it from the first Patterns element found; if that element
        ''' has no children the collection is left empty.
        ''' </summary>
        Private Sub ReadPatternsCollection(iteratorPatterns As XPathNodeIterator)
            If iteratorPatterns IsNot Nothing Then
                Patterns.Clear()
                iteratorPatterns.MoveNext()
                ' Replaces the iterator with one over the Patterns element's child elements.
                iteratorPatterns = iteratorPatterns.Current.SelectChildren(XPathNodeType.Element)
                If iteratorPatterns.Count > 0 Then
                    Dim pattern As PatternItem
                    Dim iteratorPattern As XPathNodeIterator
                    While iteratorPatterns.MoveNext
                        iteratorPattern = iteratorPatterns.Current.SelectChildren(XPathNodeType.Element)
                        pattern = New PatternItem
                        ' Active and Value are read positionally from the first and second
                        ' attributes, matching the order WritePatternsCollection writes.
                        iteratorPattern.Current.MoveToFirstAttribute()
                        pattern.Active = iteratorPattern.Current.Value
                        iteratorPattern.Current.MoveToNextAttribute()
                        pattern.Value = iteratorPattern.Current.Value
                        Patterns.Add(pattern)
                    End While
                End If
            End If
        End Sub
        ''' <summary>
        ''' Appends one expression for each element found two levels below Exercises, that is, each
        ''' child of each exercise element.
        ''' </summary>
        Private Sub ReadExercises(iteratorExercises As XPathNodeIterator)
            'Read in the exercises
            Dim iteratorExercise As XPathNodeIterator
            Dim exercise As MultipleOperationsExpression
            iteratorExercises.MoveNext()
            iteratorExercises = iteratorExercises.Current.SelectChildren(XPathNodeType.Element)
            If iteratorExercises.Count > 0 Then
                While iteratorExercises.MoveNext
                    iteratorExercise = iteratorExercises.Current.SelectChildren(XPathNodeType.Element)
                    Do While iteratorExercise.MoveNext
                        exercise = New MultipleOperationsExpression
                        ' The rounding digit is set before ReadXmlForFindOperators reads the
                        ' expression.
                        exercise.MaxDecimalPlaces = CInt(MaxDecimalPlaces.Substring(0, 1))
                        exercise.ReadXmlForFindOperators(iteratorExercise)
                        Expressions.Add(exercise)
                    Loop
                End While
            End If
        End Sub
        ''' <summary>
        ''' Returns True only when the item is a FindOperatorsExercise and its own editor reports a
        ''' change.
        ''' </summary>
        Public Overrides Function EditItem(item As Items.Item) As Boolean
            If item IsNot Nothing Then
                If item.ItemType = ItemTypeEnumeration.Exercise Then
                    Dim ex As FindOperatorsExercise = TryCast(item, FindOperatorsExercise)
                    If ex IsNot Nothing Then
                        If ex.Edit() Then
                            ' Writes the edited solution into the answer bank at the exercise's
                            ' position.
                            Me.AnswerBank.ChangeAnswerBank(ex.ExerciseIndex, ex.Expression.Solution)
                            Return True
                        End If
                    End If
                End If
            End If
            Return False

        End Function
        ''' <summary>
        ''' Opens the patterns editor on a copy of the patterns, so cancelling leaves the set
        ''' untouched; the current range, decimals, exponents and rounding are passed along.
        ''' </summary>
        Public Overrides Function EditElement1() As Boolean
            Using dialog As New PatternsEditor(CType(Patterns.Clone, TCollection(Of PatternItem)), PatternsFilePath)
                dialog.RangeHigh = Me.RangeHigh
                dialog.RangeLow = Me.RangeLow
                dialog.DecimalPlaces = Me.DecimalPlaces
                dialog.Exponents = Me.Exponents
                dialog.MaxDecimalPlaces = Me.MaxDecimalPlaces
                Dim diagResult As DialogResult
                diagResult = dialog.ShowDialog()

                ' On OK the edited patterns are copied back, the label follows the chosen file,
                ' and the set is regenerated with them.
                If diagResult = Windows.Forms.DialogResult.OK Then
                    Patterns = CType(dialog.Patterns.Clone(), TCollection(Of PatternItem))
                    PatternsFilePath = dialog.PatternsFilePath
                    ' A path that does not name an existing file is cleared, so the set is treated
                    ' as using defaults.
                    If IO.File.Exists(PatternsFilePath) = True Then
                        EditPatterns = IO.Path.GetFileNameWithoutExtension(PatternsFilePath)
                    Else
                        EditPatterns = "default templates"
                        PatternsFilePath = String.Empty
                    End If
                    ExerciseSetGenerate()
                    Return True
                End If
            End Using
            Return False
        End Function
        ''' <summary>
        ''' MemberwiseClone copies field references, so the expression and pattern collections are
        ''' replaced with their own clones to keep the copy from sharing them with this set; the
        ''' copy then goes through the Clone overload that takes an object.
        ''' </summary>
        Public Overrides Function Clone() As Object
            Dim clonedExerciseSet As FindOperators = CType(MemberwiseClone(), FindOperators)
            clonedExerciseSet._expressions = CType(Expressions.Clone, TCollection(Of MultipleOperationsExpression))
            clonedExerciseSet._patterns = CType(Patterns.Clone(), TCollection(Of PatternItem))
            clonedExerciseSet = CType(Clone(clonedExerciseSet), FindOperators)
            Return clonedExerciseSet
        End Function
#End Region
    End Class
End Namespace
