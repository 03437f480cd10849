' Builds a worksheet exercise set in which students convert between percents and decimals, using
' settings edited in a property grid. Generation draws random percents into a private list of
' fractions, wraps each one in a value set that holds its decimal places, solution and direction,
' and wraps each value set in an exercise item that is laid out on the page. The value sets and
' the items are parallel lists with the same index order; Shuffle, CreateExercises and the answer
' bank all depend on that pairing. Settings and value sets are saved to XML and read back, and the
' exercises are rebuilt from the saved value sets after a document is opened.
Imports System.ComponentModel
Imports ZallaLor.MathResourceStudio7.MyMath
Imports ZallaLor.MathResourceStudio7.MyCollections
Imports ZallaLor.MathResourceStudio7.Fractions
Imports ZallaLor.MathResourceStudio7.Enumerations
Imports ZallaLor.MathResourceStudio7.Items
Imports ZallaLor.MathResourceStudio7.DocData
Imports ZallaLor.MathResourceStudio7.Properties.Editors
Imports ZallaLor.MathResourceStudio7.Properties.TypeConverters
Imports VisualHint.SmartPropertyGrid


Public Class PercentDecimals : Inherits ExerciseSet

    ''' <summary>
    ''' Raw percents from the last GenerateNewData run, held as fractions; CreateValueSets copies
    ''' them into value sets and nothing else here reads them.
    ''' </summary>
    Private myFractions As New TCollection(Of Fraction)
    ''' <summary>
    ''' One entry per exercise, in the same order as Items; this is the list that is saved and
    ''' reloaded.
    ''' </summary>
    Private _valueSets As New TCollection(Of PercentDecimalsValueSet)

    Public ReadOnly Property ValueSets As TCollection(Of PercentDecimalsValueSet)
        Get
            Return _valueSets
        End Get
    End Property

    <Browsable(True), PropertyValueDisplayedAs(New String() {"Percent to Decimal", "Decimal to Percent", "Mixed"})> Public Property Conversion As PercentDecimalConversionType = PercentDecimalConversionType.FractionToDecimal
    ''' <summary>
    ''' Pipe-separated list of denominators to draw from; a 0 entry yields whole-number percents
    ''' with no fractional part.
    ''' </summary>
    <Browsable(True), TypeConverter(GetType(ConverterGeneric)), Editor(GetType(EditorDenominatorsWith0), GetType(Drawing.Design.UITypeEditor))> Public Property Denominators As String = "0|2|4|5|10"
    <Browsable(True), PropertyValidator(GetType(PropertyValidatorMinMax), 0, 1000)> Public Property RangeHigh As Integer = 100
    <Browsable(True), PropertyValidator(GetType(PropertyValidatorMinMax), 0, 1000)> Public Property RangeLow As Integer = 1
    ''' <summary>
    ''' UpdateValueSets turns this into a place count by adding two to the enum's underlying
    ''' integer, so that mapping depends on the member values of DecimalRoundingPercentEnumeration.
    ''' </summary>
    <Browsable(True), PropertyValueDisplayedAs(New String() {"2 Decimals", "3 Decimals", "4 Decimals", "5 Decimals", "6 Decimals"})> Public Property RoundDecimalsTo As DecimalRoundingPercentEnumeration = DecimalRoundingPercentEnumeration.RoundTo3

    Public Overrides Sub GetProperties(ByVal propGrid As PropertyGrid)
        If propGrid Is Nothing Then
            Throw New ArgumentNullException("propGrid")
        End If

        Dim enumerator As PropertyEnumerator = Nothing
        Dim subEnumerator As PropertyEnumerator = Nothing

        ' The base categories come first and GetFinalProperties runs last, so this set's own rows
        ' sit between them.
        enumerator = GetInitialProperties(propGrid)
        subEnumerator = propGrid.AppendProperty(enumerator, 3, "Conversion", Me, "Conversion", "")
        subEnumerator.Property.Feel = propGrid.GetRegisteredFeel("radiobutton")
        subEnumerator.Property.Value.Look = New PropertyRadioButtonLook()
        ' Makes the radio-button row as tall as its list of displayed choices, which is three
        ' here, so every option is visible.
        subEnumerator.Property.HeightMultiplier = (subEnumerator.Property.Value.GetDisplayedValues.Length)
        ' Tagged for update only: changing direction reapplies UpdateValueSets to the existing
        ' numbers, while rows tagged for generation draw new percents.
        subEnumerator.Property.Tag = PropertyTagEnumeration.ExerciseSetUpdate
        subEnumerator.Property.Comment = "Sets the conversion type."

        Dim subEnumerator2 As PropertyEnumerator = Nothing

        subEnumerator = propGrid.AppendSubCategory(enumerator, 1, "Percent")
        subEnumerator2 = propGrid.AppendProperty(subEnumerator, 1, "Range High", Me, "RangeHigh", "")
        subEnumerator2.Property.Comment = "Sets the high end of the percent cardinal numbers range. Valid values: 1 to 1000."
        subEnumerator2.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate
        subEnumerator2 = propGrid.AppendProperty(subEnumerator, 1, "Range Low", Me, "RangeLow", "")
        subEnumerator2.Property.Comment = "Sets the low end of the percent cardinal numbers range. Valid values: 1 to 1000."
        subEnumerator2.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate
        subEnumerator2 = propGrid.AppendProperty(subEnumerator, 1, "Denominators", Me, "Denominators", "")
        subEnumerator2.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate
        subEnumerator2.Property.Comment = "Sets the possible denominator values. A value of 0 results in no fractional values."

        subEnumerator = propGrid.AppendProperty(enumerator, 1, "Round Decimal Values", Me, "RoundDecimalsTo", "")
        subEnumerator.Property.Feel = propGrid.GetRegisteredFeel("list")
        subEnumerator.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate
        subEnumerator.Property.Comment = "Determines the maximum number of places decimal values should be rounded to."

        Me.GetFinalProperties(propGrid)
    End Sub

    Public Sub New()
        Me.ElementName = "PercentDecimals"
        Me.Name = "Percent and Decimals"
        Me.Instructions.Text = "Convert."
        Me.Title.Text = Me.Name
        ' Turned on so that EditItem has an answer bank to keep in step with edited solutions.
        Me.HasAnswerBank = True
    End Sub

    ''' <summary>
    ''' Order matters: value sets need the new fractions, exercises wrap the updated value sets, and
    ''' the structure needs the exercises.
    ''' </summary>
    Public Overrides Sub ExerciseSetGenerate()
        Me.GenerateNewData()
        Me.CreateValueSets()
        Me.UpdateValueSets()
        Me.CreateExercises()
        Me.CreateStructure()
        MyBase.ExerciseSetGenerate()
    End Sub

    Public Overrides Sub ExerciseSetUpdate()
        Me.UpdateValueSets()
        MyBase.ExerciseSetUpdate()
    End Sub

    ''' <summary>
    ''' After a load, ValueSets already comes from ReadElement, so only the exercises and their
    ''' layout are rebuilt, not the numbers.
    ''' </summary>
    Public Overrides Sub SetupAfterOpen(ByVal width As Integer)
        Me.CreateExercises()
        Me.CreateStructure()
        Me.RefreshStructure()
        MyBase.SetupAfterOpen(width)
    End Sub

    Public Overrides Sub Refresh()
        MyBase.Refresh()
        Me.RefreshStructure()
    End Sub

    Public Overrides Sub GenerateNewData()
        Dim counter As Integer
        Dim numerator As Integer
        Dim denominator As Integer
        Dim number As Integer
        Dim testPercent As Fraction
        Dim percentDenominators() As Integer
        Dim rangeLow As Integer
        Dim rangeHigh As Integer
        Dim isDuplicate As Boolean

        ' The denominators come back as an array that is indexed below with GetRandomCounter200,
        ' so each draw picks one of the configured denominators.
        percentDenominators = Utilities.GetRandomIntegerArray(Me.Denominators, 200)
        rangeLow = Me.RangeLow
        rangeHigh = Me.RangeHigh
        rangeLow = Utilities.CheckMinValue(rangeLow, rangeHigh)

        myFractions.Clear()
        Me.DuplicateCount = 0

        ' Each exercise gets up to 1001 attempts (counter 0 to 1000) at a percent not already in
        ' the list.
        For i As Integer = 0 To Me.NumberOfExercises - 1
            For counter = 0 To 1000
                ' The upper bound is passed as rangeHigh + 1 so that RangeHigh itself can be
                ' drawn, given Next's exclusive upper bound.
                number = FormWorkspace.MyRandom.Next(rangeLow, rangeHigh + 1)
                denominator = percentDenominators(Utilities.GetRandomCounter200())
                'If denominator is 0 then the percent is an integer.
                If denominator = 0 Then
                    testPercent = New Fraction(0, 0, number)
                Else
                    'If we are rounding to 2 decimals then any percent will work as it is a hundredth.
                    If Me.RoundDecimalsTo = DecimalRoundingPercentEnumeration.RoundTo2 Then
                        testPercent = New Fraction(0, 0, number)
                    Else
                        'Otherwise we need to have a probably between 0 and 1 (0, 1)
                        'if denominator is 2 we get either percent 0, 50.
                        'if denominator is 4 we get either percents 0, 25, 50, 75 (.25, .5, .75)
                        'if denominator is 5 we get percents 0, 20, 40, 60, 80 (.20, .4, .6, .8)
                        'if denominator is 10 we get percent 0, 10, 20, ... 90 (.10, .2, ...)
                        numerator = FormWorkspace.MyRandom.Next(1, denominator)
                        ' For example, number 12 with denominator 4 and numerator 3 gives New
                        ' Fraction(3, 4, 12); when the denominator is 4, the numerator is drawn
                        ' from 1 to 3.
                        testPercent = New Fraction(numerator, denominator, number)
                    End If
                End If

                'Check for duplicate and, if a new equivalent percent found, exit the loop and determine next percent.
                For chk As Integer = 0 To i - 1
                    ' Compares against every fraction already accepted for earlier exercises,
                    ' using Fraction's equality operator.
                    If testPercent = myFractions(chk) Then
                        isDuplicate = True
                        Exit For
                    Else
                        isDuplicate = False
                    End If
                Next chk

                'At this point either a non-duplicate percent is found or we exide the counter loop.
                If isDuplicate = False Then
                    ' For the first exercise the check loop does not run, so isDuplicate keeps its
                    ' initial False and the first draw is always kept.
                    Me.myFractions.Add(testPercent)
                    Exit For
                Else
                    'We exceeded the counterloop criteria...something is wrong with the setup.
                    If counter = 1000 Then
                        ' The last duplicate is kept anyway, so myFractions always ends with
                        ' NumberOfExercises entries, and the shortfall is counted in
                        ' DuplicateCount.
                        Me.myFractions.Add(testPercent)
                        Me.DuplicateCount += 1
                    End If
                End If
            Next 'counter loop
        Next 'This is the end of the for/next loop that counts the number of exercises.

        ' ShowDuplicates is only ever set to True here and is never reset to False.
        If Me.DuplicateCount > 0 Then
            Me.ShowDuplicates = True
        End If
    End Sub

    Private Sub CreateValueSets()
        ' Rebuilt from scratch, so value sets loaded or generated earlier are discarded.
        Me.ValueSets.Clear()
        Dim valueSet As PercentDecimalsValueSet

        For Each item As Fraction In Me.myFractions
            valueSet = New PercentDecimalsValueSet()
            valueSet.Percent = item
            Me.ValueSets.Add(valueSet)
        Next item
    End Sub

    Private Sub UpdateValueSets()
        'Decide which is fraction and which is decimal.
        'If for random, pick value to set percent-to-decimal and set the other direction for the
        'next exercise. It allows for mixing the percent to decimal and decimal to percent.
        For Each item As PercentDecimalsValueSet In Me.ValueSets
            item.MaxDecimalPlaces = CInt(Me.RoundDecimalsTo) + 2
            ' Runs for every item before its direction is chosen, so the solution is worked out
            ' the same way whichever direction follows.
            item.CalculateSolution()
            Select Case Me.Conversion
                Case PercentDecimalConversionType.FractionToDecimal
                    item.PercentToDecimal = True
                Case PercentDecimalConversionType.DecimalToFraction
                    item.PercentToDecimal = False
                Case PercentDecimalConversionType.Mixed
                    ' Next(2) returns 0 or 1, and CBool maps 1 to True, so each value set gets its
                    ' own independent coin flip.
                    item.PercentToDecimal = CBool(FormWorkspace.MyRandom.Next(2))
            End Select
        Next
    End Sub

    Public Sub CreateExercises()
        Me.Items.Clear()
        Dim exercise As PercentDecimalsExercise

        For i As Integer = 0 To Me.ValueSets.Count - 1
            ' Each exercise wraps the value set at the same index, and ExerciseIndex records that
            ' position for the answer bank.
            exercise = New PercentDecimalsExercise(Me.ValueSets(i))
            exercise.ExerciseIndex = i
            Me.Items.Add(exercise)
        Next
    End Sub

    Private Sub CreateStructure()
        For Each item As Exercise In Me.Items
            item.CreateStructure()
        Next item
    End Sub

    Private Sub RefreshStructure()
        Dim font As Drawing.Font
        Dim tinyFont As Drawing.Font
        Dim tinySize As Single

        'Get appearance font.
        font = Appearance.MyFont
        ' The small font is 70% of the appearance font, so a 10-point font gives a 7-point small
        ' font.
        tinySize = CSng(font.Size * 0.7)
        tinyFont = New Drawing.Font(font.FontFamily, tinySize, font.Style)

        For Each item As PercentDecimalsExercise In Me.Items
            item.RefreshStructureFormat(font, tinyFont, Appearance.MyColor, Appearance.MyKeyColor)
            item.RefreshExerciseNumber(Numbering.MyFont, Numbering.MyColor)
        Next
        ' Runs between formatting and measuring, so that CalculateDimensions sees the final shared
        ' answer-line width.
        Me.SetAnswerLines()
        For Each item As PercentDecimalsExercise In Me.Items
            item.CalculateDimensions()
        Next
        ' The small font is disposed once the loop ends, so anything still holding a reference to
        ' it would hold a disposed font.
        tinyFont.Dispose()
    End Sub

    Private Sub SetAnswerLines()
        'Adjust all answer lines to same length.
        Dim maxLength As Integer
        Dim thisWidth As Integer

        For Each item As Exercise In Me.Items
            ' Takes the widest answer label; with widths 40, 55 and 32, every line becomes 55, and
            ' an empty list leaves the width at 0.
            thisWidth = item.AcquireAnswerLabelWidth
            If thisWidth > maxLength Then
                maxLength = thisWidth
            End If
        Next

        For Each item As Exercise In Me.Items
            item.AnswerLineWidth = maxLength
            item.SetAnswerLineOptions(Appearance.AnswerLines)
        Next
    End Sub

    Public Overrides Sub Shuffle()
        Dim newValueSets As New TCollection(Of PercentDecimalsValueSet)
        Dim newExercises As New ItemCollection
        Dim randomOrderedIndexes As TCollection(Of Integer)

        ' The same scrambled index order is applied to both lists, so each exercise stays paired
        ' with its value set; this assumes Items and ValueSets have equal counts.
        randomOrderedIndexes = Utilities.GetScrambledIntegers(Me.ValueSets.Count)
        For i As Integer = 0 To Me.ValueSets.Count - 1
            newValueSets.Add(Me.ValueSets(randomOrderedIndexes(i)))
            newExercises.Add(Me.Items(randomOrderedIndexes(i)))
        Next

        Me.ValueSets.Clear()
        Me.Items.Clear()

        For Each item As PercentDecimalsValueSet In newValueSets
            ' The old lists are cleared before refilling, so the entries are copied back rather
            ' than the old entries being reordered in place.
            Me.ValueSets.Add(item)
        Next item

        For Each item As Exercise In newExercises
            Me.Items.Add(item)
        Next item

    End Sub

    Public Overrides Function WriteElement(ByVal writer As Xml.XmlWriter) As Xml.XmlWriter
        If writer Is Nothing Then
            Throw New ArgumentNullException("writer")
        End If

        'Write document data.
        writer.WriteStartElement(Me.ElementName, "http://www.zallalor.com")
        writer = XmlUtilities.WriteProperties(writer, Me, "General")
        writer = MyBase.WriteElement(writer)

        'Write data set information.
        writer.WriteStartElement("ValueSets", "http://www.zallalor.com")
        For Each item As PercentDecimalsValueSet In Me.ValueSets
            writer = item.WriteXml(writer)
        Next
        writer.WriteEndElement()

        writer.WriteEndElement() 'End the document data node.
        Return writer
    End Function

    Public Overrides Function WriteOptions(ByVal writer As Xml.XmlWriter) As Xml.XmlWriter
        If writer Is Nothing Then
            Throw New ArgumentNullException("writer")
        End If

        writer = XmlUtilities.WriteProperties(writer, Me, "General")
        writer = MyBase.WriteOptions(writer)

        Return writer
    End Function

    Public Overrides Sub ReadElement(ByVal iterator As Xml.XPath.XPathNodeIterator)
        Dim valueSet As PercentDecimalsValueSet
        Dim nodes As Xml.XPath.XPathNodeIterator
        Dim childNodes As Xml.XPath.XPathNodeIterator

        If iterator Is Nothing Then Exit Sub

        XmlUtilities.ReadProperties(iterator, Me, "General", False)
        MyBase.ReadElement(iterator)

        ' Takes the first ValueSets element, counting the current node itself, and reads each of
        ' its element children as one value set.
        nodes = iterator.Current.SelectDescendants("ValueSets", "http://www.zallalor.com", True)
        nodes.MoveNext()
        nodes = nodes.Current.SelectChildren(Xml.XPath.XPathNodeType.Element)
        If nodes.Count > 0 Then
            While nodes.MoveNext
                valueSet = New PercentDecimalsValueSet
                childNodes = nodes.Current.SelectChildren(Xml.XPath.XPathNodeType.Element)
                valueSet.ReadXml(childNodes)
                ' Loaded sets are added to the existing list without clearing it first, so the
                ' list is expected to be empty before loading.
                ValueSets.Add(valueSet)
            End While
        End If
    End Sub

    Public Overrides Sub ReadOptions(ByVal iterator As Xml.XPath.XPathNodeIterator)
        If iterator Is Nothing Then Exit Sub

        XmlUtilities.ReadProperties(iterator, Me, "General", False)
        MyBase.ReadOptions(iterator)
    End Sub

    Public Overrides Function EditItem(ByVal item As Item) As Boolean
        Dim exercise As PercentDecimalsExercise

        ' In a Boolean function, Return Nothing returns False.
        If item Is Nothing Then Return Nothing

        If item.ItemType = ItemTypeEnumeration.Exercise Then
            exercise = TryCast(item, PercentDecimalsExercise)
            If exercise IsNot Nothing Then
                If exercise.Edit Then
                    ' After a successful edit, the answer-bank entry at this exercise's index is
                    ' replaced with its new solution text.
                    Me.AnswerBank.ChangeAnswerBank(exercise.ExerciseIndex, exercise.AcquireStringSolution)
                    Return True
                End If
            End If
        End If
        Return Nothing
    End Function

    Public Overrides Function Clone() As Object
        ' MemberwiseClone copies references, so _valueSets is replaced with a cloned collection,
        ' while myFractions stays the same collection in both objects.
        Dim obj As PercentDecimals = DirectCast(Me.MemberwiseClone, PercentDecimals)

        obj._valueSets = DirectCast(Me.ValueSets.Clone, TCollection(Of PercentDecimalsValueSet))
        ' Passes the partial copy to the base Clone overload, which finishes the copy.
        obj = DirectCast(Me.Clone(obj), PercentDecimals)
        Return obj
    End Function

End Class
