Option Explicit On
Option Strict On

Imports System.Globalization
Imports System.Xml.XPath
Imports System.ComponentModel
Imports System.Windows.Forms
Imports System.Xml

Imports ZallaLor.MathResourceStudio7.Enumerations
Imports ZallaLor.MathResourceStudio7.Extensions
Imports ZallaLor.MathResourceStudio7.Items
Imports ZallaLor.MathResourceStudio7.MyApp
Imports ZallaLor.MathResourceStudio7.MyCollections
Imports ZallaLor.MathResourceStudio7.Properties.Editors
Imports ZallaLor.MathResourceStudio7.Properties.TypeConverters
Imports ZallaLor.MathResourceStudio7.MyMath
Imports VisualHint.SmartPropertyGrid


Namespace Fractions
Public Class DivisionWholeNumbers
    Inherits DocData.ExerciseSet

    ''' <summary>
    ''' ValueSets is the saved exercise data, and Items is always rebuilt from it.
    ''' </summary>
    Private _valueSets As New TCollection(Of DivisionWholeNumbersValueSet)

#Region "Properties"

    Public ReadOnly Property ValueSets() As TCollection(Of DivisionWholeNumbersValueSet)
        Get
            Return _valueSets
        End Get
    End Property

    <Browsable(True)> _
    <PropertyValueDisplayedAs("Whole Numbers by Fractions", _
                             "Fractions by Whole Numbers", _
                             "Mixed")> _
    Public Property Task() As TaskEnumeration = TaskEnumeration.WholeNumbersByFractions

    <Browsable(True)> _
    <Editor(GetType(EditorDenominators), GetType(Drawing.Design.UITypeEditor))> _
    <TypeConverter(GetType(ConverterGeneric))> _
    Public Property Denominators() As String = "3|4|5|6|8"

    <Browsable(True)> _
    <PropertyValidator(GetType(PropertyValidatorMinMax), 1, 99999)> _
    Public Property RangeHigh() As Integer = 9

    <Browsable(True)> _
    <PropertyValidator(GetType(PropertyValidatorMinMax), 1, 99999)> _
    Public Property RangeLow() As Integer = 1

#End Region

    Public Overrides Sub GetProperties(propGrid As VisualHint.SmartPropertyGrid.PropertyGrid)
        If propGrid Is Nothing Then Throw New ArgumentNullException(NameOf(propGrid))

        'Information for specific types of SmartPropertyGrid....
        Dim propEnum1, propEnumSub1, propEnumSub2 As PropertyEnumerator
        propEnum1 = Nothing
        propEnumSub1 = Nothing
        propEnumSub2 = Nothing

        propEnum1 = GetInitialProperties(propGrid)

        '-----------------------------------------------------------------
        propEnumSub1 = propGrid.AppendProperty(propEnum1, 3, NameOf(Task), Me, NameOf(Task), "")
        propEnumSub1.Property.Feel = propGrid.GetRegisteredFeel("radiobutton")
        propEnumSub1.Property.Value.Look = New PropertyRadioButtonLook
        ' The row height is set to the number of displayed task values (three), so every radio
        ' button is visible.
        propEnumSub1.Property.HeightMultiplier = propEnumSub1.Property.Value.GetDisplayedValues.Length
        propEnumSub1.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate
        propEnumSub1.Property.Comment = "Sets the task for this activity."
        '-----------------------------------------------------------------
        propEnumSub1 = propGrid.AppendProperty(propEnum1, 1, NameOf(Denominators), Me, NameOf(Denominators), "")
        propEnumSub1.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate
        propEnumSub1.Property.Comment = "Sets the possible denominator values."
        '-----------------------------------------------------------------
        propEnumSub1 = propGrid.AppendSubCategory(propEnum1, 1, "Cardinal Numbers")
        ' This text is built from the same 1 and 99999 used by the validators, formatted for the
        ' current culture, e.g. "1 to 99,999". Keep it in step with them.
        Dim strSet As String = 1.ToString("N0", CultureInfo.CurrentCulture) & " to " & 99999.ToString("N0", CultureInfo.CurrentCulture)

        propEnumSub2 = propGrid.AppendProperty(propEnumSub1, 1, "Range High", Me, NameOf(RangeHigh), "")
        propEnumSub2.Property.Comment = "Sets the high end of the value range. Valid values: " & strSet
        propEnumSub2.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate
        propEnumSub2 = propGrid.AppendProperty(propEnumSub1, 1, "Range Low", Me, NameOf(RangeLow), "")
        propEnumSub2.Property.Comment = "Sets the low end of the value range. Valid values: " & strSet
        propEnumSub2.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate

        GetFinalProperties(propGrid)
    End Sub

    Public Sub New()
        ElementName = "Fractions.DivisionWholeNumbers"
        Name = "Division with Whole Numbers"
        Instructions.Text = "Divide."
        Title.Text = Name
        HasAnswerBank = True
    End Sub

    ''' <summary>
    ''' The order matters: new random data, then solutions, then Items built from ValueSets, then
    ''' layout.
    ''' </summary>
    Public Overrides Sub ExerciseSetGenerate()
        'This action happens when you create a NEW activity into a document.

        GenerateNewData()
        UpdateValueSets()
        CreateExercises()
        CreateStructure()
        MyBase.ExerciseSetGenerate()
    End Sub

    Public Overrides Sub ExerciseSetUpdate()
        'This action happens when you EDIT specific property values which you want to have impact on all Exercises BUT NOT change ExerciseSetValueSets.
        'For example, when you edit the value for the number of decimal places displayed in a decimal worksheet, then the property Exercise.NumberOfDecimalPlaces can get a new value by this action.

        UpdateValueSets()
        MyBase.ExerciseSetUpdate()
    End Sub

    ''' <summary>
    ''' This rebuilds Items from the ValueSets read by ReadElement and draws no new random data.
    ''' </summary>
    Public Overrides Sub SetupAfterOpen(width As Integer)
        'This action happens AFTER you OPEN a document containing this ExerciseSet, or you PASTE a previously copied ExerciseSet into a new document.
        'Only data from DocExerciseSetValues will be available. If this data contains information about property values which you want to have impact on all Exercises BUT NOT change ExerciseSetValueSets, then you have to call ExerciseSetUpdate() in this method.
        'This events actions should be the final step in Exercise generation.

        CreateExercises()
        CreateStructure()

        RefreshStructure()  'Everything is done - now put a fresh coat of paint on everything.
        MyBase.SetupAfterOpen(width)
    End Sub

    Public Overrides Sub Refresh()
        MyBase.Refresh()
        RefreshStructure()
    End Sub

    Public Overrides Sub GenerateNewData()
        ' This is a 200-entry pool drawn from the pipe-separated Denominators list.
        ' GetRandomCounter200 picks an index into it below.
        Dim denominatorArray() As Integer = MyMath.Utilities.GetRandomIntegerArray(Denominators, 200)
        Dim lowValue As Integer = RangeLow
        Dim highValue As Integer = RangeHigh
        ' The low bound is passed through CheckMinValue against the high bound before any value is
        ' drawn.
        lowValue = MyMath.Utilities.CheckMinValue(lowValue, highValue)
        'If this method was called before, then clear your project specific properties and variables BUT DON'T clear properties of your base class.
        ValueSets.Clear()
        DuplicateCount = 0

        Dim fracNum1 As Integer
        Dim fracDen1 As Integer
        Dim fracWhl1 As Integer
        Dim fraction1 As Fraction
        Dim denominator, numerator, fracWhl2 As Integer
        Dim fraction2 As Fraction

        Dim valueSet As DivisionWholeNumbersValueSet 'This project's specific valueset
        Dim taskIndex As Integer
        Dim duplicate As Boolean

        For exercise As Integer = 0 To NumberOfExercises - 1
            ' Each exercise gets up to 1001 attempts (0 to 1000 inclusive). If attempt 1000 is
            ' still a duplicate, it is kept and counted in DuplicateCount.
            For count As Integer = 0 To 1000
                Select Case Task
                    Case TaskEnumeration.WholeNumbersByFractions
                        taskIndex = 0
                    Case TaskEnumeration.FractionsByWholeNumbers
                        taskIndex = 1
                    Case TaskEnumeration.Mixed
                        ' Next(2) returns 0 or 1, so Mixed picks either order per exercise.
                        taskIndex = FormWorkspace.MyRandom.Next(2)
                End Select

                fracDen1 = 0
                fracNum1 = 0
                ' Random.Next excludes its upper bound, so highValue + 1 makes RangeHigh
                ' reachable. With 1 and 9 the result is 1 to 9.
                fracWhl1 = FormWorkspace.MyRandom.Next(lowValue, highValue + 1)
                ' fraction1 is a pure whole number with numerator 0 and denominator 0. Only the
                ' cardinal carries a value.
                fraction1 = New Fraction(fracNum1, fracDen1, fracWhl1)  '(numerator, denominator, cardinal)
                denominator = denominatorArray(MyMath.Utilities.GetRandomCounter200)
                ' This gives a numerator from 1 to denominator - 1, e.g. 1 to 7 for an 8, so
                ' fraction2 is proper.
                numerator = FormWorkspace.MyRandom.Next(1, denominator) 'Fraction numerator value is less than the denominator.
                fracWhl2 = 0
                fraction2 = New Fraction(numerator, denominator, fracWhl2)

                ' duplicate is reset to False for every earlier set that does not match, so it
                ' ends True only when a match hit Exit For. For exercise 0 the loop is empty and
                ' the previous value stands.
                For i As Integer = 0 To exercise - 1
                    If (taskIndex = 0 AndAlso fraction1 = ValueSets(i).Fraction1 AndAlso fraction2 = ValueSets(i).Fraction2) OrElse
                       (taskIndex <> 0 AndAlso fraction2 = ValueSets(i).Fraction1 AndAlso fraction1 = ValueSets(i).Fraction2) Then
                        duplicate = True
                        Exit For
                    End If
                    duplicate = False
                Next i

                If Not duplicate Then
                    valueSet = New DivisionWholeNumbersValueSet
                    ' Task 0 stores the whole number first (whole ÷ fraction). Task 1 stores the
                    ' fraction first. The Task value is saved per value set, so Mixed sets keep
                    ' their own order.
                    If taskIndex = 0 Then
                        valueSet.Fraction1 = fraction1
                        valueSet.Fraction2 = fraction2
                    Else
                        valueSet.Fraction1 = fraction2
                        valueSet.Fraction2 = fraction1
                    End If
                    valueSet.Task = taskIndex
                    ValueSets.Add(valueSet)
                    'Jump to the next Exercise.
                    Exit For

                ElseIf count = 1000 Then
                    'We failed to produce a unique exercise.
                    valueSet = New DivisionWholeNumbersValueSet
                    If taskIndex = 0 Then
                        valueSet.Fraction1 = fraction1
                        valueSet.Fraction2 = fraction2
                    Else
                        valueSet.Fraction1 = fraction2
                        valueSet.Fraction2 = fraction1
                    End If
                    valueSet.Task = taskIndex
                    ValueSets.Add(valueSet)
                    'Record the duplicate.
                    DuplicateCount += 1
                End If
            Next count
        Next exercise

        If DuplicateCount > 0 Then ShowDuplicates = True
    End Sub

    ''' <summary>
    ''' Solutions are recalculated from the existing value sets. Their numbers are left unchanged.
    ''' </summary>
    Private Sub UpdateValueSets()
        For Each valueSet As DivisionWholeNumbersValueSet In ValueSets
            valueSet.CalculateSolution()
        Next
    End Sub

    Public Sub CreateExercises()
        Items.Clear()
        For index As Integer = 0 To ValueSets.Count - 1
            ' ExerciseIndex equals the position in ValueSets. EditItem uses it to find the
            ' matching answer bank entry.
            Dim exercise As New DivisionWholeNumbersExercise(ValueSets.Item(index)) With {.ExerciseIndex = index}
            Items.Add(exercise)
        Next
    End Sub

    Private Sub CreateStructure()
        'Calculate Exercise locations, sizes, and content.
        'Available Pages.Count at this point may not be complete so don't Refresh layout because the locations of objects need to be recalculated.
        For Each exercise As Exercise In Items
            exercise.CreateStructure()
        Next
    End Sub

    Private Sub RefreshStructure()
        'Format fonts and colors.
        'Distribute Exercises on Pages data because changes to fonts, colors, or content could cause overlapping.
        Dim font As Font = Appearance.MyFont
        ' The small font is 70 % of the main size, e.g. 20 pt becomes 14 pt. It is disposed only
        ' after all dimensions are calculated.
        Dim smallSize As Single = CType(font.Size * 0.7, Single)
        Dim smallFont As New Font(font.FontFamily, smallSize, font.Style)
        For Each exercise As DivisionWholeNumbersExercise In Items
            exercise.RefreshStructureFormat(font, smallFont, Appearance.MyColor, Appearance.MyKeyColor)
            exercise.RefreshExerciseNumber(Numbering.MyFont, Numbering.MyColor)
        Next

        ' Answer lines must be set after formatting and before CalculateDimensions, because
        ' dimensions depend on the shared answer line width.
        SetAnswerLines()

        For Each exercise As DivisionWholeNumbersExercise In Items
            exercise.CalculateDimensions()
        Next

        smallFont.Dispose()
    End Sub

    Private Sub SetAnswerLines()
        'Determine "Answer Line Width" and set property Exercise.AnswerLineWidth...
        Dim answerLineWidth As Integer
        ' All exercises get the widest answer label width. For example, widths 40, 55 and 48 give
        ' 55 for every exercise.
        For Each exercise As Exercise In Items
            Dim answerWidth As Integer = exercise.AcquireAnswerLabelWidth
            If answerWidth > answerLineWidth Then answerLineWidth = answerWidth
        Next

        For Each exercise As Exercise In Items
            exercise.AnswerLineWidth = answerLineWidth
            exercise.SetAnswerLineOptions(Appearance.AnswerLines)
        Next
    End Sub

    Public Overrides Sub Shuffle()
        Dim shuffledValueSets As New TCollection(Of DivisionWholeNumbersValueSet)
        Dim exercises As New ItemCollection

        ' One permutation index drives both ValueSets and Items, so each exercise stays paired
        ' with its value set. This relies on CreateExercises having built Items in ValueSets
        ' order.
        Dim randomIntegers As TCollection(Of Integer) = Utilities.GetScrambledIntegers(ValueSets.Count)

        For index As Integer = 0 To ValueSets.Count - 1
            shuffledValueSets.Add(ValueSets(randomIntegers(index)))
            exercises.Add(CType(Items(randomIntegers(index)), Exercise))
        Next

        ValueSets.Clear()
        Items.Clear()
        For Each valueSet As DivisionWholeNumbersValueSet In shuffledValueSets
            ValueSets.Add(valueSet)
        Next

        For Each exercise As Exercise In exercises
            Items.Add(exercise)
        Next
    End Sub

    ''' <summary>
    ''' The layout is ElementName, general properties, base content, then a ValueSets child holding
    ''' one element per set. ReadElement reads the same layout.
    ''' </summary>
    Public Overrides Function WriteElement(writer As XmlWriter) As XmlWriter
        If writer Is Nothing Then Throw New ArgumentNullException(NameOf(writer))

        writer.WriteStartElement(ElementName, "http://www.zallalor.com")
        writer = XmlUtilities.WriteProperties(writer, Me, NameOf(PropertyFullScope.General))
        writer = MyBase.WriteElement(writer)

        'Write all project-specific properties.
        writer.WriteStartElement("ValueSets", "http://www.zallalor.com")
        For Each valueSet As DivisionWholeNumbersValueSet In ValueSets
            writer = valueSet.WriteXml(writer)
        Next
        writer.WriteEndElement()
        writer.WriteEndElement()
        Return writer
    End Function

    Public Overrides Function WriteOptions(writer As XmlWriter) As XmlWriter
        If writer Is Nothing Then Throw New ArgumentNullException(NameOf(writer))

        writer = XmlUtilities.WriteProperties(writer, Me, NameOf(PropertyFullScope.General))
        writer = MyBase.WriteOptions(writer)
        Return writer
    End Function

    ''' <summary>
    ''' Value sets read here are appended to ValueSets and never cleared first.
    ''' </summary>
    Public Overrides Sub ReadElement(iterator As XPathNodeIterator)
        If iterator Is Nothing Then Return

        XmlUtilities.ReadProperties(iterator, Me, NameOf(PropertyFullScope.General), False)
        MyBase.ReadElement(iterator)

        '-------------------------------------------------------------------------------------------
        'Read all project-specific information from the iterator including child nodes but don't read properties for Items.
        Dim iteratorSelected As XPathNodeIterator = iterator.Current.SelectDescendants(
            "ValueSets", "http://www.zallalor.com", True)
        iteratorSelected.MoveNext()
        Dim iteratorChild As XPathNodeIterator = iteratorSelected.Current.SelectChildren(XPathNodeType.Element)

        Dim valueSet As DivisionWholeNumbersValueSet
        'Check to see if there are node objects.
        If iteratorChild.Count > 0 Then
            'Add each value set read from the node.
            While iteratorChild.MoveNext
                valueSet = New DivisionWholeNumbersValueSet
                ' Each value set reads only its own child elements.
                Dim subIterator As XPathNodeIterator = iteratorChild.Current.SelectChildren(XPathNodeType.Element)
                valueSet.ReadXml(subIterator)
                ValueSets.Add(valueSet)
            End While
        End If
    End Sub

    Public Overrides Sub ReadOptions(iterator As XPathNodeIterator)
        If iterator Is Nothing Then Return

        XmlUtilities.ReadProperties(iterator, Me, NameOf(PropertyFullScope.General), False)
        MyBase.ReadOptions(iterator)
    End Sub

    Public Overrides Function EditItem(item As Item) As Boolean
        If item Is Nothing Then Return False
        If Not item.ItemType = ItemTypeEnumeration.Exercise Then Return False
        Dim exercise As DivisionWholeNumbersExercise = TryCast(item, DivisionWholeNumbersExercise)
        If exercise Is Nothing Then Return False

        If exercise.Edit Then
            ' After a successful edit, only this exercise's answer bank entry is replaced.
            AnswerBank.ChangeAnswerBank(exercise.ExerciseIndex, exercise.AcquireStringSolution)
            Return True
        End If
        Return False
    End Function

    Public Overrides Function Clone() As Object
        'Create a copy of this instance.
        Dim copy As DivisionWholeNumbers = CType(MemberwiseClone(), DivisionWholeNumbers)
        'Create copies of all child elements of the collection not just a reference to the child elements.
        copy._valueSets = CType(ValueSets.Clone, TCollection(Of DivisionWholeNumbersValueSet))
        copy = CType(MyBase.Clone(copy), DivisionWholeNumbers)
        Return copy
    End Function

End Class
End Namespace
