' Builds and manages a set of multiple-operation arithmetic exercises whose expressions are
' produced from character patterns such as "n + n". Patterns come from an XML patterns file, or
' from the built-in defaults when that file is missing, unreadable or yields none. GenerateNewData
' turns active patterns into parsed expressions, CreateExercises wraps each in an exercise, and
' LoadExpressionsDisplay pairs them back by position, so those steps must run in that order.
' Settings, patterns and exercises are saved to and read from the document XML, and the property
' grid exposes settings that either regenerate values or only reprocess existing expressions.
Imports System.Globalization
Imports System.Xml
Imports System.Xml.XPath
Imports ZallaLor.MathResourceStudio7.MyMath

Namespace AdvancedOps


Public Class MultipleOperations
    Inherits DocData.ExerciseSet

#Region "Declarations"

    ''' <summary>
    ''' Expressions own the generated values; exercises in Items are built from them in the same
    ''' order, and that order is relied on when pairing them later.
    ''' </summary>
    Private _expressions As New MyCollections.TCollection(Of MultipleOperationsExpression)
    Private _patterns As New MyCollections.TCollection(Of PatternItem)
    ''' <summary>
    ''' An empty path means the default patterns are in use.
    ''' </summary>
    Private _patternsFilePath As String = String.Empty
    ''' <summary>
    ''' With _rangeLow, gives a default integer range of 1 to 9 inclusive.
    ''' </summary>
    Private _rangeHigh As Integer = 9
    Private _rangeLow As Integer = 1
    Private _decimalPlaces As String = 0
    ''' <summary>
    ''' Stored as the display text; only its first character is parsed as the digit count, e.g. "3
    ''' decimals" gives 3.
    ''' </summary>
    Private _maxDecimalPlaces As String = "3 decimals"
    Private _exponents As String = 2
    ''' <summary>
    ''' Text shown on the edit-button row: a file name without extension or a default label, not
    ''' pattern data.
    ''' </summary>
    Private _editPatterns As String = String.Empty
    Private _useDotForMultiplication As Boolean

#End Region

#Region "Public Properties"

    Public ReadOnly Property Expressions As MyCollections.TCollection(Of MultipleOperationsExpression)
        Get
            Return _expressions
        End Get
    End Property

    ''' <summary>
    ''' The setter replaces the whole collection, which loading defaults and the patterns editor
    ''' both rely on.
    ''' </summary>
    Public Property Patterns As MyCollections.TCollection(Of PatternItem)
        Get
            Return _patterns
        End Get
        Set
            _patterns = Value
        End Set
    End Property

#End Region

#Region "Database Properties"

    <ComponentModel.Browsable(True)>
    Public Property PatternsFilePath As String
        Get
            Return _patternsFilePath
        End Get
        Set
            _patternsFilePath = Value
        End Set
    End Property

    <ComponentModel.Browsable(True)>
    <VisualHint.SmartPropertyGrid.PropertyValidator(GetType(VisualHint.SmartPropertyGrid.PropertyValidatorMinMax), {-999, 999})>
    Public Property RangeHigh As Integer
        Get
            Return _rangeHigh
        End Get
        Set
            _rangeHigh = Value
        End Set
    End Property

    <ComponentModel.Browsable(True)>
    <VisualHint.SmartPropertyGrid.PropertyValidator(GetType(VisualHint.SmartPropertyGrid.PropertyValidatorMinMax), {-999, 999})>
    Public Property RangeLow As Integer
        Get
            Return _rangeLow
        End Get
        Set
            _rangeLow = Value
        End Set
    End Property

    <ComponentModel.Browsable(True)>
    <ComponentModel.TypeConverter(GetType(Properties.TypeConverters.ConverterGeneric))>
    <ComponentModel.Editor(GetType(Properties.Editors.EditorDecimalPlaces), GetType(System.Drawing.Design.UITypeEditor))>
    Public Property DecimalPlaces As String
        Get
            Return _decimalPlaces
        End Get
        Set
            _decimalPlaces = Value
        End Set
    End Property

    <ComponentModel.Browsable(True)>
    <VisualHint.SmartPropertyGrid.PropertyValueDisplayedAs("1 decimal", "2 decimals", "3 decimals", "4 decimals", "5 decimals", "6 decimals")>
    Public Property MaxDecimalPlaces As String
        Get
            Return _maxDecimalPlaces
        End Get
        Set
            _maxDecimalPlaces = Value
        End Set
    End Property

    <ComponentModel.Browsable(True)>
    <ComponentModel.TypeConverter(GetType(Properties.TypeConverters.ConverterGeneric))>
    <ComponentModel.Editor(GetType(Properties.Editors.EditorExponents), GetType(System.Drawing.Design.UITypeEditor))>
    Public Property Exponents As String
        Get
            Return _exponents
        End Get
        Set
            _exponents = Value
        End Set
    End Property

    <ComponentModel.TypeConverter(GetType(Properties.TypeConverters.ConverterGeneric))>
    Public Property EditPatterns As String
        Get
            Return _editPatterns
        End Get
        Set
            _editPatterns = Value
        End Set
    End Property

    <ComponentModel.Browsable(True)>
    <VisualHint.SmartPropertyGrid.PropertyValueDisplayedAs("", "")>
    Public Property UseDotForMultiplication As Boolean
        Get
            Return _useDotForMultiplication
        End Get
        Set
            _useDotForMultiplication = Value
        End Set
    End Property

#End Region

#Region "Property Grid"

    Public Overrides Sub GetProperties(propGrid As VisualHint.SmartPropertyGrid.PropertyGrid)
        ' Without a grid there is nothing to append to, so the call fails fast.
        If propGrid Is Nothing Then Throw New ArgumentNullException("propGrid")

        Dim propInitial As VisualHint.SmartPropertyGrid.PropertyEnumerator = Nothing
        Dim prop As VisualHint.SmartPropertyGrid.PropertyEnumerator = Nothing
        ' Base-class rows come first and are the parent for every row appended here;
        ' GetFinalProperties closes the list last.
        propInitial = GetInitialProperties(propGrid)
        ' Edit-button row whose value is the EditPatterns label, tagged Refresh rather than a
        ' regenerate or update tag.
        prop = propGrid.AppendProperty(propInitial, Enumerations.PropertyIdEnumeration.ButtonEditElement1, "Edit Patterns", Me, "EditPatterns", "")
        prop.Property.Feel = propGrid.GetRegisteredFeel("editbutton")
        prop.Property.ImageIndex = 0
        prop.Property.Tag = Enumerations.PropertyTagEnumeration.Refresh
        prop.Property.Comment = "Opens the patterns editor."
        ' Formatted with N0 in the current culture, e.g. "-999 to 999"; values under 1000 get no
        ' group separator.
        Dim validValues As String = (-999).ToString("N0", CultureInfo.CurrentCulture) & " to " & 999.ToString("N0", CultureInfo.CurrentCulture)
        prop = propGrid.AppendProperty(propInitial, Enumerations.PropertyGridItemTypeEnumeration.Integer, "Range High", Me, "RangeHigh", "")
        prop.Property.Comment = "Sets the high end of the value range. Valid values: " & validValues
        ' Range, decimals and exponents change the drawn numbers, so they carry the
        ' ExerciseSetGenerate tag; rounding and the dot option carry ExerciseSetUpdate because
        ' they only change how existing expressions are processed.
        prop.Property.Tag = Enumerations.PropertyTagEnumeration.ExerciseSetGenerate
        prop = propGrid.AppendProperty(propInitial, Enumerations.PropertyGridItemTypeEnumeration.Integer, "Range Low", Me, "RangeLow", "")
        prop.Property.Comment = "Sets the low end of the value range. Valid values: " & validValues
        prop.Property.Tag = Enumerations.PropertyTagEnumeration.ExerciseSetGenerate
        prop = propGrid.AppendProperty(propInitial, 8001, "Decimals", Me, "DecimalPlaces", "")
        prop.Property.Tag = Enumerations.PropertyTagEnumeration.ExerciseSetGenerate
        prop.Property.Comment = "Sets the number of decimal places in the decimal values."
        prop = propGrid.AppendProperty(propInitial, Enumerations.PropertyGridItemTypeEnumeration.Integer, "Round Fractional Answers", Me, "MaxDecimalPlaces", "")
        ' Shown as a list whose choices come from the display strings on MaxDecimalPlaces.
        prop.Property.Feel = propGrid.GetRegisteredFeel("list")
        prop.Property.Tag = Enumerations.PropertyTagEnumeration.ExerciseSetUpdate
        prop.Property.Comment = "Sets the number of decimal places to round fractional answers to."
        prop = propGrid.AppendProperty(propInitial, Enumerations.PropertyGridItemTypeEnumeration.Integer, "Exponents", Me, "Exponents", "")
        prop.Property.Tag = Enumerations.PropertyTagEnumeration.ExerciseSetGenerate
        prop.Property.Comment = "Sets the number of exponents."
        prop = propGrid.AppendProperty(propInitial, Enumerations.PropertyGridItemTypeEnumeration.Boolean, "Use Dot for Multiplication", Me, "UseDotForMultiplication", "")
        prop.Property.Feel = propGrid.GetRegisteredFeel("checkbox")
        ' A checkbox look is set on the value as well as the checkbox feel.
        prop.Property.Value.Look = New VisualHint.SmartPropertyGrid.PropertyCheckboxLook()
        prop.Property.Comment = "Determines whether the dot operator is used to denote multiplication rather than the multiplication sign."
        prop.Property.Tag = Enumerations.PropertyTagEnumeration.ExerciseSetUpdate
        GetFinalProperties(propGrid)
    End Sub

#End Region

#Region "New"

    Public Sub New()
        ' Serves as the XML element name in WriteElement and as the key for looking up whether
        ' this activity is active.
        ElementName = "AdvancedOps." & "MultipleOperations"
        Name = "Multiple Operations"
        IsActiveActivity = My.Forms.FormWorkspace.GetSetReferenceIsActive(ElementName)
        Instructions.Text = "Find the solution."
        Title.Text = Name
        HasAnswerBank = True
        HasOrderableAnswerBank = True
    End Sub

#End Region

#Region "Load"

    Public Overloads Overrides Sub Load()
        ' Loading only rebuilds the pattern list; expressions and exercises are left as they are.
        LoadPatternsCollection()
    End Sub

    Private Sub LoadPatternsCollection()
        ' VerifyFilePath's result decides the source: an empty result sends loading straight to
        ' the defaults.
        Dim filePath As String = MultipleOperationsUtilities.VerifyFilePath(_patternsFilePath)
        If filePath = String.Empty Then
            LoadDefaultPatterns()
            Exit Sub
        End If
        Dim xmlDoc As New XmlDocument()
        xmlDoc = MultipleOperationsUtilities.GetXmlDocument(filePath)
        If xmlDoc Is Nothing Then
            LoadDefaultPatterns()
            Exit Sub
        End If
        Dim docNav As XPathNavigator = xmlDoc.CreateNavigator()
        ' A document of another data-file type is rejected and the defaults are used instead.
        If Not XmlUtilities.DataFileTypeIsMatch(docNav, "MultipleOperationsPatterns") Then
            LoadDefaultPatterns()
            Exit Sub
        End If
        ' Only the first Patterns element found is used; its element children are the individual
        ' patterns.
        Dim patternsIterator As XPathNodeIterator = docNav.SelectDescendants("Patterns", "http://www.zallalor.com", True)
        patternsIterator.MoveNext()
        patternsIterator = patternsIterator.Current.SelectChildren(XPathNodeType.Element)
        Patterns.Clear()
        If patternsIterator.Count > 0 Then
            While patternsIterator.MoveNext()
                Try
                    Dim pattern As New PatternItem
                    ' Attributes are read by position, first active then value, which is the order
                    ' WritePatternsCollection writes them.
                    patternsIterator.Current.MoveToFirstAttribute()
                    ' CBool accepts the "True"/"False" text that CStr writes; any other text
                    ' throws InvalidCastException and that pattern alone is skipped.
                    pattern.Active = CBool(patternsIterator.Current.Value)
                    patternsIterator.Current.MoveToNextAttribute()
                    pattern.Value = patternsIterator.Current.Value
                    Patterns.Add(pattern)
                Catch ex As InvalidCastException
                End Try
                ' Moves the navigator off the attribute and back to the pattern element before the
                ' next MoveNext.
                patternsIterator.Current.MoveToParent()
            End While
        End If
        ' A file that parses but gives no usable patterns falls back to the defaults, so Patterns
        ' is never left empty here.
        If Patterns.Count > 0 Then
            ' Shows the file name only, e.g. a path ending in "mine.xml" is labelled "mine".
            EditPatterns = System.IO.Path.GetFileNameWithoutExtension(PatternsFilePath)
        Else
            LoadDefaultPatterns()
        End If
    End Sub

    Private Sub LoadDefaultPatterns()
        Patterns = MultipleOperationsUtilities.GetDefaultPatterns()
        EditPatterns = "default patterns"
        ' Clearing the path keeps the saved state consistent with the label: no file, default
        ' patterns.
        PatternsFilePath = String.Empty
    End Sub

#End Region

#Region "Update"

    Public Overrides Sub ExerciseSetGenerate()
        ' New values first, then exercises built from them, then display text paired by index;
        ' reordering would pair exercises with stale or missing expressions.
        GenerateNewData()
        CreateExercises()
        LoadExpressionsDisplay()
        MyBase.ExerciseSetGenerate()
    End Sub

    Public Overrides Sub ExerciseSetUpdate()
        ' Reprocesses the existing expressions with the current rounding and multiplication
        ' settings without drawing new numbers.
        ProcessExpressions()
        LoadExpressionsDisplay()
        MyBase.ExerciseSetUpdate()
    End Sub

#End Region

#Region "Setup"

    Public Overrides Sub SetupAfterOpen(width As Integer)
        ' Exercises are rebuilt from expressions already read from the file, then formatted and
        ' measured before the base setup runs.
        CreateExercises()
        LoadExpressionsDisplay()
        RefreshStructure()
        MyBase.SetupAfterOpen(width)
    End Sub

#End Region

#Region "Data"

    Public Overrides Sub GenerateNewData()
        Dim low As Integer = RangeLow
        Dim high As Integer = RangeHigh
        ' The result of CheckMinValue replaces the low bound before any values are drawn.
        low = MyMath.Utilities.CheckMinValue(low, high)
        Dim index As Integer
        Dim patternValues As New ArrayList
        Dim pattern As PatternItem
        For Each pattern In Me.Patterns
            If pattern.Active Then
                patternValues.Add(pattern.Value)
            End If
        Next
        ' When no pattern is active, every exercise uses "n + n" so generation never draws from an
        ' empty list.
        If patternValues.Count = 0 Then
            patternValues.Add("n + n")
        End If
        ' Old expressions are dropped; NumberOfExercises new ones are created, each with a pattern
        ' chosen uniformly at random from the active ones.
        Expressions.Clear()
        For i = 0 To (NumberOfExercises - 1)
            Dim expression As New MultipleOperationsExpression
            ' E.g. "4 decimals" gives MaxDecimalPlaces 4.
            expression.MaxDecimalPlaces = CInt(Me.MaxDecimalPlaces.Substring(0, 1))
            index = My.Forms.FormWorkspace.MyRandom.Next(patternValues.Count)
            expression.Pattern = CStr(patternValues.Item(index))
            ' The boolean option is passed to the expression as an integer format code.
            expression.MultiplicationFormat = Utilities.BooleanToInteger(UseDotForMultiplication)
            Expressions.Add(expression)
        Next
        ' Exponent and decimal-place choices are precomputed as arrays and then indexed by
        ' GetDecimalCounter for each "e" or "d".
        Dim exponentValues() As Integer = MyMath.Utilities.GetExponents(Me.Exponents, 100)
        Dim decimalPlacesArray() As Integer = MyMath.Utilities.GetDecimalPlaces(DecimalPlaces, 100)
        Dim currentCharacter As String = String.Empty
        Dim expValue As String = String.Empty
        Dim decimalString As String = String.Empty
        Dim component As ParseComponent
        ' Counts expressions that stayed duplicates after every retry.
        DuplicateCount = 0
        For i = 0 To (Me.Expressions.Count - 1)
            Dim e As MultipleOperationsExpression = Me.Expressions.Item(i)
            index = 0
            ' Tries up to 1001 times (index 0 through 1000) to build an expression that differs
            ' from all earlier ones.
            While index <= 1000
                ' Each pattern character is turned into one parse component; spaces, "=" and any
                ' character not listed add nothing.
                For ii = 0 To (e.Pattern.Length - 1)
                    currentCharacter = e.Pattern.Substring(ii, 1)
                    Select Case currentCharacter
                        Case Is = " "
                        Case Is = "n"
                            ' Random.Next excludes its upper bound, hence high + 1; with the
                            ' defaults 1 and 9 each value is 1 to 9.
                            component = New ParseComponent(AdvancedOpsComponentTypeEnumeration.NumberInteger, My.Forms.FormWorkspace.MyRandom.Next(low, high + 1).ToString)
                            e.ParseComponents.Add(component)
                        Case Is = "d"
                            Dim tempValue As Integer = My.Forms.FormWorkspace.MyRandom.Next(low, high + 1)
                            ' A "d" takes a random integer from the same range and renders it with
                            ' the chosen number of decimal places.
                            Dim decimalPlaceIndex As Integer = decimalPlacesArray(MyMath.Utilities.GetDecimalCounter)
                            decimalString = MyMath.Utilities.GetDecimalValue(tempValue, decimalPlaceIndex)
                            component = New ParseComponent(AdvancedOpsComponentTypeEnumeration.NumberDecimal, decimalString)
                            e.ParseComponents.Add(component)
                        Case Is = "e"
                            ' An "e" adds an exponent value rather than a drawn number.
                            expValue = CStr(exponentValues(MyMath.Utilities.GetDecimalCounter))
                            component = New ParseComponent(AdvancedOpsComponentTypeEnumeration.Exponent, expValue)
                            e.ParseComponents.Add(component)
                        Case Is = "^"
                            component = New ParseComponent(AdvancedOpsComponentTypeEnumeration.ExpSymbol, currentCharacter)
                            e.ParseComponents.Add(component)
                        Case Is = "("
                            component = New ParseComponent(AdvancedOpsComponentTypeEnumeration.LeftParenthesis, currentCharacter)
                            e.ParseComponents.Add(component)
                        Case Is = ")"
                            component = New ParseComponent(AdvancedOpsComponentTypeEnumeration.RightParenthesis, currentCharacter)
                            e.ParseComponents.Add(component)
                        Case Is = "["
                            component = New ParseComponent(AdvancedOpsComponentTypeEnumeration.LeftBracket, currentCharacter)
                            e.ParseComponents.Add(component)
                        Case Is = "]"
                            component = New ParseComponent(AdvancedOpsComponentTypeEnumeration.RightBracket, currentCharacter)
                            e.ParseComponents.Add(component)
                        Case Is = "*"
                            component = New ParseComponent(AdvancedOpsComponentTypeEnumeration.SymbolMultiply, currentCharacter)
                            e.ParseComponents.Add(component)
                        Case Is = "/"
                            component = New ParseComponent(AdvancedOpsComponentTypeEnumeration.SymbolDivision, currentCharacter)
                            e.ParseComponents.Add(component)
                        Case Is = "+"
                            component = New ParseComponent(AdvancedOpsComponentTypeEnumeration.SymbolAddition, currentCharacter)
                            e.ParseComponents.Add(component)
                        Case Is = "-"
                            component = New ParseComponent(AdvancedOpsComponentTypeEnumeration.SymbolSubtraction, currentCharacter)
                            e.ParseComponents.Add(component)
                        Case Is = "="
                    End Select
                Next
                Dim duplicate As Boolean
                ' Compares with every earlier expression: a match needs the same component count
                ' and equal values at every position, e.g. "3 + 4" against an earlier "3 + 4".
                For ii = 0 To i - 1
                    If e.ParseComponents.Count = Me.Expressions.Item(ii).ParseComponents.Count Then
                        duplicate = True
                        For iii = 0 To (e.ParseComponents.Count - 1)
                            If Not e.ParseComponents(iii).Value = Me.Expressions.Item(ii).ParseComponents(iii).Value Then
                                duplicate = False
                            End If
                        Next
                        If duplicate = True Then
                            Exit For
                        End If
                    Else
                        duplicate = False
                    End If
                Next
                ' A unique expression is processed and the retry loop ends at once.
                If duplicate = False Then
                    e.Process()
                    Exit While
                Else
                    ' On the last try the duplicate is kept and processed anyway, so every
                    ' expression ends up processed; it is counted instead of rejected.
                    If index = 1000 Then
                        e.Process()
                        DuplicateCount += 1
                    Else
                        ' Discards the components so the next try starts from an empty expression.
                        e.ParseComponents.Clear()
                    End If
                End If
                index += 1
            End While
        Next
        ' Only ever turns ShowDuplicates on; this method does not reset it.
        If DuplicateCount > 0 Then
            ShowDuplicates = True
        End If
    End Sub

    Private Sub ProcessExpressions()
        For Each expression As MultipleOperationsExpression In Expressions
            ' Settings are reapplied before Process so the grid's current choices take effect on
            ' existing values.
            expression.MultiplicationFormat = Utilities.BooleanToInteger(UseDotForMultiplication)
            expression.MaxDecimalPlaces = CInt(MaxDecimalPlaces.Substring(0, 1))
            expression.Process()
        Next
    End Sub

#End Region

#Region "Exercises"

    Private Sub CreateExercises()
        ' One exercise per expression, numbered from 0 in expression order, so exercise n always
        ' wraps expression n.
        Me.Items.Clear()
        Dim exercise As MultipleOperationsExercise
        Dim indexExercise As Integer
        For Each expression As MultipleOperationsExpression In Expressions
            exercise = New MultipleOperationsExercise(expression)
            exercise.ExerciseIndex = indexExercise
            Me.Items.Add(exercise)
            indexExercise += 1
        Next
    End Sub

    Public Overrides Sub Refresh()
        MyBase.Refresh()
        RefreshStructure()
    End Sub

    Private Sub LoadExpressionsDisplay()
        For Each expression As MultipleOperationsExpression In Expressions
            ' Rounding is set again before building display text, since it may have changed since
            ' the expression was made.
            expression.MaxDecimalPlaces = CInt(MaxDecimalPlaces.Substring(0, 1))
            expression.SetDisplayValue()
        Next
        Dim indexExpressions As Integer
        ' Pairs each exercise with the expression at the same index; this relies on
        ' CreateExercises having built Items from this same list.
        For Each exercise As MultipleOperationsExercise In Me.Items
            exercise.Expression = Expressions(indexExpressions)
            indexExpressions += 1
        Next
    End Sub

#End Region

#Region "Structure"

    Private Sub RefreshStructure()
        For Each exercise As MultipleOperationsExercise In Me.Items
            ' Fonts and colours are applied before measuring, because answer-line widths and
            ' dimensions depend on them.
            exercise.RefreshStructureFormat(Appearance.MyFont, Appearance.MyColor, Appearance.MyKeyColor)
            exercise.RefreshExerciseNumber(Numbering.MyFont, Numbering.MyColor)
        Next
        ' Answer lines must be set before CalculateDimensions so every exercise is measured with
        ' its final line width.
        SetAnswerLines()
        For Each exercise As MultipleOperationsExercise In Me.Items
            exercise.CalculateDimensions()
        Next
    End Sub

    ''' <summary>
    ''' Two passes: find the widest answer label, then give every exercise that width, e.g. widths
    ''' 40, 55 and 30 all become 55; with no items the width stays 0.
    ''' </summary>
    Private Sub SetAnswerLines()
        Dim exercise As Items.Exercise
        Dim maxValue As Integer
        For Each item As Items.Item In Me.Items
            exercise = CType(item, Items.Exercise)
            Dim answerLineWidth As Integer = exercise.AcquireAnswerLabelWidth()
            If answerLineWidth > maxValue Then
                maxValue = answerLineWidth
            End If
        Next
        For Each exercise In Me.Items
            exercise.AnswerLineWidth = maxValue
            exercise.SetAnswerLineOptions(Appearance.AnswerLines)
        Next
    End Sub

#End Region

#Region "Write"

    Public Overrides Function WriteElement(writer As XmlWriter) As XmlWriter
        If writer Is Nothing Then Throw New ArgumentNullException("writer")

        ' The element holds, in order, general properties, patterns, base-class data and then
        ' exercises; reading looks up Patterns and Exercises by name below it.
        writer.WriteStartElement(ElementName, "http://www.zallalor.com")
        writer = XmlUtilities.WriteProperties(writer, Me, "General")
        writer = WritePatternsCollection(writer)
        writer = MyBase.WriteElement(writer)
        writer.WriteStartElement("Exercises", "http://www.zallalor.com")
        Dim exercise As MultipleOperationsExercise
        For Each item As Items.Item In Me.Items
            exercise = CType(item, MultipleOperationsExercise)
            ' Each exercise writes its own XML inside the Exercises element.
            writer = exercise.WriteXml(writer)
        Next
        ' Closes Exercises, then the set element opened above.
        writer.WriteEndElement()
        writer.WriteEndElement()
        Return writer
    End Function

    Public Overrides Function WriteOptions(writer As XmlWriter) As XmlWriter
        If writer Is Nothing Then Throw New ArgumentNullException("writer")

        ' Options carry only settings, not patterns or exercises.
        writer = XmlUtilities.WriteProperties(writer, Me, "General")
        writer = MyBase.WriteOptions(writer)
        Return writer
    End Function

#End Region

#Region "Read"

    Public Overrides Sub ReadElement(iterator As XPathNodeIterator)
        If iterator Is Nothing Then Exit Sub
        ' Properties are read first so MaxDecimalPlaces from the file is in place before
        ' ReadExercises builds expressions with it.
        XmlUtilities.ReadProperties(iterator, Me, "General", False)
        ' Patterns and exercises are looked up as descendants of the current element.
        Dim iteratorPatterns As XPathNodeIterator = iterator.Current.SelectDescendants("Patterns", "http://www.zallalor.com", True)
        ReadPatternsCollection(iteratorPatterns)
        Dim iteratorExercises As XPathNodeIterator = iterator.Current.SelectDescendants("Exercises", "http://www.zallalor.com", True)
        ReadExercises(iteratorExercises)
        MyBase.ReadElement(iterator)
    End Sub

    Public Overrides Sub ReadOptions(iterator As XPathNodeIterator)
        If iterator Is Nothing Then Exit Sub
        XmlUtilities.ReadProperties(iterator, Me, "General", False)
        MyBase.ReadOptions(iterator)
    End Sub


    Private Function WritePatternsCollection(writer As XmlWriter) As XmlWriter
        writer.WriteStartElement("Patterns", "http://www.zallalor.com")
        For Each item As PatternItem In Patterns
            writer.WriteStartElement("Pattern")
            ' CStr on a Boolean writes "True" or "False", which CBool reads back when loading.
            writer.WriteAttributeString("active", CStr(item.Active))
            writer.WriteAttributeString("value", item.Value)
            writer.WriteEndElement()
        Next
        writer.WriteEndElement()
        Return writer
    End Function

    Private Sub ReadPatternsCollection(iteratorPatterns As XPathNodeIterator)
        If iteratorPatterns Is Nothing Then Exit Sub
        ' The saved patterns replace whatever was loaded before.
        Patterns.Clear()
        iteratorPatterns.MoveNext()
        iteratorPatterns = iteratorPatterns.Current.SelectChildren(XPathNodeType.Element)
        If iteratorPatterns.Count > 0 Then
            While iteratorPatterns.MoveNext()
                Dim pattern As New PatternItem
                Dim iterator As XPathNodeIterator = iteratorPatterns.Current.SelectChildren(XPathNodeType.Element)
                iterator.Current.MoveToFirstAttribute()
                ' Attributes are read in write order: active first, then value.
                pattern.Active = CBool(iterator.Current.Value)
                iterator.Current.MoveToNextAttribute()
                pattern.Value = iterator.Current.Value
                Patterns.Add(pattern)
            End While
        End If
    End Sub

    Private Sub ReadExercises(iteratorExercises As XPathNodeIterator)
        ' Moves to the first Exercises element found; its children are the exercise entries.
        iteratorExercises.MoveNext()
        iteratorExercises = iteratorExercises.Current.SelectChildren(XPathNodeType.Element)
        If iteratorExercises.Count > 0 Then
            While iteratorExercises.MoveNext()
                Dim iterator As XPathNodeIterator = iteratorExercises.Current.SelectChildren(XPathNodeType.Element)
                ' Each element under an exercise entry becomes one expression, appended in
                ' document order so CreateExercises later numbers them the same way.
                While iterator.MoveNext
                    Dim expression As New MultipleOperationsExpression
                    ' Set before reading so the loaded expression uses the set's rounding.
                    expression.MaxDecimalPlaces = CInt(MaxDecimalPlaces.Substring(0, 1))
                    expression.ReadXmlForMultipleOperations(iterator)
                    Expressions.Add(expression)
                End While
            End While
        End If
    End Sub

#End Region

#Region "CRUD Functions"

    Public Overrides Function EditItem(item As Items.Item) As Boolean
        If item IsNot Nothing Then
            If item.ItemType = Enumerations.ItemTypeEnumeration.Exercise Then
                Dim exercise As MultipleOperationsExercise = TryCast(item, MultipleOperationsExercise)
                If exercise IsNot Nothing Then
                    If exercise.Edit() Then
                        ' After a successful edit, the answer bank entry at this exercise's index
                        ' is replaced with the new solution.
                        AnswerBank.ChangeAnswerBank(exercise.ExerciseIndex, exercise.Expression.Solution)
                        Return True
                    End If
                End If
            End If
        End If
        ' Reached for nothing, for non-exercise items, for other exercise types and when the edit
        ' is cancelled.
        Return False
    End Function

    Public Overrides Function EditElement1() As Boolean
        ' The editor works on a clone, so cancelling leaves the set's patterns unchanged.
        Using editor As New PatternsEditor(DirectCast(_patterns.Clone(), MyCollections.TCollection(Of PatternItem)), _patternsFilePath)
            editor.RangeHigh = _rangeHigh
            editor.RangeLow = _rangeLow
            editor.DecimalPlaces = DecimalPlaces
            editor.Exponents = _exponents
            editor.MaxDecimalPlaces = _maxDecimalPlaces
            Dim result As DialogResult = editor.ShowDialog()
            If result = Windows.Forms.DialogResult.OK Then
                ' Takes a fresh clone so the set does not hold the collection instance owned by
                ' the disposed editor.
                Patterns = DirectCast(editor.Patterns.Clone(), MyCollections.TCollection(Of PatternItem))
                PatternsFilePath = editor.PatternsFilePath
                ' A path to a file that does not exist is cleared and given a default label rather
                ' than kept.
                If System.IO.File.Exists(PatternsFilePath) Then
                    EditPatterns = System.IO.Path.GetFileNameWithoutExtension(PatternsFilePath)
                Else
                    EditPatterns = "default templates"
                    PatternsFilePath = String.Empty
                End If
                ' Accepting the editor regenerates every exercise from the new patterns.
                ExerciseSetGenerate()
                Return True
            End If
        End Using
        Return False
    End Function

#End Region

#Region "Clone"

    Public Overrides Function Clone() As Object
        ' MemberwiseClone shares reference fields, so both collections are replaced with their own
        ' clones before the base class copies its parts.
        Dim copy As MultipleOperations = DirectCast(MemberwiseClone(), MultipleOperations)
        copy._expressions = DirectCast(Expressions.Clone(), MyCollections.TCollection(Of MultipleOperationsExpression))
        copy._patterns = DirectCast(Patterns.Clone(), MyCollections.TCollection(Of PatternItem))
        copy = DirectCast(MyBase.Clone(copy), MultipleOperations)
        Return copy
    End Function

#End Region

End Class

End Namespace
