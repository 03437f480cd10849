' Builds a worksheet of fraction-simplifying exercises from random fractions and keeps them in
' step with the property grid, XML storage and the answer bank. Generation runs GenerateNewData to
' fill the private Fractions list, then CreateExercises to turn each fraction into an exercise in
' Items, then CreateStructure to lay them out. Loading from XML fills Fractions in ReadElement
' instead, and SetupAfterOpen rebuilds exercises from that list, so no new random data is drawn.
' Fractions is the shared state behind Items, and each exercise's ExerciseIndex ties it back to
' its answer bank slot when it is edited.
Imports System.ComponentModel
Imports System.Drawing
Imports ZallaLor.MathResourceStudio7.Enumerations
Imports ZallaLor.MathResourceStudio7.Items
Imports ZallaLor.MathResourceStudio7.MyCollections
Imports VisualHint.SmartPropertyGrid

Namespace Fractions
Public Class SimplifyingFractions
Inherits DocData.ExerciseSet

#Region "Private Variables"

    ''' <summary>
    ''' Source fractions, one per exercise in generation order; CreateExercises rebuilds Items from
    ''' it, and Clone gives each copy its own list.
    ''' </summary>
    Private Fractions As New TCollection(Of Fraction)
#End Region

#Region "Properties"

    ''' <summary>
    ''' Flag combination of the three formats; the display list below gives one checkbox per flag,
    ''' and GetSelectedFractionFormats turns the combination into format names.
    ''' </summary>
    Private _include As FractionFormatEnumerations = FractionFormatEnumerations.Proper
    <Browsable(True)>
    <VisualHint.SmartPropertyGrid.PropertyValueDisplayedAsAttribute({"Proper Fractions", "Improper Fractions", "Improper Fractions - No Remainder"})>
    Public Property FractionFormatOptions As FractionFormatEnumerations
        Get
            Return _include
        End Get
        Set
            _include = Value
        End Set
    End Property

    ''' <summary>
    ''' Pipe-separated list of denominator choices, turned into a random lookup array at the start
    ''' of GenerateNewData.
    ''' </summary>
    Private _denominators As String = "3|4|5|6|8"
    <Browsable(True),
     Editor(GetType(Properties.Editors.EditorDenominators), GetType(Drawing.Design.UITypeEditor)),
     TypeConverter(GetType(Properties.TypeConverters.ConverterGeneric))>
    Public Property Denominators As String
        Get
            Return _denominators
        End Get
        Set
            _denominators = Value
        End Set
    End Property

    ''' <summary>
    ''' When True, each base fraction is scaled by a random multiplier so the exercise has a common
    ''' factor to cancel.
    ''' </summary>
    Private _equivalentFractions As Boolean = True
    <Browsable(True),
     VisualHint.SmartPropertyGrid.PropertyValueDisplayedAsAttribute({"Yes", "No"})>
    Public Property EquivalentFractions As Boolean
        Get
            Return _equivalentFractions
        End Get
        Set
            _equivalentFractions = Value
        End Set
    End Property

    ''' <summary>
    ''' Inclusive upper bound for both the equivalent-fraction multiplier and the whole-number
    ''' amount added to improper fractions.
    ''' </summary>
    Private _rangeHigh As Integer = 9
    <Browsable(True),
     VisualHint.SmartPropertyGrid.PropertyValidatorAttribute(GetType(VisualHint.SmartPropertyGrid.PropertyValidatorMinMax), 1, 99)>
    Public Property RangeHigh As Integer
        Get
            Return _rangeHigh
        End Get
        Set
            _rangeHigh = Value
        End Set
    End Property

    ''' <summary>
    ''' Lower bound for the same two draws; the grid validator limits both bounds to 1 to 99 but not
    ''' their order, which GenerateNewData handles.
    ''' </summary>
    Private _rangeLow As Integer = 1
    <Browsable(True),
     VisualHint.SmartPropertyGrid.PropertyValidatorAttribute(GetType(VisualHint.SmartPropertyGrid.PropertyValidatorMinMax), 1, 99)>
    Public Property RangeLow As Integer
        Get
            Return _rangeLow
        End Get
        Set
            _rangeLow = Value
        End Set
    End Property

#End Region

#Region "Common Procedures"

    Public Overrides Sub GetProperties(propGrid As VisualHint.SmartPropertyGrid.PropertyGrid)
        If propGrid Is Nothing Then Throw New ArgumentNullException(NameOf(propGrid))

        Dim tempGroupItem As PropertyEnumerator = Nothing
        Dim tempItem As PropertyEnumerator = Nothing

        'general
        tempGroupItem = GetInitialProperties(propGrid)

        ' The flag property is shown as a checkbox list; the height multiplier equals the number
        ' of display strings (three here) so each checkbox gets its own row.
        tempItem = propGrid.AppendProperty(tempGroupItem, 2, "Fraction Formats",
                                   Me, "FractionFormatOptions",
                                   "")
        tempItem.Property.Feel = propGrid.GetRegisteredFeel("checkbox")
        tempItem.Property.Value.Look = New VisualHint.SmartPropertyGrid.PropertyCheckboxLook()
        tempItem.Property.HeightMultiplier = tempItem.Property.Value.GetDisplayedValues().Length
        tempItem.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate
        tempItem.Property.Comment = "Sets optional fraction formats. NOTE: If no fraction formats are selected, the activity will default to proper fractions."

        tempItem = propGrid.AppendProperty(tempGroupItem, 1, "Denominators",
                                   Me, "Denominators",
                                   "")
        tempItem.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate
        tempItem.Property.Comment = "Sets the possible denominator values."


        tempItem = propGrid.AppendProperty(tempGroupItem, 2, "Equivalent Fractions",
                                  Me, "EquivalentFractions",
                                  "")
        tempItem.Property.Feel = propGrid.GetRegisteredFeel("checkbox")
        tempItem.Property.Value.Look = New VisualHint.SmartPropertyGrid.PropertyCheckboxLook()
        tempItem.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate
        tempItem.Property.Comment = "Determines whether equivalent fractions are generated based on the selected denominators."

        ' Range High and Range Low are nested under their own subcategory below the general group.
        tempGroupItem = propGrid.AppendSubCategory(tempGroupItem, 1, "Whole Number Values")

        Dim prop As PropertyEnumerator = Nothing
        prop = propGrid.AppendProperty(tempGroupItem, 1, "Range High", Me, "RangeHigh", "")
        prop.Property.Comment = "Sets the high end of the value range. Valid values: 1 to 99."
        prop.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate

        prop = propGrid.AppendProperty(tempGroupItem, 1, "Range Low", Me, "RangeLow", "")
        prop.Property.Comment = "Sets the low end of the value range. Valid values: 1 to 99."
        prop.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate

        GetFinalProperties(propGrid)
    End Sub

#End Region

#Region "Generate"

    ''' <summary>
    ''' Sets identity and default texts; the title reuses Name, and HasAnswerBank is on because
    ''' EditItem updates AnswerBank entries.
    ''' </summary>
    Public Sub New()

        ElementName = "Fractions.SimplifyingFractions"
        Name = "Simplifying Fractions"
        Instructions.Text = "Simplify the fractions."
        Title.Text = Name
        HasAnswerBank = True
    End Sub

    ''' <summary>
    ''' Order matters: fractions must exist before exercises are built from them, and exercises must
    ''' exist before their structure is created.
    ''' </summary>
    Public Overrides Sub ExerciseSetGenerate()

        GenerateNewData()
        CreateExercises()
        CreateStructure()

        MyBase.ExerciseSetGenerate()
    End Sub

    ''' <summary>
    ''' Recomputes solutions of the existing exercises without drawing new fractions.
    ''' </summary>
    Public Overrides Sub ExerciseSetUpdate()

        CalculateSolutions()

        MyBase.ExerciseSetUpdate()
    End Sub

    ''' <summary>
    ''' Rebuilds exercises from the Fractions read by ReadElement, then formats and sizes them, so
    ''' an opened file shows its stored fractions.
    ''' </summary>
    Public Overrides Sub SetupAfterOpen(width As Integer)
        CreateExercises()
        CreateStructure()
        RefreshStructure()
        MyBase.SetupAfterOpen(width)
    End Sub

    Public Overrides Sub Refresh()
        'Refresh Header and Footer
        MyBase.Refresh()

        RefreshStructure()
    End Sub

    ''' <summary>
    ''' Fills Fractions with NumberOfExercises new fractions, retrying each up to 1001 times
    ''' (attempts 0 to 1000) to avoid repeating an earlier one; DuplicateCount counts the slots that
    ''' had to keep a repeat.
    ''' </summary>
    Public Overrides Sub GenerateNewData()
        Dim isDuplicate As Boolean
        Dim count As Integer
        Dim den, num, mult As Integer
        Dim fraction1 As Fraction
        Dim f As Integer
        Dim options As New ArrayList

        options = GetSelectedFractionFormats()

        Dim n As Integer
        Dim fractionFormat As String = String.Empty

        'fill the helper array
        Dim iArrayDenominators() As Integer = MyMath.Utilities.GetRandomIntegerArray(Denominators, 200)

        Dim lowValue As Integer = RangeLow
        Dim highValue As Integer = RangeHigh

        'If range low is higher than range high, fix it
        lowValue = MyMath.Utilities.CheckMinValue(lowValue, highValue)

        Fractions.Clear()
        DuplicateCount = 0

        'generate exercises
        For i As Integer = 0 To NumberOfExercises - 1 Step 1
            Dim attempt As Integer = 0

            'generate but check for repetition

            Do While attempt <= 1000

                ' A format name is picked at random from the selected ones, so with several
                ' formats each exercise may use a different one.
                n = MyMath.Utilities.GetRandomInteger(0, options.Count)
                fractionFormat = options.Item(n).ToString
                den = iArrayDenominators(MyMath.Utilities.GetRandomCounter200())
                ' The +1 used with highValue below shows that Next excludes its upper bound, so
                ' the numerator falls between 1 and den - 1 and the base fraction is proper; for
                ' example, den 4 gives 1/4, 2/4 or 3/4.
                num = My.Forms.FormWorkspace.MyRandom.Next(1, den)

                If EquivalentFractions Then 'generate equivalent fractions if true
                    ' count is the low bound raised to at least 2, as the clamp below does. The clamp persists
                    ' for later attempts, later exercises and the whole-number draws.
                    count = Math.Max(lowValue, 2)
                    If lowValue < 2 Then
                        lowValue = 2
                    End If
                    ' Multiplying both parts by mult keeps the value but adds a factor to cancel:
                    ' 3/4 with mult 3 becomes 9/12.
                    mult = My.Forms.FormWorkspace.MyRandom.Next(count, highValue + 1)

                    num = num * mult
                    den = den * mult
                End If

                Select Case fractionFormat 'generate different fraction formats if set
                    ' Proper keeps the fraction as built.
                    Case "proper"
                    Case "improper"
                        ' Improper adds f whole units to the numerator: 9/12 with f = 2 becomes
                        ' (12 * 2) + 9 = 33/12.
                        f = My.Forms.FormWorkspace.MyRandom.Next(lowValue, highValue + 1)
                        num = (den * f) + num
                    Case "improperNoRemainder"
                        ' The numerator is replaced, not increased, so the fraction equals the
                        ' whole number f exactly: den 12 with f = 3 gives 36/12.
                        f = My.Forms.FormWorkspace.MyRandom.Next(lowValue, highValue + 1)
                        num = den * f
                End Select

                ' The whole-number part is always 0; the whole amount of an improper fraction
                ' stays inside the numerator.
                fraction1 = New Fraction(num, den, 0)

                ' Compares only against the i fractions already stored, using whatever equality
                ' Fraction's = operator defines. This index range is valid because each earlier
                ' pass of the outer loop added exactly one fraction. For i = 0 the loop is skipped
                ' and isDuplicate keeps its initial False. count is reused as the loop variable,
                ' which does no harm because it is reassigned before its next use.
                For count = 0 To i - 1 Step 1
                    If fraction1 = Fractions.Item(count) Then
                        isDuplicate = True
                        Exit For
                    Else
                        isDuplicate = False
                    End If
                Next

                If Not isDuplicate Then
                    Fractions.Add(fraction1)
                    Exit Do
                Else
                    ' On the final attempt the duplicate is kept so every exercise slot is filled.
                    ' attempt then passes 1000 and the loop ends.
                    If attempt = 1000 Then
                        Fractions.Add(fraction1)
                        DuplicateCount += 1
                    End If
                End If
                attempt += 1
            Loop
        Next

        ' ShowDuplicates is set only when at least one repeat was kept, and it is never cleared
        ' here.
        If DuplicateCount > 0 Then ShowDuplicates = True

    End Sub

    ''' <summary>
    ''' Each Select Case lists every combination of the three flags that contains one format, so the
    ''' list holds each selected format once, in the order proper, improper, improperNoRemainder.
    ''' Any other value, such as no flags, falls back to proper alone. The strings must match the
    ''' Case labels in GenerateNewData.
    ''' </summary>
    Private Function GetSelectedFractionFormats() As ArrayList
        Dim options As New ArrayList
        Dim formats As FractionFormatEnumerations = FractionFormatOptions

        Select Case formats
            Case FractionFormatEnumerations.Proper,
                 FractionFormatEnumerations.Proper Or FractionFormatEnumerations.Improper,
                 FractionFormatEnumerations.Proper Or FractionFormatEnumerations.ImproperNoRemainder,
                 FractionFormatEnumerations.Proper Or FractionFormatEnumerations.Improper Or FractionFormatEnumerations.ImproperNoRemainder
                options.Add("proper")
        End Select

        Select Case formats
            Case FractionFormatEnumerations.Improper,
                 FractionFormatEnumerations.Proper Or FractionFormatEnumerations.Improper,
                 FractionFormatEnumerations.Improper Or FractionFormatEnumerations.ImproperNoRemainder,
                 FractionFormatEnumerations.Proper Or FractionFormatEnumerations.Improper Or FractionFormatEnumerations.ImproperNoRemainder
                options.Add("improper")
        End Select

        Select Case formats
            Case FractionFormatEnumerations.ImproperNoRemainder,
                 FractionFormatEnumerations.Proper Or FractionFormatEnumerations.ImproperNoRemainder,
                 FractionFormatEnumerations.Improper Or FractionFormatEnumerations.ImproperNoRemainder,
                 FractionFormatEnumerations.Proper Or FractionFormatEnumerations.Improper Or FractionFormatEnumerations.ImproperNoRemainder
                options.Add("improperNoRemainder")
        End Select

        If options.Count = 0 Then options.Add("proper")

        Return options
    End Function

    ''' <summary>
    ''' Rebuilds Items from Fractions in order; the position i becomes ExerciseIndex, which EditItem
    ''' uses to find the matching answer bank entry. Each solution is calculated as its exercise is
    ''' created.
    ''' </summary>
    Public Sub CreateExercises()
        Items.Clear()

        Dim exerciseItem As SimplifyingFractionsExercise
        Dim loopTo As Integer = Fractions.Count - 1
        For i As Integer = 0 To loopTo
            exerciseItem = New SimplifyingFractionsExercise(Fractions.Item(i))
            exerciseItem.CalculateSolution()
            exerciseItem.ExerciseIndex = i
            Items.Add(exerciseItem)
        Next

    End Sub

    Private Sub CreateStructure()
        Dim exerciseItem As Exercise

        For Each exerciseItem In Items
            exerciseItem.CreateStructure()
        Next
    End Sub

    Private Sub CalculateSolutions()
        Dim exerciseItem As Exercise

        For Each exerciseItem In Items
            exerciseItem.CalculateSolution()
        Next
    End Sub

    ''' <summary>
    ''' Applies fonts and colours first, then answer lines, then dimensions, so answer-line widths
    ''' are measured after formatting and set before dimensions are calculated. The smaller font is
    ''' 70 percent of the main size (10 pt gives 7 pt) and is disposed at the end, while the main
    ''' font, taken from Appearance, is not.
    ''' </summary>
    Private Sub RefreshStructure()
        Dim fractionfont As Font = Appearance.MyFont
        Dim size1 As Single = fractionfont.Size * 0.7
        Dim font_sup As Font = New Font(fractionfont.FontFamily, size1, fractionfont.Style)
        Dim exerciseItem As SimplifyingFractionsExercise

        For Each exerciseItem In Items
            exerciseItem.RefreshStructureFormat(fractionfont, font_sup, Appearance.MyColor, Appearance.MyKeyColor)
            exerciseItem.RefreshExerciseNumber(Numbering.MyFont, Numbering.MyColor)
        Next

        SetAnswerLines()

        For Each exerciseItem In Items
            exerciseItem.CalculateDimensions()
        Next

        font_sup.Dispose()
    End Sub

    ''' <summary>
    ''' Gives every exercise the same answer-line width, equal to the widest label among them, so
    ''' the lines align; with no exercises the width stays 0.
    ''' </summary>
    Private Sub SetAnswerLines()
        Dim exerciseItem As Exercise
        Dim longestLineWidth As Integer
        For Each exerciseItem In Items
            Dim labelWidth As Integer = exerciseItem.AcquireAnswerLabelWidth
            If labelWidth > longestLineWidth Then longestLineWidth = labelWidth
        Next

        For Each exerciseItem In Items
            exerciseItem.AnswerLineWidth = longestLineWidth
            exerciseItem.SetAnswerLineOptions(Appearance.AnswerLines)
        Next
    End Sub

#End Region

#Region "IO"

    ''' <summary>
    ''' Writes this set's element, its General properties, the base content, and then an Exercises
    ''' element holding each exercise's XML, which ReadElement reads back.
    ''' </summary>
    Public Overrides Function WriteElement(writer As Xml.XmlWriter) As Xml.XmlWriter
        If writer Is Nothing Then Throw New ArgumentNullException(NameOf(writer))

        writer.WriteStartElement(ElementName, "http://www.publisher.example")

        writer = XmlUtilities.WriteProperties(writer, Me, "General")
        writer = MyBase.WriteElement(writer)

        writer.WriteStartElement("Exercises", "http://www.publisher.example")
        For Each exerciseItem As SimplifyingFractionsExercise In Items
            writer = exerciseItem.WriteXml(writer)
        Next
        writer.WriteEndElement()

        writer.WriteEndElement()
        Return writer
    End Function

    ''' <summary>
    ''' Writes only the option properties and base options, not the exercises; an
    ''' InvalidOperationException is passed to Exceptions.Handle and the writer is still returned.
    ''' </summary>
    Public Overrides Function WriteOptions(writer As Xml.XmlWriter) As Xml.XmlWriter

        Try
            If writer Is Nothing Then Throw New ArgumentNullException(NameOf(writer))
            writer = XmlUtilities.WriteProperties(writer, Me, "General")
            writer = MyBase.WriteOptions(writer)
            Return writer

        Catch ex As InvalidOperationException
            Exceptions.Handle(ex)
            Return writer
        Finally

        End Try

    End Function

    ''' <summary>
    ''' Reads the options and base content, then each child of the Exercises element; the fractions
    ''' are appended to Fractions for SetupAfterOpen to turn into exercises.
    ''' </summary>
    Public Overrides Sub ReadElement(iterator As Xml.XPath.XPathNodeIterator)

        If iterator Is Nothing Then Exit Sub

        XmlUtilities.ReadProperties(iterator, Me, "General", False)
        MyBase.ReadElement(iterator)

        Dim reader As Xml.XPath.XPathNodeIterator = iterator.Current.SelectDescendants("Exercises", "http://www.publisher.example", True)
        reader.MoveNext()

        reader = reader.Current.SelectChildren(Xml.XPath.XPathNodeType.Element)

        If reader.Count > 0 Then
            Dim node As Xml.XPath.XPathNodeIterator
            Dim fraction1 As Fraction
            Dim den, num, whl As Integer

            Do While reader.MoveNext

                ' Attributes are read by position, not by name: first the whole number, then the
                ' numerator, then the denominator, so the stored attribute order must stay the
                ' same.
                node = reader.Current.SelectChildren(Xml.XPath.XPathNodeType.Element)
                Do While node.MoveNext
                    node.Current.MoveToFirstAttribute()
                    whl = MyMath.Utilities.IntegerStringToInvariantInteger(node.Current.Value)
                    node.Current.MoveToNextAttribute()
                    num = MyMath.Utilities.IntegerStringToInvariantInteger(node.Current.Value)
                    node.Current.MoveToNextAttribute()
                    den = MyMath.Utilities.IntegerStringToInvariantInteger(node.Current.Value)
                    fraction1 = New Fraction(num, den, whl)
                    Fractions.Add(fraction1)

                    ' Moving back from the attribute to its element lets the next MoveNext
                    ' continue among the sibling elements.
                    node.Current.MoveToParent()
                Loop
            Loop
        End If
    End Sub

    Public Overrides Sub ReadOptions(iterator As Xml.XPath.XPathNodeIterator)
        If iterator Is Nothing Then Exit Sub
        XmlUtilities.ReadProperties(iterator, Me, "General", False)
        MyBase.ReadOptions(iterator)
    End Sub

#End Region

#Region "Editing"

    ''' <summary>
    ''' Only an exercise of this set's type is edited. When its Edit returns True, the answer bank
    ''' entry at its ExerciseIndex gets the new solution text. Returns False for anything else, or
    ''' when Edit returns False.
    ''' </summary>
    Public Overrides Function EditItem(item As Item) As Boolean
        If item IsNot Nothing Then
            If item.ItemType = ItemTypeEnumeration.Exercise Then

                Dim exercise As SimplifyingFractionsExercise = TryCast(item, SimplifyingFractionsExercise)
                If exercise IsNot Nothing Then
                    If exercise.Edit() Then
                        AnswerBank.ChangeAnswerBank(exercise.ExerciseIndex, exercise.Solution.ToString)
                        Return True
                    End If
                End If

            End If
        End If
        Return False
    End Function


#End Region

#Region "Cloning"

    ''' <summary>
    ''' MemberwiseClone shares the Fractions collection, so the copy gets a new collection of cloned
    ''' fractions to keep the two lists apart; the copy is then passed to the Clone overload that
    ''' takes an object.
    ''' </summary>
    Public Overrides Function Clone() As Object
        Dim out As SimplifyingFractions = DirectCast(MemberwiseClone(), SimplifyingFractions)

        Dim newList As New TCollection(Of Fraction)
        For Each fractionItem As Fraction In Fractions
            newList.Add(DirectCast(fractionItem.Clone(), Fraction))
        Next
        out.Fractions = newList

        out = DirectCast(Clone(out), SimplifyingFractions)
        Return out
    End Function

#End Region

End Class
End Namespace
