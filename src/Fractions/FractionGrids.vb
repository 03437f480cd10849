' Builds and maintains a worksheet of fraction grid exercises, each showing one random fraction to
' identify or to shade, depending on Task. Generation draws fractions from the Denominators list
' in GenerateNewData, wraps each in a value set, stamps the current task on every value set, then
' builds one exercise per value set and its structure. An update repeats only the last three
' steps, so the same fractions are kept. ValueSets and Items are kept parallel by index, which
' Shuffle and EditItem depend on. Saved files store the value sets, and SetupAfterOpen rebuilds
' the exercises from them.
Imports ZallaLor.MathResourceStudio7.Enumerations
Imports ZallaLor.MathResourceStudio7.DocData
Imports ZallaLor.MathResourceStudio7.Items
Imports ZallaLor.MathResourceStudio7.MyCollections
Imports System.ComponentModel
Imports System.Drawing.Design
Imports System.Xml
Imports System.Xml.XPath
Imports ZallaLor.MathResourceStudio7.MyMath
Imports VisualHint.SmartPropertyGrid
Imports ZallaLor.MathResourceStudio7.Properties

Namespace Fractions
Public Class FractionGrids
    Inherits ExerciseSet

#Region " Declarations "

    ''' <summary>
    ''' Fractions produced by the last GenerateNewData call; they are the only source
    ''' CreateValueSets reads.
    ''' </summary>
    Private myFractions As New TCollection(Of Fraction)
    ''' <summary>
    ''' One value set per exercise, in the same order as Items. This is the part that WriteElement
    ''' saves and ReadElement restores.
    ''' </summary>
    Private _valueSets As New TCollection(Of FractionGridsValueSet)
    Private _task As FractionGridsTaskEnumeration = FractionGridsTaskEnumeration.IdentifyFraction
    ''' <summary>
    ''' Denominator choices kept as text and handed to GetRandomIntegerArray when fractions are
    ''' drawn.
    ''' </summary>
    Private _denominators As String = "100"
    Private _lowestTerms As Boolean = True
    Private _shadingColor As Color = Color.Silver

#End Region

#Region " Properties "

    Public ReadOnly Property ValueSets() As TCollection(Of FractionGridsValueSet)
        Get
            Return _valueSets
        End Get
    End Property

    <Browsable(True),
     PropertyValueDisplayedAs("Identify Fraction", "Shade Fraction")>
    Public Property Task() As FractionGridsTaskEnumeration
        Get
            Return _task
        End Get
        Set(ByVal value As FractionGridsTaskEnumeration)
            _task = value
        End Set
    End Property

    <Browsable(True),
     TypeConverter(GetType(Properties.TypeConverters.ConverterGeneric)),
     Editor(GetType(Properties.Editors.EditorDenominatorsHundredths), GetType(UITypeEditor))>
    Public Property Denominators() As String
        Get
            Return _denominators
        End Get
        Set(ByVal value As String)
            _denominators = value
        End Set
    End Property

    <Browsable(True),
     PropertyValueDisplayedAs("", "")>
    Public Property LowestTerms() As Boolean
        Get
            Return _lowestTerms
        End Get
        Set(ByVal value As Boolean)
            _lowestTerms = value
        End Set
    End Property

    <Browsable(True),
     Editor(GetType(Editors.EditorColor), GetType(UITypeEditor)),
     ForceEditor()>
    Public Property ShadingColor() As Color
        Get
            Return _shadingColor
        End Get
        Set(ByVal value As Color)
            _shadingColor = value
        End Set
    End Property

#End Region

#Region " Public Methods, Functions, and Subroutines "

    ''' <summary>
    ''' Adds this set's own options between the shared opening and closing groups. Each option's Tag
    ''' names the rebuild it needs: Task only re-runs the update step, Denominators and Lowest Terms
    ''' draw new fractions, and Shading Color only reformats.
    ''' </summary>
    Public Overrides Sub GetProperties(ByVal propGrid As PropertyGrid)

        If propGrid Is Nothing Then Throw New ArgumentNullException("propGrid")

        Dim categoryEnum As PropertyEnumerator = Nothing
        Dim propEnum As PropertyEnumerator = Nothing

        ' General
        categoryEnum = GetInitialProperties(propGrid)

        ' Task
        propEnum = propGrid.AppendProperty(categoryEnum, 3, "Task", Me, "Task", "")
        propEnum.Property.Feel = propGrid.GetRegisteredFeel("radiobutton")
        propEnum.Property.Value.Look = New PropertyRadioButtonLook
        ' Sizes the row to hold one radio button per displayed value, so the two task choices give
        ' a multiplier of 2.
        propEnum.Property.HeightMultiplier = propEnum.Property.Value.GetDisplayedValues().Length
        propEnum.Property.Tag = PropertyTagEnumeration.ExerciseSetUpdate

        ' Denominators
        propEnum = propGrid.AppendProperty(categoryEnum, 1, "Denominators", Me, "Denominators", "")
        propEnum.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate
        propEnum.Property.Comment = "Sets the possible denominator values."

        ' Lowest Terms
        propEnum = propGrid.AppendProperty(categoryEnum, 2, "Lowest Terms", Me, "LowestTerms", "")
        propEnum.Property.Feel = propGrid.GetRegisteredFeel("checkbox")
        propEnum.Property.Value.Look = New PropertyCheckboxLook
        propEnum.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate
        propEnum.Property.Comment = "Specifies whether fractions are in lowest terms."

        ' Shading Color
        propEnum = propGrid.AppendProperty(categoryEnum, 1, "Shading Color", Me, "ShadingColor", "")
        propEnum.Property.Tag = PropertyTagEnumeration.Refresh
        propEnum.Property.Comment = "The color used to shade the fractional parts. Press the ellipsis button to display the color selection dialog."

        ' Following properties common to all exercise sets
        GetFinalProperties(propGrid)

    End Sub

    ''' <summary>
    ''' Sets the defaults for a new set. Title takes the Name assigned just before it, and
    ''' HasAnswerBank turns on the answer bank that EditItem later updates.
    ''' </summary>
    Public Sub New()
        ElementName = "Fractions.FractionGrids"
        Name = "Fraction Identification - Grids"
        Instructions.Text = "Color the fraction."
        Title.Text = Name
        Appearance.HasBackgroundGrid = False
        HasAnswerBank = True
    End Sub

    ''' <summary>
    ''' Runs the full rebuild with new fractions. The order matters because each step reads the
    ''' collection the previous one filled: myFractions, then ValueSets, then Items.
    ''' </summary>
    Public Overrides Sub ExerciseSetGenerate()
        GenerateNewData()
        CreateValueSets()
        UpdateValueSets()
        CreateExercises()
        CreateStructure()
        MyBase.ExerciseSetGenerate()
    End Sub

    ''' <summary>
    ''' Rebuilds the exercises from the existing value sets, so a Task change keeps the same
    ''' fractions.
    ''' </summary>
    Public Overrides Sub ExerciseSetUpdate()
        UpdateValueSets()
        CreateExercises()
        CreateStructure()
        MyBase.ExerciseSetUpdate()
    End Sub

    ''' <summary>
    ''' After a file is read, ValueSets holds the saved fractions, so Items are rebuilt from them
    ''' and formatted before the base class finishes.
    ''' </summary>
    Public Overrides Sub SetupAfterOpen(width As Integer)
        UpdateValueSets()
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
        Dim myDen As Integer
        Dim myNum As Integer
        Dim fraction As Fraction

        ' Builds the pool of denominators from the Denominators text; each attempt below picks one
        ' entry from it at random.
        Dim arrDen() As Integer = MyMath.Utilities.GetRandomIntegerArray(Denominators, 200)
        myFractions.Clear()
        DuplicateCount = 0

        Dim isDuplicate As Boolean
        ' Each exercise gets up to 101 attempts (j = 0 to 100) to find a fraction not already in
        ' the list. A unique fraction is added at once, while the one from the final attempt is
        ' added even if duplicated and counted in DuplicateCount.
        For i As Integer = 0 To NumberOfExercises - 1
            For j As Integer = 0 To 100
                ' do this 100 times in case problems are duplicated
                myDen = arrDen(Utilities.GetRandomCounter200)
                ' The numerator is drawn with a lower bound of 1, so no fraction starts at zero.
                myNum = FormWorkspace.MyRandom.Next(1, myDen)
                fraction = New Fraction(myNum, myDen, 0)
                If LowestTerms Then fraction.ToLowestTerms()
                ' The check runs after the optional reduction, so it compares the fraction in the
                ' form it will take. For i = 0 the loop is skipped and isDuplicate is still False, so the
                ' first fraction is always added.
                For M As Integer = 0 To i - 1
                    If fraction = myFractions(M) Then
                        isDuplicate = True
                        Exit For
                    Else
                        isDuplicate = False
                    End If
                Next M
                If isDuplicate = False Then
                    myFractions.Add(fraction)
                    Exit For
                ElseIf j = 100 Then
                    myFractions.Add(fraction)
                    DuplicateCount += 1
                End If
            Next j
        Next i

        ' Only ever switches ShowDuplicates on; this method never turns it off.
        If DuplicateCount > 0 Then ShowDuplicates = True

    End Sub

    ''' <summary>
    ''' Replaces every value set with a fresh one per generated fraction, in the same order as
    ''' myFractions.
    ''' </summary>
    Private Sub CreateValueSets()

        Dim valueSet As FractionGridsValueSet

        ValueSets.Clear()
        For Each fraction As Fraction In myFractions
            valueSet = New FractionGridsValueSet()
            valueSet.Fraction = fraction
            ValueSets.Add(valueSet)
        Next fraction

    End Sub

    ''' <summary>
    ''' Copies the current Task, as an integer, into every value set, which is how a task change
    ''' reaches existing exercises.
    ''' </summary>
    Private Sub UpdateValueSets()

        For Each valueSet As FractionGridsValueSet In ValueSets
            valueSet.Task = CInt(Task)
        Next valueSet

    End Sub

    ''' <summary>
    ''' Creates one exercise per value set. ExerciseIndex records its position, which EditItem uses
    ''' to find the matching answer bank entry.
    ''' </summary>
    Public Sub CreateExercises()

        Dim i As Integer
        Dim exercise As FractionGridsExercise

        Items.Clear()
        For i = 0 To ValueSets.Count - 1
            exercise = New FractionGridsExercise(ValueSets(i))
            exercise.ExerciseIndex = i
            Items.Add(exercise)
        Next i

    End Sub

    Private Sub CreateStructure()

        Dim exercise As Exercise
        For Each item As Item In Items
            ' CType throws InvalidCastException if any item is not an Exercise.
            exercise = CType(item, Exercise)
            exercise.CreateStructure()
        Next item

    End Sub

    ''' <summary>
    ''' Applies fonts, colours and numbering to every exercise, then sizes them. The small font is
    ''' 70% of the appearance font (12 pt gives 8.4 pt), is created on each call and is disposed
    ''' once all exercises have used it.
    ''' </summary>
    Private Sub RefreshStructure()

        Dim exercise As FractionGridsExercise
        Dim font As Drawing.Font = Appearance.MyFont
        Dim smallSize As Single = font.Size * 0.7
        Dim smallFont As New Drawing.Font(font.FontFamily, smallSize, font.Style)

        For Each item As Item In Items
            exercise = CType(item, FractionGridsExercise)
            exercise.RefreshStructureFormat(font, smallFont, Appearance.MyColor, Appearance.MyKeyColor, ShadingColor)
            exercise.RefreshExerciseNumber(Numbering.MyFont, Numbering.MyColor)
        Next item

        ' Dimensions are calculated in a separate pass so every exercise already has the shared
        ' answer line width when it is measured.
        SetAnswerLines()
        For Each item As Item In Items
            exercise = CType(item, FractionGridsExercise)
            exercise.CalculateDimensions()
        Next item

        smallFont.Dispose()

    End Sub

    ''' <summary>
    ''' Gives every answer line the width of the widest answer label so the lines align. For
    ''' example, label widths of 40, 55 and 30 give all three a width of 55. The maximum starts at
    ''' 0, so with no items nothing changes.
    ''' </summary>
    Private Sub SetAnswerLines()

        Dim exercise As Exercise
        Dim maxSize, size As Integer

        For Each item As Item In Items
            exercise = CType(item, Exercise)
            size = exercise.AcquireAnswerLabelWidth
            If size > maxSize Then maxSize = size
        Next item

        For Each item As Item In Items
            exercise = CType(item, Exercise)
            exercise.AnswerLineWidth = maxSize
            exercise.SetAnswerLineOptions(Appearance.AnswerLines)
        Next item

    End Sub

    ''' <summary>
    ''' Applies one random permutation to both ValueSets and Items, so entry i in each still belongs
    ''' to the same exercise. The copies are built first because the originals are cleared before
    ''' they are refilled.
    ''' </summary>
    Public Overrides Sub Shuffle()

        Dim shuffledExercises As New TCollection(Of FractionGridsValueSet)
        Dim shuffledItems As New ItemCollection
        Dim scrambledList As TCollection(Of Integer) = Utilities.GetScrambledIntegers(ValueSets.Count)
        Dim i As Integer

        For i = 0 To ValueSets.Count - 1
            shuffledExercises.Add(ValueSets(scrambledList(i)))
            shuffledItems.Add(Items(scrambledList(i)))
        Next i

        ValueSets.Clear()
        Items.Clear()

        For Each valueSet As FractionGridsValueSet In shuffledExercises
            ValueSets.Add(valueSet)
        Next valueSet

        For Each item As Item In shuffledItems
            Items.Add(item)
        Next item

    End Sub

    ''' <summary>
    ''' Writes an element named after ElementName that holds the General properties, the base
    ''' content, and a ValueSets element with one child per value set. ReadElement expects this
    ''' layout.
    ''' </summary>
    Public Overrides Function WriteElement(writer As XmlWriter) As XmlWriter

        If writer Is Nothing Then Throw New ArgumentNullException("writer")

        writer.WriteStartElement(Me.ElementName, "http://www.zallalor.com")
        writer = XmlUtilities.WriteProperties(writer, Me, "General")
        writer = MyBase.WriteElement(writer)
        writer.WriteStartElement("ValueSets", "http://www.zallalor.com")
        For Each valueSet As FractionGridsValueSet In ValueSets
            writer = valueSet.WriteXml(writer)
        Next valueSet
        writer.WriteEndElement()
        writer.WriteEndElement()

        Return writer

    End Function

    ''' <summary>
    ''' Saves only the settings, without the value sets, so loading options does not bring in the
    ''' generated fractions.
    ''' </summary>
    Public Overrides Function WriteOptions(writer As XmlWriter) As XmlWriter

        If writer Is Nothing Then Throw New ArgumentNullException("writer")

        writer = XmlUtilities.WriteProperties(writer, Me, "General")
        writer = MyBase.WriteOptions(writer)

        Return writer

    End Function


    ''' <summary>
    ''' Reads the settings, then the first ValueSets element, passing the child elements of each
    ''' entry to a new value set. Value sets are appended to the collection and Items are not built
    ''' here; SetupAfterOpen does that.
    ''' </summary>
    Public Overrides Sub ReadElement(iterator As XPathNodeIterator)

        If iterator Is Nothing Then Return

        ' Exercise Set Properties
        XmlUtilities.ReadProperties(iterator, Me, "General", False)
        MyBase.ReadElement(iterator)

        ' Answer Set
        Dim childIterator As XPathNodeIterator = iterator.Current.SelectDescendants("ValueSets", "http://www.zallalor.com", True)

        childIterator.MoveNext()
        childIterator = childIterator.Current.SelectChildren(XPathNodeType.Element)

        If childIterator.Count > 0 Then
            Dim nodeIterator As XPathNodeIterator
            Dim valueSet As FractionGridsValueSet
            While childIterator.MoveNext

                valueSet = New FractionGridsValueSet
                nodeIterator = childIterator.Current.SelectChildren(XPathNodeType.Element)
                valueSet.ReadXml(nodeIterator)
                ValueSets.Add(valueSet)

            End While
        End If
    End Sub

    Public Overrides Sub ReadOptions(iterator As XPathNodeIterator)

        If iterator Is Nothing Then Return

        ' Exercise Set Properties
        XmlUtilities.ReadProperties(iterator, Me, "General", False)
        MyBase.ReadOptions(iterator)

    End Sub

    ''' <summary>
    ''' Only exercise items of this set's type can be edited. The answer bank entry at the
    ''' exercise's index is replaced only when Edit reports success, and False leaves the answer
    ''' bank unchanged.
    ''' </summary>
    Public Overrides Function EditItem(item As Item) As Boolean

        If item Is Nothing Then Return False
        If item.ItemType <> ItemTypeEnumeration.Exercise Then Return False
        Dim fractionCloudsItem As FractionGridsExercise = TryCast(item, FractionGridsExercise)
        If fractionCloudsItem Is Nothing Then Return False

        If Not fractionCloudsItem.Edit() Then Return False
        AnswerBank.ChangeAnswerBank(fractionCloudsItem.ExerciseIndex, fractionCloudsItem.AcquireStringSolution)
        Return True

    End Function

    Public Overrides Function Clone() As Object

        ' MemberwiseClone copies field references, so the clone is given its own copy of the value
        ' set collection. Other reference fields, such as myFractions, still point to the same
        ' objects as the original.
        Dim newFractionGrids As FractionGrids = CType(MemberwiseClone(), FractionGrids)
        newFractionGrids._valueSets = CType(ValueSets.Clone, TCollection(Of FractionGridsValueSet))
        newFractionGrids = CType(MyBase.Clone(newFractionGrids), FractionGrids)
        Return newFractionGrids

    End Function

#End Region

End Class
End Namespace
