' Builds a worksheet of lines to measure, each with a random length and a measured answer shown in
' the key. ExerciseSetGenerate runs four steps in order: GenerateNewData fills ValueSets with
' random lengths, CreateExercises wraps each value set in an exercise, CreateStructure builds each
' exercise, and the base class finishes. When a saved set is opened, SetupAfterOpen recalculates
' the solutions for the current unit, rebuilds the exercises and applies fonts and sizes.
' ValueSets and Items stay in the same index order, and Shuffle reorders both with one
' permutation. The settings appear in a property grid and are saved and loaded as XML together
' with the value sets.
Option Strict On

Imports System.ComponentModel
Imports System.Drawing
Imports System.Xml
Imports System.Xml.XPath
Imports VisualHint.SmartPropertyGrid
Imports ZallaLor.MathResourceStudio7.Components
Imports ZallaLor.MathResourceStudio7.DocData
Imports ZallaLor.MathResourceStudio7.Enumerations
Imports ZallaLor.MathResourceStudio7.Items
Imports ZallaLor.MathResourceStudio7.MyCollections
Imports ZallaLor.MathResourceStudio7.MyMath

Namespace Geometry
Public Class MeasuringLines
    Inherits ExerciseSet

#Region "Properties"

    ''' <summary>
    ''' One value set per exercise; CreateExercises builds Items from this collection in the same
    ''' order, so index i in each refers to the same line.
    ''' </summary>
    Private _valueSets As New TCollection(Of MeasuringLinesValueSet)
    Public ReadOnly Property ValueSets() As TCollection(Of MeasuringLinesValueSet)
        Get
            Return _valueSets
        End Get
    End Property

    ''' <summary>
    ''' Unit choices shown as radio buttons; the chosen string is copied into each value set before
    ''' its solution is calculated, so changing it changes every answer.
    ''' </summary>
    <Browsable(True),
    PropertyValueDisplayedAs("cm", "mm", "1", "1/2", "1/4", "1/8", "1/16", "1/32")>
    Public Property MeasureToNearest() As String = "cm"


    ''' <summary>
    ''' Length in hundredths of an inch (40 is about 1 cm); the 25 to 1300 range comes from the
    ''' validator attribute, and the setter itself does no check.
    ''' </summary>
    Private _maxLength As Integer = 700
    <Browsable(True),
    PropertyValidator(GetType(PropertyValidatorMinMax), 25, 1300)>
    Public Property MaxLength() As Integer
        Get
            Return _maxLength
        End Get
        Set(ByVal Value As Integer)
            _maxLength = Value
        End Set
    End Property

    Private _minLength As Integer = 100
    <Browsable(True),
    PropertyValidator(GetType(PropertyValidatorMinMax), 25, 1300)>
    Public Property MinLength() As Integer
        Get
            Return _minLength
        End Get
        Set(ByVal Value As Integer)
            _minLength = Value
        End Set
    End Property

#End Region

#Region "Methods"
    Public Overloads Overrides Sub GetProperties(ByVal propGrid As PropertyGrid)
        If propGrid Is Nothing Then Throw New ArgumentNullException("propGrid")

        'Get the properties from the base class
        Dim EnumPropertyGroup As PropertyEnumerator = Nothing
        Dim EnumProperty As PropertyEnumerator = Nothing

        EnumPropertyGroup = MyBase.GetInitialProperties(propGrid)

        EnumProperty = propGrid.AppendProperty(EnumPropertyGroup, 3, "Measure to Nearest", Me, "MeasureToNearest", "")
        EnumProperty.Property.Feel = propGrid.GetRegisteredFeel("radiobutton")
        EnumProperty.Property.Value.Look = New PropertyRadioButtonLook()
        ' One row per displayed choice, so the eight unit options each get their own radio button
        ' line.
        EnumProperty.Property.HeightMultiplier = EnumProperty.Property.Value.GetDisplayedValues().Length
        EnumProperty.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate
        EnumProperty.Property.Comment = "Sets the measuring task."

        EnumProperty = propGrid.AppendProperty(EnumPropertyGroup, 5, "Minimum Line Length", Me, "MinLength", "")
        EnumProperty.Property.Feel = propGrid.GetRegisteredFeel("editupdown")
        EnumProperty.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate
        EnumProperty.Property.Comment = "Sets the minimum length of the lines in 100ths of an inch (25 = 1/4 inch, 40 = 1 cm). Valid values: 25 to 1300"

        EnumProperty = propGrid.AppendProperty(EnumPropertyGroup, 5, "Maximum Line Length", Me, "MaxLength", "")
        EnumProperty.Property.Feel = propGrid.GetRegisteredFeel("editupdown")
        EnumProperty.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate
        EnumProperty.Property.Comment = "Sets the maximum length of the lines in 100ths of an inch (25 = 1/4 inch, 40 = 1 cm). Valid values: 25 to 1300"

        MyBase.GetFinalProperties(propGrid)


    End Sub

    Public Sub New()
        MyBase.New()
        ' ElementName is also the name of the XML element that WriteElement writes.
        MyBase.ElementName = "Geometry.MeasuringLines"
        MyBase.Name = "Measuring Lines"
        MyBase.Instructions.Text = "Measure the lines."
        MyBase.Title.Text = MyBase.Name
        MyBase.HasAnswerBank = True

        MyBase.Appearance.HasAnswerLines = False
        MyBase.Appearance.HasBackgroundGrid = False

    End Sub

    Public Overrides Sub ExerciseSetGenerate()
        GenerateNewData()
        CreateExercises()
        CreateStructure()
        MyBase.ExerciseSetGenerate()
    End Sub

    ''' <summary>
    ''' Value sets come from ReadElement at this point; SetSolutions must run before CreateExercises
    ''' so each exercise's fraction label is filled from the recalculated solution.
    ''' </summary>
    Public Overrides Sub SetupAfterOpen(ByVal width As Integer)
        SetSolutions()
        CreateExercises()
        CreateStructure()
        Me.RefreshStructure()
        MyBase.SetupAfterOpen(width)

    End Sub

    Public Overrides Sub Refresh()
        MyBase.Refresh()
        RefreshStructure()
    End Sub

    Public Overrides Sub ExerciseSetUpdate()
        MyBase.ExerciseSetUpdate()
    End Sub

    ''' <summary>
    ''' Random.Next excludes its upper bound, hence MyMaxLength + 1; with min 100 and max 700,
    ''' lengths fall in 100..700 inclusive.
    ''' </summary>
    Public Overrides Sub GenerateNewData()

        Dim MyValueSet As MeasuringLinesValueSet
        Dim LoopCount As Integer
        Dim MyMinLength As Integer = MinLength
        Dim MyMaxLength As Integer = MaxLength

        MyMinLength = MyMath.Utilities.CheckMinValue(MyMinLength, MyMaxLength)

        ValueSets.Clear()
        DuplicateCount = 0

        Dim LineLength As Integer

        For i As Integer = 0 To NumberOfExercises - 1
            LoopCount = 0
            ' Tries up to 1001 lengths per exercise (LoopCount 0 through 1000); a unique one exits
            ' at once, and if the attempt at LoopCount 1000 is still a duplicate it is kept and
            ' counted, after which the loop condition ends the retries.
            Do
                MyValueSet = New MeasuringLinesValueSet
                LineLength = My.Forms.FormWorkspace.MyRandom.Next(MyMinLength, MyMaxLength + 1)

                MyValueSet.MeasureToNearest = MeasureToNearest
                MyValueSet.RawLineLength = LineLength
                ' The solution is calculated before the duplicate check so the new set already
                ' carries the unit and solution it keeps once added.
                MyValueSet.CalculateSolution()

                If Not IsDuplicate(MyValueSet) Then
                    ValueSets.Add(MyValueSet)
                    Exit Do
                Else
                    If LoopCount = 1000 Then
                        ValueSets.Add(MyValueSet)
                        DuplicateCount += 1
                    End If
                End If

                LoopCount += 1
            Loop While LoopCount <= 1000
        Next

        ' Only sets the flag to True; a clean run does not reset it to False.
        If DuplicateCount > 0 Then ShowDuplicates = True
    End Sub

    ''' <summary>
    ''' Linear scan that compares LineLength with every set already added, so generating n lines
    ''' costs on the order of n squared comparisons.
    ''' </summary>
    Private Function IsDuplicate(ByVal valueSet As MeasuringLinesValueSet) As Boolean

        For i As Integer = 0 To ValueSets.Count - 1
            If ValueSets(i).LineLength = valueSet.LineLength Then Return True
        Next

        Return False

    End Function

    ''' <summary>
    ''' Recalculates each loaded solution with the current MeasureToNearest so the key matches the
    ''' present unit setting.
    ''' </summary>
    Private Sub SetSolutions()
        For Each valueSet As MeasuringLinesValueSet In ValueSets
            valueSet.MeasureToNearest = MeasureToNearest
            valueSet.CalculateSolution()
        Next
    End Sub

    ''' <summary>
    ''' ExerciseIndex equals the exercise's position, and EditItem later uses it to find the answer
    ''' bank entry to replace.
    ''' </summary>
    Public Sub CreateExercises()
        Dim Index As Integer = 0
        Me.Items.Clear()

        For A As Integer = 0 To ValueSets.Count - 1
            Dim MyExercise As New MeasuringLinesExercise(ValueSets(A))
            MyExercise.ExerciseIndex = Index
            Me.Items.Add(MyExercise)
            Index += 1
        Next
    End Sub

    Public Sub CreateStructure()
        For Each MyExercise As Exercise In Me.Items
            MyExercise.CreateStructure()
        Next
    End Sub

    Public Sub RefreshStructure()
        Dim MyFont As System.Drawing.Font = Appearance.MyFont
        ' Second font at 70% of the size (12 pt gives 8.4 pt), passed to the fraction labels; it
        ' is created on each call and disposed after the loop.
        Dim MyReducedFont As New System.Drawing.Font(MyFont.FontFamily, CType(MyFont.Size * 0.7, Single), MyFont.Style)

        ' The loop casts every item to MeasuringLinesExercise, so any other item type in Items
        ' raises an InvalidCastException.
        For Each MyExercise As MeasuringLinesExercise In Me.Items
            MyExercise.RefreshStructureFormat(MyFont, MyReducedFont, Appearance.MyColor, Appearance.MyKeyColor)
            MyExercise.RefreshExerciseNumber(Numbering.MyFont, Numbering.MyColor)
            MyExercise.CalculateDimensions()
        Next

        MyReducedFont.Dispose()
    End Sub

    Public Overrides Sub Shuffle()
        Dim shuffledItems As New TCollection(Of MeasuringLinesValueSet)
        Dim shuffledExercises As New ItemCollection

        ' A single scrambled index list drives both collections, which keeps ValueSets(i) paired
        ' with Items(i) after the shuffle.
        Dim ScrambledIntegers As TCollection(Of Integer) = _
            MyMath.Utilities.GetScrambledIntegers(ValueSets.Count)

        For i As Integer = 0 To ValueSets.Count - 1
            shuffledItems.Add(ValueSets.Item(ScrambledIntegers.Item(i)))
            shuffledExercises.Add(CType(Items.Item(ScrambledIntegers.Item(i)), Exercise))
        Next

        ValueSets.Clear()
        Items.Clear()

        For Each newVS As MeasuringLinesValueSet In shuffledItems
            ValueSets.Add(newVS)
        Next

        For Each newEx As Exercise In shuffledExercises
            Items.Add(newEx)
        Next

    End Sub

    ''' <summary>
    ''' Layout is the element, then the General properties, then the base content, then a ValueSets
    ''' child with one element per set; ReadElement expects this same layout.
    ''' </summary>
    Public Overrides Function WriteElement(ByVal writer As XmlWriter) As XmlWriter
        If writer Is Nothing Then Throw New ArgumentNullException("writer")
        writer.WriteStartElement(ElementName, "http://www.zallalor.com")
        writer = XmlUtilities.WriteProperties(writer, Me, "General")
        writer = MyBase.WriteElement(writer)

        'Write the data set
        writer.WriteStartElement("ValueSets", "http://www.zallalor.com")
        For Each MyValueSet As MeasuringLinesValueSet In ValueSets
            writer = MyValueSet.WriteXml(writer)
        Next
        writer.WriteEndElement()

        writer.WriteEndElement()

        Return writer
    End Function

    Public Overrides Function WriteOptions(ByVal writer As XmlWriter) As XmlWriter
        If writer Is Nothing Then Throw New ArgumentNullException("writer")
        writer = XmlUtilities.WriteProperties(writer, Me, "General")
        writer = MyBase.WriteOptions(writer)
        Return writer
    End Function

    Public Overrides Sub ReadElement(ByVal iterator As XPathNodeIterator)
        If iterator Is Nothing Then Return

        'Read properties
        XmlUtilities.ReadProperties(iterator, Me, "General", False)

        MyBase.ReadElement(iterator)

        'Reads the data set
        Dim MyIterator As XPathNodeIterator = iterator.Current.SelectDescendants("ValueSets", "http://www.zallalor.com", True)
        MyIterator.MoveNext()
        MyIterator = MyIterator.Current.SelectChildren(XPathNodeType.Element)
        If MyIterator.Count > 0 Then
            While MyIterator.MoveNext()
                Dim MyValueSet As New MeasuringLinesValueSet
                Dim ChildIterator As XPathNodeIterator = MyIterator.Current.SelectChildren(XPathNodeType.Element)
                MyValueSet.ReadXml(ChildIterator)
                ' Sets are appended without clearing ValueSets first.
                ValueSets.Add(MyValueSet)
            End While
        End If

    End Sub

    Public Overrides Sub ReadOptions(ByVal iterator As XPathNodeIterator)
        If iterator Is Nothing Then Return

        XmlUtilities.ReadProperties(iterator, Me, "General", False)
        MyBase.ReadOptions(iterator)

    End Sub

    ''' <summary>
    ''' Returns False for non-exercises, other exercise types or a cancelled edit; a confirmed edit
    ''' replaces the answer bank entry at the exercise's index with the new solution text.
    ''' </summary>
    Public Overrides Function EditItem(ByVal item As Item) As Boolean

        If item Is Nothing Then Return False
        If item.ItemType <> ItemTypeEnumeration.Exercise Then Return False
        Dim MyExercise As MeasuringLinesExercise = TryCast(item, MeasuringLinesExercise)
        If MyExercise Is Nothing Then Return False

        If MyExercise.Edit() Then
            AnswerBank.ChangeAnswerBank(MyExercise.ExerciseIndex, MyExercise.AcquireStringSolution())
            Return True
        End If

        Return False

    End Function

    Public Overrides Function Clone() As Object
        Dim MyLines As MeasuringLines = CType(MemberwiseClone(), MeasuringLines)
        ' MemberwiseClone shares the collection reference, so ValueSets is cloned to give the copy
        ' its own list before the base class clones the rest.
        MyLines._valueSets = CType(ValueSets.Clone(), TCollection(Of MeasuringLinesValueSet))
        MyLines = CType(MyBase.Clone(MyLines), MeasuringLines)
        Return MyLines
    End Function

#End Region

End Class
End Namespace
