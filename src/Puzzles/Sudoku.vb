' Generates, lays out, saves and reloads sets of Sudoku puzzles. GenerateNewData asks the
' generator for filled grids, masks them to the chosen difficulty and flattens each grid into a
' SudokuValueSet of cells. CreateExercises wraps each value set in a SudokuExercise,
' CreateStructure builds each exercise's table from those cells, and RefreshStructure applies
' formatting before measuring. SudokuExercise delegates nearly all sizing, placement and drawing
' to its SudokuTable. On open, ReadElement refills the value sets and SetupAfterOpen rebuilds the
' exercises from them. Shuffle reorders the value sets and the exercises in step so that they stay
' paired by position.
Imports ZallaLor.MathResourceStudio7.Components
Imports ZallaLor.MathResourceStudio7.DocData
Imports ZallaLor.MathResourceStudio7.Enumerations
Imports ZallaLor.MathResourceStudio7.Items
Imports ZallaLor.MathResourceStudio7.MyCollections
Imports ZallaLor.MathResourceStudio7.MyMath
Imports System.ComponentModel
Imports System.Xml.XPath
Imports VisualHint.SmartPropertyGrid

Namespace Puzzles

    ''' <summary>
    ''' Cell value kept in numeric and text form, with a flag for whether it belongs to the answer.
    ''' </summary>
    Public Class SudokuItem
        Private _numericValue As Integer
        Private _stringValue As String

        ''' <summary>
        ''' Setting the number also rewrites the text, so both forms agree; setting StringValue
        ''' alone leaves NumericValue unchanged.
        ''' </summary>
        Public Property NumericValue As Integer
            Get
                Return _numericValue
            End Get
            Set(value As Integer)
                _numericValue = value
                _stringValue = CStr(value)
            End Set
        End Property

        Public Property StringValue As String
            Get
                Return _stringValue
            End Get
            Set(value As String)
                _stringValue = value
            End Set
        End Property

        Public Property Answer As Boolean
    End Class

    Public Class Sudoku
        Inherits ExerciseSet

        ''' <summary>
        ''' One value set per exercise, in the same order as Items; CreateExercises uses each
        ''' position as that exercise's index.
        ''' </summary>
        Friend ReadOnly Property ValueSets As New TCollection(Of SudokuValueSet)

#Region "Define Public Properties"

        ''' <summary>
        ''' The property grid shows the levels under these four display names.
        ''' </summary>
        <Browsable(True)> <PropertyValueDisplayedAs(New String() {"Easy", "Medium", "Hard", "Expert"})>
        Public Property DifficultyLevel As GameLevelEnum = GameLevelEnum.VeryEasy

        ''' <summary>
        ''' RangeHigh and RangeLow are each limited to -999 through 999 in the property grid.
        ''' </summary>
        <Browsable(True)> <PropertyValidator(GetType(PropertyValidatorMinMax), -999, 999)>
        Public Property RangeHigh As Integer = 10

        <Browsable(True)> <PropertyValidator(GetType(PropertyValidatorMinMax), -999, 999)>
        Public Property RangeLow As Integer = 1

        ''' <summary>
        ''' The cell size is limited to 25 through 100 in the property grid.
        ''' </summary>
        <Browsable(True)> <PropertyValidator(GetType(PropertyValidatorMinMax), 25, 100)>
        Public Property CellSize As Integer = 40

#End Region

        ''' <summary>
        ''' Adds the difficulty and cell size entries between the shared opening and closing
        ''' properties. The numbers 3 and 5 are the ids given to AppendProperty.
        ''' </summary>
        Public Overrides Sub GetProperties(ByVal propGrid As VisualHint.SmartPropertyGrid.PropertyGrid)
            If propGrid Is Nothing Then
                Throw New ArgumentNullException("propGrid")
            End If
            Dim targetGroup As PropertyEnumerator = Nothing
            Dim targetProperty As PropertyEnumerator = Nothing
            targetGroup = GetInitialProperties(propGrid)
            targetProperty = propGrid.AppendProperty(targetGroup, 3, "Level of Difficulty", Me, "DifficultyLevel", "")
            targetProperty.Property.Feel = propGrid.GetRegisteredFeel("radiobutton")
            targetProperty.Property.Value.Look = New PropertyRadioButtonLook
            ' The row height grows with the number of display names, so that each radio button has
            ' its own row.
            targetProperty.Property.HeightMultiplier = targetProperty.Property.Value.GetDisplayedValues.Length
            targetProperty.Property.Comment = "Sets the level of difficulty for solving the puzzle."
            ' The difficulty entry is tagged for regeneration, while the cell size entry, which
            ' only changes the layout, is tagged for refresh.
            targetProperty.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate

            targetProperty = propGrid.AppendProperty(targetGroup, 5, "Cell Size", Me, "CellSize", "")
            targetProperty.Property.Feel = propGrid.GetRegisteredFeel("editupdown")
            targetProperty.Property.Comment = "Sets the cell size in 100ths of an inch (25 = 1/4 inch, 40 = 1 cm). Valid values: 25 - 100"
            targetProperty.Property.Tag = PropertyTagEnumeration.Refresh
            GetFinalProperties(propGrid)
        End Sub

        ''' <summary>
        ''' Sets up a single-puzzle set with no answer bank, duplicate warning, answer lines or
        ''' background grid.
        ''' </summary>
        Public Sub New()
            ElementName = "Puzzles.Sudoku"
            Name = "Sudoku"
            NumberOfExercises = 1
            Instructions.Text = "Fill the grid so that every row, every column and every 3x3 box contains the numbers 1 to 9."
            Title.Text = Name
            HasAnswerBank = False
            HasDuplicateWarning = False
            With Appearance
                .HasAnswerLines = False
                .HasBackgroundGrid = False
            End With
        End Sub

        ''' <summary>
        ''' Order matters: data must exist before exercises wrap it, and exercises must exist before
        ''' their tables are built.
        ''' </summary>
        Public Overrides Sub ExerciseSetGenerate()
            GenerateNewData()
            CreateExercises()
            CreateStructure()
            MyBase.ExerciseSetGenerate()
        End Sub

        ''' <summary>
        ''' The value sets were already read from the file, so exercises are rebuilt from them
        ''' without generating new data.
        ''' </summary>
        Public Overrides Sub SetupAfterOpen(ByVal width As Integer)
            CreateExercises()
            CreateStructure()
            RefreshStructure()
            MyBase.SetupAfterOpen(width)
        End Sub

        Public Overrides Sub Refresh()
            MyBase.Refresh()
            RefreshStructure()
        End Sub

        Public Overrides Sub ExerciseSetUpdate()
            RefreshStructure()
            MyBase.ExerciseSetUpdate()
        End Sub

#Region "Sudoku Specific Methods"

        ''' <summary>
        ''' Replaces every value set with freshly generated puzzles, one for each exercise.
        ''' </summary>
        Public Overrides Sub GenerateNewData()
            Dim lowValue As Integer = Me.RangeLow
            Dim highValue As Integer = Me.RangeHigh
            lowValue = MyMath.Utilities.CheckMinValue(lowValue, highValue)
            ValueSets.Clear()
            Dim loop1 As Integer
            Dim puzzleArray As SudokuGenerator.CellStateClass(,)
            Dim sudokuArray As SudokuGenerator.PopulateCells
            Dim maskingArray As SudokuGenerator.MaskPuzzle
            Dim sudokuValueSet As SudokuValueSet = Nothing
            For loop1 = 0 To NumberOfExercises - 1
                sudokuArray = New SudokuGenerator.PopulateCells
                maskingArray = New SudokuGenerator.MaskPuzzle(Me.DifficultyLevel)
                ' Regenerates and remasks until the masker reports an acceptable puzzle; when it
                ' reports that the level changed, a new masker at the chosen level is made for the
                ' next try.
                Do
                    puzzleArray = sudokuArray.GeneratePuzzle()
                    maskingArray.Mask(puzzleArray)
                    If maskingArray.LevelChanged Then
                        maskingArray = New SudokuGenerator.MaskPuzzle(Me.DifficultyLevel)
                    End If

                Loop While maskingArray.NotGood

                Dim gameData As New TCollection(Of SudokuDataItem)
                Dim loopA As Integer
                Dim loopB As Integer
                Dim sudokuDataItem As SudokuDataItem = Nothing

                ' Index 0 in each dimension is skipped, and the cells are stored row by row. With
                ' upper bounds of 9, cell (2,1) lands at list position 9.
                For loopA = 1 To puzzleArray.GetUpperBound(0)    'row
                    For loopB = 1 To puzzleArray.GetUpperBound(1)  'column
                        sudokuDataItem = New SudokuDataItem
                        ' The data item is marked as answer whenever the generator's cell state is
                        ' anything other than Answer.
                        If Not puzzleArray(loopA, loopB).CellState = SudokuGenerator.CellStateEnum.Answer Then
                            sudokuDataItem.IsAnswer = True
                        End If
                        sudokuDataItem.Value = puzzleArray(loopA, loopB).Answer.ToString
                        gameData.Add(sudokuDataItem)
                    Next
                Next
                sudokuValueSet = New SudokuValueSet
                sudokuValueSet.GameData = gameData
                ValueSets.Add(sudokuValueSet)
            Next
        End Sub

        ''' <summary>
        ''' Discards the current exercises and makes one per value set, sharing that value set and
        ''' recording its position as ExerciseIndex.
        ''' </summary>
        Public Sub CreateExercises()
            Items.Clear()
            Dim loop1 As Integer
            Dim sudokuExercise As SudokuExercise
            For loop1 = 0 To ValueSets.Count - 1
                sudokuExercise = New SudokuExercise(ValueSets.Item(loop1))
                sudokuExercise.ExerciseIndex = loop1
                Items.Add(sudokuExercise)
            Next
        End Sub

        Public Sub CreateStructure()
            For Each exercise As Exercise In Items
                exercise.CreateStructure()
            Next
        End Sub

        ''' <summary>
        ''' Every exercise is formatted in the first pass before any is measured in the second,
        ''' since CalculateDimensions reads the sizes that formatting sets.
        ''' </summary>
        Public Sub RefreshStructure()
            ' The cast to SudokuExercise needs Items to hold only that type, which CreateExercises
            ' provides.
            For Each exercise As SudokuExercise In Items
                exercise.RefreshStructureFormat(Appearance.MyFont, Appearance.MyColor, Appearance.MyKeyColor, CellSize)
                exercise.RefreshExerciseNumber(Numbering.MyFont, Numbering.MyColor)
            Next
            For Each exercise As SudokuExercise In Items
                exercise.CalculateDimensions()
            Next
        End Sub

        ''' <summary>
        ''' The same scrambled index list drives both collections, so each exercise stays next to
        ''' its value set. For example, with three sets and indexes 2, 0, 1, the new first pair is
        ''' the old third pair.
        ''' </summary>
        Public Overrides Sub Shuffle()
            Dim shuffledValueSets As New TCollection(Of SudokuValueSet)
            Dim shuffledItems As New ItemCollection
            Dim scrambledIndexes As TCollection(Of Integer) = MyMath.Utilities.GetScrambledIntegers(ValueSets.Count)
            Dim loop1 As Integer
            For loop1 = 0 To ValueSets.Count - 1
                shuffledValueSets.Add(ValueSets.Item(scrambledIndexes.Item(loop1)))
                shuffledItems.Add(Items.Item(scrambledIndexes.Item(loop1)))
            Next
            ' Both collections are emptied only after the shuffled copies exist, then refilled
            ' from them.
            ValueSets.Clear()
            Items.Clear()
            For Each valueSet As SudokuValueSet In shuffledValueSets
                ValueSets.Add(valueSet)
            Next
            For Each item As Exercise In shuffledItems
                Items.Add(item)
            Next
        End Sub

#End Region

#Region "Methods for Saving and Restoring .xsst Shows"

        ''' <summary>
        ''' Writes the set's element, its general properties and the base content, then a ValueSets
        ''' element holding each value set. ReadElement looks for that element by name.
        ''' </summary>
        Public Overrides Function WriteElement(ByVal writer As Xml.XmlWriter) As Xml.XmlWriter
            If writer Is Nothing Then
                Throw New ArgumentNullException("writer")
            End If
            writer.WriteStartElement(ElementName, "http://www.zallalor.com")
            writer = WriteProperties(writer, Me, "General")
            writer = MyBase.WriteElement(writer)
            writer.WriteStartElement("ValueSets", "http://www.zallalor.com")
            For Each valueSet As SudokuValueSet In ValueSets
                writer = valueSet.WriteXml(writer)
            Next
            writer.WriteEndElement()
            writer.WriteEndElement()
            Return writer
        End Function

        ''' <summary>
        ''' Writes only the settings, with no puzzle data.
        ''' </summary>
        Public Overrides Function WriteOptions(ByVal writer As Xml.XmlWriter) As Xml.XmlWriter
            If writer Is Nothing Then
                Throw New ArgumentNullException("writer")
            End If
            writer = WriteProperties(writer, Me, "General")
            writer = MyBase.WriteOptions(writer)
            Return writer
        End Function


        ''' <summary>
        ''' Finds the first ValueSets element below the current node and reads one SudokuValueSet
        ''' from the children of each of its child elements. The sets are appended to whatever
        ''' ValueSets already holds.
        ''' </summary>
        Public Overrides Sub ReadElement(ByVal iterator As Xml.XPath.XPathNodeIterator)
            If iterator IsNot Nothing Then
                ReadProperties(iterator, Me, "General", False)
                MyBase.ReadElement(iterator)
                Dim valueSetIterator As XPathNodeIterator = iterator.Current.SelectDescendants("ValueSets", "http://www.zallalor.com", True)
                valueSetIterator.MoveNext()
                valueSetIterator = valueSetIterator.Current.SelectChildren(XPathNodeType.Element)
                If valueSetIterator.Count > 0 Then
                    Dim childIterator As XPathNodeIterator
                    Dim valueSet As SudokuValueSet
                    While valueSetIterator.MoveNext
                        valueSet = New SudokuValueSet
                        childIterator = valueSetIterator.Current.SelectChildren(XPathNodeType.Element)
                        valueSet.ReadXml(childIterator)
                        ValueSets.Add(valueSet)
                    End While
                End If
            End If
        End Sub

        Public Overrides Sub ReadOptions(ByVal iterator As Xml.XPath.XPathNodeIterator)
            If iterator IsNot Nothing Then
                ReadProperties(iterator, Me, "General", False)
                MyBase.ReadOptions(iterator)
            End If
        End Sub

#End Region

        ''' <summary>
        ''' Changes the answer bank only when the item is a SudokuExercise and its editor reports a
        ''' change; every other case returns False.
        ''' </summary>
        Public Overrides Function EditItem(ByVal item As Item) As Boolean
            If item IsNot Nothing Then
                If item.ItemType = ItemTypeEnumeration.Exercise Then
                    Dim sudokuExercise As SudokuExercise = TryCast(item, SudokuExercise)
                    If sudokuExercise IsNot Nothing Then
                        If sudokuExercise.Edit Then
                            AnswerBank.ChangeAnswerBank(sudokuExercise.ExerciseIndex, sudokuExercise.AcquireStringSolution)
                            Return True
                        End If
                    End If
                End If
            End If
            Return False
        End Function

        ''' <summary>
        ''' Replaces the copied collection reference through the backing field, because ValueSets is
        ''' read-only, and then passes the copy to the one-argument Clone overload.
        ''' </summary>
        Public Overrides Function Clone() As Object
            Dim newSudoku As Sudoku = CType(MemberwiseClone(), Sudoku)
            newSudoku._valueSets = CType(ValueSets.Clone(), TCollection(Of SudokuValueSet))
            newSudoku = CType(Clone(newSudoku), Sudoku)
            Return newSudoku
        End Function

    End Class

    ''' <summary>
    ''' One puzzle drawn as a table, with the exercise number to its left.
    ''' </summary>
    Public Class SudokuExercise
        Inherits Exercise

        Private m_table As New SudokuTable
        ''' <summary>
        ''' The shared value set whose cells CreateStructure loads into the table.
        ''' </summary>
        Private _valueSet As New SudokuValueSet

        Friend Sub New(valueSet As SudokuValueSet)
            _valueSet = valueSet
        End Sub

        ''' <summary>
        ''' Builds the table and then fills it with the flattened cells in row order.
        ''' </summary>
        Public Overrides Sub CreateStructure()
            m_table.Build()
            m_table.ApplyItems(_valueSet.GameData)
        End Sub

        Public Sub RefreshStructureFormat(ByVal font As Font, ByVal color As Color, ByVal keyColor As Color, ByVal cellSize As Integer)
            m_table.Refresh(font, color, keyColor, cellSize)
        End Sub

        ''' <summary>
        ''' Sizes come straight from the table, so RefreshStructureFormat must run first. The outer
        ''' width adds room for the numbering area.
        ''' </summary>
        Public Overrides Sub CalculateDimensions()
            InnerHeight = m_table.Height
            InnerWidth = m_table.Width
            OuterWidth = m_table.Width + ExerciseNumberingAreaWidth
        End Sub

        ''' <summary>
        ''' The table starts after the numbering area so the exercise number has room at the left.
        ''' </summary>
        Public Overrides Sub SetLocationLeft(ByVal left As Integer, ByVal columnWidth As Integer)
            MyBase.SetLocationLeft(left, columnWidth)
            m_table.SetLocationLeft(left + ExerciseNumberingAreaWidth)
        End Sub

        Public Overrides Sub SetLocationTop(ByVal top As Integer)
            MyBase.SetLocationTop(top)
            m_table.SetLocationTop(Me.Top)
        End Sub

        Public Overrides Sub ApplyKeyColorChange(ByVal keyColor As Color)
            m_table.RefreshKeyColor(keyColor)
        End Sub

        Public Overrides Function Edit() As Boolean
            ShowNoEditorMessage()
            Return False
        End Function

        Public Overrides Sub AdjustLocationLeft(leftAdjustment As Integer)
            MyBase.AdjustLocationLeft(leftAdjustment)
            m_table.AdjustLocationLeft(leftAdjustment)
        End Sub

        Public Overrides Sub AdjustLocationTop(topAdjustment As Integer)
            MyBase.AdjustLocationTop(topAdjustment)
            m_table.AdjustLocationTop(topAdjustment)
        End Sub

        ''' <summary>
        ''' Moves the table to the origin for the answer image, overwriting its on-page position
        ''' until the next placement. The size adds 6 units of width and 2 of height as padding.
        ''' </summary>
        Public Overrides Function AcquireImageSolutionSize() As CumulativeAnswerBlockSizingInfo
            m_table.SetLocationLeft(0)
            m_table.SetLocationTop(0)
            Dim myWidth As Integer = m_table.Width + 6
            Dim myHeight As Integer = m_table.Height + 2
            Dim info As New CumulativeAnswerBlockSizingInfo(myWidth, myHeight, False, 200, False)
            Return info
        End Function

        ''' <summary>
        ''' Draws the table with the key shown at zero offset and zoom 1, relying on
        ''' AcquireImageSolutionSize having moved it to the origin first.
        ''' </summary>
        Public Overrides Sub AcquireImageSolution(myGraphics As Graphics)
            Using stringFormat As New StringFormat()
                Dim drawKey As Boolean = True
                m_table.Draw(myGraphics, 0, 0, 1.0F, stringFormat, drawKey, False)
            End Using
        End Sub

        ''' <summary>
        ''' Clones the value set, table and number label, so the copy has its own layout.
        ''' </summary>
        Public Overrides Function Clone() As Object
            Dim newSudokuExercise As SudokuExercise = CType(MemberwiseClone(), SudokuExercise)
            newSudokuExercise._valueSet = CType(_valueSet.Clone(), SudokuValueSet)
            newSudokuExercise.m_table = CType(m_table.Clone(), SudokuTable)
            newSudokuExercise.ExerciseNumber = CType(ExerciseNumber.Clone(), XLabel)
            Return newSudokuExercise
        End Function

        Public Overrides Sub Draw(ByVal graphics As Graphics, ByVal offsetLeft As Integer, ByVal offsetTop As Integer, ByVal zoom As Single, ByVal myStringFormat As StringFormat, ByVal drawKey As Boolean, ByVal toPrinter As Boolean)
            ExerciseNumber.Draw(graphics, offsetLeft, offsetTop, zoom, myStringFormat, drawKey, toPrinter)
            m_table.Draw(graphics, offsetLeft, offsetTop, zoom, myStringFormat, drawKey, toPrinter)
        End Sub

        ''' <summary>
        ''' Returns Nothing, so nothing is written for this exercise itself.
        ''' </summary>
        Public Overrides Function WriteXml(writer As Xml.XmlWriter) As Xml.XmlWriter
            'No implementation.
            Return Nothing
        End Function

    End Class

End Namespace
