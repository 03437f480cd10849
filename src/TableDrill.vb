Imports System.ComponentModel
Imports System.Xml
Imports System.Xml.XPath
Imports ZallaLor.MathResourceStudio7.DocData
Imports ZallaLor.MathResourceStudio7.Enumerations
Imports ZallaLor.MathResourceStudio7.Items
Imports ZallaLor.MathResourceStudio7.MyCollections
Imports ZallaLor.MathResourceStudio7.MyMath
Imports ZallaLor.MathResourceStudio7.MySystem
Imports VisualHint.SmartPropertyGrid

''' <summary>
''' The table drills: a table whose top row holds the column numbers and whose first column holds
''' the row numbers; each inner cell is the result of the operation on its row and column
''' number. The hints show a share of the results, the others are answers.
''' </summary>
Public MustInherit Class TableDrill
    Inherits ExerciseSet

    ''' <summary>
    ''' Holds one ValuesTable per exercise and runs parallel to m_hintSets, so entry i of each
    ''' belongs to exercise i; every method here that clears, adds or reorders one list does the
    ''' same to the other.
    ''' </summary>
    Private _valuesTables As New TCollection(Of ValuesTable)
    Private m_hintSets As New TCollection(Of MySystem.Hints)

    ''' <summary>
    ''' Counts the value columns only; GenerateNewData adds one more column for the row numbers, so
    ''' 5 gives a table 6 cells wide.
    ''' </summary>
    <Browsable(True), PropertyValidator(GetType(PropertyValidatorMinMax), 1, 12)>
    Public Property NumberOfColumns As Integer = 5

    <Browsable(True), PropertyValidator(GetType(PropertyValidatorMinMax), 1, 12)>
    Public Property NumberOfRows As Integer = 5

    ''' <summary>
    ''' The display strings match the enumeration's members in order, and the chosen member is
    ''' handed to Hints.GetRandomHints in GenerateNewData.
    ''' </summary>
    <Browsable(True), PropertyValueDisplayedAs(New String() {"None", "10%", "20%", "25%", "33%", "50%", "100%"})>
    Public Property Hints As HintsEnumeration = HintsEnumeration.None

    <Browsable(True), PropertyValidator(GetType(PropertyValidatorMinMax), 25, 100)>
    Public Property CellSize As Integer = 40

    ''' <summary>
    ''' Passed to ValuesTable.Build so that the table is built for this drill's operation.
    ''' </summary>
    Protected MustOverride ReadOnly Property Operation As OperationsEnumeration

    ''' <summary>Range and order of the row numbers (first column).</summary>
    Protected MustOverride Sub GetRowSettings(ByRef rangeLow As Integer, ByRef rangeHigh As Integer, ByRef order As OrderEnumeration)

    ''' <summary>Range and order of the column numbers (top row).</summary>
    Protected MustOverride Sub GetColumnSettings(ByRef rangeLow As Integer, ByRef rangeHigh As Integer, ByRef order As OrderEnumeration)

    ''' <summary>
    ''' Called by GetProperties before the shared table properties, so the operand settings are
    ''' listed first in the category.
    ''' </summary>
    Protected MustOverride Sub GetOperandProperties(ByVal propGrid As PropertyGrid, ByVal category As PropertyEnumerator)

    ''' <summary>Writes the operands' properties, each under its operand's name; a drill without operands writes none.</summary>
    Protected Overridable Sub WriteOperands(ByVal writer As XmlWriter)
    End Sub

    ''' <summary>Reads the operands' properties that WriteOperands wrote.</summary>
    Protected Overridable Sub ReadOperands(ByVal iterator As XPathNodeIterator)
    End Sub

    ''' <summary>
    ''' Wraps one values table in a drill-specific exercise; CreateExercises calls it once per table
    ''' and then sets the index and solution itself.
    ''' </summary>
    Protected MustOverride Function CreateExercise(ByVal valuesTable As ValuesTable) As TableExercise

    ''' <summary>
    ''' A table drill defaults to one exercise with no answer lines, background grid, answer bank or
    ''' duplicate warning.
    ''' </summary>
    Protected Sub New()
        NumberOfExercises = 1
        Appearance.HasAnswerLines = False
        Appearance.HasBackgroundGrid = False
        HasAnswerBank = False
        HasDuplicateWarning = False
    End Sub

    ''' <summary>
    ''' A tag of ExerciseSetGenerate marks a change that needs new data, while CellSize only needs a
    ''' Refresh, because it changes the layout and not the values.
    ''' </summary>
    Public Overrides Sub GetProperties(ByVal propGrid As PropertyGrid)
        If propGrid Is Nothing Then Throw New ArgumentNullException("propGrid")
        Dim category As PropertyEnumerator = GetInitialProperties(propGrid)
        Dim prop As PropertyEnumerator

        GetOperandProperties(propGrid, category)

        prop = propGrid.AppendProperty(category, 1, "Number of Columns", Me, "NumberOfColumns", "")
        prop.Property.Comment = "Sets the number of columns of values. Valid values: 1 to 12."
        prop.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate

        prop = propGrid.AppendProperty(category, 1, "Number of Rows", Me, "NumberOfRows", "")
        prop.Property.Comment = "Sets the number of rows of values. Valid values: 1 to 12."
        prop.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate

        prop = propGrid.AppendProperty(category, 3, "Hints", Me, "Hints", "")
        prop.Property.Feel = propGrid.GetRegisteredFeel("list")
        prop.Property.Comment = "Sets the share of the answers shown as hints."
        prop.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate

        prop = propGrid.AppendProperty(category, 5, "Cell Size", Me, "CellSize", "")
        prop.Property.Feel = propGrid.GetRegisteredFeel("editupdown")
        prop.Property.Comment = "Sets the cell size in 100ths of an inch. Valid values: 25 to 100."
        prop.Property.Tag = PropertyTagEnumeration.Refresh

        GetFinalProperties(propGrid)
    End Sub

    ''' <summary>
    ''' GenerateNewData refills the tables and hints, and CreateExercises and CreateStructure depend
    ''' on them, so the order must stay as it is.
    ''' </summary>
    Public Overrides Sub ExerciseSetGenerate()
        GenerateNewData()
        CreateExercises()
        CreateStructure()
        MyBase.ExerciseSetGenerate()
    End Sub

    ''' <summary>
    ''' GenerateNewData is not called here, so the tables and hints that ReadElement loaded are kept
    ''' and only the exercises are rebuilt from them.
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

    ''' <summary>
    ''' For each exercise it builds a table one larger in both directions than the settings and
    ''' fills the header row and column from the subclass ranges. For example, 5 columns by 5 rows
    ''' gives a 6 x 6 table whose 25 inner cells are the ones offered to GetRandomHints.
    ''' </summary>
    Public Overrides Sub GenerateNewData()
        Dim low, high As Integer
        Dim order As OrderEnumeration
        _valuesTables.Clear()
        m_hintSets.Clear()
        For i As Integer = 0 To NumberOfExercises - 1
            Dim table As New ValuesTable
            table.Build(Operation, NumberOfColumns + 1, NumberOfRows + 1)
            GetRowSettings(low, high, order)
            table.SetRowValues(Utilities.CheckMinValue(low, high), high, FormWorkspace.MyRandom, order)
            GetColumnSettings(low, high, order)
            table.SetColumnValues(Utilities.CheckMinValue(low, high), high, FormWorkspace.MyRandom, order)
            _valuesTables.Add(table)
            Dim hintSet As New MySystem.Hints
            hintSet.GetRandomHints(NumberOfColumns * NumberOfRows, Hints)
            m_hintSets.Add(hintSet)
        Next
    End Sub

    ''' <summary>
    ''' Clears both parallel lists together, so that subclasses cannot leave them out of step.
    ''' </summary>
    Protected Sub ClearTables()
        _valuesTables.Clear()
        m_hintSets.Clear()
    End Sub

    ''' <summary>
    ''' Adds a table and its hint set as a pair, which keeps index i of both lists on the same
    ''' exercise.
    ''' </summary>
    Protected Sub AddTable(ByVal table As ValuesTable, ByVal hintSet As MySystem.Hints)
        _valuesTables.Add(table)
        m_hintSets.Add(hintSet)
    End Sub

    ''' <summary>
    ''' Each exercise records its position as ExerciseIndex, which EditItem uses to write an edited
    ''' table back into _valuesTables.
    ''' </summary>
    Public Sub CreateExercises()
        Items.Clear()
        For i As Integer = 0 To _valuesTables.Count - 1
            Dim exercise As TableExercise = CreateExercise(_valuesTables(i))
            exercise.ExerciseIndex = i
            exercise.CalculateSolution()
            Items.Add(exercise)
        Next
    End Sub

    ''' <summary>
    ''' Assumes Items(i) was made from _valuesTables(i) by CreateExercises, so that m_hintSets(i)
    ''' applies the hints to the matching exercise.
    ''' </summary>
    Public Sub CreateStructure()
        For i As Integer = 0 To Items.Count - 1
            Dim exercise As TableExercise = CType(Items(i), TableExercise)
            exercise.CreateStructure()
            exercise.ApplyHints(m_hintSets(i))
        Next
    End Sub

    ''' <summary>
    ''' Every exercise is formatted in a first pass, and only then are the dimensions calculated in
    ''' a second pass over all of them.
    ''' </summary>
    Public Sub RefreshStructure()
        For Each exercise As TableExercise In Items
            exercise.RefreshStructureFormat(Appearance.MyFont, Appearance.MyColor, Appearance.MyKeyColor, CellSize)
            exercise.RefreshExerciseNumber(Numbering.MyFont, Numbering.MyColor)
        Next
        For Each exercise As TableExercise In Items
            exercise.CalculateDimensions()
        Next
    End Sub

    ''' <summary>
    ''' One permutation reorders both lists, so each table keeps its own hints. For example,
    ''' scrambled {2, 0, 1} moves table 2 and hint set 2 to the front. The exercises are then
    ''' rebuilt so that ExerciseIndex matches the new positions.
    ''' </summary>
    Public Overrides Sub Shuffle()
        Dim scrambled As TCollection(Of Integer) = Utilities.GetScrambledIntegers(_valuesTables.Count)
        Dim tables As New TCollection(Of ValuesTable)
        Dim hintSets As New TCollection(Of MySystem.Hints)
        For i As Integer = 0 To _valuesTables.Count - 1
            tables.Add(_valuesTables(scrambled(i)))
            hintSets.Add(m_hintSets(scrambled(i)))
        Next
        _valuesTables = tables
        m_hintSets = hintSets
        CreateExercises()
        CreateStructure()
        RefreshStructure()
    End Sub

    ''' <summary>Writes each exercise's values table and hints.</summary>
    Public Overrides Function WriteElement(ByVal writer As XmlWriter) As XmlWriter
        ' The settings and operands are written first, then the base data, then a ValueSets
        ' element holding one Exercise element per table, which contains the table followed by its
        ' hints.
        If writer Is Nothing Then Throw New ArgumentNullException("writer")
        writer.WriteStartElement(ElementName, "http://www.zallalor.com")
        writer = XmlUtilities.WriteProperties(writer, Me, "General")
        WriteOperands(writer)
        writer = MyBase.WriteElement(writer)
        writer.WriteStartElement("ValueSets", "http://www.zallalor.com")
        For i As Integer = 0 To _valuesTables.Count - 1
            writer.WriteStartElement("Exercise")
            writer = _valuesTables(i).WriteDataToXml(writer)
            writer = m_hintSets(i).WriteDataToXml(writer)
            writer.WriteEndElement()
        Next
        writer.WriteEndElement()
        writer.WriteEndElement()
        Return writer
    End Function

    ''' <summary>
    ''' Writes the same settings as WriteElement but leaves out ValueSets, so only options are
    ''' saved.
    ''' </summary>
    Public Overrides Function WriteOptions(ByVal writer As XmlWriter) As XmlWriter
        If writer Is Nothing Then Throw New ArgumentNullException("writer")
        writer = XmlUtilities.WriteProperties(writer, Me, "General")
        WriteOperands(writer)
        writer = MyBase.WriteOptions(writer)
        Return writer
    End Function

    ''' <summary>
    ''' The settings are read before the tables. Each child element of the first ValueSets becomes
    ''' one exercise. A missing ValuesTable or Hints part leaves a new empty object, so both lists
    ''' still grow together, and other part names are ignored.
    ''' </summary>
    Public Overrides Sub ReadElement(ByVal iterator As XPathNodeIterator)
        If iterator Is Nothing Then Return
        XmlUtilities.ReadProperties(iterator, Me, "General", False)
        ReadOperands(iterator)
        MyBase.ReadElement(iterator)
        _valuesTables.Clear()
        m_hintSets.Clear()
        Dim exercises As XPathNodeIterator = iterator.Current.SelectDescendants("ValueSets", "http://www.zallalor.com", True)
        exercises.MoveNext()
        exercises = exercises.Current.SelectChildren(XPathNodeType.Element)
        Do While exercises.MoveNext()
            Dim table As New ValuesTable
            Dim hintSet As New MySystem.Hints
            Dim parts As XPathNodeIterator = exercises.Current.SelectChildren(XPathNodeType.Element)
            Do While parts.MoveNext()
                If parts.Current.LocalName = "ValuesTable" Then
                    table.ReadDataFromXml(parts.Current.SelectChildren(XPathNodeType.Element))
                ElseIf parts.Current.LocalName = "Hints" Then
                    hintSet.ReadDataFromXml(parts.Current.SelectChildren(XPathNodeType.Element))
                End If
            Loop
            _valuesTables.Add(table)
            m_hintSets.Add(hintSet)
        Loop
    End Sub

    ''' <summary>
    ''' Reads back only what WriteOptions wrote and leaves the tables and hints untouched.
    ''' </summary>
    Public Overrides Sub ReadOptions(ByVal iterator As XPathNodeIterator)
        If iterator Is Nothing Then Return
        XmlUtilities.ReadProperties(iterator, Me, "General", False)
        ReadOperands(iterator)
        MyBase.ReadOptions(iterator)
    End Sub

    ''' <summary>
    ''' Storing the edited table at ExerciseIndex keeps the edit when the exercises are rebuilt from
    ''' _valuesTables, as in Shuffle or SetupAfterOpen.
    ''' </summary>
    Public Overrides Function EditItem(ByVal item As Item) As Boolean
        Dim exercise As TableExercise = TryCast(item, TableExercise)
        If exercise IsNot Nothing AndAlso item.ItemType = ItemTypeEnumeration.Exercise AndAlso exercise.Edit() Then
            _valuesTables(exercise.ExerciseIndex) = exercise.MyValuesTable
            Return True
        End If
        Return False
    End Function

    ''' <summary>The copy gets its own tables and hints; Clone(copy) copies the rest.</summary>
    Protected Function CloneTableDrill(ByVal copy As TableDrill) As TableDrill
        ' Gives the copy the cloned collections in place of this object's references to the same
        ' lists, and then Clone(copy) completes the copy.
        copy._valuesTables = CType(_valuesTables.Clone, TCollection(Of ValuesTable))
        copy.m_hintSets = CType(m_hintSets.Clone, TCollection(Of MySystem.Hints))
        Return CType(Clone(copy), TableDrill)
    End Function
End Class
