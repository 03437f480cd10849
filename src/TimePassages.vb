' Builds and manages a set of clock exercises: each one pairs a random starting time with a
' randomly drawn later hour, is stored as a value set, and becomes one exercise item.
' ExerciseSetGenerate runs the full pipeline. GenerateNewData fills ValueSets, SetSolutions and
' SetOptions annotate each set, CreateExercises wraps each set in an exercise, and CreateStructure
' builds it; RefreshStructure later applies the diameter, fonts and colors. ValueSets and Items
' are kept parallel by index, which Shuffle and EditItem depend on. Options and value sets are
' saved and restored through the XML writer and XPath reader overrides.
Imports System.ComponentModel
Imports VisualHint.SmartPropertyGrid

Public Class TimePassages
    Inherits DocData.ExerciseSet

#Region "Private Fields (8) "

    ''' <summary>
    ''' One value set per exercise, in the same order as Items; CreateExercises builds Items from
    ''' this collection.
    ''' </summary>
    Private _valueSets As New MyCollections.TCollection(Of TimePassagesValueSet)
    Private _task As TimePassagesTaskEnumeration = TimePassagesTaskEnumeration.TimeFuture
    ''' <summary>
    ''' The defaults draw the later hour from 1 to 6 inclusive (see GetNextTime).
    ''' </summary>
    Private _rangeHigh As Integer = 6
    Private _rangeLow As Integer = 1
    Private _increments As TimePassagesIncrementEnumeration = TimePassagesIncrementEnumeration.Minute1
    ''' <summary>
    ''' Although typed as an enumeration, this value is read as a set of bit flags by
    ''' SelectedClockFaceArray, so several faces can be chosen at once.
    ''' </summary>
    Private _clockFace As TimePassagesClockFaceEnumerations = TimePassagesClockFaceEnumerations.Standard
    Private _clockDiameter As Integer = 140
    Private _showSeconds As Boolean

#End Region 'Private Fields

#Region "Constructors (1) "

    Public Sub New()

        ElementName = "TimePassages"
        Name = "Time Passages"
        Instructions.Text = "Draw the clock hands to show the passage of time."
        Title.Text = Name
        HasAnswerBank = False
        Appearance.HasAnswerLines = False
        Appearance.HasBackgroundGrid = False
    End Sub

#End Region 'Constructors

#Region "Properties (8) "

    Public ReadOnly Property ValueSets() As MyCollections.TCollection(Of TimePassagesValueSet)
        Get
            Return _valueSets
        End Get
    End Property

    <Browsable(True)>
    <PropertyValueDisplayedAs("What time will it be?", "What time was it?", "Mixed")>
    Public Property Task() As TimePassagesTaskEnumeration
        Get
            Return _task
        End Get
        Set(ByVal Value As TimePassagesTaskEnumeration)
            _task = Value
        End Set
    End Property

    <Browsable(True)>
    <PropertyValidator(GetType(PropertyValidatorMinMax), 0, 23)>
    Public Property RangeHigh() As Integer
        Get
            Return _rangeHigh
        End Get
        Set(ByVal Value As Integer)
            _rangeHigh = Value
        End Set
    End Property

    <Browsable(True)>
    <PropertyValidator(GetType(PropertyValidatorMinMax), 0, 23)>
    Public Property RangeLow() As Integer
        Get
            Return _rangeLow
        End Get
        Set(ByVal Value As Integer)
            _rangeLow = Value
        End Set
    End Property

    <Browsable(True)>
    <PropertyValueDisplayedAs("1 Minute", "5 Minutes", "10 Minutes", "15 Minutes", "30 Minutes", "60 Minutes")>
    Public Property Increments() As TimePassagesIncrementEnumeration
        Get
            Return _increments
        End Get
        Set(ByVal Value As TimePassagesIncrementEnumeration)
            _increments = Value
        End Set
    End Property

    <Browsable(True)>
    <PropertyValueDisplayedAs("Standard", "Minimal", "Roman Numeral", "No Minute Ticks")>
    Public Property ClockFace() As TimePassagesClockFaceEnumerations
        Get
            Return _clockFace
        End Get
        Set(ByVal Value As TimePassagesClockFaceEnumerations)
            _clockFace = Value
        End Set
    End Property

    <Browsable(True)>
    <PropertyValidator(GetType(PropertyValidatorMinMax), 50, 400)>
    Public Property ClockDiameter() As Integer
        Get
            Return _clockDiameter
        End Get
        Set(ByVal Value As Integer)
            _clockDiameter = Value
        End Set
    End Property

    <Browsable(True)>
    <PropertyValueDisplayedAs("", "")>
    Public Property ShowSeconds() As Boolean
        Get
            Return _showSeconds
        End Get
        Set(ByVal Value As Boolean)
            _showSeconds = Value
        End Set
    End Property

#End Region 'Properties

#Region "Methods (22) "

    ' Public Methods (16) 

    Public Overrides Sub ExerciseSetGenerate()
        ' Order matters: solutions and options are computed on the freshly generated value sets,
        ' and exercises are built from those sets before their structure is created.
        Me.GenerateNewData()
        Me.SetSolutions()
        Me.SetOptions()
        Me.CreateExercises()
        Me.CreateStructure()
        MyBase.ExerciseSetGenerate()
    End Sub

    Public Overrides Sub ExerciseSetUpdate()
        ' Regenerates nothing. It recomputes solutions and redraws the clock face per set, so the
        ' ShowSeconds and ClockFace changes it serves keep the existing times.
        SetSolutions()
        SetOptions()
        MyBase.ExerciseSetUpdate()
    End Sub

    Public Overrides Sub Refresh()
        MyBase.Refresh()
        ' Runs after the base refresh so the clock sizing and formatting applied to each exercise
        ' are the last ones set.
        RefreshStructure()
    End Sub

    Public Overrides Sub GetProperties(ByVal propGrid As VisualHint.SmartPropertyGrid.PropertyGrid)
        If propGrid Is Nothing Then
            Throw New ArgumentNullException("propGrid")
        End If

        Dim property1 As VisualHint.SmartPropertyGrid.PropertyEnumerator = Nothing
        Dim property2 As VisualHint.SmartPropertyGrid.PropertyEnumerator = Nothing

        property1 = GetInitialProperties(propGrid)

        ' Task, both hour bounds, increments and Show Seconds are tagged ExerciseSetGenerate
        ' because GenerateNewData reads them. Clock Face is tagged ExerciseSetUpdate because only
        ' SetOptions reads it. Diameter is tagged Refresh because only RefreshStructure uses it.
        property2 = propGrid.AppendProperty(property1, 3, "Task", Me, "Task", "")
        property2.Property.Feel = propGrid.GetRegisteredFeel("radiobutton")
        property2.Property.Value.Look = New VisualHint.SmartPropertyGrid.PropertyRadioButtonLook()
        ' Makes the row tall enough to show every radio option: three for Task, six for
        ' Increments.
        property2.Property.HeightMultiplier = property2.Property.Value.GetDisplayedValues.Length
        property2.Property.Tag = Enumerations.PropertyTagEnumeration.ExerciseSetGenerate
        property2.Property.Comment = "Sets the task for the exercises."

        property2 = propGrid.AppendProperty(property1, 1, "Hours Range High", Me, "RangeHigh", "")
        property2.Property.Comment = "Sets the high end of the value range. Value range: 0 - 23"
        property2.Property.Tag = Enumerations.PropertyTagEnumeration.ExerciseSetGenerate

        property2 = propGrid.AppendProperty(property1, 1, "Hours Range Low", Me, "RangeLow", "")
        property2.Property.Comment = "Sets the low end of the value range. Value range: 0 - 23"
        property2.Property.Tag = Enumerations.PropertyTagEnumeration.ExerciseSetGenerate

        property2 = propGrid.AppendProperty(property1, 3, "Increments", Me, "Increments", "")
        property2.Property.Feel = propGrid.GetRegisteredFeel("radiobutton")
        property2.Property.Value.Look = New VisualHint.SmartPropertyGrid.PropertyRadioButtonLook()
        property2.Property.HeightMultiplier = property2.Property.Value.GetDisplayedValues.Length
        property2.Property.Tag = Enumerations.PropertyTagEnumeration.ExerciseSetGenerate
        property2.Property.Comment = "Sets the increments for the generated time."

        property2 = propGrid.AppendProperty(property1, 2, "Show Seconds", Me, "ShowSeconds", "")
        property2.Property.Feel = propGrid.GetRegisteredFeel("checkbox")
        property2.Property.Value.Look = New VisualHint.SmartPropertyGrid.PropertyCheckboxLook()
        property2.Property.Tag = Enumerations.PropertyTagEnumeration.ExerciseSetGenerate
        property2.Property.Comment = "Determines whether seconds are included in the time."

        property2 = propGrid.AppendProperty(property1, 2, "Clock Face", Me, "ClockFace", "")
        ' A checkbox feel fits because ClockFace is treated as combinable flags; each ticked box
        ' adds one face to the random pool.
        property2.Property.Feel = propGrid.GetRegisteredFeel("checkbox")
        property2.Property.Value.Look = New VisualHint.SmartPropertyGrid.PropertyCheckboxLook()
        property2.Property.HeightMultiplier = property2.Property.Value.GetDisplayedValues.Length
        property2.Property.Tag = Enumerations.PropertyTagEnumeration.ExerciseSetUpdate
        property2.Property.Comment = "Sets the style of clock face. NOTE: If no clock faces are selected, the activity will default to the standard clock face."

        property2 = propGrid.AppendProperty(property1, 5, "Clock Diameter", Me, "ClockDiameter", "")
        property2.Property.Feel = propGrid.GetRegisteredFeel("editupdown")
        property2.Property.Tag = Enumerations.PropertyTagEnumeration.Refresh
        property2.Property.Comment = "Sets the diameter of the clock in 100ths of an inch (25 = 1/4 inch, 40 = 1 cm). Valid range is 50 to 400."

        Me.GetFinalProperties(propGrid)
    End Sub

    Public Overrides Sub SetupAfterOpen(ByVal width As Integer)
        ' Value sets already come from the file, so GenerateNewData and SetOptions are skipped and
        ' the stored times and faces are kept; only solutions and exercise items are rebuilt.
        Me.SetSolutions()
        Me.CreateExercises()
        Me.CreateStructure()
        RefreshStructure()
        MyBase.SetupAfterOpen(width)
    End Sub

    Public Sub CreateExercises()
        ' Items is rebuilt from scratch, and each exercise's ExerciseIndex matches its position in
        ' ValueSets.
        Me.Items.Clear()

        Dim i As Integer
        Dim exercise As TimePassagesExercise

        For i = 0 To ValueSets.Count - 1
            exercise = New TimePassagesExercise(ValueSets(i))
            exercise.ExerciseIndex = i
            Me.Items.Add(exercise)
        Next
    End Sub

    Public Sub CreateStructure()
        For Each exercise As Items.Exercise In Me.Items
            exercise.CreateStructure()
        Next
    End Sub

    Public Overrides Sub Shuffle()
        Dim tempValueSets As New MyCollections.TCollection(Of TimePassagesValueSet)()
        Dim tempItems As New Items.ItemCollection()
        ' One permutation is applied to both collections so each exercise stays paired with its
        ' value set. This relies on Items holding one exercise per value set, in the same order,
        ' as CreateExercises builds it.
        Dim randomNumbers As MyCollections.TCollection(Of Integer) = MyMath.Utilities.GetScrambledIntegers(Me.ValueSets.Count)

        Dim i As Integer
        For i = 0 To Me.ValueSets.Count - 1
            tempValueSets.Add(Me.ValueSets(randomNumbers(i)))
            tempItems.Add(Me.Items(randomNumbers(i)))
        Next

        ' The reordered entries are copied back into the existing collection objects rather than
        ' replacing them, so other references to ValueSets and Items see the new order.
        Me.ValueSets.Clear()
        Me.Items.Clear()

        For Each valueSet As TimePassagesValueSet In tempValueSets
            Me.ValueSets.Add(valueSet)
        Next

        For Each exercise As Items.Exercise In tempItems
            Me.Items.Add(exercise)
        Next
    End Sub

    Public Overrides Function WriteElement(ByVal writer As System.Xml.XmlWriter) As System.Xml.XmlWriter
        If writer Is Nothing Then
            Throw New ArgumentNullException("writer")
        End If

        writer.WriteStartElement(Me.ElementName, "http://www.zallalor.com")
        ' Writes the browsable options, then the base data, then a ValueSets element containing
        ' one child per value set, in the current order. ReadElement expects this layout.
        writer = XmlUtilities.WriteProperties(writer, Me, "General")
        writer = MyBase.WriteElement(writer)
        writer.WriteStartElement("ValueSets", "http://www.zallalor.com")

        For Each valueSet As TimePassagesValueSet In ValueSets
            writer = valueSet.WriteXml(writer)
        Next

        writer.WriteEndElement()
        ' Closes the ValueSets element first, then the exercise set's own element.
        writer.WriteEndElement()
        Return writer
    End Function

    Public Overrides Function WriteOptions(writer As Xml.XmlWriter) As Xml.XmlWriter
        If writer Is Nothing Then
            Throw New ArgumentNullException("writer")
        End If

        writer = XmlUtilities.WriteProperties(writer, Me, "General")
        writer = MyBase.WriteOptions(writer)
        Return writer
    End Function

    Public Overrides Sub ReadElement(iterator As Xml.XPath.XPathNodeIterator)
        Dim valueSetIterator As Xml.XPath.XPathNodeIterator
        Dim valueSet As TimePassagesValueSet

        If iterator IsNot Nothing Then
            XmlUtilities.ReadProperties(iterator, Me, "General", False)
            MyBase.ReadElement(iterator)
            ' Finds the first ValueSets descendant. Each of its element children becomes one value
            ' set, and that child's own elements are handed to ReadXml.
            iterator = iterator.Current.SelectDescendants("ValueSets", "http://www.zallalor.com", True)
            iterator.MoveNext()
            iterator = iterator.Current.SelectChildren(Xml.XPath.XPathNodeType.Element)

            If iterator.Count > 0 Then
                While iterator.MoveNext
                    valueSetIterator = iterator.Current.SelectChildren(Xml.XPath.XPathNodeType.Element)
                    valueSet = New TimePassagesValueSet
                    valueSet.ReadXml(valueSetIterator)
                    ' Read sets are appended to ValueSets in document order; SetupAfterOpen then
                    ' builds exercises from them.
                    ValueSets.Add(valueSet)
                End While
            End If
        End If
    End Sub

    Public Overrides Sub ReadOptions(iterator As Xml.XPath.XPathNodeIterator)
        If iterator IsNot Nothing Then
            XmlUtilities.ReadProperties(iterator, Me, "General", False)
            MyBase.ReadOptions(iterator)
        End If
    End Sub

    Public Overrides Function EditItem(item As Items.Item) As Boolean
        Dim exercise As TimePassagesExercise

        If item IsNot Nothing Then
            ' Returns True only for a TimePassagesExercise whose Edit returns True. Then the
            ' answer bank entry at that exercise's index is replaced with its new string solution.
            If item.ItemType = Enumerations.ItemTypeEnumeration.Exercise Then
                exercise = TryCast(item, TimePassagesExercise)

                If exercise IsNot Nothing AndAlso exercise.Edit Then
                    AnswerBank.ChangeAnswerBank(exercise.ExerciseIndex, exercise.AcquireStringSolution)
                    Return True
                End If
            End If
        End If

        Return False
    End Function

    Public Overrides Function Clone() As Object
        Dim temp As TimePassages = DirectCast(MemberwiseClone(), TimePassages)

        ' MemberwiseClone copies the field reference, so _valueSets is reassigned from
        ' ValueSets.Clone before the base class finishes the copy.
        temp._valueSets = DirectCast(ValueSets.Clone, MyCollections.TCollection(Of TimePassagesValueSet))
        temp = DirectCast(MyBase.Clone(temp), TimePassages)

        Return temp
    End Function

    ''' <summary>Sets the items and refreshes the dimensions of the TimePassagesExercise Clock </summary>
    Public Sub RefreshStructure()

        ' Every item must be a TimePassagesExercise, because each element is cast to that type
        ' here.
        For Each exercise As TimePassagesExercise In Items
            exercise.SetClockDiameter(ClockDiameter)
            exercise.RefreshStructureFormat(Appearance.MyFont, Appearance.MyColor, Appearance.MyKeyColor, ShowSeconds)
            exercise.RefreshExerciseNumber(Numbering.MyFont, Numbering.MyColor)
            ' Dimensions are calculated last, after the diameter, fonts and numbering that they
            ' depend on have been set.
            exercise.CalculateDimensions()
        Next
    End Sub

    Public Overrides Sub GenerateNewData()
        Dim currentCount As Integer
        Dim valueSet As TimePassagesValueSet
        Dim currentHour, currentMinutes, currentSeconds As Integer
        Dim nextHour, nextMinutes, nextSeconds As Integer
        Dim currentTask As TimePassagesTaskEnumeration
        Dim rangeLow As Integer = Me.RangeLow
        Dim rangeHigh As Integer = Me.RangeHigh

        ' The range is normalised once, before the loop, so every exercise uses the same bounds.
        rangeLow = MyMath.Utilities.CheckMinValue(rangeLow, rangeHigh)
        ValueSets.Clear()
        DuplicateCount = 0

        ' Each exercise gets up to 21 attempts (0 to 20) to find a time pair not already in
        ' ValueSets.
        For i As Integer = 0 To NumberOfExercises - 1
            valueSet = New TimePassagesValueSet

            ' If all 21 attempts collide, the last duplicate is still added, and DuplicateCount is
            ' increased by one for it.
            For currentCount = 0 To 20
                GetCurrentTime(currentMinutes, currentHour, currentSeconds)
                GetNextTime(nextMinutes, nextHour, nextSeconds, rangeLow, rangeHigh)

                If Task = TimePassagesTaskEnumeration.Mixed Then
                    ' Next(2) yields only 0 or 1, so Mixed picks between the first two enumeration
                    ' values and never yields Mixed itself.
                    currentTask = CType(FormWorkspace.MyRandom.Next(2), TimePassagesTaskEnumeration)
                Else
                    currentTask = Task
                End If

                valueSet.CurrentSeconds = currentSeconds
                valueSet.CurrentMinutes = currentMinutes
                valueSet.CurrentHours = currentHour
                valueSet.NextSeconds = nextSeconds
                valueSet.NextMinutes = nextMinutes
                valueSet.NextHours = nextHour
                valueSet.Task = currentTask
                ' The value set is filled before the duplicate test because IsDuplicate compares
                ' it against the sets already added.
                valueSet.ShowSeconds = Me.ShowSeconds

                If Not IsDuplicate(valueSet) Then
                    Exit For
                Else
                    If currentCount = 20 Then
                        DuplicateCount += 1
                    End If
                End If
            Next

            ValueSets.Add(valueSet)
        Next

        ' ShowDuplicates is only ever set to True here, never reset.
        If DuplicateCount > 0 Then ShowDuplicates = True
    End Sub

    ' Private Methods (6) 

    Private Function IsDuplicate(ByVal valueSet As TimePassagesValueSet) As Boolean
        ' Two sets match when their current hour and minute and their later hour and minute are
        ' all equal. Seconds and task are not compared, so sets differing only in those still
        ' count as duplicates.
        Dim i As Integer

        For i = 0 To ValueSets.Count - 1
            If ValueSets(i).CurrentHours = valueSet.CurrentHours Then
                If ValueSets(i).CurrentMinutes = valueSet.CurrentMinutes Then
                    If ValueSets(i).NextMinutes = valueSet.NextMinutes Then
                        If ValueSets(i).NextHours = valueSet.NextHours Then
                            Return True
                        End If
                    End If
                End If
            End If
        Next

        Return False
    End Function

    Private Sub SetOptions()
        Dim clockFaceArray As New ArrayList()

        ' The pool holds face numbers 0 to 3. A random entry is picked independently for each
        ' value set, so mixed faces appear only when more than one flag is set.
        clockFaceArray = SelectedClockFaceArray()

        For Each valueSet As TimePassagesValueSet In ValueSets
            ' If you ever change the enumeration, you will need to change clock face options here
            Dim faceIndex As Integer

            faceIndex = CInt(clockFaceArray(MathResourceStudio7.FormWorkspace.MyRandom.Next(clockFaceArray.Count)))
            valueSet.ClockFace = faceIndex
        Next
    End Sub

    Private Sub SetSolutions()

        For Each valueSet As TimePassagesValueSet In ValueSets
            ' Solutions depend on the class-level ShowSeconds, which is why ExerciseSetUpdate
            ' reruns this step when that option changes.
            valueSet.CalculateSolution(ShowSeconds)
        Next
    End Sub

    Private Sub GetCurrentTime(ByRef currentMinutes As Integer, ByRef currentHour As Integer, ByRef currentSeconds As Integer)
        ' Seconds are always drawn from 0 to 59, even when ShowSeconds is off.
        currentSeconds = FormWorkspace.MyRandom.Next(60)

        Select Case Increments
            Case TimePassagesIncrementEnumeration.Minute1
                currentMinutes = FormWorkspace.MyRandom.Next(60)
            Case TimePassagesIncrementEnumeration.Minutes5
                ' Next(12) * 5 gives 0, 5, ... 55; the other cases work the same way, e.g. Next(4)
                ' * 15 gives 0, 15, 30 or 45.
                currentMinutes = FormWorkspace.MyRandom.Next(12) * 5
            Case TimePassagesIncrementEnumeration.Minutes10
                currentMinutes = FormWorkspace.MyRandom.Next(6) * 10
            Case TimePassagesIncrementEnumeration.Minutes15
                currentMinutes = FormWorkspace.MyRandom.Next(4) * 15
            Case TimePassagesIncrementEnumeration.Minutes30
                currentMinutes = FormWorkspace.MyRandom.Next(2) * 30
            Case TimePassagesIncrementEnumeration.Minutes60
                currentMinutes = 0
        End Select

        ' The starting hour is always 1 to 12 and ignores RangeLow and RangeHigh, which only bound
        ' the later hour.
        currentHour = FormWorkspace.MyRandom.Next(1, 13)
    End Sub

    Private Function SelectedClockFaceArray() As ArrayList
        Dim clockFace As ArrayList = New ArrayList()

        ' Each Select tests one bit of the flag value: 1 selects face 0, 2 selects face 1, 4
        ' selects face 2 and 8 selects face 3. For example, 5 (1 + 4) gives faces 0 and 2, and 15
        ' gives all four.
        Select Case CInt(Me.ClockFace)
            Case 1, 3, 5, 7, 9, 11, 13, 15
                clockFace.Add(0)
        End Select

        Select Case CInt(Me.ClockFace)
            Case 2, 3, 6, 7, 10, 11, 14, 15
                clockFace.Add(1)
        End Select

        Select Case CInt(Me.ClockFace)
            Case 4, 5, 6, 7, 12, 13, 14, 15
                clockFace.Add(2)
        End Select

        Select Case CInt(Me.ClockFace)
            Case 8, 9, 10, 11, 12, 13, 14, 15
                clockFace.Add(3)
        End Select

        ' A value of 0, or any value whose low four bits are all clear, selects nothing, so face 0
        ' is used alone as the fallback.
        If clockFace.Count = 0 Then clockFace.Add(0)

        Return clockFace
    End Function

    Private Sub GetNextTime(ByRef nextMinutes As Integer, ByRef nextHour As Integer, ByRef nextSeconds As Integer, ByVal rangeLow As Integer, ByVal rangeHigh As Integer)

        ' Minutes follow the same increment rules as GetCurrentTime, so the two times share one
        ' step size.
        nextSeconds = FormWorkspace.MyRandom.Next(60)

        Select Case Increments
            Case TimePassagesIncrementEnumeration.Minute1
                nextMinutes = FormWorkspace.MyRandom.Next(60)
            Case TimePassagesIncrementEnumeration.Minutes5
                nextMinutes = FormWorkspace.MyRandom.Next(12) * 5
            Case TimePassagesIncrementEnumeration.Minutes10
                nextMinutes = FormWorkspace.MyRandom.Next(6) * 10
            Case TimePassagesIncrementEnumeration.Minutes15
                nextMinutes = FormWorkspace.MyRandom.Next(4) * 15
            Case TimePassagesIncrementEnumeration.Minutes30
                nextMinutes = FormWorkspace.MyRandom.Next(2) * 30
            Case TimePassagesIncrementEnumeration.Minutes60
                nextMinutes = 0
        End Select

        ' Next's upper bound is exclusive, so RangeHigh + 1 lets RangeHigh itself be drawn: with low
        ' 1 and high 6 the later hour is 1 to 6. Equal bounds always give that one hour.
        nextHour = FormWorkspace.MyRandom.Next(rangeLow, rangeHigh + 1)
    End Sub

#End Region 'Methods

End Class
