' Builds printable shopping word problems that combine item prices, quantities, sales tax and
' discounts, kept as one value set per exercise. Load fills the problem templates from a file or
' from built-in defaults, and GenerateNewData draws random pools of templates, names, items,
' quantities, tax rates and discount rates. From these pools it builds each value set, retrying to
' avoid repeats. CreateExercises wraps each value set in an exercise, and CreateStructure and
' RefreshStructure then lay the exercises out. ValueSets and Items stay paired by index, so
' Shuffle reorders both with one permutation, and EditItem finds the answer bank entry by
' ExerciseIndex. The XML methods save and restore the settings and value sets, and SetupAfterOpen
' rebuilds the exercises from the restored sets.
Imports System.Xml
Imports System.Xml.XPath
Imports System.IO
Imports System.Globalization
Imports System.ComponentModel

Imports ZallaLor.MathResourceStudio7.Enumerations
Imports ZallaLor.MathResourceStudio7.MyCollections
Imports ZallaLor.MathResourceStudio7.Compare
Imports ZallaLor.MathResourceStudio7.Support
Imports ZallaLor.MathResourceStudio7.WordProblems

Imports VisualHint.SmartPropertyGrid


Namespace ConsumerMath

''' <summary>
''' Word-problem activity for shopping problems; the settings below feed GenerateNewData and the
''' template editor.
''' </summary>
Public Class ShoppingProblems2
    Inherits WordProblemActivity

#Region "Declarations"
#Region "Class Variables"
    ''' <summary>
    ''' One value set per exercise; after CreateExercises its order matches Items. Clone swaps in a
    ''' cloned copy so the copies do not share it.
    ''' </summary>
    Private _valueSets As New TCollection(Of ShoppingProblems2ValueSet)

#End Region

#Region "Class Constants"

#End Region
#End Region

#Region "Properties"

#Region "Value Sets"
    ''' <summary>
    ''' Returns the live collection rather than a copy, so Clear and Add through this property
    ''' change the activity's own data.
    ''' </summary>
    Public ReadOnly Property ValueSets As TCollection(Of ShoppingProblems2ValueSet)
        Get
            Return _valueSets
        End Get
    End Property

#End Region

#Region "Quantity Properties"
    ''' <summary>
    ''' Copied into each value set as it is built, so a change shows only in sets generated
    ''' afterwards.
    ''' </summary>
    Private _quantityFormat As NumberFormatType = NumberFormatType.NumbersLessThanTenAsWords
    <Browsable(True)>
    <PropertyValueDisplayedAs(New String() {"All Numbers as Numerals", "Numbers Less than Ten as Words", "Numbers to Twenty as Words", "All Numbers as Words"})>
    Public Property QuantityFormat As NumberFormatType
        Get
            Return _quantityFormat
        End Get
        Set(value As NumberFormatType)
            _quantityFormat = value
        End Set
    End Property

    ''' <summary>
    ''' Lower bound of the quantity draw; the property grid validator limits it to 1 to 99.
    ''' </summary>
    Private _quantityLow As Integer = 1
    <Browsable(True)>
    <PropertyValidator(GetType(PropertyValidatorMinMax), 1, 99)>
    Public Property QuantityLow As Integer
        Get
            Return _quantityLow
        End Get
        Set(value As Integer)
            _quantityLow = value
        End Set
    End Property

    ''' <summary>
    ''' Upper bound of the quantity draw, passed with QuantityLow to AcquireGeneratedValueArray.
    ''' </summary>
    Private _quantityHigh As Integer = 5
    <Browsable(True)>
    <PropertyValidator(GetType(PropertyValidatorMinMax), 1, 99)>
    Public Property QuantityHigh As Integer
        Get
            Return _quantityHigh
        End Get
        Set(value As Integer)
            _quantityHigh = value
        End Set
    End Property

#End Region

#Region "Round Value Properties"
    ''' <summary>
    ''' Kept as the displayed text and passed as-is to GetActiveShoppingItems and SetUnitPrice.
    ''' </summary>
    Private _roundPrices As String = "0.10"
    <Browsable(True)>
    <PropertyValueDisplayedAs(New String() {"0.01", "0.05", "0.10", "0.25", "0.50", "1.00"})>
    Public Property RoundPrices As String
        Get
            Return _roundPrices
        End Get
        Set(value As String)
            _roundPrices = value
        End Set
    End Property

#End Region

#Region "Sales Tax Properties"
    ''' <summary>
    ''' Whole-number upper bound of the tax draw. The drawn integer is multiplied by a multiplier
    ''' from SalesTaxDecimals, so if 175 meets a multiplier of 0.1, the rate is 17.5.
    ''' </summary>
    Private _salesTaxHigh As Integer = 10
    <Browsable(True)>
    <PropertyValidator(GetType(PropertyValidatorMinMax), 1, 9999)>
    Public Property SalesTaxHigh As Integer
        Get
            Return _salesTaxHigh
        End Get
        Set(value As Integer)
            _salesTaxHigh = value
        End Set
    End Property

    ''' <summary>
    ''' Whole-number lower bound of the tax draw; setting it equal to SalesTaxHigh fixes the integer
    ''' part of every rate.
    ''' </summary>
    Private _salesTaxLow As Integer = 10
    <Browsable(True)>
    <PropertyValidator(GetType(PropertyValidatorMinMax), 1, 9999)>
    Public Property SalesTaxLow As Integer
        Get
            Return _salesTaxLow
        End Get
        Set(value As Integer)
            _salesTaxLow = value
        End Set
    End Property

    ''' <summary>
    ''' Stored as a string, "0" by default, and handed to AcquireDecimalMultipliers to scale each
    ''' drawn tax integer.
    ''' </summary>
    Private _salesTaxDecimals As String = CStr(0)
    <Browsable(True)>
    <TypeConverter(GetType(Properties.TypeConverters.ConverterGeneric))>
    <Editor(GetType(Properties.Editors.EditorDecimals), GetType(System.Drawing.Design.UITypeEditor))>
    Public Property SalesTaxDecimals As String
        Get
            Return _salesTaxDecimals
        End Get
        Set(value As String)
            _salesTaxDecimals = value
        End Set
    End Property

#End Region

#Region "Discount Properties"
    ''' <summary>
    ''' Whole-number upper bound of the discount draw, scaled the same way as the tax by multipliers
    ''' from DiscountDecimals.
    ''' </summary>
    Private _discountHigh As Integer = 20
    <Browsable(True)>
    <PropertyValidator(GetType(PropertyValidatorMinMax), 1, 9999)>
    Public Property DiscountHigh As Integer
        Get
            Return _discountHigh
        End Get
        Set(value As Integer)
            _discountHigh = value
        End Set
    End Property

    ''' <summary>
    ''' Whole-number lower bound of the discount draw.
    ''' </summary>
    Private _discountLow As Integer = 20
    <Browsable(True)>
    <PropertyValidator(GetType(PropertyValidatorMinMax), 1, 9999)>
    Public Property DiscountLow As Integer
        Get
            Return _discountLow
        End Get
        Set(value As Integer)
            _discountLow = value
        End Set
    End Property

    ''' <summary>
    ''' Decimal-places setting for discounts, passed to AcquireDecimalMultipliers.
    ''' </summary>
    Private _discountDecimals As String = CStr(0)
    <Browsable(True)>
    <TypeConverter(GetType(Properties.TypeConverters.ConverterGeneric))>
    <Editor(GetType(Properties.Editors.EditorDecimals), GetType(System.Drawing.Design.UITypeEditor))>
    Public Property DiscountDecimals As String
        Get
            Return _discountDecimals
        End Get
        Set(value As String)
            _discountDecimals = value
        End Set
    End Property

#End Region

#End Region

#Region "Methods"

#Region "Public Methods"
    ''' <summary>
    ''' Fills the property grid: shared rows from GetInitialProperties come first, then this
    ''' activity's rows, then GetFinalProperties. Editor buttons are tagged Refresh while value rows
    ''' are tagged ExerciseSetGenerate, so the grid's handlers can tell them apart.
    ''' </summary>
    Overrides Sub GetProperties(propGrid As PropertyGrid)
        If propGrid Is Nothing Then Throw New ArgumentNullException("propGrid")

        Dim topLevelEnumerator As PropertyEnumerator = Nothing
        Dim subLevelEnumerator As PropertyEnumerator = Nothing
        Dim propertyEnumerator As PropertyEnumerator = Nothing

        topLevelEnumerator = GetInitialProperties(propGrid)

        ' Each button row is bound by name to a property of Me, here TemplatesEditor, which shows
        ' the current template source.
        subLevelEnumerator = propGrid.AppendProperty(topLevelEnumerator, PropertyIdEnumeration.ButtonEditElement1, "Edit Problem Templates", Me, "TemplatesEditor", "")
        subLevelEnumerator.Property.Feel = propGrid.GetRegisteredFeel("editbutton")
        subLevelEnumerator.Property.ImageIndex = 0
        subLevelEnumerator.Property.Tag = PropertyTagEnumeration.Refresh
        subLevelEnumerator.Property.Comment = "Opens the problem templates editor."

        subLevelEnumerator = propGrid.AppendProperty(topLevelEnumerator, PropertyIdEnumeration.ButtonEditElement3, "Edit Problem Names", Me, "NamesEditor", "")
        subLevelEnumerator.Property.Feel = propGrid.GetRegisteredFeel("editbutton")
        subLevelEnumerator.Property.ImageIndex = 2
        subLevelEnumerator.Property.Tag = PropertyTagEnumeration.Refresh
        subLevelEnumerator.Property.Comment = "Opens the problem names editor."

        subLevelEnumerator = propGrid.AppendProperty(topLevelEnumerator, PropertyIdEnumeration.ButtonEditElement4, "Edit Shopping Items", Me, "ShoppingItemsEditor", "")
        subLevelEnumerator.Property.Feel = propGrid.GetRegisteredFeel("editbutton")
        subLevelEnumerator.Property.ImageIndex = 1
        subLevelEnumerator.Property.Tag = PropertyTagEnumeration.Refresh
        subLevelEnumerator.Property.Comment = "Opens the shopping items editor to add or edit shopping items."

        subLevelEnumerator = propGrid.AppendProperty(topLevelEnumerator, 3, "Round Prices To", Me, "RoundPrices", "")
        subLevelEnumerator.Property.Feel = propGrid.GetRegisteredFeel("radiobutton")
        subLevelEnumerator.Property.Value.Look = New PropertyRadioButtonLook
        ' Makes the row as tall as its option count so each radio button gets a line; the six
        ' rounding choices give six lines.
        subLevelEnumerator.Property.HeightMultiplier = subLevelEnumerator.Property.Value.GetDisplayedValues.Length
        subLevelEnumerator.Property.Comment = "Rounds item prices to the nearest selected value."
        subLevelEnumerator.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate

        'Quantity
        subLevelEnumerator = propGrid.AppendSubCategory(topLevelEnumerator, 1, "Quantity")
        ' High is appended before Low, so it shows first in the Quantity group.
        propertyEnumerator = propGrid.AppendProperty(subLevelEnumerator, 1, "Range High", Me, "QuantityHigh", "")
        propertyEnumerator.Property.Comment = "Sets the high end of the quantity range. Valid values: 1 to 99."
        propertyEnumerator.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate

        propertyEnumerator = propGrid.AppendProperty(subLevelEnumerator, 1, "Range Low", Me, "QuantityLow", "")
        propertyEnumerator.Property.Comment = "Sets the low end of the quantity range. Valid values: 1 to 99."
        propertyEnumerator.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate

        ' A radio-button row like RoundPrices, sized by the number of QuantityFormat choices.
        propertyEnumerator = propGrid.AppendProperty(subLevelEnumerator, 3, "Quantity Format", Me, "QuantityFormat", "")
        propertyEnumerator.Property.Feel = propGrid.GetRegisteredFeel("radiobutton")
        propertyEnumerator.Property.Value.Look = New PropertyRadioButtonLook
        propertyEnumerator.Property.HeightMultiplier = propertyEnumerator.Property.Value.GetDisplayedValues.Length
        propertyEnumerator.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate
        propertyEnumerator.Property.Comment = "Sets the formatting for quantity values in the problems."

        'Discount
        Dim validValues As String = "Valid values: " & (1).ToString("N0", CultureInfo.CurrentCulture) & " to " & (9999).ToString("N0", CultureInfo.CurrentCulture)
        subLevelEnumerator = propGrid.AppendSubCategory(topLevelEnumerator, 1, "Discount")
        ' validValues is built once with culture-aware "N0" formatting and reused in all four
        ' discount and sales tax comments.
        propertyEnumerator = propGrid.AppendProperty(subLevelEnumerator, 1, "Range High", Me, "DiscountHigh", "")
        propertyEnumerator.Property.Comment = "Sets the high end of the discount value range. " & validValues
        propertyEnumerator.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate

        propertyEnumerator = propGrid.AppendProperty(subLevelEnumerator, 1, "Range Low", Me, "DiscountLow", "")
        propertyEnumerator.Property.Comment = "Sets the low end of the discount value range. " & validValues
        propertyEnumerator.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate

        propertyEnumerator = propGrid.AppendProperty(subLevelEnumerator, 1, "Decimals", Me, "DiscountDecimals", "")
        propertyEnumerator.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate
        propertyEnumerator.Property.Comment = "Sets the number of decimal places in the discount value. For a specific percent (e.g., 17.5%), set the high and low range to the same value and set the decimals to the appropiate place."

        'Sales Tax
        subLevelEnumerator = propGrid.AppendSubCategory(topLevelEnumerator, 1, "Sales Tax")
        propertyEnumerator = propGrid.AppendProperty(subLevelEnumerator, 1, "Range High", Me, "SalesTaxHigh", "")
        propertyEnumerator.Property.Comment = "Sets the high end of the sales tax value range. " & validValues
        propertyEnumerator.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate

        propertyEnumerator = propGrid.AppendProperty(subLevelEnumerator, 1, "Range Low", Me, "SalesTaxLow", "")
        propertyEnumerator.Property.Comment = "Sets the low end of the sales tax value range. " & validValues
        propertyEnumerator.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate

        propertyEnumerator = propGrid.AppendProperty(subLevelEnumerator, 1, "Decimals", Me, "SalesTaxDecimals", "")
        propertyEnumerator.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate
        propertyEnumerator.Property.Comment = "Sets the number of decimal places in the sales tax value. For a specific percent (e.g., 17.5%), set the high and low range to the same value and set the decimals to the appropiate place."

        GetFinalProperties(propGrid)
    End Sub

#End Region

#Region ".ctor and Initialization"
    ''' <summary>
    ''' ElementName is the element name WriteElement writes; HasAnswerBank makes EditItem keep the
    ''' answer bank in step.
    ''' </summary>
    Public Sub New()
        MyBase.New()

        ElementName = "ConsumerMath.ShoppingProblems2"
        Name = "Shopping Problems II"
        Instructions.Text = "Solve the following."
        Title.Text = Name
        HasAnswerBank = True
    End Sub

#End Region

#Region "Load"
    ''' <summary>
    ''' Templates, then shopping items, then names are loaded on each call.
    ''' </summary>
    Overrides Sub Load()
        LoadProblemTemplates()
        LoadProblemShoppingItems()
        LoadProblemNames()
    End Sub

    ''' <summary>
    ''' Falls back to the defaults when the file is missing, cannot be read, has the wrong data
    ''' type, or yields no templates.
    ''' </summary>
    Private Sub LoadProblemTemplates()
        Dim tempXmlDoc As XmlDocument
        Dim tempXPathNav As XPathNavigator

        If Not File.Exists(TemplatesFilePath) Then
            LoadDefaultTemplates()
            Exit Sub
        End If

        'If file exists test for correct file type and get the templates if possible
        tempXmlDoc = XmlUtilities.GetNewXmlDocumentForRead(TemplatesFilePath)
        If tempXmlDoc Is Nothing Then
            LoadDefaultTemplates()
            Exit Sub
        End If

        tempXPathNav = tempXmlDoc.CreateNavigator
        If Not XmlUtilities.DataFileTypeIsMatch(tempXPathNav, "ShoppingProblems2Templates") Then
            LoadDefaultTemplates()
            Exit Sub
        End If

        ProblemTemplates = ProblemUtilities.LoadTemplates2(tempXPathNav)
        If ProblemTemplates.Count > 0 Then
            ' Shows the source file's name without folder or extension, so "MyTemplates.xml"
            ' displays as "MyTemplates".
            TemplatesEditor = Path.GetFileNameWithoutExtension(TemplatesFilePath)
            Exit Sub
        End If

        LoadDefaultTemplates()
    End Sub

    ''' <summary>
    ''' Clears TemplatesFilePath so later loads and the editor do not point at a file that failed.
    ''' </summary>
    Private Sub LoadDefaultTemplates()
        ProblemTemplates = ShoppingProblems2Utilities.GetDefaultTemplates()
        TemplatesEditor = "default templates"
        TemplatesFilePath = String.Empty
    End Sub

#End Region

#Region "Generate Exercise Set"
    ''' <summary>
    ''' Order matters: new data must exist before exercises are built from it, and exercises before
    ''' their structure.
    ''' </summary>
    Overrides Sub ExerciseSetGenerate()
        GenerateNewData()
        CreateExercises()
        CreateStructure()

        MyBase.ExerciseSetGenerate()
    End Sub
    ''' <summary>
    ''' After opening a file, ValueSets already holds the read data, so no new data is generated;
    ''' RefreshStructure then applies fonts and sizes.
    ''' </summary>
    Overrides Sub SetupAfterOpen(width As Integer)
        CreateExercises()
        CreateStructure()
        RefreshStructure()

        MyBase.SetupAfterOpen(width)
    End Sub
    ''' <summary>
    ''' The base refresh runs first, then fonts, numbering and dimensions are applied to each
    ''' exercise.
    ''' </summary>
    Overrides Sub Refresh()
        MyBase.Refresh()

        RefreshStructure()
    End Sub
    Overrides Sub ExerciseSetUpdate()
        MyBase.ExerciseSetUpdate()
    End Sub

#End Region

#Region "Generate New Data"
    ''' <summary>
    ''' Builds NumberOfExercises value sets from pre-drawn pools read by running counters. For each
    ''' exercise, up to five attempts redraw items, quantities, tax and discount against one fixed
    ''' template; for 10 exercises that means 150 items and quantities and 50 tax and discount
    ''' values.
    ''' </summary>
    Overrides Sub GenerateNewData()
        Dim tempTemplates As TCollection(Of WordProblemTemplate) = ShoppingProblems2Utilities.GetActiveTemplatesCollection(ProblemTemplates)
        ' A safety template keeps the index draw and the template lookup from working on an empty
        ' list.
        If tempTemplates.Count = 0 Then tempTemplates.Add(ShoppingProblems2Utilities.GetSafetyProblemTemplate())

        ' One template index per exercise, read by exerciseIndex, so every retry of an exercise
        ' reuses the same template.
        Dim tempTemplateIndices As ArrayList = MyMath.Utilities.GetRandomIndexArray(tempTemplates.Count, NumberOfExercises)
        Dim tempTemplateIndex As Integer

        Dim tempNames As TCollection(Of ProblemName) = ProblemUtilities.GetActiveNamesCollection(ProblemNames, "mixed")
        ' Name pools are sized at three per exercise, but the loop below takes just one mixed, one
        ' male and one female name per exercise.
        Dim tempNameIndices As ArrayList = MyMath.Utilities.GetRandomIndexArray(tempNames.Count, NumberOfExercises * 3)

        Dim tempMaleNames As TCollection(Of ProblemName) = ProblemUtilities.GetActiveNamesCollection(ProblemNames, "male")
        Dim tempMaleNameIndices As ArrayList = MyMath.Utilities.GetRandomIndexArray(tempMaleNames.Count, NumberOfExercises * 3)

        Dim tempFemaleNames As TCollection(Of ProblemName) = ProblemUtilities.GetActiveNamesCollection(ProblemNames, "female")
        Dim tempFemaleNameIndices As ArrayList = MyMath.Utilities.GetRandomIndexArray(tempFemaleNames.Count, NumberOfExercises * 3)

        Dim tempItems As TCollection(Of ShoppingItem) = ProblemUtilities.GetActiveShoppingItems(ProblemShoppingItems, RoundPrices)
        Dim tempItemIndices As New List(Of Integer)
        ' Item and quantity draws are sized at three per attempt, for up to five attempts per
        ' exercise, because a template can use Item1, Item2 and Item3.
        tempItemIndices = MyMath.Utilities.ShuffleListOfIntegers(tempItems.Count, NumberOfExercises * 3 * 5)

        Dim tempQuantities() As Integer = MyMath.Utilities.AcquireGeneratedValueArray(QuantityLow, QuantityHigh, DistributionEnumeration.Normal, NumberOfExercises * 3 * 5)

        ' Tax and discount pools hold one value per attempt; their counters advance on every
        ' attempt, even when the template mentions neither.
        Dim tempSalesTaxes() As Integer = MyMath.Utilities.AcquireGeneratedValueArray(SalesTaxLow, SalesTaxHigh, DistributionEnumeration.Normal, NumberOfExercises * 5)
        Dim tempSalesTaxMultipliers() As Decimal = MyMath.Utilities.AcquireDecimalMultipliers(SalesTaxDecimals, NumberOfExercises * 5)

        Dim tempDiscounts() As Integer = MyMath.Utilities.AcquireGeneratedValueArray(DiscountLow, DiscountHigh, DistributionEnumeration.Normal, NumberOfExercises * 5)
        Dim tempDiscountMultipliers() As Decimal = MyMath.Utilities.AcquireDecimalMultipliers(DiscountDecimals, NumberOfExercises * 5)

        Dim tempItemIndex As Integer
        Dim tempItemIndexCount, tempQuantityCount, tempSalesTaxCount, tempDiscountCount As Integer
        Dim tempNameIndex, tempMaleNameIndex, tempFemaleNameIndex As Integer
        Dim tempNameIndexCount, tempMaleNameIndexCount, tempFemaleNameIndexCount As Integer
        Dim tempValueSet As ShoppingProblems2ValueSet
        Dim tempItemIndexList As New List(Of Integer)
        Dim tempX As Integer

        ' DuplicateCount counts exercises whose five attempts all matched an earlier set;
        ' ValueSets is emptied because IsDuplicate compares against it.
        DuplicateCount = 0
        ValueSets.Clear()

        For exerciseIndex = 0 To NumberOfExercises - 1
            ' One object per exercise is reused across attempts; each attempt overwrites its
            ' fields, and the Has flags stay consistent because the template does not change.
            tempValueSet = New ShoppingProblems2ValueSet

            For tempX = 0 To 4
                tempTemplateIndex = CInt(tempTemplateIndices(exerciseIndex))

                tempValueSet.ProblemTemplate = tempTemplates(tempTemplateIndex).Text
                ' Item numbers the template refers to; each item slot present draws one item and
                ' one quantity.
                tempItemIndexList = ShoppingProblems2Utilities.GetActiveShoppingItemsInTemplate(tempValueSet.ProblemTemplate)
                tempValueSet.SolveFor = tempTemplates(tempTemplateIndex).SolveFor
                ' Tax and discount pair the integer and multiplier at the same counter, for
                ' example 8 times 1 gives a rate of 8.
                tempValueSet.SalesTaxRate = tempSalesTaxes(tempSalesTaxCount) * tempSalesTaxMultipliers(tempSalesTaxCount)
                tempValueSet.DiscountRate = tempDiscounts(tempDiscountCount) * tempDiscountMultipliers(tempDiscountCount)
                If ShoppingProblems2Utilities.HasSalesTaxInTemplate(tempValueSet.ProblemTemplate) Then tempValueSet.HasSalesTax = True
                If ShoppingProblems2Utilities.HasDiscountInTemplate(tempValueSet.ProblemTemplate) Then tempValueSet.HasDiscount = True

                If tempItemIndexList.Contains(1) Then
                    tempValueSet.HasItem1 = True
                    tempItemIndex = tempItemIndices(tempItemIndexCount)
                    tempValueSet.Item1 = tempItems(tempItemIndex)
                    ' The unit price is set from RoundPrices, using the same rounding choice that
                    ' selected the active items.
                    tempValueSet.Item1.SetUnitPrice(RoundPrices)
                    tempItemIndexCount += 1
                    tempValueSet.Quantity1 = tempQuantities(tempQuantityCount)
                    tempQuantityCount += 1
                End If

                If tempItemIndexList.Contains(2) Then
                    tempValueSet.HasItem2 = True
                    tempItemIndex = tempItemIndices(tempItemIndexCount)
                    tempValueSet.Item2 = tempItems(tempItemIndex)
                    tempItemIndexCount += 1
                    tempValueSet.Quantity2 = tempQuantities(tempQuantityCount)
                    tempQuantityCount += 1
                End If

                If tempItemIndexList.Contains(3) Then
                    tempValueSet.HasItem3 = True
                    tempItemIndex = tempItemIndices(tempItemIndexCount)
                    tempValueSet.Item3 = tempItems(tempItemIndex)
                    tempItemIndexCount += 1
                    tempValueSet.Quantity3 = tempQuantities(tempQuantityCount)
                    tempQuantityCount += 1
                End If

                tempValueSet.QuantityFormat = QuantityFormat

                tempSalesTaxCount += 1
                tempDiscountCount += 1

                ' The first attempt that does not match an earlier set is kept; if all five match,
                ' the fifth is kept anyway and counted.
                If Not IsDuplicate(tempValueSet) Then Exit For
                If tempX = 4 Then DuplicateCount += 1
            Next

            ' Names are assigned after the retry loop because IsDuplicate does not compare names.
            tempNameIndex = CInt(tempNameIndices(tempNameIndexCount))
            tempValueSet.Name1 = tempNames(tempNameIndex).Name
            tempNameIndexCount += 1
            tempMaleNameIndex = CInt(tempMaleNameIndices(tempMaleNameIndexCount))
            tempValueSet.NameMale1 = tempMaleNames(tempMaleNameIndex).Name
            tempMaleNameIndexCount += 1
            tempFemaleNameIndex = CInt(tempFemaleNameIndices(tempFemaleNameIndexCount))
            tempValueSet.NameFemale1 = tempFemaleNames(tempFemaleNameIndex).Name
            tempFemaleNameIndexCount += 1

            ' Runs last so the question text sees the chosen template, values and names.
            tempValueSet.CreateQuestion()
            ValueSets.Add(tempValueSet)
        Next

        ' Only ever sets the flag; nothing here clears it when a later generation has no
        ' duplicates.
        If DuplicateCount > 0 Then ShowDuplicates = True

    End Sub

    ''' <summary>
    ''' A set counts as a repeat when template, discount, tax, solution and solve-for target all
    ''' match an earlier set; items and quantities are not compared directly. An empty ValueSets
    ''' always returns False.
    ''' </summary>
    Private Function IsDuplicate(valueSet As ShoppingProblems2ValueSet) As Boolean
        For X = 0 To ValueSets.Count - 1
            If ValueSets(X).ProblemTemplate = valueSet.ProblemTemplate _
                    And ValueSets(X).DiscountRate = valueSet.DiscountRate _
                    And ValueSets(X).SalesTaxRate = valueSet.SalesTaxRate _
                    And ValueSets(X).Solution = valueSet.Solution _
                    And ValueSets(X).SolveFor = valueSet.SolveFor Then Return True
        Next
        Return False
    End Function

#End Region

#Region "Create Structure"
    ''' <summary>
    ''' Rebuilds Items from scratch, one exercise per value set, with ExerciseIndex set to its
    ''' position; EditItem relies on that index for the answer bank.
    ''' </summary>
    Sub CreateExercises()
        Items.Clear()

        Dim exerciseIndex As Integer
        Dim tempExercise As ShoppingProblems2Exercise

        For exerciseIndex = 0 To ValueSets.Count - 1
            tempExercise = New ShoppingProblems2Exercise(ValueSets(exerciseIndex))
            tempExercise.ExerciseIndex = exerciseIndex
            Items.Add(tempExercise)
        Next
    End Sub

    ''' <summary>
    ''' Each exercise builds its own layout from its value set.
    ''' </summary>
    Sub CreateStructure()
        For Each tempExercise As Items.Exercise In Items
            tempExercise.CreateStructure()
        Next
    End Sub

    ''' <summary>
    ''' Every exercise gets its fonts, colors and number before any dimensions are calculated, in a
    ''' second pass.
    ''' </summary>
    Sub RefreshStructure()
        Dim tempExercise As ShoppingProblems2Exercise
        For Each tempExercise In Items
            tempExercise.RefreshStructureFormat(Appearance.MyFont, Appearance.MyColor, Appearance.MyKeyColor)
            tempExercise.RefreshExerciseNumber(Numbering.MyFont, Numbering.MyColor)
        Next

        For Each tempExercise In Items
            tempExercise.CalculateDimensions()
        Next
    End Sub

#End Region

#Region "AdjustQuestionsToFitColumnWidth"
    ''' <summary>
    ''' Takes 8 off the width when there are several columns, so 300 becomes 292; a single column
    ''' uses the full width.
    ''' </summary>
    Public Overrides Sub AdjustQuestionsToFitColumnWidth(columnWidth As Integer, numberOfItemColumns As Integer)
        Dim tempWidth As Integer
        If numberOfItemColumns > 1 Then
            tempWidth = columnWidth - 8
        Else
            tempWidth = columnWidth
        End If

        For Each tempExercise As ShoppingProblems2Exercise In Items
            tempExercise.ReCalculateDimensions(tempWidth)
            tempExercise.SetAnswerLineOptions(Appearance.AnswerLines)
        Next
    End Sub

#End Region

#Region "Shuffle"
    ''' <summary>
    ''' Uses one scrambled index list for both collections, so each value set stays beside its
    ''' exercise. Items must have at least as many entries as ValueSets.
    ''' </summary>
    Overrides Sub Shuffle()
        Dim tempValueSets As New TCollection(Of ShoppingProblems2ValueSet)
        Dim tempItems As New Items.ItemCollection
        Dim tempScrambledIntegers As TCollection(Of Integer) = MyMath.Utilities.GetScrambledIntegers(ValueSets.Count)
        Dim tempIndex As Integer

        For X = 0 To ValueSets.Count - 1
            tempIndex = tempScrambledIntegers(X)
            tempValueSets.Add(ValueSets(tempIndex))
            tempItems.Add(Items(tempIndex))
        Next

        ' The reordered copies were taken first because clearing empties the sources they are read
        ' from.
        ValueSets.Clear()
        Items.Clear()

        For Each tempValueSet As ShoppingProblems2ValueSet In tempValueSets
            ValueSets.Add(tempValueSet)
        Next

        For Each tempExercise As Items.Exercise In tempItems
            Items.Add(tempExercise)
        Next

    End Sub

#End Region

#Region "Write and Read XML"
    ''' <summary>
    ''' Writes an element holding the General properties, the base content, then a ValueSets element
    ''' with each set, returning the same writer for chaining.
    ''' </summary>
    Overrides Function WriteElement(writer As XmlWriter) As XmlWriter
        If writer Is Nothing Then Throw New ArgumentNullException("writer")

        writer.WriteStartElement(ElementName, "http://www.zallalor.com")
        writer = XmlUtilities.WriteProperties(writer, Me, "General")
        writer = MyBase.WriteElement(writer)

        writer.WriteStartElement("ValueSets", "http://www.zallalor.com")
        For Each tempValueSet As ShoppingProblems2ValueSet In ValueSets
            writer = tempValueSet.WriteXml(writer)
        Next
        writer.WriteEndElement() 'ValueSets
        writer.WriteEndElement() 'elementName

        Return writer
    End Function

    ''' <summary>
    ''' Saves only settings through the General properties and the base options; value sets are not
    ''' written.
    ''' </summary>
    Public Overrides Function WriteOptions(writer As XmlWriter) As XmlWriter
        If writer Is Nothing Then Throw New ArgumentNullException("writer")

        writer = XmlUtilities.WriteProperties(writer, Me, "General")
        writer = MyBase.WriteOptions(writer)

        Return writer
    End Function

    ''' <summary>
    ''' Reads the settings and base content, then turns each child element of the first ValueSets
    ''' descendant into a value set, appending it to ValueSets.
    ''' </summary>
    Overrides Sub ReadElement(iterator As XPathNodeIterator)
        If iterator Is Nothing Then Exit Sub

        XmlUtilities.ReadProperties(iterator, Me, "General", False)
        MyBase.ReadElement(iterator)

        Dim tempIterator As XPathNodeIterator
        Dim tempValueSetIterator, tempValueSetIterator2 As XPathNodeIterator
        Dim tempValueSet As ShoppingProblems2ValueSet

        tempValueSetIterator = iterator.Current.SelectDescendants("ValueSets", "http://www.zallalor.com", True)
        ' Moves onto the first matching ValueSets element so Current can be read.
        tempValueSetIterator.MoveNext()
        tempIterator = tempValueSetIterator.Current.SelectChildren(XPathNodeType.Element)
        If tempIterator.Count > 0 Then
            Do While tempIterator.MoveNext
                tempValueSet = New ShoppingProblems2ValueSet
                tempValueSetIterator2 = tempIterator.Current.SelectChildren(XPathNodeType.Element)
                tempValueSet.ReadXml(tempValueSetIterator2)
                ValueSets.Add(tempValueSet)
            Loop
        End If
    End Sub

    ''' <summary>
    ''' Restores only settings, mirroring WriteOptions.
    ''' </summary>
    Public Overrides Sub ReadOptions(iterator As XPathNodeIterator)
        If iterator Is Nothing Then Exit Sub

        XmlUtilities.ReadProperties(iterator, Me, "General", False)
        MyBase.ReadOptions(iterator)
    End Sub

#End Region

#Region "Edits"
    ''' <summary>
    ''' Returns False for Nothing, for items that are not exercises and for exercises of another
    ''' type. On a confirmed edit it writes the exercise's new string solution into the answer bank
    ''' at its ExerciseIndex.
    ''' </summary>
    Overrides Function EditItem(item As Items.Item) As Boolean
        If item Is Nothing Then Return False

        If item.ItemType <> ItemTypeEnumeration.Exercise Then Return False

        Dim tempExercise As ShoppingProblems2Exercise = TryCast(item, ShoppingProblems2Exercise)
        If tempExercise Is Nothing Then Return False

        If tempExercise.Edit Then
            AnswerBank.ChangeAnswerBank(tempExercise.ExerciseIndex, tempExercise.AcquireStringSolution)
            Return True
        End If

        Return False
    End Function

    ''' <summary>
    ''' The editor gets a clone of the templates, so its changes stay out of the activity until
    ''' UpdateProblemTemplates applies them; the current settings are copied in beforehand.
    ''' </summary>
    Overrides Function EditElement1() As Boolean
        Dim tempEditor As New ShoppingProblems2TemplateEditor(CType(ProblemTemplates.Clone, TCollection(Of WordProblemTemplate)), ProblemNames, ProblemShoppingItems, TemplatesFilePath)

        tempEditor.SalesTaxHigh = SalesTaxHigh
        tempEditor.SalesTaxLow = SalesTaxLow
        tempEditor.SalesTaxDecimals = SalesTaxDecimals
        tempEditor.DiscountHigh = DiscountHigh
        tempEditor.DiscountLow = DiscountLow
        tempEditor.DiscountDecimals = DiscountDecimals
        tempEditor.QuantityHigh = QuantityHigh
        tempEditor.QuantityLow = QuantityLow
        tempEditor.QuantityFormat = QuantityFormat
        tempEditor.RoundPrices = RoundPrices

        Return UpdateProblemTemplates(tempEditor)
    End Function

#End Region

#Region "Clone"

    ''' <summary>
    ''' MemberwiseClone shares references, so the value set collection is replaced with a clone, and
    ''' the copy is then passed to the Clone overload that takes an object.
    ''' </summary>
    Public Overrides Function Clone() As Object
        Dim tempWordProblem As ShoppingProblems2 = CType(MemberwiseClone(), ShoppingProblems2)
        tempWordProblem._valueSets = CType(ValueSets.Clone, TCollection(Of ShoppingProblems2ValueSet))
        tempWordProblem = CType(Clone(tempWordProblem), ShoppingProblems2)
        Return tempWordProblem
    End Function

#End Region

#End Region

End Class
End Namespace
