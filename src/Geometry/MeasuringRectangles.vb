' Builds worksheets of rectangles to be measured. Each rectangle's size is drawn at random within
' width and height limits given in 100ths of an inch. The answer key shows the measured width and
' height and, when chosen, the perimeter and area. MeasuringRectangles holds the settings and a
' list of value sets, one per exercise. ExerciseSetGenerate runs GenerateNewData, SetSolutions,
' CreateExercises and CreateStructure in that order, SetupAfterOpen runs the same chain on value
' sets read from XML, and index i of ValueSets and of Items belong together, which Shuffle
' preserves.
Imports ZallaLor.MathResourceStudio7.DocData
Imports ZallaLor.MathResourceStudio7.Items
Imports ZallaLor.MathResourceStudio7.MyCollections
Imports System.ComponentModel
Imports System.Drawing
Imports System.Drawing.Drawing2D
Imports System.Xml
Imports System.Xml.XPath
Imports VisualHint.SmartPropertyGrid
Imports ZallaLor.MathResourceStudio7.Enumerations

Namespace Geometry

    Public Class MeasuringRectangles
        Inherits ExerciseSet

        ''' <summary>
        ''' One value set per exercise, in the same order as Items; CreateExercises builds Items
        ''' from it and Shuffle reorders both lists together.
        ''' </summary>
        Private _valueSets As New TCollection(Of MeasuringRectanglesValueSet)
        ''' <summary>
        ''' Unit chosen in the grid from the values listed on MeasureToNearest; it is copied into
        ''' every value set before that set's dimensions are computed.
        ''' </summary>
        Private _measureToNearest As String = "cm"

        ''' <summary>
        ''' Flags for the optional perimeter and area answers; SetSolutions copies them into each
        ''' value set, and AcquireStringSolution and Draw test the copies, not these fields.
        ''' </summary>
        Private _perimeter As Boolean
        Private _area As Boolean

        ''' <summary>
        ''' Size limits in 100ths of an inch, as the grid comments state; the defaults give
        ''' rectangles from half an inch to two inches per side.
        ''' </summary>
        Private _maxWidth As Integer = 200
        Private _minWidth As Integer = 50
        Private _maxHeight As Integer = 200
        Private _minHeight As Integer = 50

        ''' <summary>
        ''' Read-only, so outside code can change the list's contents but not swap the list; Clone
        ''' replaces it through the field.
        ''' </summary>
        Public ReadOnly Property ValueSets As TCollection(Of MeasuringRectanglesValueSet)
            Get
                Return _valueSets
            End Get
        End Property

        ''' <summary>
        ''' The eight displayed values are the radio button options, and their count sets the row
        ''' height in GetProperties.
        ''' </summary>
        <Browsable(True), PropertyValueDisplayedAs("cm", "mm", "1", "1/2", "1/4", "1/8", "1/16", "1/32")>
        Public Property MeasureToNearest() As String
            Get
                Return _measureToNearest
            End Get
            Set(ByVal value As String)
                _measureToNearest = value
            End Set
        End Property

        <Browsable(True), PropertyValueDisplayedAs("", "")>
        Public Property Perimeter() As Boolean
            Get
                Return _perimeter
            End Get
            Set(ByVal value As Boolean)
                _perimeter = value
            End Set
        End Property

        <Browsable(True), PropertyValueDisplayedAs("", "")>
        Public Property Area() As Boolean
            Get
                Return _area
            End Get
            Set(ByVal value As Boolean)
                _area = value
            End Set
        End Property

        ''' <summary>
        ''' The validator holds each limit to 50 through 1300 on its own; the pairing of minimum and
        ''' maximum is handled in GenerateNewData.
        ''' </summary>
        <Browsable(True), PropertyValidator(GetType(PropertyValidatorMinMax), New Object() {50, 1300})>
        Public Property MaxWidth() As Integer
            Get
                Return _maxWidth
            End Get
            Set(ByVal value As Integer)
                _maxWidth = value
            End Set
        End Property

        <Browsable(True), PropertyValidator(GetType(PropertyValidatorMinMax), New Object() {50, 1300})>
        Public Property MinWidth() As Integer
            Get
                Return _minWidth
            End Get
            Set(ByVal value As Integer)
                _minWidth = value
            End Set
        End Property

        <Browsable(True), PropertyValidator(GetType(PropertyValidatorMinMax), New Object() {50, 1300})>
        Public Property MaxHeight() As Integer
            Get
                Return _maxHeight
            End Get
            Set(ByVal value As Integer)
                _maxHeight = value
            End Set
        End Property

        <Browsable(True), PropertyValidator(GetType(PropertyValidatorMinMax), New Object() {50, 1300})>
        Public Property MinHeight() As Integer
            Get
                Return _minHeight
            End Get
            Set(ByVal value As Integer)
                _minHeight = value
            End Set
        End Property

        ''' <summary>
        ''' Adds this set's settings between the base's GetInitialProperties and GetFinalProperties,
        ''' so the shared settings frame them. Each entry binds to a property of this object by its
        ''' name as a string, so renaming a property needs the matching string changed here too.
        ''' </summary>
        Public Overrides Sub GetProperties(ByVal propGrid As PropertyGrid)
            If propGrid Is Nothing Then
                Throw New ArgumentNullException("propGrid")
            End If

            Dim rootEnumerator As PropertyEnumerator = Nothing
            Dim propEnumerator As PropertyEnumerator = Nothing
            rootEnumerator = GetInitialProperties(propGrid)

            propEnumerator = propGrid.AppendProperty(rootEnumerator, 3, "Measure to Nearest", Me, "MeasureToNearest", "")
            propEnumerator.Property.Feel = propGrid.GetRegisteredFeel("radiobutton")
            propEnumerator.Property.Value.Look = New PropertyRadioButtonLook
            ' One row height per displayed value, eight in all, so each radio button gets its own
            ' line.
            propEnumerator.Property.HeightMultiplier = propEnumerator.Property.Value.GetDisplayedValues.Length
            ' A new unit changes every measured value, so this setting is tagged for a full
            ' regenerate rather than an update.
            propEnumerator.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate
            propEnumerator.Property.Comment = "Sets the measuring task."

            propEnumerator = propGrid.AppendProperty(rootEnumerator, 2, "Perimeter", Me, "Perimeter", "")
            propEnumerator.Property.Feel = propGrid.GetRegisteredFeel("checkbox")
            propEnumerator.Property.Value.Look = New PropertyCheckboxLook
            ' Perimeter and area only change the answers, and ExerciseSetUpdate recomputes those
            ' through SetSolutions without drawing new rectangles.
            propEnumerator.Property.Tag = PropertyTagEnumeration.ExerciseSetUpdate
            propEnumerator.Property.Comment = "Sets the additional task of calculating the perimeter of the rectangle."

            propEnumerator = propGrid.AppendProperty(rootEnumerator, 2, "Area", Me, "Area", "")
            propEnumerator.Property.Feel = propGrid.GetRegisteredFeel("checkbox")
            propEnumerator.Property.Value.Look = New PropertyCheckboxLook
            propEnumerator.Property.Tag = PropertyTagEnumeration.ExerciseSetUpdate
            propEnumerator.Property.Comment = "Sets the additional task of calculating the area of the rectangle."

            Dim subEnumerator As PropertyEnumerator = Nothing
            ' Width and Height each get a subcategory holding a Minimum and Maximum spinner bound
            ' to the matching limit; the limits are tagged for a regenerate because they change
            ' which sizes are drawn.
            propEnumerator = propGrid.AppendSubCategory(rootEnumerator, 1, "Width")
            subEnumerator = propGrid.AppendProperty(propEnumerator, 5, "Minimum", Me, "MinWidth", "")
            subEnumerator.Property.Feel = propGrid.GetRegisteredFeel("editupdown")
            subEnumerator.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate
            subEnumerator.Property.Comment = "Sets the minimum width of the rectangles as drawn on the page in 100ths of an inch (25 = 1/4 inch, 40 = 1 cm). Valid values: 50 to 1300"

            subEnumerator = propGrid.AppendProperty(propEnumerator, 5, "Maximum", Me, "MaxWidth", "")
            subEnumerator.Property.Feel = propGrid.GetRegisteredFeel("editupdown")
            subEnumerator.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate
            subEnumerator.Property.Comment = "Sets the maximum width of the rectangles as drawn on the page in 100ths of an inch (25 = 1/4 inch, 40 = 1 cm). Valid values: 50 to 1300"

            propEnumerator = propGrid.AppendSubCategory(rootEnumerator, 1, "Height")
            subEnumerator = propGrid.AppendProperty(propEnumerator, 5, "Minimum", Me, "MinHeight", "")
            subEnumerator.Property.Feel = propGrid.GetRegisteredFeel("editupdown")
            subEnumerator.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate
            subEnumerator.Property.Comment = "Sets the minimum height of the rectangles as drawn on the page in 100ths of an inch (25 = 1/4 inch, 40 = 1 cm). Valid values: 50 to 1300"

            subEnumerator = propGrid.AppendProperty(propEnumerator, 5, "Maximum", Me, "MaxHeight", "")
            subEnumerator.Property.Feel = propGrid.GetRegisteredFeel("editupdown")
            subEnumerator.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate
            subEnumerator.Property.Comment = "Sets the maximum height of the rectangles as drawn on the page in 100ths of an inch (25 = 1/4 inch, 40 = 1 cm). Valid values: 50 to 1300"

            GetFinalProperties(propGrid)
        End Sub

        ''' <summary>
        ''' Defaults for a new set: the answer bank is on, and the answer lines and background grid
        ''' are off.
        ''' </summary>
        Public Sub New()
            ElementName = "Geometry.MeasuringRectangles"
            Name = "Measuring Rectangles"
            Instructions.Text = "Measure the rectangles."
            Title.Text = Name
            HasAnswerBank = True
            Appearance.HasAnswerLines = False
            Appearance.HasBackgroundGrid = False
        End Sub

        ''' <summary>
        ''' Order matters: value sets need their dimensions before solutions are worked out,
        ''' solutions must exist before CreateExercises copies them into fraction labels, and
        ''' CreateStructure acts on the exercises CreateExercises has just made.
        ''' </summary>
        Public Overrides Sub ExerciseSetGenerate()
            GenerateNewData()
            SetSolutions()
            CreateExercises()
            CreateStructure()
            MyBase.ExerciseSetGenerate()
        End Sub

        ''' <summary>
        ''' Rebuilds from value sets loaded by ReadElement. SetDimensions reapplies the saved unit
        ''' to every set, the same solution, exercise and structure steps as a new set follow, and
        ''' RefreshStructure gives the new components their fonts and sizes before the base call
        ''' receives the width.
        ''' </summary>
        Public Overrides Sub SetupAfterOpen(ByVal width As Integer)
            SetDimensions()
            SetSolutions()
            CreateExercises()
            CreateStructure()
            RefreshStructure()
            MyBase.SetupAfterOpen(width)
        End Sub

        ''' <summary>
        ''' Reapplies fonts, colours and sizes to all exercises after the base refresh.
        ''' </summary>
        Public Overrides Sub Refresh()
            MyBase.Refresh()
            RefreshStructure()
        End Sub

        ''' <summary>
        ''' Recomputes only the answers from the current perimeter and area flags; the rectangles
        ''' and their order stay as they are.
        ''' </summary>
        Public Overrides Sub ExerciseSetUpdate()
            SetSolutions()
            MyBase.ExerciseSetUpdate()
        End Sub

        ''' <summary>
        ''' Fills ValueSets with NumberOfExercises rectangles whose measured size differs from every
        ''' earlier one, trying up to 1001 candidates per exercise before accepting a repeat.
        ''' </summary>
        Public Overrides Sub GenerateNewData()
            Dim exerciseData As MeasuringRectanglesValueSet
            Dim duplicateCounter As Integer

            ' Limits are copied into locals so the adjustment below does not change the saved
            ' properties.
            Dim minimumWidth As Integer = MinWidth
            Dim maximumWidth As Integer = MaxWidth
            Dim minimumHeight As Integer = MinHeight
            Dim maximumHeight As Integer = MaxHeight
            ' Random.Next throws when its lower bound is above its upper bound, so the minimum
            ' passed on must not exceed the maximum plus one; CheckMinValue adjusts each minimum
            ' against its maximum before use.
            minimumWidth = MyMath.Utilities.CheckMinValue(minimumWidth, maximumWidth)
            minimumHeight = MyMath.Utilities.CheckMinValue(minimumHeight, maximumHeight)
            ' Old sets are cleared first so IsDuplicate compares only against rectangles made in
            ' this run, and the duplicate count restarts at zero.
            ValueSets.Clear()
            DuplicateCount = 0
            Dim width As Integer, height As Integer
            For i As Integer = 0 To NumberOfExercises - 1
                duplicateCounter = 0
                Do
                    exerciseData = New MeasuringRectanglesValueSet
                    ' The upper bound of Random.Next is exclusive, hence the +1: with the defaults
                    ' 50 and 200, a width can be any whole number from 50 to 200.
                    width = FormWorkspace.MyRandom.Next(minimumWidth, maximumWidth + 1)
                    height = FormWorkspace.MyRandom.Next(minimumHeight, maximumHeight + 1)
                    exerciseData.MeasureToNearest = MeasureToNearest
                    exerciseData.BaseWidth = width
                    exerciseData.BaseHeight = height

                    ' Dimensions are set before the duplicate check because IsDuplicate compares
                    ' Width and Height, not the base sizes drawn above.
                    exerciseData.SetDimensions()
                    If Not IsDuplicate(exerciseData) Then
                        ValueSets.Add(exerciseData)
                        Exit Do
                    Else
                        ' Attempts run with duplicateCounter from 0 to 1000. On the attempt where
                        ' it is 1000, a duplicate is kept anyway and counted; the counter then
                        ' reaches 1001 and the loop ends, so every exercise gets a value set.
                        If duplicateCounter = 1000 Then
                            ValueSets.Add(exerciseData)
                            DuplicateCount += 1
                        End If
                    End If
                    duplicateCounter += 1
                Loop While duplicateCounter <= 1000
            Next

            ' ShowDuplicates is switched on here only when at least one forced duplicate was kept;
            ' it is never switched off in this method.
            If DuplicateCount > 0 Then
                ShowDuplicates = True
            End If
        End Sub

        ''' <summary>
        ''' Linear scan over the sets already added. A match needs both Width and Height equal, so a
        ''' 100 by 150 rectangle and a 150 by 100 one do not count as duplicates.
        ''' </summary>
        Private Function IsDuplicate(ByVal valueSet As MeasuringRectanglesValueSet) As Boolean
            For i As Integer = 0 To ValueSets.Count - 1
                If ValueSets(i).Width = valueSet.Width And ValueSets(i).Height = valueSet.Height Then
                    Return True
                End If
            Next i
            Return False
        End Function

        ''' <summary>
        ''' Used after loading: pushes the current unit into every set and has each one recompute
        ''' its dimensions.
        ''' </summary>
        Private Sub SetDimensions()
            For Each valueSet As MeasuringRectanglesValueSet In ValueSets
                valueSet.MeasureToNearest = MeasureToNearest
                valueSet.SetDimensions()
            Next
        End Sub

        ''' <summary>
        ''' Copies the perimeter and area flags into every value set and has each one recompute its
        ''' perimeter and area answers.
        ''' </summary>
        Private Sub SetSolutions()
            For Each valueSet As MeasuringRectanglesValueSet In ValueSets
                valueSet.Area = Area
                valueSet.Perimeter = Perimeter
                valueSet.CalculatePerimeterArea()
            Next
        End Sub

        ''' <summary>
        ''' Replaces all items with one exercise per value set. ExerciseIndex records the position,
        ''' which EditItem later uses as the answer bank slot.
        ''' </summary>
        Public Sub CreateExercises()
            Items.Clear()
            Dim index As Integer
            Dim exercise As MeasuringRectanglesExercise
            For index = 0 To ValueSets.Count - 1
                exercise = New MeasuringRectanglesExercise(ValueSets(index))
                exercise.ExerciseIndex = index
                Items.Add(exercise)
            Next
        End Sub

        ''' <summary>
        ''' Gives each exercise its fixed formatting, here the centre alignment of the perimeter and
        ''' area labels.
        ''' </summary>
        Public Sub CreateStructure()
            For Each exercise As Exercise In Items
                exercise.CreateStructure()
            Next
        End Sub

        ''' <summary>
        ''' Formats every exercise with the appearance font, a reduced font at 70% of its size, and
        ''' the key colour, then numbers it and computes its size; for a 12 point font, the reduced
        ''' font is 8.4 point.
        ''' </summary>
        Public Sub RefreshStructure()
            Dim exercise As MeasuringRectanglesExercise
            Dim exerciseFont As Font = Appearance.MyFont
            Dim sizeFactor As Single = exerciseFont.Size * 0.7
            Dim reducedFont As New Font(exerciseFont.FontFamily, sizeFactor, exerciseFont.Style)
            For Each exercise In Items
                exercise.RefreshStructureFormat(exerciseFont, reducedFont, Appearance.MyKeyColor)
                exercise.RefreshExerciseNumber(Numbering.MyFont, Numbering.MyColor)
                exercise.CalculateDimensions()
            Next
            ' Only the font created here is disposed; the appearance font stays owned by
            ' Appearance.
            reducedFont.Dispose()
        End Sub

        ''' <summary>
        ''' Reorders value sets and items with the same scrambled index list, so each value set
        ''' stays beside its exercise.
        ''' </summary>
        Public Overrides Sub Shuffle()
            Dim tempExerciseSetData As New TCollection(Of MeasuringRectanglesValueSet)
            Dim tempItems As New ItemCollection
            Dim tempExercise As Exercise
            Dim scrambledIntegers As TCollection(Of Integer) = MyMath.Utilities.GetScrambledIntegers(ValueSets.Count)

            For index As Integer = 0 To ValueSets.Count - 1
                ' Each entry of the scrambled list names a source position: if it holds 2, 0, 1,
                ' the new order is old entries 2, 0, 1 in both collections.
                tempExerciseSetData.Add(ValueSets.Item(scrambledIntegers(index)))
                tempItems.Add(Items.Item(scrambledIntegers(index)))
            Next
            ' Both collections are refilled from the copies, since they had to be read by index
            ' while the new order was being built.
            ValueSets.Clear()
            Items.Clear()

            For Each valueSet As MeasuringRectanglesValueSet In tempExerciseSetData
                ValueSets.Add(valueSet)
            Next

            For Each item As Item In tempItems
                tempExercise = DirectCast(item, Exercise)
                Items.Add(tempExercise)
            Next
        End Sub

        ''' <summary>
        ''' Writes the set as one element holding the General properties, then the base content,
        ''' then a ValueSets element with one child per value set; ReadElement reads them back in
        ''' that order.
        ''' </summary>
        Public Overrides Function WriteElement(ByVal writer As System.Xml.XmlWriter) As System.Xml.XmlWriter
            If writer Is Nothing Then
                Throw New ArgumentNullException("writer")
            End If
            writer.WriteStartElement(ElementName, "http://www.zallalor.com")
            writer = XmlUtilities.WriteProperties(writer, Me, "General")
            writer = MyBase.WriteElement(writer)
            writer.WriteStartElement("ValueSets", "http://www.zallalor.com")
            For Each exerciseData As MeasuringRectanglesValueSet In ValueSets
                writer = exerciseData.WriteXml(writer)
            Next
            ' The first end closes ValueSets, and the second closes the set's own element.
            writer.WriteEndElement()
            writer.WriteEndElement()
            Return writer
        End Function

        ''' <summary>
        ''' Saves the General properties and the base options without any value sets.
        ''' </summary>
        Public Overrides Function WriteOptions(ByVal writer As XmlWriter) As XmlWriter
            If writer Is Nothing Then
                Throw New ArgumentNullException("writer")
            End If
            writer = XmlUtilities.WriteProperties(writer, Me, "General")

            writer = MyBase.WriteOptions(writer)

            Return writer

        End Function

        ''' <summary>
        ''' Reads the settings and base content. Each child element of the first ValueSets
        ''' descendant then becomes a value set, read from that child's own elements and added to
        ''' the end of ValueSets.
        ''' </summary>
        Public Overrides Sub ReadElement(ByVal iterator As XPathNodeIterator)
            ' A missing iterator leaves the set unchanged.
            If iterator Is Nothing Then Exit Sub

            XmlUtilities.ReadProperties(iterator, Me, "General", False)

            MyBase.ReadElement(iterator)

            Dim list As XPathNodeIterator
            Dim data As XPathNodeIterator
            ' Only the first ValueSets element found is used; MoveNext positions the iterator on
            ' it before its children are selected.
            list = iterator.Current.SelectDescendants("ValueSets", "http://www.zallalor.com", True)
            list.MoveNext()
            list = list.Current.SelectChildren(XPathNodeType.Element)
            If list.Count > 0 Then
                Dim valueSet As MeasuringRectanglesValueSet
                While list.MoveNext
                    valueSet = New MeasuringRectanglesValueSet
                    data = list.Current.SelectChildren(XPathNodeType.Element)
                    valueSet.ReadXml(data)
                    ValueSets.Add(valueSet)
                End While

            End If

        End Sub

        ''' <summary>
        ''' Counterpart of WriteOptions: it reads the settings and base options only, with no value
        ''' sets.
        ''' </summary>
        Public Overrides Sub ReadOptions(ByVal iterator As XPathNodeIterator)
            If iterator Is Nothing Then
                Exit Sub
            End If

            XmlUtilities.ReadProperties(iterator, Me, "General", False)
            MyBase.ReadOptions(iterator)

        End Sub

        ''' <summary>
        ''' Edits one exercise through its dialog. When the edit is accepted, that exercise's answer
        ''' bank entry is replaced with its new solution string. Returns False for anything that is
        ''' not a MeasuringRectanglesExercise and when the edit is not accepted.
        ''' </summary>
        Public Overrides Function EditItem(ByVal item As Items.Item) As Boolean

            If item Is Nothing Then Return False
            If item.ItemType <> ItemTypeEnumeration.Exercise Then Return False
            Dim exercise As MeasuringRectanglesExercise = TryCast(item, MeasuringRectanglesExercise)
            If exercise Is Nothing Then Return False

            If exercise.Edit Then
                AnswerBank.ChangeAnswerBank(exercise.ExerciseIndex, exercise.AcquireStringSolution)
                Return True
            End If
            Return False
        End Function

        ''' <summary>
        ''' MemberwiseClone copies only references, so the value set collection reference is
        ''' replaced by the collection's own Clone result; the copy is then passed through the
        ''' one-argument Clone overload, and that result is returned.
        ''' </summary>
        Public Overrides Function Clone() As Object
            Dim ClonedExerciseSet As MeasuringRectangles = DirectCast(Me.MemberwiseClone(), MeasuringRectangles)
            ClonedExerciseSet._valueSets = DirectCast(Me.ValueSets.Clone, TCollection(Of MeasuringRectanglesValueSet))
            ClonedExerciseSet = DirectCast(Clone(ClonedExerciseSet), MeasuringRectangles)
            Return ClonedExerciseSet
        End Function

    End Class

    ''' <summary>
    ''' Lays out and draws one rectangle with its answers. The fraction labels are filled from the
    ''' value set when the exercise is built or edited. Positions come from SetLocationLeft and
    ''' SetLocationTop after CalculateDimensions has sized everything.
    ''' </summary>
    Public Class MeasuringRectanglesExercise
        Inherits Items.Exercise

        ''' <summary>
        ''' The parameterless constructor keeps this empty value set; the other constructor replaces
        ''' it with the one passed in.
        ''' </summary>
        Private mValueSet As New MeasuringRectanglesValueSet
        Private mFractionWidth As New Components.XFractionLabel
        Private mFractionHeight As New Components.XFractionLabel
        Private mFractionPerimeter As New Components.XFractionLabel
        Private mFractionArea As New Components.XFractionLabel
        ''' <summary>
        ''' The drawn rectangle, sized from the value set's Width and Height in
        ''' RefreshStructureFormat.
        ''' </summary>
        Private mRectangle As New Components.XRectangle
        Private mLabelPerimeter As New Components.XLabel
        Private mLabelArea As New Components.XLabel

        Public Sub New()
            MyBase.New()
        End Sub

        ''' <summary>
        ''' The labels are filled at once so a new exercise shows the value set's current solutions.
        ''' </summary>
        Public Sub New(ByVal valueSet As MeasuringRectanglesValueSet)
            MyBase.New()
            mValueSet = valueSet
            UpdateFraction()
        End Sub

        ''' <summary>
        ''' Copies the numerator, denominator and whole part of each of the four solutions into its
        ''' label; this must run again whenever the solutions change, as Edit does.
        ''' </summary>
        Private Sub UpdateFraction()
            mFractionWidth.SetValues(mValueSet.SolutionWidth.Numerator, mValueSet.SolutionWidth.Denominator, mValueSet.SolutionWidth.CardinalNumber)
            mFractionHeight.SetValues(mValueSet.SolutionHeight.Numerator, mValueSet.SolutionHeight.Denominator, mValueSet.SolutionHeight.CardinalNumber)
            mFractionPerimeter.SetValues(mValueSet.SolutionPerimeter.Numerator, mValueSet.SolutionPerimeter.Denominator, mValueSet.SolutionPerimeter.CardinalNumber)
            mFractionArea.SetValues(mValueSet.SolutionArea.Numerator, mValueSet.SolutionArea.Denominator, mValueSet.SolutionArea.CardinalNumber)
        End Sub

        Public Overrides Sub CreateStructure()
            mLabelPerimeter.Alignment = StringAlignment.Center
            mLabelArea.Alignment = StringAlignment.Center
        End Sub

        ''' <summary>
        ''' Sizes the rectangle from the value set and styles every key item. The fraction labels
        ''' get both the full and the reduced font, and the two text labels get their words from
        ''' resources.
        ''' </summary>
        Public Sub RefreshStructureFormat(ByVal font As Font, ByVal reducedFont As Font, ByVal keyColor As Color)
            mRectangle.Width = mValueSet.Width
            mRectangle.Height = mValueSet.Height
            mFractionWidth.Update(font, reducedFont, keyColor, keyColor)
            mFractionHeight.Update(font, reducedFont, keyColor, keyColor)
            mFractionPerimeter.Update(font, reducedFont, keyColor, keyColor)
            mFractionArea.Update(font, reducedFont, keyColor, keyColor)
            mLabelPerimeter.Text = My.Resources.Resources.LabelPerimeter
            mLabelPerimeter.Font = font
            mLabelPerimeter.Color = keyColor
            mLabelArea.Text = My.Resources.Resources.LabelArea
            mLabelArea.Font = font
            mLabelArea.Color = keyColor
        End Sub

        ''' <summary>
        ''' Child sizes are computed first because the inner width and height are built from them.
        ''' </summary>
        Public Overrides Sub CalculateDimensions()
            mFractionWidth.CalculateDimensions()
            mFractionHeight.CalculateDimensions()
            mFractionPerimeter.CalculateDimensions()
            mFractionArea.CalculateDimensions()
            mLabelPerimeter.CalculateDimensions()
            mLabelArea.CalculateDimensions()
            Me.CalculateInnerWidth()
            Me.CalculateInnerHeight()
        End Sub

        ''' <summary>
        ''' The height answer sits to the right of the rectangle, so it adds to the width. A 150
        ''' wide rectangle with a 40 wide label and a 30 wide numbering area gives an inner width of
        ''' 190 and an outer width of 220.
        ''' </summary>
        Private Sub CalculateInnerWidth()
            Dim innerWidth As Integer = mRectangle.Width
            innerWidth += mFractionHeight.Width
            Me.InnerWidth = innerWidth
            Me.OuterWidth = innerWidth + Me.ExerciseNumberingAreaWidth
        End Sub

        ''' <summary>
        ''' The width answer sits under the rectangle, so its height adds to the rectangle's height.
        ''' </summary>
        Private Sub CalculateInnerHeight()
            Me.InnerHeight = mRectangle.Height + mFractionWidth.Height
        End Sub

        ''' <summary>
        ''' Places components from left to right after the numbering area. The perimeter and area
        ''' rows are centred on the rectangle using the wider of the two rows, so both rows start at
        ''' the same x.
        ''' </summary>
        Public Overrides Sub SetLocationLeft(ByVal left As Integer, ByVal columnWidth As Integer)
            MyBase.SetLocationLeft(left, columnWidth)

            Dim innerLeft As Integer = left + Me.ExerciseNumberingAreaWidth
            mRectangle.Left = innerLeft
            mFractionHeight.SetHorizontalLeft(innerLeft + mRectangle.Width)
            ' Centres the width answer under the rectangle: an inner left of 130, a rectangle
            ' width of 200 and a label width of 40 give 130 + 100 - 20 = 210.
            mFractionWidth.SetHorizontalLeft(innerLeft + mRectangle.Width \ 2 - mFractionWidth.Width \ 2)

            ' Each row is its label, a one-unit gap, then its fraction; the same gap is used when
            ' the fractions are placed below.
            Dim labelPerimeterWidth As Integer = mFractionPerimeter.Width + mLabelPerimeter.ExactWidth() + 1
            Dim labelAreaWidth As Integer = mFractionArea.Width + mLabelArea.ExactWidth() + 1
            Dim textLeft As Integer

            If labelPerimeterWidth > labelAreaWidth Then
                textLeft = innerLeft + mRectangle.Width \ 2 - labelPerimeterWidth \ 2
            Else
                textLeft = innerLeft + mRectangle.Width \ 2 - labelAreaWidth \ 2
            End If

            mLabelPerimeter.Left = textLeft
            mFractionPerimeter.SetHorizontalLeft(textLeft + mLabelPerimeter.ExactWidth() + 1)
            mLabelArea.Left = textLeft
            mFractionArea.SetHorizontalLeft(textLeft + mLabelArea.ExactWidth() + 1)

        End Sub

        ''' <summary>
        ''' The rectangle top is the exercise top. The height answer is centred on its right side
        ''' and the width answer sits just below it; the perimeter row ends at the middle line and
        ''' the area row starts there.
        ''' </summary>
        Public Overrides Sub SetLocationTop(ByVal top As Integer)
            MyBase.SetLocationTop(top)
            mRectangle.Top = top
            mFractionHeight.SetLocationTop(mRectangle.Top + mRectangle.Height \ 2 - mFractionHeight.Height \ 2)
            mFractionWidth.SetLocationTop(mRectangle.Top + mRectangle.Height)
            mFractionPerimeter.SetLocationTop(mRectangle.Top + mRectangle.Height \ 2 - mFractionPerimeter.Height)
            mFractionArea.SetLocationTop(mRectangle.Top + mRectangle.Height \ 2)
            ' Each label takes the top of its fraction's whole-number part, so the text and the
            ' number line up.
            mLabelPerimeter.Top = mFractionPerimeter.CardinalNumber.Top
            mLabelArea.Top = mFractionArea.CardinalNumber.Top
        End Sub

        ''' <summary>
        ''' Recolours only the key items; the rectangle and the exercise number keep their colours.
        ''' </summary>
        Public Overrides Sub ApplyKeyColorChange(ByVal keyColor As System.Drawing.Color)
            mFractionHeight.SetColor(keyColor)
            mFractionWidth.SetColor(keyColor)
            mFractionPerimeter.SetColor(keyColor)
            mFractionArea.SetColor(keyColor)
            mLabelPerimeter.Color = keyColor
            mLabelArea.Color = keyColor
        End Sub

        ''' <summary>
        ''' Shows the base width and height for editing. On OK with numeric entries, it recomputes
        ''' dimensions, then perimeter and area, then the labels, and reports whether anything
        ''' changed.
        ''' </summary>
        Public Overrides Function Edit() As Boolean
            Using editForm As New MeasuringRectanglesEditor

            editForm.GroupBox1.Text = ExerciseNumber.Text

            ' The boxes hold the base sizes, the same values GenerateNewData draws at random.
            editForm.TextBox1.Text = CStr(mValueSet.BaseWidth)
            editForm.TextBox2.Text = CStr(mValueSet.BaseHeight)

            Dim dr As DialogResult = editForm.ShowDialog

            If dr = DialogResult.OK Then
                ' A box that is empty or not a number is handled as a cancel; otherwise both
                ' boxes are read as whole numbers in 100ths of an inch, the unit used by the size limits.
                If IsNumeric(editForm.TextBox1.Text) AndAlso IsNumeric(editForm.TextBox2.Text) Then
                    mValueSet.BaseWidth = CInt(editForm.TextBox1.Text)
                    mValueSet.BaseHeight = CInt(editForm.TextBox2.Text)

                    ' Dimensions first, then perimeter and area, then the labels, following the
                    ' same order as generation.
                    mValueSet.SetDimensions()
                    mValueSet.CalculatePerimeterArea()

                    UpdateFraction()
                    Return True
                Else
                    Return False
                End If
            Else
                Return False
            End If
            End Using

        End Function

        ''' <summary>
        ''' Builds the answer bank text, its parts following the value set's flags: with perimeter
        ''' on and area off, it reads W=… H=… P=….
        ''' </summary>
        Public Overrides Function AcquireStringSolution() As String

            Dim solution As String = String.Empty

            solution = "W=" & mValueSet.SolutionWidth.ToString & " H=" & mValueSet.SolutionHeight.ToString
            If mValueSet.Perimeter Then
                solution = solution & " P=" & mValueSet.SolutionPerimeter.ToString
            End If
            If mValueSet.Area Then
                solution = solution & " A=" & mValueSet.SolutionArea.ToString
            End If

            Return solution
        End Function

        ''' <summary>
        ''' Shifts every positioned component by the same amount, so the layout from SetLocationLeft
        ''' holds without recomputing.
        ''' </summary>
        Public Overrides Sub AdjustLocationLeft(ByVal leftAdjustment As Integer)
            MyBase.AdjustLocationLeft(leftAdjustment)
            mFractionHeight.AdjustLocationLeft(leftAdjustment)
            mFractionWidth.AdjustLocationLeft(leftAdjustment)
            mFractionPerimeter.AdjustLocationLeft(leftAdjustment)
            mFractionArea.AdjustLocationLeft(leftAdjustment)
            mLabelPerimeter.Left += leftAdjustment
            mLabelArea.Left += leftAdjustment
            mRectangle.Left += leftAdjustment

        End Sub

        ''' <summary>
        ''' Same as the horizontal shift: every component moves down by the same amount and keeps
        ''' its place relative to the rectangle.
        ''' </summary>
        Public Overrides Sub AdjustLocationTop(ByVal topAdjustment As Integer)
            MyBase.AdjustLocationTop(topAdjustment)
            mFractionHeight.AdjustLocationTop(topAdjustment)
            mFractionWidth.AdjustLocationTop(topAdjustment)
            mFractionPerimeter.AdjustLocationTop(topAdjustment)
            mFractionArea.AdjustLocationTop(topAdjustment)
            mLabelPerimeter.Top += topAdjustment
            mLabelArea.Top += topAdjustment
            mRectangle.Top += topAdjustment
        End Sub

        ''' <summary>
        ''' Replaces each shallow-copied reference, including the value set and the exercise number,
        ''' with the result of that member's own Clone.
        ''' </summary>
        Public Overrides Function Clone() As Object
            Dim cloned As MeasuringRectanglesExercise
            cloned = DirectCast(Me.MemberwiseClone(), MeasuringRectanglesExercise)
            cloned.mValueSet = DirectCast(mValueSet.Clone(), MeasuringRectanglesValueSet)
            cloned.mRectangle = DirectCast(Me.mRectangle.Clone(), Components.XRectangle)
            cloned.mFractionWidth = DirectCast(mFractionWidth.Clone(), Components.XFractionLabel)
            cloned.mFractionHeight = DirectCast(mFractionHeight.Clone(), Components.XFractionLabel)
            cloned.mFractionPerimeter = DirectCast(Me.mFractionPerimeter.Clone(), Components.XFractionLabel)
            cloned.mFractionArea = DirectCast(Me.mFractionArea.Clone(), Components.XFractionLabel)
            cloned.mLabelPerimeter = DirectCast(Me.mLabelPerimeter.Clone(), Components.XLabel)
            cloned.mLabelArea = DirectCast(Me.mLabelArea.Clone(), Components.XLabel)
            cloned.ExerciseNumber = DirectCast(ExerciseNumber.Clone(), Components.XLabel)
            Return cloned
        End Function

        ''' <summary>
        ''' The exercise number and rectangle are always drawn. The answers are drawn only with the
        ''' key, and the perimeter and area rows only when their flags are set in the value set.
        ''' </summary>
        Public Overrides Sub Draw(ByVal graphics As Graphics, ByVal offsetLeft As Integer, ByVal offsetTop As Integer, ByVal zoom As Single, ByVal myStringFormat As System.Drawing.StringFormat, ByVal drawKey As Boolean, ByVal toPrinter As Boolean)
            ExerciseNumber.Draw(graphics, offsetLeft, offsetTop, zoom, myStringFormat, drawKey, toPrinter)
            If drawKey Then
                mFractionHeight.Draw(graphics, offsetLeft, offsetTop, zoom, myStringFormat, drawKey, toPrinter)
                mFractionWidth.Draw(graphics, offsetLeft, offsetTop, zoom, myStringFormat, drawKey, toPrinter)
                If mValueSet.Perimeter Then
                    mFractionPerimeter.Draw(graphics, offsetLeft, offsetTop, zoom, myStringFormat, drawKey, toPrinter)
                    mLabelPerimeter.Draw(graphics, offsetLeft, offsetTop, zoom, myStringFormat, drawKey, toPrinter)
                End If
                If mValueSet.Area Then
                    mFractionArea.Draw(graphics, offsetLeft, offsetTop, zoom, myStringFormat, drawKey, toPrinter)
                    mLabelArea.Draw(graphics, offsetLeft, offsetTop, zoom, myStringFormat, drawKey, toPrinter)
                End If
            End If
            mRectangle.Draw(graphics, offsetLeft, offsetTop, zoom)
        End Sub

        Public Overrides Function WriteXml(ByVal writer As XmlWriter) As XmlWriter
            Return Nothing
        End Function

    End Class

End Namespace
