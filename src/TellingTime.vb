''' <summary>
''' Defines a telling-time exercise set. It generates random clock times, stores them as
''' TellingTimeValueSet objects, wraps each one in a TellingTimeExercise item and exposes its
''' options to a property grid. ValueSets and Items are kept aligned by index. GenerateNewData fills
''' ValueSets; SetOptions stamps face, clock type, 24-hour format and conversion onto each value
''' set; CreateExercises and CreateStructure rebuild Items from them. The value sets are saved to
''' XML together with the general and base-class properties, and after loading, SetupAfterOpen
''' rebuilds the items from the stored times.
''' </summary>
Public Class TellingTime
    Inherits DocData.ExerciseSet

#Region "Properties"

    Private _valueSets As New MyCollections.TCollection(Of TellingTimeValueSet)
    Public ReadOnly Property ValueSets() As MyCollections.TCollection(Of TellingTimeValueSet)
        Get
            Return _valueSets
        End Get
    End Property

    Private _conversion As TellingTimeConversionEnumeration = TellingTimeConversionEnumeration.AnalogToDigital
    <System.ComponentModel.Browsable(True),
    VisualHint.SmartPropertyGrid.PropertyValueDisplayedAsAttribute(New String() {"Digital to Analog", "Analog to Digital", "Mixed"})>
    Public Property Conversion() As TellingTimeConversionEnumeration
        Get
            Return _conversion
        End Get
        Set(ByVal value As TellingTimeConversionEnumeration)
            _conversion = value
        End Set
    End Property

    ''' <summary>
    ''' Sets the minute step GenerateNewData uses when it draws new times.
    ''' </summary>
    Private _increments As TellingTimeIncrementEnumeration = TellingTimeIncrementEnumeration.Minute1
    <System.ComponentModel.Browsable(True),
    VisualHint.SmartPropertyGrid.PropertyValueDisplayedAsAttribute(New String() {"1 Minute", "5 Minutes", "10 Minutes", "15 Minutes", "30 Minutes", "60 Minutes"})>
    Public Property Increments() As TellingTimeIncrementEnumeration
        Get
            Return _increments
        End Get
        Set(ByVal value As TellingTimeIncrementEnumeration)
            _increments = value
        End Set
    End Property

    ''' <summary>
    ''' Also sets the hour range in GenerateNewData: 0 to 23 for Hour24, 1 to 12 otherwise.
    ''' </summary>
    Private _clockType As TimeClockEnumeration = TimeClockEnumeration.Hour12
    <System.ComponentModel.Browsable(True),
    VisualHint.SmartPropertyGrid.PropertyValueDisplayedAsAttribute(New String() {"12 Hour", "24 Hour"})>
    Public Property ClockType() As TimeClockEnumeration
        Get
            Return _clockType
        End Get
        Set(ByVal value As TimeClockEnumeration)
            _clockType = value
        End Set
    End Property

    Private _format24Hour As TimeFormat24HourEnumeration = TimeFormat24HourEnumeration.Colon
    <System.ComponentModel.Browsable(True),
    VisualHint.SmartPropertyGrid.PropertyValueDisplayedAsAttribute(New String() {"12:00", "1200"})>
    Public Property Format24Hour() As TimeFormat24HourEnumeration
        Get
            Return _format24Hour
        End Get
        Set(ByVal value As TimeFormat24HourEnumeration)
            _format24Hour = value
        End Set
    End Property

    ''' <summary>
    ''' Read as bit flags by SelectedClockFaceArray, so several faces can be selected at once.
    ''' </summary>
    Private _clockFace As TellingTimeClockFaceEnumerations = TellingTimeClockFaceEnumerations.Standard
    <System.ComponentModel.Browsable(True),
    VisualHint.SmartPropertyGrid.PropertyValueDisplayedAsAttribute(New String() {"Standard", "Minimal",
                                                                                 "Roman Numeral", "No Minute Ticks"})>
    Public Property ClockFace() As TellingTimeClockFaceEnumerations
        Get
            Return _clockFace
        End Get
        Set(ByVal value As TellingTimeClockFaceEnumerations)
            _clockFace = value
        End Set
    End Property

    ''' <summary>
    ''' The grid's validator keeps edits within 50 to 400. RefreshStructure uses this number both as
    ''' the analog clock's diameter and as the digital clock's width.
    ''' </summary>
    Private _clockDiameter As Integer = 140
    <System.ComponentModel.Browsable(True),
    VisualHint.SmartPropertyGrid.PropertyValidator(GetType(VisualHint.SmartPropertyGrid.PropertyValidatorMinMax), 50, 400)>
    Public Property ClockDiameter() As Integer
        Get
            Return _clockDiameter
        End Get
        Set(ByVal value As Integer)
            _clockDiameter = value
        End Set
    End Property

    Private _showSeconds As Boolean
    <System.ComponentModel.Browsable(True),
    VisualHint.SmartPropertyGrid.PropertyValueDisplayedAsAttribute(New String() {"", ""})>
    Public Property ShowSeconds() As Boolean
        Get
            Return _showSeconds
        End Get
        Set
            _showSeconds = Value
        End Set
    End Property
#End Region

#Region "Methods"

    ''' <summary>
    ''' Adds this set's options between the base class's initial and final properties. Each Tag
    ''' names one of this class's overridable steps, matching how much work a change needs.
    ''' Increments and ClockType feed GenerateNewData. Conversion, Format24Hour and ClockFace feed
    ''' SetOptions. ShowSeconds and ClockDiameter are only read in RefreshStructure.
    ''' </summary>
    Public Overrides Sub GetProperties(ByVal propGrid As VisualHint.SmartPropertyGrid.PropertyGrid)
        If propGrid Is Nothing Then Throw New ArgumentNullException("propGrid")
        Dim setProp As VisualHint.SmartPropertyGrid.PropertyEnumerator = Nothing
        Dim prop As VisualHint.SmartPropertyGrid.PropertyEnumerator = Nothing
        'let inherited class get initial properties
        setProp = Me.GetInitialProperties(propGrid)

        'add this class' properties
        prop = propGrid.AppendProperty(setProp, 3, "Conversion", Me, "Conversion", "")
        prop.Property.Feel = propGrid.GetRegisteredFeel("radiobutton")
        prop.Property.Value.Look = New VisualHint.SmartPropertyGrid.PropertyRadioButtonLook()
        ' Sizing the row by the number of displayed values lets every radio option show at once.
        prop.Property.HeightMultiplier = prop.Property.Value.GetDisplayedValues().Length
        prop.Property.Tag = Enumerations.PropertyTagEnumeration.ExerciseSetUpdate
        prop.Property.Comment = "Sets the direction for time conversion."

        prop = propGrid.AppendProperty(setProp, 3, "Increments", Me, "Increments", "")
        prop.Property.Feel = propGrid.GetRegisteredFeel("radiobutton")
        prop.Property.Value.Look = New VisualHint.SmartPropertyGrid.PropertyRadioButtonLook()
        prop.Property.HeightMultiplier = prop.Property.Value.GetDisplayedValues().Length
        prop.Property.Tag = Enumerations.PropertyTagEnumeration.ExerciseSetGenerate
        prop.Property.Comment = "Sets the increments for the generated time."

        prop = propGrid.AppendProperty(setProp, 2, "Show Seconds", Me, "ShowSeconds", "")
        prop.Property.Feel = propGrid.GetRegisteredFeel("checkbox")
        prop.Property.Value.Look = New VisualHint.SmartPropertyGrid.PropertyCheckboxLook()
        prop.Property.Tag = Enumerations.PropertyTagEnumeration.Refresh
        prop.Property.Comment = "Determines whether seconds are included in the time."

        prop = propGrid.AppendProperty(setProp, 3, "Clock Type", Me, "ClockType", "")
        prop.Property.Feel = propGrid.GetRegisteredFeel("radiobutton")
        prop.Property.Value.Look = New VisualHint.SmartPropertyGrid.PropertyRadioButtonLook()
        prop.Property.HeightMultiplier = prop.Property.Value.GetDisplayedValues().Length
        prop.Property.Tag = Enumerations.PropertyTagEnumeration.ExerciseSetGenerate
        prop.Property.Comment = "Sets the clock type."

        prop = propGrid.AppendProperty(setProp, 3, "24 Hour Clock Format", Me, "Format24Hour", "")
        prop.Property.Feel = propGrid.GetRegisteredFeel("radiobutton")
        prop.Property.Value.Look = New VisualHint.SmartPropertyGrid.PropertyRadioButtonLook()
        prop.Property.HeightMultiplier = prop.Property.Value.GetDisplayedValues().Length
        prop.Property.Tag = Enumerations.PropertyTagEnumeration.ExerciseSetUpdate
        prop.Property.Comment = "Sets the the format for 24 hour time."

        prop = propGrid.AppendProperty(setProp, 2, "Clock Face", Me, "ClockFace", "")
        ' A checkbox feel lets ClockFace hold several faces as combined flags, which
        ' SelectedClockFaceArray later separates.
        prop.Property.Feel = propGrid.GetRegisteredFeel("checkbox")
        prop.Property.Value.Look = New VisualHint.SmartPropertyGrid.PropertyCheckboxLook()
        prop.Property.HeightMultiplier = prop.Property.Value.GetDisplayedValues().Length
        prop.Property.Tag = Enumerations.PropertyTagEnumeration.ExerciseSetUpdate
        prop.Property.Comment = "Sets the style of clock face. NOTE: If no clock faces are selected, the activity will default to the standard clock face."

        prop = propGrid.AppendProperty(setProp, 5, "Clock Diameter", Me, "ClockDiameter", "")
        prop.Property.Feel = propGrid.GetRegisteredFeel("editupdown")
        prop.Property.Tag = Enumerations.PropertyTagEnumeration.Refresh
        prop.Property.Comment = "Sets the diameter of the clock in 100ths of an inch (25 = 1/4 inch, 40 = 1 cm). Valid range is 50 to 400."

        'let inherited class get final properties
        Me.GetFinalProperties(propGrid)
    End Sub

    Public Sub New()
        ElementName = "TellingTime"
        Name = "Telling Time"
        Instructions.Text = "Show the time for each clock."
        Title.Text = Name
        HasAnswerBank = False
        Appearance.HasAnswerLines = False
        Appearance.HasBackgroundGrid = False
    End Sub

    ''' <summary>
    ''' The order matters. Times must exist before SetOptions can stamp options onto ValueSets, and
    ''' items are built only after every value set carries its options.
    ''' </summary>
    Public Overrides Sub ExerciseSetGenerate()
        Me.GenerateNewData()
        Me.SetOptions()
        Me.CreateExercises()
        Me.CreateStructure()
        MyBase.ExerciseSetGenerate()
    End Sub

    ''' <summary>
    ''' ValueSets were already filled by ReadElement, so no new data is generated. Items and their
    ''' layout are rebuilt from the loaded value sets.
    ''' </summary>
    Public Overrides Sub SetupAfterOpen(ByVal width As Integer)
        Me.CreateExercises()
        Me.CreateStructure()
        Me.RefreshStructure()
        MyBase.SetupAfterOpen(width)
    End Sub

    ''' <summary>
    ''' Reapplies options to the existing times. This also redraws the random face assignment and,
    ''' for Mixed, each conversion direction.
    ''' </summary>
    Public Overrides Sub ExerciseSetUpdate()
        MyBase.ExerciseSetUpdate()
        Me.SetOptions()
    End Sub

    Public Overrides Sub Refresh()
        MyBase.Refresh()
        Me.RefreshStructure()
    End Sub

    ''' <summary>
    ''' For each exercise, up to 21 random times are tried, and the first one whose hour and minute
    ''' are not already in ValueSets is kept. If all 21 collide, the last try is kept anyway and
    ''' counted as a duplicate.
    ''' </summary>
    Public Overrides Sub GenerateNewData()
        'value sets
        Me.ValueSets.Clear()
        DuplicateCount = 0
        For i As Integer = 0 To NumberOfExercises - 1
            Dim myValueSet As New TellingTimeValueSet
            Dim duplicateCheck As Integer = 0
            Do
                ' Seconds are always drawn from 0 to 59, whatever Increments is set to.
                Dim seconds As Integer = FormWorkspace.MyRandom.Next(60)
                Dim minutes As Integer
                Dim hour As Integer
                Select Case Me.Increments
                    Case TellingTimeIncrementEnumeration.Minute1
                        minutes = FormWorkspace.MyRandom.Next(60)
                    Case TellingTimeIncrementEnumeration.Minutes5
                        ' Next(12) * 5 yields 0, 5, ..., 55. The other steps follow the same
                        ' pattern, and Minutes60 always gives 0.
                        minutes = FormWorkspace.MyRandom.Next(12) * 5
                    Case TellingTimeIncrementEnumeration.Minutes10
                        minutes = FormWorkspace.MyRandom.Next(6) * 10
                    Case TellingTimeIncrementEnumeration.Minutes15
                        minutes = FormWorkspace.MyRandom.Next(4) * 15
                    Case TellingTimeIncrementEnumeration.Minutes30
                        minutes = FormWorkspace.MyRandom.Next(2) * 30
                    Case TellingTimeIncrementEnumeration.Minutes60
                        minutes = 0
                End Select
                If Me.ClockType = TimeClockEnumeration.Hour24 Then
                    ' The upper bound is exclusive, so Next(0, 24) gives 0 to 23 and Next(1, 13)
                    ' gives 1 to 12.
                    hour = FormWorkspace.MyRandom.Next(0, 24)
                Else
                    hour = FormWorkspace.MyRandom.Next(1, 13)
                End If

                myValueSet.Minutes = minutes
                myValueSet.Hour = hour
                myValueSet.Seconds = seconds

                If Me.IsDuplicate(myValueSet) Then
                    ' Counted only on the 21st try, so each exercise adds at most one to
                    ' DuplicateCount.
                    If duplicateCheck = 20 Then DuplicateCount += 1
                Else
                    Exit Do
                End If
                duplicateCheck += 1
            Loop Until duplicateCheck > 20
            Me.ValueSets.Add(myValueSet)
        Next
        If DuplicateCount > 0 Then ShowDuplicates = True
    End Sub

    ''' <summary>
    ''' Compares hour and minute only, so 3:15:10 and 3:15:45 count as duplicates.
    ''' </summary>
    Private Function IsDuplicate(ByVal valueSet As TellingTimeValueSet) As Boolean
        For i As Integer = 0 To Me.ValueSets.Count - 1
            If Me.ValueSets(i).Hour = valueSet.Hour AndAlso Me.ValueSets(i).Minutes = valueSet.Minutes Then
                Return True
            End If
        Next
        Return False
    End Function

    ''' <summary>
    ''' rndFaces supplies one index into selectedFaces for each value set, read in step with the For
    ''' Each loop through arCount.
    ''' </summary>
    Private Sub SetOptions()
        Dim faceIndex As Integer
        Dim duplicateValue As Integer
        'array of clock face types
        Dim selectedFaces As ArrayList = Me.SelectedClockFaceArray()
        'array of randomly selected face array indices to evenly distribute them across the activity 
        Dim rndFaces As ArrayList = MyMath.Utilities.GetRandomIndexArray(selectedFaces.Count, Me.ValueSets.Count)
        Dim faceStyle As Integer
        Dim arCount As Integer
        'loop through value sets to assign type and format
        For Each valueSet As ZallaLor.MathResourceStudio7.TellingTimeValueSet In Me.ValueSets
            faceIndex = rndFaces(arCount)
            faceStyle = selectedFaces(faceIndex)
            valueSet.ClockFace = faceStyle
            valueSet.ClockType = Me.ClockType
            valueSet.Format24Hour = Me.Format24Hour
            Select Case Me.Conversion
                Case TellingTimeConversionEnumeration.DigitalToAnalog
                    ' Conversion is stored as 0 for digital-to-analog and 1 for analog-to-digital.
                    ' Mixed picks 0 or 1 at random for each value set.
                    valueSet.Conversion = 0
                Case TellingTimeConversionEnumeration.AnalogToDigital
                    valueSet.Conversion = 1
                Case TellingTimeConversionEnumeration.Mixed
                    duplicateValue = FormWorkspace.MyRandom.Next(2)
                    valueSet.Conversion = duplicateValue
            End Select
            arCount += 1
        Next
    End Sub

    ''' <summary>
    ''' Items are rebuilt from scratch, and each ExerciseIndex equals the position of its value set,
    ''' which EditItem later uses for the answer bank.
    ''' </summary>
    Public Sub CreateExercises()
        Me.Items.Clear()
        For i As Integer = 0 To Me.ValueSets.Count - 1
            Dim ex As New TellingTimeExercise(Me.ValueSets(i))
            ex.ExerciseIndex = i
            Me.Items.Add(ex)
        Next
    End Sub

    Public Sub CreateStructure()
        For Each exercise As Items.Exercise In Me.Items
            exercise.CreateStructure()
        Next
    End Sub
    ''' <summary>
    ''' Every item is cast to TellingTimeExercise, so Items must hold only those. The clock diameter
    ''' also becomes the digital clock's width, which DigitalClock.Refresh uses when measuring text
    ''' height. CalculateDimensions runs last, after sizes and formats are set.
    ''' </summary>
    Public Sub RefreshStructure()
        For Each exercise As TellingTimeExercise In Me.Items
            exercise.AnalogClock.Diameter = Me.ClockDiameter
            exercise.DigitalClock.Width = Me.ClockDiameter
            exercise.RefreshStructureFormat(Appearance.MyFont, Appearance.MyColor, Appearance.MyKeyColor, ShowSeconds)
            exercise.RefreshExerciseNumber(Numbering.MyFont, Numbering.MyColor)
            exercise.CalculateDimensions()
        Next
    End Sub

    ''' <summary>
    ''' Reads ClockFace as four bit flags: the values 1, 2, 4 and 8 map to face indices 0 to 3. For
    ''' example, 5 (1 + 4) gives faces 0 and 2.
    ''' </summary>
    Private Function SelectedClockFaceArray() As ArrayList
        Dim clockFaceArray As New ArrayList
        'the faces that are selected will be the shared ones in the list of enumeration values
        Select Case CInt(Me.ClockFace)
            Case 1, 3, 5, 7, 9, 11, 13, 15
                clockFaceArray.Add(0)
        End Select
        Select Case CInt(Me.ClockFace)
            Case 2, 3, 6, 7, 10, 11, 14, 15
                clockFaceArray.Add(1)
        End Select
        Select Case CInt(Me.ClockFace)
            Case 4, 5, 6, 7, 12, 13, 14, 15
                clockFaceArray.Add(2)
        End Select
        Select Case CInt(Me.ClockFace)
            Case 8, 9, 10, 11, 12, 13, 14, 15
                clockFaceArray.Add(3)
        End Select
        'if none selected, default to clock face 0
        If clockFaceArray.Count = 0 Then clockFaceArray.Add(0)
        Return clockFaceArray
    End Function

    ''' <summary>
    ''' The same permutation is applied to ValueSets and Items so that they stay aligned by
    ''' index.
    ''' </summary>
    Public Overrides Sub Shuffle()
        Dim shuffledValueSets As New MyCollections.TCollection(Of TellingTimeValueSet)
        Dim shuffledItems As New Items.ItemCollection
        Dim scrambledInt As MyCollections.TCollection(Of Integer)
        scrambledInt = MyMath.Utilities.GetScrambledIntegers(Me.ValueSets.Count)
        Dim i As Integer
        For i = 0 To Me.ValueSets.Count - 1
            shuffledValueSets.Add(Me.ValueSets(scrambledInt(i)))
            shuffledItems.Add(Me.Items(scrambledInt(i)))
        Next
        ' The originals are cleared only after the shuffled copies hold every element.
        Me.ValueSets.Clear()
        Me.Items.Clear()
        For Each shuffledValueSet As TellingTimeValueSet In shuffledValueSets
            Me.ValueSets.Add(shuffledValueSet)
        Next
        For Each item As Items.Exercise In shuffledItems
            Me.Items.Add(item)
        Next
    End Sub

    ''' <summary>
    ''' Writes general properties, then base-class content, then one valueSet element per value set
    ''' inside ValueSets. ReadElement expects this same layout.
    ''' </summary>
    Public Overrides Function WriteElement(ByVal writer As System.Xml.XmlWriter) As System.Xml.XmlWriter
        If writer Is Nothing Then Throw New ArgumentNullException("writer")
        'element start
        writer.WriteStartElement(Me.ElementName, "http://www.zallalor.com")
        'general properties
        writer = XmlUtilities.WriteProperties(writer, Me, "General")
        'extended properties
        writer = MyBase.WriteElement(writer)
        'valueset start
        writer.WriteStartElement("ValueSets", "http://www.zallalor.com")
        'valueset
        For Each valueSet As TellingTimeValueSet In Me.ValueSets
            writer = valueSet.WriteXml(writer)
        Next
        'valueset end
        writer.WriteEndElement()
        'element end
        writer.WriteEndElement()
        Return writer
    End Function

    ''' <summary>
    ''' Options leave out the value sets, so only settings are saved.
    ''' </summary>
    Public Overrides Function WriteOptions(ByVal writer As System.Xml.XmlWriter) As System.Xml.XmlWriter
        If writer Is Nothing Then Throw New ArgumentNullException("writer")
        writer = XmlUtilities.WriteProperties(writer, Me, "General")
        writer = MyBase.WriteOptions(writer)
        Return writer
    End Function

    ''' <summary>
    ''' Value sets read here are appended to ValueSets without clearing it first. For each valueSet
    ''' child, its own element children are passed to TellingTimeValueSet.ReadXml.
    ''' </summary>
    Public Overrides Sub ReadElement(ByVal iterator As System.Xml.XPath.XPathNodeIterator)
        If iterator Is Nothing Then Exit Sub
        XmlUtilities.ReadProperties(iterator, Me, "General", False)
        MyBase.ReadElement(iterator)
        'valuesets
        Dim iterSelect As Xml.XPath.XPathNodeIterator
        iterSelect = iterator.Current.SelectDescendants("ValueSets", "http://www.zallalor.com", True)
        ' Requires a ValueSets element below the current node; the new position is read right
        ' after this call.
        iterSelect.MoveNext()
        iterSelect = iterSelect.Current.SelectChildren(Xml.XPath.XPathNodeType.Element)
        If iterSelect.Count > 0 Then
            Dim myValueSet As TellingTimeValueSet
            Dim iterChild As Xml.XPath.XPathNodeIterator
            Do While iterSelect.MoveNext
                myValueSet = New TellingTimeValueSet
                iterChild = iterSelect.Current.SelectChildren(Xml.XPath.XPathNodeType.Element)
                myValueSet.ReadXml(iterChild)
                Me.ValueSets.Add(myValueSet)
            Loop
        End If
    End Sub

    Public Overrides Sub ReadOptions(ByVal iterator As System.Xml.XPath.XPathNodeIterator)
        If iterator Is Nothing Then Exit Sub
        XmlUtilities.ReadProperties(iterator, Me, "General", False)
        MyBase.ReadOptions(iterator)
    End Sub

    ''' <summary>
    ''' Returns True only when the item is a TellingTimeExercise and its Edit reports a change. In
    ''' that case the answer bank entry at that exercise's index receives the new solution text.
    ''' </summary>
    Public Overrides Function EditItem(ByVal item As Items.Item) As Boolean
        If item Is Nothing = False Then
            If item.ItemType = Enumerations.ItemTypeEnumeration.Exercise Then
                Dim ex As TellingTimeExercise
                ex = TryCast(item, TellingTimeExercise)
                If ex IsNot Nothing Then
                    If ex.Edit() Then
                        'change answer bank
                        Me.AnswerBank.ChangeAnswerBank(ex.ExerciseIndex, ex.AcquireStringSolution())
                        Return True
                    End If
                End If
            End If
        End If
        Return False
    End Function

    Public Overrides Function Clone() As Object
        Dim myClone As TellingTime
        myClone = DirectCast(MemberwiseClone, TellingTime)
        ' MemberwiseClone would leave the clone sharing this value set collection, so the clone
        ' gets its own copy before MyBase.Clone returns the object used as the result.
        myClone._valueSets = DirectCast(Me.ValueSets.Clone, MyCollections.TCollection(Of TellingTimeValueSet))
        myClone = DirectCast(MyBase.Clone(myClone), TellingTime)
        Return myClone
    End Function

#End Region

End Class
