' Builds fact-family worksheets from two user-set number ranges and a choice of operation kinds.
' ExerciseSetGenerate runs GenerateNewData to fill ValueSets, then CreateExercises wraps each
' value set in a FactFamiliesExercise, and CreateStructure has each exercise build its table.
' After a document is opened, ReadElement has already loaded ValueSets, so SetupAfterOpen only
' rebuilds the exercises and tables from them. ValueSets and Items are parallel lists matched by
' index, and Shuffle reorders both with one permutation to keep that pairing. Each exercise owns a
' table that it lays out, draws, and renders as an image answer.
Imports ZallaLor.MathResourceStudio7.Components
Imports ZallaLor.MathResourceStudio7.Items
Imports ZallaLor.MathResourceStudio7.Enumerations
Imports ZallaLor.MathResourceStudio7.MyMath
Imports System.ComponentModel
Imports System.Xml.XPath
Imports VisualHint.SmartPropertyGrid


Namespace BasicNumberOperations


    Public Class FactFamilies
        Inherits DocData.ExerciseSet

#Region "Properties"

        ''' <summary>
        ''' Holds one value set per exercise; CreateExercises turns entry i into Items(i), and
        ''' WriteElement/ReadElement persist this list.
        ''' </summary>
        Friend Property ValueSets As New ZallaLor.MathResourceStudio7.MyCollections.TCollection(Of FactFamiliesValueSet)


        ''' <summary>
        ''' Treated as bit flags: GetSelectedOperationArray tests each kind with And, so both kinds
        ''' can be selected at once.
        ''' </summary>
        Private _operation As FactFamiliesOperationEnumerations = FactFamiliesOperationEnumerations.AdditionSubtraction
        <Browsable(True), _
         PropertyValueDisplayedAs("Addition and Subtraction", "Multiplication and Division")> _
        Public Property Operation() As FactFamiliesOperationEnumerations
            Get
                Return _operation
            End Get
            Set(value As FactFamiliesOperationEnumerations)
                _operation = value
            End Set
        End Property


        ''' <summary>
        ''' Inclusive upper end of the first number; GenerateNewData passes it to the random
        ''' generator as high + 1 so the high value itself can be drawn.
        ''' </summary>
        Private _firstValueRangeHigh As Integer = 10
        <Browsable(True), _
         PropertyValidator(GetType(PropertyValidatorMinMax), 0, 99)> _
        Public Property FirstValueRangeHigh() As Integer
            Get
                Return _firstValueRangeHigh
            End Get
            Set(value As Integer)
                _firstValueRangeHigh = value
            End Set
        End Property


        ''' <summary>
        ''' Inclusive lower end of the first number; before use it goes through
        ''' Utilities.CheckMinValue together with the high end.
        ''' </summary>
        Private _firstValueRangeLow As Integer = 1
        <Browsable(True), _
         PropertyValidator(GetType(PropertyValidatorMinMax), 0, 99)> _
        Public Property FirstValueRangeLow() As Integer
            Get
                Return _firstValueRangeLow
            End Get
            Set(value As Integer)
                _firstValueRangeLow = value
            End Set
        End Property


        Private _secondValueRangeHigh As Integer = 10
        <Browsable(True), _
         PropertyValidator(GetType(PropertyValidatorMinMax), 0, 99)> _
        Public Property SecondValueRangeHigh() As Integer
            Get
                Return _secondValueRangeHigh
            End Get
            Set(value As Integer)
                _secondValueRangeHigh = value
            End Set
        End Property


        Private _secondValueRangeLow As Integer = 1
        <Browsable(True), _
         PropertyValidator(GetType(PropertyValidatorMinMax), 0, 99)> _
        Public Property SecondValueRangeLow() As Integer
            Get
                Return _secondValueRangeLow
            End Get
            Set(value As Integer)
                _secondValueRangeLow = value
            End Set
        End Property



        ''' <summary>
        ''' Fills the property grid in display order: the base class's initial properties, the
        ''' Operation checkboxes, then the First Value and Second Value subcategories each holding
        ''' high and low, and finally the base class's closing properties.
        ''' </summary>
        Public Overrides Sub GetProperties(propGrid As VisualHint.SmartPropertyGrid.PropertyGrid)

            If propGrid Is Nothing Then Throw New ArgumentNullException("propGrid")

            'Create appropriate property categories and properties in the property grid.
            Dim catRoot As PropertyEnumerator = Nothing
            Dim catCurrent As PropertyEnumerator = Nothing

            ' The returned root category is the parent for everything added below.
            catRoot = GetInitialProperties(propGrid)

            'Operations
            catCurrent = propGrid.AppendProperty(catRoot, 2, "Operation", Me, "Operation", "")
            catCurrent.Property.Feel = propGrid.GetRegisteredFeel("checkbox")
            catCurrent.Property.Value.Look = New PropertyCheckboxLook()
            ' Gives every checkbox option its own row; the two PropertyValueDisplayedAs labels
            ' make this multiplier 2.
            catCurrent.Property.HeightMultiplier = catCurrent.Property.Value.GetDisplayedValues().Length
            catCurrent.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate
            catCurrent.Property.Comment = "Sets the active operations. NOTE: If no operations are selected, the activity will default to the addition operation."

            Dim catPropCurrent As PropertyEnumerator = Nothing

            'First value range
            catCurrent = propGrid.AppendSubCategory(catRoot, 1, "First Value")

            catPropCurrent = propGrid.AppendProperty(catCurrent, 1, "Range High", Me, "FirstValueRangeHigh", "")
            catPropCurrent.Property.Comment = "Sets the high end of the value range. Valid values: 0 to 99."
            catPropCurrent.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate

            catPropCurrent = propGrid.AppendProperty(catCurrent, 1, "Range Low", Me, "FirstValueRangeLow", "")
            catPropCurrent.Property.Comment = "Sets the low end of the value range. Valid values: 0 to 99."
            catPropCurrent.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate

            'Second value range
            catCurrent = propGrid.AppendSubCategory(catRoot, 1, "Second Value")

            catPropCurrent = propGrid.AppendProperty(catCurrent, 1, "Range High", Me, "SecondValueRangeHigh", "")
            catPropCurrent.Property.Comment = "Sets the high end of the value range. Valid values: 0 to 99."
            catPropCurrent.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate

            catPropCurrent = propGrid.AppendProperty(catCurrent, 1, "Range Low", Me, "SecondValueRangeLow", "")
            catPropCurrent.Property.Comment = "Sets the low end of the value range. Valid values: 0 to 99."
            catPropCurrent.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate

            GetFinalProperties(propGrid)

        End Sub

#End Region

#Region "Constructors"

        ''' <summary>
        ''' Defaults: four exercises, no answer bank, and no answer lines or background grid.
        ''' ElementName becomes the XML element name in WriteElement.
        ''' </summary>
        Public Sub New()
            MyBase.New()
            ElementName = "BasicNumberOperations.FactFamilies"
            Name = "Fact Families"
            Instructions.Text = "Complete each family of facts."
            Title.Text = Name
            HasAnswerBank = False
            Appearance.HasAnswerLines = False
            Appearance.HasBackgroundGrid = False
            NumberOfExercises = 4
        End Sub

#End Region

#Region "Overridden Methods"

        ''' <summary>
        ''' The order matters: CreateExercises reads the freshly generated ValueSets, and
        ''' CreateStructure needs the Items it created.
        ''' </summary>
        Public Overrides Sub ExerciseSetGenerate()
            GenerateNewData()
            CreateExercises()
            CreateStructure()
            MyBase.ExerciseSetGenerate()
        End Sub

        ''' <summary>
        ''' ValueSets is already loaded from the file, so no new data is generated; tables are
        ''' rebuilt and given their fonts, colors and sizes before the base class lays out with the
        ''' given width.
        ''' </summary>
        Public Overrides Sub SetupAfterOpen(width As Integer)
            CreateExercises()
            CreateStructure()
            RefreshStructure()
            MyBase.SetupAfterOpen(width)
        End Sub

        ''' <summary>
        ''' Reformats and remeasures every table after the base refresh, so size changes from font
        ''' or color settings reach the layout.
        ''' </summary>
        Public Overrides Sub Refresh()
            MyBase.Refresh()
            RefreshStructure()
        End Sub

        Public Overrides Sub ExerciseSetUpdate()
            MyBase.ExerciseSetUpdate()
        End Sub

#End Region

#Region "Methods"

        ''' <summary>
        ''' Replaces ValueSets with NumberOfExercises new random pairs. Each exercise first picks an
        ''' operation kind, then draws up to 101 candidate pairs, keeping the first pair that is not
        ''' a duplicate.
        ''' </summary>
        Public Overrides Sub GenerateNewData()
            Dim v As FactFamiliesValueSet
            Dim validOpArray As New ArrayList

            validOpArray = GetSelectedOperationArray()

            If validOpArray.Count = 0 Then Exit Sub 'No valid operations. No data to generate.

            ' Old data and the duplicate count are cleared only after a usable operation list has
            ' been obtained.
            ValueSets.Clear()
            DuplicateCount = 0

            Dim firstLow As Integer = FirstValueRangeLow
            Dim firstHigh As Integer = FirstValueRangeHigh
            Dim secondLow As Integer = SecondValueRangeLow
            Dim secondHigh As Integer = SecondValueRangeHigh

            ' The low ends are reconciled with the high ends here; the property setters themselves
            ' accept any pair.
            firstLow = Utilities.CheckMinValue(firstLow, firstHigh)
            secondLow = Utilities.CheckMinValue(secondLow, secondHigh)

            Dim value1 As Integer, value2 As Integer, counter As Integer, item As Integer, opIndex As Integer
            For i As Integer = 0 To NumberOfExercises - 1

                v = New FactFamiliesValueSet()
                ' Picks one of the selected kinds at random; 0 means addition/subtraction and 1
                ' means multiplication/division, and the value is stored as FactFamilyType.
                opIndex = FormWorkspace.MyRandom.Next(0, validOpArray.Count)
                item = CType(validOpArray(opIndex), Integer)

                counter = 0
                Do
                    ' The + 1 makes the high end reachable; for example, a range of 1 to 10 calls
                    ' Next(1, 11).
                    value1 = FormWorkspace.MyRandom.Next(firstLow, firstHigh + 1)
                    value2 = FormWorkspace.MyRandom.Next(secondLow, secondHigh + 1)

                    'Value 1 and value 2 should be different
                    Dim retries As Integer = 0
                    ' Redraws only the second value, at most five times. If both ranges are 3 to
                    ' 3, the values stay equal and that pair is used anyway.
                    While value1 = value2
                        value2 = FormWorkspace.MyRandom.Next(secondLow, secondHigh + 1)
                        retries += 1
                        If (retries = 5) Then
                            Exit While
                        End If
                    End While

                    v.FactFamilyType = item
                    v.Value1 = value1
                    v.Value2 = value2
                    ' The solution must be computed before IsDuplicate, because ValueResult is one
                    ' of the fields it compares.
                    v.CalculateSolution()
                    If Not IsDuplicate(v) Then
                        ValueSets.Add(v)
                        Exit Do
                    Else
                        ' A duplicate is accepted only on the attempt where counter has reached
                        ' 100, which is the 101st try; it is then counted in DuplicateCount.
                        If counter = 100 Then
                            ValueSets.Add(v)
                            DuplicateCount += 1
                            Exit Do
                        End If
                    End If

                    counter += 1
                Loop While counter <= 100
            Next

            ' Only sets the flag; a run with no duplicates leaves ShowDuplicates as it was.
            If DuplicateCount > 0 Then ShowDuplicates = True

        End Sub

        ''' <summary>
        ''' Scans the sets generated so far for one with the same Value1, Value2 and ValueResult.
        ''' The comparison depends on order, so 3 and 5 does not match 5 and 3, and FactFamilyType
        ''' is not compared.
        ''' </summary>
        Private Function IsDuplicate(ByVal valueSet As FactFamiliesValueSet) As Boolean
            For index As Integer = 0 To ValueSets.Count - 1
                If ValueSets(index).Value1 = valueSet.Value1 AndAlso _
                    ValueSets(index).Value2 = valueSet.Value2 AndAlso _
                    ValueSets(index).ValueResult = valueSet.ValueResult Then Return True
            Next
            Return False
        End Function

        ''' <summary>
        ''' Converts the Operation flags into a list of kind codes: AdditionSubtraction gives 0 and
        ''' MultiplicationDivision gives 1. With both set the list is {0, 1}, and with none set it
        ''' is {0}.
        ''' </summary>
        Private Function GetSelectedOperationArray() As ArrayList
            Dim validOpArray As New ArrayList
            'Find out which operations were chosen by the user.
            If (Me.Operation And FactFamiliesOperationEnumerations.AdditionSubtraction) = FactFamiliesOperationEnumerations.AdditionSubtraction Then
                validOpArray.Add(0)
            End If
            If (Me.Operation And FactFamiliesOperationEnumerations.MultiplicationDivision) = FactFamiliesOperationEnumerations.MultiplicationDivision Then
                validOpArray.Add(1)
            End If

            'Make sure there's at least one.
            If validOpArray.Count = 0 Then validOpArray.Add(0) 'Default is addition

            Return validOpArray
        End Function


        ''' <summary>
        ''' Discards the current items and creates one exercise per value set; ExerciseIndex records
        ''' each exercise's position in ValueSets.
        ''' </summary>
        Public Sub CreateExercises()
            Dim index As Integer
            Dim fact As FactFamiliesExercise


            Me.Items.Clear()

            For index = 0 To ValueSets.Count - 1
                fact = New FactFamiliesExercise(ValueSets.Item(index))
                fact.ExerciseIndex = index
                Me.Items.Add(fact)
            Next

        End Sub

        Public Sub CreateStructure()
            Dim item As Exercise
            For Each item In Items
                item.CreateStructure()
            Next
        End Sub


        ''' <summary>
        ''' The loop variable is typed FactFamiliesExercise, so every entry in Items must be one.
        ''' All tables are formatted before any are measured, because CalculateDimensions reads the
        ''' table size that the formatting produced.
        ''' </summary>
        Public Sub RefreshStructure()
            Dim item As FactFamiliesExercise

            For Each item In Items
                item.RefreshStructureFormat(Appearance.MyFont, Appearance.MyColor, Appearance.MyKeyColor)
                item.RefreshExerciseNumber(Me.Numbering.MyFont, Me.Numbering.MyColor)
            Next

            For Each item In Items
                item.CalculateDimensions()
            Next

        End Sub

        ''' <summary>
        ''' Applies one scrambled order to both ValueSets and Items so each value set stays paired
        ''' with its exercise. For example, with the order 2, 0, 1, the old third entry of each list
        ''' becomes first.
        ''' </summary>
        Public Overrides Sub Shuffle()

            Dim tempValueSets As New MyCollections.TCollection(Of FactFamiliesValueSet)
            Dim tempItems As New ItemCollection
            ' The order is sized from ValueSets.Count and also indexes Items, so the two lists
            ' must be the same length.
            Dim order As MyCollections.TCollection(Of Integer) = Utilities.GetScrambledIntegers(ValueSets.Count)
            For index As Integer = 0 To ValueSets.Count - 1
                tempValueSets.Add(ValueSets(order(index)))
                tempItems.Add(CType(Me.Items(order(index)), Exercise))
            Next

            ValueSets.Clear()
            Me.Items.Clear()

            For Each v As FactFamiliesValueSet In tempValueSets
                ValueSets.Add(v)
            Next

            For Each e As Exercise In tempItems
                Me.Items.Add(e)
            Next

        End Sub

#Region "Reading/Writing"

        ''' <summary>
        ''' Writes the element named by ElementName containing the General properties, then the base
        ''' class content, then a ValueSets child holding every value set. ReadElement expects this
        ''' layout.
        ''' </summary>
        Public Overrides Function WriteElement(writer As Xml.XmlWriter) As Xml.XmlWriter
            If writer Is Nothing Then Throw New ArgumentNullException("writer")

            writer.WriteStartElement(ElementName, "http://www.zallalor.com")
            writer = XmlUtilities.WriteProperties(writer, Me, "General")

            writer = MyBase.WriteElement(writer)

            'Start valuesets
            writer.WriteStartElement("ValueSets", "http://www.zallalor.com")

            For Each v As FactFamiliesValueSet In ValueSets
                writer = v.WriteXml(writer)
            Next

            writer.WriteEndElement() 'Complete valuesets

            writer.WriteEndElement() 'Complete element

            Return writer
        End Function


        ''' <summary>
        ''' Saves only the settings, with no value sets, so loading them with ReadOptions does not
        ''' bring back any generated numbers.
        ''' </summary>
        Public Overrides Function WriteOptions(writer As Xml.XmlWriter) As Xml.XmlWriter
            If writer Is Nothing Then Throw New ArgumentNullException("writer")

            writer = XmlUtilities.WriteProperties(writer, Me, "General")
            writer = MyBase.WriteOptions(writer)

            Return writer
        End Function


        ''' <summary>
        ''' Reads in the same order that WriteElement writes. The value sets are found under the
        ''' first ValueSets element, at this node or below it, and each child element is read into a
        ''' new value set that is appended to ValueSets.
        ''' </summary>
        Public Overrides Sub ReadElement(iterator As XPathNodeIterator)

            If iterator IsNot Nothing Then

                'The iterator is already positioned at the starting node.
                XmlUtilities.ReadProperties(iterator, Me, "General", False)

                MyBase.ReadElement(iterator)

                'Read valueset elements if any
                Dim itValueSets As XPathNodeIterator
                ' The True argument lets the search match the current node itself as well as its
                ' descendants.
                itValueSets = iterator.Current.SelectDescendants("ValueSets", "http://www.zallalor.com", True)
                itValueSets.MoveNext()
                itValueSets = itValueSets.Current.SelectChildren(XPathNodeType.Element)

                If itValueSets.Count > 0 Then
                    Dim itVs As XPathNodeIterator
                    Dim valueSet As FactFamiliesValueSet
                    Do While itValueSets.MoveNext()
                        valueSet = New FactFamiliesValueSet()
                        ' Each value set reads its own fields from the child elements of its XML
                        ' node.
                        itVs = itValueSets.Current.SelectChildren(XPathNodeType.Element)
                        valueSet.ReadXml(itVs)
                        ValueSets.Add(valueSet)
                    Loop
                End If

            End If

        End Sub

        ''' <summary>
        ''' Reads back what WriteOptions writes: the General properties followed by the base class
        ''' options.
        ''' </summary>
        Public Overrides Sub ReadOptions(iterator As XPathNodeIterator)
            If iterator IsNot Nothing Then
                XmlUtilities.ReadProperties(iterator, Me, "General", False)
                MyBase.ReadOptions(iterator)
            End If
        End Sub

#End Region


        ''' <summary>
        ''' Returns False for a null item, for an item that is not an exercise, and for an exercise
        ''' of another type; otherwise it returns whether the editor dialog was confirmed.
        ''' </summary>
        Public Overrides Function EditItem(item As Items.Item) As Boolean
            If item Is Nothing Then Return False
            If item.ItemType = ItemTypeEnumeration.Exercise Then
                Dim e As FactFamiliesExercise
                e = TryCast(item, FactFamiliesExercise)
                If e Is Nothing Then Return False
                Return e.Edit()
            End If
            Return False
        End Function


        ''' <summary>
        ''' MemberwiseClone copies only the reference to ValueSets, so it is replaced with
        ''' ValueSets.Clone() before the base class's Clone overload finishes the copy.
        ''' </summary>
        Public Overrides Function Clone() As Object
            Dim fact As FactFamilies
            fact = DirectCast(MyBase.MemberwiseClone(), FactFamilies)

            fact.ValueSets = CType(ValueSets.Clone(), MyCollections.TCollection(Of FactFamiliesValueSet))

            'Call base class clone method.
            fact = CType(Clone(fact), FactFamilies)

            Return fact
        End Function

#End Region

    End Class



    ''' <summary>
    ''' Represents a fact entity.
    ''' </summary>
    Public Class FactFamiliesExercise
        Inherits Items.Exercise

#Region "Private Fields"

        ''' <summary>
        ''' The table that lays out and draws this family; CreateStructure fills it from m_ValueSet.
        ''' </summary>
        Private m_table As New FactFamiliesTable()
        Private m_ValueSet As New FactFamiliesValueSet()
        Private m_currentZoom As Single

#End Region

#Region "Constructor"

        ''' <summary>
        ''' The value set passed in is the one that Edit later changes and CreateStructure displays.
        ''' </summary>
        Public Sub New(ByVal valueSet As FactFamiliesValueSet)
            m_ValueSet = valueSet
        End Sub

#End Region

#Region "Overridden Methods"

        ''' <summary>
        ''' Rebuilds the table, then writes the values into it; this must run again after the values
        ''' change, as Edit does.
        ''' </summary>
        Public Overrides Sub CreateStructure()
            m_table.Build()
            m_table.ApplyItems(m_ValueSet)
        End Sub

        Public Sub RefreshStructureFormat(ByVal font As Drawing.Font, ByVal color As Drawing.Color, ByVal keyColor As Drawing.Color)
            ' A missing font falls back to a 12-point sans-serif font, so the table is always
            ' given a font.
            If font Is Nothing Then font = FontUtilities.GetFullStyleSansSerifFont(12)
            m_table.Refresh(font, color, keyColor)
        End Sub

        Public Overrides Sub CalculateDimensions()
            Me.InnerHeight = m_table.Height
            Me.InnerWidth = m_table.Width
            ' The outer width adds the exercise numbering area to the table width, while the
            ' height comes from the table alone.
            Me.OuterWidth = m_table.Width + Me.ExerciseNumberingAreaWidth
        End Sub

        Public Overrides Sub SetLocationLeft(left As Integer, columnWidth As Integer)
            MyBase.SetLocationLeft(left, columnWidth)
            ' Shifts the table right past the numbering area so the number label and the table do
            ' not overlap.
            m_table.SetLocationLeft(left + Me.ExerciseNumberingAreaWidth)
        End Sub

        Public Overrides Sub SetLocationTop(top As Integer)
            MyBase.SetLocationTop(top)
            ' Reads Me.Top after the base call, so the table uses the top value the base class has
            ' just set.
            m_table.SetLocationTop(Me.Top)
        End Sub

        Public Overrides Sub ApplyKeyColorChange(keyColor As Drawing.Color)
            m_table.RefreshKeyColor(keyColor)
        End Sub

        ''' <summary>
        ''' Only Value1 and Value2 can be edited; FactFamilyType stays the same. On OK the solution
        ''' is recalculated and the table rebuilt, so the new numbers appear.
        ''' </summary>
        Public Overrides Function Edit() As Boolean
            Using dlg As New FactFamiliesEditor()
            dlg.GroupBox1.Text = Me.ExerciseNumber.Text
            dlg.TextBox1.Text = CType(m_ValueSet.Value1, String)
            dlg.TextBox2.Text = CType(m_ValueSet.Value2, String)
            Dim result As Windows.Forms.DialogResult = dlg.ShowDialog()
            If result = Windows.Forms.DialogResult.OK Then
                m_ValueSet.Value1 = CType(dlg.TextBox1.Text, Integer)
                m_ValueSet.Value2 = CType(dlg.TextBox2.Text, Integer)
                m_ValueSet.CalculateSolution()
                Me.CreateStructure()
                Return True
            Else
                Return False
            End If
            End Using
        End Function

        ''' <summary>
        ''' Moves the exercise and its table by the same amount so they keep their relative
        ''' positions.
        ''' </summary>
        Public Overrides Sub AdjustLocationLeft(leftAdjustment As Integer)
            MyBase.AdjustLocationLeft(leftAdjustment)
            m_table.AdjustLocationLeft(leftAdjustment)
        End Sub

        ''' <summary>
        ''' Same as AdjustLocationLeft, applied to the vertical position.
        ''' </summary>
        Public Overrides Sub AdjustLocationTop(topAdjustment As Integer)
            MyBase.AdjustLocationTop(topAdjustment)
            m_table.AdjustLocationTop(topAdjustment)
        End Sub

        ''' <summary>
        ''' This exercise gives its answer as an image (AcquireImageSolutionSize and
        ''' AcquireImageSolution), so it has no text answer.
        ''' </summary>
        Public Overrides Function AcquireStringSolution() As String
            Return String.Empty
        End Function

        ''' <summary>
        ''' Moves the table to the origin before measuring, so the answer image can draw it at
        ''' offset 0, 0; this changes the table's stored location.
        ''' </summary>
        Public Overrides Function AcquireImageSolutionSize() As CumulativeAnswerBlockSizingInfo
            'Set location
            m_table.SetLocationLeftNoSpacing(0) : m_table.SetLocationTop(0)
            Dim s As New CumulativeAnswerBlockSizingInfo(m_table.Width, m_table.Height, True, 0, False)
            Return s
        End Function

        ''' <summary>
        ''' Draws at zoom 1 with the answer key shown and toPrinter set to False, matching the size
        ''' reported by AcquireImageSolutionSize.
        ''' </summary>
        Public Overrides Sub AcquireImageSolution(ByVal myGraphics As Drawing.Graphics)
            Dim sf As New Drawing.StringFormat()
            m_table.Draw(myGraphics, 0, 0, 1, sf, True, False)
        End Sub

        ''' <summary>
        ''' Replaces the copied references to the value set, the table and the number label with
        ''' their Clone() results.
        ''' </summary>
        Public Overrides Function Clone() As Object
            Dim exercise As FactFamiliesExercise
            exercise = DirectCast(MyBase.MemberwiseClone(), FactFamiliesExercise)
            exercise.m_ValueSet = CType(m_ValueSet.Clone(), FactFamiliesValueSet)
            exercise.m_table = CType(m_table.Clone(), FactFamiliesTable)
            exercise.ExerciseNumber = CType(Me.ExerciseNumber.Clone(), XLabel)
            Return exercise
        End Function

#End Region

#Region "Methods"

        ''' <summary>
        ''' Draws the number label and then the table with the same offsets and zoom; their own
        ''' stored positions keep them apart.
        ''' </summary>
        Public Overrides Sub Draw(graphics As Drawing.Graphics, _
                                  offsetLeft As Integer, _
                                  offsetTop As Integer, _
                                  zoom As Single, _
                                  myStringFormat As Drawing.StringFormat, _
                                  drawKey As Boolean, _
                                  toPrinter As Boolean)

            m_currentZoom = zoom

            Me.ExerciseNumber.Draw(graphics, offsetLeft, offsetTop, zoom, myStringFormat, drawKey, toPrinter)

            m_table.Draw(graphics, offsetLeft, offsetTop, zoom, myStringFormat, drawKey, toPrinter)
        End Sub


        ''' <summary>
        ''' Nothing is written per exercise; FactFamilies.WriteElement saves the value sets instead.
        ''' </summary>
        Public Overrides Function WriteXml(writer As Xml.XmlWriter) As Xml.XmlWriter
            Return Nothing
        End Function


#End Region

    End Class


End Namespace
