Imports System.ComponentModel
Imports System.Xml
Imports System.Xml.XPath
Imports ZallaLor.MathResourceStudio7.DocData
Imports ZallaLor.MathResourceStudio7.Enumerations
Imports ZallaLor.MathResourceStudio7.Items
Imports ZallaLor.MathResourceStudio7.MyCollections
Imports VisualHint

Namespace Geometry
''' <summary>
''' Shapes made of unit squares on a square grid: find the perimeter, the area or both. Each
''' shape grows from one square by adding squares next to it; squares it would leave enclosed
''' are added to it, so it has no holes.
''' </summary>
Public Class AreaShapes
    Inherits ExerciseSet

    ''' <summary>
    ''' The generated shapes, one per exercise in order. WriteElement saves them, and
    ''' CreateExercises rebuilds the exercises from them.
    ''' </summary>
    Private _valueSets As New TCollection(Of AreaShapesValueSet)

    Public ReadOnly Property ValueSets As TCollection(Of AreaShapesValueSet)
        Get
            Return _valueSets
        End Get
    End Property

    <Browsable(True), SmartPropertyGrid.PropertyValueDisplayedAs(New String() {"Perimeter", "Area", "Perimeter and area"})>
    Public Property Task As PerimeterAreaTaskEnumeration = PerimeterAreaTaskEnumeration.PerimeterArea

    ''' <summary>
    ''' Side length of the grid in squares. With 6 the grid holds 36 squares, which also caps the
    ''' area of any shape drawn.
    ''' </summary>
    <Browsable(True), SmartPropertyGrid.PropertyValidator(GetType(SmartPropertyGrid.PropertyValidatorMinMax), 3, 10)>
    Public Property GridSize As Integer = 6

    ''' <summary>
    ''' MinArea may be set above MaxArea; GenerateNewData then takes the larger of the two as the
    ''' upper bound.
    ''' </summary>
    <Browsable(True), SmartPropertyGrid.PropertyValidator(GetType(SmartPropertyGrid.PropertyValidatorMinMax), 2, 50)>
    Public Property MinArea As Integer = 4

    <Browsable(True), SmartPropertyGrid.PropertyValidator(GetType(SmartPropertyGrid.PropertyValidatorMinMax), 2, 50)>
    Public Property MaxArea As Integer = 12

    <Browsable(True), SmartPropertyGrid.PropertyValidator(GetType(SmartPropertyGrid.PropertyValidatorMinMax), 10, 60)>
    Public Property CellSize As Integer = 20

    ''' <summary>
    ''' May hold several units separated by "|"; SetTaskAndUnits gives each shape one of them at
    ''' random.
    ''' </summary>
    <Browsable(True)>
    <TypeConverter(GetType(ZallaLor.MathResourceStudio7.Properties.TypeConverters.ConverterGeneric))>
    <Editor(GetType(ZallaLor.MathResourceStudio7.Properties.Editors.EditorMeasurementUnits), GetType(System.Drawing.Design.UITypeEditor))>
    Public Property MeasurementUnits As String = "cm"

    <Browsable(True)>
    <Editor(GetType(ZallaLor.MathResourceStudio7.Properties.Editors.EditorColor), GetType(System.Drawing.Design.UITypeEditor))>
    <SmartPropertyGrid.ForceEditor>
    Public Property ShapeColor As Color = Color.LightSteelBlue

    Public Sub New()
        ElementName = "Geometry.AreaShapes"
        Name = "Area Shapes"
        Instructions.Text = "Find the perimeter and area."
        Title.Text = Name
        HasAnswerBank = True
        Appearance.HasBackgroundGrid = False
    End Sub

    Public Overrides Sub GetProperties(propGrid As SmartPropertyGrid.PropertyGrid)
        If propGrid Is Nothing Then Throw New ArgumentNullException(NameOf(propGrid))
        Dim parent As SmartPropertyGrid.PropertyEnumerator = GetInitialProperties(propGrid)
        Dim prop As SmartPropertyGrid.PropertyEnumerator

        ' HeightMultiplier is the number of displayed values, three here, so every radio button is
        ' shown.
        prop = propGrid.AppendProperty(parent, 3, "Task", Me, "Task", "")
        prop.Property.Feel = propGrid.GetRegisteredFeel("radiobutton")
        prop.Property.Value.Look = New SmartPropertyGrid.PropertyRadioButtonLook
        prop.Property.HeightMultiplier = prop.Property.Value.GetDisplayedValues.Length
        prop.Property.Tag = PropertyTagEnumeration.ExerciseSetUpdate
        prop.Property.Comment = "Sets the specific task for this activity."

        ' Grid size and both area bounds are read by GenerateNewData and carry the generate tag.
        ' Task and units feed SetTaskAndUnits and carry the update tag. Square size and colour
        ' reach only RefreshStructure and carry the refresh tag.
        prop = propGrid.AppendProperty(parent, 5, "Grid Size", Me, "GridSize", "")
        prop.Property.Feel = propGrid.GetRegisteredFeel("editupdown")
        prop.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate
        prop.Property.Comment = "Sets the number of squares on each side of the grid. Valid values: 3 to 10."

        prop = propGrid.AppendProperty(parent, 5, "Minimum Area", Me, "MinArea", "")
        prop.Property.Feel = propGrid.GetRegisteredFeel("editupdown")
        prop.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate
        prop.Property.Comment = "Sets the smallest number of squares in a shape. Valid values: 2 to 50."

        prop = propGrid.AppendProperty(parent, 5, "Maximum Area", Me, "MaxArea", "")
        prop.Property.Feel = propGrid.GetRegisteredFeel("editupdown")
        prop.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate
        prop.Property.Comment = "Sets the largest number of squares in a shape. Valid values: 2 to 50."

        prop = propGrid.AppendProperty(parent, 1, "Measurement Units", Me, "MeasurementUnits", "")
        prop.Property.Tag = PropertyTagEnumeration.ExerciseSetUpdate
        prop.Property.Comment = "Sets the units of measurement."

        prop = propGrid.AppendProperty(parent, 5, "Square Size", Me, "CellSize", "")
        prop.Property.Feel = propGrid.GetRegisteredFeel("editupdown")
        prop.Property.Tag = PropertyTagEnumeration.Refresh
        prop.Property.Comment = "Sets the size of the squares in 100ths of an inch. Valid values: 10 to 60."

        prop = propGrid.AppendProperty(parent, 1, "Shape Color", Me, "ShapeColor", "")
        prop.Property.Tag = PropertyTagEnumeration.Refresh
        prop.Property.Comment = "Sets the colour of the shapes."

        GetFinalProperties(propGrid)
    End Sub

    Public Overrides Sub ExerciseSetGenerate()
        GenerateNewData()
        ' Shapes come first, then each value set gets its task and unit, before exercises are
        ' built from the value sets.
        SetTaskAndUnits()
        CreateExercises()
        CreateStructure()
        MyBase.ExerciseSetGenerate()
    End Sub

    Public Overrides Sub SetupAfterOpen(width As Integer)
        ' The value sets loaded by ReadElement are kept; only the exercises and their layout are
        ' rebuilt.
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
        ' The shapes stay, but the task is set again and each shape's unit is drawn again, so with
        ' several units listed a shape's unit can change. The exercises are reformatted, not
        ' rebuilt.
        SetTaskAndUnits()
        RefreshStructure()
        MyBase.ExerciseSetUpdate()
    End Sub

    Public Overrides Sub GenerateNewData()
        ValueSets.Clear()
        DuplicateCount = 0
        Dim cells As Integer = GridSize * GridSize
        ' The upper bound is the larger of MinArea and MaxArea, capped at the grid's square count:
        ' GridSize 3, MinArea 4 and MaxArea 12 give high 9. The low bound is then kept at or below
        ' high.
        Dim high As Integer = Math.Min(Math.Max(MinArea, MaxArea), cells)
        Dim low As Integer = Math.Min(MyMath.Utilities.CheckMinValue(MinArea, high), high)
        For i As Integer = 0 To NumberOfExercises - 1
            Dim valueSet As AreaShapesValueSet = Nothing
            ' Up to 51 draws are made per exercise. If every draw repeats an earlier shape, the
            ' last one is kept and counted, and ShowDuplicates is raised afterwards.
            For attempt As Integer = 0 To 50
                ' Random.Next excludes its upper bound, hence high + 1, so a shape of exactly high
                ' squares can be drawn.
                valueSet = MakeShape(FormWorkspace.MyRandom.Next(low, high + 1))
                If Not IsDuplicate(valueSet) Then Exit For
                If attempt = 50 Then DuplicateCount += 1
            Next
            ValueSets.Add(valueSet)
        Next
        If DuplicateCount > 0 Then ShowDuplicates = True
    End Sub

    ''' <summary>Grows a shape of size squares, fills its holes and counts its area and perimeter.</summary>
    Private Function MakeShape(ByVal size As Integer) As AreaShapesValueSet
        ' Squares are numbered row by row, index = row * n + column; with n of 6, index 14 is row
        ' 2, column 2.
        Dim n As Integer = GridSize
        Dim inShape(n * n - 1) As Boolean
        Dim count As Integer = 1
        inShape(FormWorkspace.MyRandom.Next(n * n)) = True
        ' Random squares are drawn until size are in. A draw counts only if the square is empty
        ' and shares a side with the shape, which keeps the shape joined edge to edge.
        ' GenerateNewData keeps size at or below n * n, so a free neighbour remains until the grid
        ' is full.
        Do While count < size
            Dim index As Integer = FormWorkspace.MyRandom.Next(n * n)
            If inShape(index) Then Continue Do
            Dim r As Integer = index \ n, c As Integer = index Mod n
            If (r > 0 AndAlso inShape(index - n)) OrElse (r < n - 1 AndAlso inShape(index + n)) OrElse
               (c > 0 AndAlso inShape(index - 1)) OrElse (c < n - 1 AndAlso inShape(index + 1)) Then
                inShape(index) = True
                count += 1
            End If
        Loop
        ' Squares outside the shape that cannot reach the grid's edge are holes: fill them.
        Dim outside(n * n - 1) As Boolean
        ' Breadth-first flood fill: every empty border square is outside, and so is every empty
        ' square reachable from one through other empty squares.
        Dim queue As New Queue(Of Integer)
        For index As Integer = 0 To n * n - 1
            Dim r As Integer = index \ n, c As Integer = index Mod n
            If Not inShape(index) AndAlso (r = 0 OrElse c = 0 OrElse r = n - 1 OrElse c = n - 1) Then
                outside(index) = True
                queue.Enqueue(index)
            End If
        Next
        Do While queue.Count > 0
            Dim index As Integer = queue.Dequeue()
            Dim r As Integer = index \ n, c As Integer = index Mod n
            ' -1 marks a side that leaves the grid, and the check below skips it.
            For Each neighbour As Integer In New Integer() {If(r > 0, index - n, -1), If(r < n - 1, index + n, -1), If(c > 0, index - 1, -1), If(c < n - 1, index + 1, -1)}
                If neighbour >= 0 AndAlso Not inShape(neighbour) AndAlso Not outside(neighbour) Then
                    outside(neighbour) = True
                    queue.Enqueue(neighbour)
                End If
            Next
        Loop
        ' Every square not marked outside is listed: the grown shape plus any filled holes. The
        ' final square count can therefore exceed size.
        Dim visible As New List(Of String)
        Dim perimeter As Integer = 0
        ' Each side of a listed square that lies on the grid border or touches an outside square
        ' adds one unit; a 1 by 2 piece away from the border gives 3 + 3 = 6.
        For index As Integer = 0 To n * n - 1
            If outside(index) Then Continue For
            visible.Add(index.ToString(Globalization.CultureInfo.InvariantCulture))
            Dim r As Integer = index \ n, c As Integer = index Mod n
            If r = 0 OrElse outside(index - n) Then perimeter += 1
            If r = n - 1 OrElse outside(index + n) Then perimeter += 1
            If c = 0 OrElse outside(index - 1) Then perimeter += 1
            If c = n - 1 OrElse outside(index + 1) Then perimeter += 1
        Next
        Dim valueSet As New AreaShapesValueSet
        valueSet.AreaSize = n
        ' VisibleCells is the square indexes joined by "|", such as "7|8", and IsDuplicate
        ' compares this string.
        valueSet.VisibleCells = String.Join("|", visible.ToArray())
        valueSet.EnclosedCells = String.Empty
        valueSet.Perimeter = perimeter
        valueSet.CalculateArea()
        Return valueSet
    End Function

    Private Function IsDuplicate(ByVal valueSet As AreaShapesValueSet) As Boolean
        For Each other As AreaShapesValueSet In ValueSets
            ' Only identical positions match, so the same shape shifted by one square counts as a
            ' new one.
            If other.VisibleCells = valueSet.VisibleCells Then Return True
        Next
        Return False
    End Function

    Private Sub SetTaskAndUnits()
        ' With the default "cm" the split gives a single entry, so every shape gets "cm".
        Dim units() As String = MeasurementUnits.Split("|"c)
        For Each valueSet As AreaShapesValueSet In ValueSets
            valueSet.Task = Task
            valueSet.MeasurementUnit = units(FormWorkspace.MyRandom.Next(units.Length))
        Next
    End Sub

    Sub CreateExercises()
        Items.Clear()
        For i As Integer = 0 To ValueSets.Count - 1
            Dim exercise As New AreaShapesExercise(ValueSets(i))
            ' ExerciseIndex ties each exercise to its value set's position, which EditItem uses to
            ' pick the answer bank entry.
            exercise.ExerciseIndex = i
            Items.Add(exercise)
        Next
    End Sub

    Sub CreateStructure()
        For Each exercise As Exercise In Items
            exercise.CreateStructure()
        Next
    End Sub

    Sub RefreshStructure()
        For Each exercise As AreaShapesExercise In Items
            ' Each exercise is formatted with the cell size and colours, then measured, then given
            ' the answer-line options.
            exercise.RefreshStructureFormat(Appearance.MyFont, ShapeColor, Appearance.MyColor, Appearance.MyKeyColor, CellSize)
            exercise.RefreshExerciseNumber(Numbering.MyFont, Numbering.MyColor)
            exercise.CalculateDimensions()
            exercise.SetAnswerLineOptions(Appearance.AnswerLines)
        Next
    End Sub

    Public Overrides Sub Shuffle()
        ' A new collection is filled in scrambled order and swapped in. The exercises are then
        ' rebuilt so their indexes follow the new order, and the new exercises get their
        ' formatting.
        Dim scrambled As TCollection(Of Integer) = MyMath.Utilities.GetScrambledIntegers(ValueSets.Count)
        Dim shuffled As New TCollection(Of AreaShapesValueSet)
        For i As Integer = 0 To ValueSets.Count - 1
            shuffled.Add(ValueSets(scrambled(i)))
        Next
        _valueSets = shuffled
        CreateExercises()
        CreateStructure()
        RefreshStructure()
    End Sub

    Public Overrides Function WriteElement(writer As XmlWriter) As XmlWriter
        If writer Is Nothing Then Throw New ArgumentNullException(NameOf(writer))
        writer.WriteStartElement(ElementName, "http://www.zallalor.com")
        ' Layout: general properties, then base data, then a ValueSets element holding each value
        ' set's XML in exercise order; ReadElement expects this layout.
        writer = XmlUtilities.WriteProperties(writer, Me, "General")
        writer = MyBase.WriteElement(writer)
        writer.WriteStartElement("ValueSets", "http://www.zallalor.com")
        For Each valueSet As AreaShapesValueSet In ValueSets
            writer = valueSet.WriteXml(writer)
        Next
        writer.WriteEndElement()
        writer.WriteEndElement()
        Return writer
    End Function

    Public Overrides Function WriteOptions(writer As XmlWriter) As XmlWriter
        If writer Is Nothing Then Throw New ArgumentNullException(NameOf(writer))
        writer = XmlUtilities.WriteProperties(writer, Me, "General")
        Return MyBase.WriteOptions(writer)
    End Function

    Public Overrides Sub ReadElement(iterator As XPathNodeIterator)
        If iterator Is Nothing Then Return
        XmlUtilities.ReadProperties(iterator, Me, "General", False)
        MyBase.ReadElement(iterator)
        ' The ValueSets element is looked up among the descendants; each child element of it is
        ' one value set, whose own child elements are handed to ReadXml.
        Dim nodes As XPathNodeIterator = iterator.Current.SelectDescendants("ValueSets", "http://www.zallalor.com", True)
        nodes.MoveNext()
        nodes = nodes.Current.SelectChildren(XPathNodeType.Element)
        Do While nodes.MoveNext()
            Dim valueSet As New AreaShapesValueSet
            valueSet.ReadXml(nodes.Current.SelectChildren(XPathNodeType.Element))
            ValueSets.Add(valueSet)
        Loop
    End Sub

    Public Overrides Sub ReadOptions(iterator As XPathNodeIterator)
        If iterator Is Nothing Then Return
        XmlUtilities.ReadProperties(iterator, Me, "General", False)
        MyBase.ReadOptions(iterator)
    End Sub

    Public Overrides Function EditItem(item As Item) As Boolean
        Dim exercise As AreaShapesExercise = TryCast(item, AreaShapesExercise)
        ' Only exercise items are edited. After a successful edit, the answer bank entry at the
        ' exercise's index is replaced with its new solution text.
        If exercise IsNot Nothing AndAlso item.ItemType = ItemTypeEnumeration.Exercise AndAlso exercise.Edit() Then
            AnswerBank.ChangeAnswerBank(exercise.ExerciseIndex, exercise.AcquireStringSolution())
            Return True
        End If
        Return False
    End Function

    Public Overrides Function Clone() As Object
        Dim copy As AreaShapes = CType(MemberwiseClone(), AreaShapes)
        ' After MemberwiseClone the copy's field still refers to this set's collection, so it is
        ' given the result of ValueSets.Clone before the base Clone completes the copy.
        copy._valueSets = CType(ValueSets.Clone, TCollection(Of AreaShapesValueSet))
        Return CType(Clone(copy), AreaShapes)
    End Function
End Class
End Namespace
