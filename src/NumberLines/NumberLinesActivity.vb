Imports System.ComponentModel
Imports VisualHint.SmartPropertyGrid
Imports ZallaLor.MathResourceStudio7.Enumerations
Imports ZallaLor.MathResourceStudio7.Items
Imports ZallaLor.MathResourceStudio7.Properties.Editors
Imports ZallaLor.MathResourceStudio7.DocData
Imports System.Xml
Imports System.Xml.XPath

Namespace NumberLines
''' <summary>
''' What the number line sets share: the line's look, the points shown and placed, and the
''' pipeline. Each line takes the width of its cell, so Setup runs when the set is laid out.
''' </summary>
Public MustInherit Class NumberLinesActivity
    Inherits ExerciseSet

#Region "Properties"

    ''' <summary>
    ''' Both subclasses read this in GenerateNewData and copy it into each value set, so lines
    ''' already generated keep their own value until the set is regenerated.
    ''' </summary>
    <PropertyValidatorAttribute(GetType(PropertyValidatorMinMax), 2, 11), Browsable(True)>
    Public Property NumberOfDisplayedPoints As Integer = 6

    ''' <summary>
    ''' This stores an enumeration position, not a count. GenerateNewData hands the value sets
    ''' PlacementPointCount instead.
    ''' </summary>
    <Browsable(True)>
    Public Property NumberOfPlacementPoints As NumberOfPlacementPointsEnumeration = NumberOfPlacementPointsEnumeration.Four

    <Browsable(True)>
    Public Property DisplayedPointValues As DisplayedValuesEnumeration = DisplayedValuesEnumeration.FirstLast

    ''' <summary>
    ''' Generation never reads this. It reaches the lines only through RefreshStructure, so turning
    ''' it on or off needs no new data.
    ''' </summary>
    <PropertyValueDisplayedAsAttribute("", ""), Browsable(True)>
    Public Property ShowPlacementPoints As Boolean = True

    <PropertyValidatorAttribute(GetType(PropertyValidatorMinMax), 1, 4), Browsable(True)>
    Public Property LineWidth As Integer = 1

    <Editor(GetType(EditorColor), GetType(System.Drawing.Design.UITypeEditor)), ForceEditorAttribute(), Browsable(True)>
    Public Property LineColor As Color = Color.Black

    <Editor(GetType(EditorColor), GetType(System.Drawing.Design.UITypeEditor)), ForceEditorAttribute(), Browsable(True)>
    Public Property LineFontColor As Color = Color.Black

    ''' <summary>
    ''' This is the text form of LineFont that the grid edits. Text that parses replaces both
    ''' fields. Text that doesn't parse is discarded, and the text is rebuilt from the current
    ''' LineFont, or emptied when there is none. Assigning the text already stored does nothing.
    ''' </summary>
    Public Property EditLineFont() As String
        Get
            Return _editLineFont
        End Get
        Set(value As String)
            If _editLineFont <> value Then
                Dim myFont As Font = FontUtilities.GetFontFromPropertyString(value)
                If myFont IsNot Nothing Then
                    _editLineFont = value
                    _lineFont = myFont
                ElseIf _lineFont IsNot Nothing Then
                    _editLineFont = _lineFont.Name & ", " & _lineFont.Size & ", " & _lineFont.Style.ToString
                Else
                    _editLineFont = String.Empty
                End If
            End If
        End Set
    End Property
    Private _editLineFont As String = String.Empty

    ''' <summary>
    ''' Setting this also sets EditLineFont from the font's name, size and style. When that text
    ''' differs from the stored text and parses, the EditLineFont setter replaces _lineFont with the
    ''' parsed font, so the object read back may not be the one assigned.
    ''' </summary>
    <Browsable(True)>
    Public Property LineFont() As Font
        Get
            Return _lineFont
        End Get
        Set(value As Font)
            _lineFont = value
            If _lineFont IsNot Nothing Then
                EditLineFont = _lineFont.Name & ", " & _lineFont.Size & ", " & _lineFont.Style.ToString
            Else
                EditLineFont = String.Empty
            End If
        End Set
    End Property
    Private _lineFont As Font

    ''' <summary>
    ''' The enumeration holds positions (Two = 0 … Ten = 5); this is the count it names.
    ''' </summary>
    Protected ReadOnly Property PlacementPointCount As Integer
        Get
            ' The enumeration's value indexes a fixed table. Four is position 1, so the count is
            ' 4. A value outside 0 to 5 throws.
            Return CInt(New Integer() {2, 4, 5, 6, 8, 10}(NumberOfPlacementPoints))
        End Get
    End Property

#End Region

    ''' <summary>
    ''' Sets the defaults every number line set shares. The line font goes through the LineFont
    ''' setter so EditLineFont starts in step with it.
    ''' </summary>
    Protected Sub New()
        Instructions.Text = "Place the points on the number line."
        HasAnswerBank = False
        ' One line per row, as wide as the column.
        HasExercisesPerRow = False
        Appearance.HasAnswerLines = False
        Appearance.HasBackgroundGrid = False
        NumberOfExercises = 4
        LineFont = FontUtilities.GetFontClone(FormWorkspace.AppSettings.MyDocumentFonts.FontNumberLineLabels)
    End Sub

#Region "Properties Grid"

    Protected Sub GetPointProperties(propGrid As VisualHint.SmartPropertyGrid.PropertyGrid, p1 As PropertyEnumerator)
        Dim p2 As PropertyEnumerator

        ' GenerateNewData reads the three point settings, so they carry the ExerciseSetGenerate
        ' tag. ShowPlacementPoints, further down, only reaches RefreshStructure and carries
        ' Refresh.
        p2 = propGrid.AppendProperty(p1, 2, "Number of Displayed Points", Me, "NumberOfDisplayedPoints", "")
        p2.Property.Feel = propGrid.GetRegisteredFeel("editupdown")
        p2.Property.Comment = "Sets the number of labelled intervals shown on each number line. Valid values: 2 - 11."
        p2.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate

        p2 = propGrid.AppendProperty(p1, 3, "Displayed Values", Me, "DisplayedPointValues", "")
        p2.Property.Feel = propGrid.GetRegisteredFeel("list")
        p2.Property.Comment = "Determines which displayed points show their values."
        p2.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate

        p2 = propGrid.AppendProperty(p1, 4, "Number of Placement Points", Me, "NumberOfPlacementPoints", "")
        p2.Property.Feel = propGrid.GetRegisteredFeel("list")
        p2.Property.Comment = "Sets the number of values to be placed on each number line."
        p2.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate

        p2 = propGrid.AppendProperty(p1, 5, "Show Placement Points", Me, "ShowPlacementPoints", "")
        p2.Property.Feel = propGrid.GetRegisteredFeel("checkbox")
        p2.Property.Value.Look = New PropertyCheckboxLook
        p2.Property.Comment = "Determines whether the ticks of the values to be placed are shown on the line."
        p2.Property.Tag = PropertyTagEnumeration.Refresh
    End Sub

    ''' <summary>
    ''' The Number Line subcategory goes under p0, the top category, not under the Points
    ''' subcategory that GetPointProperties fills.
    ''' </summary>
    Protected Sub GetLineProperties(propGrid As VisualHint.SmartPropertyGrid.PropertyGrid, p0 As PropertyEnumerator)
        Dim p1, p2 As PropertyEnumerator
        p1 = propGrid.AppendSubCategory(p0, 10, "Number Line")

        p2 = propGrid.AppendProperty(p1, 11, "Line Width", Me, "LineWidth", "")
        p2.Property.Feel = propGrid.GetRegisteredFeel("editupdown")
        p2.Property.Comment = "Sets the width of the number lines. Valid values: 1 - 4."
        p2.Property.Tag = PropertyTagEnumeration.Refresh

        p2 = propGrid.AppendProperty(p1, 12, "Line Color", Me, "LineColor", "")
        p2.Property.Comment = "The color of the number lines. Press the ellipsis button to display the color selection dialog."
        p2.Property.Tag = PropertyTagEnumeration.Refresh

        ' This row is bound to the EditLineFont string, not LineFont, so each grid edit goes
        ' through the parsing setter. The dialog path is EditElement1, which sets LineFont
        ' directly.
        p2 = propGrid.AppendProperty(p1, PropertyIdEnumeration.ButtonEditElement1, "Line Labels Font", Me, "EditLineFont", "")
        p2.Property.Feel = propGrid.GetRegisteredFeel("editbutton")
        p2.Property.Comment = "The font of the values on the number lines. Press the ellipsis button to display the font selection dialog."
        p2.Property.Tag = PropertyTagEnumeration.Refresh

        p2 = propGrid.AppendProperty(p1, 14, "Line Labels Color", Me, "LineFontColor", "")
        p2.Property.Comment = "The color of the values on the number lines. Press the ellipsis button to display the color selection dialog."
        p2.Property.Tag = PropertyTagEnumeration.Refresh
    End Sub

#End Region

#Region "Pipeline"

    Public MustOverride Sub CreateExercises()
    Public MustOverride Sub RefreshStructure()
    ''' <summary>Rebuilds each value set's points from the saved settings and set points.</summary>
    Protected MustOverride Sub CreatePointsAfterOpen()
    ''' <summary>Gives each line the width of its cell, less the numbering area.</summary>
    Protected MustOverride Sub SetupExercises(cellWidth As Integer)

    ''' <summary>
    ''' Each exercise builds its line from its value set's points, so the sets must already hold
    ''' points from GenerateNewData or CreatePointsAfterOpen.
    ''' </summary>
    Public Sub CreateStructure()
        For Each e As Exercise In Items
            e.CreateStructure()
        Next
    End Sub

    ''' <summary>
    ''' The steps run in a fixed order: new value sets, exercises over them, their structure, then
    ''' formatting. Each step reads what the one before made, and the base runs last.
    ''' </summary>
    Public Overrides Sub ExerciseSetGenerate()
        GenerateNewData()
        CreateExercises()
        CreateStructure()
        RefreshStructure()
        MyBase.ExerciseSetGenerate()
    End Sub

    Public Overrides Sub ExerciseSetUpdate()
        MyBase.ExerciseSetUpdate()
    End Sub

    ''' <summary>
    ''' This is the same chain as ExerciseSetGenerate, except the value sets read from the file are
    ''' kept and only their points are rebuilt. An opened worksheet therefore shows the saved
    ''' numbers, not new random ones.
    ''' </summary>
    Public Overrides Sub SetupAfterOpen(width As Integer)
        CreatePointsAfterOpen()
        CreateExercises()
        CreateStructure()
        RefreshStructure()
        MyBase.SetupAfterOpen(width)
    End Sub

    ''' <summary>
    ''' The base runs first, then line formatting is reapplied to the existing structure without
    ''' touching the value sets.
    ''' </summary>
    Public Overrides Sub Refresh()
        MyBase.Refresh()
        RefreshStructure()
    End Sub

    ''' <summary>
    ''' The line's spacing depends on the cell width, known only here; the base then places the
    ''' rows as it does for every set.
    ''' </summary>
    Public Overrides Sub AddToDisplayColumn(column As DisplayColumn)
        ' This is the width inside the padding and the border on both sides. For example, a
        ' 400-wide column with padding 10 and 10 and a border of 1 gives 400 - 20 - 2 = 378.
        Dim innerWidth As Integer = column.Width - Appearance.Padding.Left - Appearance.Padding.Right - (Appearance.Border.LineWidth * 2)
        ' Each exercise gets an equal share of that width, and Math.Max keeps a zero count from
        ' dividing by zero. With one exercise per row, each line is set up with the whole 378.
        SetupExercises(innerWidth \ Math.Max(1, MyExercisesPerRow))
        ' Dimensions come from the line width just set up, so they are taken after SetupExercises
        ' and before the base places the rows.
        For Each e As Exercise In Items
            e.CalculateDimensions()
        Next
        MyBase.AddToDisplayColumn(column)
    End Sub

#End Region

#Region "Change Formatting"

    Public Overrides Sub ApplyFontChange(applyChangeTo As FontChangeEnumeration, newFont As Font)
        MyBase.ApplyFontChange(applyChangeTo, newFont)
        ' Only the number-line font change kind touches LineFont. It goes through the setter so
        ' EditLineFont follows.
        If applyChangeTo = FontChangeEnumeration.DesignElements_NumberFractionLines Then
            LineFont = FontUtilities.GetFontClone(newFont)
        End If
    End Sub

    Public Overrides Sub ApplyColorChange(applyChangeTo As ColorChangeEnumeration, newColor As Color)
        MyBase.ApplyColorChange(applyChangeTo, newColor)
        ' Labels and lines each have their own change kind. Any other kind leaves both colors as
        ' they were.
        If applyChangeTo = ColorChangeEnumeration.DesignElements_NumberLineLabels Then LineFontColor = newColor
        If applyChangeTo = ColorChangeEnumeration.DesignElements_NumberLines Then LineColor = newColor
    End Sub

#End Region

#Region "Xml"

    Public Overrides Function WriteOptions(writer As XmlWriter) As XmlWriter
        If writer Is Nothing Then Throw New ArgumentNullException("writer")
        ' Settings are written under General before the base's own options; ReadOptions reads them
        ' back in the same order.
        writer = XmlUtilities.WriteProperties(writer, Me, "General")
        writer = MyBase.WriteOptions(writer)
        Return writer
    End Function

    Public Overrides Sub ReadOptions(iterator As XPathNodeIterator)
        ' Unlike WriteOptions, a missing iterator is not an error here; nothing is read.
        If iterator Is Nothing Then Exit Sub
        XmlUtilities.ReadProperties(iterator, Me, "General", False)
        MyBase.ReadOptions(iterator)
    End Sub

    ''' <summary>
    ''' Writes the element with its settings, then each value set under ValueSets.
    ''' </summary>
    Protected Function WriteElementWith(writer As XmlWriter, valueSets As IEnumerable, writeValueSet As Func(Of Object, XmlWriter, XmlWriter)) As XmlWriter
        If writer Is Nothing Then Throw New ArgumentNullException("writer")
        ' The set element holds its settings, then the base content, then a ValueSets element with
        ' one child per set. ValueSets is written even when the list is empty.
        writer.WriteStartElement(ElementName, "http://www.zallalor.com")
        writer = XmlUtilities.WriteProperties(writer, Me, "General")
        writer = MyBase.WriteElement(writer)
        writer.WriteStartElement("ValueSets", "http://www.zallalor.com")
        For Each valueSet In valueSets
            ' The callback writes one set and returns the writer to continue with.
            writer = writeValueSet(valueSet, writer)
        Next
        writer.WriteEndElement()
        writer.WriteEndElement()
        Return writer
    End Function

    ''' <summary>
    ''' Reads the settings, then hands each child of ValueSets (on its own iterator) to readValueSet.
    ''' </summary>
    Protected Sub ReadElementWith(iterator As XPathNodeIterator, readValueSet As Action(Of XPathNodeIterator))
        If iterator Is Nothing Then Exit Sub
        XmlUtilities.ReadProperties(iterator, Me, "General", False)
        MyBase.ReadElement(iterator)
        ' The final True lets the current node itself match. Only the first ValueSets element
        ' found is used.
        Dim i1 As XPathNodeIterator = iterator.Current.SelectDescendants("ValueSets", "http://www.zallalor.com", True)
        ' With no ValueSets element nothing more is read. Callers clear their list before calling,
        ' so the set ends up with no value sets.
        If Not i1.MoveNext() Then Exit Sub
        i1 = i1.Current.SelectChildren(XPathNodeType.Element)
        Do While i1.MoveNext()
            ' Each child gets its own clone, so the callback can move its iterator without moving
            ' the loop's position.
            readValueSet(i1.Clone())
        Loop
    End Sub

#End Region

#Region "General Interface"

    Public Overrides Function EditItem(item As Item) As Boolean
        ' Only exercises can be edited here. Nothing, or any other item type, gives False.
        If item IsNot Nothing AndAlso item.ItemType = ItemTypeEnumeration.Exercise Then
            Return CType(item, Exercise).Edit()
        End If
        Return False
    End Function

    Public Overrides Function EditElement1() As Boolean
        Using frm = New FormFontDialog
        frm.MyFont = LineFont
        ' This returns True only when the dialog is accepted; cancelling leaves LineFont
        ' unchanged.
        If frm.ShowDialog = DialogResult.OK Then
            LineFont = frm.MyFont
            Return True
        End If
        Return False
        End Using
    End Function

#End Region

End Class
End Namespace
