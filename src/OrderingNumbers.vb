Imports System.ComponentModel
Imports System.Xml
Imports System.Xml.XPath

Imports ZallaLor.MathResourceStudio7.DocData
Imports ZallaLor.MathResourceStudio7.Enumerations
Imports ZallaLor.MathResourceStudio7.Items
Imports ZallaLor.MathResourceStudio7.MyCollections
Imports ZallaLor.MathResourceStudio7.MyMath
Imports VisualHint.SmartPropertyGrid


''' <summary>
''' Generates ordering exercises. Each value set holds a list of random numbers that the learner
''' writes in the chosen order. _valueSets is what gets written to XML. Items holds one
''' OrderingNumbersExercise per value set and is rebuilt from _valueSets, so the two lists keep the
''' same length and order.
''' </summary>
Public Class OrderingNumbers
    Inherits ExerciseSet

#Region "PROPERTIES"
    ''' <summary>
    ''' The grid validator limits both range ends to 0..999,999. With DecimalPlaces at most 3,
    ''' GenerateNewData's largest scaled bound is 999,999 × 1,000 = 999,999,000, which still fits in
    ''' an Integer.
    ''' </summary>
    <PropertyValidator(GetType(PropertyValidatorMinMax), 0, 999999), Browsable(True)> _
    Public Property RangeHigh() As Integer = 100

    <PropertyValidator(GetType(PropertyValidatorMinMax), 0, 999999), Browsable(True)> _
    Public Property RangeLow() As Integer = 1

    <PropertyValidator(GetType(PropertyValidatorMinMax), 2, 8), Browsable(True)> _
    Public Property NumbersPerExercise() As Integer = 5

    <PropertyValidator(GetType(PropertyValidatorMinMax), 0, 3), Browsable(True)> _
    Public Property DecimalPlaces() As Integer = 0

    ''' <summary>
    ''' PropertyValueDisplayedAs supplies the two labels the grid shows for the enumeration values.
    ''' </summary>
    <PropertyValueDisplayedAs("Greatest to Least", "Least to Greatest"), Browsable(True)> _
    Public Property Order() As OrderingNumbersOrderEnumeration = OrderingNumbersOrderEnumeration.LeastToGreatest
#End Region

    ''' <summary>
    ''' Adds the five options in display order 1 to 5 under the group returned by
    ''' GetInitialProperties, then GetFinalProperties appends the rest. Order is the only one tagged
    ''' ExerciseSetUpdate; the other four are tagged ExerciseSetGenerate.
    ''' </summary>
    Public Overrides Sub GetProperties(ByVal propGrid As PropertyGrid)
        If propGrid Is Nothing Then Throw New ArgumentNullException("propGrid")

        Dim parentEnum As PropertyEnumerator = GetInitialProperties(propGrid)
        Dim propEnum As PropertyEnumerator

        propEnum = propGrid.AppendProperty(parentEnum, 1, "Range High", Me, "RangeHigh", "")
        propEnum.Property.Comment = "Sets the high end of the value range. Valid values: 0 to 999,999"
        propEnum.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate

        propEnum = propGrid.AppendProperty(parentEnum, 2, "Range Low", Me, "RangeLow", "")
        propEnum.Property.Comment = "Sets the low end of the value range. Valid values: 0 to 999,999"
        propEnum.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate

        propEnum = propGrid.AppendProperty(parentEnum, 3, "Numbers per Exercise", Me, "NumbersPerExercise", "")
        propEnum.Property.Comment = "Sets how many numbers each exercise orders. Valid values: 2 to 8"
        propEnum.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate

        propEnum = propGrid.AppendProperty(parentEnum, 4, "Decimal Places", Me, "DecimalPlaces", "")
        propEnum.Property.Comment = "Sets the number of decimal places of the numbers. Valid values: 0 to 3"
        propEnum.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate

        propEnum = propGrid.AppendProperty(parentEnum, 5, "Order", Me, "Order", "")
        propEnum.Property.Feel = propGrid.GetRegisteredFeel("radiobutton")
        propEnum.Property.Value.Look = New PropertyRadioButtonLook
        ' The row height is multiplied by the number of displayed values (two here) so each radio
        ' button gets its own line.
        propEnum.Property.HeightMultiplier = propEnum.Property.Value.GetDisplayedValues.Length
        propEnum.Property.Comment = "Sets whether the numbers are ordered from greatest to least or from least to greatest."
        propEnum.Property.Tag = PropertyTagEnumeration.ExerciseSetUpdate

        GetFinalProperties(propGrid)
    End Sub

#Region "COLLECTIONS"
    Private _valueSets As New TCollection(Of OrderingNumbersValueSet)

    Public ReadOnly Property ValueSets As TCollection(Of OrderingNumbersValueSet)
        Get
            Return _valueSets
        End Get
    End Property
#End Region

#Region "CONSTRUCTOR"
    Public Sub New()
        ' ElementName is the XML element that WriteElement opens for this set.
        ElementName = "OrderingNumbers"
        Name = "Ordering Numbers"
        Instructions.Text = "Write the numbers in order."
        Title.Text = Name
        HasAnswerBank = False
        NumberOfExercises = 10
    End Sub
#End Region

#Region "EXERCISE SET GENERATE"
    ''' <summary>
    ''' Draws new numbers first, then builds solutions, exercises and layout, each step reading what
    ''' the one before produced. The base call runs last.
    ''' </summary>
    Public Overrides Sub ExerciseSetGenerate()
        GenerateNewData()
        SetSolutions()
        CreateExercises()
        CreateStructure()

        MyBase.ExerciseSetGenerate()
    End Sub

    ''' <summary>
    ''' Runs after ReadElement has filled _valueSets, so solutions and exercises are rebuilt from
    ''' the stored numbers instead of new draws. RefreshStructure applies fonts and label widths
    ''' before the base setup receives width.
    ''' </summary>
    Public Overrides Sub SetupAfterOpen(ByVal width As Integer)
        SetSolutions()
        CreateExercises()
        CreateStructure()
        RefreshStructure()

        MyBase.SetupAfterOpen(width)
    End Sub

    Public Overrides Sub Refresh()
        Call MyBase.Refresh()

        RefreshStructure()
    End Sub

    ''' <summary>
    ''' Reuses the existing value sets, so a change such as Order alters the answers without drawing
    ''' new numbers.
    ''' </summary>
    Public Overrides Sub ExerciseSetUpdate()
        SetSolutions()
        CreateExercises()
        CreateStructure()
        MyBase.ExerciseSetUpdate()
    End Sub

    ''' <summary>
    ''' Copies the set-wide Order into every value set before it calculates its solution, so all
    ''' exercises follow the current setting.
    ''' </summary>
    Private Sub SetSolutions()
        For Each valueSet As OrderingNumbersValueSet In _valueSets
            valueSet.Order = Me.Order
            valueSet.CalculateSolution()
        Next valueSet
    End Sub
#End Region

#Region "GENERATE NEW DATA"
    ''' <summary>
    ''' Builds NumberOfExercises value sets. Each number is a random integer scaled by
    ''' 10^DecimalPlaces and then divided back. With DecimalPlaces 2 and range 1 to 100, scale is
    ''' 100, the draw runs from 100 up to about 10,000, and a draw of 4217 becomes 42.17.
    ''' </summary>
    Public Overrides Sub GenerateNewData()
        Dim lowValue As Integer = MyMath.Utilities.CheckMinValue(Me.RangeLow, Me.RangeHigh)
        ' highValue is the larger end, whichever field holds it.
        Dim highValue As Integer = Math.Max(Me.RangeLow, Me.RangeHigh)
        Dim scale As Integer = CInt(10 ^ DecimalPlaces)
        Dim numbers As TCollection(Of Decimal)
        Dim valueSet As OrderingNumbersValueSet

        _valueSets.Clear()
        DuplicateCount = 0

        For index As Integer = 0 To NumberOfExercises - 1
            ' Makes up to 1001 tries per exercise to get a value set unlike those already
            ' accepted. On the last try the set is kept anyway and counted in DuplicateCount.
            For count As Integer = 0 To 1000
                numbers = New TCollection(Of Decimal)
                ' Numbers within one exercise differ whenever the range allows it.
                For attempt As Integer = 0 To 100
                    If numbers.Count = NumbersPerExercise Then Exit For
                    Dim number As Decimal = CDec(Utilities.GetRandomInteger(lowValue * scale, highValue * scale + 1)) / scale
                    ' Attempt 100 accepts a repeat, so narrow ranges still finish. For example,
                    ' range 1 to 3 with whole numbers and five per exercise soon gives 1, 2 and 3,
                    ' then takes one repeat at attempt 100.
                    If Not numbers.Contains(number) OrElse attempt = 100 Then numbers.Add(number)
                Next
                ' Fills any places still empty with no check for repeats; in the example above,
                ' the fifth number comes from here.
                Do While numbers.Count < NumbersPerExercise
                    numbers.Add(CDec(Utilities.GetRandomInteger(lowValue * scale, highValue * scale + 1)) / scale)
                Loop

                valueSet = New OrderingNumbersValueSet
                valueSet.DecimalPlaces = DecimalPlaces
                valueSet.Order = Order
                ' Copy loads the drawn numbers into the value set. IsDuplicate then compares them
                ' with each stored set through IsEqual.
                valueSet.Copy(numbers)

                If Not IsDuplicate(valueSet) Then
                    _valueSets.Add(valueSet)
                    Exit For
                ElseIf count = 1000 Then
                    _valueSets.Add(valueSet)
                    DuplicateCount += 1
                End If
            Next
        Next

        ' ShowDuplicates is set only when at least one exercise had to keep a duplicate.
        If DuplicateCount > 0 Then
            ShowDuplicates = True
        End If
    End Sub

    ''' <summary>
    ''' Scans the sets already accepted in this run. The first set of a run never matches, because
    ''' GenerateNewData cleared the list.
    ''' </summary>
    Private Function IsDuplicate(ByVal valueSet As OrderingNumbersValueSet) As Boolean
        For Each existing As OrderingNumbersValueSet In _valueSets
            If existing.IsEqual(valueSet.Numbers) Then Return True
        Next
        Return False
    End Function
#End Region

#Region "CREATE EXERCISES/STRUCTURE"
    ''' <summary>
    ''' Creates one exercise per value set, with ExerciseIndex equal to its position; Shuffle later
    ''' renumbers these.
    ''' </summary>
    Public Sub CreateExercises()
        Items.Clear()

        Dim newExercise As OrderingNumbersExercise
        For index As Integer = 0 To _valueSets.Count - 1
            newExercise = New OrderingNumbersExercise(_valueSets(index))
            newExercise.ExerciseIndex = index
            Items.Add(newExercise)
        Next
    End Sub

    ''' <summary>
    ''' Lays out every item using the set's Orientation. It runs after CreateExercises and before
    ''' RefreshStructure.
    ''' </summary>
    Public Sub CreateStructure()
        For Each currentExercise As Exercise In Items
            currentExercise.CreateStructure(Orientation)
        Next
    End Sub
#End Region

#Region "REFRESH STRUCTURE"
    Public Sub RefreshStructure()
        Dim maxLabelWidth As Integer

        ' This first pass applies fonts and colours and then measures. Label widths are only known
        ' after formatting, so the widest is found before any width is set.
        For Each currentExercise As OrderingNumbersExercise In Items
            currentExercise.RefreshStructureFormat(Appearance.MyFont, Appearance.MyColor, Appearance.MyKeyColor)
            currentExercise.RefreshExerciseNumber(Numbering.MyFont, Numbering.MyColor)
            maxLabelWidth = Math.Max(maxLabelWidth, currentExercise.GetMaxLabelWidth())
        Next

        ' Every label of the set takes the widest key label's width, so the columns line up.
        For Each currentExercise As OrderingNumbersExercise In Items
            currentExercise.SetMaxLabelWidth(maxLabelWidth)
            currentExercise.CalculateDimensions()
            currentExercise.SetAnswerLineOptions(Appearance.AnswerLines)
        Next
    End Sub
#End Region

#Region "SHUFFLE"
    ''' <summary>
    ''' Both lists are rearranged by the same permutation, so exercise i still wraps value set i.
    ''' With scrambled integers 2, 0, 1, the new first entry is the old third in both lists. This
    ''' relies on Items and _valueSets having equal counts, as CreateExercises leaves them.
    ''' </summary>
    Public Overrides Sub Shuffle()
        Dim valueSets As New TCollection(Of OrderingNumbersValueSet)
        Dim exercises As New ItemCollection
        Dim scrambledIntegers As TCollection(Of Integer) = Utilities.GetScrambledIntegers(_valueSets.Count)

        For index As Integer = 0 To _valueSets.Count - 1
            valueSets.Add(_valueSets(scrambledIntegers(index)))
            exercises.Add(Items(scrambledIntegers(index)))
        Next

        _valueSets.Clear()
        Items.Clear()

        For index As Integer = 0 To valueSets.Count - 1
            _valueSets.Add(valueSets(index))
            ' Renumbers ExerciseIndex to the entry's new position.
            CType(exercises(index), Exercise).ExerciseIndex = index
            Items.Add(exercises(index))
        Next
    End Sub
#End Region

#Region "XML READ/WRITE/CLONE"
    ''' <summary>
    ''' Writes the set element with its General properties, then the base content, then a ValueSets
    ''' element holding each value set's XML in list order. ReadElement reads this same layout back.
    ''' </summary>
    Public Overrides Function WriteElement(ByVal writer As XmlWriter) As XmlWriter
        If writer Is Nothing Then Throw New ArgumentNullException("writer")

        writer.WriteStartElement(ElementName, "http://www.zallalor.com")
        writer = XmlUtilities.WriteProperties(writer, Me, "General")
        writer = MyBase.WriteElement(writer)

        writer.WriteStartElement("ValueSets", "http://www.zallalor.com")
        For Each valueSet As OrderingNumbersValueSet In _valueSets
            writer = valueSet.WriteXml(writer)
        Next
        writer.WriteEndElement() 'ValueSets

        writer.WriteEndElement() 'ElementName
        Return writer
    End Function

    ''' <summary>
    ''' Writes the options alone, without value sets, in the same General group that ReadOptions
    ''' reads.
    ''' </summary>
    Public Overrides Function WriteOptions(ByVal writer As XmlWriter) As XmlWriter
        If writer Is Nothing Then Throw New ArgumentNullException("writer")

        writer = XmlUtilities.WriteProperties(writer, Me, "General")
        writer = MyBase.WriteOptions(writer)
        Return writer
    End Function

    ''' <summary>
    ''' Mirrors WriteElement: General properties, base content, then one OrderingNumbersValueSet per
    ''' child of ValueSets, added in file order.
    ''' </summary>
    Public Overrides Sub ReadElement(ByVal iterator As XPathNodeIterator)
        If iterator IsNot Nothing Then
            XmlUtilities.ReadProperties(iterator, Me, "General", False)
            MyBase.ReadElement(iterator)

            Dim valueSetIterator As XPathNodeIterator = iterator.Current.SelectDescendants("ValueSets", "http://www.zallalor.com", True)
            valueSetIterator.MoveNext()
            valueSetIterator = valueSetIterator.Current.SelectChildren(XPathNodeType.Element)

            Dim newValueSet As OrderingNumbersValueSet
            While valueSetIterator.MoveNext
                newValueSet = New OrderingNumbersValueSet
                ' ReadXml reads the attributes from the current node, then each child number.
                newValueSet.ReadXml(valueSetIterator.Current.SelectChildren(XPathNodeType.Element))
                _valueSets.Add(newValueSet)
            End While
        End If
    End Sub

    Public Overrides Sub ReadOptions(ByVal iterator As XPathNodeIterator)
        If iterator IsNot Nothing Then
            XmlUtilities.ReadProperties(iterator, Me, "General", False)
            MyBase.ReadOptions(iterator)
        End If
    End Sub

    ''' <summary>
    ''' Rebuilds the structure only when the item is an OrderingNumbersExercise whose Edit returns
    ''' True. Any other item returns False.
    ''' </summary>
    Public Overrides Function EditItem(ByVal selectedItem As Item) As Boolean
        If selectedItem IsNot Nothing AndAlso selectedItem.ItemType = ItemTypeEnumeration.Exercise Then
            Dim orderingExercise As OrderingNumbersExercise = TryCast(selectedItem, OrderingNumbersExercise)
            If orderingExercise IsNot Nothing AndAlso orderingExercise.Edit Then
                orderingExercise.CreateStructure(Orientation)
                Return True
            End If
        End If
        Return False
    End Function

    ''' <summary>
    ''' MemberwiseClone alone would leave both objects sharing one _valueSets collection, so the
    ''' copy gets its own from _valueSets.Clone before passing through the base Clone overload.
    ''' </summary>
    Public Overrides Function Clone() As Object
        Dim ex As OrderingNumbers = MyBase.MemberwiseClone
        ex._valueSets = CType(_valueSets.Clone, TCollection(Of OrderingNumbersValueSet))
        ex = CType(Clone(ex), OrderingNumbers)
        Return ex
    End Function
#End Region

End Class
