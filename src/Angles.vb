Imports ZallaLor.MathResourceStudio7.Enumerations
Imports ZallaLor.MathResourceStudio7.MyCollections
Imports ZallaLor.MathResourceStudio7.Items
Imports ZallaLor.MathResourceStudio7.MyMath
Imports ZallaLor.MathResourceStudio7.DocData
Imports System.Xml
Imports System.Xml.XPath

''' <summary>
''' Exercise set for classifying and measuring angles.
''' </summary>
''' <remarks></remarks>
Public Class Angles
    Inherits ExerciseSet

#Region "Class Fields and Properties"
    ''' <summary>
    ''' Collection of module specific parameters used to generate the exercises.
    ''' </summary>
    ''' <remarks></remarks>
    Public ReadOnly Property ValueSets() As TCollection(Of AnglesValueSet)

    ''' <summary>
    ''' Sets the specific task for this activity.
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    <System.ComponentModel.Browsable(True)>
    <VisualHint.SmartPropertyGrid.PropertyValueDisplayedAs("Classify", "Measure", "Classify and Measure")>
    Public Property Task() As AnglesTaskEnumeration

    ''' <summary>
    ''' Sets the angle type generated (Inside, outside or combination of both).
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    <System.ComponentModel.Browsable(True)>
    <VisualHint.SmartPropertyGrid.PropertyValueDisplayedAs("Inside", "Outside", "Inside and Outside")>
    Public Property AngleType() As AnglesEnumeration

    ''' <summary>
    ''' Sets the increment parameters for the generated angle degrees.
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    <System.ComponentModel.Browsable(True)>
    <VisualHint.SmartPropertyGrid.PropertyValueDisplayedAs("1 Degree", "5 Degrees", "10 Degrees", "15 Degrees")>
    Public Property Increments() As AnglesIncrementEnumeration

    ''' <summary>
    ''' Sets the size of the space in which the angle is drawn in 100ths of an inch (25 = 1/4 inch, 40 = 1 cm). Valid range is 50 to 500.
    ''' </summary>
    ''' 
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks>
    ''' Only the size of the angle is changed by this setting, the actual number of degrees stays the same.
    ''' </remarks>
    <System.ComponentModel.Browsable(True)>
    <VisualHint.SmartPropertyGrid.PropertyValidator(GetType(VisualHint.SmartPropertyGrid.PropertyValidatorMinMax), 50, 500)>
    Public Property AngleSize() As Integer

#End Region

#Region "Constructors"
    Public Overrides Sub GetProperties(ByVal propGrid As VisualHint.SmartPropertyGrid.PropertyGrid)
        If propGrid Is Nothing Then Throw (New ArgumentNullException("propGrid"))
        Dim propEnum As VisualHint.SmartPropertyGrid.PropertyEnumerator = Nothing
        Dim pe As VisualHint.SmartPropertyGrid.PropertyEnumerator = Nothing
        Dim myLook As VisualHint.SmartPropertyGrid.PropertyLook
        Dim myFeel As VisualHint.SmartPropertyGrid.PropertyFeel
        propEnum = GetInitialProperties(propGrid)

        pe = propGrid.AppendProperty(propEnum, 3, "Task", Me, "Task", "")
        myFeel = propGrid.GetRegisteredFeel("radiobutton")
        pe.Property.Feel = myFeel
        myLook = New VisualHint.SmartPropertyGrid.PropertyRadioButtonLook
        pe.Property.Value.Look = myLook
        ' Row height is the number of displayed choices (3 for Task, 4 for Increments), so every
        ' radio button is visible.
        pe.Property.HeightMultiplier = pe.Property.Value.GetDisplayedValues.Length
        pe.Property.Tag = PropertyTagEnumeration.ExerciseSetUpdate
        pe.Property.Comment = "Sets the specific task for this activity."

        pe = propGrid.AppendProperty(propEnum, 3, "Angle Type", Me, "AngleType", "")
        myFeel = propGrid.GetRegisteredFeel("radiobutton")
        pe.Property.Feel = myFeel
        myLook = New VisualHint.SmartPropertyGrid.PropertyRadioButtonLook
        pe.Property.Value.Look = myLook
        pe.Property.HeightMultiplier = pe.Property.Value.GetDisplayedValues.Length
        ' Angle Type and Increments select the sweep ranges in GenerateNewData, so they are tagged
        ' for regeneration, unlike Task, which only needs solutions recalculated.
        pe.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate
        pe.Property.Comment = "Sets the angle type."

        pe = propGrid.AppendProperty(propEnum, 3, "Increments", Me, "Increments", "")
        myFeel = propGrid.GetRegisteredFeel("radiobutton")
        pe.Property.Feel = myFeel
        myLook = New VisualHint.SmartPropertyGrid.PropertyRadioButtonLook
        pe.Property.Value.Look = myLook
        pe.Property.HeightMultiplier = pe.Property.Value.GetDisplayedValues.Length
        pe.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate
        pe.Property.Comment = "Sets the increment parameters for the generated angle degrees."

        pe = propGrid.AppendProperty(propEnum, 5, "Angle Size", Me, "AngleSize", "")
        pe.Property.Feel = propGrid.GetRegisteredFeel("editupdown")
        ' Angle Size is only passed to RefreshStructureFormat for drawing, so it is tagged Refresh
        ' and the degrees stay the same.
        pe.Property.Tag = PropertyTagEnumeration.Refresh
        pe.Property.Comment = "Sets the size of the space in which the angle is drawn in 100ths of an inch (25 = 1/4 inch, 40 = 1 cm). Valid range is 50 to 500."

        GetFinalProperties(propGrid)
    End Sub

    ''' <summary>
    ''' Default constructor sets initial values.
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub New()
        MyBase.New()

        _valueSets = New TCollection(Of AnglesValueSet)
        _task = AnglesTaskEnumeration.ClassifyAndMeasure
        _angleType = AnglesEnumeration.InsideAndOutside
        _increments = AnglesIncrementEnumeration.Degrees5
        ' 160 hundredths of an inch is 1.6 inches, inside the 50 to 500 range that the grid
        ' validator enforces.
        _angleSize = 160

        Me.ElementName = "Angles"
        Me.Name = "Angles"
        Me.Instructions.Text = "Classify and measure the angles."
        Me.Title.Text = Me.Name
        Me.HasAnswerBank = True
        Me.Appearance.HasBackgroundGrid = False
    End Sub
#End Region

#Region "Class Methods"
    ''' <summary>
    ''' Creates the exercises based on value sets.
    ''' </summary>
    ''' <remarks></remarks>
    Public Overrides Sub ExerciseSetGenerate()
        ' Order matters: solutions are computed on the new value sets, exercises are built from
        ' those value sets, and structure from the exercises, with the base generate last.
        Me.GenerateNewData()
        Me.SetSolutions()
        Me.CreateExercises()
        Me.CreateStructure()
        MyBase.ExerciseSetGenerate()
    End Sub

    Public Overrides Sub SetupAfterOpen(width As Integer)
        ' Opening a file rebuilds exercises from the value sets read from XML, without generating
        ' new angles or recalculating solutions. The value sets do not keep Task, so it is handed on
        ' to them as generation does, for an edit's CalculateSolution.
        For Each myValueSet As AnglesValueSet In ValueSets
            myValueSet.Task() = Me.Task
        Next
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
    ''' Recalculates solutions and refreshes structure.
    ''' </summary>
    Public Overrides Sub ExerciseSetUpdate()
        ' Only solutions change here and the angles are kept, so a Task change does not redraw the
        ' random values.
        Me.SetSolutions()
        MyBase.ExerciseSetUpdate()
    End Sub

    ''' <summary>
    ''' Generates value sets to create exercises.
    ''' </summary>
    ''' <remarks></remarks>
    Public Overrides Sub GenerateNewData()
        Dim myValueSet As AnglesValueSet
        Dim myAngleBase As Integer
        Dim mySweep As Integer
        Dim tries As Integer
        Dim isDuplicate As Boolean
        With Me.ValueSets
            .Clear()
            ' DuplicateCount restarts with each generation, but ShowDuplicates is only ever set to
            ' True here and is not cleared by this method.
            Me.DuplicateCount = 0
            For index As Integer = 0 To NumberOfExercises - 1
                tries = 0
                Do
                    'assign angle sweep values
                    Select Case Me.AngleType
                        Case AnglesEnumeration.Inside
                            Select Case Me.Increments
                                Case AnglesIncrementEnumeration.Degrees1
                                    ' Random.Next excludes its upper bound, so inside sweeps run 1
                                    ' to 179, and the stepped cases give 5 to 175, 10 to 170 and
                                    ' 15 to 165. A straight 180 is never produced.
                                    mySweep = FormWorkspace.MyRandom.Next(1, 180)
                                Case AnglesIncrementEnumeration.Degrees5
                                    mySweep = FormWorkspace.MyRandom.Next(1, 36) * 5
                                Case AnglesIncrementEnumeration.Degrees10
                                    mySweep = FormWorkspace.MyRandom.Next(1, 18) * 10
                                Case AnglesIncrementEnumeration.Degrees15
                                    mySweep = FormWorkspace.MyRandom.Next(1, 12) * 15
                                Case Else
                                    mySweep = FormWorkspace.MyRandom.Next(1, 180)
                            End Select
                        Case AnglesEnumeration.Outside
                            Select Case Me.Increments
                                Case AnglesIncrementEnumeration.Degrees1
                                    ' Outside sweeps run 181 to 359. The stepped cases give 185 to
                                    ' 355 (37×5 to 71×5), 190 to 350 and 195 to 345.
                                    mySweep = FormWorkspace.MyRandom.Next(181, 360)
                                Case AnglesIncrementEnumeration.Degrees5
                                    mySweep = FormWorkspace.MyRandom.Next(37, 72) * 5
                                Case AnglesIncrementEnumeration.Degrees10
                                    mySweep = FormWorkspace.MyRandom.Next(19, 36) * 10
                                Case AnglesIncrementEnumeration.Degrees15
                                    mySweep = FormWorkspace.MyRandom.Next(13, 24) * 15
                                Case Else
                                    mySweep = FormWorkspace.MyRandom.Next(181, 360)
                            End Select
                        Case AnglesEnumeration.InsideAndOutside
                            Select Case Me.Increments
                                Case AnglesIncrementEnumeration.Degrees1
                                    ' The combined range is 1 to 359, or 5 to 355, 10 to 350 and
                                    ' 15 to 345 when stepped. 0 and 360 never occur.
                                    mySweep = FormWorkspace.MyRandom.Next(1, 360)
                                Case AnglesIncrementEnumeration.Degrees5
                                    mySweep = FormWorkspace.MyRandom.Next(1, 72) * 5
                                Case AnglesIncrementEnumeration.Degrees10
                                    mySweep = FormWorkspace.MyRandom.Next(1, 36) * 10
                                Case AnglesIncrementEnumeration.Degrees15
                                    mySweep = FormWorkspace.MyRandom.Next(1, 24) * 15
                                Case Else
                                    mySweep = FormWorkspace.MyRandom.Next(1, 360)
                            End Select
                    End Select

                    'base is always one of four quadrant values
                    Select Case FormWorkspace.MyRandom.Next(4)
                        Case 0
                            myAngleBase = 0
                        Case 1
                            myAngleBase = 90
                        Case 2
                            myAngleBase = 180
                        Case 3
                            myAngleBase = 270
                    End Select

                    'check for duplicates
                    For i As Integer = 0 To index - 1
                        ' A duplicate needs both base and sweep to match, so one sweep can appear
                        ' at up to four rotations. Inside at 15 degrees allows 11 sweeps × 4 bases
                        ' = 44 distinct angles, so asking for more forces duplicates.
                        If myAngleBase = .Item(i).AngleBase And mySweep = .Item(i).AngleSweep Then
                            isDuplicate = True
                            Exit For
                        End If
                        isDuplicate = False
                    Next

                    If Not isDuplicate Then
                        'if not duplicate fill structure
                        myValueSet = New AnglesValueSet
                        myValueSet.AngleBase = myAngleBase
                        myValueSet.AngleSweep = mySweep
                        .Add(myValueSet)
                        Exit Do
                    ElseIf tries = 1000 Then
                        'duplicate but tries exceeded
                        'fill structure
                        myValueSet = New AnglesValueSet
                        myValueSet.AngleBase = myAngleBase
                        myValueSet.AngleSweep = mySweep
                        .Add(myValueSet)
                        ' The tries check comes before the increment, so an exercise gets 1001
                        ' draws before a duplicate is kept. Each kept duplicate is counted and
                        ' turns on ShowDuplicates below.
                        Me.DuplicateCount += 1
                        Exit Do
                    End If
                    tries += 1
                Loop
            Next
            If Me.DuplicateCount > 0 Then Me.ShowDuplicates = True
        End With
    End Sub

    ''' <summary>
    ''' Transfers values from the value sets to the exercises for drawing.
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub SetSolutions()
        For Each myValueSet As AnglesValueSet In ValueSets
            ' Task is copied onto each value set first so that CalculateSolution works from the
            ' current Task.
            myValueSet.Task() = Me.Task
            myValueSet.CalculateSolution()
        Next
    End Sub

    ''' <summary>
    ''' Creates Exercises from the ValueSets collection.
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub CreateExercises()
        Dim index As Integer
        Dim myExercise As AnglesExercise
        Me.Items.Clear()
        For index = 0 To Me.ValueSets.Count - 1
            ' ExerciseIndex records the position, and EditItem uses it to update the matching
            ' answer bank entry.
            myExercise = New AnglesExercise(Me.ValueSets.Item(index))
            myExercise.ExerciseIndex = index
            Me.Items.Add(myExercise)
        Next
    End Sub

    ''' <summary>
    ''' Create structure (but not format) for each item.
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub CreateStructure()
        For Each myexercise As Exercise In Items
            myexercise.CreateStructure()
        Next
    End Sub

    ''' <summary>
    ''' Sets structure format and answer line and refreshes structure.
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub RefreshStructure()
        ' Every item is cast to AnglesExercise, so Items must hold only that type or the loop
        ' throws InvalidCastException.
        For Each myExercise As AnglesExercise In Me.Items
            myExercise.RefreshStructureFormat(Me.Appearance.MyFont, Me.Appearance.MyColor, Me.Appearance.MyKeyColor, Me.AngleSize)
            myExercise.RefreshExerciseNumber(Numbering.MyFont, numbering.MyColor)
            myExercise.CalculateDimensions()
        Next
        ' Answer lines are set only after every item is refreshed, because the common width is
        ' taken from all items.
        Me.SetAnswerLines()
    End Sub

    ''' <summary>
    ''' Sets the same length answer line for all exercises.
    ''' </summary>
    Public Sub SetAnswerLines()
        Dim width As Integer
        Dim totalwidth As Integer
        ' The first pass finds the widest answer label, and the second gives that width to every
        ' item so all lines match. With no items the width stays 0.
        For Each myitem As Exercise In Items
            width = myitem.AcquireAnswerLabelWidth()
            If width > totalwidth Then totalwidth = width
        Next
        For Each myitem As Exercise In Items
            myitem.AnswerLineWidth = totalwidth
            myitem.SetAnswerLineOptions(Me.Appearance.AnswerLines)
        Next
    End Sub

    ''' <summary>
    ''' Creates a unique random order for the value sets and corresponding exercises.
    ''' </summary>
    Public Overrides Sub Shuffle()
        Dim tempValueSets As TCollection(Of AnglesValueSet) = New TCollection(Of AnglesValueSet)
        Dim tempItems As New ItemCollection
        ' One permutation indexes both collections, which keeps value set i paired with exercise
        ' i. Items must therefore hold at least as many entries as ValueSets.
        Dim myList As TCollection(Of Integer) = MyMath.Utilities.GetScrambledIntegers(Me.ValueSets.Count)
        For i As Integer = 0 To Me.ValueSets.Count - 1
            tempValueSets.Add(Me.ValueSets.Item(myList.Item(i)))
            tempItems.Add(Me.Items.Item(myList.Item(i)))
        Next
        ' The copies are made before clearing because the current collections are the source of
        ' the new order.
        Me.ValueSets.Clear()
        Me.Items.Clear()
        For Each myValueSet As AnglesValueSet In tempValueSets
            Me.ValueSets.Add(myValueSet)
        Next
        For Each myExercise As Exercise In tempItems
            Me.Items.Add(myExercise)
        Next
    End Sub

    ''' <summary>
    ''' Writes XML code for the element.
    ''' </summary>
    ''' <param name="writer">XmlWriter to write code.</param>
    ''' <remarks>Overrides the default WriteElement to write code for all properties and the contents of the child value sets.</remarks>
    Public Overrides Function WriteElement(writer As XmlWriter) As XmlWriter
        If writer Is Nothing Then Throw New ArgumentNullException(NameOf(writer))
        ' Write order is properties, base items, then ValueSets, and ReadElement reads them back
        ' in the same order.
        writer.WriteStartElement(Me.ElementName, "http://www.zallalor.com")
        'properties
        writer = XmlUtilities.WriteProperties(writer, Me, "General")
        'items
        writer = MyBase.WriteElement(writer)
        'value sets
        writer.WriteStartElement("ValueSets", "http://www.zallalor.com")
        For Each myValue As AnglesValueSet In ValueSets
            writer = myValue.WriteXml(writer)
        Next
        writer.WriteEndElement()
        writer.WriteEndElement()
        Return writer
    End Function

    ''' <summary>
    ''' Writes XML code for the document's Options element.
    ''' </summary>
    ''' <param name="writer">XmlWriter to write code.</param>
    ''' <remarks>Overrides the default WriteOptions to write code for all properties.</remarks>
    Public Overrides Function WriteOptions(writer As XmlWriter) As XmlWriter
        If writer Is Nothing Then Throw New ArgumentNullException(NameOf(writer))
        'options
        writer = XmlUtilities.WriteProperties(writer, Me, "General")
        writer = MyBase.WriteOptions(writer)
        Return writer
    End Function

    ''' <summary>
    ''' Reads XML code for the element.
    ''' </summary>
    ''' <param name="iterator">XPathNodeIterator releative to the element.</param>
    ''' <remarks>Overrides the default ReadElement to read code for all properties and the contents of the child value sets.</remarks>
    Public Overrides Sub ReadElement(iterator As XPathNodeIterator)
        If iterator Is Nothing Then Exit Sub
        XmlUtilities.ReadProperties(iterator, Me, "General", False)
        MyBase.ReadElement(iterator)
        ' Each child element under ValueSets becomes one AnglesValueSet, read from its own child
        ' elements and added in document order.
        Dim it As XPathNodeIterator = iterator.Current.SelectDescendants("ValueSets", "http://www.zallalor.com", True)
        it.MoveNext()
        it = it.Current.SelectChildren(XPathNodeType.Element)
        If it.Count > 0 Then
            Dim valueNode As XPathNodeIterator
            Dim myValue As AnglesValueSet
            While it.MoveNext
                myValue = New AnglesValueSet()
                valueNode = it.Current.SelectChildren(XPathNodeType.Element)
                myValue.ReadXml(valueNode)
                ValueSets.Add(myValue)
            End While
        End If
    End Sub

    ''' <summary>
    ''' Reads XML code for the document's Options.
    ''' </summary>
    ''' <param name="iterator">XPathNodeIterator at the options element.</param>
    ''' <remarks>Overrides the default ReadOptions to read code for properties.</remarks>
    Public Overrides Sub ReadOptions(iterator As XPathNodeIterator)
        If iterator Is Nothing Then Exit Sub
        XmlUtilities.ReadProperties(iterator, Me, "General", False)
        MyBase.ReadOptions(iterator)
    End Sub

    ''' <summary>
    ''' Allows editing of an exercise item through an in-place editor.
    ''' </summary>
    ''' <param name="item">Exercise item to edit.</param>
    ''' <returns>True if edited, False otherwise.</returns>
    ''' <remarks></remarks>
    Public Overrides Function EditItem(ByVal item As Item) As Boolean
        If item Is Nothing Then Return False
        If item.ItemType <> ItemTypeEnumeration.Exercise Then Return False
        Dim myExercise As AnglesExercise = TryCast(item, AnglesExercise)
        If myExercise Is Nothing Then Return False
        If myExercise.Edit() Then
            ' Only a confirmed edit updates the answer bank, at the exercise's ExerciseIndex and
            ' with its new solution string. A cancelled edit returns False.
            AnswerBank.ChangeAnswerBank(myExercise.ExerciseIndex, myExercise.AcquireStringSolution())
            Return True
        End If
        Return False
    End Function

    ''' <summary>
    ''' Returns a deep copy of this instance.
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Overrides Function Clone() As Object
        ' MemberwiseClone shares the ValueSets collection reference, so it is replaced by a cloned
        ' collection before Clone(that) completes the copy. Without this, the copy and the
        ' original would edit the same value sets.
        Dim that As Angles = CType(Me.MemberwiseClone, Angles)
        that._valueSets = CType(Me.ValueSets.Clone, TCollection(Of AnglesValueSet))
        that = CType(Me.Clone(that), Angles)
        Return that
    End Function
#End Region

End Class
