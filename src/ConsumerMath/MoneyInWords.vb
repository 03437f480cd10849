' Builds a worksheet of money amounts that students write out in words or turn from words back
' into figures, with answers in an answer bank. GenerateNewData fills ValueSets with random
' amounts. SetSolutions copies this set's task, currency and conjunction choices into each value
' set and works out its solution. CreateExercises wraps value set i in exercise i, and
' CreateStructure and RefreshStructure then build, format and measure the exercises. ValueSets and
' Items are parallel lists kept in the same order, Shuffle permutes both together, and the options
' and value sets are saved to and read back from XML.
Imports System.Xml.XPath
Imports VisualHint.SmartPropertyGrid
Imports ZallaLor.MathResourceStudio7.MyMath
Imports ZallaLor.MathResourceStudio7.Enumerations
Imports ZallaLor.MathResourceStudio7.MyCollections
Imports ZallaLor.MathResourceStudio7.Items

Namespace ConsumerMath
    Public Class MoneyInWords
        Inherits DocData.ExerciseSet

#Region ".......................... Properties ............................"

        ''' <summary>
        ''' Holds the generated amounts, one per exercise. Its order must match Items because
        ''' CreateExercises pairs them by index. Clone gives each copy its own collection.
        ''' </summary>
        Private _valueSets As New TCollection(Of MoneyInWordsValueSet)

        Public ReadOnly Property ValueSets() As TCollection(Of MoneyInWordsValueSet)
            Get
                Return _valueSets
            End Get
        End Property

        ''' <summary>
        ''' Set-wide choice that reaches the amounts only when SetSolutions copies it into every
        ''' value set, so changing it has no effect until solutions are recalculated.
        ''' </summary>
        Private _task As MoneyInWordsTaskEnumeration = MoneyInWordsTaskEnumeration.StandardToWords

        <System.ComponentModel.BrowsableAttribute(True),
         PropertyValueDisplayedAs("Standard to Words", "Words to Standard")>
        Public Property Task() As MoneyInWordsTaskEnumeration
            Get
                Return _task
            End Get
            Set(ByVal value As MoneyInWordsTaskEnumeration)
                _task = value
            End Set
        End Property

        Private _currency As MoneyInWordsCurrencyEnumeration = MoneyInWordsCurrencyEnumeration.Dollar

        <System.ComponentModel.BrowsableAttribute(True),
         PropertyValueDisplayedAs("Dollar", "Pound", "Euro (preceding)", "Euro (trailing)", "System Default")>
        Public Property Currency() As MoneyInWordsCurrencyEnumeration
            Get
                Return _currency
            End Get
            Set(ByVal value As MoneyInWordsCurrencyEnumeration)
                _currency = value
            End Set
        End Property

        ''' <summary>
        ''' Upper bound in hundredths of the displayed amount, because GenerateNewData multiplies
        ''' each draw by 0.01. The default 9999 therefore allows amounts up to 99.99.
        ''' </summary>
        Private _rangeHigh As Long = 9999

        <System.ComponentModel.Browsable(True),
         PropertyValidator(GetType(PropertyValidatorMinMax), 1L, 9999999999999L)>
        Public Property RangeHigh() As Long
            Get
                Return _rangeHigh
            End Get
            Set(ByVal value As Long)
                _rangeHigh = value
            End Set
        End Property

        ''' <summary>
        ''' Lower bound in hundredths, so the default 10 means 0.10. GenerateNewData passes it
        ''' through Utilities.CheckMinValue against RangeHigh before use, so the stored value may
        ''' differ from the one actually drawn from.
        ''' </summary>
        Private _rangeLow As Long = 10

        <System.ComponentModel.Browsable(True),
        PropertyValidator(GetType(PropertyValidatorMinMax), 1L, 9999999999999L)>
        Public Property RangeLow() As Long
            Get
                Return _rangeLow
            End Get
            Set(ByVal value As Long)
                _rangeLow = value
            End Set
        End Property

        Private _distribution As DistributionEnumeration = DistributionEnumeration.Normal

        <System.ComponentModel.Browsable(True),
         PropertyValueDisplayedAs("Normal", "Balanced")>
        Public Property Distribution() As DistributionEnumeration
            Get
                Return _distribution
            End Get
            Set(ByVal value As DistributionEnumeration)
                _distribution = value
            End Set
        End Property

        ''' <summary>
        ''' Not used directly by this class. SetSolutions passes it to each value set, which applies
        ''' it when it calculates its solution.
        ''' </summary>
        Private _conjunctionHundreds As Boolean

        <System.ComponentModel.Browsable(True),
         PropertyValueDisplayedAs("", "")>
        Public Property ConjunctionHundreds() As Boolean
            Get
                Return _conjunctionHundreds
            End Get
            Set(ByVal value As Boolean)
                _conjunctionHundreds = value
            End Set
        End Property


        Private _conjunctionDecimals As Boolean

        <System.ComponentModel.Browsable(True),
         PropertyValueDisplayedAs("", "")>
        Public Property ConjunctionDecimals() As Boolean
            Get
                Return _conjunctionDecimals
            End Get
            Set(ByVal value As Boolean)
                _conjunctionDecimals = value
            End Set
        End Property

#End Region

#Region ".......................... GetProperties ............................"

        ''' <summary>
        ''' Adds this set's settings to the grid, between the shared entries from
        ''' GetInitialProperties and GetFinalProperties. Each Tag records how much an edit must
        ''' redo. Range and distribution feed GenerateNewData and are tagged for regeneration. Task,
        ''' currency and conjunctions feed only SetSolutions and are tagged for an update.
        ''' </summary>
        Public Overrides Sub GetProperties(ByVal propGrid As PropertyGrid)
            If propGrid Is Nothing Then Throw New ArgumentNullException("propGrid")

            Dim pec As PropertyEnumerator = Nothing
            Dim pe As PropertyEnumerator = Nothing

            pec = GetInitialProperties(propGrid)

            'General Category...........................
            pe = propGrid.AppendProperty(pec, 3, "Task", Me, "Task", "")
            pe.Property.Feel = propGrid.GetRegisteredFeel("radiobutton")
            pe.Property.Value.Look = New VisualHint.SmartPropertyGrid.PropertyRadioButtonLook
            ' Making the row height equal to the number of displayed choices gives each radio
            ' button its own line: two for Task and five for Currency.
            pe.Property.HeightMultiplier = pe.Property.Value.GetDisplayedValues.Length
            pe.Property.Comment = "Sets the task for this activity."
            pe.Property.Tag = PropertyTagEnumeration.ExerciseSetUpdate

            pe = propGrid.AppendProperty(pec, 3, "Currency", Me, "Currency", "")
            pe.Property.Feel = propGrid.GetRegisteredFeel("radiobutton")
            pe.Property.Value.Look = New VisualHint.SmartPropertyGrid.PropertyRadioButtonLook
            pe.Property.HeightMultiplier = pe.Property.Value.GetDisplayedValues.Length
            pe.Property.Comment = "Sets the currency type."
            pe.Property.Tag = PropertyTagEnumeration.ExerciseSetUpdate

            'Generate Range Category...........................
            Dim range As String = 1.ToString("N0", System.Globalization.CultureInfo.CurrentCulture) & " to " & 9999999999999.ToString("N0", System.Globalization.CultureInfo.CurrentCulture)

            ' The range text in these comments uses the current culture's digit grouping, for
            ' example "1 to 9,999,999,999,999" in English cultures. It matches the validator
            ' limits on both range properties.
            pe = propGrid.AppendProperty(pec, 1, "Range High", Me, "RangeHigh", "")
            pe.Property.Comment = "Sets the high end of the value range. Valid values: " & range
            pe.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate

            pe = propGrid.AppendProperty(pec, 1, "Range Low", Me, "RangeLow", "")
            pe.Property.Comment = "Sets the low end of the value range. Valid values: " & range
            pe.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate

            pe = propGrid.AppendProperty(pec, 3, "Distribution", Me, "Distribution", "")
            pe.Property.Feel = propGrid.GetRegisteredFeel("radiobutton")
            pe.Property.Value.Look = New VisualHint.SmartPropertyGrid.PropertyRadioButtonLook
            pe.Property.HeightMultiplier = pe.Property.Value.GetDisplayedValues.Length
            pe.Property.Comment = "Determines whether numbers have a normal or balanced distribution of values across the selected range."
            pe.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate

            pe = propGrid.AppendProperty(pec, 2, "Conjunction - Hundreds and Tens", Me, "ConjunctionHundreds", "")
            pe.Property.Feel = propGrid.GetRegisteredFeel("checkbox")
            pe.Property.Value.Look = New VisualHint.SmartPropertyGrid.PropertyCheckboxLook
            pe.Property.Tag = PropertyTagEnumeration.ExerciseSetUpdate
            pe.Property.Comment = "Determines whether a conjunction is used between hundreds and tens."

            pe = propGrid.AppendProperty(pec, 2, "Conjunction - Integers and Decimals", Me, "ConjunctionDecimals", "")
            pe.Property.Feel = propGrid.GetRegisteredFeel("checkbox")
            pe.Property.Value.Look = New VisualHint.SmartPropertyGrid.PropertyCheckboxLook
            pe.Property.Tag = PropertyTagEnumeration.ExerciseSetUpdate
            pe.Property.Comment = "Determines whether a conjunction is used between integer values and decimal values." 'Ten dollars and fifty cents.

            GetFinalProperties(propGrid)
        End Sub

#End Region

#Region ".................... New, Generate and Setup ........................"

        ''' <summary>
        ''' ElementName becomes the XML tag written by WriteElement, so changing it breaks reading
        ''' of files already saved.
        ''' </summary>
        Public Sub New()
            ElementName = "ConsumerMath.MoneyInWords"
            Me.Name = "Money in Words"
            Me.Instructions.Text = "Express the currency values in words."
            Title.Text = Name
            HasAnswerBank = True
            HasExercisesPerRowLimited2 = True
        End Sub

        ''' <summary>
        ''' The order matters. Amounts must exist before their solutions are set, and each exercise
        ''' is built from a value set that already holds its solution. The structure is built only
        ''' after the exercise list exists.
        ''' </summary>
        Public Overrides Sub ExerciseSetGenerate()
            GenerateNewData()
            SetSolutions()
            CreateExercises()
            CreateStructure()
            MyBase.ExerciseSetGenerate()
        End Sub

        ''' <summary>
        ''' After loading, only the options and the saved value sets exist. Solutions, exercises and
        ''' structure are rebuilt from them, and GenerateNewData is not called, so the saved amounts
        ''' are kept.
        ''' </summary>
        Public Overrides Sub SetupAfterOpen(ByVal width As Integer)
            SetSolutions()
            CreateExercises()
            CreateStructure()
            RefreshStructure()
            MyBase.SetupAfterOpen(width)
        End Sub

        ''' <summary>
        ''' The base refresh runs first, then the current fonts and colours are reapplied to every
        ''' exercise and the exercises are measured again.
        ''' </summary>
        Public Overrides Sub Refresh()
            MyBase.Refresh()
            RefreshStructure()
        End Sub

        'Must be called from Layer.ExerciseSetUpdate().
        Public Overrides Sub ExerciseSetUpdate()
            ' Only the solutions are recalculated. The amounts and the exercise list stay as they
            ' are, which is enough after a change tagged ExerciseSetUpdate.
            SetSolutions()
            MyBase.ExerciseSetUpdate()
        End Sub

#End Region

#Region "........................ Create Exercises ........................."

        ''' <summary>
        ''' Draws NumberOfExercises amounts and avoids repeats where it can. A duplicate is accepted
        ''' only after repeated failed draws, and each one is counted in DuplicateCount.
        ''' </summary>
        Public Overrides Sub GenerateNewData()
            Dim valueSet As MoneyInWordsValueSet
            Dim number As Decimal
            Dim v As Integer
            Dim inArray As Boolean
            Dim low As Long = RangeLow
            Dim high As Long = RangeHigh
            low = Utilities.CheckMinValue(low, high)
            ' The digit ranges are computed once and reused for every draw in the loop below.
            Dim digitRanges As TCollection(Of DigitRange) = Utilities.SetRanges(low, high)

            ' Clearing the list and resetting the count makes each regeneration start from an
            ' empty set.
            ValueSets.Clear()
            DuplicateCount = 0

            For i As Integer = 0 To NumberOfExercises - 1
                'Make up to one thousand attempts to get an acceptable value.
                v = 0
                ' v counts draws. A unique value leaves through Exit Do. Otherwise the draw with v
                ' = 1000, which is the 1001st, is added even if it repeats, and v then becomes
                ' 1001, which ends the loop.
                Do
                    number = Utilities.GetRandomLong(low, high, Distribution, digitRanges)
                    ' Converts the integer draw to an amount with two decimal places, for example
                    ' 1234 becomes 12.34.
                    number = number * 0.01
                    'Check the list for duplicates.
                    For j As Integer = 0 To i - 1
                        If number = ValueSets(j).Number Then
                            'This number is already in the list.
                            inArray = True
                            Exit For
                        End If
                        inArray = False
                    Next

                    If inArray = False Then
                        'This number is a unique number in the list.
                        'Add it to the list.
                        valueSet = New MoneyInWordsValueSet
                        valueSet.Number = number
                        ValueSets.Add(valueSet)
                        Exit Do
                    Else
                        ' Reached only on the final allowed draw. The repeated amount is kept so
                        ' the set still has NumberOfExercises entries.
                        If v = 1000 Then
                            'More than 1,000 attempts have been made to get a
                            'unique value. Thus, insert the last value calculated
                            'into the list, even if it is a duplicate.
                            valueSet = New MoneyInWordsValueSet
                            valueSet.Number = number
                            ValueSets.Add(valueSet)
                            DuplicateCount += 1
                        End If
                    End If
                    v += 1
                Loop Until v > 1000
            Next

            ' Flags the set once at least one duplicate had to be accepted.
            If DuplicateCount > 0 Then ShowDuplicates = True
        End Sub

        ''' <summary>
        ''' Pushes the current set-wide options into every value set before it calculates its
        ''' solution, so all solutions follow the same settings.
        ''' </summary>
        Private Sub SetSolutions()
            For Each item As MoneyInWordsValueSet In ValueSets
                item.Task = Task
                item.Currency = Currency
                item.ConjunctionHundreds = ConjunctionHundreds
                item.ConjunctionDecimals = ConjunctionDecimals
                item.CalculateSolution()
            Next
        End Sub

        ''' <summary>
        ''' Items is cleared first so rebuilding does not append. Exercise i wraps value set i and
        ''' records i as its ExerciseIndex, which EditItem uses to update the answer bank.
        ''' </summary>
        Public Sub CreateExercises()
            Items.Clear()
            For i As Integer = 0 To ValueSets.Count - 1
                Dim e As New MoneyInWordsExercise(ValueSets(i))
                e.ExerciseIndex = i
                Items.Add(e)
            Next
        End Sub

        Public Sub CreateStructure()
            For Each item As Exercise In Items
                item.CreateStructure()
            Next
        End Sub

        ''' <summary>
        ''' Fonts and colours are applied to every exercise in a first pass, and dimensions are
        ''' calculated in a second pass, so measuring uses the new formatting.
        ''' </summary>
        Public Sub RefreshStructure()
            For Each item As MoneyInWordsExercise In Items
                item.RefreshStructureFormat(Appearance.MyFont, Appearance.MyColor, Appearance.MyKeyColor)
                item.RefreshExerciseNumber(Numbering.MyFont, Numbering.MyColor)
            Next

            For Each i As MoneyInWordsExercise In Items
                i.CalculateDimensions()
            Next
        End Sub

#End Region

#Region "...................... Arrange Exercises ..........................."

        ''' <summary>
        ''' Every exercise gets the same answer line width: the column width minus the widest number
        ''' label minus 4, and minus 8 more with several columns. For example, a column width of 300
        ''' and a label width of 20 give 276 with one column and 268 with two.
        ''' </summary>
        Public Overrides Sub AdjustQuestionsToFitColumnWidth(ByVal columnWidth As Integer, ByVal numberOfItemColumns As Integer)
            Dim numberLabelWidth As Integer
            For Each s As MoneyInWordsExercise In Items
                If s.AcquireNumberLabelWidth > numberLabelWidth Then numberLabelWidth = s.AcquireNumberLabelWidth
            Next

            Dim answerLineWidth As Integer
            If numberOfItemColumns > 1 Then
                answerLineWidth = columnWidth - numberLabelWidth - 4 - 8
            Else
                answerLineWidth = columnWidth - numberLabelWidth - 4
            End If

            For Each i As MoneyInWordsExercise In Items
                i.ReCalculateDimensions(answerLineWidth)
            Next

            For Each item As MoneyInWordsExercise In Items
                ' Lines are expanded only after every exercise has been re-measured at the new
                ' width.
                item.CreateExpandedLines()
            Next

            SetAnswerLines()

        End Sub

        ''' <summary>
        ''' Gives every exercise the widest number label and the widest answer label found across
        ''' the set, so answer lines and numbers line up down the column.
        ''' </summary>
        Public Sub SetAnswerLines()
            'This method cycles through the list of exercises
            ' 1. To get the largest number label, answer and unit label widths.

            Dim item As MoneyInWordsExercise
            Dim labelWidth As Integer

            'Calculate the max label width for the column.
            Dim maxAnswerLabelWidth As Integer
            Dim numberLabelWidth As Integer
            Dim tempNumberLabelWidth As Integer
            For Each item In Items
                labelWidth = item.AcquireAnswerLabelWidth()
                If labelWidth > maxAnswerLabelWidth Then
                    maxAnswerLabelWidth = labelWidth
                End If
            Next

            For Each item In Items
                tempNumberLabelWidth = item.AcquireNumberLabelWidth()
                If tempNumberLabelWidth > numberLabelWidth Then
                    numberLabelWidth = tempNumberLabelWidth
                End If
            Next

            For Each item In Items
                item.NumberLabelWidth = numberLabelWidth

                item.AnswerLineWidth = maxAnswerLabelWidth

                item.SetAnswerLineOptions(Appearance.AnswerLines)
            Next


        End Sub

#End Region

#Region ".............................. Shuffle ............................."

        ''' <summary>
        ''' A single scrambled index list reorders both collections, so value set i and exercise i
        ''' stay paired after shuffling. Both new lists are built before the originals are cleared,
        ''' because they are filled from those originals. Items must hold at least as many entries
        ''' as ValueSets.
        ''' </summary>
        Public Overrides Sub Shuffle()
            Dim newValueSets As New TCollection(Of MoneyInWordsValueSet)
            Dim exercises As New ItemCollection
            Dim orderInt As TCollection(Of Integer) = Utilities.GetScrambledIntegers(ValueSets.Count)

            'Duplicate the value set and exercise collections
            'in the order determined by the orderInt collection.
            For i As Integer = 0 To ValueSets.Count - 1
                newValueSets.Add(ValueSets(orderInt(i)))
                exercises.Add(Items(orderInt(i)))
            Next

            '1. Clear the existing collections
            '2. Repopulate the primary collections.
            ValueSets.Clear()
            Items.Clear()
            For Each valueSet As MoneyInWordsValueSet In newValueSets
                ValueSets.Add(valueSet)
            Next
            For Each e As Exercise In exercises
                Items.Add(e)
            Next
        End Sub

#End Region

#Region "............................ WriteElement .........................."

        ''' <summary>
        ''' Writes the general properties, then the base content, then a ValueSets wrapper with one
        ''' child per amount. ReadElement expects exactly this layout.
        ''' </summary>
        Public Overrides Function WriteElement(ByVal writer As System.Xml.XmlWriter) As System.Xml.XmlWriter
            If writer Is Nothing Then Throw New ArgumentNullException("writer")

            writer.WriteStartElement(ElementName, "http://www.zallalor.com")

            writer = XmlUtilities.WriteProperties(writer, Me, "General")
            writer = MyBase.WriteElement(writer)
            writer.WriteStartElement("ValueSets", "http://www.zallalor.com")
            For Each ds As MoneyInWordsValueSet In ValueSets
                writer = ds.WriteXml(writer)
            Next
            writer.WriteEndElement() 'Ends the content category.
            writer.WriteEndElement() 'Ends the tool tag.
            Return writer
        End Function

#End Region

#Region "........................... WriteOptions ..........................."

        ''' <summary>
        ''' Saves only the settings and no amounts, so ReadOptions can restore options without
        ''' touching the value sets.
        ''' </summary>
        Public Overrides Function WriteOptions(ByVal writer As System.Xml.XmlWriter) As System.Xml.XmlWriter
            If writer Is Nothing Then Throw New ArgumentNullException("writer")

            writer = XmlUtilities.WriteProperties(writer, Me, "General")
            writer = MyBase.WriteOptions(writer)
            Return writer
        End Function

#End Region

#Region "........................... ReadElement ..........................."

        ''' <summary>
        ''' A null iterator is ignored. The first ValueSets descendant is located, and each of its
        ''' child elements becomes a new value set that reads its own child elements. The new sets
        ''' are appended to ValueSets without clearing it first.
        ''' </summary>
        Public Overrides Sub ReadElement(ByVal iterator As XPathNodeIterator)
            If iterator Is Nothing Then Exit Sub
            XmlUtilities.ReadProperties(iterator, Me, "General", False)
            MyBase.ReadElement(iterator)

            Dim valueSet As MoneyInWordsValueSet
            Dim itr As XPathNodeIterator

            'GET EXISTING VALUESETS
            itr = iterator.Current.SelectDescendants("ValueSets", "http://www.zallalor.com", True)
            itr.MoveNext()
            itr = itr.Current.SelectChildren(XPathNodeType.Element)
            ' An empty ValueSets element adds nothing, and the collection is left as it was.
            If itr.Count > 0 Then
                Do
                    If itr.MoveNext = False Then Exit Do
                    valueSet = New MoneyInWordsValueSet
                    Dim iter As XPathNodeIterator
                    iter = itr.Current.SelectChildren(XPathNodeType.Element)
                    valueSet.ReadXml(iter)
                    ValueSets.Add(valueSet)
                Loop
            End If
        End Sub

#End Region

#Region "........................... ReadOptions .........................."

        Public Overrides Sub ReadOptions(ByVal iterator As XPathNodeIterator)
            If iterator Is Nothing Then Exit Sub

            XmlUtilities.ReadProperties(iterator, Me, "General", False)
            MyBase.ReadOptions(iterator)

        End Sub

#End Region

#Region "........................... ItemPropertyGrid ........................."

        ''' <summary>
        ''' Returning Nothing from a Boolean function gives False, so null items, non-exercise items
        ''' and other exercise types all report no change. Only an accepted edit updates the answer
        ''' bank entry at the exercise's index with its new solution text.
        ''' </summary>
        Public Overrides Function EditItem(ByVal item As Items.Item) As Boolean
            If item Is Nothing Then Return Nothing
            If item.ItemType <> ItemTypeEnumeration.Exercise Then Return Nothing

            Dim w As MoneyInWordsExercise = TryCast(item, MoneyInWordsExercise)
            If w IsNot Nothing Then
                If w.Edit Then
                    AnswerBank.ChangeAnswerBank(w.ExerciseIndex, w.AcquireStringSolution)
                    Return True
                End If
            End If
            Return False
        End Function

#End Region

#Region "................................. Clone .............................."

        ''' <summary>
        ''' MemberwiseClone would leave the copy sharing this instance's collection, so _valueSets
        ''' is replaced with a cloned collection before the base class finishes the copy.
        ''' </summary>
        Public Overrides Function Clone() As Object
            Dim t As MoneyInWords = CType(MemberwiseClone(), MoneyInWords)
            t._valueSets = CType(ValueSets.Clone(), TCollection(Of MoneyInWordsValueSet))
            t = CType(MyBase.Clone(t), MoneyInWords)
            Return t
        End Function

#End Region

    End Class

End Namespace
