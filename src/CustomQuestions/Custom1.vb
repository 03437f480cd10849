' Builds an exercise set from a user-editable pool of custom questions, loaded from an XML
' question file or from built-in defaults. GenerateNewData copies the chosen active questions into
' value sets, CreateExercises wraps each value set in a Custom1Exercise at the same position, and
' CreateStructure and RefreshStructure lay those exercises out. ValueSets and Items stay
' index-aligned, and Shuffle reorders both with one permutation. Font, color and key color changes
' go to every question first and then to value sets whose texts match. WriteElement and
' ReadElement save and restore the properties, base data and value sets, so reopening keeps the
' same questions without regenerating them.
Option Strict On
Option Explicit On
Option Infer Off
Imports System.Xml
Imports System.Xml.XPath
Imports VisualHint.SmartPropertyGrid
Imports ZallaLor.MathResourceStudio7.MyCollections
Imports ZallaLor.MathResourceStudio7.Enumerations
Imports ZallaLor.MathResourceStudio7.Components
Imports ZallaLor.MathResourceStudio7.Items
Imports ZallaLor.MathResourceStudio7.MyMath

Namespace CustomQuestions
    Public Class Custom1
        Inherits DocData.ExerciseSet
        ''' <summary>
        ''' One snapshot per exercise of the question it was drawn from, rebuilt by GenerateNewData
        ''' and persisted by WriteElement, so the printed content does not depend on the question
        ''' pool after generation.
        ''' </summary>
        Private _valueSets As New TCollection(Of Custom1ValueSet)
        ''' <summary>
        ''' The full pool, including inactive questions; only active ones are drawn in
        ''' GenerateNewData, but font and color updates reach all of them.
        ''' </summary>
        Private _customQuestions As New TCollection(Of CustomQuestion)
        ''' <summary>
        ''' Empty whenever default questions are in use; both fallback paths reset it to empty so a
        ''' missing file is never remembered.
        ''' </summary>
        Private _customQuestionsFilePath As String = String.Empty
        Private _numberOfCustomExercises As Integer = 5
        ''' <summary>
        ''' Text shown on the edit button in the property grid: either the question file name
        ''' without extension or a default label.
        ''' </summary>
        Private _customQuestionsEditor As String = String.Empty
        Private _answerAlignment As AnswerAlignmentEnumeration = AnswerAlignmentEnumeration.BelowQuestion
        Private _pictureAlignment As PictureAlignmentEnumeration = PictureAlignmentEnumeration.BelowText
        Private _randomizeQuestions As Boolean

        Public Property ValueSets() As TCollection(Of Custom1ValueSet)
            Get
                Return _valueSets
            End Get
            Set(ByVal Value As TCollection(Of Custom1ValueSet))
                _valueSets = Value
            End Set
        End Property

        Public Property CustomQuestions() As TCollection(Of CustomQuestion)
            Get
                Return _customQuestions
            End Get
            Set(ByVal Value As TCollection(Of CustomQuestion))
                _customQuestions = Value
            End Set
        End Property

        <System.ComponentModel.Browsable(True)> _
        Public Property CustomQuestionsFilePath() As String
            Get
                Return _customQuestionsFilePath
            End Get
            Set(ByVal Value As String)
                _customQuestionsFilePath = Value
            End Set
        End Property

        ''' <summary>
        ''' The grid validator keeps this value between 1 and 100.
        ''' </summary>
        <System.ComponentModel.Browsable(True), _
        PropertyValidatorAttribute(GetType(PropertyValidatorMinMax), 1, 100) _
        > Public Property NumberOfCustomExercises() As Integer
            Get
                Return _numberOfCustomExercises
            End Get
            Set(ByVal Value As Integer)
                _numberOfCustomExercises = Value
            End Set
        End Property

        <System.ComponentModel.TypeConverter(GetType(Properties.TypeConverters.ConverterGeneric))> _
        Public Property CustomQuestionsEditor() As String
            Get
                Return _customQuestionsEditor
            End Get
            Set(ByVal Value As String)
                _customQuestionsEditor = Value
            End Set
        End Property

        <System.ComponentModel.Browsable(True), _
        PropertyValueDisplayedAsAttribute( _
            "Below Question", _
            "To Right of Question" _
        ) _
        > Public Property AnswerAlignment() As AnswerAlignmentEnumeration
            Get
                Return _answerAlignment
            End Get
            Set(ByVal Value As AnswerAlignmentEnumeration)
                _answerAlignment = Value
            End Set
        End Property

        <System.ComponentModel.Browsable(True), _
        PropertyValueDisplayedAsAttribute( _
            "Below Text", "To Right of Text", "Above Text" _
        ) _
        > Public Property PictureAlignment() As PictureAlignmentEnumeration
            Get
                Return _pictureAlignment
            End Get
            Set(ByVal Value As PictureAlignmentEnumeration)
                _pictureAlignment = Value
            End Set
        End Property

        <System.ComponentModel.Browsable(True), _
        PropertyValueDisplayedAsAttribute( _
            "", "" _
        ) _
        > Public Property RandomizeQuestions() As Boolean
            Get
                Return _randomizeQuestions
            End Get
            Set(ByVal Value As Boolean)
                _randomizeQuestions = Value
            End Set
        End Property

        ''' <summary>
        ''' Base initial properties must be appended first and final properties last; the three
        ''' custom rows go between them in the order shown.
        ''' </summary>
        Public Overrides Sub GetProperties(ByVal propGrid As VisualHint.SmartPropertyGrid.PropertyGrid)
            ' A null grid is rejected before any property is appended.
            If (propGrid Is Nothing) Then Throw New ArgumentNullException("propGrid")

            'get initial prop enum
            Dim propEnum As PropertyEnumerator = Nothing
            Dim newEnum As PropertyEnumerator = Nothing

            propEnum = GetInitialProperties(propGrid)

            'edit custom questions
            newEnum = propGrid.AppendProperty(propEnum, PropertyIdEnumeration.ButtonEditElement1, "Edit Custom Questions", Me, "CustomQuestionsEditor", String.Empty)
            ' The edit button row is tagged Refresh, while the two rows below are tagged
            ' ExerciseSetGenerate, so changing them is treated differently from pressing the
            ' button.
            newEnum.Property.Feel = propGrid.GetRegisteredFeel("editbutton")
            newEnum.Property.ImageIndex = 0
            newEnum.Property.Tag = PropertyTagEnumeration.Refresh
            newEnum.Property.Comment = _
                "Opens the custom questions editor."

            'randomize questions
            newEnum = propGrid.AppendProperty(propEnum, 2, "Randomize Questions", Me, "RandomizeQuestions", String.Empty)
            newEnum.Property.Feel = propGrid.GetRegisteredFeel("checkbox")
            newEnum.Property.Value.Look = New PropertyCheckboxLook
            newEnum.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate
            newEnum.Property.Comment = _
                "Determines whether questions are in their original order or are " & _
                "randomized."

            'picture alignment
            newEnum = propGrid.AppendProperty(propEnum, 3, "Picture Alignment", Me, "PictureAlignment", String.Empty)
            newEnum.Property.Feel = propGrid.GetRegisteredFeel("radiobutton")
            newEnum.Property.Value.Look = New PropertyRadioButtonLook
            ' One row of height per radio option: PictureAlignment declares three display strings,
            ' so the multiplier becomes 3.
            newEnum.Property.HeightMultiplier = newEnum.Property.Value.GetDisplayedValues.Length
            newEnum.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate
            newEnum.Property.Comment = _
                "Sets the alignment of the question and answer pictures relative to " & _
                "the question and answer text."

            GetFinalProperties(propGrid)
        End Sub

        ''' <summary>
        ''' Defaults for a new set; HasDuplicateWarning allows the DuplicateCount gathered in
        ''' GenerateNewData to be reported, and the title reuses Name, giving "Custom Questions".
        ''' </summary>
        Public Sub New()
            ElementName = "CustomQuestions.Custom1"
            Name = "Custom Questions"
            HasDuplicateWarning = True
            NumberOfExercises = 3
            Instructions.Text = "Solve."
            Title.Text = Name
            HasExercisesPerRowLimited5 = True
        End Sub
        ''' <summary>
        ''' Only the question pool is loaded here; value sets come from GenerateNewData or
        ''' ReadElement.
        ''' </summary>
        Public Overrides Sub Load()
            LoadCustomQuestions()
        End Sub
        ''' <summary>
        ''' Falls back to defaults in four cases: the file does not exist, the document cannot be
        ''' read, its data type is not CustomQuestionCollection, or it yields zero questions.
        ''' </summary>
        Private Sub LoadCustomQuestions()
            If Not System.IO.File.Exists(CustomQuestionsFilePath) Then
                LoadDefaultCustomQuestions()
            Else
                Dim customDoc As XmlDocument = XmlUtilities.GetNewXmlDocumentForRead(CustomQuestionsFilePath)
                If (customDoc Is Nothing) Then
                    LoadDefaultCustomQuestions()
                Else
                    Dim navigator As XPathNavigator = customDoc.CreateNavigator
                    If Not XmlUtilities.DataFileTypeIsMatch( _
                    navigator, "CustomQuestionCollection") Then
                        LoadDefaultCustomQuestions()
                    Else
                        CustomQuestions = LoadCustomQuestions(navigator)
                        If (CustomQuestions.Count > 0) Then
                            ' The label is the bare file name, so a path ending in fractions.xml
                            ' shows as "fractions".
                            CustomQuestionsEditor = System.IO.Path.GetFileNameWithoutExtension(CustomQuestionsFilePath)
                        Else
                            LoadDefaultCustomQuestions()
                        End If
                    End If
                End If
            End If
        End Sub
        Private Sub LoadDefaultCustomQuestions()
            ' Defaults are built with the current appearance font, color and key color so they
            ' match the rest of the document.
            CustomQuestions = Custom1Utilities.GetDefaultQuestions(Appearance.MyFont, Appearance.MyColor, Appearance.MyKeyColor)
            CustomQuestionsEditor = "default custom questions"
            CustomQuestionsFilePath = String.Empty
        End Sub
        ''' <summary>
        ''' Reads the first CustomQuestions element in the namespace, the navigator's own node
        ''' included because matchSelf is True, and turns each child named
        ''' "CustomQuestions.CustomQuestion" into a question.
        ''' </summary>
        Public Function LoadCustomQuestions(ByVal navigator As XPathNavigator) As TCollection(Of CustomQuestion)
            Dim collection As New TCollection(Of CustomQuestion)
            Dim iterator As XPathNodeIterator = navigator.SelectDescendants("CustomQuestions", "http://www.zallalor.com", True)
            ' MoveNext positions the iterator on the matched element before ReadXml reads from it.
            iterator.MoveNext()
            collection.ReadXml(iterator, "CustomQuestions", "CustomQuestions.CustomQuestion")
            Return collection
        End Function

        ''' <summary>
        ''' Order matters: exercises are built from the new value sets, structures from those
        ''' exercises, and the base step runs last.
        ''' </summary>
        Public Overrides Sub ExerciseSetGenerate()
            GenerateNewData()
            CreateExercises()
            CreateStructure()
            MyBase.ExerciseSetGenerate()
        End Sub

        ''' <summary>
        ''' After opening, value sets already came from ReadElement, so exercises are rebuilt from
        ''' them rather than regenerated, then formatted before the base setup.
        ''' </summary>
        Public Overrides Sub SetupAfterOpen(ByVal width As Integer)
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
        ''' Draws NumberOfExercises questions from the active pool into fresh value sets and counts
        ''' those that stayed duplicates after the re-roll loop.
        ''' </summary>
        Public Overrides Sub GenerateNewData()
            'clear value sets each time data is generated
            ValueSets.Clear()

            'create a list of questions by getting the active questions in the _CustomQuestions collection
            Dim activeQuestions As New TCollection(Of CustomQuestion)
            Dim customQuestion As CustomQuestion
            For Each customQuestion In CustomQuestions
                ' Active questions are cloned so the value sets never hold the pool's own question
                ' objects.
                If customQuestion.Active Then activeQuestions.Add(CType(customQuestion.Clone, CustomQuestion))
            Next

            ' With no active questions a single safety question is used, so the index arrays below
            ' always have at least one question to point at.
            If (activeQuestions.Count = 0) Then activeQuestions.Add(Custom1Utilities.GetSafetyCustomQuestion)

            'create a list to use in the event we are randomizing and one in the event we aren't
            Dim questionIndices As ArrayList
            If RandomizeQuestions Then
                ' Both helpers take the pool size and the exercise count; the loop reads one index
                ' per exercise from the result.
                questionIndices = Utilities.GetRandomIndexArray(activeQuestions.Count, NumberOfExercises)
            Else
                questionIndices = Utilities.GetOrderedIndexArray(activeQuestions.Count, NumberOfExercises)
            End If

            Dim questionIndex, j As Integer
            Dim valueSet As Custom1ValueSet

            ' Reset here so only duplicates from this generation are counted.
            DuplicateCount = 0
            For i As Integer = 0 To NumberOfExercises - 1
                'create new value set
                valueSet = New Custom1ValueSet

                'check for duplicate...looping a fixed number of times
                'if we still haven't created a unique value set, then don't create any duplicate issues,
                'just let the duplicate come through...ignore, continue on
                j = 0
                ' Runs at most 11 passes (j from 0 to 10); a value set that is still a duplicate
                ' on the last pass adds 1 to DuplicateCount and is then added anyway.
                Do
                    'get the next question out of the active questions
                    questionIndex = CType(questionIndices(i), Integer)
                    customQuestion = activeQuestions(questionIndex)
                    valueSet.QuestionText = customQuestion.QuestionText
                    valueSet.AnswerText = customQuestion.AnswerText
                    valueSet.QuestionRtf = customQuestion.QuestionRtf
                    valueSet.AnswerRtf = customQuestion.AnswerRtf
                    ' Each value set gets the result of Clone rather than the question's own
                    ' picture reference.
                    valueSet.QuestionPicture = CType(customQuestion.QuestionPicture.Clone, HqPicture)
                    valueSet.AnswerPicture = CType(customQuestion.AnswerPicture.Clone, HqPicture)

                    'check for duplicate
                    If Not IsDuplicate(valueSet) Then Exit Do

                    'set re-roll count
                    If j = 10 Then
                        DuplicateCount += 1
                    End If
                    j += 1
                Loop While (j <= 10)

                'add valueSet
                ValueSets.Add(valueSet)
            Next

            ' ShowDuplicates is only ever set to True here, never cleared.
            If DuplicateCount > 0 Then ShowDuplicates = True
        End Sub
        ''' <summary>
        ''' A value set counts as a duplicate when both plain texts match one already added in this
        ''' generation; RTF and pictures are not compared.
        ''' </summary>
        Private Function IsDuplicate(ByVal valueSet As Custom1ValueSet) As Boolean
            For Each vSet As Custom1ValueSet In ValueSets
                If (vSet.AnswerText = valueSet.AnswerText) AndAlso (vSet.QuestionText = valueSet.QuestionText) Then Return True
            Next
            Return False
        End Function

        ''' <summary>
        ''' ExerciseIndex records the exercise's position, matching the value set it wraps.
        ''' </summary>
        Public Sub CreateExercises()
            Me.Items.Clear()
            For i As Integer = 0 To ValueSets.Count - 1
                Dim customExercise As New Custom1Exercise(ValueSets(i))
                customExercise.ExerciseIndex = i
                Me.Items.Add(customExercise)
            Next
        End Sub
        Public Sub CreateStructure()
            For Each exercise As Exercise In Items
                exercise.CreateStructure()
            Next
        End Sub
        ''' <summary>
        ''' A null font returns before the base class sees the change.
        ''' </summary>
        Public Overrides Sub ApplyFontChange(ByVal applyChangeTo As FontChangeEnumeration, ByVal newFont As System.Drawing.Font)
            If (newFont Is Nothing) Then
                Exit Sub
            End If
            MyBase.ApplyFontChange(applyChangeTo, newFont)
            Select Case applyChangeTo
                Case FontChangeEnumeration.ExerciseSets_Questions
                    'Update questions and valueSets...questions here will always be enabled
                    For i As Integer = 0 To CustomQuestions.Count - 1
                        CustomQuestions(i).UpdateFont(newFont)
                        ' Value sets hold their own RTF copies, so they must be updated too or the
                        ' exercises keep the old font.
                        UpdateValueSetsRtf(CustomQuestions(i))
                    Next
            End Select
        End Sub
        ''' <summary>
        ''' Only the question color target touches the custom questions; other targets go to the
        ''' base class alone.
        ''' </summary>
        Public Overrides Sub ApplyColorChange(ByVal applyChangeTo As ColorChangeEnumeration, ByVal newColor As System.Drawing.Color)
            MyBase.ApplyColorChange(applyChangeTo, newColor)

            Select Case applyChangeTo
                Case ColorChangeEnumeration.ExerciseSets_Questions
                    'update questions and valueSets...questions here will always be enabled
                    For i As Integer = 0 To CustomQuestions.Count - 1
                        CustomQuestions(i).UpdateColor(newColor)
                        UpdateValueSetsRtf(CustomQuestions(i))
                    Next
            End Select
        End Sub

        ''' <summary>
        ''' The key color is stored on Appearance first so RefreshStructure, which reads
        ''' Appearance.MyKeyColor, redraws with the new value.
        ''' </summary>
        Public Overrides Sub ApplyKeyColorChange(ByVal keyColor As System.Drawing.Color)
            Appearance.MyKeyColor = keyColor
            For i As Integer = 0 To CustomQuestions.Count - 1
                CustomQuestions(i).UpdateKeyColor(keyColor)
                UpdateValueSetsRtf(CustomQuestions(i))
            Next
            RefreshStructure()
        End Sub

        ''' <summary>
        ''' Value sets are updated when their question and answer text match the question, not by
        ''' position, since value sets are drawn at random from the active questions.
        ''' </summary>
        Private Sub UpdateValueSetsRtf(question As CustomQuestion)
            ' Several value sets drawn from the same question all match and are all updated.
            For Each valueSet As Custom1ValueSet In ValueSets
                If (valueSet.QuestionText = question.QuestionText) AndAlso (valueSet.AnswerText = question.AnswerText) Then
                    valueSet.QuestionRtf = question.QuestionRtf
                    valueSet.AnswerRtf = question.AnswerRtf
                End If
            Next
        End Sub
        ''' <summary>
        ''' Two passes: every exercise gets its formatting and number before any dimensions are
        ''' calculated.
        ''' </summary>
        Public Sub RefreshStructure()
            For Each exercise As Custom1Exercise In Items
                exercise.RefreshStructureFormat(Appearance.MyFont, Appearance.MyColor, Appearance.MyKeyColor, CType(AnswerAlignment, Integer), CType(PictureAlignment, Integer))
                exercise.RefreshExerciseNumber(Numbering.MyFont, Numbering.MyColor)
            Next
            For Each exercise As Custom1Exercise In Items
                exercise.CalculateDimensions()
            Next
        End Sub
        ''' <summary>
        ''' Finds the widest question or answer picture across all value sets, starting from 0, and
        ''' passes that single width to every exercise so pictures are sized consistently.
        ''' </summary>
        Public Overrides Sub AdjustQuestionsToFitColumnWidth(ByVal columnWidth As Integer, ByVal numberOfItemColumns As Integer)
            'adjustment is dependent on picture display width and width of column
            Dim valuePictureWidth As Integer

            'get the maximum width of any question or answer picture
            For Each valueSet As Custom1ValueSet In ValueSets
                If (valueSet.QuestionPicture.DisplayWidth > valuePictureWidth) Then
                    valuePictureWidth = valueSet.QuestionPicture.DisplayWidth
                End If
                If (valueSet.AnswerPicture.DisplayWidth > valuePictureWidth) Then
                    valuePictureWidth = valueSet.AnswerPicture.DisplayWidth
                End If
            Next

            ' With no exercises nothing is adjusted; with no value sets the maximum picture width
            ' stays 0.
            For Each exercise As Custom1Exercise In Me.Items
                'adjust picture width to current column width
                exercise.ReCalculateDimensions(columnWidth, valuePictureWidth)
                'reset answer line options since the line depths depend on
                'how much room there is between the question text rectangle
                'and the bottom item border...redundant but necessary in
                'order to save time in Print Controller
                exercise.SetAnswerLineOptions(Appearance.AnswerLines)
            Next
        End Sub

        ''' <summary>
        ''' One scrambled index list reorders both collections, so exercise i still pairs with value
        ''' set i; with numbers {2, 0, 1}, position 0 receives the old third value set and the old
        ''' third exercise.
        ''' </summary>
        Public Overrides Sub Shuffle()
            Dim tempValueSets As New TCollection(Of Custom1ValueSet)
            Dim tempItems As New ItemCollection
            'the numbers are the indices of the value sets in scrambled order
            Dim numbers As TCollection(Of Integer) = Utilities.GetScrambledIntegers( _
                ValueSets.Count)
            Dim i As Integer
            'loop through the stuff in ValueSet & Item collections and place it randomly in the 
            'temp collections.
            For i = 0 To ValueSets.Count - 1
                tempValueSets.Add(ValueSets.Item(numbers(i)))
                tempItems.Add(CType(Me.Items.Item(numbers(i)), Exercise))
            Next
            'dump whatever is in ValueSets and Items in the base class
            ValueSets.Clear()
            ' Both collections are emptied and refilled so the instances stay the same objects and
            ' only their order changes.
            Me.Items.Clear()
            'Now add the shuffled exercises to the original collections
            For Each ValueSet As Custom1ValueSet In tempValueSets
                ValueSets.Add(ValueSet)
            Next
            For Each Exercise As Exercise In tempItems
                Me.Items.Add(Exercise)
            Next
        End Sub

        ''' <summary>
        ''' Writes an element named by ElementName holding the General properties, the base class
        ''' content and a ValueSets child with one entry per value set; ReadElement expects that
        ''' layout.
        ''' </summary>
        Public Overrides Function WriteElement(ByVal writer As System.Xml.XmlWriter) As System.Xml.XmlWriter
            If (writer Is Nothing) Then Throw New ArgumentNullException("writer")
            writer.WriteStartElement(ElementName, "http://www.zallalor.com")

            'write general properties
            writer = XmlUtilities.WriteProperties(writer, Me, "General")

            'write base class element
            writer = MyBase.WriteElement(writer)

            writer.WriteStartElement("ValueSets", "http://www.zallalor.com")
            For Each valueSet As Custom1ValueSet In ValueSets
                writer = valueSet.WriteXml(writer)
            Next
            ' The first end tag closes ValueSets, the second the outer element.
            writer.WriteEndElement()
            writer.WriteEndElement()

            Return writer
        End Function
        ''' <summary>
        ''' Options carry settings only: no value sets and no wrapping element.
        ''' </summary>
        Public Overrides Function WriteOptions(ByVal writer As System.Xml.XmlWriter) As System.Xml.XmlWriter
            If (writer Is Nothing) Then Throw New ArgumentNullException("writer")
            'write general properties
            writer = XmlUtilities.WriteProperties(writer, Me, "General")

            'write base class options
            writer = MyBase.WriteOptions(writer)

            Return writer
        End Function

        Public Overrides Sub ReadElement(ByVal iterator As System.Xml.XPath.XPathNodeIterator)
            ' A null iterator is ignored rather than rejected.
            If (iterator Is Nothing) Then Exit Sub

            XmlUtilities.ReadProperties(iterator, Me, "General", False)
            MyBase.ReadElement(iterator)

            ' Finds the ValueSets element in the namespace, including the current node, then walks
            ' its element children.
            Dim iter As XPathNodeIterator = iterator.Current.SelectDescendants("ValueSets", "http://www.zallalor.com", True)
            iter.MoveNext()
            iter = iter.Current.SelectChildren(XPathNodeType.Element)
            If iter.Count > 0 Then
                While (iter.MoveNext())
                    ' Each child element becomes one value set read from its own child elements,
                    ' appended to whatever ValueSets already holds.
                    Dim valueSet As New Custom1ValueSet
                    Dim childIter As XPathNodeIterator = iter.Current.SelectChildren(XPathNodeType.Element)
                    valueSet.ReadXml(childIter)
                    ValueSets.Add(valueSet)
                End While
            End If
        End Sub
        Public Overrides Sub ReadOptions(ByVal iterator As System.Xml.XPath.XPathNodeIterator)
            If (iterator Is Nothing) Then Exit Sub
            XmlUtilities.ReadProperties(iterator, Me, "General", False)
            MyBase.ReadOptions(iterator)
        End Sub

        ''' <summary>
        ''' Editing any item opens the whole question editor; the item argument is not used.
        ''' </summary>
        Public Overrides Function EditItem(ByVal item As Item) As Boolean
            Return EditElement1()
        End Function

        Public Overrides Function EditElement1() As Boolean
            ' The editor works on a clone, so cancelling leaves CustomQuestions untouched.
            Dim editor As New Custom1QuestionEditor(CType(CustomQuestions.Clone, TCollection(Of CustomQuestion)), CustomQuestionsFilePath, Appearance.MyFont, Appearance.MyColor, Appearance.MyKeyColor)
            Return UpdateProblemTemplates(editor)
        End Function

        ''' <summary>
        ''' Shows the dialog; only OK replaces the pool, records the path, and regenerates the set,
        ''' returning True.
        ''' </summary>
        Public Function UpdateProblemTemplates(ByVal editor As Custom1QuestionEditor) As Boolean
            Dim result As DialogResult = editor.ShowDialog
            If (result = DialogResult.OK) Then
                CustomQuestions = CType(editor.CustomQuestions.Clone, TCollection(Of CustomQuestion))
                CustomQuestionsFilePath = editor.FilePath
                ' A path that does not exist means default questions, so the label changes and the
                ' path is cleared.
                If System.IO.File.Exists(CustomQuestionsFilePath) Then
                    CustomQuestionsEditor = System.IO.Path.GetFileNameWithoutExtension(CustomQuestionsFilePath)
                Else
                    CustomQuestionsEditor = "default questions"
                    CustomQuestionsFilePath = String.Empty
                End If
                ExerciseSetGenerate()
                Return True
            Else
                Return False
            End If
        End Function

        ''' <summary>
        ''' MemberwiseClone copies field references, so both collections are replaced with their own
        ''' clones before the object is passed through the Clone(obj) overload.
        ''' </summary>
        Public Overrides Function Clone() As Object
            Dim obj As Custom1 = CType(MyBase.MemberwiseClone, Custom1)

            obj.ValueSets = CType(ValueSets.Clone, TCollection(Of Custom1ValueSet))
            obj.CustomQuestions = CType(CustomQuestions.Clone, TCollection(Of CustomQuestion))

            obj = CType(Clone(obj), Custom1)

            Return obj
        End Function
    End Class
End Namespace
