' Builds and keeps a worksheet of fraction-comparison exercises, each made from a pair of
' fractions. GenerateNewData draws random pairs into FractionGroups from the selected formats, the
' denominator list and the whole-number range. CreateExercises wraps each group in a
' ComparingFractionsExercise. CreateStructure and RefreshStructure then lay the exercises out with
' the current fonts and one shared answer line width. FractionGroups is the state that generation,
' saving and loading share: ReadElement refills it from XML, so SetupAfterOpen can rebuild the
' exercises without drawing new random data.
Imports System.ComponentModel
Imports VisualHint.SmartPropertyGrid
Imports ZallaLor.MathResourceStudio7.MyMath.Utilities
Imports ZallaLor.MathResourceStudio7.MyCollections
Imports ZallaLor.MathResourceStudio7.Enumerations
Imports ZallaLor.MathResourceStudio7.DocData
Imports ZallaLor.MathResourceStudio7.Items
Imports System.xml
Imports System.Xml.XPath

Namespace Fractions

    ''' <summary>
    ''' Each group in FractionGroups becomes one exercise at the same index, and EditItem uses that
    ''' index as the exercise's answer bank position.
    ''' </summary>
    Public Class ComparingFractions
        Inherits ExerciseSet

#Region "Declarations"

        ''' <summary>
        ''' Holds one two-fraction group per exercise, in exercise order; GenerateNewData clears and
        ''' refills it, ReadElement appends to it, and Clone gives the copy its own collection.
        ''' </summary>
        Private _fractionGroups As New TCollection(Of FractionGroup)
        ''' <summary>
        ''' Read as bit flags by GetSelectedIncludeOptions: 1 proper, 2 improper, 4 equivalent, 8
        ''' whole number; the default selects proper fractions only.
        ''' </summary>
        Private _include As IncludeEnumerations = IncludeEnumerations.Proper
        ''' <summary>
        ''' Pipe-separated denominator values that GenerateNewData expands with
        ''' GetRandomIntegerArray before drawing from them.
        ''' </summary>
        Private _denominators As String = "3|4|5|6|8"
        ''' <summary>
        ''' When True, the second fraction of a pair takes the first fraction's final denominator.
        ''' </summary>
        Private _commonDenominators As Boolean
        ''' <summary>
        ''' RangeLow and RangeHigh bound the whole-number part, inclusive at both ends, and are used
        ''' only when the whole number format is drawn.
        ''' </summary>
        Private _rangeHigh As Integer = 9
        Private _rangeLow As Integer = 1
#End Region

#Region "Properties"

        Public ReadOnly Property FractionGroups As TCollection(Of FractionGroup)
            Get
                Return _fractionGroups
            End Get
        End Property

        <PropertyValueDisplayedAs("Proper Fractions", "Improper Fractions", "Equivalent Fractions",
                                  "Whole Numbers"), Browsable(True)>
        Public Property IncludeOptions As IncludeEnumerations
            Get
                Return _include
            End Get
            Set(value As IncludeEnumerations)
                _include = value
            End Set
        End Property

        <Browsable(True),
         Editor(GetType(Properties.Editors.EditorDenominators), GetType(Drawing.Design.UITypeEditor)),
         TypeConverter(GetType(Properties.TypeConverters.ConverterGeneric))>
        Public Property Denominators As String
            Get
                Return _denominators
            End Get
            Set(value As String)
                _denominators = value
            End Set
        End Property

        <PropertyValueDisplayedAs("", ""), Browsable(True)>
        Public Property CommonDenominators As Boolean
            Get
                Return _commonDenominators
            End Get
            Set(value As Boolean)
                _commonDenominators = value
            End Set
        End Property

        ''' <summary>
        ''' The grid validator limits the value to 1 through 99; this setter itself accepts any
        ''' integer.
        ''' </summary>
        <Browsable(True), PropertyValidator(GetType(PropertyValidatorMinMax), New Object() {1, 99})>
        Public Property RangeHigh As Integer
            Get
                Return _rangeHigh
            End Get
            Set(value As Integer)
                _rangeHigh = value
            End Set
        End Property

        <Browsable(True), PropertyValidator(GetType(PropertyValidatorMinMax), New Object() {1, 99})>
        Public Property RangeLow As Integer
            Get
                Return _rangeLow
            End Get
            Set(value As Integer)
                _rangeLow = value
            End Set
        End Property

#End Region

#Region "Public Procedures"

        ''' <summary>
        ''' Displays the property grid property list applicable to this exercise.
        ''' </summary>
        ''' <param name="propGrid"></param>
        ''' <remarks></remarks>
        Public Overrides Sub GetProperties(ByVal propGrid As PropertyGrid)
            If propGrid Is Nothing Then Throw New ArgumentNullException("propGrid")
            Dim propertyEnumerator As PropertyEnumerator = Nothing
            Dim pe As PropertyEnumerator = Nothing
            Dim peCardinal As PropertyEnumerator = Nothing
            ' Every exercise-specific entry below is appended between the GetInitialProperties and
            ' GetFinalProperties calls.
            propertyEnumerator = GetInitialProperties(propGrid)

            ' Questions
            pe = propGrid.AppendProperty(propertyEnumerator, 2, "Fraction Formats", Me,
                                         "IncludeOptions", "")
            pe.Property.Feel = propGrid.GetRegisteredFeel("checkbox")
            pe.Property.Value.Look = New PropertyCheckboxLook()
            ' Sets one row per displayed flag value, so all four format checkboxes are visible
            ' together.
            pe.Property.HeightMultiplier = pe.Property.Value.GetDisplayedValues().Length
            pe.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate
            pe.Property.Comment =
                "Sets optional fraction values and formats. NOTE: If no fraction formats are selected, the activity will default to proper fractions."

            pe = propGrid.AppendProperty(propertyEnumerator, 1, "Denominators", Me, "Denominators", "")
            pe.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate
            pe.Property.Comment = "Sets the possible denominator values."

            pe = propGrid.AppendProperty(propertyEnumerator, 2, "Common Denominators",
                                         Me, "CommonDenominators", "")
            pe.Property.Feel = propGrid.GetRegisteredFeel("checkbox")
            pe.Property.Value.Look = New PropertyCheckboxLook()
            pe.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate
            pe.Property.Comment = "Specifies whether denominators are common in each exercise."

            ' Cardinal Numbers Sub Category

            peCardinal = propGrid.AppendSubCategory(propertyEnumerator, 1, "Cardinal Numbers")

            pe = propGrid.AppendProperty(peCardinal, 1, "Range High", Me, "RangeHigh", "")
            pe.Property.Comment = "Sets the high end of the value range. Valid values: 1 to 99."
            pe.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate

            pe = propGrid.AppendProperty(peCardinal, 1, "Range Low", Me, "RangeLow", "")
            pe.Property.Comment = "Sets the low end of the value range. Valid values: 1 to 99."
            pe.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate

            GetFinalProperties(propGrid)
        End Sub

        Public Sub New()
            ' WriteElement uses ElementName as the name of the outer XML element.
            ElementName = "Fractions.ComparingFractions"
            Name = "Comparing Fractions"
            Instructions.Text = "Compare the fractions."
            Title.Text = Name
            HasAnswerBank = False
        End Sub

        ''' <summary>
        '''     Generates a set of exercises complete with structure and solution.
        ''' </summary>
        ''' <remarks></remarks>
        Public Overrides Sub ExerciseSetGenerate()
            ' The order matters: exercises are built from the freshly drawn FractionGroups, and
            ' the structure needs those exercises before the base class step runs.
            GenerateNewData()
            CreateExercises()
            CreateStructure()
            MyBase.ExerciseSetGenerate()
        End Sub

        ''' <summary>
        '''     Recalculates the solution if the values have changed after the activity has been generated.
        ''' </summary>
        ''' <remarks></remarks>
        Public Overrides Sub ExerciseSetUpdate()
            ' Recomputes solutions on the existing exercises only; FractionGroups and the layout
            ' stay as they are.
            CalculateSolutions()
            MyBase.ExerciseSetUpdate()
        End Sub

        ''' <summary>
        '''     If an activity is being opened from disk, it has to be set up before being displayed or printed.
        ''' </summary>
        ''' <remarks></remarks>
        Public Overrides Sub SetupAfterOpen(ByVal width As Integer)
            ' GenerateNewData is not called here because FractionGroups already holds the pairs
            ' read by ReadElement, so the exercises are rebuilt from them and then laid out.
            CreateExercises()
            CreateStructure()
            RefreshStructure()
            MyBase.SetupAfterOpen(width)
        End Sub

        Public Overrides Sub Refresh()
            ' The base refresh runs first and the exercise layout is redone after it, using the
            ' current Appearance and Numbering settings.
            MyBase.Refresh()
            RefreshStructure()
        End Sub

        ''' <summary>
        '''     Generates random data. The exercise structure is calculated later. If changes are made to the structure, the
        '''     solution needs to be recalculated.
        ''' </summary>
        ''' <remarks></remarks>
        Public Overrides Sub GenerateNewData()
            Dim group As FractionGroup
            Dim denominator1, numerator1, wholeNumber1, denominator2, numerator2, wholeNumber2 As Integer
            Dim fraction1, fraction2 As Fraction
            Dim multiplier As Integer
            Dim formatArray As New ArrayList
            formatArray = GetSelectedIncludeOptions()
            Dim formatIndex As Integer
            Dim fractionFormat As String = String.Empty
            ' Expands the Denominators string with a size argument of 200; each draw below picks
            ' one entry through GetRandomCounter200.
            Dim denominatorArray As Integer() = GetRandomIntegerArray(Denominators, 200)
            Dim lowValue As Integer = RangeLow
            Dim highValue As Integer = RangeHigh
            ' Passes the low bound through CheckMinValue against the high bound before either
            ' bound is used in a random draw.
            lowValue = CheckMinValue(lowValue, highValue)

            ' Regeneration replaces all groups and restarts the duplicate tally that decides
            ' ShowDuplicates.
            FractionGroups.Clear()
            DuplicateCount = 0
            ' Draws one group per exercise, and CheckForDuplicates compares each new group only
            ' against the groups already drawn.
            For counter As Integer = 0 To NumberOfExercises - 1
                group = New FractionGroup
                Dim attemptCounter As Integer = 0
                Do
                    ' The same group object is reused on every retry, so both fractions from the
                    ' failed attempt are removed first.
                    group.Fractions.Clear()

                    ' First fraction
                    formatIndex = GetRandomInteger(0, formatArray.Count)
                    ' Picks a format uniformly from the selected ones, so each fraction in the
                    ' pair can get a different format.
                    fractionFormat = formatArray(formatIndex).ToString
                    denominator1 = denominatorArray(GetRandomCounter200())
                    ' Next's upper bound is exclusive, as the highValue + 1 draws below rely on,
                    ' so the numerator runs from 1 to denominator − 1 and starts out proper; for
                    ' example, denominator 5 gives 1 to 4.
                    numerator1 = My.Forms.FormWorkspace.MyRandom.Next(1, denominator1)
                    wholeNumber1 = 0
                    Select Case fractionFormat
                        Case "proper"
                        Case "improper"
                            multiplier = My.Forms.FormWorkspace.MyRandom.Next(1, 3)
                            ' The multiplier is 1 or 2, which adds whole denominators to the
                            ' numerator: 3/5 with multiplier 2 becomes 13/5.
                            numerator1 = (denominator1 * multiplier) + numerator1
                        Case "equivalent"
                            multiplier = My.Forms.FormWorkspace.MyRandom.Next(2, 7)
                            numerator1 = numerator1 * multiplier
                            ' Scales both parts by 2 to 6, so the value is kept but shown
                            ' unreduced: 2/5 with multiplier 3 becomes 6/15.
                            denominator1 = denominator1 * multiplier
                        Case "wholenumber"
                            ' The whole number is drawn from RangeLow to RangeHigh inclusive, and
                            ' the fraction part stays proper.
                            wholeNumber1 = My.Forms.FormWorkspace.MyRandom.Next(lowValue, highValue + 1)
                    End Select

                    fraction1 = New Fraction(numerator1, denominator1, wholeNumber1)
                    group.Fractions.Add(fraction1)

                    ' Second fraction
                    formatIndex = GetRandomInteger(0, formatArray.Count)
                    fractionFormat = formatArray(formatIndex).ToString

                    If Not CommonDenominators Then
                        denominator2 = denominatorArray(GetRandomCounter200())
                    Else
                        ' existing denominator 1 value
                        denominator2 = denominator1
                    End If

                    numerator2 = My.Forms.FormWorkspace.MyRandom.Next(1, denominator2)
                    wholeNumber2 = 0

                    Select Case fractionFormat
                        Case "proper"
                        Case "improper"
                            multiplier = My.Forms.FormWorkspace.MyRandom.Next(1, 3)
                            numerator2 = (denominator2 * multiplier) + numerator2
                        Case "equivalent"
                            ' With common denominators the scaling is skipped, so both
                            ' denominators stay equal and the second fraction stays in
                            ' lowest-multiplier form.
                            If CommonDenominators = False Then
                                multiplier = My.Forms.FormWorkspace.MyRandom.Next(2, 7)
                                denominator2 = denominator2 * multiplier
                                numerator2 = numerator2 * multiplier
                            End If
                        Case "wholenumber"
                            wholeNumber2 = My.Forms.FormWorkspace.MyRandom.Next(lowValue, highValue + 1)
                    End Select
                    fraction2 = New Fraction(numerator2, denominator2, wholeNumber2)
                    group.Fractions.Add(fraction2)

                    ' Leaves the retry loop as soon as the pair differs from every earlier pair.
                    If CheckForDuplicates(counter, group) <> True Then Exit Do
                    ' On the final attempt the duplicate is counted; the loop then ends, and the
                    ' pair is kept anyway.
                    If attemptCounter = 1000 Then DuplicateCount += 1
                    attemptCounter += 1
                Loop While attemptCounter <= 1000

                FractionGroups.Add(group)
            Next
            ' ShowDuplicates is only set here, never cleared, and only when at least one exercise
            ' ended up as a duplicate.
            If DuplicateCount > 0 Then ShowDuplicates = True
        End Sub

        Private Function GetSelectedIncludeOptions() As ArrayList
            Dim formatArray As New ArrayList()

            ' Each Select tests one flag bit over the values 0 to 15; for example, IncludeOptions
            ' = 6 matches the improper and equivalent lists only, giving those two formats.
            Select Case CType(IncludeOptions, Integer)
                Case 1, 3, 5, 7, 9, 11, 13, 15 : formatArray.Add("proper")
            End Select
            Select Case CType(IncludeOptions, Integer)
                Case 2, 3, 6, 7, 10, 11, 14, 15 : formatArray.Add("improper")
            End Select
            Select Case CType(IncludeOptions, Integer)
                Case 4, 5, 6, 7, 12, 13, 14, 15 : formatArray.Add("equivalent")
            End Select
            Select Case CType(IncludeOptions, Integer)
                Case 8, 9, 10, 11, 12, 13, 14, 15 : formatArray.Add("wholenumber")
            End Select

            ' If no options are selected, default to proper fractions
            If formatArray.Count = 0 Then formatArray.Add("proper")
            Return formatArray
        End Function

        Private Function CheckForDuplicates(ByVal groupIndex As Integer, ByVal currentGroup As FractionGroup) As _
            Boolean
            Dim k As Integer
            ' Order-sensitive: the pair (1/2, 3/4) is not treated as a duplicate of (3/4, 1/2).
            ' And evaluates both comparisons, and each comparison uses Fraction's = operator.
            For k = 0 To groupIndex - 1
                If FractionGroups.Item(k).Fractions.Item(0) = currentGroup.Fractions.Item(0) And _
                        (FractionGroups.Item(k).Fractions.Item(1) = currentGroup.Fractions.Item(1)) Then _
                Return True
            Next
            Return False
        End Function

        ''' <summary>
        '''     Creates exercises and populates them with values
        ''' </summary>
        ''' <remarks></remarks>
        Public Sub CreateExercises()
            ' Clearing first keeps a rebuild after SetupAfterOpen or regeneration from adding
            ' exercises twice.
            Items.Clear()
            Dim index As Integer
            For index = 0 To FractionGroups.Count - 1
                Dim cfe As New ComparingFractionsExercise(FractionGroups.Item(index))
                cfe.CalculateSolution()
                ' EditItem later passes this index to the answer bank, so it must match the
                ' group's position.
                cfe.ExerciseIndex = index
                Items.Add(cfe)
            Next
        End Sub

        ''' <summary>
        '''     Creates the structure of each exercise. The structure depends on random data. After random data is recalculated,
        '''     the structure has to be recalculated.
        ''' </summary>
        ''' <remarks></remarks>
        Private Sub CreateStructure()
            Dim currentExercise As Exercise
            For Each currentExercise In Items
                currentExercise.CreateStructure()
            Next
        End Sub

        Private Sub CalculateSolutions()
            Dim currentExercise As Exercise
            For Each currentExercise In Items
                currentExercise.CalculateSolution()
            Next
        End Sub

        ''' <summary>
        '''     Creates the exercise structure based on user options
        ''' </summary>
        ''' <remarks></remarks>
        Private Sub RefreshStructure()
            ' Format exercises
            Dim e As ComparingFractionsExercise
            Dim baseFont As Font = Appearance.MyFont
            ' The small font is 70% of the base size, so a 12-point base gives 8.4 points.
            Dim smallFont As New Font(baseFont.FontFamily, CSng(baseFont.Size * 0.7), baseFont.Style)
            ' Refresh the exercise structure
            For Each e In Items
                ' Each item is cast to ComparingFractionsExercise by the loop variable's type.
                e.RefreshStructureFormat(baseFont, smallFont, Appearance.MyColor, Appearance.MyKeyColor)
                e.RefreshExerciseNumber(Numbering.MyFont, Numbering.MyColor)
            Next
            ' Calculate figure width if free-standing answer
            SetAnswerLines()
            ' Calculate exercise dimensions
            For Each e In Items
                ' Dimensions are calculated last because they depend on the answer line width that
                ' SetAnswerLines has just set.
                e.CalculateDimensions()
            Next
            ' The small font is created in this method and disposed once layout is finished;
            ' baseFont belongs to Appearance and is not disposed.
            smallFont.Dispose()
        End Sub

        ''' <summary>
        '''     Calculates the answer line width.
        ''' </summary>
        ''' <remarks></remarks>
        Private Sub SetAnswerLines()
            Dim e As Exercise
            Dim maxWidth As Integer
            Dim tmpWidth As Integer
            ' First pass finds the widest answer label; with no items the width stays 0.
            For Each e In Items
                tmpWidth = e.AcquireAnswerLabelWidth()
                If tmpWidth > maxWidth Then maxWidth = tmpWidth
            Next
            For Each e In Items
                ' Second pass gives every exercise that same width, so the answer lines line up
                ' across the sheet.
                e.AnswerLineWidth = maxWidth
                e.SetAnswerLineOptions(Appearance.AnswerLines)
            Next
        End Sub

        Public Overrides Function WriteElement(ByVal writer As Xml.XmlWriter) As Xml.XmlWriter
            If writer Is Nothing Then Throw New ArgumentNullException("writer")
            ' Exercises, written below, shares this namespace, and ReadElement searches for it by
            ' the same name and namespace.
            writer.WriteStartElement(ElementName, "http://www.mathworksheets.example")
            writer = XmlUtilities.WriteProperties(writer, Me, "General")
            writer = MyBase.WriteElement(writer)
            ' One child element per exercise, in Items order, which is the order in which
            ' ReadElement rebuilds FractionGroups.
            writer.WriteStartElement("Exercises", "http://www.mathworksheets.example")
            Dim currentExercise As ComparingFractionsExercise
            For Each currentExercise In Items
                writer = currentExercise.WriteXml(writer)
            Next
            writer.WriteEndElement()
            ' Closes Exercises first and then the outer ElementName element.
            writer.WriteEndElement()

            Return writer
        End Function

        Public Overrides Function WriteOptions(ByVal writer As Xml.XmlWriter) As Xml.XmlWriter
            If writer Is Nothing Then Throw New ArgumentNullException("writer")
            ' Writes the settings and the base options only, without any exercise data.
            writer = XmlUtilities.WriteProperties(writer, Me, "General")
            writer = MyBase.WriteOptions(writer)
            Return writer
        End Function

        Public Overrides Sub ReadElement(ByVal iterator As XPathNodeIterator)
            If iterator IsNot Nothing Then
                XmlUtilities.ReadProperties(iterator, Me, "General", False)
                MyBase.ReadElement(iterator)
                ' Finds the first Exercises element under the current node, moves onto it, and
                ' then iterates over its element children.
                Dim childIterator As XPathNodeIterator = iterator.Current.SelectDescendants("Exercises", "http://www.mathworksheets.example", True)
                childIterator.MoveNext()
                childIterator = childIterator.Current.SelectChildren(XPathNodeType.Element)
                ' Each element child is one group, and each element child of a group is one
                ' fraction.
                If childIterator.Count > 0 Then
                    While childIterator.MoveNext()
                        Dim newGroup As New FractionGroup
                        Dim fractionIterator As XPathNodeIterator = childIterator.Current.SelectChildren(XPathNodeType.Element)
                        While fractionIterator.MoveNext()
                            Dim currentFraction As Fraction
                            fractionIterator.Current.MoveToFirstAttribute()
                            ' Attributes are read by position, not by name: first the whole
                            ' number, then the numerator, then the denominator, so they must be
                            ' written in that order.
                            Dim wholeNumber As Integer = MyMath.Utilities.IntegerStringToInvariantInteger(fractionIterator.Current.Value)
                            fractionIterator.Current.MoveToNextAttribute()
                            Dim numerator As Integer = MyMath.Utilities.IntegerStringToInvariantInteger(fractionIterator.Current.Value)
                            fractionIterator.Current.MoveToNextAttribute()
                            Dim denominator As Integer = MyMath.Utilities.IntegerStringToInvariantInteger(fractionIterator.Current.Value)
                            currentFraction = New Fraction(numerator, denominator, wholeNumber)
                            newGroup.Fractions.Add(currentFraction)
                            ' Returns the navigator from the last attribute to the fraction
                            ' element.
                            fractionIterator.Current.MoveToParent()
                        End While
                        ' Groups are appended to whatever FractionGroups already holds.
                        FractionGroups.Add(newGroup)
                    End While
                End If
            End If
        End Sub

        Public Overrides Sub ReadOptions(ByVal iterator As XPathNodeIterator)
            If Not iterator Is Nothing Then
                XmlUtilities.ReadProperties(iterator, Me, "General", False)
                MyBase.ReadOptions(iterator)
            End If
        End Sub

        Public Overrides Function EditItem(ByVal item As Item) As Boolean
            If Not item Is Nothing Then
                If item.ItemType = ItemTypeEnumeration.Exercise Then
                    ' Only an exercise of this class can be edited here; any other item returns
                    ' False.
                    Dim currentExercise As ComparingFractionsExercise = TryCast(item, ComparingFractionsExercise)
                    If Not currentExercise Is Nothing Then
                        If currentExercise.Edit() Then
                            ' After a successful edit, the answer bank entry at the exercise's
                            ' index is updated with the new solution text, and True is returned.
                            AnswerBank.ChangeAnswerBank(currentExercise.ExerciseIndex, currentExercise.Solution.ToString)
                            Return True
                        End If
                    End If
                End If
            End If
            Return False
        End Function

        Public Overrides Function Clone() As Object
            Dim c As ComparingFractions
            c = CType(MemberwiseClone(), ComparingFractions)
            ' MemberwiseClone shares the collection reference, so the copy gets its own cloned
            ' collection and changes to it leave this instance unaffected.
            c._fractionGroups = CType(FractionGroups.Clone(), TCollection(Of FractionGroup))
            ' The copy is then passed through the Clone(Object) overload, and that result is
            ' returned.
            c = CType(Clone(c), ComparingFractions)
            Return c
        End Function

#End Region

    End Class

End Namespace
