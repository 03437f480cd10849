' Defines a slope-intercept exercise set: it makes random lines of the form y = mx + b and shows
' each one as an exercise on a coordinate grid. GenerateNewData fills m_valueSets with
' slope/intercept pairs. CreateExercises turns each pair into a SlopeInterceptExercise in Items,
' and CreateStructure and RefreshStructure then build and format those exercises with the grid
' options. The collection index links m_valueSets and Items, so Shuffle reorders both with one
' permutation. The XML methods save the value sets, so an opened document rebuilds the same lines
' rather than new random ones.
Imports System.ComponentModel
Imports VisualHint.SmartPropertyGrid
Imports ZallaLor.MathResourceStudio7.Enumerations
Imports ZallaLor.MathResourceStudio7.Items
Imports ZallaLor.MathResourceStudio7.MyMath
Imports ZallaLor.MathResourceStudio7.MyCollections
Imports ZallaLor.MathResourceStudio7.Properties.Editors
Imports ZallaLor.MathResourceStudio7.DocData
Imports System.Xml
Imports System.Xml.XPath

Namespace Coordinates
Public Class SlopeIntercept
    Inherits ExerciseSet

#Region "Properties"

    ''' <summary>
    ''' The validator keeps the value between 200 and 800. It goes to each exercise in
    ''' RefreshStructure as the grid size.
    ''' </summary>
    <PropertyValidatorAttribute(GetType(PropertyValidatorMinMax), 200, 800), Browsable(True)>
Public Property GridSize() As Integer
        Get
            Return _gridSize
        End Get
        Set(value As Integer)
            _gridSize = value
        End Set
    End Property
    Private _gridSize As Integer = 300

    ''' <summary>
    ''' This is the text form of GridFont that the property grid edits. The setter keeps it in step
    ''' with _gridFont, so the grid shows either a string that parsed or a description of the font
    ''' currently in use.
    ''' </summary>
    Public Property EditGridFont() As String
        Get
            Return _editGridFont
        End Get
        Set(value As String)
            'Only update if the strings do not match
            If _editGridFont <> value Then
                'Validate string can produce a font
                Dim myFont As Font = FontUtilities.GetFontFromPropertyString(value)
                ' When the text parses, the parsed font replaces _gridFont directly. This does not
                ' go through GridFont, which would call this setter again.
                If myFont IsNot Nothing Then
                    _editGridFont = value
                    _gridFont = myFont
                Else
                    ' When the text does not parse, the typed value is dropped and the string is
                    ' rebuilt from the current font, for example "Arial, 10, Bold". It becomes
                    ' empty if there is no font.
                    If _gridFont IsNot Nothing Then
                        _editGridFont = _gridFont.Name & ", " & _gridFont.Size & ", " & _gridFont.Style.ToString
                    Else
                        _editGridFont = String.Empty
                    End If
                End If
            End If
        End Set
    End Property
    Private _editGridFont As String = String.Empty

    <Browsable(True)>
Public Property GridFont() As Font
        Get
            Return _gridFont
        End Get
        Set(value As Font)
            ' The setter writes the matching string through EditGridFont. That call parses the
            ' string again and assigns an equal font back to _gridFont.
            _gridFont = value
            If _gridFont IsNot Nothing Then
                EditGridFont = _gridFont.Name & ", " & _gridFont.Size & ", " & _gridFont.Style.ToString
            Else
                EditGridFont = String.Empty
            End If
        End Set
    End Property
    Private _gridFont As Font

    ''' <summary>
    ''' The validator keeps the value between 5 and 10. GenerateNewData uses it as the axis maximum
    ''' and as the bound for intercepts, so it decides how many grid units each quadrant has.
    ''' </summary>
    <PropertyValidatorAttribute(GetType(PropertyValidatorMinMax), 5, 10), Browsable(True)>
Public Property QuadrantPoints() As Integer
        Get
            Return _quadrantPoints
        End Get
        Set(value As Integer)
            _quadrantPoints = value
        End Set
    End Property
    Private _quadrantPoints As Integer = 7

    <PropertyValueDisplayedAsAttribute("", ""), Browsable(True)>
Public Property ShowAxes() As Boolean
        Get
            Return _showAxes
        End Get
        Set(value As Boolean)
            _showAxes = value
        End Set
    End Property
    Private _showAxes As Boolean = True

    <PropertyValueDisplayedAsAttribute("", ""), Browsable(True)>
Public Property ShowAxesLabels() As Boolean
        Get
            Return _showAxesLabels
        End Get
        Set(value As Boolean)
            _showAxesLabels = value
        End Set
    End Property
    Private _showAxesLabels As Boolean = True

    <Editor(GetType(EditorColor), GetType(System.Drawing.Design.UITypeEditor)), ForceEditorAttribute(),
 Browsable(True)>
Public Property GridFontColor() As Color
        Get
            Return _gridFontColor
        End Get
        Set(value As Color)
            _gridFontColor = value
        End Set
    End Property
    Private _gridFontColor As Color = Color.DimGray

    <Editor(GetType(EditorColor), GetType(System.Drawing.Design.UITypeEditor)), ForceEditorAttribute(),
     Browsable(True)>
Public Property GridLineColor() As Color
        Get
            Return _gridLineColor
        End Get
        Set(value As Color)
            _gridLineColor = value
        End Set
    End Property
    Private _gridLineColor As Color = Color.Silver

    <Editor(GetType(EditorColor), GetType(System.Drawing.Design.UITypeEditor)), ForceEditorAttribute(),
     Browsable(True)>
Public Property AxesLineColor() As Color
        Get
            Return _axesLineColor
        End Get
        Set(value As Color)
            _axesLineColor = value
        End Set
    End Property
    Private _axesLineColor As Color = Color.DimGray

#End Region

    Public Overrides Sub GetProperties(propGrid As VisualHint.SmartPropertyGrid.PropertyGrid)

        If propGrid Is Nothing Then Throw New ArgumentNullException("propGrid")

        Dim p0, p1, p2 As PropertyEnumerator

        ' The base class adds the shared properties first and returns the category the Grid
        ' subcategory is appended to. GetFinalProperties runs last, so the shared trailing
        ' properties come after the grid ones.
        p0 = GetInitialProperties(propGrid)

        p1 = propGrid.AppendSubCategory(p0, 1, "Grid")

        p2 = propGrid.AppendProperty(p1, 4, "Axis Points in Quadrant", Me, "QuadrantPoints", "")
        p2.Property.Feel = propGrid.GetRegisteredFeel("editupdown")
        p2.Property.Comment = "Sets the number of x and y axis points in each quadrant. Valid values: 5 - 10."
        ' Quadrant points alone is tagged ExerciseSetGenerate, not Refresh, because
        ' GenerateNewData reads it to pick intercepts and axis maximums. The other grid options
        ' only change formatting.
        p2.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate

        p2 = propGrid.AppendProperty(p1, 5, "Maximum Grid Size", Me, "GridSize", "")
        p2.Property.Feel = propGrid.GetRegisteredFeel("editupdown")
        p2.Property.Comment =
            "Sets the maxium size of the grid in 100ths of an inch (25 = 1/4 inch, 40 = 1 cm). The width or height of the grid may be less than the maximum depending on the maximum values of the axes. Valid values: 200 - 800."
        p2.Property.Tag = PropertyTagEnumeration.Refresh

        p2 = propGrid.AppendProperty(p1, 2, "Show Axes Numbering", Me, "ShowAxes", "")
        p2.Property.Feel = propGrid.GetRegisteredFeel("checkbox")
        p2.Property.Value.Look = New PropertyCheckboxLook
        p2.Property.Tag = PropertyTagEnumeration.Refresh
        p2.Property.Comment = "Determines whether the axes numbering is shown on the grid."

        p2 = propGrid.AppendProperty(p1, 2, "Show Axes Labels", Me, "ShowAxesLabels", "")
        p2.Property.Feel = propGrid.GetRegisteredFeel("checkbox")
        p2.Property.Value.Look = New PropertyCheckboxLook
        p2.Property.Tag = PropertyTagEnumeration.Refresh
        p2.Property.Comment = "Determines whether labels for the x/y axes are shown on the grid."

        ' The edit button on this row is tied to ButtonEditElement1, which matches EditElement1
        ' below, where the font dialog opens.
        p2 = propGrid.AppendProperty(p1, PropertyIdEnumeration.ButtonEditElement1, "Grid Labels Font", Me, "EditGridFont", "")
        p2.Property.Feel = propGrid.GetRegisteredFeel("editbutton")
        p2.Property.Tag = PropertyTagEnumeration.Refresh
        p2.Property.Comment =
            "The font used to display the point labels and coordinates on the grid. Press the ellipsis button to display the font selection dialog. Maximum font size is 144 points."

        p2 = propGrid.AppendProperty(p1, 1, "Grid Numbering Color", Me, "GridFontColor", "")
        p2.Property.Tag = PropertyTagEnumeration.Refresh
        p2.Property.Comment =
            "The color used to display the grid font for axes numbering and labels. Press the ellipsis button to display the color selection dialog."


        p2 = propGrid.AppendProperty(p1, 1, "Grid Line Color", Me, "GridLineColor", "")
        p2.Property.Tag = PropertyTagEnumeration.Refresh
        p2.Property.Comment =
            "The color used to display the grid lines. Press the ellipsis button to display the color selection dialog."

        p2 = propGrid.AppendProperty(p1, 1, "Axes Line Color", Me, "AxesLineColor", "")
        p2.Property.Tag = PropertyTagEnumeration.Refresh
        p2.Property.Comment =
            "The color used to display the axes lines. Press the ellipsis button to display the color selection dialog."

        GetFinalProperties(propGrid)

    End Sub

    Public Sub New()

        ElementName = "Coordinates.SlopeIntercept"
        Name = "Slope-Intercept Form"

        Instructions.Text = "Draw the graph of each line."

        Title.Text = Name

        HasAnswerBank = False
        HasDuplicateWarning = False

        Appearance.HasAnswerLines = False
        Appearance.HasBackgroundGrid = False

        NumberOfExercises = 4

        ' Setting GridFont, rather than the field, also fills EditGridFont from the cloned default
        ' font.
        GridFont = FontUtilities.GetFontClone(FormWorkspace.AppSettings.MyDocumentFonts.FontGridLabels)

    End Sub

    Public Overrides Sub ExerciseSetGenerate()

        ' The order matters: new value sets must exist before exercises are built from them, and
        ' exercises must exist before their structure is created.
        GenerateNewData()

        CreateExercises()
        CreateStructure()

        MyBase.ExerciseSetGenerate()

    End Sub

    Public Overrides Sub SetupAfterOpen(width As Integer)

        ' After opening, m_valueSets holds the sets read by ReadElement. Exercises are rebuilt
        ' from them without new random data, and RefreshStructure then applies the loaded
        ' formatting.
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

        MyBase.ExerciseSetUpdate()

    End Sub

    ''' <summary>
    ''' This holds one value set per exercise, in the same order as Items. Shuffle, CreateExercises
    ''' and the XML methods all depend on that pairing.
    ''' </summary>
    Private m_valueSets As New TCollection(Of SlopeInterceptValueSet)

    Public Overrides Sub GenerateNewData()

        m_valueSets.Clear()

        ' DuplicateCount counts exercises for which every retry still matched an earlier pair.
        DuplicateCount = 0

        For i = 0 To NumberOfExercises - 1

            Dim newValueSet = New SlopeInterceptValueSet
            Dim min, max As Integer

            min = -QuadrantPoints
            max = -QuadrantPoints

            ' Up to 11 random pairs are tried. The first pair that is not a duplicate jumps to
            ' CheckDone. If all 11 are duplicates, the count goes up on the last try and that
            ' duplicate pair is kept.
            For j = 0 To 10

                newValueSet.Slope = GetSlope()
                ' The upper bound of Random.Next is exclusive, so the intercept runs from
                ' -QuadrantPoints to QuadrantPoints. For QuadrantPoints = 7 that is -7 to 7
                ' inclusive.
                newValueSet.Intercept = FormWorkspace.MyRandom.Next(max, QuadrantPoints + 1)

                If IsDuplicate(newValueSet) = False Then
                    GoTo CheckDone
                End If

                If j = 10 Then
                    DuplicateCount += 1
                End If

            Next j
CheckDone:

            ' Both axes get the same maximum, so the grid is square in units.
            newValueSet.XAxisMaxValue = QuadrantPoints
            newValueSet.YAxisMaxValue = QuadrantPoints
            m_valueSets.Add(newValueSet)

        Next i

    End Sub

    ''' <summary>
    ''' The slope is picked uniformly from a fixed list. The loop adds -3 to 3 in steps of 0.25,
    ''' which is 25 values: i = 0 gives -3 and i = 24 gives 3. A 26th entry of 10 follows, and the
    ''' random index runs from 0 to 25.
    ''' </summary>
    Private Function GetSlope() As Single

        Dim slopeArray As New ArrayList
        Dim slope As Single

        Dim tempValue As Single = -3

        For i = 0 To 24
            slopeArray.Add(tempValue)
            tempValue += 0.25
        Next

        slopeArray.Add(10)

        slope = slopeArray(FormWorkspace.MyRandom.Next(slopeArray.Count))

        Return slope

    End Function

    ''' <summary>
    ''' A pair counts as a duplicate only when both slope and intercept equal those of a set already
    ''' in m_valueSets. The candidate is not in the list yet, so it is never compared with itself.
    ''' </summary>
    Private Function IsDuplicate(ByVal valueSet As SlopeInterceptValueSet) As Boolean

        For i As Integer = 0 To m_valueSets.Count - 1
            If m_valueSets(i).Slope = valueSet.Slope AndAlso m_valueSets(i).Intercept = valueSet.Intercept Then
                Return True
            End If
        Next i

        Return False

    End Function

    Public Sub CreateExercises()

        ' Items is rebuilt from scratch. ExerciseIndex records each exercise's position, and
        ' EditItem later uses it to find the answer-bank entry.
        Items.Clear()

        Dim newExercise As SlopeInterceptExercise

        For i As Integer = 0 To m_valueSets.Count - 1

            ' The solution is calculated before the exercise is built, so the exercise starts from
            ' a value set that already has its solution.
            m_valueSets(i).CalculateSolution()
            newExercise = New SlopeInterceptExercise(m_valueSets(i))
            newExercise.ExerciseIndex = i
            Items.Add(newExercise)

        Next i

    End Sub

    Public Sub CreateStructure()

        Dim exercise As SlopeInterceptExercise

        For Each exercise In Items
            exercise.CreateStructure()
        Next

    End Sub

    Public Sub RefreshStructure()

        Dim exercise As SlopeInterceptExercise

        ' All exercises are formatted with the current set-level options before any dimensions are
        ' calculated in the second loop.
        For Each exercise In Items
            exercise.RefreshStructureFormat(Appearance.MyFont, Appearance.MyColor, Appearance.MyKeyColor, GridSize,
                                            ShowAxes, GridFont, GridLineColor, AxesLineColor, GridFontColor,
                                            ShowAxesLabels)
            exercise.RefreshExerciseNumber(Numbering.MyFont, Numbering.MyColor)
        Next

        For Each exercise In Items
            exercise.CalculateDimensions()
            exercise.SetAnswerLineOptions(Appearance.AnswerLines)
        Next

    End Sub

    Public Overrides Sub Shuffle()

        Dim shuffledSets As New TCollection(Of SlopeInterceptValueSet)
        Dim shuffledExercises As New ItemCollection
        ' One scrambled index list is used for both collections. That keeps each value set at the
        ' same position as its exercise after the shuffle.
        Dim shuffledIndices = MyMath.Utilities.GetScrambledIntegers(m_valueSets.Count)

        For i = 0 To m_valueSets.Count - 1
            shuffledSets.Add(m_valueSets(shuffledIndices(i)))
            shuffledExercises.Add(Items(shuffledIndices(i)))
        Next i

        ' Both collections are emptied and refilled in place rather than replaced, so anything
        ' holding a reference to them sees the new order.
        m_valueSets.Clear()
        Items.Clear()

        Dim item As SlopeInterceptValueSet
        For Each item In shuffledSets
            m_valueSets.Add(item)
        Next

        Dim exercise As Exercise
        For Each exercise In shuffledExercises
            Items.Add(exercise)
        Next

    End Sub

#Region "Change Formatting"

    Public Overrides Sub ApplyFontChange(applyChangeTo As FontChangeEnumeration, newFont As Font)

        MyBase.ApplyFontChange(applyChangeTo, newFont)

        ' Only the grid font category changes GridFont. A clone is stored, so the set does not
        ' share the caller's Font object.
        If applyChangeTo = FontChangeEnumeration.ExerciseSets_Grids Then
            GridFont = FontUtilities.GetFontClone(newFont)
        End If

    End Sub

    Public Overrides Sub ApplyColorChange(applyChangeTo As ColorChangeEnumeration, newColor As Color)

        MyBase.ApplyColorChange(applyChangeTo, newColor)

        If applyChangeTo = ColorChangeEnumeration.ExerciseSets_GridLabels Then
            GridFontColor = newColor
        End If

        ' One grid-lines color change sets both the grid line and the axes line colors.
        If applyChangeTo = ColorChangeEnumeration.ExerciseSets_GridLines Then
            GridLineColor = newColor
            AxesLineColor = newColor
        End If

    End Sub

#End Region

#Region "Xml"

    Public Overrides Function WriteElement(writer As XmlWriter) As XmlWriter

        If writer Is Nothing Then Throw New ArgumentNullException("writer")

        ' The element is named after ElementName. It holds the General properties, then the base
        ' content, then a ValueSets container with one child per set, written in collection order.
        ' ReadElement reads it back in the same layout.
        writer.WriteStartElement(ElementName, "http://www.zallalor.com")
        writer = XmlUtilities.WriteProperties(writer, Me, "General")

        writer = MyBase.WriteElement(writer)

        writer.WriteStartElement("ValueSets", "http://www.zallalor.com")
        For Each valueSet In m_valueSets
            writer = valueSet.WriteXml(writer)
        Next
        writer.WriteEndElement()

        writer.WriteEndElement()

        Return writer

    End Function

    Public Overrides Function WriteOptions(writer As XmlWriter) As XmlWriter

        If writer Is Nothing Then Throw New ArgumentNullException("writer")

        ' Only the settings are written here, with no value sets, so a saved options template
        ' carries no generated lines.
        writer = XmlUtilities.WriteProperties(writer, Me, "General")
        writer = MyBase.WriteOptions(writer)

        Return writer

    End Function

    Public Overrides Sub ReadElement(iterator As XPathNodeIterator)

        If iterator Is Nothing Then Exit Sub

        Dim valueSetsIterator, valueSetIterator As XPathNodeIterator

        XmlUtilities.ReadProperties(iterator, Me, "General", False)
        MyBase.ReadElement(iterator)

        ' Only the first ValueSets descendant is used. Each child element of it becomes one
        ' SlopeInterceptValueSet and is appended in document order, which keeps the saved exercise
        ' order.
        valueSetsIterator = iterator.Current.SelectDescendants("ValueSets", "http://www.zallalor.com", True)
        valueSetsIterator.MoveNext()
        valueSetsIterator = valueSetsIterator.Current.SelectChildren(XPath.XPathNodeType.Element)

        If valueSetsIterator.Count > 0 Then
            Do While valueSetsIterator.MoveNext()
                Dim item As New SlopeInterceptValueSet
                valueSetIterator = valueSetsIterator.Current.SelectChildren(XPath.XPathNodeType.Element)
                item.ReadXml(valueSetIterator)
                m_valueSets.Add(item)
            Loop
        End If

    End Sub

    Public Overrides Sub ReadOptions(iterator As XPathNodeIterator)

        If iterator Is Nothing Then Exit Sub

        XmlUtilities.ReadProperties(iterator, Me, "General", False)
        MyBase.ReadOptions(iterator)

    End Sub

#End Region

#Region "General Interface"

    Public Overrides Function EditItem(item As Item) As Boolean

        If item IsNot Nothing Then
            ' Only SlopeInterceptExercise items are handled. The result is True only when the
            ' exercise's own Edit reports a change, and then its answer-bank entry at
            ' ExerciseIndex is replaced with the new solution text.
            If item.ItemType = Enumerations.ItemTypeEnumeration.Exercise Then
                Dim e = TryCast(item, SlopeInterceptExercise)
                If e IsNot Nothing Then
                    If e.Edit() Then
                        AnswerBank.ChangeAnswerBank(e.ExerciseIndex, e.AcquireStringSolution())
                        Return True
                    End If
                End If
            End If
        End If

        Return False

    End Function

    Public Overrides Function EditElement1() As Boolean

        ' This is reached through the edit button on the grid labels font row. On cancel, GridFont
        ' stays as it was and False is returned.
        Using frm = New FormFontDialog
        frm.MyFont = GridFont

        If frm.ShowDialog = DialogResult.OK Then
            GridFont = frm.MyFont
            Return True
        Else
            Return False
        End If
        End Using

    End Function

#End Region

#Region "Clone"

    Public Overrides Function Clone() As Object

        Dim exerciseClone As SlopeIntercept

        ' MemberwiseClone copies the m_valueSets reference. That field is then set to the result
        ' of m_valueSets.Clone, so the clone does not keep the original's collection object.
        exerciseClone = CType(Me.MemberwiseClone, SlopeIntercept)

        exerciseClone = CType(Clone(exerciseClone), SlopeIntercept)
        exerciseClone.m_valueSets = CType(m_valueSets.Clone, TCollection(Of SlopeInterceptValueSet))

        Return exerciseClone

    End Function

#End Region

End Class
End Namespace
