' Builds across-downs puzzles. Each exercise is a 7-by-7 grid in which three rows and three
' columns of three numbers, joined by operator symbols, lead to answer cells, and a corner cell
' closes both the bottom row and the right column. GenerateNewData draws random numbers within the
' set's range for the chosen operation, producing one 49-item value set per exercise.
' CreateExercises wraps each set in an AcrossDownsExercise, CreateStructure loads the items into
' that exercise's table, and RefreshStructure applies font, colours and cell size before
' measuring. ValueSets and Items are kept in matching order, which Shuffle preserves, and only the
' settings and value sets are written to XML, so exercises are rebuilt from them after loading.
Imports System.ComponentModel
Imports System.Xml
Imports System.Xml.XPath
Imports VisualHint.SmartPropertyGrid
Imports ZallaLor.MathResourceStudio7.Enumerations
Imports ZallaLor.MathResourceStudio7.Items
Imports ZallaLor.MathResourceStudio7.MyCollections
Imports ZallaLor.MathResourceStudio7.MyMath
Imports ZallaLor.MathResourceStudio7.DocData
Imports ZallaLor.MathResourceStudio7.Components

Namespace Puzzles

    ''' <summary>
    ''' The Get*Values functions address the grid as index = row * 7 + column. Numbers sit where an
    ''' even row meets an even column, and operator or equals symbols fill the cells between them.
    ''' Cells where an odd row meets an odd column (8, 10, 12, 22, 24, 26, 36, 38, 40) are left
    ''' empty.
    ''' </summary>
    Public Class AcrossDowns
        Inherits ExerciseSet

#Region " Private Variables "

        ''' <summary>
        ''' Holds one value set per exercise, in the same order as Items. CreateExercises and
        ''' Shuffle depend on that pairing by index.
        ''' </summary>
        Private _valueSets As New TCollection(Of AcrossDownsValueSet)
        Private _operation As AcrossDownsOperationEnumeration = AcrossDownsOperationEnumeration.Addition
        ''' <summary>
        ''' The default range is 1 to 10 inclusive. GenerateNewData passes RangeHigh + 1 to
        ''' Random.Next because its upper bound is exclusive.
        ''' </summary>
        Private _rangeHigh As Integer = 10
        Private _rangeLow As Integer = 1
        ''' <summary>
        ''' Cell size is in hundredths of an inch. It only reaches the tables through
        ''' RefreshStructure, so changing it does not require new numbers.
        ''' </summary>
        Private _cellSize As Integer = 40

#End Region

#Region " Public Properties "

        ''' <summary>
        ''' Read-only, so callers change the contents rather than the collection; only Clone swaps
        ''' in a new collection.
        ''' </summary>
        Public ReadOnly Property ValueSets() As TCollection(Of AcrossDownsValueSet)
            Get
                Return _valueSets
            End Get
        End Property

        ''' <summary>
        ''' The three display strings label the enumeration values in order. GetProperties sizes the
        ''' radio-button group from their count.
        ''' </summary>
        <Browsable(True)>
        <PropertyValueDisplayedAs(New String() {"Addition", "Subtraction", "Addition and Subtraction"})>
        Public Property Operation() As AcrossDownsOperationEnumeration
            Get
                Return _operation
            End Get
            Set(value As AcrossDownsOperationEnumeration)
                _operation = value
            End Set
        End Property

        ''' <summary>
        ''' The validator keeps both range ends within -999 to 999, but nothing here forces RangeLow
        ''' &lt;= RangeHigh. GenerateNewData passes the pair through CheckMinValue before use.
        ''' </summary>
        <Browsable(True)>
        <PropertyValidator(GetType(PropertyValidatorMinMax), -999, 999)>
        Public Property RangeHigh() As Integer
            Get
                Return _rangeHigh
            End Get
            Set(value As Integer)
                _rangeHigh = value
            End Set
        End Property

        <Browsable(True)>
        <PropertyValidator(GetType(PropertyValidatorMinMax), -999, 999)>
        Public Property RangeLow() As Integer
            Get
                Return _rangeLow
            End Get
            Set(value As Integer)
                _rangeLow = value
            End Set
        End Property

        <Browsable(True)>
        <PropertyValidator(GetType(PropertyValidatorMinMax), 25, 100)>
        Public Property CellSize() As Integer
            Get
                Return _cellSize
            End Get
            Set(value As Integer)
                _cellSize = value
            End Set
        End Property

#End Region

#Region " Public Methods/Functions "

        ''' <summary>
        ''' Adds this set's own settings between the shared properties from GetInitialProperties and
        ''' GetFinalProperties, all under the Enum1 parent category.
        ''' </summary>
        Public Overrides Sub GetProperties(propGrid As VisualHint.SmartPropertyGrid.PropertyGrid)
            'Null checking on arguments.
            If propGrid Is Nothing Then Throw New ArgumentNullException("propGrid")

            Dim Enum1 As VisualHint.SmartPropertyGrid.PropertyEnumerator = Nothing
            Dim Enum2 As VisualHint.SmartPropertyGrid.PropertyEnumerator = Nothing

            'Add the basic properties first.
            Enum1 = GetInitialProperties(propGrid)

            Enum2 = propGrid.AppendProperty(Enum1, 3, "Operation", Me, "Operation", "")
            Enum2.Property.Feel = propGrid.GetRegisteredFeel("radiobutton")
            Enum2.Property.Value.Look = New VisualHint.SmartPropertyGrid.PropertyRadioButtonLook
            ' One display line per option, which is three lines here from the
            ' PropertyValueDisplayedAs strings.
            Enum2.Property.HeightMultiplier = Enum2.Property.Value.GetDisplayedValues.Length
            Enum2.Property.Comment = "Sets the operation for the across-downs."
            ' Operation and both range ends are tagged ExerciseSetGenerate because GenerateNewData
            ' reads them, so a change alters the numbers themselves.
            Enum2.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate

            ' Formats the bounds with the current culture. For example, "-999 to 999" under an
            ' English culture, matching the validator limits.
            Dim ValidValuesRange As String = (-999).ToString("N0", System.Globalization.CultureInfo.CurrentCulture) & " to " & 999.ToString("N0", System.Globalization.CultureInfo.CurrentCulture)

            Enum2 = propGrid.AppendProperty(Enum1, 1, "Range High", Me, "RangeHigh", "")
            Enum2.Property.Comment = "Sets the high end of the value range. Valid values: " & ValidValuesRange
            Enum2.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate

            Enum2 = propGrid.AppendProperty(Enum1, 1, "Range Low", Me, "RangeLow", "")
            Enum2.Property.Comment = "Sets the low end of the value range. Valid values: " & ValidValuesRange
            Enum2.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate

            Enum2 = propGrid.AppendProperty(Enum1, 5, "Cell Size", Me, "CellSize", "")
            Enum2.Property.Feel = propGrid.GetRegisteredFeel("editupdown")
            Enum2.Property.Comment = "Sets the cell size in 100ths of an inch (25 = 1/4 inch, 40 = 1 cm). Valid values: 25 - 100"
            ' Cell size is tagged Refresh instead, since it only feeds RefreshStructure and the
            ' existing numbers stay valid.
            Enum2.Property.Tag = PropertyTagEnumeration.Refresh

            GetFinalProperties(propGrid)
        End Sub

        ''' <summary>
        ''' Defaults to two exercises with no answer bank, answer lines or background grid. Title
        ''' copies Name, so Name must be set first.
        ''' </summary>
        Public Sub New()
            ElementName = "Puzzles.AcrossDowns"
            Name = "Across-Downs"
            NumberOfExercises = 2
            Instructions.Text = "Solve."
            Title.Text = Name
            HasAnswerBank = False
            Appearance.HasAnswerLines = False
            Appearance.HasBackgroundGrid = False
        End Sub
        ''' <summary>
        ''' The order matters. GenerateNewData fills ValueSets, CreateExercises wraps them, and
        ''' CreateStructure loads the items into each table before the base generation runs.
        ''' </summary>
        Public Overrides Sub ExerciseSetGenerate()
            GenerateNewData()
            CreateExercises()
            CreateStructure()
            MyBase.ExerciseSetGenerate()
        End Sub

        ''' <summary>
        ''' Runs after loading, when ValueSets already holds what ReadElement read. Exercises are
        ''' rebuilt from those sets without drawing new numbers, and RefreshStructure runs before
        ''' the base call so every table has a format and size.
        ''' </summary>
        Public Overrides Sub SetupAfterOpen(width As Integer)
            CreateExercises()
            CreateStructure()
            RefreshStructure()
            MyBase.SetupAfterOpen(width)
        End Sub

        ''' <summary>
        ''' The base refresh runs first; the tables are then reformatted and remeasured with the
        ''' current appearance and cell size.
        ''' </summary>
        Public Overrides Sub Refresh()
            MyBase.Refresh()
            RefreshStructure()
        End Sub

        Public Overrides Sub ExerciseSetUpdate()
            RefreshStructure()
            MyBase.ExerciseSetUpdate()
        End Sub

        ''' <summary>
        ''' Replaces every value set. For each of NumberOfExercises it draws sets until one is not a
        ''' duplicate, and it resets DuplicateCount before counting again.
        ''' </summary>
        Public Overrides Sub GenerateNewData()
            ' Set local arguments for valueSets.
            Dim lowValue As Integer = RangeLow
            Dim highValue As Integer = RangeHigh
            ' Make sure that range values are in the correct order.
            lowValue = MyMath.Utilities.CheckMinValue(lowValue, highValue)

            Dim valueSet As AcrossDownsValueSet
            ValueSets.Clear()
            DuplicateCount = 0

            Dim x As Integer
            ' Each pass of the inner loop is one attempt. x counts duplicate attempts for this
            ' exercise only and is reset per exercise.
            For i As Integer = 0 To NumberOfExercises - 1
                x = 0
                Do
                    valueSet = New AcrossDownsValueSet
                    Select Case Operation
                        Case AcrossDownsOperationEnumeration.Addition
                            valueSet.AddItems(GetAdditionValues(lowValue, highValue))
                        Case AcrossDownsOperationEnumeration.Subtraction
                            valueSet.AddItems(GetSubtractionValues(lowValue, highValue))
                        Case AcrossDownsOperationEnumeration.AdditionSubtraction
                            valueSet.AddItems(GetAdditionSubtractionValues(lowValue, highValue))
                    End Select
                    If IsDuplicate(valueSet) = False Then
                        ValueSets.Add(valueSet)
                        Exit Do
                    Else
                        ' Suppose every attempt is a duplicate. At x = 1000 (the 1001st attempt)
                        ' the set is kept and counted, then x becomes 1001 and the loop ends. So
                        ' each exercise always gets exactly one value set, and a unique set leaves
                        ' earlier through Exit Do.
                        If x = 1000 Then
                            ValueSets.Add(valueSet)
                            DuplicateCount += 1
                        End If
                        x += 1
                    End If
                Loop Until x > 1000
            Next
            ' ShowDuplicates is only raised here, never cleared.
            If DuplicateCount > 0 Then ShowDuplicates = True
        End Sub

        ''' <summary>
        ''' Prevent duplicate valueSets.
        ''' </summary>
        ''' <param name="valueSet">The valueSet to check for duplicates.</param>
        ''' <returns>True/False</returns>
        Private Function IsDuplicate(ByVal valueSet As AcrossDownsValueSet) As Boolean
            ' Two sets count as duplicates when both their first cell (index 0) and last cell
            ' (index 48) match, whatever the other cells hold. Index 48 is the grand total in
            ' addition mode, and index 0 holds it in subtraction mode. Every set compared must
            ' have at least 49 items.
            For index As Integer = 0 To ValueSets.Count - 1
                If _
                    ValueSets(index).Items(0).NumericValue = valueSet.Items(0).NumericValue And
                    ValueSets(index).Items(48).NumericValue = valueSet.Items(48).NumericValue _
                Then
                    Return True
                End If
            Next
            Return False
        End Function

        ''' <summary>
        ''' Builds an addition grid in index order. Each answer cell only reads lower indices
        ''' already added to Result, so the cases cannot be evaluated out of order. For example,
        ''' with entries 1 to 9 row by row, the row answers are 6, 15 and 24, the column answers are
        ''' 12, 15 and 18, and the corner is 45.
        ''' </summary>
        Private Function GetAdditionValues(ByVal rangeLow As Integer, ByVal rangeHigh As Integer) As TCollection(Of AcrossDownItem)
            Dim Result As New TCollection(Of AcrossDownItem)
            Dim i As AcrossDownItem
            For index As Integer = 0 To 48
                i = New AcrossDownItem
                Select Case index
                    Case 0, 2, 4, 14, 16, 18, 28, 30, 32            ' entry fields
                        ' Random.Next throws if rangeLow is greater than rangeHigh + 1.
                        i.NumericValue = My.Forms.FormWorkspace.MyRandom.Next(rangeLow, rangeHigh + 1)
                    Case 1, 3, 7, 9, 11, 13, 15, 17, 21, 23, 25, 27, 29, 31, 43, 45
                        i.StringValue = My.Resources.SymbolAddition
                    Case 5, 19, 33, 35, 37, 39, 41, 47
                        i.StringValue = My.Resources.SymbolEquivalent
                    Case 6
                        i.NumericValue = Result(0).NumericValue + Result(2).NumericValue + Result(4).NumericValue
                        i.Answer = True
                    Case 20
                        i.NumericValue = Result(14).NumericValue + Result(16).NumericValue + Result(18).NumericValue
                        i.Answer = True
                    Case 34
                        i.NumericValue = Result(28).NumericValue + Result(30).NumericValue + Result(32).NumericValue
                        i.Answer = True
                    Case 42
                        i.NumericValue = Result(0).NumericValue + Result(14).NumericValue + Result(28).NumericValue
                        i.Answer = True
                    Case 44
                        i.NumericValue = Result(2).NumericValue + Result(16).NumericValue + Result(30).NumericValue
                        i.Answer = True
                    Case 46
                        i.NumericValue = Result(4).NumericValue + Result(18).NumericValue + Result(32).NumericValue
                        i.Answer = True
                    Case 48
                        ' The corner sums the bottom row. In addition mode this equals the sum of
                        ' all nine entries and also of cells 6, 20 and 34, so the right column
                        ' checks as well.
                        i.NumericValue = Result(42).NumericValue + Result(44).NumericValue + Result(46).NumericValue
                        i.Answer = True
                    Case Else
                        i.StringValue = String.Empty
                End Select
                Result.Add(i)
            Next
            Return Result
        End Function

        ''' <summary>
        ''' Builds the same sums as addition and then swaps values so that every row and column
        ''' reads as subtraction. Each subtraction result ends up equal to one of the original sums,
        ''' so it is never negative when the range is non-negative.
        ''' </summary>
        Private Function GetSubtractionValues(ByVal rangeLow As Integer, ByVal rangeHigh As Integer) As TCollection(Of AcrossDownItem)
            Dim Result As New TCollection(Of AcrossDownItem)
            Dim i As AcrossDownItem
            For index As Integer = 0 To 48
                i = New AcrossDownItem
                Select Case index
                    Case 0, 2, 4, 14, 16, 18, 28, 30, 32            ' entry fields
                        i.NumericValue = My.Forms.FormWorkspace.MyRandom.Next(rangeLow, rangeHigh + 1)
                    Case 1, 3, 7, 9, 11, 13, 15, 17, 21, 23, 25, 27, 29, 31, 43, 45
                        i.StringValue = My.Resources.SymbolSubtraction
                    Case 5, 19, 33, 35, 37, 39, 41, 47
                        i.StringValue = My.Resources.SymbolEquivalent
                    Case 6
                        i.NumericValue = Result(0).NumericValue + Result(2).NumericValue + Result(4).NumericValue
                        i.Answer = True
                    Case 20
                        i.NumericValue = Result(14).NumericValue + Result(16).NumericValue + Result(18).NumericValue
                        i.Answer = True
                    Case 34
                        i.NumericValue = Result(28).NumericValue + Result(30).NumericValue + Result(32).NumericValue
                        i.Answer = True
                    Case 42
                        i.NumericValue = Result(0).NumericValue + Result(14).NumericValue + Result(28).NumericValue
                        i.Answer = True
                    Case 44
                        i.NumericValue = Result(2).NumericValue + Result(16).NumericValue + Result(30).NumericValue
                        i.Answer = True
                    Case 46
                        i.NumericValue = Result(4).NumericValue + Result(18).NumericValue + Result(32).NumericValue
                        i.Answer = True
                    Case 48
                        i.NumericValue = Result(42).NumericValue + Result(44).NumericValue + Result(46).NumericValue
                        i.Answer = True
                    Case Else
                        i.StringValue = String.Empty
                End Select
                Result.Add(i)
            Next

            ' special logic
            Dim temp As Integer = Result(48).NumericValue
            ' Each swap moves a total into a first operand. Tracing entries 1 to 9 (sums 6, 15,
            ' 24, 12, 15, 18, 45): cell 0 becomes 45, cell 4 becomes 15 and cell 2 becomes 24, so
            ' 45 - 24 - 15 = 6. Cell 48 becomes 1, and both 12 - 7 - 4 and 6 - 3 - 2 give 1. Only
            ' NumericValue moves; the Answer flags stay on cells 6, 20, 34, 42, 44, 46 and 48.
            Result(48).NumericValue = Result(0).NumericValue
            Result(0).NumericValue = temp

            temp = Result(20).NumericValue
            Result(20).NumericValue = Result(4).NumericValue
            Result(4).NumericValue = temp

            temp = Result(34).NumericValue
            Result(34).NumericValue = Result(2).NumericValue
            Result(2).NumericValue = temp

            temp = Result(44).NumericValue
            Result(44).NumericValue = Result(28).NumericValue
            Result(28).NumericValue = temp

            temp = Result(46).NumericValue
            Result(46).NumericValue = Result(14).NumericValue
            Result(14).NumericValue = temp

            temp = Result(32).NumericValue
            Result(32).NumericValue = Result(16).NumericValue
            Result(16).NumericValue = temp

            Return Result
        End Function

        ''' <summary>
        ''' Mixes operators so that every subtrahend is drawn no larger than its minuend, keeping
        ''' each intermediate step non-negative. For example, with range 1 to 10: 0=8, 2=5, 4=6,
        ''' 16=7, 18=3 (at most min(6, 7)), 28=9, 30=4, 32=2. The rows give 9, 9 and 7, the columns
        ''' give 12, 8 and 5, and the corner is 25 both ways.
        ''' </summary>
        Private Function GetAdditionSubtractionValues(ByVal rangeLow As Integer, ByVal rangeHigh As Integer) As TCollection(Of AcrossDownItem)
            Dim Result As New TCollection(Of AcrossDownItem)
            Dim i As AcrossDownItem
            Dim highRange As Integer
            For index As Integer = 0 To 48
                i = New AcrossDownItem
                Select Case index
                    Case 0, 4, 16, 28, 32           ' entry fields
                        i.NumericValue = My.Forms.FormWorkspace.MyRandom.Next(rangeLow, rangeHigh + 1)
                    Case 2
                        ' Cell 2 is subtracted from cell 0, so it is capped at cell 0's value. The
                        ' lower bound is still rangeLow, and cell 0 is at least rangeLow, so
                        ' Random.Next is always given a valid span.
                        highRange = Result(0).NumericValue
                        i.NumericValue = My.Forms.FormWorkspace.MyRandom.Next(rangeLow, highRange + 1)
                    Case 14
                        ' Cell 14 copies cell 2. Without this, the bottom row (42 + 44 + 46) and
                        ' the right column (6 + 20 + 34) would differ by twice (cell 14 - cell 2),
                        ' and the corner would only check one of them.
                        i.NumericValue = Result(2).NumericValue
                    Case 18
                        ' Cell 18 is subtracted both from cell 16 in its row and from cell 4 in
                        ' its column, so it is capped at the smaller of the two.
                        If Result(4).NumericValue < Result(16).NumericValue Then
                            highRange = Result(4).NumericValue
                        Else
                            highRange = Result(16).NumericValue
                        End If
                        i.NumericValue = My.Forms.FormWorkspace.MyRandom.Next(rangeLow, highRange + 1)
                    Case 30
                        ' Cell 30 is subtracted from cell 28 in its row and from cell 16 in its
                        ' column, so the same minimum rule applies.
                        If Result(28).NumericValue < Result(16).NumericValue Then
                            highRange = Result(28).NumericValue
                        Else
                            highRange = Result(16).NumericValue
                        End If
                        i.NumericValue = My.Forms.FormWorkspace.MyRandom.Next(rangeLow, highRange + 1)
                    Case 1, 7, 11, 17, 23, 29
                        i.StringValue = My.Resources.SymbolSubtraction
                    Case 3, 9, 13, 15, 21, 25, 27, 31, 43, 45
                        i.StringValue = My.Resources.SymbolAddition
                    Case 5, 19, 33, 35, 37, 39, 41, 47
                        i.StringValue = My.Resources.SymbolEquivalent
                    Case 6
                        i.NumericValue = Result(0).NumericValue - Result(2).NumericValue + Result(4).NumericValue
                        i.Answer = True
                    Case 20
                        i.NumericValue = Result(14).NumericValue + Result(16).NumericValue - Result(18).NumericValue
                        i.Answer = True
                    Case 34
                        i.NumericValue = Result(28).NumericValue - Result(30).NumericValue + Result(32).NumericValue
                        i.Answer = True
                    Case 42
                        i.NumericValue = Result(0).NumericValue - Result(14).NumericValue + Result(28).NumericValue
                        i.Answer = True
                    ' Cells 44 and 46 share the Answer flag but differ in which operand is
                    ' subtracted, matching the symbols at cells 9/23 and 11/25.
                    Case 44, 46
                        If index = 44 Then
                            i.NumericValue = Result(2).NumericValue + Result(16).NumericValue - Result(30).NumericValue
                        Else
                            i.NumericValue = Result(4).NumericValue - Result(18).NumericValue + Result(32).NumericValue
                        End If
                        i.Answer = True
                    Case 48
                        i.NumericValue = Result(42).NumericValue + Result(44).NumericValue + Result(46).NumericValue
                        i.Answer = True
                    Case Else
                        i.StringValue = String.Empty
                End Select
                Result.Add(i)
            Next

            Return Result
        End Function

        ''' <summary>
        ''' Rebuilds Items from ValueSets, one exercise per set, using the list position as
        ''' ExerciseIndex. Each exercise holds its set rather than a copy made here.
        ''' </summary>
        Public Sub CreateExercises()
            Items.Clear()
            Dim exercise As AcrossDownsExercise
            For index As Integer = 0 To ValueSets.Count - 1
                exercise = New AcrossDownsExercise(ValueSets(index))
                exercise.ExerciseIndex = index
                Items.Add(exercise)
            Next
        End Sub

        ''' <summary>
        ''' Only loads the items into each table. Formatting and sizing come later in
        ''' RefreshStructure.
        ''' </summary>
        Public Sub CreateStructure()
            For Each e As Exercise In Items
                e.CreateStructure()
            Next
        End Sub

        ''' <summary>
        ''' Every table is formatted first and only then measured. CalculateDimensions reads table
        ''' sizes that depend on the font and cell size applied in the first loop. Every item must
        ''' be an AcrossDownsExercise, as CreateExercises guarantees.
        ''' </summary>
        Public Sub RefreshStructure()
            For Each e As AcrossDownsExercise In Items
                e.RefreshStructureFormat(Appearance.MyFont, Appearance.MyColor, Appearance.MyKeyColor, CellSize)
                e.RefreshExerciseNumber(Numbering.MyFont, Numbering.MyColor)
            Next

            For Each e As AcrossDownsExercise In Items
                e.CalculateDimensions()
            Next
        End Sub

        ''' <summary>
        ''' Applies the same scrambled index list to both collections so that ValueSets(i) still
        ''' belongs to Items(i). Copies are taken before clearing because the originals are read by
        ''' index while building them.
        ''' </summary>
        Public Overrides Sub Shuffle()
            Dim tValueSets As New TCollection(Of AcrossDownsValueSet)
            Dim tItems As New ItemCollection
            Dim iArray As TCollection(Of Integer) = MyMath.Utilities.GetScrambledIntegers(ValueSets.Count)
            Dim x As Integer
            For index As Integer = 0 To ValueSets.Count - 1
                x = iArray(index)
                tValueSets.Add(ValueSets(x))
                tItems.Add(Items(x))
            Next
            ValueSets.Clear()

            Items.Clear()

            For Each v As AcrossDownsValueSet In tValueSets
                ValueSets.Add(v)
            Next

            For Each e As Exercise In tItems
                Items.Add(e)
            Next
        End Sub

        ''' <summary>
        ''' Writes the element named by ElementName, then the General properties, then the base
        ''' content, then a ValueSets element with one child per set. The two closing calls end
        ''' ValueSets and then the outer element, in that order.
        ''' </summary>
        Public Overrides Function WriteElement(ByVal writer As XmlWriter) As XmlWriter
            'Null checking on arguments.
            If writer Is Nothing Then Throw New ArgumentNullException("writer")

            writer.WriteStartElement(ElementName, "http://www.zallalor.com")
            writer = XmlUtilities.WriteProperties(writer, Me, "General")
            writer = MyBase.WriteElement(writer)
            writer.WriteStartElement("ValueSets", "http://www.zallalor.com")
            For Each valueSet As AcrossDownsValueSet In ValueSets
                writer = valueSet.WriteXml(writer)
            Next
            writer.WriteEndElement()
            writer.WriteEndElement()

            Return writer
        End Function

        ''' <summary>
        ''' Options carry only settings, not value sets, so applying them does not bring puzzle
        ''' numbers along.
        ''' </summary>
        Public Overrides Function WriteOptions(ByVal writer As XmlWriter) As XmlWriter
            'Null checking on arguments.
            If writer Is Nothing Then Throw New ArgumentNullException("writer")
            writer = XmlUtilities.WriteProperties(writer, Me, "General")
            writer = MyBase.WriteOptions(writer)
            Return writer
        End Function

        ''' <summary>
        ''' Reads settings and base content, then takes the first ValueSets descendant and turns
        ''' each of its child elements into a value set. Each set reads from its own child elements.
        ''' Sets are added to the existing collection, and SetupAfterOpen later builds the exercises
        ''' from them.
        ''' </summary>
        Public Overrides Sub ReadElement(ByVal iterator As XPathNodeIterator)
            If iterator Is Nothing = False Then
                XmlUtilities.ReadProperties(iterator, Me, "General", False)
                MyBase.ReadElement(iterator)
                ' ValueSets
                Dim i As XPathNodeIterator = iterator.Current.SelectDescendants("ValueSets", "http://www.zallalor.com", True)
                i.MoveNext()
                i = i.Current.SelectChildren(XPathNodeType.Element)
                If i.Count > 0 Then
                    Dim i2 As XPathNodeIterator
                    Dim valueSet As AcrossDownsValueSet
                    Do While i.MoveNext()
                        valueSet = New AcrossDownsValueSet
                        i2 = i.Current.SelectChildren(XPathNodeType.Element)
                        valueSet.ReadXml(i2)
                        ValueSets.Add(valueSet)
                    Loop
                End If
            End If
        End Sub

        Public Overrides Sub ReadOptions(ByVal iterator As XPathNodeIterator)
            If iterator Is Nothing = False Then
                XmlUtilities.ReadProperties(iterator, Me, "General", False)
                MyBase.ReadOptions(iterator)
            End If
        End Sub

        ''' <summary>
        ''' Returns True only when an AcrossDownsExercise reports an edit, after updating that
        ''' exercise's answer-bank entry. Any other item, or nothing, gives False.
        ''' AcrossDownsExercise.Edit shows a message and returns False.
        ''' </summary>
        Public Overrides Function EditItem(ByVal item As Item) As Boolean
            If item Is Nothing = False Then
                If item.ItemType = ItemTypeEnumeration.Exercise Then
                    Dim exercise As AcrossDownsExercise = TryCast(item, AcrossDownsExercise)
                    If exercise Is Nothing = False Then
                        If exercise.Edit() Then
                            AnswerBank.ChangeAnswerBank(exercise.ExerciseIndex, exercise.AcquireStringSolution())
                            Return True
                        End If
                    End If
                End If
            End If
            Return False
        End Function

        ''' <summary>
        ''' MemberwiseClone would share the value-set collection, so it is cloned separately before
        ''' the copy goes through the Clone(Object) overload.
        ''' </summary>
        Public Overrides Function Clone() As Object
            Dim Result As AcrossDowns = DirectCast(MemberwiseClone(), AcrossDowns)
            Result._valueSets = DirectCast(ValueSets.Clone(), TCollection(Of AcrossDownsValueSet))
            Result = DirectCast(Clone(Result), AcrossDowns)
            Return Result
        End Function

#End Region

    End Class

    ''' <summary>
    ''' Draws one value set as a 7-by-7 table beside its exercise number. Positions track the base
    ''' exercise's location shifted right by the numbering area.
    ''' </summary>
    Public Class AcrossDownsExercise
        Inherits Exercise

#Region " Private Variables "

        Private m_table As New AcrossDownsTable
        ''' <summary>
        ''' The constructor replaces this default with the supplied set.
        ''' </summary>
        Private m_valueSet As New AcrossDownsValueSet

#End Region

#Region " Public Methods/Functions "

        Public Sub New(ByVal valueSet As AcrossDownsValueSet)
            m_valueSet = valueSet
        End Sub

        ''' <summary>
        ''' Builds a fresh 7-by-7 table and loads all 49 items from the set in index order.
        ''' </summary>
        Public Overrides Sub CreateStructure()
            m_table.Build(7, 7)
            m_table.ApplyItems(m_valueSet.Items)
        End Sub

        Public Sub RefreshStructureFormat(ByVal font As Font, ByVal color As Color, ByVal keyColor As Color, ByVal cellSize As Integer)
            m_table.Refresh(font, color, keyColor, cellSize)
        End Sub

        ''' <summary>
        ''' Only the outer width adds the numbering area; the height is the table's alone.
        ''' </summary>
        Public Overrides Sub CalculateDimensions()
            InnerHeight = m_table.Height
            InnerWidth = m_table.Width
            OuterWidth = m_table.Width + ExerciseNumberingAreaWidth
        End Sub

        Public Overrides Sub SetLocationLeft(ByVal left As Integer, ByVal columnWidth As Integer)
            MyBase.SetLocationLeft(left, columnWidth)
            ' The table starts after the numbering area so that it does not overlap the exercise
            ' number.
            m_table.SetLocationLeft(left + ExerciseNumberingAreaWidth)
        End Sub

        Public Overrides Sub SetLocationTop(ByVal top As Integer)
            MyBase.SetLocationTop(top)
            ' Uses Me.Top after the base call has set it.
            m_table.SetLocationTop(Me.Top)
        End Sub

        Public Overrides Sub ApplyKeyColorChange(ByVal keyColor As Color)
            m_table.RefreshKeyColor(keyColor)
        End Sub

        Public Overrides Function Edit() As Boolean
            Utilities.ShowNoEditorMessage()
            Return False
        End Function

        Public Overrides Sub AdjustLocationLeft(ByVal leftAdjustment As Integer)
            MyBase.AdjustLocationLeft(leftAdjustment)
            m_table.AdjustLocationLeft(leftAdjustment)
        End Sub

        Public Overrides Sub AdjustLocationTop(ByVal topAdjustment As Integer)
            MyBase.AdjustLocationTop(topAdjustment)
            m_table.AdjustLocationTop(topAdjustment)
        End Sub

        ''' <summary>
        ''' Moves the table to the origin so that AcquireImageSolution can draw it at offset 0. The
        ''' table stays there until SetLocationLeft and SetLocationTop run again. The size adds 6 to
        ''' the width and 2 to the height.
        ''' </summary>
        Public Overrides Function AcquireImageSolutionSize() As CumulativeAnswerBlockSizingInfo
            m_table.SetLocationLeft(0)
            m_table.SetLocationTop(0)

            Dim w As Integer = m_table.Width + 6
            Dim h As Integer = m_table.Height + 2

            Dim Result As New CumulativeAnswerBlockSizingInfo(w, h, True, 0, False)
            Return Result
        End Function

        ''' <summary>
        ''' Draws at zoom 1 with drawKey True and toPrinter False. This relies on
        ''' AcquireImageSolutionSize having moved the table to 0, 0.
        ''' </summary>
        Public Overrides Sub AcquireImageSolution(ByVal myGraphics As Graphics)
            Using stringFormat As New StringFormat
                m_table.Draw(myGraphics, 0, 0, 1, stringFormat, True, False)
            End Using
        End Sub

        ''' <summary>
        ''' The value set, table and number label are cloned so that the copy can be reformatted or
        ''' moved without changing the original.
        ''' </summary>
        Public Overrides Function Clone() As Object
            Dim Result As AcrossDownsExercise = DirectCast(MyBase.MemberwiseClone, AcrossDownsExercise)
            Result.m_valueSet = DirectCast(m_valueSet.Clone(), AcrossDownsValueSet)
            Result.m_table = DirectCast(m_table.Clone(), AcrossDownsTable)
            Result.ExerciseNumber = DirectCast(ExerciseNumber.Clone(), XLabel)
            Return Result
        End Function

        ''' <summary>
        ''' Both parts receive the same offsets; their own locations place them side by side.
        ''' </summary>
        Public Overrides Sub Draw(ByVal graphics As Graphics, ByVal offsetLeft As Integer, ByVal offsetTop As Integer, ByVal zoom As Single, ByVal myStringFormat As StringFormat, ByVal drawKey As Boolean, ByVal toPrinter As Boolean)
            ExerciseNumber.Draw(graphics, offsetLeft, offsetTop, zoom, myStringFormat, drawKey, toPrinter)
            m_table.Draw(graphics, offsetLeft, offsetTop, zoom, myStringFormat, drawKey, toPrinter)
        End Sub

        ''' <summary>
        ''' Exercises write nothing; the set saves the value sets and rebuilds exercises from them.
        ''' </summary>
        Public Overrides Function WriteXml(ByVal writer As XmlWriter) As XmlWriter
            Return Nothing
        End Function

#End Region

    End Class

End Namespace
