' Generates a worksheet of word problems from editable templates by filling number tags with
' random values and name and object tags with picks from active lists, then computing and wording
' each answer. Templates come from a saved templates file or a default set (Load), and are
' replaced through the editor dialog, which then regenerates the set. GenerateNewData fills
' ValueSets, and CreateExercises must then rebuild Items from them, followed by CreateStructure
' and RefreshStructure or the column-width adjustment. ValueSets and Items stay paired by
' position, which Shuffle keeps. The value sets and options are written to and read back from XML,
' so an opened file rebuilds its exercises without generating new data.
Imports ZallaLor.MathResourceStudio7.WordProblems
Imports ZallaLor.MathResourceStudio7.MyCollections
Imports System.Xml.XPath
Imports VisualHint.SmartPropertyGrid
Imports ZallaLor.MathResourceStudio7.Enumerations

Namespace CustomWordProblems
''' <summary>
''' Word-problem activity whose per-exercise data lives in ValueSets and whose displayed exercises
''' in Items are built one-to-one from it.
''' </summary>
Public Class MyWordProblems
    Inherits WordProblemActivity

#Region "Variables"

    ''' <summary>
    ''' One entry per generated exercise, holding question text, answer text, solution and number
    ''' format; it is saved and read back so a reopened file shows the same problems.
    ''' </summary>
    Private _valueSets As TCollection(Of WordProblemsValueSet) = New TCollection(Of WordProblemsValueSet)
    ''' <summary>
    ''' Full template list, including inactive templates; GenerateNewData draws only from the active
    ''' ones.
    ''' </summary>
    Private _problemTemplates As TCollection(Of WordProblemTemplate) = New TCollection(Of WordProblemTemplate)
    ''' <summary>
    ''' Default formatting, under which small whole numbers are written as words.
    ''' </summary>
    Private _numberFormat As NumberFormatType = NumberFormatType.NumbersLessThanTenAsWords
    ''' <summary>
    ''' When set, GenerateNewData redraws numbers up to 1001 times looking for a valid,
    ''' non-fractional solution.
    ''' </summary>
    Private _favorNonFractionalAnswers As Boolean

#End Region

#Region "Properties"

    Public ReadOnly Property ValueSets() As TCollection(Of WordProblemsValueSet)
        Get
            Return _valueSets
        End Get
    End Property

    Public Property ProblemTemplates() As TCollection(Of WordProblemTemplate)
        Get
            Return _problemTemplates
        End Get
        Set(ByVal Value As TCollection(Of WordProblemTemplate))
            _problemTemplates = Value
        End Set
    End Property

    ''' <summary>
    ''' The grid lists four labels, and GetProperties sizes the radio-button row by their count.
    ''' </summary>
    <System.ComponentModel.Browsable(True), PropertyValueDisplayedAs(New String() {"All Numbers as Numerals", "Numbers Less than Ten as Words", "Numbers to Twenty as Words", "All Numbers as Words"})> _
    Public Property NumberFormat() As NumberFormatType
        Get
            Return _numberFormat
        End Get
        Set(ByVal Value As NumberFormatType)
            _numberFormat = Value
        End Set
    End Property

    <System.ComponentModel.Browsable(True), PropertyValueDisplayedAs(New String() {"", ""})> _
    Public Property FavorNonFractionalAnswers() As Boolean
        Get
            Return _favorNonFractionalAnswers
        End Get
        Set(ByVal Value As Boolean)
            _favorNonFractionalAnswers = Value
        End Set
    End Property

#End Region

#Region "Methods --- Public Class Members"

    ''' <summary>
    ''' Adds this activity's rows under the parent returned by GetInitialProperties, then lets
    ''' GetFinalProperties append the rest, so that call order fixes where these rows appear. The
    ''' four editor rows are edit buttons bound by name to properties such as TemplatesEditor; the
    ''' two option rows are bound to FavorNonFractionalAnswers and NumberFormat.
    ''' </summary>
    Public Overrides Sub GetProperties(ByVal propGrid As PropertyGrid)
        If propGrid Is Nothing Then Throw New ArgumentNullException("propGrid")
        Dim prop1, propX As PropertyEnumerator

        prop1 = GetInitialProperties(propGrid)

        ' The row text is the TemplatesEditor property, which LoadProblemTemplates and
        ' UpdateProblemTemplates set to the template file name or to "default templates".
        propX = propGrid.AppendProperty(prop1, PropertyGridLocationEnumeration.Templates, "Edit Problem Templates", Me, "TemplatesEditor", "")
        propX.Property.Feel = propGrid.GetRegisteredFeel("editbutton")
        propX.Property.ImageIndex = 0
        propX.Property.Tag = PropertyTagEnumeration.Refresh
        propX.Property.Comment = "Opens the problem templates editor."

        propX = propGrid.AppendProperty(prop1, PropertyGridLocationEnumeration.ProblemObjects1, "Edit Problem Objects 1", Me, "ObjectsEditor1", "")
        propX.Property.Feel = propGrid.GetRegisteredFeel("editbutton")
        propX.Property.ImageIndex = 1
        propX.Property.Tag = PropertyTagEnumeration.Refresh
        propX.Property.Comment = "Opens the problem objects 1 editor."

        propX = propGrid.AppendProperty(prop1, PropertyGridLocationEnumeration.ProblemObjects2, "Edit Problem Objects 2", Me, "ObjectsEditor2", "")
        propX.Property.Feel = propGrid.GetRegisteredFeel("editbutton")
        propX.Property.ImageIndex = 1
        propX.Property.Tag = PropertyTagEnumeration.Refresh
        propX.Property.Comment = "Opens the problem objects 2 editor."

        propX = propGrid.AppendProperty(prop1, PropertyGridLocationEnumeration.Names, "Edit Problem Names", Me, "NamesEditor", "")
        propX.Property.Feel = propGrid.GetRegisteredFeel("editbutton")
        propX.Property.ImageIndex = 2
        propX.Property.Tag = PropertyTagEnumeration.Refresh
        propX.Property.Comment = "Opens the problem names editor."

        ' The two option rows carry the ExerciseSetGenerate tag instead of Refresh, unlike the
        ' editor buttons above.
        propX = propGrid.AppendProperty(prop1, PropertyGridLocationEnumeration.FavorNonFractionalAnswers, "Favor Non-Fractional Answers", Me, "FavorNonFractionalAnswers", "")
        propX.Property.Feel = propGrid.GetRegisteredFeel("checkbox")
        propX.Property.Value.Look = New PropertyCheckboxLook
        propX.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate
        propX.Property.Comment = "If checked, non-fractional answers will be attempted where question structure and parameters allow."

        propX = propGrid.AppendProperty(prop1, PropertyGridLocationEnumeration.NumberFormat, "Number Format", Me, "NumberFormat", "")
        propX.Property.Feel = propGrid.GetRegisteredFeel("radiobutton")
        propX.Property.Value.Look = New PropertyRadioButtonLook
        ' Makes the radio-button row as tall as the number of displayed labels; with the four
        ' NumberFormat labels it is four rows high.
        propX.Property.HeightMultiplier = propX.Property.Value.GetDisplayedValues.Length
        propX.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate
        propX.Property.Comment = "Sets the formatting for numbers in the problems. Note that currency, decimal, and fractional values are not currently included in number formatting as words."

        GetFinalProperties(propGrid)

    End Sub

    ''' <summary>
    ''' The answer bank is on, while the duplicate warning is off; repeats are instead counted in
    ''' DuplicateCount and flagged through ShowDuplicates.
    ''' </summary>
    Public Sub New()
        MyBase.New()
        Me.ElementName = "CustomWordProblems.MyWordProblems"
        Me.Name = "Custom Word Problems"

        Me.Instructions.Text = "Solve."
        Me.Title.Text = Me.Name

        Me.HasAnswerBank = True
        Me.HasDuplicateWarning = False

    End Sub

    ''' <summary>
    ''' Templates are loaded first, then the two object lists and the names list that
    ''' GenerateNewData draws from.
    ''' </summary>
    Public Overrides Sub Load()
        LoadProblemTemplates()

        LoadProblemObjects1()
        LoadProblemObjects2()
        LoadProblemNames()

    End Sub

    ''' <summary>
    ''' Falls back to the default templates in four cases: the file is missing, the document cannot
    ''' be read, its data type is not CustomWordProblemTemplates, or it yields no templates. Only a
    ''' successful read keeps TemplatesFilePath. For a file named Fractions.xml, the grid then shows
    ''' "Fractions".
    ''' </summary>
    Private Sub LoadProblemTemplates()
        ' Sets the initial collection of problem templates.

        If System.IO.File.Exists(TemplatesFilePath) = False Then
            ' If somehow the templates file is missing, just load the default templates.
            Me.LoadDefaultTemplates()
        Else
            ' If an templates file path has been stored, load those templates.
            Dim document As System.Xml.XmlDocument = XmlUtilities.GetNewXmlDocumentForRead(TemplatesFilePath)

            If document Is Nothing Then
                Me.LoadDefaultTemplates()
            Else
                Dim navigator As XPathNavigator = document.CreateNavigator

                If XmlUtilities.DataFileTypeIsMatch(navigator, "CustomWordProblemTemplates") = False Then
                    Me.LoadDefaultTemplates()
                Else
                    ' Finds the WordProblemTemplates element in the activity's namespace, and
                    ' MoveNext positions the iterator on it so that ReadXml reads from the current
                    ' node.
                    Dim iterator As XPathNodeIterator = navigator.SelectDescendants("WordProblemTemplates", "http://www.zallalor.com", True)
                    iterator.MoveNext()

                    ProblemTemplates.ReadXml(iterator, "WordProblemTemplates", "CustomWordProblems.WordProblemTemplate")

                    If ProblemTemplates.Count > 0 Then
                        TemplatesEditor = System.IO.Path.GetFileNameWithoutExtension(TemplatesFilePath)
                    Else
                        Me.LoadDefaultTemplates()
                    End If
                End If
            End If
        End If

    End Sub

    ''' <summary>
    ''' Resets all three pieces of template state together, so an empty path always goes with the
    ''' "default templates" label.
    ''' </summary>
    Private Sub LoadDefaultTemplates()

        ProblemTemplates = WordProblemsUtilities.GetDefaultTemplates()
        TemplatesEditor = "default templates"
        TemplatesFilePath = String.Empty

    End Sub

    ''' <summary>
    ''' The order matters: value sets must exist before exercises are built from them, and exercises
    ''' must exist before their structure is created.
    ''' </summary>
    Public Overrides Sub ExerciseSetGenerate()
        ' Sets all values for a new exercise set.

        GenerateNewData()
        CreateExercises()
        CreateStructure()

        MyBase.ExerciseSetGenerate()

    End Sub

    ''' <summary>
    ''' Opening a saved file reuses the ValueSets already read by ReadElement instead of generating
    ''' new data, then rebuilds exercises, structure and formatting.
    ''' </summary>
    Public Overrides Sub SetupAfterOpen(ByVal width As Integer)

        CreateExercises()
        CreateStructure()

        RefreshStructure()

        MyBase.SetupAfterOpen(width)

    End Sub

    Public Overrides Sub Refresh()
        ' Call the refresh base method.
        MyBase.Refresh()
        RefreshStructure()
    End Sub

    Public Overrides Sub ExerciseSetUpdate()
        ' This method is called when a user hits the update button.
        MyBase.ExerciseSetUpdate()

    End Sub

    ''' <summary>
    ''' Each exercise gets a template (one per exercise by position), random numbers for its number
    ''' tags, names from three rotating pools and objects chosen by exercise position. It also gets
    ''' a solution computed from the filled formula. Each exercise is retried up to six times to
    ''' avoid an exact repeat of question and answer.
    ''' </summary>
    Public Overrides Sub GenerateNewData()
        ' Sets parametric values to be used for generating exercises. Calls base
        ' version which may generate Equations, Answer Bank, and Duplicate Warning data.

        Dim templateIndex, valueIndex, namesIndex1, namesIndex2, namesIndex3 As Integer

        ' Active templates are cloned so that changes made during generation never reach the
        ' stored ProblemTemplates.
        Dim templateCollection As New TCollection(Of WordProblemTemplate)
        For Each t As WordProblemTemplate In ProblemTemplates
            If t.Active = True Then
                templateCollection.Add(CType(t.Clone, WordProblemTemplate))
            End If
        Next

        If templateCollection.Count = 0 Then
            ' Need a safety check here in case user has deactivated all templates.
            templateCollection.Add(WordProblemsUtilities.GetSafetyProblemTemplate)
        End If

        Dim templateIndices As ArrayList = Nothing
        ' The loop over exercises reads templates.Item(i) for every i below NumberOfExercises, so
        ' this list must hold at least that many entries.
        templateIndices = Utilities.GetRandomIndexArray(templateCollection.Count, NumberOfExercises)

        Dim templates As New TCollection(Of WordProblemTemplate)
        For i As Integer = 0 To templateIndices.Count - 1
            templateIndex = templateIndices(i)

            Dim template As WordProblemTemplate = CType(templateCollection(templateIndex).Clone, WordProblemTemplate)
            templates.Add(template)
        Next

        Dim problemObjectsCollection1 As TCollection(Of ProblemObject) = ProblemUtilities.GetActiveObjectsCollection(ProblemObjects1)
        Dim objectIndices1 As ArrayList = Nothing
        ' Each object list gets six times NumberOfExercises random indices; with 10 exercises that
        ' is 60.
        objectIndices1 = Utilities.GetRandomIndexArray(problemObjectsCollection1.Count, NumberOfExercises * 6)

        Dim objects1 As New TCollection(Of ProblemObject)
        For i As Integer = 0 To objectIndices1.Count - 1
            valueIndex = objectIndices1.Item(i)
            Dim problemObject1 As ProblemObject = CType(problemObjectsCollection1(valueIndex).Clone, ProblemObject)
            objects1.Add(problemObject1)
        Next

        Dim problemObjectsCollection2 As TCollection(Of ProblemObject) = ProblemUtilities.GetActiveObjectsCollection(ProblemObjects2)
        Dim objectIndices2 As ArrayList = Nothing
        objectIndices2 = Utilities.GetRandomIndexArray(problemObjectsCollection2.Count, NumberOfExercises * 6)

        Dim objects2 As New TCollection(Of ProblemObject)
        For i As Integer = 0 To objectIndices2.Count - 1
            valueIndex = objectIndices2(i)
            Dim problemObject2 As ProblemObject = CType(problemObjectsCollection2(valueIndex).Clone, ProblemObject)
            objects2.Add(problemObject2)
        Next

        Dim namesCollectionMixed As TCollection(Of ZallaLor.MathResourceStudio7.WordProblems.ProblemName) = ProblemUtilities.GetActiveNamesCollection(ProblemNames, "mixed")
        ' Three separate name pools (mixed, male, female) each get their own random index list and
        ' their own running position, namesIndex1 to namesIndex3.
        Dim namesIndicesMixed As ArrayList = ZallaLor.MathResourceStudio7.MyMath.Utilities.GetRandomIndexArray(namesCollectionMixed.Count, NumberOfExercises * 6)

        Dim namesCollectionMale As TCollection(Of ZallaLor.MathResourceStudio7.WordProblems.ProblemName) = ProblemUtilities.GetActiveNamesCollection(ProblemNames, "male")
        Dim namesIndicesMale As ArrayList = ZallaLor.MathResourceStudio7.MyMath.Utilities.GetRandomIndexArray(namesCollectionMale.Count, NumberOfExercises * 6)

        Dim namesCollectionFemale As TCollection(Of ZallaLor.MathResourceStudio7.WordProblems.ProblemName) = ProblemUtilities.GetActiveNamesCollection(ProblemNames, "female")
        Dim namesIndicesFemale As ArrayList = ZallaLor.MathResourceStudio7.MyMath.Utilities.GetRandomIndexArray(namesCollectionFemale.Count, NumberOfExercises * 6)

        ' IsDuplicate compares against ValueSets as it fills, so clearing it here keeps the
        ' previous set's problems from counting as repeats.
        DuplicateCount = 0
        ValueSets.Clear()

        Dim tagText1 As String = String.Empty
        Dim tagText2 As String = String.Empty
        Dim questionText As String = String.Empty
        Dim answerText As String = String.Empty
        Dim formula As String = String.Empty
        Dim problemObject1Singular As String = String.Empty

        Dim min As Decimal
        Dim max As Decimal
        Dim places As Integer
        Dim valueString As String
        Dim value As Decimal
        Dim solutionIsValid As Boolean

        For i As Integer = 0 To NumberOfExercises - 1

            Dim valueSet As New WordProblemsValueSet

            ' Test for duplication up to six times
            For j As Integer = 0 To 5
                ' A fresh template is built from the chosen one on every attempt, so the tags are
                ' parsed anew and each retry gets new numbers and names.
                Dim template As New WordProblemTemplate

                template.Formula = templates.Item(i).Formula
                template.Formula = WordProblemsUtilities.CleanFormula(template.Formula)
                template.AnswerTemplate = templates.Item(i).AnswerTemplate

                template.QuestionTemplate = templates.Item(i).QuestionTemplate
                template.QuestionTemplate = WordProblemsUtilities.CleanTemplateText(template.QuestionTemplate)

                template.ParseTemplateTags()

                If FavorNonFractionalAnswers Then

                    Dim counter As Integer = 0
                    ' Each pass redraws every number tag and recomputes the formula. It stops at
                    ' the first valid, non-fractional solution, or after 1001 passes (counter 0
                    ' through 1000) with the last values kept even if they fail.
                    Do

                        ' Loop through template tags, assigning random values.
                        For q As Integer = 0 To template.TemplateTags.Count - 1
                            tagText1 = template.TemplateTags.Item(q).Tag
                            Select Case template.TemplateTags.Item(q).TagType

                                Case TagTypeEnumeration.Number
                                    ' This should handle whole numbers, negatives, or decimals.
                                    min = WordProblemsUtilities.GetValueFromTag(tagText1, 0)
                                    max = WordProblemsUtilities.GetValueFromTag(tagText1, 1)
                                    places = WordProblemsUtilities.GetGreatestNumberOfDecimalPlaces(min, max)
                                    value = WordProblemsUtilities.GetRandomDecimal(min, max, places)

                                    ' Value holds the plain number used in the formula, while
                                    ' ValueFormatted holds the text shown in the question.
                                    template.TemplateTags.Item(q).Value = CStr(value)
                                    template.TemplateTags.Item(q).ValueFormatted = CStr(value)

                                    If places = 0 Then
                                        ' If it's not a decimal number, we format it here. Otherwise, formatted is the same as unformatted.
                                        template.TemplateTags.Item(q).ValueFormatted = WordProblemsUtilities.NumberValueToWords(value, Me.NumberFormat)
                                    End If
                            End Select
                        Next

                        ' Formula tags are parsed only after the number tags have values, so the
                        ' expression uses this attempt's numbers.
                        template.ParseFormulaTags()

                        formula = template.GetExpressionForSolution()
                        solutionIsValid = template.IsSolutionValid(formula)

                        If solutionIsValid Then
                            If template.IsSolutionFractional(formula) = False Then
                                Exit Do
                            End If
                        End If

                        counter += 1
                    Loop Until counter > 1000

                Else

                    ' Loop through template tags, assigning random values.
                    For q As Integer = 0 To template.TemplateTags.Count - 1
                        tagText1 = template.TemplateTags.Item(q).Tag
                        Select Case template.TemplateTags.Item(q).TagType

                            Case TagTypeEnumeration.Number
                                ' This should handle whole numbers, negatives, or decimals.
                                min = WordProblemsUtilities.GetValueFromTag(tagText1, 0)
                                max = WordProblemsUtilities.GetValueFromTag(tagText1, 1)
                                places = WordProblemsUtilities.GetGreatestNumberOfDecimalPlaces(min, max)
                                value = WordProblemsUtilities.GetRandomDecimal(min, max, places)

                                template.TemplateTags.Item(q).Value = CStr(value)
                                template.TemplateTags.Item(q).ValueFormatted = CStr(value)

                                If places = 0 Then
                                    ' If it's not a decimal number, we format it here. Otherwise, formatted is the same as unformatted.
                                    template.TemplateTags.Item(q).ValueFormatted = WordProblemsUtilities.NumberValueToWords(value, Me.NumberFormat)
                                End If
                        End Select
                    Next

                    ' Without the favor option there is a single draw per attempt, and validity is
                    ' handled by the retry below.
                    template.ParseFormulaTags()

                    formula = template.GetExpressionForSolution()
                    solutionIsValid = template.IsSolutionValid(formula)

                    ' An invalid attempt skips the names, the answer and the duplicate check, so
                    ' valueSet keeps whatever an earlier attempt put in it.
                    If solutionIsValid = False AndAlso j < 5 Then
                        ' Bad answer, try again. The last attempt goes on, so a wrong formula shows its error as the answer.
                        GoTo TryAgain
                    End If

                End If

                ' Assign names and objects
                For p As Integer = 0 To template.TemplateTags.Count - 1
                    tagText1 = template.TemplateTags.Item(p).Tag
                    Select Case template.TemplateTags.Item(p).TagType
                        Case TagTypeEnumeration.Name
                            ' Each pool position wraps to 0 at the end of its index list and
                            ' carries over across exercises and retries; with 60 indices, the 61st
                            ' mixed name reuses index entry 0.
                            If namesIndex1 >= namesIndicesMixed.Count Then namesIndex1 = 0
                            valueIndex = CInt(namesIndicesMixed.Item(namesIndex1))
                            template.TemplateTags.Item(p).Value = namesCollectionMixed.Item(valueIndex).Name
                            template.TemplateTags.Item(p).NameGender = namesCollectionMixed.Item(valueIndex).Gender
                            namesIndex1 += 1
                        Case TagTypeEnumeration.NameMale
                            If namesIndex2 >= namesIndicesMale.Count Then namesIndex2 = 0
                            valueIndex = CInt(namesIndicesMale.Item(namesIndex2))
                            template.TemplateTags.Item(p).Value = namesCollectionMale.Item(valueIndex).Name
                            template.TemplateTags.Item(p).NameGender = namesCollectionMale.Item(valueIndex).Gender
                            namesIndex2 += 1
                        Case TagTypeEnumeration.NameFemale
                            If namesIndex3 >= namesIndicesFemale.Count Then namesIndex3 = 0
                            valueIndex = CInt(namesIndicesFemale.Item(namesIndex3))
                            template.TemplateTags.Item(p).Value = namesCollectionFemale.Item(valueIndex).Name
                            template.TemplateTags.Item(p).NameGender = namesCollectionFemale.Item(valueIndex).Gender
                            namesIndex3 += 1
                        ' Objects are picked by exercise position i, so every retry of one
                        ' exercise gets the same objects; only numbers and names vary.
                        Case TagTypeEnumeration.ProblemObject1
                            template.TemplateTags.Item(p).Value = objects1.Item(i).Plural
                            problemObject1Singular = objects1.Item(i).Singular
                        Case TagTypeEnumeration.ProblemObject2
                            template.TemplateTags.Item(p).Value = objects2.Item(i).Plural
                            problemObject1Singular = objects2.Item(i).Singular
                    End Select
                Next

                ' The question text is built only after every number, name and object tag has a
                ' value.
                template.ProcessQuestion()
                valueSet.QuestionText = template.QuestionText

                Dim answer As String = String.Empty
                Dim formulaError As String = String.Empty
                Dim solution As String = String.Empty
                Dim solutionFormatted As String = String.Empty
                Dim answerTagError As String = String.Empty

                ' The answer is chosen in order of priority: a missing formula, then a formula
                ' error, then a missing <ans> tag, and otherwise the processed answer text.
                If template.Formula.Trim = String.Empty Then
                    formulaError = "No formula."
                Else
                    template.ParseAnswerTags()
                    ' The formula used is the one computed by the last draw above.
                    template.Solution = template.CalculateSolutionAsString(formula)

                    If template.Solution.Trim = String.Empty Then
                        formulaError = "Formula has error(s)."
                    Else
                        ' A solution starting with "#" is an error; for example "#abc" gives the
                        ' answer "abc" and leaves solution empty.
                        If template.Solution.Trim.Substring(0, 1) = "#" Then
                            formulaError = template.Solution.Trim.Substring(1) ' Assuming here that an error message will follow #.
                        Else
                            solution = template.Solution.Trim
                            solutionFormatted = WordProblemsUtilities.NumberValueToWords(template.Solution.Trim, Me.NumberFormat)
                        End If
                    End If

                    If template.AnswerTags.Count = 0 Then
                        ' The answer tag is missing.
                        answerTagError = "Answer tag <ans> missing."
                    Else
                        If solution.Trim <> String.Empty Then
                            ' ProcessAnswer runs only with a real solution, and it receives both
                            ' the raw and the worded forms plus the singular object name.
                            template.ProcessAnswer(solution, solutionFormatted, problemObject1Singular)
                        End If
                    End If
                End If

                If formulaError.Trim <> String.Empty Then
                    ' There's an error with the formula
                    answer &= formulaError
                ElseIf answerTagError.Trim <> String.Empty Then
                    ' There's an error with the answer template
                    answer &= answerTagError
                Else
                    answer &= template.AnswerText
                End If

                valueSet.SolutionValue = solution
                valueSet.AnswerText = answer

                ' An exact match on both question and answer text triggers a retry. On the sixth
                ' attempt (j = 5) the repeat is counted and kept, because the loop ends with this
                ' valueSet anyway.
                If IsDuplicate(valueSet) = False Then
                    ' Test passed, so exit loop
                    Exit For
                Else
                    If j = 5 Then DuplicateCount += 1
                End If
TryAgain:
            Next

            ' The current NumberFormat is stored with each value set, so it is saved and read back
            ' with that set.
            valueSet.NumberFormat = Me.NumberFormat
            ValueSets.Add(valueSet)
        Next ' i

        ' ShowDuplicates is only ever turned on here, when at least one exercise still repeats
        ' after six attempts.
        If DuplicateCount > 0 Then ShowDuplicates = True

    End Sub

    ''' <summary>
    ''' Scans every earlier value set linearly; a set with the same question but a different answer
    ''' is not a duplicate.
    ''' </summary>
    Private Function IsDuplicate(ByVal valueSet As WordProblemsValueSet) As Boolean
        ' Tests for matching Question Text AND Answer Text.

        For i As Integer = 0 To ValueSets.Count - 1
            If ValueSets.Item(i).AnswerText = valueSet.AnswerText AndAlso ValueSets.Item(i).QuestionText = valueSet.QuestionText Then
                Return True
            End If
        Next

        Return False
    End Function

    ''' <summary>
    ''' Rebuilds Items from scratch so that Items(k) wraps ValueSets(k); ExerciseIndex records that
    ''' position, which EditItem later uses to update the answer bank.
    ''' </summary>
    Public Sub CreateExercises()
        ' Sets exercise group properties. Adds an exercise to each equation item.

        Items.Clear()

        For i As Integer = 0 To ValueSets.Count - 1
            Dim exercise As New WordProblemsExercise(ValueSets.Item(i))
            exercise.ExerciseIndex = i
            Items.Add(exercise)
        Next

    End Sub

    Public Sub CreateStructure()

        For Each exercise As ZallaLor.MathResourceStudio7.Items.Exercise In Items
            exercise.CreateStructure()
        Next

    End Sub

    ''' <summary>
    ''' All exercises get their fonts, colors and numbering first, and only then are their
    ''' dimensions calculated, in a second pass.
    ''' </summary>
    Public Sub RefreshStructure()

        For Each exercise As WordProblemsExercise In Items
            exercise.RefreshStructureFormat(Appearance.MyFont, Appearance.MyColor, Appearance.MyKeyColor)
            exercise.RefreshExerciseNumber(Numbering.MyFont, Numbering.MyColor)
        Next

        For Each exercise As WordProblemsExercise In Items

            exercise.CalculateDimensions()
        Next

    End Sub

    ''' <summary>
    ''' With more than one item column, each exercise wraps to 8 less than the column width; for
    ''' example, a width of 300 with two columns gives 292. Answer lines are widened only after
    ''' every exercise has been re-measured.
    ''' </summary>
    Public Overrides Sub AdjustQuestionsToFitColumnWidth(ByVal columnWidth As Integer, ByVal numberOfItemColumns As Integer)
        ' Handles wrapping of questions and answers, accounting for columns in a grouping.
        ' Don't override this in child classes whose Answer Bank or Duplicate Warning line just
        ' takes up one line and doesn't need to be adjusted for column width.
        ' This is not called from the constructor because it's handled in the setup process.
        Dim columnAdjustment As Integer

        If numberOfItemColumns > 1 Then
            columnAdjustment = columnWidth - 8
        Else
            columnAdjustment = columnWidth
        End If

        For Each exercise As WordProblemsExercise In Items
            exercise.ReCalculateDimensions(columnAdjustment)
        Next

        ' Set width of all answer lines
        SetAnswerLines()

    End Sub

    ''' <summary>
    ''' Finds the widest answer label, with the width of "99" in the current font as a floor, and
    ''' applies it to every exercise. For example, labels of 20, 45 and 30 against a floor of 15
    ''' give all lines a width of 45.
    ''' </summary>
    Public Sub SetAnswerLines()
        ' Sets width of answer lines based on the widest numeric answer in the exercise set.

        Dim maxLabelWidth As Integer = Utilities.GetStringWidth("99", Appearance.MyFont)

        For Each exercise As WordProblemsExercise In Items
            Dim labelWidth As Integer = exercise.AcquireAnswerLabelWidth
            If labelWidth > maxLabelWidth Then
                maxLabelWidth = labelWidth
            End If
        Next

        For Each exercise As WordProblemsExercise In Items
            exercise.AnswerLineWidth = maxLabelWidth
            exercise.SetAnswerLineOptions(Appearance.AnswerLines)
        Next

    End Sub

    ''' <summary>
    ''' Uses one scrambled permutation for both collections, so ValueSets(k) and Items(k) still
    ''' describe the same problem after the shuffle.
    ''' </summary>
    Public Overrides Sub Shuffle()
        ' An array of random ordering numbers is used to scramble the problems.

        Dim sourceItems As New TCollection(Of WordProblemsValueSet)
        Dim sourceExercises As New ZallaLor.MathResourceStudio7.Items.ItemCollection
        Dim randomOrder As TCollection(Of Integer) = ZallaLor.MathResourceStudio7.MyMath.Utilities.GetScrambledIntegers(Me.ValueSets.Count)

        For i As Integer = 0 To ValueSets.Count - 1
            sourceItems.Add(Me.ValueSets.Item(randomOrder.Item(i)))
            sourceExercises.Add(Me.Items.Item(randomOrder.Item(i)))
        Next i

        ValueSets.Clear()
        Items.Clear()

        For Each valueSet As WordProblemsValueSet In sourceItems
            ValueSets.Add(valueSet)
        Next

        For Each item As ZallaLor.MathResourceStudio7.Items.Exercise In sourceExercises
            Me.Items.Add(item)
        Next

    End Sub

    ''' <summary>
    ''' Writes one element named by ElementName that holds the "General" properties, the base class
    ''' content and a ValueSets element with one entry per value set; ReadElement reads the same
    ''' layout back.
    ''' </summary>
    Public Overloads Overrides Function WriteElement(ByVal writer As System.Xml.XmlWriter) As System.Xml.XmlWriter
        ' Saves the options as well as parametric values for this activity.

        If writer Is Nothing Then Throw New ArgumentNullException("writer")

        writer.WriteStartElement(ElementName, "http://www.zallalor.com")

        ' Options
        writer = XmlUtilities.WriteProperties(writer, Me, "General")
        writer = MyBase.WriteElement(writer)

        ' Mixing information.
        writer.WriteStartElement("ValueSets", "http://www.zallalor.com")
        For Each valueSet As WordProblemsValueSet In Me.ValueSets
            writer = valueSet.WriteXml(writer)
        Next
        writer.WriteEndElement() ' Ends ValueSets element.

        writer.WriteEndElement() ' Ends element for this object.

        Return writer

    End Function

    ''' <summary>
    ''' Writes only the options, with no value sets, so the matching ReadOptions restores settings
    ''' but not problems.
    ''' </summary>
    Public Overrides Function WriteOptions(ByVal writer As System.Xml.XmlWriter) As System.Xml.XmlWriter
        ' Saves the options for this activity.

        If writer Is Nothing Then Throw New ArgumentNullException("writer")

        ' Options
        writer = XmlUtilities.WriteProperties(writer, Me, "General")
        writer = MyBase.WriteOptions(writer)

        Return writer

    End Function

    ''' <summary>
    ''' Reads the options and base content, then builds one WordProblemsValueSet from the child
    ''' elements of each element under ValueSets and adds it to the collection. A null iterator
    ''' leaves the activity unchanged.
    ''' </summary>
    Public Overrides Sub ReadElement(ByVal iterator As XPathNodeIterator)

        If iterator Is Nothing Then Exit Sub

        ' Options
        XmlUtilities.ReadProperties(iterator, Me, "General", False)
        MyBase.ReadElement(iterator)

        ' Value sets
        Dim i As XPathNodeIterator = iterator.Current.SelectDescendants("ValueSets", "http://www.zallalor.com", True)
        i.MoveNext()
        i = i.Current.SelectChildren(XPathNodeType.Element)

        Dim j As XPathNodeIterator
        Dim v As WordProblemsValueSet

        If i.Count > 0 Then
            While i.MoveNext
                v = New WordProblemsValueSet
                j = i.Current.SelectChildren(XPathNodeType.Element)
                v.ReadXml(j)
                ValueSets.Add(v)
            End While
        End If

    End Sub

    Public Overrides Sub ReadOptions(ByVal iterator As XPathNodeIterator)

        If iterator Is Nothing Then Exit Sub

        ' Options
        XmlUtilities.ReadProperties(iterator, Me, "General", False)
        MyBase.ReadOptions(iterator)

    End Sub

    ''' <summary>
    ''' Returns True only when the item is a WordProblemsExercise of the Exercise type and its
    ''' editor reports a change; the answer bank entry at that exercise's position is then replaced.
    ''' </summary>
    Public Overrides Function EditItem(ByVal item As ZallaLor.MathResourceStudio7.Items.Item) As Boolean
        If item IsNot Nothing Then
            If item.ItemType = Enumerations.ItemTypeEnumeration.Exercise Then
                Dim exercise As WordProblemsExercise = TryCast(item, WordProblemsExercise)
                If exercise IsNot Nothing Then
                    If exercise.Edit Then
                        ' Changing an exercise requires recalculating the solutions string collection.
                        AnswerBank.ChangeAnswerBank(exercise.ExerciseIndex, exercise.AcquireStringSolution)
                        Return True
                    End If
                End If
            End If
        End If
        Return False
    End Function

    Public Overrides Function EditElement1() As Boolean

        ' The editor works on a clone of the templates, so cancelling leaves ProblemTemplates
        ' untouched.
        Dim editor As New WordProblemsTemplateEditor(CType(ProblemTemplates.Clone, TCollection(Of WordProblemTemplate)), NumberFormat, ProblemNames, ProblemObjects1, ProblemObjects2, TemplatesFilePath)
        editor.FavorNonFractionalAnswers = FavorNonFractionalAnswers
        Return UpdateProblemTemplates(editor)

    End Function

    ''' <summary>
    ''' Shows the dialog modally. On OK it takes a clone of the edited templates, records the file
    ''' path (or reverts to the default label and an empty path when that file does not exist) and
    ''' regenerates the whole exercise set. Otherwise it returns False with nothing changed.
    ''' </summary>
    Public Function UpdateProblemTemplates(ByVal editor As WordProblemsTemplateEditor) As Boolean

        Dim result As System.Windows.Forms.DialogResult = editor.ShowDialog
        If result = System.Windows.Forms.DialogResult.OK Then
            ProblemTemplates = CType(editor.ProblemTemplates.Clone, TCollection(Of WordProblemTemplate))
            TemplatesFilePath = editor.FilePath
            If System.IO.File.Exists(TemplatesFilePath) = True Then
                TemplatesEditor = System.IO.Path.GetFileNameWithoutExtension(TemplatesFilePath)
            Else
                TemplatesEditor = "default templates"
                TemplatesFilePath = String.Empty
            End If
            ExerciseSetGenerate()
            Return True
        Else
            Return False
        End If

    End Function

    ''' <summary>
    ''' MemberwiseClone copies field references, so _valueSets is replaced with a cloned collection
    ''' before the base Clone overload finishes copying; this means editing the copy's value sets
    ''' does not alter this activity's value sets.
    ''' </summary>
    Public Overrides Function Clone() As Object
        Dim activity As MyWordProblems = CType(MemberwiseClone(), MyWordProblems)
        ' Object values must be copied by value
        activity._valueSets = CType(Me.ValueSets.Clone, TCollection(Of WordProblemsValueSet))
        activity = CType(Me.Clone(activity), MyWordProblems)
        Return activity
    End Function

#End Region

End Class
End Namespace
