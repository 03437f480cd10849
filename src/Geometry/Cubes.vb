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
''' Count the unit cubes of a drawn box of cubes to find its volume. The difficulty sets the
''' largest width, depth and height (3, 5 or 7 cubes).
''' </summary>
Public Class Cubes
    Inherits ExerciseSet

    ''' <summary>
    ''' Holds one value set per exercise, and the exercises are rebuilt from it. Shuffle swaps in a
    ''' reordered collection rather than changing this one.
    ''' </summary>
    Private _valueSets As New TCollection(Of CubesValueSet)

    Public ReadOnly Property ValueSets As TCollection(Of CubesValueSet)
        Get
            Return _valueSets
        End Get
    End Property

    <Browsable(True), SmartPropertyGrid.PropertyValueDisplayedAs(New String() {"Level 1", "Level 2", "Level 3"})>
    Public Property Difficulty As CubesTaskDifficultyEnumeration = CubesTaskDifficultyEnumeration.Level1

    <Browsable(True), SmartPropertyGrid.PropertyValidator(GetType(SmartPropertyGrid.PropertyValidatorMinMax), 10, 60)>
    Public Property CubeSize As Integer = 30

    <Browsable(True)>
    Public Property UnitLabel As String = "cubic units"

    Public Sub New()
        ' ElementName becomes the name of the XML element that WriteElement writes.
        ElementName = "Geometry.Cubes"
        Name = "Volume Cubes"
        Instructions.Text = "Find the volume."
        Title.Text = Name
        HasAnswerBank = True
        Appearance.HasBackgroundGrid = False
    End Sub

    Public Overrides Sub GetProperties(propGrid As SmartPropertyGrid.PropertyGrid)
        If propGrid Is Nothing Then Throw New ArgumentNullException(NameOf(propGrid))
        Dim parent As SmartPropertyGrid.PropertyEnumerator = GetInitialProperties(propGrid)
        Dim prop As SmartPropertyGrid.PropertyEnumerator

        prop = propGrid.AppendProperty(parent, 3, "Difficulty", Me, "Difficulty", "")
        prop.Property.Feel = propGrid.GetRegisteredFeel("radiobutton")
        prop.Property.Value.Look = New SmartPropertyGrid.PropertyRadioButtonLook
        ' Gives one row per displayed value, so each of the three radio buttons gets its own line.
        prop.Property.HeightMultiplier = prop.Property.Value.GetDisplayedValues.Length
        prop.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate
        prop.Property.Comment = "Sets the largest size of the boxes of cubes."

        prop = propGrid.AppendProperty(parent, 5, "Cube Size", Me, "CubeSize", "")
        prop.Property.Feel = propGrid.GetRegisteredFeel("editupdown")
        prop.Property.Tag = PropertyTagEnumeration.Refresh
        prop.Property.Comment = "Sets the size of the cubes in 100ths of an inch. Valid values: 10 to 60."

        prop = propGrid.AppendProperty(parent, 1, "Unit Label", Me, "UnitLabel", "")
        prop.Property.Tag = PropertyTagEnumeration.Refresh
        prop.Property.Comment = "Sets the text after the volume in the answer key."

        GetFinalProperties(propGrid)
    End Sub

    Public Overrides Sub ExerciseSetGenerate()
        ' Order matters: new value sets come first, then exercises built from them, then each
        ' exercise's structure, and only then the base class.
        GenerateNewData()
        CreateExercises()
        CreateStructure()
        MyBase.ExerciseSetGenerate()
    End Sub

    Public Overrides Sub SetupAfterOpen(width As Integer)
        ' The value sets come from ReadElement, so nothing is generated here; the exercises are
        ' rebuilt and formatted from the stored sets.
        CreateExercises()
        CreateStructure()
        RefreshStructure()
        MyBase.SetupAfterOpen(width)
    End Sub

    Public Overrides Sub Refresh()
        ' The base refresh runs first, then the cube size, unit label, fonts and colours are
        ' pushed into every exercise.
        MyBase.Refresh()
        RefreshStructure()
    End Sub

    Public Overrides Sub ExerciseSetUpdate()
        RefreshStructure()
        MyBase.ExerciseSetUpdate()
    End Sub

    Public Overrides Sub GenerateNewData()
        ValueSets.Clear()
        DuplicateCount = 0
        ' Sets the largest side: an enum value of 0 gives 3, and each step up adds 2.
        Dim largest As Integer = 3 + 2 * CInt(Difficulty)
        For i As Integer = 0 To NumberOfExercises - 1
            Dim valueSet As CubesValueSet = Nothing
            ' Makes up to 51 tries (attempt 0 to 50) for a box whose width, depth and height
            ' differ from every box already kept. Next(1, largest + 1) yields 1 to largest
            ' inclusive, so with largest 3 only 27 boxes exist and a longer set must repeat.
            For attempt As Integer = 0 To 50
                valueSet = New CubesValueSet
                valueSet.StackDesign = MakeBox(FormWorkspace.MyRandom.Next(1, largest + 1), FormWorkspace.MyRandom.Next(1, largest + 1), FormWorkspace.MyRandom.Next(1, largest + 1))
                valueSet.CalculateSolution()
                If Not IsDuplicate(valueSet) Then Exit For
                ' After the last try the duplicate is kept anyway and counted, so the set still
                ' gets NumberOfExercises value sets.
                If attempt = 50 Then DuplicateCount += 1
            Next
            ValueSets.Add(valueSet)
        Next
        ' ShowDuplicates is only switched on here, never off.
        If DuplicateCount > 0 Then ShowDuplicates = True
    End Sub

    ''' <summary>A box of width x depth x height cubes: one layer per cube of height, the first on top, whose top face shows the grid of cube edges.</summary>
    Private Shared Function MakeBox(ByVal width As Integer, ByVal depth As Integer, ByVal height As Integer) As CubeStackDesign
        Dim design As New CubeStackDesign
        design.WidthInCubes = width
        design.DepthInCubes = depth
        design.HeightInCubes = height
        For layerIndex As Integer = 0 To height - 1
            Dim layer As New CubeLayerDesign
            layer.WidthInCubes = width
            layer.DepthInCubes = depth
            layer.IsTopLayer = (layerIndex = 0)
            If layer.IsTopLayer Then
                ' The top face gets width + 1 lines running the depth and depth + 1 lines running
                ' the width. A 3 by 2 top has 4 lines of length 2 and 3 of length 3. Indents stay
                ' 0, and the lower layers get no lines.
                For i As Integer = 0 To width
                    layer.TopDepthLines.Add(New TopCubeLine With {.LengthInCubes = depth})
                Next
                For i As Integer = 0 To depth
                    layer.TopWidthLines.Add(New TopCubeLine With {.LengthInCubes = width})
                Next
            End If
            design.Layers.Add(layer)
        Next
        Return design
    End Function

    Private Function IsDuplicate(ByVal valueSet As CubesValueSet) As Boolean
        For Each other As CubesValueSet In ValueSets
            ' Compares the three sizes position by position, so 2×3×4 and 3×2×4 both pass although
            ' their volumes match. The set being tested is not yet in ValueSets.
            If other.StackDesign.WidthInCubes = valueSet.StackDesign.WidthInCubes AndAlso other.StackDesign.DepthInCubes = valueSet.StackDesign.DepthInCubes AndAlso
               other.StackDesign.HeightInCubes = valueSet.StackDesign.HeightInCubes Then Return True
        Next
        Return False
    End Function

    Sub CreateExercises()
        Items.Clear()
        For i As Integer = 0 To ValueSets.Count - 1
            Dim exercise As New CubesExercise(ValueSets(i))
            ' ExerciseIndex records the exercise's position, which EditItem uses to find its
            ' answer bank entry.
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
        ' The typed loop variable throws if Items holds anything but a CubesExercise.
        ' CalculateDimensions runs after the format and number are set.
        For Each exercise As CubesExercise In Items
            exercise.RefreshStructureFormat(Appearance.MyFont, Appearance.MyColor, Appearance.MyKeyColor, CubeSize, UnitLabel)
            exercise.RefreshExerciseNumber(Numbering.MyFont, Numbering.MyColor)
            exercise.CalculateDimensions()
            exercise.SetAnswerLineOptions(Appearance.AnswerLines)
        Next
    End Sub
    Public Overrides Sub Shuffle()
        ' Each scrambled(i) picks the set for position i. The exercises are then rebuilt so that
        ' numbering and answers follow the new order.
        Dim scrambled As TCollection(Of Integer) = MyMath.Utilities.GetScrambledIntegers(ValueSets.Count)
        Dim shuffled As New TCollection(Of CubesValueSet)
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
        ' The layout is the General properties, then the base content, then a ValueSets element
        ' with one child per set, which is the layout ReadElement expects.
        writer.WriteStartElement(ElementName, "http://www.zallalor.com")
        writer = XmlUtilities.WriteProperties(writer, Me, "General")
        writer = MyBase.WriteElement(writer)
        writer.WriteStartElement("ValueSets", "http://www.zallalor.com")
        For Each valueSet As CubesValueSet In ValueSets
            writer = valueSet.WriteXml(writer)
        Next
        writer.WriteEndElement()
        writer.WriteEndElement()
        Return writer
    End Function

    Public Overrides Function WriteOptions(writer As XmlWriter) As XmlWriter
        If writer Is Nothing Then Throw New ArgumentNullException(NameOf(writer))
        ' Options carry the settings but no value sets.
        writer = XmlUtilities.WriteProperties(writer, Me, "General")
        Return MyBase.WriteOptions(writer)
    End Function

    Public Overrides Sub ReadElement(iterator As XPathNodeIterator)
        If iterator Is Nothing Then Return
        XmlUtilities.ReadProperties(iterator, Me, "General", False)
        MyBase.ReadElement(iterator)
        ' Takes the first ValueSets descendant and reads each of its child elements as one set,
        ' built from that element's own children. The sets are appended to whatever ValueSets
        ' already holds.
        Dim nodes As XPathNodeIterator = iterator.Current.SelectDescendants("ValueSets", "http://www.zallalor.com", True)
        nodes.MoveNext()
        nodes = nodes.Current.SelectChildren(XPathNodeType.Element)
        Do While nodes.MoveNext()
            Dim valueSet As New CubesValueSet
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
        Dim exercise As CubesExercise = TryCast(item, CubesExercise)
        ' Only a CubesExercise of item type Exercise can be edited. When Edit returns True, its
        ' answer bank entry, found by ExerciseIndex, gets the new solution text.
        If exercise IsNot Nothing AndAlso item.ItemType = ItemTypeEnumeration.Exercise AndAlso exercise.Edit() Then
            AnswerBank.ChangeAnswerBank(exercise.ExerciseIndex, exercise.AcquireStringSolution())
            Return True
        End If
        Return False
    End Function

    Public Overrides Function Clone() As Object
        ' The copy gets its own value set collection, so clearing or adding to it leaves the
        ' original's untouched. The base Clone(Object) overload then finishes the copy.
        Dim copy As Cubes = CType(MemberwiseClone(), Cubes)
        copy._valueSets = CType(ValueSets.Clone, TCollection(Of CubesValueSet))
        Return CType(Clone(copy), Cubes)
    End Function
End Class
End Namespace
