' Builds and maintains a worksheet exercise set of multi-step fraction expressions, plus the
' exercise item that lays out, draws, edits and saves one expression. The set first loads its list
' of patterns from a patterns file, from the worksheet, or from the defaults. It then picks an
' active pattern for each exercise and fills it with random fractions, retrying up to 1001 times
' to avoid duplicates. Next it wraps each expression in a MultipleOperationsExercise, whose
' position in Items matches the expression's position in Expressions. It sizes every answer line
' to the widest solution. Saving writes settings, patterns and exercises as XML, and reading
' restores them in a set order so that restored expressions pick up the saved multiplication
' symbol.
Imports System.Xml
Imports System.Xml.XPath

Namespace Fractions
    Public Class MultipleOperations
        Inherits DocData.ExerciseSet
#Region "Declarations"
        ''' <summary>
        ''' Holds one expression per exercise, in the same order as Items; LoadExpressionsDisplay
        ''' reassigns by position, so the two must stay aligned.
        ''' </summary>
        Public ReadOnly Property Expressions() As MyCollections.TCollection(Of MultipleOperationsExpression) = New MyCollections.TCollection(Of MultipleOperationsExpression)
        ''' <summary>
        ''' Each PatternItem has an Active flag and a Value pattern string; only active ones are
        ''' drawn from during generation.
        ''' </summary>
        Public Property Patterns() As MyCollections.TCollection(Of PatternItem) = New MyCollections.TCollection(Of PatternItem)
        <ComponentModel.Browsable(True)>
        Public Property PatternsFilePath() As String = String.Empty
        ''' <summary>
        ''' Settings for the first and second fraction slots; their Denominators feed the random
        ''' arrays rn1 and rn2 in GenerateNewData.
        ''' </summary>
        Public Property FractionProperties1() As MultipleOpsFraction = New MultipleOpsFraction
        Public Property FractionProperties2() As MultipleOpsFraction = New MultipleOpsFraction
        <ComponentModel.Browsable(True)>
        <VisualHint.SmartPropertyGrid.PropertyValidator(GetType(VisualHint.SmartPropertyGrid.PropertyValidatorMinMax), -999, 999)>
        Public Property RangeHigh() As Integer = 9
        <ComponentModel.Browsable(True)>
        <VisualHint.SmartPropertyGrid.PropertyValidator(GetType(VisualHint.SmartPropertyGrid.PropertyValidatorMinMax), -999, 999)>
        Public Property RangeLow() As Integer = 1
        ''' <summary>
        ''' Holds the label shown on the Edit Patterns button: the patterns file name without
        ''' extension, or the text set when defaults are used.
        ''' </summary>
        <ComponentModel.TypeConverter(GetType(Properties.TypeConverters.ConverterGeneric))>
        Public Property EditPatterns() As String = String.Empty
        <ComponentModel.Browsable(True)>
        <VisualHint.SmartPropertyGrid.PropertyValueDisplayedAs("", "")>
        Public Property UseDotForMultiplication() As Boolean
#End Region

#Region "Properties"

#Region "Grid Properties"
        ''' <summary>
        ''' Grid properties are appended in this order: the patterns button, the Numbers range pair,
        ''' each fraction's section, then the dot checkbox, between the base initial and final
        ''' property calls.
        ''' </summary>
        Public Overrides Sub GetProperties(propGrid As VisualHint.SmartPropertyGrid.PropertyGrid)
            If propGrid Is Nothing Then Throw New ArgumentNullException("propGrid")
            'Get Initial Properites
            Dim pc As VisualHint.SmartPropertyGrid.PropertyEnumerator = GetInitialProperties(propGrid)
            'Edit Patterns Property
            Dim subProp As VisualHint.SmartPropertyGrid.PropertyEnumerator = propGrid.AppendProperty(pc, Enumerations.PropertyIdEnumeration.ButtonEditElement1, "Edit Patterns", Me, "EditPatterns", String.Empty)
            ' The button uses the registered "editbutton" feel; its ButtonEditElement1 id ties it
            ' to the EditElement1 override below.
            subProp.Property.Feel = propGrid.GetRegisteredFeel("editbutton")
            subProp.Property.ImageIndex = 0
            subProp.Property.Tag = Enumerations.PropertyTagEnumeration.Refresh
            subProp.Property.Comment = "Opens the patterns editor."
            subProp = propGrid.AppendSubCategory(pc, 1, "Numbers")
            'Range High Property
            Dim numberText As String = CInt(-999).ToString("N0", System.Globalization.CultureInfo.CurrentCulture) & " to " & CInt(999).ToString("N0", System.Globalization.CultureInfo.CurrentCulture)
            Dim subPropExp As VisualHint.SmartPropertyGrid.PropertyEnumerator = propGrid.AppendProperty(subProp, 1, "Range High", Me, "RangeHigh", String.Empty)
            subPropExp.Property.Comment = "Sets the high end of the value range. Valid values: " & numberText
            ' Range changes are tagged ExerciseSetGenerate because new bounds require drawing new
            ' numbers, not just reprocessing existing ones.
            subPropExp.Property.Tag = Enumerations.PropertyTagEnumeration.ExerciseSetGenerate
            'Range Low Property
            subPropExp = propGrid.AppendProperty(subProp, 1, "Range Low", Me, "RangeLow", String.Empty)
            subPropExp.Property.Comment = "Sets the low end of the value range. Valid values: " & numberText
            subPropExp.Property.Tag = Enumerations.PropertyTagEnumeration.ExerciseSetGenerate
            'Fractions Properites
            FractionProperties1.GetProperties(propGrid, pc, "Fraction 1")
            FractionProperties2.GetProperties(propGrid, pc, "Fraction 2")
            'Use Dot for Multiplication Property
            subProp = propGrid.AppendProperty(pc, 2, "Use Dot for Multiplication", Me, "UseDotForMultiplication", String.Empty)
            subProp.Property.Feel = propGrid.GetRegisteredFeel("checkbox")
            subProp.Property.Value.Look = New VisualHint.SmartPropertyGrid.PropertyCheckboxLook
            subProp.Property.Comment = "Determines whether the dot operator is used to denote multiplication rather than the multiplication sign."
            ' Tagged ExerciseSetUpdate because only the multiplication symbol changes;
            ' ExerciseSetUpdate reprocesses the existing expressions without drawing new numbers.
            subProp.Property.Tag = Enumerations.PropertyTagEnumeration.ExerciseSetUpdate
            'Get Final Properties
            GetFinalProperties(propGrid)
        End Sub
#End Region
#End Region

#Region "Constructor"
        ''' <summary>
        ''' ElementName must be set before IsActiveActivity, because the workspace lookup is keyed
        ''' by that name.
        ''' </summary>
        Public Sub New()
            'Element Name
            ElementName = "Fractions.MultipleOperations"
            'Name
            Name = "Fractions: Multiple Operations"
            'Is Active Activity
            IsActiveActivity = My.Forms.FormWorkspace.GetSetReferenceIsActive(ElementName)
            'Instructions
            Instructions.Text = "Find the solution."
            'Title
            Title.Text = Name
            'Answerbank
            HasAnswerBank = True
            HasOrderableAnswerBank = True
        End Sub
#End Region

#Region "Methods"

#Region "Structure - Core"

        ''' <summary>
        ''' Only the patterns are loaded here; expressions are created by ExerciseSetGenerate or
        ''' restored by ReadElement.
        ''' </summary>
        Public Overrides Sub Load()
            LoadPatternsCollection()
        End Sub

        ''' <summary>
        ''' Defaults are used when the path does not verify (unless the worksheet's patterns were
        ''' read), the document does not load, the file type is wrong, or no pattern could be read.
        ''' </summary>
        Private Sub LoadPatternsCollection()
            'Verify File Path
            Dim verifiedPath As String = MultipleOperationsUtilities.VerifyFilePath(PatternsFilePath)
            'Check Path is Valid
            If (verifiedPath = String.Empty) Then
                'Load Default Patterns, unless the worksheet's were read
                If Patterns.Count = 0 Then LoadDefaultPatterns() Else EditPatterns = "default patterns"
            Else
                'Load XmlDocument
                Dim xmlDoc As New XmlDocument
                'Verify file and load doc
                xmlDoc = MultipleOperationsUtilities.GetXmlDocument(verifiedPath)
                'Check doc is not null
                If xmlDoc Is Nothing Then
                    'Load Default Patterns
                    LoadDefaultPatterns()
                Else
                    'Create an XPathNavigator
                    Dim xmlNav As XPathNavigator = xmlDoc.CreateNavigator
                    'Compare contentFile found in xmlDocument to our expected type
                    If Not XmlUtilities.DataFileTypeIsMatch(xmlNav, "FractionsMultipleOpsPatterns") Then
                        'Load Default Patterns
                        LoadDefaultPatterns()
                    Else
                        ' File patterns replace any existing ones. Each Pattern element's first
                        ' attribute is read as Active and its next attribute as Value, matching
                        ' the order WritePatternsCollection writes them.
                        Dim p As PatternItem
                        Patterns.Clear()
                        Dim itrParent As XPathNodeIterator = xmlNav.SelectDescendants("Patterns", "http://www.zallalor.com", True)
                        itrParent.MoveNext()
                        Dim itrChildren As XPathNodeIterator = itrParent.Current.SelectChildren(XPathNodeType.Element)
                        If itrChildren.Count > 0 Then
                            While itrChildren.MoveNext()
                                Try
                                    p = New PatternItem
                                    ' Current is moved onto the element's attributes, and
                                    ' MoveToParent below brings it back to the element so that
                                    ' MoveNext can continue to the next sibling.
                                    itrChildren.Current.MoveToFirstAttribute()
                                    ' A non-boolean active text raises InvalidCastException, which
                                    ' is caught so that only that pattern is skipped.
                                    p.Active = CBool(itrChildren.Current.Value)
                                    itrChildren.Current.MoveToNextAttribute()
                                    p.Value = itrChildren.Current.Value
                                    Patterns.Add(p)
                                Catch ex As InvalidCastException
                                End Try
                                itrChildren.Current.MoveToParent()
                            End While
                        End If
                        'Check we read at least one tag from the xml file
                        If Patterns.Count > 0 Then
                            ' The button label becomes the file name, so a path ending in
                            ' "Mixed.xml" shows "Mixed".
                            EditPatterns = System.IO.Path.GetFileNameWithoutExtension(PatternsFilePath)
                        Else
                            'Load Default Patterns
                            LoadDefaultPatterns()
                        End If
                    End If
                End If
            End If
        End Sub

        ''' <summary>
        ''' Replaces the collection with the defaults and clears the path, so that a later load does
        ''' not retry the same file.
        ''' </summary>
        Private Sub LoadDefaultPatterns()
            Patterns = MultipleOperationsUtilities.GetDefaultPatterns()
            EditPatterns = "default patterns"
            PatternsFilePath = String.Empty
        End Sub

        ''' <summary>
        ''' Order matters: data must exist before exercises wrap it, and display values are set
        ''' before the base class lays out the set.
        ''' </summary>
        Public Overrides Sub ExerciseSetGenerate()
            GenerateNewData()
            CreateExercises()
            LoadExpressionsDisplay()
            MyBase.ExerciseSetGenerate()
        End Sub

        ''' <summary>
        ''' Keeps the current numbers and only re-runs Process with the current multiplication
        ''' setting, then refreshes the display.
        ''' </summary>
        Public Overrides Sub ExerciseSetUpdate()
            ProcessExpressions()
            LoadExpressionsDisplay()
            MyBase.ExerciseSetUpdate()
        End Sub

        ''' <summary>
        ''' Called after reading a saved worksheet; Expressions is already filled by ReadElement, so
        ''' the items are rebuilt around it rather than regenerated.
        ''' </summary>
        Public Overrides Sub SetupAfterOpen(ByVal width As Integer)
            CreateExercises()
            LoadExpressionsDisplay()
            RefreshStructure()
            MyBase.SetupAfterOpen(width)
        End Sub
#End Region

#Region "Structure - Generation"

        ''' <summary>
        ''' Draws one active pattern per exercise, then fills each one with random denominators and
        ''' values between low and high. A candidate is rejected when its component values match an
        ''' earlier expression's values one for one.
        ''' </summary>
        Public Overrides Sub GenerateNewData()
            'Store initial values
            Dim low As Integer = RangeLow
            Dim high As Integer = RangeHigh
            ' The low bound is passed through CheckMinValue together with high before any value is
            ' drawn.
            low = MyMath.Utilities.CheckMinValue(low, high)

            'Create variables
            Dim duplicate As Boolean
            Dim patternlist As New ArrayList

            'Load pattern list with only active patterns
            For Each pattern As PatternItem In Patterns
                If pattern.Active = True Then patternlist.Add(pattern.Value)
            Next
            ' When no pattern is active, "n + n" is used so that generation can still produce
            ' exercises.
            If patternlist.Count = 0 Then patternlist.Add("n + n")

            'Generate New Data
            Expressions.Clear()
            For exerciseIndex As Integer = 0 To NumberOfExercises - 1 Step 1
                Dim expression As New MultipleOperationsExpression
                ' Each exercise independently picks a pattern, using patternlist.Count as the
                ' bound, so patterns can repeat across exercises.
                Dim patternIndex As Integer = My.Forms.FormWorkspace.MyRandom.Next(patternlist.Count)
                expression.Pattern = CStr(patternlist.Item(patternIndex))
                expression.MultiplicationFormat = Utilities.BooleanToInteger(UseDotForMultiplication)
                Expressions.Add(expression)
            Next
            'Get Random Numbers
            Dim rn1 As Integer() = MyMath.Utilities.GetRandomIntegerArray(FractionProperties1.Denominators, 200)
            Dim rn2 As Integer() = MyMath.Utilities.GetRandomIntegerArray(FractionProperties2.Denominators, 200)
            ' Reset on every generation, so ShowDuplicates reflects only duplicates kept in this
            ' run.
            DuplicateCount = 0
            For expressionIndex As Integer = 0 To Expressions.Count - 1 Step 1
                Dim ex As MultipleOperationsExpression = Expressions.Item(expressionIndex)
                ' The pattern is split into its elements once per expression and reused on every
                ' attempt.
                Dim pe As List(Of String) = MultipleOperationsUtilities.GetPatternElements(ex.Pattern)
                ' Each expression gets up to 1001 tries (attempt runs 0 to 1000). If the last try
                ' is still a duplicate, it is kept anyway and counted in DuplicateCount.
                For attempt As Integer = 0 To 1000 Step 1
                    Dim den1 As Integer = rn1(MyMath.Utilities.GetRandomCounter200())
                    Dim den2 As Integer = rn2(MyMath.Utilities.GetRandomCounter200())
                    MultipleOperationsUtilities.GetExpressionParseComponents(ex, pe, FractionProperties1, FractionProperties2, den1, den2, low, high)
                    'Check for duplicates
                    For earlierIndex As Integer = 0 To expressionIndex - 1 Step 1
                        ' Expressions with different component counts can never match. With equal
                        ' counts, every Value must agree; for example, two three-part expressions
                        ' both holding the values of 1/2, + and 1/3 are duplicates.
                        If ex.ParseComponents.Count <> Expressions.Item(earlierIndex).ParseComponents.Count Then
                            duplicate = False
                        Else
                            duplicate = True
                            For componentIndex As Integer = 0 To ex.ParseComponents.Count - 1 Step 1
                                If ex.ParseComponents(componentIndex).Value <> Expressions.Item(earlierIndex).ParseComponents(componentIndex).Value Then
                                    duplicate = False
                                End If
                            Next
                            ' One matching earlier expression is enough to reject this attempt.
                            If duplicate = True Then Exit For
                        End If
                    Next
                    'If not a duplicate write add value text and continue
                    If duplicate = False Then
                        ex.Process()
                        Exit For
                    ElseIf attempt = 1000 Then
                        ' On the final attempt the duplicate is processed and kept anyway, and
                        ' counted.
                        ex.Process()
                        DuplicateCount += 1
                    Else
                        ' The rejected components are cleared so that the next attempt rebuilds
                        ' the expression from empty.
                        ex.ParseComponents.Clear()
                    End If
                Next
            Next
            If DuplicateCount > 0 Then ShowDuplicates = True
        End Sub

        ''' <summary>
        ''' Applies the current UseDotForMultiplication choice to every expression before
        ''' reprocessing it.
        ''' </summary>
        Private Sub ProcessExpressions()
            For Each expression As MultipleOperationsExpression In Expressions
                expression.MultiplicationFormat = Utilities.BooleanToInteger(UseDotForMultiplication)
                expression.Process()
            Next
        End Sub

        ''' <summary>
        ''' Rebuilds Items from Expressions; each exercise's ExerciseIndex equals its expression's
        ''' position, and EditItem uses that index for the answer bank.
        ''' </summary>
        Private Sub CreateExercises()
            Items.Clear()
            Dim counter As Integer
            For Each ex As MultipleOperationsExpression In Expressions
                Dim item As New MultipleOperationsExercise(ex)
                item.ExerciseIndex = counter
                Items.Add(item)
                counter += 1
            Next
        End Sub


#End Region

#Region "Structure - Refresh"
        Public Overrides Sub Refresh()
            'Update Components
            MyBase.Refresh()
            'Refresh Appearance Data
            RefreshStructure()
        End Sub

        ''' <summary>
        ''' Display values are set first. Items are then re-pointed to the expressions by position,
        ''' which requires Items to have no more entries than Expressions.
        ''' </summary>
        Private Sub LoadExpressionsDisplay()
            'Set Display Value of Expressions
            For Each ex As MultipleOperationsExpression In Expressions
                ex.SetDisplayValue()
            Next
            'Refresh Display
            Dim cnt As Integer
            For Each item As MultipleOperationsExercise In Items
                item.Expression = Expressions.Item(cnt)
                cnt += 1
            Next
        End Sub

        ''' <summary>
        ''' SetAnswerLines runs after RefreshStructureFormat, so the answer-line colour from
        ''' Appearance overrides the text colour that RefreshStructureFormat gives the lines.
        ''' Dimensions are calculated last, once fonts and lines are set.
        ''' </summary>
        Private Sub RefreshStructure()
            'Refresh Items Components and Calculate their X and Y Components
            For Each item As MultipleOperationsExercise In Items
                item.RefreshStructureFormat(Appearance.MyFont, Appearance.MyColor, Appearance.MyKeyColor)
                item.RefreshExerciseNumber(Numbering.MyFont, Numbering.MyColor)
            Next
            'Create Answer Lines
            SetAnswerLines()
            'Calculate Dimensions
            For Each item As MultipleOperationsExercise In Items
                item.CalculateDimensions()
            Next
        End Sub

        ''' <summary>
        ''' All answer lines get the widest solution label width; for example, labels of 40, 65 and
        ''' 52 give every line a width of 65.
        ''' </summary>
        Private Sub SetAnswerLines()
            'Get Max Character Size
            Dim maxWidth As Integer
            For Each en As Items.Exercise In Items
                Dim w As Integer = en.AcquireAnswerLabelWidth()
                If w > maxWidth Then maxWidth = w
            Next
            'Set Answer Line Properties
            For Each en As Items.Exercise In Items
                en.AnswerLineWidth = maxWidth
                en.SetAnswerLineOptions(Appearance.AnswerLines)
            Next
        End Sub
#End Region

#Region "Structure - Xml"

        ''' <summary>
        ''' Writes, in order, the general properties, both fraction sections, the patterns, the base
        ''' element and then the Exercises wrapper holding one element per item.
        ''' </summary>
        Public Overrides Function WriteElement(ByVal writer As XmlWriter) As XmlWriter
            If writer Is Nothing Then
                Throw New ArgumentNullException("writer")
            Else
                'Write Element Start
                writer.WriteStartElement(ElementName, "http://www.worksheetpublisher.example")
                'Write General Properties
                writer = XmlUtilities.WriteProperties(writer, Me, "General")
                'Write Sub Properites
                writer = FractionProperties1.WriteProperties(writer)
                writer = FractionProperties2.WriteProperties(writer)
                'Write Patterns
                writer = WritePatternsCollection(writer)
                'Write Base
                writer = MyBase.WriteElement(writer)
                'Write Exercises
                Dim ex As MultipleOperationsExercise
                writer.WriteStartElement("Exercises", "http://www.worksheetpublisher.example")
                For Each item As Items.Item In Items
                    ' Every item in Items is assigned to a MultipleOperationsExercise here.
                    ex = item
                    writer = ex.WriteXml(writer)
                Next
                writer.WriteEndElement()
                'Write Element End
                writer.WriteEndElement()
                'Return Writer
                Return writer
            End If
        End Function

        ''' <summary>
        ''' Writes only settings, without patterns or exercises.
        ''' </summary>
        Public Overrides Function WriteOptions(writer As XmlWriter) As XmlWriter
            If writer Is Nothing Then Throw New ArgumentNullException("writer")
            'Write General Properties
            writer = XmlUtilities.WriteProperties(writer, Me, "General")
            'Write Sub Properites
            writer = FractionProperties1.WriteProperties(writer)
            writer = FractionProperties2.WriteProperties(writer)
            'Write Base
            writer = MyBase.WriteOptions(writer)
            'Return Writer
            Return writer
        End Function

        ''' <summary>
        ''' General properties are read first, so UseDotForMultiplication is restored before
        ''' ReadExercises copies it into each restored expression.
        ''' </summary>
        Public Overrides Sub ReadElement(ByVal iterator As XPathNodeIterator)
            If iterator Is Nothing = False Then
                'Read General Properites
                XmlUtilities.ReadProperties(iterator, Me, "General", False)
                'Read Sub Properites
                FractionProperties1.ReadProperties(iterator.Clone())
                FractionProperties2.ReadProperties(iterator.Clone(), 2)
                'Read Patterns
                Dim iteratorPatterns As XPathNodeIterator = iterator.Current.SelectDescendants("Patterns", "http://www.worksheetpublisher.example", True)
                ReadPatternsCollection(iteratorPatterns)
                'Read Exercises
                Dim iteratorExercises As XPathNodeIterator = iterator.Current.SelectDescendants("Exercises", "http://www.worksheetpublisher.example", True)
                ReadExercises(iteratorExercises)
                'Read Base
                MyBase.ReadElement(iterator)
            End If
        End Sub

        Public Overrides Sub ReadOptions(iterator As XPathNodeIterator)
            If iterator Is Nothing = False Then
                'Read General Properites
                XmlUtilities.ReadProperties(iterator, Me, "General", False)
                'Read Sub Properites
                FractionProperties1.ReadProperties(iterator.Clone())
                FractionProperties2.ReadProperties(iterator.Clone(), 2)
                'Read Base
                MyBase.ReadOptions(iterator)
            End If
        End Sub

        ''' <summary>
        ''' Writes active before value on each Pattern, the attribute order that both pattern
        ''' readers rely on.
        ''' </summary>
        Private Function WritePatternsCollection(writer As XmlWriter) As XmlWriter
            'Write Parent
            writer.WriteStartElement("Patterns", "http://www.worksheetpublisher.example")
            'Write Children
            For Each p As PatternItem In Patterns
                writer.WriteStartElement("Pattern")
                ' CStr of a Boolean gives "True" or "False", which CBool reads back.
                writer.WriteAttributeString("active", CStr(p.Active))
                writer.WriteAttributeString("value", p.Value)
                writer.WriteEndElement()
            Next
            'Write End
            writer.WriteEndElement()
            'Return writer
            Return writer
        End Function

        ''' <summary>
        ''' Clears the current patterns and rebuilds them from the worksheet's Patterns element.
        ''' When the patterns file later fails to verify, LoadPatternsCollection keeps these instead
        ''' of loading defaults.
        ''' </summary>
        Private Sub ReadPatternsCollection(ByVal iteratorPatterns As XPathNodeIterator)
            If iteratorPatterns Is Nothing = False Then
                Patterns.Clear()
                Dim p As PatternItem
                'Read Parent Node and switch iterator to read its children
                iteratorPatterns.MoveNext()
                iteratorPatterns = iteratorPatterns.Current.SelectChildren(XPathNodeType.Element)
                'Check iterator has read at least one child
                If iteratorPatterns.Count > 0 Then
                    While iteratorPatterns.MoveNext()
                        Dim itrAttributes As XPathNodeIterator = iteratorPatterns.Current.SelectChildren(XPathNodeType.Element)
                        p = New PatternItem
                        itrAttributes.Current.MoveToFirstAttribute()
                        p.Active = CBool(itrAttributes.Current.Value)
                        itrAttributes.Current.MoveToNextAttribute()
                        p.Value = itrAttributes.Current.Value
                        Patterns.Add(p)
                    End While
                End If
            End If
        End Sub

        ''' <summary>
        ''' Each child of Exercises is one Exercise element, and each of its element children is
        ''' read into a new expression that is added to Expressions.
        ''' </summary>
        Private Sub ReadExercises(ByVal iteratorExercises As XPathNodeIterator)
            'Move to Exercises Element
            iteratorExercises.MoveNext()
            iteratorExercises = iteratorExercises.Current.SelectChildren(XPathNodeType.Element)
            'Check iterator has read at least one child
            If iteratorExercises.Count > 0 Then
                While iteratorExercises.MoveNext()
                    Dim iterator1 As XPathNodeIterator = iteratorExercises.Current.SelectChildren(XPathNodeType.Element)
                    While iterator1.MoveNext()
                        Dim ex As New MultipleOperationsExpression
                        ' Set before reading so that the restored expression uses the worksheet's
                        ' multiplication symbol.
                        ex.MultiplicationFormat = Utilities.BooleanToInteger(UseDotForMultiplication)
                        ex.ReadXmlForMultipleOperations(iterator1)
                        Expressions.Add(ex)
                    End While
                End While
            End If
        End Sub
#End Region

#Region "Exercise Set Item Edit"

        ''' <summary>
        ''' Only exercise items of this class are edited. After a confirmed edit, the answer bank
        ''' entry at the exercise's index is replaced with the new solution text.
        ''' </summary>
        Public Overrides Function EditItem(ByVal item As Items.Item) As Boolean
            If item Is Nothing = False AndAlso item.ItemType = Enumerations.ItemTypeEnumeration.Exercise Then
                Dim ex As MultipleOperationsExercise = TryCast(item, MultipleOperationsExercise)
                If ex IsNot Nothing Then
                    If ex.Edit() Then
                        AnswerBank.ChangeAnswerBank(ex.ExerciseIndex, ex.Expression.Solution.ToString)
                        Return True
                    End If
                End If
            End If
            Return False
        End Function

#End Region

#Region "Exercise Set Element Edit"

        ''' <summary>
        ''' The editor receives a clone of the patterns, so Cancel leaves the set unchanged. On OK,
        ''' the edited patterns are cloned back and the whole set is regenerated.
        ''' </summary>
        Public Overrides Function EditElement1() As Boolean
            Using ed As New PatternsEditor(CType(Patterns.Clone, MyCollections.TCollection(Of PatternItem)), PatternsFilePath)
                ed.FractionProperties1 = FractionProperties1
                ed.FractionProperties2 = FractionProperties2
                ed.RangeHigh = RangeHigh
                ed.RangeLow = RangeLow
                Dim dr As Windows.Forms.DialogResult = ed.ShowDialog
                If dr = Windows.Forms.DialogResult.OK Then
                    Patterns = CType(ed.Patterns.Clone, MyCollections.TCollection(Of PatternItem))
                    PatternsFilePath = ed.PatternsFilePath
                    ' If the chosen file does not exist, the path is cleared and the label shows
                    ' the default text.
                    If IO.File.Exists(PatternsFilePath) Then
                        EditPatterns = System.IO.Path.GetFileNameWithoutExtension(PatternsFilePath)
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

#End Region

#Region "Cloning and Disposal"
        ''' <summary>
        ''' The final Clone(copy) call hands the partly deep-copied object to the other Clone
        ''' overload, and its result is returned.
        ''' </summary>
        Public Overrides Function Clone() As Object
            ' MemberwiseClone shares the collections and the fraction settings, so each is replaced
            ' with its own clone.
            Dim copy As MultipleOperations = DirectCast(MemberwiseClone(), MultipleOperations)
            copy._expressions = DirectCast(Expressions.Clone, MyCollections.TCollection(Of MultipleOperationsExpression))
            copy._patterns = DirectCast(Patterns.Clone, MyCollections.TCollection(Of PatternItem))
            copy.FractionProperties1 = DirectCast(FractionProperties1.Clone, MultipleOpsFraction)
            copy.FractionProperties2 = DirectCast(FractionProperties2.Clone, MultipleOpsFraction)
            copy = DirectCast(Clone(copy), MultipleOperations)
            Return copy
        End Function
#End Region
#End Region

    End Class

    ''' <summary>
    ''' One worksheet exercise that owns a single expression and one answer line keyed "answerLine".
    ''' It positions the line from the expression's solution bounds and shifts it together with the
    ''' expression.
    ''' </summary>
    Public Class MultipleOperationsExercise
        Inherits Items.Exercise

#Region "Declarations"
        Private _lines As New Components.XLineCollection
        Public Property Expression() As MultipleOperationsExpression
#End Region

#Region "Constructor"
        ''' <summary>
        ''' The single answer line is added under the key "answerLine", which the location methods
        ''' and SetAnswerLineOptions look up.
        ''' </summary>
        Public Sub New(expression As MultipleOperationsExpression)
            _Expression = expression
            _lines.Clear()
            Dim line As New Components.XLine
            _lines.Add(line, "answerLine")
        End Sub
#End Region

#Region "Methods"

#Region "Structure"
        Public Overrides Sub CreateStructure()

        End Sub
#End Region

#Region "Answer Lines"
        Public Overrides Function AcquireAnswerLabelWidth() As Integer
            ' The expression's solution width feeds SetAnswerLines, which takes the maximum across
            ' all exercises.
            Return Expression.AcquireSolutionWidth()
        End Function

        ''' <summary>
        ''' Only the line keyed "answerLine" receives the visibility, colour, dash style and width
        ''' options.
        ''' </summary>
        Public Overrides Sub SetAnswerLineOptions(answerLineOptions As Properties.Common.AnswerLineProperties)
            For Each line As Components.XLine In _lines
                If line.Key = "answerLine" Then
                    line.Visible = answerLineOptions.MyAnswerLineVisibility
                    line.Color = answerLineOptions.MyAnswerLineColor
                    line.DashStyle = answerLineOptions.MyAnswerLineDashStyle
                    line.Width = answerLineOptions.MyAnswerLineWidth
                End If
            Next
        End Sub
#End Region

#Region "Calculate and Draw"
        Public Sub RefreshStructureFormat(ByVal font As Font, ByVal color As Color, keyColor As Color)
            'Refresh Expression
            Expression.Refresh(font, color, keyColor)
            'Refresh Answer Lines
            For Each line As Components.XLine In _lines
                ' Every line takes the text colour here; SetAnswerLineOptions, run later during
                ' RefreshStructure, may replace it.
                line.Color = color
            Next
        End Sub

        Public Overrides Sub ApplyKeyColorChange(ByVal keyColor As Color)
            Expression.RefreshKeyColor(keyColor)
        End Sub

        Public Overrides Sub CalculateDimensions()
            InnerWidth = Expression.CalculateWidth()
            ' The outer width adds the numbering area, so an inner width of 120 with a 30-wide
            ' number area gives 150.
            OuterWidth = InnerWidth + ExerciseNumberingAreaWidth
            InnerHeight = Expression.CalculateHeight()
        End Sub

        Public Overrides Sub SetLocationLeft(ByVal left As Integer, columnWidth As Integer)
            MyBase.SetLocationLeft(left, columnWidth)
            ' The expression starts 3 units right of the numbering area. For example, left 50 with
            ' a 30-wide area places it at 83.
            Expression.SetLocationLeft(left + ExerciseNumberingAreaWidth + 3)
            Dim answerLineLeft As Integer = Expression.AcquireSolutionLeft
            _lines.Item("answerLine").X1 = answerLineLeft
            ' The answer line runs from the solution's left edge to the column's right edge; left
            ' 50 with a column width of 200 ends it at 250.
            _lines.Item("answerLine").X2 = left + columnWidth
        End Sub

        Public Overrides Sub SetLocationTop(ByVal top As Integer)
            MyBase.SetLocationTop(top)
            Expression.SetLocationTop(top)
            ' Both ends share the solution's bottom Y, so the answer line is horizontal and sits
            ' under the solution.
            Dim answerLineY1 As Integer = Expression.AcquireSolutionBottom
            _lines.Item("answerLine").Y1 = answerLineY1
            _lines.Item("answerLine").Y2 = answerLineY1
        End Sub

        Public Overrides Sub AdjustLocationLeft(ByVal leftAdjustment As Integer)
            MyBase.AdjustLocationLeft(leftAdjustment)
            Expression.AdjustLocationLeft(leftAdjustment)
            ' The line's ends move by the same amount as the expression, so the line stays aligned
            ' under the solution.
            For Each line As Components.XLine In _lines
                line.X1 += leftAdjustment
                line.X2 += leftAdjustment
            Next
        End Sub

        Public Overrides Sub AdjustLocationTop(ByVal topAdjustment As Integer)
            MyBase.AdjustLocationTop(topAdjustment)
            Expression.AdjustLocationTop(topAdjustment)
            For Each line As Components.XLine In _lines
                line.Y1 += topAdjustment
                line.Y2 += topAdjustment
            Next
        End Sub

        Public Overrides Sub CalculateSolution()
            Expression.CalculateSolution()
        End Sub

        Public Overrides Sub Draw(graphics As Graphics, offsetLeft As Integer, offsetTop As Integer, zoom As Single, myStringFormat As StringFormat, drawKey As Boolean, toPrinter As Boolean)
            ExerciseNumber.Draw(graphics, offsetLeft, offsetTop, zoom, myStringFormat, drawKey, toPrinter)
            ' Drawing order is number, then expression, then visible lines; hidden lines are
            ' skipped.
            Expression.Draw(graphics, offsetLeft, offsetTop, zoom, myStringFormat, drawKey, toPrinter)
            For Each line As Components.XLine In _lines
                If line.Visible Then line.Draw(graphics, offsetLeft, offsetTop, zoom)
            Next
        End Sub
#End Region

#Region "Xml"
        ''' <summary>
        ''' A Nothing writer is returned as is, without writing anything.
        ''' </summary>
        Public Overrides Function WriteXml(writer As XmlWriter) As XmlWriter
            If writer IsNot Nothing Then
                writer.WriteStartElement("Exercise")
                writer = Expression.WriteXmlForMultipleOperations(writer)
                writer.WriteEndElement()
            End If
            Return writer
        End Function
#End Region

#Region "Answer Bank"
        Public Overrides Function AcquireStringSolution() As String
            Return Expression.Solution.ToString
        End Function
#End Region

#Region "Edit"
        ''' <summary>
        ''' Shows the current expression as text: fractions inside braces, division as ÷, other
        ''' components by their Value, each followed by a space. For example, a fraction, a plus and
        ''' a fraction give {…} + {…} with a trailing space.
        ''' </summary>
        Public Overrides Function Edit() As Boolean
            'Create an editor
            Using ed As New FractionsOperationsEditor
            ed.GroupBox1.Text = ExerciseNumber.Text

            'Display Current Values in Editor
            For Each item As ParseComponent In Expression.ParseComponents
                Select Case item.ParseType
                    Case MultipleOpsComponentTypeEnumeration.Fraction
                        ed.TextBox1.Text += "{" & item.MyFraction.ToString() & "}"
                    Case MultipleOpsComponentTypeEnumeration.SymbolDivision
                        ed.TextBox1.Text += "÷"
                    Case Else
                        ed.TextBox1.Text += item.Value
                End Select
                ed.TextBox1.Text += " "
            Next

            'Show Editor and Accept New Values
            Dim dr As DialogResult = ed.ShowDialog()

            If dr = System.Windows.Forms.DialogResult.OK Then
                ' Components are replaced first, then Process and SetDisplayValue run, so the
                ' solution and display reflect the edited values.
                Expression.AddParseComponents(ed.ParseComponents)
                Expression.Process()
                Expression.SetDisplayValue()
                Return True
            Else
                Return False
            End If
            End Using
        End Function

#End Region

#Region "Cloning and Disposal"
        ''' <summary>
        ''' The expression, the lines and the number label are each cloned, so the copy can be laid
        ''' out and edited without moving the original.
        ''' </summary>
        Public Overrides Function Clone() As Object
            Dim copy As MultipleOperationsExercise = DirectCast(MyBase.MemberwiseClone, MultipleOperationsExercise)
            copy._expression = DirectCast(_expression.Clone, MultipleOperationsExpression)
            copy._lines = DirectCast(_lines.Clone, Components.XLineCollection)
            copy.ExerciseNumber = DirectCast(ExerciseNumber.Clone, Components.XLabel)
            Return copy
        End Function

#End Region
#End Region

    End Class

End Namespace
