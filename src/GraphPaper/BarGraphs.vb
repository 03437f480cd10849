' Defines a graph-paper exercise set whose exercises are blank bar graphs. It holds grid, scale
' and line settings that are edited in a property grid and saved to XML. Generating or opening a
' set first rebuilds Items with CreateExercises, which adds one BarGraphsExercise for each of
' NumberOfExercises. CreateStructure then builds each graph at Columns by Rows. RefreshStructure
' pushes every format setting and the numbering font into each exercise, and only after that asks
' each one for its dimensions. Settings are written and read as a "General" group before the base
' set handles its own data.
Option Explicit On

Imports ZallaLor.MathResourceStudio7.Enumerations
Imports System.ComponentModel
Imports VisualHint.SmartPropertyGrid

Namespace GraphPaper
    Public Class BarGraphs
        Inherits DocData.ExerciseSet

        '---------------------------------
        ' Properties
        '---------------------------------

        Private _columns As Integer = 10
        ''' <summary>
        ''' Column count passed to each graph's Build. The setter stores any value, so the 2 to 40
        ''' range is kept only by the validator attribute in the grid editor.
        ''' </summary>
        <Browsable(True)>
        <PropertyValidator(GetType(PropertyValidatorMinMax), 2, 40)>
        Public Property Columns As Integer
            Get
                Return Me._columns
            End Get
            Set(value As Integer)
                Me._columns = value
            End Set
        End Property

        Private _rows As Integer = 10
        ''' <summary>
        ''' Row count passed to each graph's Build alongside Columns. As with Columns, the 2 to 40
        ''' range is enforced only through the validator attribute, not by the setter.
        ''' </summary>
        <Browsable(True)>
        <PropertyValidator(GetType(PropertyValidatorMinMax), 2, 40)>
        Public Property Rows As Integer
            Get
                Return Me._rows
            End Get
            Set(value As Integer)
                Me._rows = value
            End Set
        End Property

        Private _mirrorScale As Boolean
        ''' <summary>
        ''' Passed as mirrorCoordinates to each graph's Refresh. It defaults to False.
        ''' </summary>
        <Browsable(True)>
        <PropertyValueDisplayedAs("", "")>
        Public Property MirrorScale As Boolean
            Get
                Return Me._mirrorScale
            End Get
            Set(value As Boolean)
                Me._mirrorScale = value
            End Set
        End Property

        Private _graphSize As Integer = 300
        ''' <summary>
        ''' Graph size in hundredths of an inch, going by the grid comment, so the default of 300 is
        ''' three inches. The 200 to 800 range is enforced only by the validator attribute.
        ''' </summary>
        <Browsable(True)>
        <PropertyValidator(GetType(PropertyValidatorMinMax), 200, 800)>
        Public Property GraphSize As Integer
            Get
                Return Me._graphSize
            End Get
            Set(value As Integer)
                Me._graphSize = value
            End Set
        End Property

        Private _graphLineStyle As GraphingLineStyleEnumeration = GraphingLineStyleEnumeration.Solid
        ''' <summary>
        ''' Defaults to Solid. In GetProperties, the two displayed names give this radio button row
        ''' a height multiplier of 2.
        ''' </summary>
        <Browsable(True)>
        <PropertyValueDisplayedAs("Solid", "Dots")>
        Public Property GraphLineStyle As GraphingLineStyleEnumeration
            Get
                Return Me._graphLineStyle
            End Get
            Set(value As GraphingLineStyleEnumeration)
                Me._graphLineStyle = value
            End Set
        End Property

        Private _xVisible As Boolean = True
        ''' <summary>
        ''' The X properties configure the horizontal scale and the Y properties the vertical one.
        ''' RefreshStructure passes each group in the same order: visible, style, order, start
        ''' point, increment.
        ''' </summary>
        <Browsable(True)>
        <PropertyValueDisplayedAs("", "")>
        Public Property XVisible As Boolean
            Get
                Return Me._xVisible
            End Get
            Set(value As Boolean)
                Me._xVisible = value
            End Set
        End Property

        Private _xStyle As GraphingCoordinateStyleEnumeration = GraphingCoordinateStyleEnumeration.Numbers
        <Browsable(True)>
        <PropertyValueDisplayedAs("Numeric", "Alphabetic")>
        Public Property XStyle As GraphingCoordinateStyleEnumeration
            Get
                Return Me._xStyle
            End Get
            Set(value As GraphingCoordinateStyleEnumeration)
                Me._xStyle = value
            End Set
        End Property

        Private _xOrder As GraphingOrderEnumeration = GraphingOrderEnumeration.Ascending
        <Browsable(True)>
        <PropertyValueDisplayedAs("Ascending", "Descending")>
        Public Property XOrder As GraphingOrderEnumeration
            Get
                Return Me._xOrder
            End Get
            Set(value As GraphingOrderEnumeration)
                Me._xOrder = value
            End Set
        End Property

        Private _xStartPoint As Integer = 1
        ''' <summary>
        ''' The validator range of -999 to 999 lets the scale start at a negative value.
        ''' </summary>
        <Browsable(True)>
        <PropertyValidator(GetType(PropertyValidatorMinMax), -999, 999)>
        Public Property XStartPoint As Integer
            Get
                Return Me._xStartPoint
            End Get
            Set(value As Integer)
                Me._xStartPoint = value
            End Set
        End Property

        Private _xIncrement As Integer = 1
        ''' <summary>
        ''' The validator minimum of 1 means the grid accepts neither a zero nor a negative step for
        ''' the horizontal scale.
        ''' </summary>
        <Browsable(True)>
        <PropertyValidator(GetType(PropertyValidatorMinMax), 1, 999)>
        Public Property XIncrement As Integer
            Get
                Return Me._xIncrement
            End Get
            Set(value As Integer)
                Me._xIncrement = value
            End Set
        End Property

        Private _yVisible As Boolean = True
        <Browsable(True)>
        <PropertyValueDisplayedAs("", "")>
        Public Property YVisible As Boolean
            Get
                Return Me._yVisible
            End Get
            Set(value As Boolean)
                Me._yVisible = value
            End Set
        End Property

        Private _yStyle As GraphingCoordinateStyleEnumeration = GraphingCoordinateStyleEnumeration.Numbers
        <Browsable(True)>
        <PropertyValueDisplayedAs("Numeric", "Alphabetic")>
        Public Property YStyle As GraphingCoordinateStyleEnumeration
            Get
                Return Me._yStyle
            End Get
            Set(value As GraphingCoordinateStyleEnumeration)
                Me._yStyle = value
            End Set
        End Property

        Private _yOrder As GraphingOrderEnumeration = GraphingOrderEnumeration.Ascending
        <Browsable(True)>
        <PropertyValueDisplayedAs("Ascending", "Descending")>
        Public Property YOrder As GraphingOrderEnumeration
            Get
                Return Me._yOrder
            End Get
            Set(value As GraphingOrderEnumeration)
                Me._yOrder = value
            End Set
        End Property

        Private _yStartPoint As Integer = 1
        ''' <summary>
        ''' Same range as XStartPoint, applied to the vertical scale.
        ''' </summary>
        <Browsable(True)>
        <PropertyValidator(GetType(PropertyValidatorMinMax), -999, 999)>
        Public Property YStartPoint As Integer
            Get
                Return Me._yStartPoint
            End Get
            Set(value As Integer)
                Me._yStartPoint = value
            End Set
        End Property

        Private _yIncrement As Integer = 1
        ''' <summary>
        ''' Same minimum of 1 as XIncrement, applied to the vertical scale.
        ''' </summary>
        <Browsable(True)>
        <PropertyValidator(GetType(PropertyValidatorMinMax), 1, 999)>
        Public Property YIncrement As Integer
            Get
                Return Me._yIncrement
            End Get
            Set(value As Integer)
                Me._yIncrement = value
            End Set
        End Property

        Private _graphLineColor As Color = Color.Black
        ''' <summary>
        ''' Edited through a custom color editor that is forced to show. Unlike the other settings
        ''' it is tagged Refresh in GetProperties, and ApplyColorChange can overwrite it.
        ''' </summary>
        <Browsable(True)>
        <Editor(GetType(Properties.Editors.EditorColor), GetType(Drawing.Design.UITypeEditor))>
        <ForceEditor()>
        Public Property GraphLineColor As Color
            Get
                Return Me._graphLineColor
            End Get
            Set(value As Color)
                Me._graphLineColor = value
            End Set
        End Property

        '-----------------------------------
        ' Public Methods
        '-----------------------------------

        Public Overrides Sub GetProperties(propGrid As PropertyGrid)
            ' A null grid is rejected before any row is appended.
            If propGrid Is Nothing Then Throw New ArgumentNullException("propGrid")

            Dim prop As PropertyEnumerator = Nothing
            Dim propCategory As PropertyEnumerator = Nothing
            Dim propSubCategory As PropertyEnumerator = Nothing

            ' GetInitialProperties supplies the category that this set's rows go under. New rows
            ' belong between this call and the GetFinalProperties call at the end.
            propCategory = GetInitialProperties(propGrid)

            ' The string after Me must match a public property name of this class, so renaming a
            ' property means updating it here as well.
            propSubCategory = propGrid.AppendProperty(propCategory, 4, "Columns", Me, "Columns", "")
            propSubCategory.Property.Feel = propGrid.GetRegisteredFeel("editupdown")
            propSubCategory.Property.Comment = "Determines the number of columns in the graph. Range 2 to 40."
            ' Rows and columns are tagged ExerciseSetGenerate. Refresh never calls
            ' CreateStructure, so a new grid size reaches the graphs only through
            ' ExerciseSetGenerate or SetupAfterOpen.
            propSubCategory.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate

            propSubCategory = propGrid.AppendProperty(propCategory, 4, "Rows", Me, "Rows", "")
            propSubCategory.Property.Feel = propGrid.GetRegisteredFeel("editupdown")
            propSubCategory.Property.Comment = "Determines the number of rows in the graph. Range 2 to 40."
            propSubCategory.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate

            propSubCategory = propGrid.AppendProperty(propCategory, 2, "Mirror Scale", Me, "MirrorScale", "")
            propSubCategory.Property.Feel = propGrid.GetRegisteredFeel("checkbox")
            propSubCategory.Property.Value.Look = New PropertyCheckboxLook
            propSubCategory.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate
            propSubCategory.Property.Comment = "Determines whether the scales are mirrored on the opposite sides of the graph."

            propSubCategory = propGrid.AppendProperty(propCategory, 5, "Graph Size", Me, "GraphSize", "")
            propSubCategory.Property.Feel = propGrid.GetRegisteredFeel("editupdown")
            propSubCategory.Property.Comment = "Sets the graph size in 100ths of an inch (25 = 1/4 inch, 40 = 1 cm). Valid values: 200 to 800."
            propSubCategory.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate

            propSubCategory = propGrid.AppendProperty(propCategory, 3, "Line Style", Me, "GraphLineStyle", "")
            propSubCategory.Property.Feel = propGrid.GetRegisteredFeel("radiobutton")
            propSubCategory.Property.Value.Look = New PropertyRadioButtonLook
            ' Gives one row height per displayed value, so Solid and Dots give a multiplier of 2.
            propSubCategory.Property.HeightMultiplier = propSubCategory.Property.Value.GetDisplayedValues.Length
            propSubCategory.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate
            propSubCategory.Property.Comment = "Sets the graph line style."

            ' The only row tagged Refresh rather than ExerciseSetGenerate. No Feel is set, so
            ' editing relies on the Editor attribute on the property.
            propSubCategory = propGrid.AppendProperty(propCategory, 1, "Graph Line Color", Me, "GraphLineColor", "")
            propSubCategory.Property.Tag = PropertyTagEnumeration.Refresh
            propSubCategory.Property.Comment = "The color used to display the graph lines. Press the ellipsis button to display the color selection dialog."

            '----- Horizontal scale -----
            propSubCategory = propGrid.AppendSubCategory(propCategory, 1, "Horizontal Scale")

            ' Horizontal rows are appended to the subcategory just created rather than to the main
            ' category.
            prop = propGrid.AppendProperty(propSubCategory, 2, "Visible", Me, "XVisible", "")
            prop.Property.Feel = propGrid.GetRegisteredFeel("checkbox")
            prop.Property.Value.Look = New PropertyCheckboxLook
            prop.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate
            prop.Property.Comment = "Determines whether the horizontal scale is visible on the graph."

            prop = propGrid.AppendProperty(propSubCategory, 3, "Style", Me, "XStyle", "")
            prop.Property.Feel = propGrid.GetRegisteredFeel("radiobutton")
            prop.Property.Value.Look = New PropertyRadioButtonLook
            prop.Property.HeightMultiplier = prop.Property.Value.GetDisplayedValues.Length
            prop.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate
            prop.Property.Comment = "Sets the style for the horizontal scale."

            prop = propGrid.AppendProperty(propSubCategory, 3, "Order", Me, "XOrder", "")
            prop.Property.Feel = propGrid.GetRegisteredFeel("radiobutton")
            prop.Property.Value.Look = New PropertyRadioButtonLook
            prop.Property.HeightMultiplier = prop.Property.Value.GetDisplayedValues.Length
            prop.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate
            prop.Property.Comment = "Sets the horizontal scale order."

            ' Start point and increment use the default editor; their limits come from the
            ' validator attributes on the properties.
            prop = propGrid.AppendProperty(propSubCategory, 5, "Start Point", Me, "XStartPoint", "")
            prop.Property.Comment = "Sets the starting point for the horizontal scale. Valid values: -999 to 999"
            prop.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate

            prop = propGrid.AppendProperty(propSubCategory, 5, "Increment", Me, "XIncrement", "")
            prop.Property.Comment = "Sets the increment for the horizontal scale. Valid values: 1 to 999"
            prop.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate

            '----- Vertical scale -----
            propSubCategory = propGrid.AppendSubCategory(propCategory, 1, "Vertical Scale")

            ' Vertical rows repeat the horizontal block but bind the Y properties under their own
            ' subcategory.
            prop = propGrid.AppendProperty(propSubCategory, 2, "Visible", Me, "YVisible", "")
            prop.Property.Feel = propGrid.GetRegisteredFeel("checkbox")
            prop.Property.Value.Look = New PropertyCheckboxLook
            prop.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate
            prop.Property.Comment = "Determines whether the vertical scale is visible on the graph."

            prop = propGrid.AppendProperty(propSubCategory, 3, "Style", Me, "YStyle", "")
            prop.Property.Feel = propGrid.GetRegisteredFeel("radiobutton")
            prop.Property.Value.Look = New PropertyRadioButtonLook
            prop.Property.HeightMultiplier = prop.Property.Value.GetDisplayedValues.Length
            prop.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate
            prop.Property.Comment = "Sets the style for the vertical scale."

            prop = propGrid.AppendProperty(propSubCategory, 3, "Order", Me, "YOrder", "")
            prop.Property.Feel = propGrid.GetRegisteredFeel("radiobutton")
            prop.Property.Value.Look = New PropertyRadioButtonLook
            prop.Property.HeightMultiplier = prop.Property.Value.GetDisplayedValues.Length
            prop.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate
            prop.Property.Comment = "Sets the vertical scale order."

            prop = propGrid.AppendProperty(propSubCategory, 5, "Start Point", Me, "YStartPoint", "")
            prop.Property.Comment = "Sets the starting point for the  vertical scale. Valid values: -999 to 999"
            prop.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate

            prop = propGrid.AppendProperty(propSubCategory, 5, "Increment", Me, "YIncrement", "")
            prop.Property.Comment = "Sets the increment for the  vertical scale. Valid values: 1 to 999"
            prop.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate

            ' Runs last so the base's closing rows follow everything appended above.
            Me.GetFinalProperties(propGrid)

        End Sub

        ''' <summary>
        ''' Defaults for a new set: no answer bank, no answers, no answer lines, no background grid,
        ''' and two exercises. The title starts with the same text as Name.
        ''' </summary>
        Public Sub New()
            Me.ElementName = "GraphPaper.BarGraphs"
            Me.Name = "Bar Graphs"
            Me.Instructions.Text = My.Resources.InstructionsCompleteGraph
            Me.Title.Text = Me.Name
            Me.HasAnswerBank = False
            Me.HasNoAnswers = True
            Me.Appearance.HasAnswerLines = False
            Me.Appearance.HasBackgroundGrid = False
            Me.NumberOfExercises = 2
        End Sub

        ''' <summary>
        ''' Items are rebuilt and their graphs built before the base generate runs, so the base call
        ''' works on the new exercises.
        ''' </summary>
        Public Overrides Sub ExerciseSetGenerate()
            Me.CreateExercises()
            Me.CreateStructure()
            MyBase.ExerciseSetGenerate()
        End Sub

        ''' <summary>
        ''' Items are cleared and recreated from NumberOfExercises, Columns and Rows. They are then
        ''' fully formatted before the base setup receives the width, so any exercises held before
        ''' this call are replaced.
        ''' </summary>
        Public Overrides Sub SetupAfterOpen(width As Integer)
            Me.CreateExercises()
            Me.CreateStructure()
            Me.RefreshStructure()
            MyBase.SetupAfterOpen(width)
        End Sub

        ''' <summary>
        ''' The base refresh runs first. Formatting and dimensions are then reapplied to the
        ''' existing graphs without rebuilding their grid.
        ''' </summary>
        Public Overrides Sub Refresh()
            MyBase.Refresh()
            Me.RefreshStructure()
        End Sub

        Public Overrides Sub ExerciseSetUpdate()
            MyBase.ExerciseSetUpdate()
        End Sub

        Public Overrides Sub GenerateNewData()
            'This ExerciseSet does not support generating new data.
        End Sub

        ''' <summary>
        ''' Clears Items and adds new exercises with ExerciseIndex from 0 to NumberOfExercises - 1.
        ''' For example, two exercises get indexes 0 and 1; a count of zero or less leaves Items
        ''' empty.
        ''' </summary>
        Public Sub CreateExercises()
            Me.Items.Clear()

            Dim exercise As BarGraphsExercise

            For exerciseIndex As Integer = 0 To Me.NumberOfExercises - 1
                exercise = New BarGraphsExercise()
                exercise.ExerciseIndex = exerciseIndex
                Me.Items.Add(exercise)
            Next

        End Sub

        ''' <summary>
        ''' Must follow CreateExercises. The loop casts each item to BarGraphsExercise, so any other
        ''' item type in Items would throw.
        ''' </summary>
        Public Sub CreateStructure()
            For Each exercise As BarGraphsExercise In Me.Items
                exercise.CreateStructure(Me.Columns, Me.Rows)
            Next
        End Sub

        ''' <summary>
        ''' Works in two passes. Every exercise receives its format and numbering first, and only
        ''' then does each one compute its dimensions from its graph's size.
        ''' </summary>
        Public Sub RefreshStructure()
            For Each exercise As BarGraphsExercise In Me.Items
                exercise.RefreshStructureFormat(Me.Appearance.MyFont, Me.Appearance.MyColor, Me.Appearance.MyKeyColor, Me.MirrorScale, Me.GraphSize, Me.XVisible, Me.XStyle, Me.XOrder, Me.XStartPoint, Me.XIncrement, Me.YVisible, Me.YStyle, Me.YOrder, Me.YStartPoint, Me.YIncrement, Me.GraphLineStyle, Me.GraphLineColor)
                exercise.RefreshExerciseNumber(Me.Numbering.MyFont, Me.Numbering.MyColor)
            Next
            For Each exercise As BarGraphsExercise In Me.Items
                exercise.CalculateDimensions()
            Next
        End Sub

        ''' <summary>
        ''' The base handles the shared color targets. Only the ExerciseSets_GraphLines target also
        ''' changes this set's GraphLineColor.
        ''' </summary>
        Public Overrides Sub ApplyColorChange(applyChangeTo As ColorChangeEnumeration, newColor As Color)
            MyBase.ApplyColorChange(applyChangeTo, newColor)
            If applyChangeTo = ColorChangeEnumeration.ExerciseSets_GraphLines Then Me.GraphLineColor = newColor
        End Sub

        ''' <summary>
        ''' This set's properties are written inside the element before the base content, and
        ''' ReadElement reads them in the same order. The end element is written after the base call
        ''' so the base output stays nested.
        ''' </summary>
        Public Overrides Function WriteElement(writer As Xml.XmlWriter) As Xml.XmlWriter
            If writer Is Nothing Then Throw New ArgumentNullException("writer")

            writer.WriteStartElement(Me.ElementName, "http://www.zallalor.com")

            writer = XmlUtilities.WriteProperties(writer, Me, "General")

            writer = MyBase.WriteElement(writer)

            writer.WriteEndElement()

            Return writer
        End Function

        ''' <summary>
        ''' Uses the same General group as WriteElement but with no enclosing element, followed by
        ''' the base options.
        ''' </summary>
        Public Overrides Function WriteOptions(writer As Xml.XmlWriter) As Xml.XmlWriter
            If writer Is Nothing Then Throw New ArgumentNullException("writer")

            writer = XmlUtilities.WriteProperties(writer, Me, "General")

            writer = MyBase.WriteOptions(writer)

            Return writer
        End Function

        ''' <summary>
        ''' A missing iterator is ignored, unlike the writers, which throw on a null writer.
        ''' </summary>
        Public Overrides Sub ReadElement(iterator As Xml.XPath.XPathNodeIterator)
            If iterator Is Nothing Then Exit Sub

            XmlUtilities.ReadProperties(iterator, Me, "General", False)

            MyBase.ReadElement(iterator)
        End Sub

        Public Overrides Sub ReadOptions(iterator As Xml.XPath.XPathNodeIterator)
            If iterator Is Nothing Then Exit Sub

            XmlUtilities.ReadProperties(iterator, Me, "General", False)

            MyBase.ReadOptions(iterator)
        End Sub

        ''' <summary>
        ''' Only Exercise items that cast to BarGraphsExercise reach Edit. Edit shows a no-editor
        ''' message and returns False, so this method returns False in every case.
        ''' </summary>
        Public Overrides Function EditItem(item As Items.Item) As Boolean
            If item IsNot Nothing AndAlso item.ItemType = ItemTypeEnumeration.Exercise Then
                Dim exercise As BarGraphsExercise = TryCast(item, BarGraphsExercise)
                If exercise IsNot Nothing Then Return exercise.Edit()
            End If
            Return False
        End Function

        ''' <summary>
        ''' The shallow copy from MemberwiseClone is handed to the Clone overload that takes a
        ''' target, and that overload's result is returned.
        ''' </summary>
        Public Overrides Function Clone() As Object
            Dim newExerciseSet = DirectCast(Me.MemberwiseClone, BarGraphs)

            newExerciseSet = DirectCast(Me.Clone(newExerciseSet), BarGraphs)
            Return newExerciseSet
        End Function

    End Class

End Namespace
