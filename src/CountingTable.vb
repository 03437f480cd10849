Imports System.ComponentModel
Imports ZallaLor.MathResourceStudio7.Enumerations
Imports ZallaLor.MathResourceStudio7.MyMath
Imports VisualHint.SmartPropertyGrid

''' <summary>
''' A table to fill by counting from CountFrom by CountBy, starting in the chosen corner. The
''' hints show some numbers; the first and last can be shown too.
''' </summary>
Public Class CountingTable
    Inherits TableDrill

    ''' <summary>
    ''' The grid limits of -9999 to 9999 match the range named in this property's comment in
    ''' GetProperties.
    ''' </summary>
    <Browsable(True), PropertyValidator(GetType(PropertyValidatorMinMax), -9999, 9999)>
    Public Property CountFrom As Integer = 1

    <Browsable(True), PropertyValidator(GetType(PropertyValidatorMinMax), 1, 100)>
    Public Property CountBy As Integer = 1

    ''' <summary>
    ''' By default the count starts in the top-left corner.
    ''' </summary>
    <Browsable(True), PropertyValueDisplayedAs(New String() {"Bottom left", "Bottom right", "Top left", "Top right"})>
    Public Property CountingDirection As CountingDirectionEnumeration = CountingDirectionEnumeration.TopLeft

    <Browsable(True), PropertyValueDisplayedAs(New String() {"2 in a row", "3 in a row", "4 in a row", "2 at random", "3 at random", "4 at random"})>
    Public Property CountingHints As CountingHintsEnumeration = CountingHintsEnumeration.Random2

    ''' <summary>
    ''' Both captions are empty because GetProperties shows this property as a checkbox.
    ''' </summary>
    <Browsable(True), PropertyValueDisplayedAs(New String() {"", ""})>
    Public Property ShowFirstLast As Boolean = True

    <Browsable(True)>
    Public Property TableTitle As String = String.Empty

    Public Sub New()
        ElementName = "CountingTable"
        Name = "Counting Table"
        Instructions.Text = "Fill in the missing numbers."
        Title.Text = Name
        ' With these defaults each table has 10 * 10 = 100 cells, which is the count
        ' GenerateNewData passes when it chooses hints.
        NumberOfColumns = 10
        NumberOfRows = 10
        CellSize = 30
    End Sub

    ''' <summary>
    ''' GenerateNewData passes this operation to each table's Build call.
    ''' </summary>
    Protected Overrides ReadOnly Property Operation As OperationsEnumeration
        Get
            Return OperationsEnumeration.Addition
        End Get
    End Property

    ''' <summary>
    ''' Counting tables take their numbers from CountFrom and CountBy, not from row or column
    ''' ranges, so the ByRef arguments are left as the caller passed them.
    ''' </summary>
    Protected Overrides Sub GetRowSettings(ByRef rangeLow As Integer, ByRef rangeHigh As Integer, ByRef order As OrderEnumeration)
    End Sub

    Protected Overrides Sub GetColumnSettings(ByRef rangeLow As Integer, ByRef rangeHigh As Integer, ByRef order As OrderEnumeration)
    End Sub

    ''' <summary>
    ''' Nothing is added here, because GetProperties appends the counting properties itself.
    ''' </summary>
    Protected Overrides Sub GetOperandProperties(ByVal propGrid As PropertyGrid, ByVal category As PropertyEnumerator)
    End Sub

    Public Overrides Sub GetProperties(ByVal propGrid As PropertyGrid)
        If propGrid Is Nothing Then Throw New ArgumentNullException("propGrid")
        Dim category As PropertyEnumerator = GetInitialProperties(propGrid)
        Dim prop As PropertyEnumerator

        ' Every setting up to the table title is tagged ExerciseSetGenerate, since each one
        ' changes the numbers or the layout of the tables.
        prop = propGrid.AppendProperty(category, 1, "Count From", Me, "CountFrom", "")
        prop.Property.Comment = "Sets the number the counting starts from. Valid values: -9,999 to 9,999."
        prop.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate

        prop = propGrid.AppendProperty(category, 1, "Count By", Me, "CountBy", "")
        prop.Property.Comment = "Sets the counting step. Valid values: 1 to 100."
        prop.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate

        prop = propGrid.AppendProperty(category, 3, "Counting Direction", Me, "CountingDirection", "")
        prop.Property.Feel = propGrid.GetRegisteredFeel("list")
        prop.Property.Comment = "Sets the corner the counting starts in."
        prop.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate

        prop = propGrid.AppendProperty(category, 1, "Number of Columns", Me, "NumberOfColumns", "")
        prop.Property.Comment = "Sets the number of columns. Valid values: 1 to 12."
        prop.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate

        prop = propGrid.AppendProperty(category, 1, "Number of Rows", Me, "NumberOfRows", "")
        prop.Property.Comment = "Sets the number of rows. Valid values: 1 to 12."
        prop.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate

        prop = propGrid.AppendProperty(category, 3, "Hints", Me, "CountingHints", "")
        prop.Property.Feel = propGrid.GetRegisteredFeel("list")
        prop.Property.Comment = "Sets how the numbers shown as hints are chosen."
        prop.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate

        prop = propGrid.AppendProperty(category, 2, "Show First and Last", Me, "ShowFirstLast", "")
        prop.Property.Feel = propGrid.GetRegisteredFeel("checkbox")
        prop.Property.Value.Look = New PropertyCheckboxLook()
        prop.Property.Comment = "Shows the first and the last number of the count."
        prop.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate

        prop = propGrid.AppendProperty(category, 1, "Table Title", Me, "TableTitle", "")
        prop.Property.Comment = "Sets the title shown above each table."
        prop.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate

        ' Cell Size is the only setting tagged Refresh; it changes how big the cells are drawn,
        ' not what they hold.
        prop = propGrid.AppendProperty(category, 5, "Cell Size", Me, "CellSize", "")
        prop.Property.Feel = propGrid.GetRegisteredFeel("editupdown")
        prop.Property.Comment = "Sets the cell size in 100ths of an inch. Valid values: 25 to 100."
        prop.Property.Tag = PropertyTagEnumeration.Refresh

        GetFinalProperties(propGrid)
    End Sub

    Public Overrides Sub GenerateNewData()
        ' Old tables are cleared first, so each run replaces the exercise set instead of adding to
        ' it.
        ClearTables()
        For i As Integer = 0 To NumberOfExercises - 1
            Dim table As New ValuesTable
            table.Build(Operation, NumberOfColumns, NumberOfRows)
            ' Every table gets the same start, step, title and direction, while a new hint set is
            ' made for each table below.
            table.SetCountingValues(CountFrom, CountBy, TableTitle, CountingDirection)
            Dim hintSet As New MySystem.Hints
            ' Hints are chosen over the whole cell count; for example, 12 columns by 5 rows gives
            ' 60 cells to choose from.
            hintSet.GetRandomCountingHints(NumberOfColumns * NumberOfRows, CountingHints)
            AddTable(table, hintSet)
        Next
    End Sub

    Protected Overrides Function CreateExercise(ByVal valuesTable As ValuesTable) As TableExercise
        ' Each exercise receives the ShowFirstLast and CountingDirection values that are current
        ' when it is created.
        Return New CountingTableExercise(valuesTable, ShowFirstLast, CountingDirection)
    End Function

    Public Overrides Function Clone() As Object
        ' The memberwise copy already holds the counting settings, which are values and a string;
        ' CloneTableDrill then finishes the copy.
        Return CloneTableDrill(CType(MemberwiseClone(), CountingTable))
    End Function
End Class
