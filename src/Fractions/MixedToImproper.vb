' Builds a worksheet of exercises that convert between mixed numbers and improper fractions, and
' exposes its settings to a property grid and to XML. ExerciseSetGenerate draws new random mixed
' numbers into ValueSets, sets each set's conversion direction, and then builds one exercise per
' value set. ExerciseSetUpdate only re-rolls the direction. SetupAfterOpen rebuilds exercises from
' value sets that ReadElement has loaded. ValueSets and Items are parallel lists whose positions
' must stay aligned, because Shuffle permutes both with one ordering and EditItem uses
' ExerciseIndex to reach the answer bank.
Imports System.ComponentModel
Imports VisualHint.SmartPropertyGrid
Imports ZallaLor.MathResourceStudio7.Items

Namespace Fractions

    Public Class MixedToImproper
        Inherits DocData.ExerciseSet

#Region "Variables"

        ''' <summary>
        ''' Holds the generated mixed numbers, one per exercise, in exercise order; this list is
        ''' what WriteElement saves and ReadElement restores.
        ''' </summary>
        Private _valueSets As New MyCollections.TCollection(Of MixedToImproperValueSet)

        Private _answersInLowestTerms As Boolean = True
        Private _task As ConversionType = ConversionType.FractionToDecimal
        ''' <summary>
        ''' The default lists five denominators separated by '|'. GenerateNewData passes this string
        ''' to GetRandomIntegerArray to get a pool of 200 draws.
        ''' </summary>
        Private _denominators As String = "3|4|5|6|8"
        ''' <summary>
        ''' GenerateNewData passes this to GetRandomMultiplesArray, and each draw from that pool
        ''' multiplies the chosen base denominator.
        ''' </summary>
        Private _denominatorMultiples As String = "X1"
        ''' <summary>
        ''' Upper bound, inclusive, of the whole-number part drawn in GenerateNewData.
        ''' </summary>
        Private _rangeHigh As Integer = 9
        Private _rangeLow As Integer = 1

#End Region

#Region "Properties"

        Public ReadOnly Property ValueSets As MyCollections.TCollection(Of MixedToImproperValueSet)
            Get
                Return _valueSets
            End Get
        End Property

        <Browsable(True), PropertyValueDisplayedAs("", "")>
        Public Property AnswersInLowestTerms As Boolean
            Get
                Return _answersInLowestTerms
            End Get
            Set(value As Boolean)
                _answersInLowestTerms = value
            End Set
        End Property

        ''' <summary>
        ''' The three display strings label the three ConversionType values that UpdateValueSets
        ''' handles.
        ''' </summary>
        <Browsable(True), PropertyValueDisplayedAs("Mixed to Improper", "Improper to Mixed", "Mixed Task")>
        Public Property Task As ConversionType
            Get
                Return _task
            End Get
            Set(value As ConversionType)
                _task = value
            End Set
        End Property

        <Browsable(True),
             TypeConverter(GetType(Properties.TypeConverters.ConverterGeneric)),
             Editor(GetType(Properties.Editors.EditorDenominators), GetType(Drawing.Design.UITypeEditor))>
        Public Property Denominators As String
            Get
                Return _denominators
            End Get
            Set(value As String)
                _denominators = value
            End Set
        End Property

        <Browsable(True),
             TypeConverter(GetType(Properties.TypeConverters.ConverterGeneric)),
             Editor(GetType(Properties.Editors.EditorMultiples), GetType(Drawing.Design.UITypeEditor))>
        Public Property DenominatorMultiples As String
            Get
                Return _denominatorMultiples
            End Get
            Set(value As String)
                _denominatorMultiples = value
            End Set
        End Property

        <Browsable(True), PropertyValidator(GetType(PropertyValidatorMinMax), 0, 99)>
        Public Property RangeHigh As Integer
            Get
                Return _rangeHigh
            End Get
            Set(value As Integer)
                _rangeHigh = value
            End Set
        End Property

        <Browsable(True), PropertyValidator(GetType(PropertyValidatorMinMax), 0, 99)>
        Public Property RangeLow As Integer
            Get
                Return _rangeLow
            End Get
            Set(value As Integer)
                _rangeLow = value
            End Set
        End Property

#End Region

#Region "Method (Sub): GetProperties - Get Object Properties"

        ''' <summary>
        ''' Registers each option under the category returned by GetInitialProperties, then lets
        ''' GetFinalProperties append the shared settings. Every property is tagged
        ''' ExerciseSetGenerate except Task, which carries ExerciseSetUpdate, because changing
        ''' direction only needs UpdateValueSets and not new numbers.
        ''' </summary>
        Public Overrides Sub GetProperties(propGrid As VisualHint.SmartPropertyGrid.PropertyGrid)
            If propGrid Is Nothing Then Throw New ArgumentNullException(NameOf(propGrid))

            Dim cat As VisualHint.SmartPropertyGrid.PropertyEnumerator = Nothing
            Dim subcat As VisualHint.SmartPropertyGrid.PropertyEnumerator = Nothing
            Dim subcat2 As VisualHint.SmartPropertyGrid.PropertyEnumerator = Nothing

            cat = GetInitialProperties(propGrid)

            subcat = propGrid.AppendProperty(cat, 2, "Answers in Lowest Terms", Me, NameOf(AnswersInLowestTerms), "")
            subcat.Property.Feel = propGrid.GetRegisteredFeel("checkbox")
            subcat.Property.Value.Look = New VisualHint.SmartPropertyGrid.PropertyCheckboxLook
            subcat.Property.Tag = Enumerations.PropertyTagEnumeration.ExerciseSetGenerate
            subcat.Property.Comment = "Specifies whether answers are in lowest terms."

            subcat = propGrid.AppendProperty(cat, 3, "Task", Me, NameOf(Task), "")
            subcat.Property.Feel = propGrid.GetRegisteredFeel("radiobutton")
            subcat.Property.Value.Look = New VisualHint.SmartPropertyGrid.PropertyRadioButtonLook
            ' Gives the radio-button row one line per option, so three options make the row three
            ' lines tall.
            subcat.Property.HeightMultiplier = subcat.Property.Value.GetDisplayedValues.Length
            subcat.Property.Tag = Enumerations.PropertyTagEnumeration.ExerciseSetUpdate
            subcat.Property.Comment = "Sets the activity task."

            subcat = propGrid.AppendProperty(cat, 1, "Denominators", Me, NameOf(Denominators), "")
            subcat.Property.Tag = Enumerations.PropertyTagEnumeration.ExerciseSetGenerate
            subcat.Property.Comment = "Sets the possible denominator values."

            subcat = propGrid.AppendProperty(cat, 1, "Denominator Multiples", Me, NameOf(DenominatorMultiples), "")
            subcat.Property.Tag = Enumerations.PropertyTagEnumeration.ExerciseSetGenerate
            subcat.Property.Comment = "Generates multiples of the selected denominators."

            ' Both range bounds sit in their own nested sub-category, so they are appended to
            ' subcat rather than cat.
            subcat = propGrid.AppendSubCategory(cat, 1, "Cardinal Numbers")

            subcat2 = propGrid.AppendProperty(subcat, 1, "Range High", Me, NameOf(RangeHigh), "")
            subcat2.Property.Comment = "Sets the high end of the value range. Valid values: 1 to 99."
            subcat2.Property.Tag = Enumerations.PropertyTagEnumeration.ExerciseSetGenerate

            subcat2 = propGrid.AppendProperty(subcat, 1, "Range Low", Me, NameOf(RangeLow), "")
            subcat2.Property.Comment = "Sets the low end of the value range. Valid values: 1 to 99."
            subcat2.Property.Tag = Enumerations.PropertyTagEnumeration.ExerciseSetGenerate

            GetFinalProperties(propGrid)

        End Sub

#End Region

#Region "Constructor: New"

        Public Sub New()

            ' ElementName is also the XML element name written by WriteElement.
            ElementName = "Fractions.MixedToImproper"
            Name = "Mixed Numbers and Improper Fractions"
            Instructions.Text = "Convert."
            ' The title starts out equal to the display name set just above.
            Title.Text = Name
            HasAnswerBank = True
        End Sub

#End Region

        Public Overrides Sub ExerciseSetGenerate()

            ' New numbers must exist before UpdateValueSets assigns directions, and exercises are
            ' built from those value sets afterwards.
            GenerateNewData()
            UpdateValueSets()

            CreateExercises()
            CreateStructure()

            MyBase.ExerciseSetGenerate()

        End Sub

        Public Overrides Sub ExerciseSetUpdate()

            UpdateValueSets()

            MyBase.ExerciseSetUpdate()

        End Sub

        ''' <summary>
        ''' Called after loading, when ValueSets already holds the saved numbers. It rebuilds
        ''' exercises and layout without drawing new data.
        ''' </summary>
        Public Overrides Sub SetupAfterOpen(width As Integer)

            CreateExercises()
            CreateStructure()
            RefreshStructure()

            MyBase.SetupAfterOpen(width)

        End Sub

        Public Overrides Sub Refresh()
            MyBase.Refresh()
            RefreshStructure()
        End Sub

        ''' <summary>
        ''' For each exercise, the loop draws a whole part in [lowEnd, highEnd] and a denominator
        ''' equal to a base value times a multiple. The numerator is drawn from 1 up to denominator
        ''' − 1. For example, draws of 4 and 2 give denominator 8 and a numerator from 1 to 7. Up to
        ''' 1001 attempts are made to avoid a mixed number equal to an earlier one. If the last
        ''' attempt still matches, it is kept anyway and counted in DuplicateCount.
        ''' </summary>
        Public Overrides Sub GenerateNewData()

            Dim vs As MixedToImproperValueSet
            Dim denom1 As Integer
            Dim denom2 As Integer
            Dim num As Integer
            Dim whole As Integer
            Dim fraction As Fraction = Nothing
            Dim denomCount As Integer
            Dim multipleCount As Integer
            Dim lowEnd As Integer
            Dim highEnd As Integer
            Dim denomList As Integer()
            Dim multipleList As Integer()
            Dim match As Boolean

            denomList = MyMath.Utilities.GetRandomIntegerArray(Denominators, 200)
            multipleList = MyMath.Utilities.GetRandomMultiplesArray(DenominatorMultiples, 200)

            lowEnd = RangeLow
            highEnd = RangeHigh

            ' The low bound is checked against the high bound before it is used as the Random.Next
            ' minimum.
            lowEnd = MyMath.Utilities.CheckMinValue(lowEnd, highEnd)

            ValueSets.Clear()
            DuplicateCount = 0

            For i As Integer = 0 To NumberOfExercises - 1

                For k As Integer = 0 To 1000

                    ' Random.Next excludes its upper argument, so the + 1 makes highEnd itself
                    ' reachable.
                    whole = My.Forms.FormWorkspace.MyRandom.Next(lowEnd, highEnd + 1)

                    denomCount = denomList(MyMath.Utilities.GetRandomCounter200)
                    multipleCount = multipleList(MyMath.Utilities.GetRandomCounter200)

                    denom1 = denomCount
                    denom2 = multipleCount
                    denom1 = denom1 * denom2

                    num = My.Forms.FormWorkspace.MyRandom.Next(1, denom1)
                    fraction = New Fraction(num, denom1, whole)

                    ' Compares the candidate only with value sets already accepted in this run,
                    ' indices 0 to i − 1. For i = 0 the loop does not run and the candidate is
                    ' accepted.
                    For j As Integer = 0 To i - 1
                        If fraction = ValueSets(j).MixedNumber Then

                            match = True
                            Exit For
                        Else
                            match = False
                        End If
                    Next

                    If match = False Then
                        vs = New MixedToImproperValueSet
                        vs.MixedNumber = fraction
                        ValueSets.Add(vs)
                        Exit For
                    Else
                        ' On the final attempt a duplicate is stored so the exercise count still
                        ' reaches NumberOfExercises; the counter then triggers ShowDuplicates
                        ' below.
                        If k = 1000 Then
                            vs = New MixedToImproperValueSet
                            vs.MixedNumber = fraction
                            ValueSets.Add(vs)

                            DuplicateCount = DuplicateCount + 1
                        End If
                    End If
                Next

            Next

            If DuplicateCount > 0 Then
                ShowDuplicates = True
            End If

        End Sub

        ''' <summary>
        ''' Rebuilds Items from scratch, one exercise per value set, in the same order. Each
        ''' exercise gets its solution computed first and records its position, which EditItem later
        ''' uses as the answer bank index.
        ''' </summary>
        Public Sub CreateExercises()

            Items.Clear()

            Dim c As Integer
            Dim x As MixedToImproperExercise

            For c = 0 To ValueSets.Count - 1

                x = New MixedToImproperExercise(ValueSets(c), AnswersInLowestTerms)

                x.CalculateSolution()

                x.ExerciseIndex = c

                Items.Add(x)

            Next c

        End Sub

        Private Sub CreateStructure()

            Dim x As Exercise

            For Each x In Items
                x.CreateStructure()
            Next

        End Sub

        ''' <summary>
        ''' Sets the conversion direction on every existing value set without changing its numbers.
        ''' In the Mixed case, Next(2) yields 0 or 1, so each set independently gets False or True.
        ''' </summary>
        Private Sub UpdateValueSets()

            For Each vs As MixedToImproperValueSet In ValueSets

                Select Case Task

                    Case ConversionType.FractionToDecimal
                        vs.MixedToImproper = True

                    Case ConversionType.DecimalToFraction
                        vs.MixedToImproper = False

                    Case ConversionType.Mixed
                        vs.MixedToImproper = CBool(My.Forms.FormWorkspace.MyRandom.Next(2))

                End Select

            Next

        End Sub

        ''' <summary>
        ''' The answer font is 70% of the appearance font size, so 20 pt becomes 14 pt. Formatting
        ''' and numbering are applied first. SetAnswerLines then gives every exercise a common
        ''' width, and CalculateDimensions runs last so sizes reflect those settings.
        ''' </summary>
        Private Sub RefreshStructure()

            Dim x As MixedToImproperExercise
            Dim fontBold As Drawing.Font = Appearance.MyFont
            Dim fontSize As Single = CSng(fontBold.Size * 0.7)
            Dim fontAnswer As New Drawing.Font(fontBold.FontFamily, fontSize, fontBold.Style)

            For Each x In Items

                x.RefreshStructureFormat(fontBold, fontAnswer, Appearance.MyColor, Appearance.MyKeyColor)
                x.RefreshExerciseNumber(Numbering.MyFont, Numbering.MyColor)

            Next

            SetAnswerLines()

            For Each x In Items
                x.CalculateDimensions()
            Next

            ' Only fontAnswer is created here, so it is the only font disposed; fontBold belongs
            ' to Appearance.
            fontAnswer.Dispose()

        End Sub

        Private Sub SetAnswerLines()

            Dim x As Exercise
            Dim max As Integer
            Dim c As Integer

            For Each x In Items
                c = x.AcquireAnswerLabelWidth

                If c > max Then
                    max = c
                End If
            Next

            For Each x In Items

                x.AnswerLineWidth = max
                x.SetAnswerLineOptions(Appearance.AnswerLines)

            Next

        End Sub

        ''' <summary>
        ''' Applies one scrambled index list to both ValueSets and Items, so each exercise stays
        ''' paired with its value set. Copies are collected first because both lists are cleared
        ''' before refilling.
        ''' </summary>
        Public Overrides Sub Shuffle()

            Dim scrambled As New MyCollections.TCollection(Of MixedToImproperValueSet)
            Dim scrambledItems As New Items.ItemCollection
            Dim scrambledIntegers As MyCollections.TCollection(Of Integer)
            Dim i As Integer

            scrambledIntegers = MyMath.Utilities.GetScrambledIntegers(ValueSets.Count)

            For i = 0 To ValueSets.Count - 1
                scrambled.Add(ValueSets(scrambledIntegers(i)))

                scrambledItems.Add(Items(scrambledIntegers(i)))
            Next i

            ValueSets.Clear()
            Items.Clear()

            For Each x As MixedToImproperValueSet In scrambled
                ValueSets.Add(x)
            Next x

            For Each x As Exercise In scrambledItems
                Items.Add(x)
            Next x

        End Sub

        ''' <summary>
        ''' Writes the set element, then the General properties, then the base class content, then a
        ''' ValueSets wrapper with one entry per value set. ReadElement expects this same layout.
        ''' </summary>
        Public Overrides Function WriteElement(writer As Xml.XmlWriter) As Xml.XmlWriter

            If writer Is Nothing Then Throw New ArgumentNullException(NameOf(writer))

            writer.WriteStartElement(ElementName, "http://www.zallalor.com") 'START: ExerciseSet element

            writer = XmlUtilities.WriteProperties(writer, Me, "General")
            writer = MyBase.WriteElement(writer)

            writer.WriteStartElement("ValueSets", "http://www.zallalor.com")

            For Each valueSet As MixedToImproperValueSet In ValueSets
                writer = valueSet.WriteXml(writer)
            Next

            writer.WriteEndElement()

            writer.WriteEndElement() 'END: ExerciseSet element

            Return writer

        End Function

        Public Overrides Function WriteOptions(writer As Xml.XmlWriter) As Xml.XmlWriter

            If writer Is Nothing Then Throw New ArgumentNullException(NameOf(writer))

            writer = XmlUtilities.WriteProperties(writer, Me, "General")

            writer = MyBase.WriteOptions(writer)

            Return writer

        End Function

        ''' <summary>
        ''' Reads properties and base content, then finds the first ValueSets descendant. Each
        ''' element child of it becomes a new value set, which reads its own child elements. The
        ''' order of reading fixes the order of ValueSets.
        ''' </summary>
        Public Overrides Sub ReadElement(iterator As Xml.XPath.XPathNodeIterator)

            If iterator Is Nothing Then Exit Sub

            XmlUtilities.ReadProperties(iterator, Me, "General", False)

            MyBase.ReadElement(iterator)

            'Read ValueSets:

            Dim exIterator As Xml.XPath.XPathNodeIterator
            Dim valueSet As MixedToImproperValueSet

            exIterator = iterator.Current.SelectDescendants("ValueSets", "http://www.zallalor.com", True)

            ' Moves onto the ValueSets node so that its element children can be selected.
            exIterator.MoveNext()
            exIterator = exIterator.Current.SelectChildren(Xml.XPath.XPathNodeType.Element)

            If exIterator.Count > 0 Then
                While exIterator.MoveNext()

                    valueSet = New MixedToImproperValueSet

                    Dim vsIterator As Xml.XPath.XPathNodeIterator = exIterator.Current.SelectChildren(Xml.XPath.XPathNodeType.Element)

                    valueSet.ReadXml(vsIterator)

                    ValueSets.Add(valueSet)

                End While
            End If

        End Sub

        Public Overrides Sub ReadOptions(iterator As Xml.XPath.XPathNodeIterator)

            If iterator Is Nothing Then Exit Sub

            XmlUtilities.ReadProperties(iterator, Me, "General", False)

            MyBase.ReadOptions(iterator)

        End Sub

        ''' <summary>
        ''' Returns True only when the item is a MixedToImproperExercise and its Edit call reports a
        ''' change. The answer bank entry at that exercise's index is then replaced with its new
        ''' solution string.
        ''' </summary>
        Public Overrides Function EditItem(item As Items.Item) As Boolean

            If item Is Nothing Then Return False

            If Not item.ItemType = Enumerations.ItemTypeEnumeration.Exercise Then Return False

            Dim exercise As MixedToImproperExercise

            exercise = TryCast(item, MixedToImproperExercise)

            If exercise Is Nothing Then Return False

            If exercise.Edit = True Then
                AnswerBank.ChangeAnswerBank(exercise.ExerciseIndex, exercise.AcquireStringSolution)
                Return True
            End If

            Return False

        End Function

        ''' <summary>
        ''' MemberwiseClone leaves the copy sharing this instance's value set collection, so it is
        ''' replaced with a clone of the collection. The base class then completes the copy.
        ''' </summary>
        Public Overrides Function Clone() As Object

            Dim x As MixedToImproper = CType(MemberwiseClone(), MixedToImproper)

            x._valueSets = CType(ValueSets.Clone, MyCollections.TCollection(Of MixedToImproperValueSet))

            x = CType(MyBase.Clone(x), MixedToImproper)

            Return x

        End Function

    End Class

End Namespace
