Imports System.Drawing
Imports System.Xml
Imports System.Xml.XPath
Imports System.ComponentModel
Imports System.Drawing.Design
Imports VisualHint.SmartPropertyGrid
Imports ZallaLor.MathResourceStudio7.Items
Imports ZallaLor.MathResourceStudio7.Enumerations

Namespace GraphPaper

    ''' <summary>
    ''' Exercise set of blank coordinate graphs. Only the settings below are saved, under the
    ''' "General" category. On open, SetupAfterOpen rebuilds every exercise from them in this order:
    ''' CreateExercises, CreateStructure, RefreshStructure, then the base call. That order means
    ''' each graph's format and dimensions are already set when the base call runs with the width.
    ''' </summary>
    Public Class XYGraphs
        Inherits DocData.ExerciseSet

#Region " Instance Variables "

        ' General
        Private _columns As Integer = 10
        Private _rows As Integer = 10
        ''' <summary>
        ''' The defaults sit inside the validator ranges: a 10 by 10 grid, and a size of 300
        ''' hundredths of an inch, which is 3 inches.
        ''' </summary>
        Private _graphSize As Integer = 300
        Private _graphLineStyle As GraphingLineStyleEnumeration = GraphingLineStyleEnumeration.Solid
        Private _xVisible As Boolean = True
        Private _xStyle As GraphingCoordinateStyleEnumeration = GraphingCoordinateStyleEnumeration.Numbers
        Private _xIncrement As Integer = 1
        Private _yVisible As Boolean = True
        Private _yIncrement As Integer = 1
        Private _graphLineColor As Color = Color.Black

#End Region

#Region " General "

        ''' <summary>Gets/sets the number of columns in the graph.</summary>
        <Browsable(True),
        PropertyValidatorAttribute(GetType(PropertyValidatorMinMax), 2, 40)>
        Public Property Columns() As Integer
            Get
                Return _columns
            End Get
            Set(ByVal value As Integer)
                ' There is no range check here; the 2 to 40 limit comes only from the validator
                ' attribute. Storing a new value does not rebuild the graph. Columns and Rows
                ' reach the graph only through CreateStructure, which ExerciseSetGenerate and
                ' SetupAfterOpen call.
                _columns = value
            End Set
        End Property

        ''' <summary>Gets/sets the number of rows in the graph.</summary>
        <Browsable(True),
        PropertyValidatorAttribute(GetType(PropertyValidatorMinMax), 2, 40)>
        Public Property Rows() As Integer
            Get
                Return _rows
            End Get
            Set(ByVal value As Integer)
                _rows = value
            End Set
        End Property

        ''' <summary>Gets/sets the graph size in 100ths of an inch (25=1/4 inch, 40=1 cm).</summary>
        <Browsable(True),
        PropertyValidatorAttribute(GetType(PropertyValidatorMinMax), 200, 800)>
        Public Property GraphSize() As Integer
            Get
                Return _graphSize
            End Get
            Set(ByVal value As Integer)
                ' The 200 to 800 range (2 to 8 inches) is enforced only by the validator
                ' attribute. The value reaches each graph through RefreshStructure.
                _graphSize = value
            End Set
        End Property

        ''' <summary>Gets/sets the graph line style.</summary>
        <Browsable(True),
        PropertyValueDisplayedAsAttribute("Solid", "Dots")>
        Public Property GraphLineStyle() As GraphingLineStyleEnumeration
            Get
                Return _graphLineStyle
            End Get
            Set(ByVal value As GraphingLineStyleEnumeration)
                _graphLineStyle = value
            End Set
        End Property

        ''' <summary>Gets/sets whether or not the X coordinate labels are visible.</summary>
        <Browsable(True),
        PropertyValueDisplayedAsAttribute("", "")>
        Public Property XVisible() As Boolean
            Get
                Return _xVisible
            End Get
            Set(ByVal value As Boolean)
                _xVisible = value
            End Set
        End Property

        ''' <summary>Gets/sets the X coordinate label style.</summary>
        <Browsable(True), PropertyValueDisplayedAsAttribute("Numeric", "Alphabetic")>
        Public Property XStyle() As GraphingCoordinateStyleEnumeration
            Get
                Return _xStyle
            End Get
            Set(ByVal value As GraphingCoordinateStyleEnumeration)
                _xStyle = value
            End Set
        End Property

        ''' <summary>Gets/sets the increment of the X coordinate labels.</summary>
        <Browsable(True),
        PropertyValidatorAttribute(GetType(PropertyValidatorMinMax), 1, 999)>
        Public Property XIncrement() As Integer
            Get
                Return _xIncrement
            End Get
            Set(ByVal value As Integer)
                ' Passed to the graph as the horizontal label increment. The 1 to 999 limit is
                ' checked only by the grid validator, not here.
                _xIncrement = value
            End Set
        End Property

        ''' <summary>Gets/sets whether or not the Y coordinate labels are visible.</summary>
        <Browsable(True),
        PropertyValueDisplayedAsAttribute("", "")>
        Public Property YVisible() As Boolean
            Get
                Return _yVisible
            End Get
            Set(ByVal value As Boolean)
                _yVisible = value
            End Set
        End Property

        ''' <summary>Gets/sets the increment of the Y coordinate labels.</summary>
        <Browsable(True),
        PropertyValidatorAttribute(GetType(PropertyValidatorMinMax), 1, 999)>
        Public Property YIncrement() As Integer
            Get
                Return _yIncrement
            End Get
            Set(ByVal value As Integer)
                _yIncrement = value
            End Set
        End Property

        ''' <summary>Gets/sets the line color.</summary>
        <Browsable(True),
        Editor(GetType(Properties.Editors.EditorColor), GetType(UITypeEditor)),
        ForceEditor()>
        Public Property GraphLineColor() As Color
            Get
                Return _graphLineColor
            End Get
            Set(ByVal value As Color)
                _graphLineColor = value
            End Set
        End Property

#End Region

#Region " Standard Properties "

        ''' <summary>Return the properties for this object.</summary>
        Public Overrides Sub GetProperties(ByVal propGrid As PropertyGrid)
            If propGrid Is Nothing Then Throw New ArgumentNullException("propGrid")
            ' ---------------------------------------------------------------------------------------
            Dim p As PropertyEnumerator = Nothing, pe As PropertyEnumerator = Nothing
            ' sc and p are reused for both scale subcategories. Each AppendSubCategory call
            ' replaces sc before that subcategory's properties are appended.
            Dim sc As PropertyEnumerator = Nothing, scp As PropertyEnumerator = Nothing

            ' Begin with the properties defined in the base object
            scp = GetInitialProperties(propGrid)

            ' General
            pe = propGrid.AppendProperty(scp, 4, "Columns", Me, "Columns", "")
            ' The numeric limits come from the validator attributes on the properties. The ranges
            ' quoted in these grid comments must be kept in step with those attributes.
            pe.Property.Feel = propGrid.GetRegisteredFeel("editupdown")
            pe.Property.Comment = "Determines the number of columns in the graph. Range 2 to 40."
            pe.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate
            pe = propGrid.AppendProperty(scp, 4, "Rows", Me, "Rows", "")
            pe.Property.Feel = propGrid.GetRegisteredFeel("editupdown")
            pe.Property.Comment = "Determines the number of rows in the graph. Range 2 to 40."
            pe.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate
            pe = propGrid.AppendProperty(scp, 5, "Graph Size", Me, "GraphSize", "")
            pe.Property.Feel = propGrid.GetRegisteredFeel("editupdown")
            pe.Property.Comment = "Sets the graph size in 100ths of an inch (25 = 1/4 inch, 40 = 1 cm). Valid values: 200 to 800."
            pe.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate
            pe = propGrid.AppendProperty(scp, 3, "Line Style", Me, "GraphLineStyle", "")
            pe.Property.Feel = propGrid.GetRegisteredFeel("radiobutton")
            pe.Property.Value.Look = New PropertyRadioButtonLook
            ' One row per radio button. With the two displayed values, Solid and Dots, the entry
            ' is two rows tall.
            pe.Property.HeightMultiplier = pe.Property.Value.GetDisplayedValues.Length
            pe.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate
            pe.Property.Comment = "Sets the graph line style."
            pe = propGrid.AppendProperty(scp, 1, "Graph Line Color", Me, "GraphLineColor", "")
            ' Colour reaches the graphs through RefreshStructure, which Refresh calls. Unlike the
            ' size and scale settings, this entry is tagged Refresh rather than
            ' ExerciseSetGenerate.
            pe.Property.Tag = PropertyTagEnumeration.Refresh
            pe.Property.Comment = "The color used to display the graph lines. Press the ellipsis button to display the color selection dialog."

            sc = propGrid.AppendSubCategory(scp, 1, "Horizontal Scale")
            p = propGrid.AppendProperty(sc, 2, "Visible", Me, "XVisible", "")
            p.Property.Feel = propGrid.GetRegisteredFeel("checkbox")
            p.Property.Value.Look = New PropertyCheckboxLook
            p.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate
            p.Property.Comment = "Determines whether the horizontal scale is visible on the graph."
            p = propGrid.AppendProperty(sc, 5, "Increment", Me, "XIncrement", "")
            p.Property.Comment = "Sets the increment for the horizontal scale. Valid values: 1 to 999"
            p.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate

            sc = propGrid.AppendSubCategory(scp, 1, "Vertical Scale")
            p = propGrid.AppendProperty(sc, 2, "Visible", Me, "YVisible", "")
            p.Property.Feel = propGrid.GetRegisteredFeel("checkbox")
            p.Property.Value.Look = New PropertyCheckboxLook
            p.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate
            p.Property.Comment = "Determines whether the vertical scale is visible on the graph."
            p = propGrid.AppendProperty(sc, 5, "Increment", Me, "YIncrement", "")
            p.Property.Comment = "Sets the increment for the  vertical scale. Valid values: 1 to 999"
            p.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate

            ' Complete with the properties defined in the base object
            GetFinalProperties(propGrid)
        End Sub

#End Region

#Region " Construction/ Destruction "

        ''' <summary>Create a new instance of this exercise set.</summary>
        Public Sub New()
            ' Element name
            ElementName = "GraphPaper.XYGraphs"
            ' Name
            Name = "XY Graphs"
            ' Instructions
            Instructions.Text = My.Resources.InstructionsCompleteGraph
            ' Title
            Title.Text = Name
            ' Answer settings
            HasAnswerBank = False   ' Most likely there will never be an answer bank for this type of exercise set
            HasNoAnswers = True     ' Answers are part of the exercise
            Appearance.HasAnswerLines = False   ' Usually answer lines do not work with this exercise set
            Appearance.HasBackgroundGrid = False ' This type of exercise set does not work with background grid
            ' Other properties
            NumberOfExercises = 2 ' Start with two exercises
        End Sub

        ''' <summary>Set all values specified by the user in the property grid.</summary>
        Public Overrides Sub ExerciseSetGenerate()
            ' Create the exercises based on the user specifications
            CreateExercises()
            ' Create the basic structure (table(s), label(s), box(es)) in the exercise objects
            CreateStructure()
            ' Base
            MyBase.ExerciseSetGenerate()
        End Sub

        ''' <summary>After reading from disk create the exercises, 
        ''' create structure and set the width of the columns.</summary>
        Public Overrides Sub SetupAfterOpen(ByVal width As Integer)
            ' Create the exercises based on the values read from disk
            CreateExercises()
            ' Create the basic structure (table(s), label(s), box(es)) in the exercise objects
            CreateStructure()
            ' Refresh the structure format
            RefreshStructure()
            ' Base
            MyBase.SetupAfterOpen(width)
        End Sub

        ''' <summary>Refresh the structure format when objects 
        ''' in the property browser are changed.</summary>
        Public Overrides Sub Refresh()
            ' Base
            MyBase.Refresh()
            ' Refresh the structure format
            RefreshStructure()
        End Sub

        ''' <summary>Set all values in the respective entry controls in 
        ''' the user interface when the Refresh option is invoked.</summary>
        Public Overrides Sub ExerciseSetUpdate()
            ' Base
            MyBase.ExerciseSetUpdate()
        End Sub

        ''' <summary>Generate new data. For example, if the exercise set type
        ''' has template exercises from which the exercises are generated.</summary>
        Public Overrides Sub GenerateNewData()
            ' This does not apply to this type of exercise set. 
        End Sub

#End Region

#Region " Exercises and Structure "

        ''' <summary>Create the number of the exercises specified in the general
        ''' section and, assign the start number and increment.</summary>
        Public Sub CreateExercises()
            ' Set the number of exercises in the Items collection
            Items.Clear()
            ' Items is emptied first, so regenerating discards every existing exercise. New
            ' exercises have no grid until CreateStructure runs, which is why both callers follow
            ' this with CreateStructure.
            Dim x As XYGraphsExercise
            ' ExerciseIndex is zero-based. A NumberOfExercises of zero or less leaves Items empty.
            ' CreateStructure and RefreshStructure cast every item to XYGraphsExercise, so Items
            ' must hold only what this loop adds.
            For i As Integer = 0 To NumberOfExercises - 1
                ' Create new exercise
                x = New XYGraphsExercise
                ' Assign the exercise number index
                x.ExerciseIndex = i
                ' Add the exercise to the collection
                Items.Add(x)
            Next
        End Sub

        ''' <summary>Assign the structure of the exercises.</summary>
        Public Sub CreateStructure()
            ' Exercises
            For Each x As XYGraphsExercise In Items
                ' Create the structure
                x.CreateStructure(Me.Columns, Me.Rows)
            Next
        End Sub

        ''' <summary>Refresh the structure format of the exercises.</summary>
        Public Sub RefreshStructure()
            ' Exercises for structure
            For Each x As XYGraphsExercise In Items
                ' Refresh the structure format
                x.RefreshStructureFormat(Appearance.MyFont, Appearance.MyColor, Appearance.MyKeyColor,
                                         Me.GraphSize, Me.XVisible, Me.XIncrement, Me.YVisible, Me.YIncrement,
                                         Me.GraphLineStyle, Me.GraphLineColor)
                ' Refresh the exercise number
                x.RefreshExerciseNumber(Numbering.MyFont, Numbering.MyColor)
            Next
            ' Exercises for dimensions
            For Each x As XYGraphsExercise In Items
                ' Calculate the dimensions
                x.CalculateDimensions()
            Next
        End Sub

#End Region

#Region " Formatting "

        ''' <summary>Apply a color change to the exercise set. Only colors applicable for this type of exercise will be changed.</summary>
        Public Overrides Sub ApplyColorChange(ByVal applyChangeTo As ColorChangeEnumeration, ByVal newColor As Color)
            ' The base applies its own colour changes first, and only the graph-line change is
            ' handled here. It only stores the setting; the graphs pick it up at the next
            ' RefreshStructure.
            MyBase.ApplyColorChange(applyChangeTo, newColor)
            ' Graph line color
            If applyChangeTo = ColorChangeEnumeration.ExerciseSets_GraphLines Then GraphLineColor = newColor
        End Sub

#End Region

#Region " Read/ Write "

        Public Overrides Function WriteElement(writer As XmlWriter) As XmlWriter
            If writer Is Nothing Then Throw New ArgumentNullException("writer")
            ' ---------------------------------------------------------------------------------------
            writer.WriteStartElement(ElementName, "http://www.zallalor.com")
            ' Settings are written inside the element before the base content. The element is
            ' closed only after the base has written, so the base output nests inside it. The
            ' category name "General" must match the one ReadElement uses.
            writer = XmlUtilities.WriteProperties(writer, Me, "General")
            ' Base
            writer = MyBase.WriteElement(writer)
            ' End document
            writer.WriteEndElement()
            ' Return the written to xml writer
            Return writer
        End Function

        ''' <summary>
        ''' Same settings as WriteElement but with no wrapping element. ReadOptions reads them back
        ''' under the same category name.
        ''' </summary>
        Public Overrides Function WriteOptions(writer As XmlWriter) As XmlWriter
            If writer Is Nothing Then Throw New ArgumentNullException("writer")
            ' ---------------------------------------------------------------------------------------
            writer = XmlUtilities.WriteProperties(writer, Me, "General")
            ' Base
            writer = MyBase.WriteOptions(writer)
            ' Return the written to xml writer
            Return writer
        End Function

        Public Overrides Sub ReadElement(ByVal iterator As XPathNodeIterator)
            ' A null iterator is ignored rather than rejected, unlike the writers, which throw on
            ' a null writer. Nothing is read and the current settings remain.
            If iterator Is Nothing Then Exit Sub
            ' ---------------------------------------------------------------------------------------
            ' Properties
            XmlUtilities.ReadProperties(iterator, Me, "General", False)
            ' Base
            MyBase.ReadElement(iterator)
        End Sub

        Public Overrides Sub ReadOptions(ByVal iterator As XPathNodeIterator)
            If iterator IsNot Nothing Then
                ' Properties
                XmlUtilities.ReadProperties(iterator, Me, "General", False)
                ' Base
                MyBase.ReadOptions(iterator)
            End If
        End Sub

#End Region

#Region " Edit "

        ''' <summary>Edit the selected exercise/ exercise part.</summary>
        Public Overrides Function EditItem(ByVal item As Item) As Boolean
            ' Returns False for a null item, a non-exercise item, or an exercise of another class.
            ' For an XYGraphsExercise it returns the result of its Edit, which always returns
            ' False.
            If item IsNot Nothing Then
                If item.ItemType = ItemTypeEnumeration.Exercise Then
                    ' Cast the item as an exercise
                    Dim exercise As XYGraphsExercise = TryCast(item, XYGraphsExercise)
                    If exercise IsNot Nothing Then
                        ' Edit the exercise and refresh the structure if changes were made
                        Return exercise.Edit()
                    End If
                End If
            End If
            Return False
        End Function

#End Region

#Region " Copy "

        ''' <summary>Clone the object.</summary>
        Public Overrides Function Clone() As Object
            ' The settings fields are all value types (Integer, Boolean, enums, Color), so the
            ' member-wise copy duplicates them. The copy is then passed to the Clone overload that
            ' takes an object.
            Dim copy As XYGraphs = DirectCast(MemberwiseClone(), XYGraphs)
            copy = CType(Clone(copy), XYGraphs)
            Return copy
        End Function

#End Region

    End Class

End Namespace
