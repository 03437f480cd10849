' Builds a set of fraction-rectangle exercises. It draws random fractions from the chosen
' denominators, wraps each in a value set, creates one exercise per value set, and then formats,
' measures, shuffles and serialises them. In GetProperties, Denominators is tagged for a full
' generate, Task and LowestTerms for an update that keeps the fractions, and ShadingColor for a
' refresh only. ValueSets and Items are kept in matching order, one exercise per value set.
Imports VisualHint.SmartPropertyGrid

Namespace Fractions
Public Class FractionRectangles
    Inherits DocData.ExerciseSet

#Region "Instance Fields"

    ''' <summary>
    ''' This is a working list of freshly drawn fractions. It only feeds CreateValueSets; saved
    ''' documents restore ValueSets instead.
    ''' </summary>
    Private myFractions As New MyCollections.TCollection(Of Fraction)

    Private _valueSets As New MyCollections.TCollection(Of FractionRectanglesValueSet)

    Public ReadOnly Property ValueSets As MyCollections.TCollection(Of FractionRectanglesValueSet)
        Get
            Return _valueSets
        End Get
    End Property

#End Region

#Region "Properties"

    <System.ComponentModel.Browsable(True)>
    <PropertyValueDisplayedAs({"Identify Fraction", "Shade Fraction"})>
    Public Property Task As FractionRectanglesTaskEnumeration = FractionRectanglesTaskEnumeration.IdentifyFraction

    <System.ComponentModel.Browsable(True),
     System.ComponentModel.TypeConverter(GetType(Properties.TypeConverters.ConverterGeneric)),
     System.ComponentModel.Editor(GetType(Properties.Editors.EditorDenominatorsReduced), GetType(System.Drawing.Design.UITypeEditor))>
    Public Property Denominators As String = "2|3|4|5|6|8"

    <System.ComponentModel.Browsable(True),
     PropertyValueDisplayedAs({"", ""})>
    Public Property LowestTerms As Boolean = True

    <System.ComponentModel.Browsable(True)>
    <System.ComponentModel.Editor(GetType(Properties.Editors.EditorColor), GetType(System.Drawing.Design.UITypeEditor))>
    <ForceEditor>
    Public Property ShadingColor As Color = Drawing.Color.Silver

#End Region

    Public Overrides Sub GetProperties(ByVal propGrid As PropertyGrid)

        '// Note that parameterless constructors is required to save the property definitions
        '// to file so that on load they are loaded in by default.

        If propGrid Is Nothing Then Throw New ArgumentNullException("propGrid")

        Dim iterator As PropertyEnumerator = Nothing
        Dim lastLoopIterator As PropertyEnumerator = Nothing

        iterator = GetInitialProperties(propGrid)

        lastLoopIterator = propGrid.AppendProperty(iterator, 3, "Task", Me, "Task", "")
        lastLoopIterator.Property.Feel = propGrid.GetRegisteredFeel("radiobutton")
        lastLoopIterator.Property.Value.Look = New PropertyRadioButtonLook()
        ' Setting HeightMultiplier to the number of displayed values gives each radio button
        ' option its own row, so two rows here.
        lastLoopIterator.Property.HeightMultiplier = lastLoopIterator.Property.Value.GetDisplayedValues.Length
        lastLoopIterator.Property.Tag = Enumerations.PropertyTagEnumeration.ExerciseSetUpdate

        lastLoopIterator = propGrid.AppendProperty(iterator, 1, "Denominators", Me, "Denominators", "")
        lastLoopIterator.Property.Tag = Enumerations.PropertyTagEnumeration.ExerciseSetGenerate
        lastLoopIterator.Property.Comment = "Sets the possible denominator values."

        lastLoopIterator = propGrid.AppendProperty(iterator, 2, "Lowest Terms", Me, "LowestTerms", "")
        lastLoopIterator.Property.Feel = propGrid.GetRegisteredFeel("checkbox")
        lastLoopIterator.Property.Value.Look = New PropertyCheckboxLook()
        lastLoopIterator.Property.Tag = Enumerations.PropertyTagEnumeration.ExerciseSetUpdate
        lastLoopIterator.Property.Comment = "Specifies whether fractions are in lowest terms."

        lastLoopIterator = propGrid.AppendProperty(iterator, 1, "Shading Color", Me, "ShadingColor", "")
        lastLoopIterator.Property.Tag = Enumerations.PropertyTagEnumeration.Refresh
        lastLoopIterator.Property.Comment = "The color used to shade the fractional parts. Press the ellipsis button to display the color selection dialog."

        GetFinalProperties(propGrid)

    End Sub

#Region "Factory"

    Public Sub New()

        ' WriteElement uses ElementName as the name of the outer element.
        ElementName = "Fractions.FractionRectangles"

        Name = "Fraction Identification - Rectangles"
        Instructions.Text = "Color the fraction."
        Title.Text = Name

        Appearance.HasBackgroundGrid = False
        HasAnswerBank = True

    End Sub

#End Region

#Region "Generate / Update"

    Public Overrides Sub ExerciseSetGenerate()

        ' A full regeneration draws new fractions and builds new value sets, then copies the
        ' current settings into them. It then rebuilds the exercises and their structure, and the
        ' base call runs last.
        GenerateNewData()
        CreateValueSets()
        UpdateValueSets()

        CreateExercises()

        CreateStructure()

        MyBase.ExerciseSetGenerate()

    End Sub
    Public Overrides Sub ExerciseSetUpdate()

        ' The existing fractions and value sets are kept; only Task and LowestTerms are reapplied
        ' before the exercises are rebuilt.
        UpdateValueSets()

        CreateExercises()

        CreateStructure()

        MyBase.ExerciseSetUpdate()

    End Sub

    Public Overrides Sub SetupAfterOpen(ByVal width As Integer)

        ' After loading, ValueSets already comes from ReadElement, so exercises are rebuilt from
        ' it without drawing new data. RefreshStructure then formats and measures them.
        CreateExercises()
        CreateStructure()
        RefreshStructure()

        MyBase.SetupAfterOpen(width)

    End Sub
    Public Overrides Sub Refresh()

        MyBase.Refresh()

        RefreshStructure()

    End Sub

    Public Overrides Sub GenerateNewData()

        ' The pool is built from the Denominators text with a size argument of 200, and
        ' GetRandomCounter200 picks an index into it for each draw.
        Dim denominatorPool As Integer() = MyMath.Utilities.GetRandomIntegerArray(Denominators, 200)

        Dim denominator As Integer
        Dim numerator As Integer
        Dim fraction As Fraction

        myFractions.Clear()
        DuplicateCount = 0

        Dim duplicateFraction As Boolean

        For i = 0 To NumberOfExercises - 1
            Dim j As Integer = 0
            ' Each exercise gets up to 1001 draws, with j running from 0 to 1000. A draw matching
            ' no earlier fraction is kept at once. If the draw at j = 1000 is still a duplicate,
            ' it is kept anyway and counted in DuplicateCount, which happens when
            ' NumberOfExercises exceeds the number of distinct fractions the denominators allow.
            Do
                denominator = denominatorPool(MyMath.Utilities.GetRandomCounter200)
                numerator = FormWorkspace.MyRandom.Next(1, denominator)
                fraction = New Fraction(numerator, denominator, 0)

                ' For the first exercise this loop does not run and duplicateFraction keeps its
                ' initial False, so the first draw is kept. Comparison uses Fraction's = operator.
                For k = 0 To i - 1
                    If fraction = myFractions(k) Then
                        duplicateFraction = True
                        Exit For
                    Else
                        duplicateFraction = False
                    End If
                Next
                If Not duplicateFraction Then
                    myFractions.Add(fraction)
                    Exit Do
                Else
                    If j = 1000 Then
                        myFractions.Add(fraction)
                        DuplicateCount += 1
                    End If
                End If
                j += 1
            Loop While j <= 1000
        Next

        ' Any forced duplicate switches ShowDuplicates on.
        If DuplicateCount > 0 Then ShowDuplicates = True

    End Sub
    Private Sub CreateValueSets()

        ' Value sets are rebuilt one per fraction, in the same order as myFractions.
        ValueSets.Clear()

        Dim valueSet As FractionRectanglesValueSet

        For Each f As Fraction In myFractions
            valueSet = New FractionRectanglesValueSet
            valueSet.Fraction = f
            ValueSets.Add(valueSet)
        Next

    End Sub
    Private Sub UpdateValueSets()

        For Each valueSet As FractionRectanglesValueSet In ValueSets
            ' LowestTerms is assigned before CalculateSolution runs, so each value set holds the
            ' current setting when its solution is calculated.
            valueSet.LowestTerms = LowestTerms
            valueSet.CalculateSolution()
            valueSet.Task = Task
        Next

    End Sub

    Public Sub CreateExercises()

        Items.Clear()

        Dim myExercise As FractionRectanglesExercise

        For i = 0 To ValueSets.Count - 1
            ' ExerciseIndex records this position, and EditItem uses it to update the matching
            ' answer bank entry.
            myExercise = New FractionRectanglesExercise(ValueSets(i))
            myExercise.ExerciseIndex = i
            Items.Add(myExercise)
        Next

    End Sub

#End Region

#Region "Refresh"

    Private Sub CreateStructure()

        For Each myExercise As Items.Exercise In Items
            myExercise.CreateStructure()
        Next

    End Sub

    Private Sub RefreshStructure()

        Dim mainFont As Font = Appearance.MyFont
        ' The reduced font is 70% of the main size, so 20 pt gives 14 pt. It is disposed at the
        ' end, after every exercise has been formatted and measured.
        Dim reducedFont As New Font(mainFont.FontFamily, CType(mainFont.Size * 0.7, Single), mainFont.Style)

        Dim exercise As FractionRectanglesExercise

        For Each exercise In Items
            exercise.RefreshStructureFormat(mainFont, reducedFont, Appearance.MyColor, Appearance.MyKeyColor, ShadingColor)
            exercise.RefreshExerciseNumber(Numbering.MyFont, Numbering.MyColor)
        Next

        SetAnswerLines()

        For Each exercise In Items
            exercise.CalculateDimensions()
        Next

        reducedFont.Dispose()

    End Sub
    Private Sub SetAnswerLines()

        ' Every exercise gets the widest answer label width in the set, so all answer lines match.
        ' For example, widths 30, 45 and 38 give 45 to each. With no exercises the width stays 0.
        Dim maxAnswerWidth As Integer
        Dim exercise As Items.Exercise

        Dim answerWidth As Integer

        For Each exercise In Items
            answerWidth = exercise.AcquireAnswerLabelWidth
            If answerWidth > maxAnswerWidth Then maxAnswerWidth = answerWidth
        Next

        For Each exercise In Items
            exercise.AnswerLineWidth = maxAnswerWidth
            exercise.SetAnswerLineOptions(Appearance.AnswerLines)
        Next

    End Sub

#End Region

#Region "Shuffle"
    Public Overrides Sub Shuffle()

        Dim valueSetsShuffled As New MyCollections.TCollection(Of FractionRectanglesValueSet)
        Dim itemsShuffled As New Items.ItemCollection

        ' The same index list reorders both ValueSets and Items, so each exercise stays at the
        ' same position as its value set.
        Dim randomIndices As MyCollections.TCollection(Of Integer) = MyMath.Utilities.GetScrambledIntegers(ValueSets.Count)

        For i = 0 To ValueSets.Count - 1
            valueSetsShuffled.Add(ValueSets(randomIndices(i)))
            itemsShuffled.Add(Items(randomIndices(i)))
        Next

        ' Both collections are cleared and refilled in place; ValueSets has no setter.
        ValueSets.Clear()
        Items.Clear()

        For Each valueSet As FractionRectanglesValueSet In valueSetsShuffled
            ValueSets.Add(valueSet)
        Next

        For Each item As Items.Exercise In itemsShuffled
            Items.Add(item)
        Next

    End Sub

#End Region

#Region "Xml"

    Public Overrides Function WriteElement(ByVal writer As System.Xml.XmlWriter) As System.Xml.XmlWriter

        If writer Is Nothing Then Throw New ArgumentNullException("writer")

        writer.WriteStartElement(ElementName, "http://www.zallalor.com")

        '// General
        writer = XmlUtilities.WriteProperties(writer, Me, "General")

        '// Base Class
        writer = MyBase.WriteElement(writer)

        '// Instance Fields
        writer.WriteStartElement("ValueSets", "http://www.zallalor.com")
        ' Value sets are written inside a ValueSets element, which ReadElement finds by name to
        ' restore them.
        For Each valueSet As FractionRectanglesValueSet In ValueSets
            writer = valueSet.WriteXml(writer)
        Next
        writer.WriteEndElement()

        writer.WriteEndElement()

        Return writer

    End Function

    ''' <summary>
    ''' Unlike WriteElement, options carry only property settings and base data, with no value sets.
    ''' </summary>
    Public Overrides Function WriteOptions(ByVal writer As System.Xml.XmlWriter) As System.Xml.XmlWriter

        If writer Is Nothing Then Throw New ArgumentNullException("writer")

        '// General
        writer = XmlUtilities.WriteProperties(writer, Me, "General")

        '// Base Class
        writer = MyBase.WriteOptions(writer)

        Return writer

    End Function

    Public Overrides Sub ReadElement(ByVal iterator As System.Xml.XPath.XPathNodeIterator)

        If iterator IsNot Nothing Then

            '// General
            XmlUtilities.ReadProperties(iterator, Me, "General", False)

            '// Base Class
            MyBase.ReadElement(iterator)

            '// Instance Fields
            Dim iterValueSets As Xml.XPath.XPathNodeIterator = iterator.Current.SelectDescendants("ValueSets", "http://www.zallalor.com", True)
            Dim iterValueSet As Xml.XPath.XPathNodeIterator

            ' This moves to the first ValueSets element found, then walks its child elements. It
            ' creates one value set per child, in file order, and appends each to ValueSets.
            iterValueSets.MoveNext()

            iterValueSets = iterValueSets.Current.SelectChildren(Xml.XPath.XPathNodeType.Element)

            If iterValueSets.Count > 0 Then
                Dim valueSet As FractionRectanglesValueSet

                While iterValueSets.MoveNext
                    valueSet = New FractionRectanglesValueSet
                    iterValueSet = iterValueSets.Current.SelectChildren(Xml.XPath.XPathNodeType.Element)
                    valueSet.ReadXml(iterValueSet)
                    ValueSets.Add(valueSet)
                End While

            End If

        End If

    End Sub

    Public Overrides Sub ReadOptions(ByVal iterator As System.Xml.XPath.XPathNodeIterator)

        If iterator IsNot Nothing Then

            '// General
            XmlUtilities.ReadProperties(iterator, Me, "General", False)

            '// Base Class
            MyBase.ReadOptions(iterator)

        End If

    End Sub

#End Region

    Public Overrides Function EditItem(ByVal item As Items.Item) As Boolean

        If item Is Nothing Then Return False

        If item.ItemType = Enumerations.ItemTypeEnumeration.Exercise Then
            Dim itemExercise As FractionRectanglesExercise = TryCast(item, FractionRectanglesExercise)
            If itemExercise IsNot Nothing Then
                ' Only exercises of this class can be edited; anything else returns False. After a
                ' successful edit, the answer bank entry at the exercise's index is replaced with
                ' its new solution string.
                If itemExercise.Edit Then
                    AnswerBank.ChangeAnswerBank(itemExercise.ExerciseIndex, itemExercise.AcquireStringSolution)
                    Return True
                End If
            End If
        End If

        Return False

    End Function

#Region "Clone"

    Public Overrides Function Clone() As Object

        ' MemberwiseClone would leave the clone sharing the value set collection, so the clone
        ' gets the collection from ValueSets.Clone. The partial clone is then passed to the
        ' one-argument Clone overload, and that result is returned.
        Dim c As FractionRectangles = DirectCast(MyBase.MemberwiseClone, FractionRectangles)
        c._valueSets = CType(Me.ValueSets.Clone, MyCollections.TCollection(Of FractionRectanglesValueSet))
        c = CType(Clone(c), FractionRectangles)

        Return c

    End Function

#End Region

End Class

End Namespace
