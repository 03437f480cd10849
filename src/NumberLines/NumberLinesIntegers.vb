Imports VisualHint.SmartPropertyGrid
Imports System.ComponentModel
Imports ZallaLor.MathResourceStudio7.Enumerations
Imports ZallaLor.MathResourceStudio7.MyCollections
Imports System.Xml
Imports System.Xml.XPath

Namespace NumberLines
''' <summary>
''' Integer number lines: each line starts at a random value in the start range and steps by the
''' displayed point increment; the pupil places the unlabelled values asked for.
''' </summary>
Public Class NumberLinesIntegers
    Inherits NumberLinesActivity

    ''' <summary>
    ''' Bounds for the random start of each line. GenerateNewData orders them itself, so the minimum
    ''' may be set above the maximum.
    ''' </summary>
    <PropertyValidatorAttribute(GetType(PropertyValidatorMinMax), -1000, 1000), Browsable(True)>
    Public Property MinimumStartPoint As Integer = -10

    <PropertyValidatorAttribute(GetType(PropertyValidatorMinMax), -1000, 1000), Browsable(True)>
    Public Property MaximumStartPoint As Integer = 10

    ''' <summary>
    ''' Step between neighbouring displayed points. It is copied into every value set when data is
    ''' generated.
    ''' </summary>
    <PropertyValidatorAttribute(GetType(PropertyValidatorMinMax), 1, 5), Browsable(True)>
    Public Property DisplayedPointIncrement As Integer = 1

    ''' <summary>
    ''' Holds one value set per exercise, and CreateExercises pairs set i with exercise i. Shuffle
    ''' and Clone replace this list instead of reordering it in place.
    ''' </summary>
    Private m_valueSets As New TCollection(Of NumberLinesIntegersValueSet)

    Public ReadOnly Property ValueSets As TCollection(Of NumberLinesIntegersValueSet)
        Get
            Return m_valueSets
        End Get
    End Property

    Public Sub New()
        ElementName = "NumberLines.NumberLinesIntegers"
        Name = "Number Lines - Integers"
        Title.Text = Name
    End Sub

    ''' <summary>
    ''' The point settings go in a "Points" sub-category together with GetPointProperties. Line
    ''' settings are appended to the top category, and GetFinalProperties is called last.
    ''' </summary>
    Public Overrides Sub GetProperties(propGrid As VisualHint.SmartPropertyGrid.PropertyGrid)
        If propGrid Is Nothing Then Throw New ArgumentNullException("propGrid")
        Dim p0, p1, p2 As PropertyEnumerator
        p0 = GetInitialProperties(propGrid)
        p1 = propGrid.AppendSubCategory(p0, 1, "Points")

        p2 = propGrid.AppendProperty(p1, 1, "Minimum Start Point", Me, "MinimumStartPoint", "")
        p2.Property.Feel = propGrid.GetRegisteredFeel("editupdown")
        p2.Property.Comment = "Sets the lowest value a number line can start at. Valid values: -1000 - 1000."
        p2.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate

        p2 = propGrid.AppendProperty(p1, 1, "Maximum Start Point", Me, "MaximumStartPoint", "")
        p2.Property.Feel = propGrid.GetRegisteredFeel("editupdown")
        p2.Property.Comment = "Sets the highest value a number line can start at. Valid values: -1000 - 1000."
        p2.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate

        p2 = propGrid.AppendProperty(p1, 1, "Displayed Point Increment", Me, "DisplayedPointIncrement", "")
        p2.Property.Feel = propGrid.GetRegisteredFeel("editupdown")
        p2.Property.Comment = "Sets the number of units between displayed points. Valid values: 1 - 5."
        p2.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate

        GetPointProperties(propGrid, p1)
        GetLineProperties(propGrid, p0)
        GetFinalProperties(propGrid)
    End Sub

    ''' <summary>
    ''' Rebuilds the value sets from scratch: the duplicate count is reset, and each set gets the
    ''' current point settings, then a start point, then its points.
    ''' </summary>
    Public Overrides Sub GenerateNewData()
        m_valueSets.Clear()
        DuplicateCount = 0
        ' Swapped bounds still work: a minimum of 10 and a maximum of -10 give low -10 and high
        ' 10.
        Dim low As Integer = Math.Min(MinimumStartPoint, MaximumStartPoint)
        Dim high As Integer = Math.Max(MinimumStartPoint, MaximumStartPoint)
        For i As Integer = 0 To NumberOfExercises - 1
            Dim vs As New NumberLinesIntegersValueSet
            ' Each set is given these settings before CreatePoints, which is then called on the
            ' set alone.
            vs.NumberOfDisplayedPoints = NumberOfDisplayedPoints
            vs.NumberOfPlacementPoints = PlacementPointCount
            vs.DisplayedPointIncrement = DisplayedPointIncrement
            vs.DisplayedPointValues = DisplayedPointValues
            ' Up to 11 tries for a start not used yet; the last duplicate is kept and counted.
            For j As Integer = 0 To 10
                ' Random.Next excludes its upper bound, hence high + 1. With low -10 and high 10,
                ' the start can be any value from -10 to 10.
                vs.StartPoint = FormWorkspace.MyRandom.Next(low, high + 1)
                If Not IsDuplicate(vs.StartPoint) Then Exit For
                ' Counted only when the eleventh try is still a duplicate. An earlier duplicate
                ' just leads to another draw.
                If j = 10 Then DuplicateCount += 1
            Next
            ' Points are built only once the start point is final.
            vs.CreatePoints()
            m_valueSets.Add(vs)
        Next
        ' Assigned on every run, so it turns off again when a later generation has no duplicates.
        ShowDuplicates = DuplicateCount > 0
    End Sub

    ''' <summary>
    ''' Only start points are compared, and the Integer start widens to Long.
    ''' </summary>
    Private Function IsDuplicate(startPoint As Long) As Boolean
        For Each vs As NumberLinesIntegersValueSet In m_valueSets
            If vs.StartPoint = startPoint Then Return True
        Next
        Return False
    End Function

    ''' <summary>
    ''' After a file is read, each stored set rebuilds its points.
    ''' </summary>
    Protected Overrides Sub CreatePointsAfterOpen()
        For Each vs As NumberLinesIntegersValueSet In m_valueSets
            vs.CreatePointsAfterOpen()
        Next
    End Sub

    ''' <summary>
    ''' Exercise i is built on value set i and given index i, matching the set's position.
    ''' </summary>
    Public Overrides Sub CreateExercises()
        Items.Clear()
        For i As Integer = 0 To m_valueSets.Count - 1
            Dim e As New NumberLinesIntegersExercise(m_valueSets(i))
            e.ExerciseIndex = i
            Items.Add(e)
        Next
    End Sub

    ''' <summary>
    ''' Every exercise gets the line colour, width and font along with the shared appearance and
    ''' numbering formats.
    ''' </summary>
    Public Overrides Sub RefreshStructure()
        For Each e As NumberLinesIntegersExercise In Items
            e.RefreshStructureFormat(Appearance.MyFont, Appearance.MyColor, Appearance.MyKeyColor, ShowPlacementPoints, LineColor, LineWidth, LineFont, LineFontColor)
            e.RefreshExerciseNumber(Numbering.MyFont, Numbering.MyColor)
        Next
    End Sub

    Protected Overrides Sub SetupExercises(cellWidth As Integer)
        For Each e As NumberLinesIntegersExercise In Items
            e.Setup(cellWidth)
        Next
    End Sub

    ''' <summary>
    ''' order(i) names the old set that moves to position i. Exercises, structure and formats are
    ''' then rebuilt from the new order, so Items follows the shuffle.
    ''' </summary>
    Public Overrides Sub Shuffle()
        Dim order = MyMath.Utilities.GetScrambledIntegers(m_valueSets.Count)
        Dim sets As New TCollection(Of NumberLinesIntegersValueSet)
        For i As Integer = 0 To m_valueSets.Count - 1
            sets.Add(m_valueSets(order(i)))
        Next
        m_valueSets = sets
        CreateExercises()
        CreateStructure()
        RefreshStructure()
    End Sub

    Public Overrides Function WriteElement(writer As XmlWriter) As XmlWriter
        ' The shared writer receives a callback that writes one value set through its own
        ' WriteXml.
        Return WriteElementWith(writer, m_valueSets, Function(vs, w) CType(vs, NumberLinesIntegersValueSet).WriteXml(w))
    End Function

    Public Overrides Sub ReadElement(iterator As XPathNodeIterator)
        ' Cleared first, so reading into an existing activity replaces its sets instead of adding
        ' to them.
        m_valueSets.Clear()
        ReadElementWith(iterator, Sub(i)
                                      Dim vs As New NumberLinesIntegersValueSet
                                      vs.ReadXml(i)
                                      m_valueSets.Add(vs)
                                  End Sub)
    End Sub

    Public Overrides Function Clone() As Object
        ' MemberwiseClone leaves the copy pointing at this list. The list is swapped for a clone
        ' after the base Clone(copy) step, so the two activities do not share it.
        Dim copy As NumberLinesIntegers = CType(MemberwiseClone(), NumberLinesIntegers)
        copy = CType(Clone(copy), NumberLinesIntegers)
        copy.m_valueSets = CType(m_valueSets.Clone, TCollection(Of NumberLinesIntegersValueSet))
        Return copy
    End Function

End Class
End Namespace
