Imports System.ComponentModel
Imports System.Xml
Imports System.Xml.XPath
Imports VisualHint.SmartPropertyGrid
Imports ZallaLor.MathResourceStudio7.Enumerations
Imports ZallaLor.MathResourceStudio7.Fractions
Imports ZallaLor.MathResourceStudio7.Items
Imports ZallaLor.MathResourceStudio7.MyCollections

''' <summary>
''' Base of Fractions Addition, Subtraction, Multiplication and Division: each exercise works the
''' two fractions of a FractionGroup. The groups are the saved data; the exercises are rebuilt from
''' them. Subclasses give the operand settings and the exercise class.
''' </summary>
Public MustInherit Class FractionsOperations
    Inherits DocData.ExerciseSet

    ''' <summary>
    ''' Holds the groups in exercise order; Items is rebuilt from it by CreateExercises, so this is
    ''' the state that survives updates, shuffles, saving and reopening.
    ''' </summary>
    Private _fractionGroups As New TCollection(Of FractionGroup)

    Public ReadOnly Property FractionGroups As TCollection(Of FractionGroup)
        Get
            Return _fractionGroups
        End Get
    End Property

    <Browsable(True), PropertyValueDisplayedAs("", "")>
    Public Property AnswerInLowestTerms As Boolean = True

    <Browsable(True), PropertyValueDisplayedAs("", "")>
    Public Property AnswerAsMixedNumber As Boolean = True

    ''' <summary>
    ''' The six hooks each subclass fills: which exercise class to build, how one group is drawn,
    ''' and how its operand settings are shown, saved, read and cloned.
    ''' </summary>
    Protected MustOverride Function CreateExercise(group As FractionGroup) As FractionExercise
    Protected MustOverride Function GenerateGroup() As FractionGroup
    Protected MustOverride Sub GetOperandProperties(propGrid As PropertyGrid, category As PropertyEnumerator)
    Protected MustOverride Function WriteOperands(writer As XmlWriter) As XmlWriter
    Protected MustOverride Sub ReadOperands(iterator As XPathNodeIterator)
    Protected MustOverride Sub CloneOperands(copy As FractionsOperations)

    Protected Sub New(className As String, name As String, instructions As String)
        ' ElementName becomes the XML element that WriteElement opens; the display name is reused
        ' as the title.
        ElementName = className
        Me.Name = name
        Me.Instructions.Text = instructions
        Title.Text = name
        HasAnswerBank = True
    End Sub

    ''' <summary>
    ''' A fraction from the operand settings: a proper part over one of the denominators (built on
    ''' the denominator's factors when reducible is favoured), plus a cardinal number shown as a
    ''' mixed number, an improper fraction or a whole number standing alone.
    ''' </summary>
    Protected Shared Function GetFraction(denominators As String, lowestTerms As Boolean, reducible As Boolean, cardinalNumbers As FractionsCardinalNumberProperties) As Fraction
        ' The denominator is one entry picked at random from an array built from the denominators
        ' text.
        Dim denominator As Integer = MyMath.Utilities.GetRandomIntegerArray(denominators, 200)(MyMath.Utilities.GetRandomCounter200())
        Dim numerator As Integer = 0
        ' For denominators above 1, FractionUtilities.GetNumerator is used only when reducible is
        ' set and lowestTerms is not; otherwise Random.Next excludes its upper bound, so
        ' denominator 5 gives a numerator of 1 to 4, always a proper part.
        If denominator > 1 Then
            If reducible AndAlso Not lowestTerms Then
                numerator = FractionUtilities.GetNumerator(denominator)
            Else
                numerator = My.Forms.FormWorkspace.MyRandom.Next(1, denominator)
            End If
        ElseIf denominator = 1 Then
            numerator = 1
        End If
        Dim cardinal As Integer = 0
        If cardinalNumbers.UseCardinalNumbers Then
            Dim low As Integer = MyMath.Utilities.CheckMinValue(cardinalNumbers.RangeLow, cardinalNumbers.RangeHigh)
            ' The range is inclusive because of RangeHigh + 1: RangeLow 1 and RangeHigh 3 can give
            ' 1, 2 or 3. Without cardinal numbers the cardinal stays 0.
            cardinal = My.Forms.FormWorkspace.MyRandom.Next(low, cardinalNumbers.RangeHigh + 1)
        End If
        Dim result As New Fraction(numerator, denominator, cardinal)
        ' NormalizeNumerator runs before the display form is chosen, and only when lowestTerms is
        ' set.
        If lowestTerms Then result.NormalizeNumerator()
        If cardinalNumbers.UseCardinalNumbers Then
            ' Only ImproperFraction and StandAlone change the form; any other DisplayAs value
            ' keeps the fraction as built, with its cardinal part.
            Select Case cardinalNumbers.DisplayAs
                Case FractionStyleEnumerationExpanded.ImproperFraction
                    result.ToImproperFraction()
                Case FractionStyleEnumerationExpanded.StandAlone
                    result.ToStandAloneWholeNumber()
            End Select
        End If
        Return result
    End Function

    Public Overrides Sub GetProperties(propGrid As PropertyGrid)
        If propGrid Is Nothing Then Throw New ArgumentNullException("propGrid")
        Dim category As PropertyEnumerator = GetInitialProperties(propGrid)
        Dim pe As PropertyEnumerator

        ' The orientation choice appears only for sets that have one, and its radio list is made
        ' as tall as its number of values.
        If HasOrientation Then
            pe = propGrid.AppendProperty(category, 3, "Exercise Orientation", Me, "Orientation", "")
            pe.Property.Feel = propGrid.GetRegisteredFeel("radiobutton")
            pe.Property.Value.Look = New PropertyRadioButtonLook()
            pe.Property.HeightMultiplier = pe.Property.Value.GetDisplayedValues.Length
            pe.Property.Tag = PropertyTagEnumeration.ExerciseSetUpdate
            pe.Property.Comment = "Sets the exercise orientation."
        End If

        pe = propGrid.AppendProperty(category, 2, "Answer in Lowest Terms", Me, "AnswerInLowestTerms", "")
        pe.Property.Feel = propGrid.GetRegisteredFeel("checkbox")
        pe.Property.Value.Look = New PropertyCheckboxLook()
        pe.Property.Tag = PropertyTagEnumeration.ExerciseSetUpdate
        pe.Property.Comment = "Specifies whether answers are given in lowest terms."

        pe = propGrid.AppendProperty(category, 2, "Answer as Mixed Number", Me, "AnswerAsMixedNumber", "")
        pe.Property.Feel = propGrid.GetRegisteredFeel("checkbox")
        pe.Property.Value.Look = New PropertyCheckboxLook()
        pe.Property.Tag = PropertyTagEnumeration.ExerciseSetUpdate
        pe.Property.Comment = "Specifies whether improper answers are given as mixed numbers."

        ' Operand settings are appended after the shared answer options and before the final
        ' properties.
        GetOperandProperties(propGrid, category)
        GetFinalProperties(propGrid)
    End Sub

    Public Overrides Sub ExerciseSetGenerate()
        ' Generate is the only one of these entry points that replaces the groups; Update,
        ' SetupAfterOpen and Shuffle reuse them.
        GenerateNewData()
        CreateExercises()
        CreateStructure()
        MyBase.ExerciseSetGenerate()
    End Sub

    ''' <summary>The answer options and orientation change; the fractions stay.</summary>
    Public Overrides Sub ExerciseSetUpdate()
        ' Rebuilding the exercises makes them pick up the current answer options, so every
        ' solution is recalculated while the fractions stay the same.
        CreateExercises()
        CreateStructure()
        MyBase.ExerciseSetUpdate()
    End Sub

    Public Overrides Sub SetupAfterOpen(width As Integer)
        ' Groups loaded by ReadElement are turned back into exercises, which are then formatted
        ' with the current fonts before the base finishes.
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
        FractionGroups.Clear()
        ' The counter is reset so that it counts only this run's unavoidable repeats.
        DuplicateCount = 0
        For counter As Integer = 0 To NumberOfExercises - 1
            Dim group As FractionGroup = Nothing
            ' Up to 1001 draws are made per exercise. If every draw repeats an earlier group, the
            ' last one is still added and counted, and ShowDuplicates is raised afterwards.
            For attempt As Integer = 0 To 1000
                group = GenerateGroup()
                If Not IsDuplicate(group) Then Exit For
                If attempt = 1000 Then DuplicateCount += 1
            Next
            FractionGroups.Add(group)
        Next
        If DuplicateCount > 0 Then ShowDuplicates = True
    End Sub

    Private Function IsDuplicate(group As FractionGroup) As Boolean
        For Each other As FractionGroup In FractionGroups
            ' Two groups match only when both fractions' strings match in the same order, so 1/2
            ' with 1/3 and 1/3 with 1/2 count as different exercises.
            If other.Fractions(0).ToString = group.Fractions(0).ToString AndAlso other.Fractions(1).ToString = group.Fractions(1).ToString Then Return True
        Next
        Return False
    End Function

    Public Sub CreateExercises()
        Items.Clear()
        For index As Integer = 0 To FractionGroups.Count - 1
            Dim exercise As FractionExercise = CreateExercise(FractionGroups(index))
            ' The answer options must be set before CalculateSolution, which reads them.
            exercise.AnswerInLowestTerms = AnswerInLowestTerms
            exercise.AnswerAsMixedNumber = AnswerAsMixedNumber
            exercise.CalculateSolution()
            ' ExerciseIndex equals the group's position, which keeps each exercise matched to its
            ' group.
            exercise.ExerciseIndex = index
            Items.Add(exercise)
        Next
    End Sub

    Private Sub CreateStructure()
        For Each exercise As Exercise In Items
            exercise.CreateStructure(Orientation)
        Next
    End Sub

    Private Sub RefreshStructure()
        Dim baseFont As Font = Appearance.MyFont
        ' The reduced font is 70% of the base size, so 12 pt gives 8.4 pt; it is passed to every
        ' exercise as reducedFont.
        Dim smallFont As New Font(baseFont.FontFamily, CSng(baseFont.Size * 0.7), baseFont.Style)
        For Each exercise As FractionExercise In Items
            exercise.RefreshStructureFormat(baseFont, smallFont, Appearance.MyColor, Appearance.MyKeyColor)
            exercise.RefreshExerciseNumber(Numbering.MyFont, Numbering.MyColor)
        Next
        ' Answer widths are measured only after every exercise has been formatted; all exercises
        ' then get the widest one, so widths of 40, 55 and 48 give 55 to all three.
        Dim maxWidth As Integer
        For Each exercise As Exercise In Items
            maxWidth = Math.Max(maxWidth, exercise.AcquireAnswerLabelWidth())
        Next
        For Each exercise As Exercise In Items
            exercise.AnswerLineWidth = maxWidth
            exercise.SetAnswerLineOptions(Appearance.AnswerLines)
            exercise.CalculateDimensions()
        Next
        ' The reduced font is disposed here, after every exercise has been formatted and measured
        ' with it.
        smallFont.Dispose()
    End Sub

    ''' <summary>The groups move with their exercises, so a later update keeps the new order.</summary>
    Public Overrides Sub Shuffle()
        ' The groups are copied to a list in scrambled order before FractionGroups is cleared,
        ' because order(i) indexes the old contents.
        Dim order As TCollection(Of Integer) = MyMath.Utilities.GetScrambledIntegers(FractionGroups.Count)
        Dim groups As New List(Of FractionGroup)
        For i As Integer = 0 To FractionGroups.Count - 1
            groups.Add(FractionGroups(order(i)))
        Next
        FractionGroups.Clear()
        For Each group As FractionGroup In groups
            FractionGroups.Add(group)
        Next
        ' Exercises are rebuilt from the reordered groups, so ExerciseIndex follows the new order.
        CreateExercises()
        CreateStructure()
    End Sub

    Public Overrides Function WriteElement(writer As XmlWriter) As XmlWriter
        If writer Is Nothing Then Throw New ArgumentNullException("writer")
        ' Layout: general properties, then operand settings, then base data, then an Exercises
        ' element holding each exercise's XML; ReadElement reads the groups back from that last
        ' part.
        writer.WriteStartElement(ElementName, "http://www.zallalor.com")
        writer = XmlUtilities.WriteProperties(writer, Me, "General")
        writer = WriteOperands(writer)
        writer = MyBase.WriteElement(writer)
        writer.WriteStartElement("Exercises", "http://www.zallalor.com")
        For Each exercise As FractionExercise In Items
            writer = exercise.WriteXml(writer)
        Next
        writer.WriteEndElement()
        writer.WriteEndElement()
        Return writer
    End Function

    ''' <summary>
    ''' Options carry the same settings as WriteElement but no exercises.
    ''' </summary>
    Public Overrides Function WriteOptions(writer As XmlWriter) As XmlWriter
        If writer Is Nothing Then Throw New ArgumentNullException("writer")
        writer = XmlUtilities.WriteProperties(writer, Me, "General")
        writer = WriteOperands(writer)
        Return MyBase.WriteOptions(writer)
    End Function

    Public Overrides Sub ReadElement(iterator As XPathNodeIterator)
        If iterator Is Nothing Then Return
        XmlUtilities.ReadProperties(iterator, Me, "General", False)
        ReadOperands(iterator)
        MyBase.ReadElement(iterator)
        ' The groups are cleared even when the file has no Exercises element, which leaves the set
        ' with no groups.
        FractionGroups.Clear()
        Dim exercises As XPathNodeIterator = iterator.Current.SelectDescendants("Exercises", "http://www.zallalor.com", True)
        If Not exercises.MoveNext() Then Return
        exercises = exercises.Current.SelectChildren(XPathNodeType.Element)
        While exercises.MoveNext()
            ' Each exercise element's first child element starts its group's XML; exercise
            ' elements without any child element are skipped.
            Dim groupIterator As XPathNodeIterator = exercises.Current.SelectChildren(XPathNodeType.Element)
            If groupIterator.MoveNext() Then
                Dim group As New FractionGroup
                group.ReadXml(groupIterator)
                FractionGroups.Add(group)
            End If
        End While
    End Sub

    Public Overrides Sub ReadOptions(iterator As XPathNodeIterator)
        If iterator Is Nothing Then Return
        XmlUtilities.ReadProperties(iterator, Me, "General", False)
        ReadOperands(iterator)
        MyBase.ReadOptions(iterator)
    End Sub

    Public Overrides Function Clone() As Object
        ' MemberwiseClone leaves the copy sharing this set's group collection, so the copy gets a
        ' new collection of cloned groups. CloneOperands then handles the operand settings, and
        ' the base Clone finishes the copy.
        Dim copy As FractionsOperations = DirectCast(MemberwiseClone(), FractionsOperations)
        copy._fractionGroups = New TCollection(Of FractionGroup)
        For Each group As FractionGroup In FractionGroups
            copy._fractionGroups.Add(DirectCast(group.Clone, FractionGroup))
        Next
        CloneOperands(copy)
        Return Clone(copy)
    End Function

End Class
