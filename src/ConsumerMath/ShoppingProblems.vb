Imports System.ComponentModel
Imports System.IO

Imports System.Xml
Imports System.Xml.XPath
Imports ZallaLor.MathResourceStudio7.Diagnostics
Imports ZallaLor.MathResourceStudio7.Enumerations
Imports ZallaLor.MathResourceStudio7.Extensions
Imports ZallaLor.MathResourceStudio7.Items
Imports ZallaLor.MathResourceStudio7.MyCollections
Imports ZallaLor.MathResourceStudio7.MyMath
Imports ZallaLor.MathResourceStudio7.WordProblems
Imports VisualHint.SmartPropertyGrid

Namespace ConsumerMath

''' <summary>
''' Builds shopping word problems. Settings choose problem kinds, items, quantities, price rounding,
''' tax and discount. GenerateNewData turns them into value sets, which become exercises that are
''' measured, laid out, edited and saved.
''' </summary>
Public Class ShoppingProblems
    Inherits WordProblemActivity

#Region " Properties "

#Region " Nonbrowsable "

    ''' <summary>
    ''' Created in the constructor and exposed through ValueSets. It is replaced only in Clone,
    ''' where the copy receives its own collection.
    ''' </summary>
    Private _valueSets As TCollection(Of ShoppingProblemsValueSet)
    Public ReadOnly Property ValueSets() As TCollection(Of ShoppingProblemsValueSet)
        Get
            Return _valueSets
        End Get
    End Property

#End Region

#Region " Browsable "

    ''' <summary>The problem kinds in use, by index (1000 to 1013), separated by "|".</summary>
    <Browsable(True)>
    Public Property ActiveProblems As String = "1000|1001|1002|1003|1004|1005|1006|1007|1008|1009|1010|1011|1012|1013"

    ''' <summary>
    ''' Bound by name to the "Select Problems" button row that GetProperties adds.
    ''' </summary>
    <TypeConverter(GetType(Properties.TypeConverters.ConverterGeneric)), Browsable(True)>
    Public Property ProblemsEditor As String = "select problems"

    ''' <summary>
    ''' GenerateNewData takes the smaller of this and the number of active shopping items, so asking
    ''' for 3 with only 2 items gives 2.
    ''' </summary>
    <PropertyValidator(GetType(PropertyValidatorMinMax), 1, 3)>
    <Browsable(True)>
    Public Property NumberOfItems As Integer = 2

    ''' <summary>
    ''' Quantities are drawn between the checked low and QuantityHigh + 1.
    ''' </summary>
    <PropertyValidator(GetType(PropertyValidatorMinMax), 1, 99)>
    <Browsable(True)>
    Public Property QuantityHigh As Integer = 3

    <PropertyValidator(GetType(PropertyValidatorMinMax), 1, 99)>
    <Browsable(True)>
    Public Property QuantityLow As Integer = 1

    ''' <summary>
    ''' One of the six displayed strings; it is passed to GetActiveShoppingItems whenever items are
    ''' fetched.
    ''' </summary>
    <PropertyValueDisplayedAs(New String() {"0.01", "0.05", "0.10", "0.25", "0.50", "1.00"})>
    <Browsable(True)>
    Public Property RoundPrices As String = "0.10"

    ''' <summary>
    ''' The sales tax percent is drawn between the checked low and SalesTaxHigh + 1, once per
    ''' attempt.
    ''' </summary>
    <PropertyValidator(GetType(PropertyValidatorMinMax), 1, 99)>
    <Browsable(True)>
    Public Property SalesTaxHigh As Integer = 10

    <PropertyValidator(GetType(PropertyValidatorMinMax), 1, 99)>
    <Browsable(True)>
    Public Property SalesTaxLow As Integer = 5

    ''' <summary>
    ''' The discount percent is drawn between the checked low and DiscountHigh + 1, once per
    ''' attempt.
    ''' </summary>
    <PropertyValidator(GetType(PropertyValidatorMinMax), 1, 99)>
    <Browsable(True)>
    Public Property DiscountHigh As Integer = 30

    <PropertyValidator(GetType(PropertyValidatorMinMax), 1, 99)>
    <Browsable(True)>
    Public Property DiscountLow As Integer = 10

#End Region

#End Region

#Region " Methods "

#Region " Overridable Methods "

    ''' <summary>
    ''' The three edit buttons are tagged Refresh. The item count, rounding and range rows are
    ''' tagged ExerciseSetGenerate.
    ''' </summary>
    Public Overrides Sub GetProperties(ByVal propGrid As PropertyGrid)
        If propGrid Is Nothing Then Throw New ArgumentNullException("propGrid")

        Dim pInitial As PropertyEnumerator = Nothing
        Dim pUppers As PropertyEnumerator = Nothing
        Dim p As PropertyEnumerator = Nothing

        pInitial = GetInitialProperties(propGrid)

        pUppers = propGrid.AppendProperty(pInitial, PropertyIdEnumeration.ButtonEditElement1, "Select Problems", Me, "ProblemsEditor", "")
        pUppers.Property.Feel = propGrid.GetRegisteredFeel("editbutton")
        pUppers.Property.ImageIndex = 0
        pUppers.Property.Tag = PropertyTagEnumeration.Refresh
        pUppers.Property.Comment = "Opens the problem selector."

        pUppers = propGrid.AppendProperty(pInitial, PropertyIdEnumeration.ButtonEditElement3, "Edit Problem Names", Me, "NamesEditor", "")
        pUppers.Property.Feel = propGrid.GetRegisteredFeel("editbutton")
        pUppers.Property.ImageIndex = 2
        pUppers.Property.Tag = PropertyTagEnumeration.Refresh
        pUppers.Property.Comment = "Opens the problem names editor."

        pUppers = propGrid.AppendProperty(pInitial, PropertyIdEnumeration.ButtonEditElement4, "Edit Shopping Items", Me, "ShoppingItemsEditor", "")
        pUppers.Property.Feel = propGrid.GetRegisteredFeel("editbutton")
        pUppers.Property.ImageIndex = 1
        pUppers.Property.Tag = PropertyTagEnumeration.Refresh
        pUppers.Property.Comment = "Opens the shopping items editor to add or edit shopping items."

        p = propGrid.AppendProperty(pInitial, 3, "Number of Items", Me, "NumberOfItems", "")
        p.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate
        p.Property.Comment = "Sets how many different items each problem buys. Valid values: 1 to 3."

        p = propGrid.AppendProperty(pInitial, 3, "Round Prices To", Me, "RoundPrices", "")
        p.Property.Feel = propGrid.GetRegisteredFeel("radiobutton")
        p.Property.Value.Look = New PropertyRadioButtonLook
        ' Each displayed value gets its own row height, so the six rounding options give a
        ' multiplier of six.
        p.Property.HeightMultiplier = p.Property.Value.GetDisplayedValues.Length
        p.Property.Comment = "Rounds item prices to the nearest selected value."
        p.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate

        ' Each call adds one sub-category holding a high row and a low row.
        AppendRange(propGrid, pInitial, "Quantity", "QuantityHigh", "QuantityLow", "quantity")
        AppendRange(propGrid, pInitial, "Discount", "DiscountHigh", "DiscountLow", "discount percent")
        AppendRange(propGrid, pInitial, "Sales Tax", "SalesTaxHigh", "SalesTaxLow", "sales tax percent")

        GetFinalProperties(propGrid)
    End Sub

    ''' <summary>
    ''' highProperty and lowProperty are property names bound by string. what is used only in the
    ''' help text, so "quantity" gives "Sets the high end of the quantity range."
    ''' </summary>
    Private Sub AppendRange(ByVal propGrid As PropertyGrid, ByVal category As PropertyEnumerator, ByVal name As String, ByVal highProperty As String, ByVal lowProperty As String, ByVal what As String)
        Dim subCategory As PropertyEnumerator = propGrid.AppendSubCategory(category, 1, name)
        Dim p As PropertyEnumerator = propGrid.AppendProperty(subCategory, 1, "Range High", Me, highProperty, "")
        p.Property.Comment = "Sets the high end of the " & what & " range."
        p.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate
        p = propGrid.AppendProperty(subCategory, 1, "Range Low", Me, lowProperty, "")
        p.Property.Comment = "Sets the low end of the " & what & " range."
        p.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate
    End Sub

#End Region

#End Region

#Region " Constructors "

    ''' <summary>
    ''' The collection is created first so ValueSets is never Nothing. ElementName is the XML
    ''' element name used by WriteElement.
    ''' </summary>
    Public Sub New()
        _valueSets = New TCollection(Of ShoppingProblemsValueSet)

        ElementName = "ConsumerMath.ShoppingProblems"

        Name = "Shopping Problems"
        Instructions.Text = "Solve the following."
        Title.Text = Me.Name

        HasAnswerBank = True
    End Sub

#End Region

#Region " Other Methods "

    ''' <summary>
    ''' Loads the shopping items and names that GenerateNewData draws from.
    ''' </summary>
    Public Overrides Sub Load()
        LoadProblemShoppingItems()
        LoadProblemNames()
    End Sub
    ''' <summary>
    ''' Data first, then exercises, then structure, then the base step, since each stage reads the
    ''' one before it.
    ''' </summary>
    Public Overrides Sub ExerciseSetGenerate()
        GenerateNewData()
        CreateExercises()
        CreateStructure()

        MyBase.ExerciseSetGenerate()
    End Sub
    ''' <summary>
    ''' After opening a file, value sets are already read but Items are not, so exercises are
    ''' rebuilt, structured and refreshed before the base setup gets the width.
    ''' </summary>
    Public Overrides Sub SetupAfterOpen(ByVal width As Integer)
        CreateExercises()
        CreateStructure()
        RefreshStructure()

        MyBase.SetupAfterOpen(width)
    End Sub
    ''' <summary>
    ''' The base refresh runs before fonts and sizes are reapplied.
    ''' </summary>
    Public Overrides Sub Refresh()
        MyBase.Refresh()

        RefreshStructure()
    End Sub
    Public Overrides Sub ExerciseSetUpdate()
        MyBase.ExerciseSetUpdate()
    End Sub
    ''' <summary>
    ''' Each exercise gets up to 101 attempts. Every attempt draws a problem kind, a name, a tax
    ''' rate and a discount rate, fetches the active items, and picks distinct item indexes from
    ''' ShuffleListOfIntegers. Each chosen item gets a quantity, and the solution is calculated
    ''' before the duplicate check.
    ''' </summary>
    Public Overrides Sub GenerateNewData()
        Dim problemIndexes As List(Of Integer) = GetActiveProblemIndexes()
        Dim quantityLow As Integer = MyMath.Utilities.CheckMinValue(Me.QuantityLow, QuantityHigh)
        Dim taxLow As Integer = MyMath.Utilities.CheckMinValue(SalesTaxLow, SalesTaxHigh)
        Dim discountLow As Integer = MyMath.Utilities.CheckMinValue(Me.DiscountLow, DiscountHigh)
        Dim names As TCollection(Of ProblemName) = ProblemUtilities.GetActiveNamesCollection(ProblemNames, "mixed")

        Dim valueSetList As ShoppingProblemsValueSet = Nothing
        DuplicateCount = 0
        ValueSets.Clear()
        For j As Integer = 0 To NumberOfExercises - 1
            For counter As Integer = 0 To 100
                valueSetList = New ShoppingProblemsValueSet
                ' problemIndexes is never empty, because GetActiveProblemIndexes falls back to
                ' 1000.
                valueSetList.ProblemIndex = problemIndexes(FormWorkspace.MyRandom.Next(problemIndexes.Count))
                valueSetList.ProblemName = names(FormWorkspace.MyRandom.Next(names.Count))
                valueSetList.SalesTaxRate = FormWorkspace.MyRandom.Next(taxLow, SalesTaxHigh + 1)
                valueSetList.DiscountRate = FormWorkspace.MyRandom.Next(discountLow, DiscountHigh + 1)
                Dim items As TCollection(Of ShoppingItem) = ProblemUtilities.GetActiveShoppingItems(ProblemShoppingItems, RoundPrices)
                Dim chosen As New TCollection(Of ShoppingItem)
                For Each index As Integer In MyMath.Utilities.ShuffleListOfIntegers(items.Count, Math.Min(NumberOfItems, items.Count))
                    items(index).SetQuantity(FormWorkspace.MyRandom.Next(quantityLow, QuantityHigh + 1))
                    chosen.Add(items(index))
                Next
                valueSetList.AddItems(chosen)
                valueSetList.CalculateSolution()
                ' Exit For comes before the counter test, so DuplicateCount rises only when
                ' attempt 100 is also a duplicate.
                If Not IsDuplicate(valueSetList) Then Exit For
                If counter = 100 Then DuplicateCount += 1
            Next
            ' Added after the loop, so each exercise receives either the first non-duplicate set
            ' or the last attempt.
            ValueSets.Add(valueSetList)
        Next

        If DuplicateCount > 0 Then ShowDuplicates = True
    End Sub
    ''' <summary>
    ''' Splits ActiveProblems on "|" and skips parts that are not integers. "1003|x|1005" gives 1003
    ''' and 1005, and "" gives just 1000. Repeats are kept, so "1000|1000|1001" makes 1000 twice as
    ''' likely to be drawn.
    ''' </summary>
    Private Function GetActiveProblemIndexes() As List(Of Integer)
        Dim indexes As New List(Of Integer)
        For Each part As String In ActiveProblems.Split("|"c)
            Dim index As Integer
            If Integer.TryParse(part, index) Then indexes.Add(index)
        Next
        If indexes.Count = 0 Then indexes.Add(1000)
        Return indexes
    End Function
    ''' <summary>
    ''' Two sets match when their ProblemText is the same, whatever their other fields hold.
    ''' </summary>
    Private Function IsDuplicate(ByVal valueSet As ShoppingProblemsValueSet) As Boolean
        For j As Integer = 0 To ValueSets.Count - 1
            If ValueSets(j).ProblemText = valueSet.ProblemText Then Return True
        Next
        Return False
    End Function
    ''' <summary>
    ''' ExerciseIndex is the value set's position, which EditItem uses to update the answer bank.
    ''' </summary>
    Public Sub CreateExercises()
        Dim i As Integer
        Dim newExercise As ShoppingProblemsExercise

        Items.Clear()
        For i = 0 To ValueSets.Count - 1
            newExercise = New ShoppingProblemsExercise(ValueSets(i))
            newExercise.ExerciseIndex = i
            Items.Add(newExercise)
        Next
    End Sub
    Public Sub CreateStructure()
        For Each exerciseItem As Exercise In Items
            exerciseItem.CreateStructure()
        Next
    End Sub
    ''' <summary>
    ''' Every exercise gets the new fonts and colors before any exercise is measured.
    ''' </summary>
    Public Sub RefreshStructure()
        For Each problem As ShoppingProblemsExercise In Items
            problem.RefreshStructureFormat(Appearance.MyFont, Appearance.MyColor, Appearance.MyKeyColor)
            problem.RefreshExerciseNumber(Numbering.MyFont, Numbering.MyColor)
        Next
        For Each problem As ShoppingProblemsExercise In Items
            problem.CalculateDimensions()
        Next
    End Sub
    ''' <summary>
    ''' Question text loses the widest answer label plus 4 units, and 8 more when there are several
    ''' columns. With columnWidth 300 and a widest answer of 50, two columns give 238 and one column
    ''' gives 246.
    ''' </summary>
    Public Overrides Sub AdjustQuestionsToFitColumnWidth(ByVal columnWidth As Integer, ByVal numberOfItemColumns As Integer)
        Dim answerWidth As Integer
        For Each problem As ShoppingProblemsExercise In Items
            If (problem.AcquireAnswerLabelWidth() > answerWidth) Then
                answerWidth = problem.AcquireAnswerLabelWidth()
            End If
        Next

        Dim newWidth As Integer
        If (numberOfItemColumns > 1) Then
            newWidth = columnWidth - answerWidth - 4 - 8
        Else
            newWidth = columnWidth - answerWidth - 4
        End If

        For Each problem As ShoppingProblemsExercise In Items
            problem.ReCalculateDimensions(newWidth)
        Next

        SetAnswerLines()
    End Sub
    ''' <summary>
    ''' The line is at least as wide as "99" in the appearance font, widened to the widest answer
    ''' label. Every exercise gets the same width, so the lines align.
    ''' </summary>
    Public Sub SetAnswerLines()
        Dim lineWidth As Integer = Utilities.GetStringWidth("99", Appearance.MyFont)
        Dim labelWidth As Integer
        For Each problem As ShoppingProblemsExercise In Items
            labelWidth = problem.AcquireAnswerLabelWidth()
            If (labelWidth > lineWidth) Then lineWidth = labelWidth
        Next
        For Each problem As ShoppingProblemsExercise In Items
            problem.AnswerLineWidth = lineWidth
            problem.SetAnswerLineOptions(Appearance.AnswerLines)
        Next
    End Sub
    ''' <summary>
    ''' One scrambled order is applied to both ValueSets and Items, so each exercise stays with its
    ''' own value set. The existing exercise objects are moved rather than rebuilt.
    ''' </summary>
    Public Overrides Sub Shuffle()
        Dim newValueSets As New TCollection(Of ShoppingProblemsValueSet)
        Dim newItems As New ItemCollection

        Dim tmpScrambledList As TCollection(Of Integer) = MyMath.Utilities.GetScrambledIntegers(ValueSets.Count)

        For k As Integer = 0 To ValueSets.Count - 1
            newValueSets.Add(ValueSets(tmpScrambledList(k)))
            newItems.Add(Items(tmpScrambledList(k)))
        Next

        ValueSets.Clear()
        Items.Clear()

        For Each valueSet As ShoppingProblemsValueSet In newValueSets
            ValueSets.Add(valueSet)
        Next
        For Each exerciseItem As Exercise In newItems
            Items.Add(exerciseItem)
        Next
    End Sub

    ''' <summary>
    ''' Same layout as the other activities: the General properties, the base content, then a
    ''' ValueSets element with one child per set.
    ''' </summary>
    Public Overrides Function WriteElement(ByVal writer As XmlWriter) As XmlWriter
        If writer Is Nothing Then Throw New ArgumentNullException("writer")

        writer.WriteStartElement(ElementName, "http://www.zallalor.com")
        writer = XmlUtilities.WriteProperties(writer, Me, "General")
        writer = MyBase.WriteElement(writer)

        writer.WriteStartElement("ValueSets", "http://www.zallalor.com")
        For Each valueSet As ShoppingProblemsValueSet In ValueSets
            writer = valueSet.WriteXml(writer)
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
    ''' <summary>
    ''' Finds the first ValueSets element below the current node and reads each of its element
    ''' children as one value set. An empty ValueSets element leaves the collection unchanged.
    ''' </summary>
    Public Overrides Sub ReadElement(ByVal iterator As XPathNodeIterator)
        If iterator Is Nothing Then Return

        XmlUtilities.ReadProperties(iterator, Me, "General", False)

        MyBase.ReadElement(iterator)

        Dim iterator1 As XPathNodeIterator = iterator.Current.SelectDescendants("ValueSets", "http://www.zallalor.com", True)

        iterator1.MoveNext()
        iterator1 = iterator1.Current.SelectChildren(XPathNodeType.Element)
        If iterator1.Count = 0 Then Return

        Dim iterator2 As XPathNodeIterator
        Dim valueSet As ShoppingProblemsValueSet
        While iterator1.MoveNext
            valueSet = New ShoppingProblemsValueSet
            ' Select(".") yields an iterator over this child alone; MoveNext places it on that
            ' node so ReadXml reads one value set.
            iterator2 = iterator1.Current.Select(".")
            iterator2.MoveNext()
            valueSet.ReadXml(iterator2)
            ValueSets.Add(valueSet)
        End While
    End Sub
    Public Overrides Sub ReadOptions(ByVal iterator As XPathNodeIterator)
        If iterator Is Nothing Then Return

        XmlUtilities.ReadProperties(iterator, Me, "General", False)
        MyBase.ReadOptions(iterator)
    End Sub

    ''' <summary>
    ''' Returns False for anything that is not a ShoppingProblemsExercise, or when the edit is not
    ''' accepted. Otherwise the answer bank entry at the exercise's index is replaced with its new
    ''' solution.
    ''' </summary>
    Public Overrides Function EditItem(ByVal item As Item) As Boolean
        If item Is Nothing Then Return False
        If item.ItemType <> ItemTypeEnumeration.Exercise Then Return False
        Dim ex As ShoppingProblemsExercise = TryCast(item, ShoppingProblemsExercise)
        If ex Is Nothing Then Return False
        If Not ex.Edit() Then Return False

        AnswerBank.ChangeAnswerBank(ex.ExerciseIndex, ex.AcquireStringSolution())
        Return True
    End Function
    ''' <summary>Opens the problem selector on the problem kinds; on OK keeps the ones left active.</summary>
    Public Overrides Function EditElement1() As Boolean
        Dim active As List(Of Integer) = GetActiveProblemIndexes()
        Dim problems As New TCollection(Of ShoppingProblem)
        For i As Integer = 0 To ProblemDescriptions.Length - 1
            ' Problem kind 1000 + i pairs with ProblemDescriptions(i), and it starts ticked when
            ' it is in the current active list.
            problems.Add(New ShoppingProblem With {.Index = 1000 + i, .Value = ProblemDescriptions(i), .Active = active.Contains(1000 + i)})
        Next
        Using selector As New ProblemSelector(problems)
            If selector.ShowDialog() <> DialogResult.OK Then Return False
            Dim indexes As New List(Of String)
            For Each problem As ShoppingProblem In selector.Problems
                If problem.Active Then indexes.Add(CStr(problem.Index))
            Next
            ' If nothing is left ticked, ActiveProblems becomes empty and generation falls back to
            ' kind 1000.
            ActiveProblems = String.Join("|", indexes)
        End Using
        ExerciseSetGenerate()
        Return True
    End Function

    ''' <summary>
    ''' Fourteen descriptions; position i describes problem kind 1000 + i, matching the 1000 to 1013
    ''' in the ActiveProblems default.
    ''' </summary>
    Private Shared ReadOnly ProblemDescriptions As String() = {
        "Total cost of the items", "Total cost of the items a person wants", "Total cost of the items a person wants to buy",
        "Change from the amount paid", "Change a person gets back",
        "Total cost with sales tax", "Total cost with sales tax a person pays", "Total cost with sales tax of a purchase",
        "Total cost after a discount", "Total cost after a discount a person pays", "Total cost after a discount of a purchase",
        "Total cost after a discount and sales tax", "Total cost after a discount and sales tax a person pays", "Total cost after a discount and sales tax of a purchase"}

    ''' <summary>
    ''' The copy gets the result of ValueSets.Clone in place of the shared collection, and the base
    ''' Clone(f) completes it.
    ''' </summary>
    Public Overrides Function Clone() As Object
        Dim f As ShoppingProblems = DirectCast(Me.MemberwiseClone, ShoppingProblems)
        f._valueSets = DirectCast(Me.ValueSets.Clone, TCollection(Of ShoppingProblemsValueSet))
        f = DirectCast(Me.Clone(f), ShoppingProblems)
        Return f
    End Function

#End Region

End Class

End Namespace
