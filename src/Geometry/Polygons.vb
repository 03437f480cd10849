' Defines a polygon-naming exercise set. A catalog of shapes, each marked active or not, is the
' pool from which one value set per exercise is drawn at random. Each value set then becomes a
' PolygonsExercise that draws the shape and holds the answer. Generation runs new data, solutions,
' exercises and structure in that order, while reopening a saved set skips new data and rebuilds
' from the stored value sets. Each exercise keeps a reference to the same value set object held in
' ValueSets, so recomputing solutions after a task change reaches the exercises without rebuilding
' them. The shape catalog and value sets are saved to and restored from XML.
Imports System.Xml
Imports System.Xml.XPath
Imports ZallaLor.MathResourceStudio7.Components
Imports ZallaLor.MathResourceStudio7.DocData
Imports ZallaLor.MathResourceStudio7.Enumerations
Imports ZallaLor.MathResourceStudio7.Items
Imports ZallaLor.MathResourceStudio7.MyCollections
Imports ZallaLor.MathResourceStudio7.MyMath
Imports ZallaLor.MathResourceStudio7.Properties.Common
Imports ZallaLor.MathResourceStudio7.Properties.Text
Imports VisualHint.SmartPropertyGrid

Namespace Geometry
Public Class Polygons
    Inherits ExerciseSet

#Region "Fields"

    ''' <summary>
    ''' One value set per exercise, kept in the same order as Items; Shuffle reorders both lists
    ''' with one permutation and expects them to be the same length.
    ''' </summary>
    Private _valueSets As New TCollection(Of PolygonsValueSet)
    Private _task As PolygonsTaskEnumeration = PolygonsTaskEnumeration.Identify
    Private _selectPolygonItems As String = String.Empty
    ''' <summary>
    ''' Catalog of shapes to draw from. It is filled with defaults only when empty, so a list read
    ''' from a file or changed by the user is kept. EditElement1 addresses it by check-list row
    ''' index.
    ''' </summary>
    Private _polygonItems As New TCollection(Of PolygonItem)
    ''' <summary>
    ''' Edge length of the square box each polygon is drawn in; the grid validator keeps it between
    ''' 50 and 500.
    ''' </summary>
    Private _polygonSize As Integer = 160

#End Region

#Region "Properties"

    Public ReadOnly Property ValueSets() As TCollection(Of PolygonsValueSet)
        Get
            Return _valueSets
        End Get
    End Property
    
    <System.ComponentModel.Browsable(True)>
    <PropertyValueDisplayedAs("Identify", "Identify, Sides, Vertices")>
    Public Property Task As PolygonsTaskEnumeration
        Get
            Return _task
        End Get
        Set(value As PolygonsTaskEnumeration)
            _task = value
        End Set
    End Property
    
    <System.ComponentModel.TypeConverter(GetType(Properties.TypeConverters.ConverterGeneric))>
    Public Property SelectPolygonItems As String
        Get
            Return _selectPolygonItems
        End Get
        Set(Value As String)
            ' Whatever is assigned, the stored text stays empty. The grid row only carries an edit
            ' button, and the shape choices themselves live in PolygonItems.
            Value = String.Empty
            _selectPolygonItems = Value
        End Set
    End Property
    
    Public ReadOnly Property PolygonItems() As TCollection(Of PolygonItem)
        Get
            Return _polygonItems
        End Get
    End Property
    
    <System.ComponentModel.Browsable(True)>
    <PropertyValidator(GetType(PropertyValidatorMinMax), 50, 500)>
    Public Property PolygonSize As Integer
        Get
            Return _polygonSize
        End Get
        Set(value As Integer)
            _polygonSize = value
        End Set
    End Property

#End Region

#Region "Overrides"

    Public Overrides Sub GetProperties(propGrid As PropertyGrid)

        If propGrid Is Nothing Then Throw New ArgumentNullException(NameOf(propGrid))

        Dim e As PropertyEnumerator = Nothing
        Dim pe As PropertyEnumerator = Nothing

        e = Me.GetInitialProperties(propGrid)

        'Task:    
        pe = propGrid.AppendProperty(e, 3, "Task", Me, "Task", "")
        pe.Property.Feel = propGrid.GetRegisteredFeel("radiobutton")
        pe.Property.Value.Look = New PropertyRadioButtonLook
        ' The row height follows the number of displayed choices so that every radio button gets
        ' its own line.
        pe.Property.HeightMultiplier = pe.Property.Value.GetDisplayedValues().Length
        pe.Property.Comment = "Sets the task for this activity."
        ' Tagged ExerciseSetUpdate, so changing the task recomputes answer text without picking
        ' new shapes.
        pe.Property.Tag = PropertyTagEnumeration.ExerciseSetUpdate

        pe = propGrid.AppendProperty(e, PropertyIdEnumeration.ButtonEditElement1, "Polygons", Me, "SelectPolygonItems", "")
        pe.Property.Feel = propGrid.GetRegisteredFeel("editbutton")
        pe.Property.ImageIndex = 0
        ' Changing the active shapes needs a full regeneration, because the random picks come from
        ' the active set.
        pe.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate
        pe.Property.Comment = "Selects the active polygons."

        pe = propGrid.AppendProperty(e, 5, "Polygon Size", Me, "PolygonSize", "")
        pe.Property.Feel = propGrid.GetRegisteredFeel("editupdown")
        ' Size only affects layout, so a Refresh, which reruns RefreshStructure, is enough.
        pe.Property.Tag = PropertyTagEnumeration.Refresh
        pe.Property.Comment = "Sets the size of the polygon in 100ths of an inch (25 = 1/4 inch, 40 = 1 cm). Valid range is 50 to 500."

        Me.GetFinalProperties(propGrid)

    End Sub
    
    Sub New()

        Me.ElementName = "Geometry.Polygons"
        Me.Name = "Polygons"
        Me.Instructions.Text = "Identify the polygons."
        Me.Title.Text = Me.Name
        ' Exercises feed an answer bank; EditItem replaces entries in it by exercise index.
        Me.HasAnswerBank = True
        Me.Appearance.HasBackgroundGrid = False

    End Sub
    
    ''' <summary>
    ''' Order matters: solutions need value sets, exercises are built from value sets and read their
    ''' solutions, and structure needs the exercises to exist. If GenerateNewData exits early
    ''' because no shape is active, the previous value sets are rebuilt as they were.
    ''' </summary>
    Public Overrides Sub ExerciseSetGenerate()
        Me.GenerateNewData()
        Me.SetSolutions()
        Me.CreateExercises()
        Me.CreateStructure()
        MyBase.ExerciseSetGenerate()
    End Sub
    
    ''' <summary>
    ''' Value sets already came from ReadElement, so no new data is drawn. Solutions are not stored
    ''' in the file and are recomputed here before exercises are rebuilt and laid out.
    ''' </summary>
    Public Overrides Sub SetupAfterOpen(width As Integer)
        Me.SetSolutions()
        Me.CreateExercises()
        Me.CreateStructure()
        Me.RefreshStructure()
        MyBase.SetupAfterOpen(width)
    End Sub

    Public Overrides Sub Refresh()
        MyBase.Refresh()
        Me.RefreshStructure()
    End Sub

    ''' <summary>
    ''' Only the answer text depends on the task. Exercises share these value set objects, so they
    ''' pick up the new solutions on their next format pass.
    ''' </summary>
    Public Overrides Sub ExerciseSetUpdate()
        Me.SetSolutions()
        MyBase.ExerciseSetUpdate()
    End Sub
    
    ''' <summary>
    ''' Builds 22 default shapes in a fixed order. Twelve are set active here; the rest keep
    ''' whatever Active value a new PolygonItem starts with.
    ''' </summary>
    Private Sub LoadPolygonItems()

        Me.PolygonItems.Clear()

        Dim pi As PolygonItem

        pi = New PolygonItem
        pi.Name = "Equilateral Triangle"
        pi.Active = True
        pi.Sides = 3
        Me.PolygonItems.Add(pi)

        pi = New PolygonItem
        pi.Name = "Isosceles Triangle"
        pi.Active = True
        pi.Sides = 3
        Me.PolygonItems.Add(pi)

        pi = New PolygonItem
        pi.Name = "Right Triangle"
        pi.Active = True
        pi.Sides = 3
        Me.PolygonItems.Add(pi)

        pi = New PolygonItem
        pi.Name = "Scalene Triangle"
        pi.Active = True
        pi.Sides = 3
        Me.PolygonItems.Add(pi)

        pi = New PolygonItem
        pi.Name = "Square"
        pi.Active = True
        pi.Sides = 4
        Me.PolygonItems.Add(pi)

        pi = New PolygonItem
        pi.Name = "Rectangle"
        pi.Active = True
        pi.Sides = 4
        Me.PolygonItems.Add(pi)

        pi = New PolygonItem
        pi.Name = "Trapezoid"
        pi.Active = True
        pi.Sides = 4
        Me.PolygonItems.Add(pi)

        pi = New PolygonItem
        pi.Name = "Parallelogram"
        pi.Active = True
        pi.Sides = 4
        Me.PolygonItems.Add(pi)

        pi = New PolygonItem
        pi.Name = "Rhombus"
        pi.Active = True
        pi.Sides = 4
        Me.PolygonItems.Add(pi)

        pi = New PolygonItem
        pi.Name = "Irregular Quadrilateral"
        pi.Sides = 4
        Me.PolygonItems.Add(pi)

        pi = New PolygonItem
        pi.Name = "Regular Pentagon"
        pi.Active = True
        pi.Sides = 5
        Me.PolygonItems.Add(pi)

        pi = New PolygonItem
        pi.Name = "Irregular Pentagon"
        pi.Sides = 5
        Me.PolygonItems.Add(pi)

        pi = New PolygonItem
        pi.Name = "Regular Hexagon"
        pi.Active = True
        pi.Sides = 6
        Me.PolygonItems.Add(pi)

        pi = New PolygonItem
        pi.Name = "Irregular Hexagon"
        pi.Sides = 6
        Me.PolygonItems.Add(pi)

        pi = New PolygonItem
        pi.Name = "Regular Heptagon"
        pi.Sides = 7
        Me.PolygonItems.Add(pi)

        pi = New PolygonItem
        pi.Name = "Irregular Heptagon"
        pi.Sides = 7
        Me.PolygonItems.Add(pi)

        pi = New PolygonItem
        pi.Name = "Regular Octagon"
        pi.Active = True
        pi.Sides = 8
        Me.PolygonItems.Add(pi)

        pi = New PolygonItem
        pi.Name = "Irregular Octagon"
        pi.Sides = 8
        Me.PolygonItems.Add(pi)

        pi = New PolygonItem
        pi.Name = "Regular Nonagon"
        pi.Sides = 9
        Me.PolygonItems.Add(pi)

        pi = New PolygonItem
        pi.Name = "Irregular Nonagon"
        pi.Sides = 9
        Me.PolygonItems.Add(pi)

        pi = New PolygonItem
        pi.Name = "Regular Decagon"
        pi.Sides = 10
        Me.PolygonItems.Add(pi)

        pi = New PolygonItem
        pi.Name = "Irregular Decagon"
        pi.Sides = 10
        Me.PolygonItems.Add(pi)

    End Sub
    
    Public Overrides Sub GenerateNewData()

        ' Lazy default catalog: a list restored from a file or edited in the selector is never
        ' overwritten here.
        If Me.PolygonItems.Count = 0 Then
            Me.LoadPolygonItems()
        End If

        Dim valueSet As PolygonsValueSet

        Dim duplicateCheck As Integer
        Dim loc As Integer
        Dim i As Integer

        Dim activeSet As New TCollection(Of PolygonItem)
        Dim pi As PolygonItem

        ' Active shapes are cloned so the picks below never touch the catalog entries; a clone of
        ' another type is skipped without notice.
        For Each pi In Me.PolygonItems
            If pi.Active Then
                Try
                    Dim clone As PolygonItem = CType(pi.Clone, PolygonItem)
                    activeSet.Add(clone)
                Catch ex As InvalidCastException
                End Try
            End If
        Next

        ' With nothing active, the existing value sets and duplicate count are left untouched.
        If activeSet.Count = 0 Then Exit Sub

        Me.ValueSets.Clear()

        Me.DuplicateCount = 0

        For i = 0 To Me.NumberOfExercises - 1

            ' Up to 1001 draws per exercise. A pick is taken at once if its name is not yet used,
            ' and on the last draw a repeat is accepted and counted. Example: 12 active shapes and
            ' 20 exercises give 12 distinct shapes, then each of the remaining 8 exhausts its
            ' draws, so DuplicateCount ends at 8.
            For duplicateCheck = 0 To 1000

                valueSet = New PolygonsValueSet

                ' The upper bound of Random.Next is exclusive, giving an index from 0 to Count -
                ' 1.
                loc = My.Forms.FormWorkspace.MyRandom.Next(0, activeSet.Count)

                valueSet.Name = activeSet(loc).Name
                valueSet.Sides = activeSet(loc).Sides

                If Not Me.IsDuplicate(valueSet) Then
                    Me.ValueSets.Add(valueSet)
                    Exit For
                Else
                    If duplicateCheck = 1000 Then
                        Me.ValueSets.Add(valueSet)
                        Me.DuplicateCount += 1
                    End If
                End If

            Next duplicateCheck
        Next i

        ' ShowDuplicates is only switched on here, never off.
        If Me.DuplicateCount > 0 Then
            Me.ShowDuplicates = True
        End If

    End Sub
    
    ''' <summary>
    ''' Linear scan over the value sets chosen so far; equality is by shape name only (see
    ''' PolygonsValueSet.IsEqual).
    ''' </summary>
    Private Function IsDuplicate(valueSet As PolygonsValueSet) As Boolean

        Dim i As Integer

        For i = 0 To Me.ValueSets.Count - 1
            If Me.ValueSets(i).IsEqual(valueSet) Then
                Return True
            End If
        Next i

        Return False

    End Function
    
    ''' <summary>
    ''' Applies the current Task to every value set; exercises read Solution later in
    ''' RefreshStructureFormat and AcquireStringSolution.
    ''' </summary>
    Private Sub SetSolutions()

        For Each VS As PolygonsValueSet In Me.ValueSets
            VS.CalculateSolution(Me.Task)
        Next

    End Sub
    
    ''' <summary>
    ''' ExerciseIndex is the value set's position at build time and serves as the answer bank key in
    ''' EditItem.
    ''' </summary>
    Public Sub CreateExercises()

        Dim i As Integer

        Dim e As PolygonsExercise

        Me.Items.Clear()

        For i = 0 To Me.ValueSets.Count - 1
            e = New PolygonsExercise(Me.ValueSets(i))
            e.ExerciseIndex = i
            Me.Items.Add(e)
        Next i

    End Sub
    
    Public Sub CreateStructure()

        For Each e As Exercise In Me.Items
            e.CreateStructure()
        Next

    End Sub
    
    Public Sub RefreshStructure()

        ' The loop cast expects every item to be a PolygonsExercise. Formatting runs first because
        ' it measures the answer label, which CalculateDimensions and SetAnswerLines then read.
        For Each e As PolygonsExercise In Me.Items
            e.RefreshStructureFormat(Me.Appearance.MyFont, Me.Appearance.MyColor, Me.Appearance.MyKeyColor, Me.PolygonSize)
            e.RefreshExerciseNumber(Me.Numbering.MyFont, Me.Numbering.MyColor)
            e.CalculateDimensions()
        Next

        Me.SetAnswerLines()
    End Sub
    
    ''' <summary>
    ''' Two passes: find the widest answer label, then give every exercise that width for its answer
    ''' line so all lines match. Example: label widths 80, 120 and 95 give 120 to all three.
    ''' </summary>
    Public Sub SetAnswerLines()

        Dim e As Exercise
        Dim answerLabelMaxWidth As Integer
        Dim width As Integer

        For Each e In Me.Items
            width = e.AcquireAnswerLabelWidth()
            If width > answerLabelMaxWidth Then
                answerLabelMaxWidth = width
            End If
        Next

        For Each e In Me.Items
            e.AnswerLineWidth = answerLabelMaxWidth
            e.SetAnswerLineOptions(Me.Appearance.AnswerLines)
        Next

    End Sub
    
    Public Overrides Sub Shuffle()

        Dim valueSetCopy As New TCollection(Of PolygonsValueSet)
        Dim itemCopy As New ItemCollection

        ' One permutation drives both lists, so ValueSets(i) stays paired with Items(i). Example:
        ' scrambled indexes 2, 0, 1 put the third value set and the third exercise first.
        Dim scrambledIndexes As TCollection(Of Integer) = MyMath.Utilities.GetScrambledIntegers(Me.ValueSets.Count)

        Dim i As Integer

        For i = 0 To Me.ValueSets.Count - 1
            valueSetCopy.Add(Me.ValueSets(scrambledIndexes(i)))
            itemCopy.Add(Me.Items(scrambledIndexes(i)))
        Next i

        ' The existing collections are emptied and refilled in place rather than being replaced.
        Me.ValueSets.Clear()
        Me.Items.Clear()

        For Each valueSet As PolygonsValueSet In valueSetCopy
            Me.ValueSets.Add(valueSet)
        Next
        For Each item As Exercise In itemCopy
            Me.Items.Add(item)
        Next

    End Sub

#End Region

#Region "XML"

    Public Overrides Function WriteElement(writer As XmlWriter) As XmlWriter

        If writer Is Nothing Then Throw New ArgumentNullException(NameOf(writer))

        ' Layout: general properties, base content, then a Polygons list of shape entries and a
        ' ValueSets list. ReadElement finds both lists by name.
        writer.WriteStartElement(Me.ElementName, "http://www.zallalor.com")

        writer = XmlUtilities.WriteProperties(writer, Me, "General")

        writer = MyBase.WriteElement(writer)

        'Polygons
        writer.WriteStartElement("Polygons", "http://www.zallalor.com")

        For Each pi As PolygonItem In Me.PolygonItems
            writer = pi.WriteXml(writer)
        Next

        writer.WriteEndElement()

        'ValueSets
        writer.WriteStartElement("ValueSets", "http://www.zallalor.com")

        For Each valueSet As PolygonsValueSet In Me.ValueSets
            writer = valueSet.WriteXml(writer)
        Next

        writer.WriteEndElement()

        writer.WriteEndElement()

        Return writer

    End Function

    ''' <summary>
    ''' Writes the same settings and shape catalog as WriteElement, but no value sets and no
    ''' enclosing element of its own.
    ''' </summary>
    Public Overrides Function WriteOptions(writer As XmlWriter) As XmlWriter

        If writer Is Nothing Then Throw New ArgumentNullException(NameOf(writer))

        writer = XmlUtilities.WriteProperties(writer, Me, "General")

        writer = MyBase.WriteOptions(writer)

        'Polygons
        writer.WriteStartElement("Polygons", "http://www.zallalor.com")

        For Each pi As PolygonItem In Me.PolygonItems
            writer = pi.WriteXml(writer)
        Next

        writer.WriteEndElement()

        Return writer

    End Function

    Public Overrides Sub ReadElement(iterator As XPathNodeIterator)

        If iterator Is Nothing Then Exit Sub

        XmlUtilities.ReadProperties(iterator, Me, "General", False)

        MyBase.ReadElement(iterator)

        Dim element As XPathNodeIterator

        'Polygons
        Dim PolygonsIterator As XPathNodeIterator
        ' With matchSelf True the current node itself may also match; only the first Polygons
        ' element found is read.
        PolygonsIterator = iterator.Current.SelectDescendants("Polygons", "http://www.zallalor.com", True)
        PolygonsIterator.MoveNext()

        element = PolygonsIterator.Current.SelectChildren(XPathNodeType.Element)

        ' Entries are appended to whatever PolygonItems already holds.
        If element.Count > 0 Then
            Dim pi As PolygonItem
            Do While element.MoveNext
                pi = New PolygonItem
                pi.ReadXml(element.Current.SelectChildren(XPathNodeType.Element))
                Me.PolygonItems.Add(pi)
            Loop
        End If

        'ValueSets
        Dim ValueSetsIterator As XPathNodeIterator
        ' Value sets are appended in file order, which becomes the exercise order once
        ' CreateExercises runs in SetupAfterOpen.
        ValueSetsIterator = iterator.Current.SelectDescendants("ValueSets", "http://www.zallalor.com", True)
        ValueSetsIterator.MoveNext()

        element = ValueSetsIterator.Current.SelectChildren(XPathNodeType.Element)

        If element.Count > 0 Then
            Dim valueSet As PolygonsValueSet
            Do While element.MoveNext
                valueSet = New PolygonsValueSet
                valueSet.ReadXml(element.Current.SelectChildren(XPathNodeType.Element))
                Me.ValueSets.Add(valueSet)
            Loop
        End If

    End Sub

    Public Overrides Sub ReadOptions(iterator As XPathNodeIterator)

        If iterator Is Nothing Then Exit Sub

        XmlUtilities.ReadProperties(iterator, Me, "General", False)

        MyBase.ReadOptions(iterator)

        Dim element As XPathNodeIterator

        'Polygons
        Dim PolygonsIterator As XPathNodeIterator
        PolygonsIterator = iterator.Current.SelectDescendants("Polygons", "http://www.zallalor.com", True)

        ' Unlike ReadElement, this tolerates a missing Polygons element. It replaces the catalog
        ' only when the file lists at least one shape.
        If PolygonsIterator.Count > 0 Then
            PolygonsIterator.MoveNext()

            element = PolygonsIterator.Current.SelectChildren(XPathNodeType.Element)
            If element.Count > 0 Then
                Me.PolygonItems.Clear()
                Dim pi As PolygonItem
                Do While element.MoveNext
                    pi = New PolygonItem
                    pi.ReadXml(element.Current.SelectChildren(XPathNodeType.Element))
                    Me.PolygonItems.Add(pi)
                Loop
            End If
        End If

    End Sub
    
    Public Overrides Function EditItem(item As Items.Item) As Boolean

        If item IsNot Nothing Then
            If item.ItemType = ItemTypeEnumeration.Exercise Then
                Dim polyExercise As PolygonsExercise = TryCast(item, PolygonsExercise)
                If polyExercise IsNot Nothing Then
                    If polyExercise.Edit Then
                        ' After a confirmed edit, the answer bank entry at this exercise's index
                        ' is replaced with its current solution text.
                        Me.AnswerBank.ChangeAnswerBank(polyExercise.ExerciseIndex, polyExercise.AcquireStringSolution)
                        Return True
                    End If
                End If
            End If
        End If

        Return False

    End Function
    
    Public Overrides Function EditElement1() As Boolean

        Using editor As New PolygonSelector(Me.PolygonItems)
        Dim result As DialogResult = editor.ShowDialog()

        If result = DialogResult.OK Then
            Dim i As Integer
            ' Row i is applied to PolygonItems(i), so the dialog rows are taken to follow the
            ' catalog order. Indeterminate rows keep their previous Active value. A confirmed
            ' dialog always regenerates, even if no box changed.
            For i = 0 To editor.CheckListValues.Items.Count - 1
                If editor.CheckListValues.GetItemCheckState(i) = CheckState.Checked Then
                    Me.PolygonItems(i).Active = True
                ElseIf editor.CheckListValues.GetItemCheckState(i) = CheckState.Unchecked Then
                    Me.PolygonItems(i).Active = False
                End If
            Next i
            Me.ExerciseSetGenerate()
            Return True
        Else
            Return False
        End If
        End Using

    End Function

#End Region

#Region "Icloneable"

    Public Overrides Function Clone() As Object
        
        ' MemberwiseClone shares reference fields. ValueSets and PolygonItems are replaced next, so
        ' the copy gets its own lists of value sets and shapes.
        Dim copy As Polygons = CType(Me.MemberwiseClone, Polygons)
        copy._valueSets = CType(Me.ValueSets.Clone, TCollection(Of PolygonsValueSet))
        copy._polygonItems = New TCollection(Of PolygonItem)
        For Each pi As PolygonItem In Me.PolygonItems
            copy._polygonItems.Add(CType(pi.Clone, PolygonItem))
        Next
        ' The partly built copy is passed through ExerciseSet's Clone overload, and that result is
        ' what is returned.
        copy = CType(CType(Me, ExerciseSet).Clone(copy), Polygons)
        Return copy

    End Function

#End Region
    
End Class
End Namespace
