' Builds a worksheet set of greatest-common-factor problems. GenerateNewData draws number pairs
' into _valueSets. SetSolutions applies IncludeOneAndNumber to each pair and computes its answer.
' CreateExercises wraps each pair in an exercise whose ExerciseIndex is its position, and the
' structure and refresh methods lay those exercises out. _valueSets and Items are kept parallel by
' index: Shuffle reorders both with one permutation, and EditItem finds the answer bank entry by
' ExerciseIndex. The pairs are saved with the set, so SetupAfterOpen rebuilds solutions and
' exercises from them instead of drawing new ones.
Imports System.ComponentModel
Imports System.Xml
Imports System.Xml.XPath

Imports ZallaLor.MathResourceStudio7.DocData
Imports ZallaLor.MathResourceStudio7.Enumerations
Imports ZallaLor.MathResourceStudio7.Items
Imports ZallaLor.MathResourceStudio7.MyCollections
Imports ZallaLor.MathResourceStudio7.MyMath
Imports VisualHint.SmartPropertyGrid


Namespace Numeration

    Public Class GreatestCommonFactor
        Inherits ExerciseSet

#Region "PROPERTIES"
        ''' <summary>
        ''' The 1 to 999 limits match the range text built in GetProperties.
        ''' </summary>
        <PropertyValidator(GetType(PropertyValidatorMinMax), 1, 999), Browsable(True)> _
        Public Property RangeHigh() As Integer = 100

        <PropertyValidator(GetType(PropertyValidatorMinMax), 1, 999), Browsable(True)> _
        Public Property RangeLow() As Integer = 10

        <PropertyValueDisplayedAs("Normal", "Balanced"), Browsable(True)> _
        Public Property Distribution() As DistributionEnumeration = DistributionEnumeration.Normal

        <PropertyValueDisplayedAs("", ""), Browsable(True)> _
        Public Property IncludeOneAndNumber() As Boolean = True
#End Region

        ''' <summary>
        ''' Adds the four settings between GetInitialProperties and GetFinalProperties. The help
        ''' text shows the range with culture number formatting, for example "1 to 999".
        ''' </summary>
        Public Overrides Sub GetProperties(ByVal propGrid As PropertyGrid)
            If propGrid Is Nothing Then Throw New ArgumentNullException("propGrid")

            Dim parentEnum As PropertyEnumerator = Nothing
            Dim propEnum As PropertyEnumerator = Nothing

            parentEnum = GetInitialProperties(propGrid)

            'Set the range
            Dim rangeString As String = 1.ToString("N0", System.Globalization.CultureInfo.CurrentCulture) & " to " & _
                                999.ToString("N0", System.Globalization.CultureInfo.CurrentCulture)

            'Range High
            propEnum = propGrid.AppendProperty(parentEnum, 1, "Range High", Me, "RangeHigh", "")
            propEnum.Property.Comment = "Sets the high end of the value range. Valid values: " & rangeString
            propEnum.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate

            'Range Low
            propEnum = propGrid.AppendProperty(parentEnum, 1, "Range Low", Me, "RangeLow", "")
            propEnum.Property.Comment = "Sets the low end of the value range. Valid values: " & rangeString
            propEnum.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate

            'Distribution
            propEnum = propGrid.AppendProperty(parentEnum, 3, "Distribution", Me, "Distribution", "")
            propEnum.Property.Feel = propGrid.GetRegisteredFeel("radiobutton")
            propEnum.Property.Value.Look = New PropertyRadioButtonLook
            ' Makes the row as tall as the number of displayed choices, so each radio button gets
            ' its own line; the attribute gives two names, so two lines.
            propEnum.Property.HeightMultiplier = propEnum.Property.Value.GetDisplayedValues.Length
            propEnum.Property.Comment = "Determines whether numbers have a normal or balanced distribution of values across the selected range."
            propEnum.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate

            'Include 1 and Number
            propEnum = propGrid.AppendProperty(parentEnum, 2, "Include 1 and Number", Me, "IncludeOneAndNumber", "")
            propEnum.Property.Feel = propGrid.GetRegisteredFeel("checkbox")
            propEnum.Property.Value.Look = New PropertyCheckboxLook
            ' Unlike the range settings, this one is tagged for update. ExerciseSetUpdate here
            ' only reruns SetSolutions, so the existing number pairs are kept.
            propEnum.Property.Tag = PropertyTagEnumeration.ExerciseSetUpdate
            propEnum.Property.Comment = "Sets whether 1 and the original number are included in the factors."

            GetFinalProperties(propGrid)
        End Sub

#Region "COLLECTIONS"
        ''' <summary>
        ''' One entry per exercise, in the same order as Items.
        ''' </summary>
        Private _valueSets As New TCollection(Of GreatestCommonFactorValueSet)
#End Region

#Region "CONSTRUCTOR"
        Public Sub New()
            ElementName = "Numeration.GreatestCommonFactor"
            Name = "Greatest Common Factor"
            Instructions.Text = "Find the greatest common factor."
            Title.Text = Name
            HasAnswerBank = True
            HasExercisesPerRowLimited4 = True
        End Sub
#End Region

#Region "EXERCISE SET GENERATE"
        ''' <summary>
        ''' The order matters: new pairs, then their solutions, then exercises built from those
        ''' pairs, then layout, and only then the base class step.
        ''' </summary>
        Public Overrides Sub ExerciseSetGenerate()
            GenerateNewData()
            SetSolutions()
            CreateExercises()
            CreateStructure()

            MyBase.ExerciseSetGenerate()
        End Sub

        ''' <summary>
        ''' After loading, the pairs come from the file and no exercises exist yet, so solutions,
        ''' exercises and structure are rebuilt without drawing new values. Formatting is applied
        ''' before the base class setup.
        ''' </summary>
        Public Overrides Sub SetupAfterOpen(ByVal width As Integer)
            SetSolutions()
            CreateExercises()
            CreateStructure()
            RefreshStructure()

            MyBase.SetupAfterOpen(width)
        End Sub

        Public Overrides Sub Refresh()
            Call MyBase.Refresh()

            RefreshStructure()
        End Sub

        Public Overrides Sub ExerciseSetUpdate()
            SetSolutions()
            MyBase.ExerciseSetUpdate()
        End Sub

        ''' <summary>
        ''' Copies the set's current option into every pair before calculating, so solutions always
        ''' follow the present setting.
        ''' </summary>
        Private Sub SetSolutions()
            For Each valueSet As GreatestCommonFactorValueSet In _valueSets
                valueSet.IncludeOneAndNumber = Me.IncludeOneAndNumber
                valueSet.CalculateSolution()
            Next valueSet
        End Sub
#End Region

#Region "EXERCISE SET METHODS"

#Region "GENERATE NEW DATA"
        Public Overrides Sub GenerateNewData()
            'First, always make sure that the lowest value is first, the highest value is second.
            'Set the variables that will represent the low and high values of the range
            Dim lowValue As Integer = Me.RangeLow
            Dim highValue As Integer = Me.RangeHigh
            lowValue = MyMath.Utilities.CheckMinValue(lowValue, highValue)

            Dim value1, value2, altValue, altCount As Integer
            Dim valueSet As GreatestCommonFactorValueSet
            ' Built once from the adjusted range and passed with Distribution to every random
            ' draw.
            Dim ranges As TCollection(Of DigitRange) = MyMath.Utilities.SetRanges(lowValue, highValue)

            'Clear any previous data.
            _valueSets.Clear()
            ' Counts pairs kept even though they were duplicates; a positive count turns
            ' ShowDuplicates on, and this method never turns it off.
            DuplicateCount = 0

            For index As Integer = 0 To NumberOfExercises - 1
                altCount = 0
                ' Up to 1001 attempts per exercise. The first pair that is not a duplicate is
                ' kept. A duplicate drawn on the last attempt is kept anyway and counted.
                For count As Integer = 0 To 1000
                    valueSet = New GreatestCommonFactorValueSet

                    'Get a random value.
                    value1 = MyMath.Utilities.GetDistributedRandomInteger(lowValue, highValue, Distribution, ranges)
                    value2 = MyMath.Utilities.GetDistributedRandomInteger(lowValue, highValue, Distribution, ranges)

                    'Adjust the values so that they are divisible by some other factor
                    Select Case Utilities.GetRandomInteger(0, 5)
                        Case 0 'Multiple of 2
                            value1 = (value1 \ 2) * 2
                            value2 = (value2 \ 2) * 2
                        Case 1 'Multiple of 3
                            value1 = (value1 \ 3) * 3
                            value2 = (value2 \ 3) * 3
                        Case 2 'Multiple of 5
                            value1 = (value1 \ 5) * 5
                            value2 = (value2 \ 5) * 5
                        Case 3 'Multiple of 7
                            value1 = (value1 \ 7) * 7
                            value2 = (value2 \ 7) * 7
                        Case 4 'Multiple of 11
                            value1 = (value1 \ 11) * 11
                            value2 = (value2 \ 11) * 11
                    End Select
                    ' Rounding down to a multiple can fall below the range (10 gives 9 or 7); such a
                    ' pair is drawn again and kept as drawn.
                    If value1 < lowValue Or value2 < lowValue Then
                        value1 = MyMath.Utilities.GetDistributedRandomInteger(lowValue, highValue, Distribution, ranges)
                        value2 = MyMath.Utilities.GetDistributedRandomInteger(lowValue, highValue, Distribution, ranges)
                    End If

                    ' Zero or equal pairs are skipped at most 200 times per exercise; after that
                    ' they are accepted like any other pair. Example: 24 and 24 drawn after 200
                    ' skips is kept.
                    If value1 = 0 Or value2 = 0 Or value1 = value2 Then
                        If altCount < 200 Then
                            altCount += 1
                            Continue For
                        End If
                    End If

                    valueSet.Value1 = value1
                    valueSet.Value2 = value2

                    'Check for a duplicated value.
                    If Not IsDuplicate(valueSet) Then
                        _valueSets.Add(valueSet)
                        Exit For

                    Else
                        If count = 1000 Then
                            _valueSets.Add(valueSet)
                            DuplicateCount += 1
                        End If
                    End If
                Next
            Next

            If DuplicateCount > 0 Then
                ShowDuplicates = True
            End If
        End Sub

        ''' <summary>
        ''' Scans every stored pair, so each check costs time in proportion to the number of pairs
        ''' already generated.
        ''' </summary>
        Private Function IsDuplicate(ByVal valueSet As GreatestCommonFactorValueSet) As Boolean
            'Indicates whether or not the given ValueSet is already contained
            'in the collection of ValueSets.
            For index As Integer = 0 To _valueSets.Count - 1
                If _valueSets(index).Value1 = valueSet.Value1 And _
                    _valueSets(index).Value2 = valueSet.Value2 Then

                    Return True
                End If
            Next

            Return False
        End Function
#End Region

#Region "CREATE EXERCISES/STRUCTURE"
        ''' <summary>
        ''' Discards the old exercises and makes one per pair. The position becomes ExerciseIndex,
        ''' which EditItem later uses to address the answer bank.
        ''' </summary>
        Public Sub CreateExercises()
            Items.Clear()

            Dim newExercise As GreatestCommonFactorExercise

            For index As Integer = 0 To _valueSets.Count - 1
                newExercise = New GreatestCommonFactorExercise(_valueSets(index))

                'Set the exercise's index
                newExercise.ExerciseIndex = index

                Items.Add(newExercise)
            Next
        End Sub

        Public Sub CreateStructure()
            For Each currentExercise As Exercise In Items
                currentExercise.CreateStructure()
            Next
        End Sub
#End Region

#Region "REFRESH STRUCTURE"
        ''' <summary>
        ''' The alignment factor is computed once and shared by all exercises. Fonts and numbering
        ''' are applied to every exercise before any dimensions are calculated.
        ''' </summary>
        Public Sub RefreshStructure()
            Dim alignment As Integer = AcquireCurrencyAlignmentFactor()

            For Each currentExercise As GreatestCommonFactorExercise In Items
                currentExercise.CurrencyAlignmentFactor = alignment
                currentExercise.RefreshStructureFormat(Appearance.MyFont, Appearance.MyColor, Appearance.MyKeyColor)
                currentExercise.RefreshExerciseNumber(Numbering.MyFont, Numbering.MyColor)
            Next

            For Each currentExercise As GreatestCommonFactorExercise In Items
                currentExercise.CalculateDimensions()
            Next
        End Sub
#End Region

#Region "ADJUST QUESTIONS TO FIT COLUMN WIDTH"
        ''' <summary>
        ''' Example: with columnWidth 400, widest values 80 and widest solution 40, the factors get
        ''' 400 - 80 - 40 - 4 - 30 - 10 = 236 across several columns, or 246 in a single column.
        ''' Every exercise receives the same maximum widths so the parts line up, then its lines are
        ''' expanded and answer lines are set last.
        ''' </summary>
        Public Overrides Sub AdjustQuestionsToFitColumnWidth(ByVal columnWidth As Integer, ByVal numberOfItemColumns As Integer)
            Dim maxValuesWidth, maxFactorsWidth, maxSolutionWidth As Integer

            For Each ex As GreatestCommonFactorExercise In Items
                If ex.MaxValuesWidth > maxValuesWidth Then
                    maxValuesWidth = ex.MaxValuesWidth
                End If

                If ex.MaxFactorsWidth > maxFactorsWidth Then
                    maxFactorsWidth = ex.MaxFactorsWidth
                End If

                If ex.MaxSolutionWidth > maxSolutionWidth Then
                    maxSolutionWidth = ex.MaxSolutionWidth
                End If
            Next
            Dim newWidth As Integer

            If numberOfItemColumns > 1 Then
                '4 = space around the middle symbol
                '30 = number
                '10 = space between columns
                newWidth = columnWidth - maxValuesWidth - maxSolutionWidth - 4 - 30 - 10
            Else
                newWidth = columnWidth - maxValuesWidth - maxSolutionWidth - 4 - 30
            End If

            For Each ex As GreatestCommonFactorExercise In Items
                ex.MaxValuesWidth = maxValuesWidth
                ex.MaxSolutionWidth = maxSolutionWidth
                ex.ReCalculateDimensions(newWidth)
            Next

            For Each ex As GreatestCommonFactorExercise In Items
                ex.CreateExpandedLines()
            Next

            SetAnswerLines()
        End Sub

        ''' <summary>
        ''' Gives every exercise the widest answer label width in the set, so all answer lines share
        ''' one width.
        ''' </summary>
        Public Sub SetAnswerLines()
            Dim maxLabelWidth As Integer
            Dim labelWidth As Integer

            For Each currentExercise As Exercise In Items
                labelWidth = currentExercise.AcquireAnswerLabelWidth()
                If labelWidth > maxLabelWidth Then
                    maxLabelWidth = labelWidth
                End If
            Next

            For Each currentExercise As Exercise In Items
                currentExercise.AnswerLineWidth = maxLabelWidth
                currentExercise.SetAnswerLineOptions(Appearance.AnswerLines)
            Next
        End Sub
#End Region

#Region "SHUFFLE"
        ''' <summary>
        ''' One scrambled index list reorders both collections, keeping _valueSets(i) matched to
        ''' Items(i). Both collections must hold the same number of entries.
        ''' </summary>
        Public Overrides Sub Shuffle()
            Dim valueSets As New TCollection(Of GreatestCommonFactorValueSet)
            Dim exercises As New ItemCollection
            Dim scrambledIntegers As TCollection(Of Integer) = Utilities.GetScrambledIntegers(_valueSets.Count)

            For index As Integer = 0 To _valueSets.Count - 1
                valueSets.Add(_valueSets(scrambledIntegers(index)))
                exercises.Add(Items(scrambledIntegers(index)))
            Next

            _valueSets.Clear()
            Items.Clear()

            For Each valueSet As GreatestCommonFactorValueSet In valueSets
                _valueSets.Add(valueSet)
            Next

            For Each currentExercise As Exercise In exercises
                Items.Add(currentExercise)
            Next
        End Sub
#End Region

#Region "XML READ/WRITE/CLONE"
        ''' <summary>
        ''' Writes the General properties, then the base set content, then a ValueSets element with
        ''' one child per pair. ReadElement finds that element by name and namespace.
        ''' </summary>
        Public Overrides Function WriteElement(ByVal writer As XmlWriter) As XmlWriter
            If writer Is Nothing Then Throw New ArgumentNullException("writer")

            writer.WriteStartElement(ElementName, "http://www.zallalor.com")

            'Write the Properties of an ExerciseSet
            writer = XmlUtilities.WriteProperties(writer, Me, "General")

            'Write the standard ExerciseSet properties
            writer = MyBase.WriteElement(writer)

            writer.WriteStartElement("ValueSets", "http://www.zallalor.com")
            For Each valueSet As GreatestCommonFactorValueSet In _valueSets
                writer = valueSet.WriteXml(writer)
            Next
            writer.WriteEndElement() 'Valuesets

            writer.WriteEndElement() 'ElementName
            Return writer
        End Function

        ''' <summary>
        ''' Writes the same settings as WriteElement but no number pairs, so only the options are
        ''' saved.
        ''' </summary>
        Public Overrides Function WriteOptions(ByVal writer As XmlWriter) As XmlWriter
            If writer Is Nothing Then Throw New ArgumentNullException("writer")

            'Write the Properties of an ExerciseSet
            writer = XmlUtilities.WriteProperties(writer, Me, "General")

            'Write the standard ExerciseSet options
            writer = MyBase.WriteOptions(writer)

            Return writer
        End Function

        ''' <summary>
        ''' Finds the first ValueSets element at or below the current node. For each child element,
        ''' it passes an iterator over that child's elements to a new pair's ReadXml. Pairs are
        ''' added to whatever _valueSets already holds.
        ''' </summary>
        Public Overrides Sub ReadElement(ByVal iterator As XPathNodeIterator)
            If iterator IsNot Nothing Then
                'Read this object's properties
                XmlUtilities.ReadProperties(iterator, Me, "General", False)

                'Read the standard ExerciseSet properties
                MyBase.ReadElement(iterator)

                Dim valueSetIterator As XPathNodeIterator = iterator.Current.SelectDescendants("ValueSets", "http://www.zallalor.com", True)

                valueSetIterator.MoveNext()

                valueSetIterator = valueSetIterator.Current.SelectChildren(XPathNodeType.Element)

                If valueSetIterator.Count > 0 Then
                    Dim newValueSet As GreatestCommonFactorValueSet
                    Dim valueIterator As XPathNodeIterator
                    While valueSetIterator.MoveNext
                        newValueSet = New GreatestCommonFactorValueSet
                        valueIterator = valueSetIterator.Current.SelectChildren(XPathNodeType.Element)
                        newValueSet.ReadXml(valueIterator)
                        _valueSets.Add(newValueSet)
                    End While
                End If
            End If
        End Sub

        Public Overrides Sub ReadOptions(ByVal iterator As XPathNodeIterator)
            'Read this object's properties
            If iterator IsNot Nothing Then
                XmlUtilities.ReadProperties(iterator, Me, "General", False)

                'Read the standard ExerciseSet options
                MyBase.ReadOptions(iterator)
            End If
        End Sub
#End Region

#Region "OTHER METHODS"
        ''' <summary>
        ''' Handles only exercises of this set's type. After a successful edit, the answer bank
        ''' entry at the exercise's ExerciseIndex is replaced with its new solution text, and only
        ''' then does it return True.
        ''' </summary>
        Public Overrides Function EditItem(ByVal selectedItem As Item) As Boolean
            If selectedItem IsNot Nothing Then
                If selectedItem.ItemType = ItemTypeEnumeration.Exercise Then
                    Dim gcfExercise As GreatestCommonFactorExercise = TryCast(selectedItem, GreatestCommonFactorExercise)

                    If gcfExercise IsNot Nothing Then
                        If gcfExercise.Edit Then
                            AnswerBank.ChangeAnswerBank(gcfExercise.ExerciseIndex, gcfExercise.AcquireStringSolution)
                            Return True
                        End If
                    End If
                End If
            End If

            Return False
        End Function

        ''' <summary>
        ''' Memberwise copy first, then a separate _valueSets collection from TCollection.Clone. The
        ''' copy is then passed to the Clone overload that takes it, and that result is returned.
        ''' </summary>
        Public Overrides Function Clone() As Object
            Dim ex As GreatestCommonFactor = MyBase.MemberwiseClone
            ex._valueSets = CType(_valueSets.Clone, TCollection(Of GreatestCommonFactorValueSet))

            ex = CType(Clone(ex), GreatestCommonFactor)

            Return ex
        End Function
#End Region

#End Region

    End Class

End Namespace
