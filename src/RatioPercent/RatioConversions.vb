' Configures, generates, lays out and saves a set of ratio-conversion exercises. Generation draws
' random ratios into one RatioConversionsValueSet per exercise, calculates each ratio's
' conversions, and hides values according to DisplayedValues. It then wraps each value set in a
' RatioConversionsExercise, whose table is built here and later formatted and measured. ValueSets
' and the base Items list are kept in step, one exercise per value set at the same position:
' CreateExercises sets this up and Shuffle preserves it. Opening a saved document rebuilds the
' exercises from the value sets read by ReadElement instead of drawing new ones.
Namespace RatioPercent
Public Class RatioConversions
    Inherits DocData.ExerciseSet
    ''' <summary>
    ''' Upper bound for the inner loop in GenerateNewData, so each value set gets this many ratios.
    ''' The grid validator limits edits to 1 through 20; the setter itself does no checking.
    ''' </summary>
    Private _numberOfConversions As Integer = 10
    <ComponentModel.Browsable(True)>
    <VisualHint.SmartPropertyGrid.PropertyValidator(GetType(VisualHint.SmartPropertyGrid.PropertyValidatorMinMax), 1, 20)>
    Public Property NumberOfConversions() As Integer
        Get
            Return Me._numberOfConversions
        End Get
        Set(ByVal Value As Integer)
            Me._numberOfConversions = Value
        End Set
    End Property
    ''' <summary>
    ''' SetOptions passes this to every value set's HideValues to choose which conversions stay
    ''' visible in the tables.
    ''' </summary>
    Private _displayedValues As RatioConversionsDisplayedValuesEnumeration = RatioConversionsDisplayedValuesEnumeration.Ratio
    <ComponentModel.Browsable(True)>
    <VisualHint.SmartPropertyGrid.PropertyValueDisplayedAs("Percent", "Decimal", "Fraction", "Ratio", "Mixed")>
    Public Property DisplayedValues As RatioConversionsDisplayedValuesEnumeration
        Get
            Return Me._displayedValues
        End Get
        Set(ByVal Value As RatioConversionsDisplayedValuesEnumeration)
            Me._displayedValues = Value
        End Set
    End Property
    ''' <summary>
    ''' One value set per exercise. GenerateNewData and ReadElement fill it, and CreateExercises
    ''' turns each entry into the exercise at the same index in Items. The property exposes this
    ''' same instance, so callers change the list in place.
    ''' </summary>
    Private _valueSets As MyCollections.TCollection(Of RatioConversionsValueSet) = New MyCollections.TCollection(Of RatioConversionsValueSet)
    Public ReadOnly Property ValueSets As MyCollections.TCollection(Of RatioConversionsValueSet)
        Get
            Return Me._valueSets
        End Get
    End Property
    ''' <summary>
    ''' SetSolutions passes this to CalculateSolution for each value set, so solutions reflect a
    ''' change only after ExerciseSetUpdate or a regeneration.
    ''' </summary>
    Private _ratioAs As RatioConversionsRatioAsEnumeration = RatioConversionsRatioAsEnumeration.PartToWhole
    <ComponentModel.Browsable(True)>
    <VisualHint.SmartPropertyGrid.PropertyValueDisplayedAs("Part to Whole", "Part to Part")>
    Public Property RatioAs As RatioConversionsRatioAsEnumeration
        Get
            Return Me._ratioAs
        End Get
        Set(ByVal Value As RatioConversionsRatioAsEnumeration)
            Me._ratioAs = Value
        End Set
    End Property
    ''' <summary>
    ''' RangeLow and RangeHigh bound every drawn denominator and numerator, and GenerateNewData
    ''' reads both before drawing. Each is validated 1 to 99 on its own, with no check between them
    ''' here.
    ''' </summary>
    Private _rangeHigh As Integer = 10
    <ComponentModel.Browsable(True)>
    <VisualHint.SmartPropertyGrid.PropertyValidator(GetType(VisualHint.SmartPropertyGrid.PropertyValidatorMinMax), 1, 99)>
    Public Property RangeHigh As Integer
        Get
            Return Me._rangeHigh
        End Get
        Set(ByVal Value As Integer)
            Me._rangeHigh = Value
        End Set
    End Property
    Private _rangeLow As Integer = 1
    <ComponentModel.Browsable(True)>
    <VisualHint.SmartPropertyGrid.PropertyValidator(GetType(VisualHint.SmartPropertyGrid.PropertyValidatorMinMax), 1, 99)>
    Public Property RangeLow As Integer
        Get
            Return Me._rangeLow
        End Get
        Set(ByVal Value As Integer)
            Me._rangeLow = Value
        End Set
    End Property
    Private _distribution As Enumerations.DistributionEnumeration = Enumerations.DistributionEnumeration.Balanced
    <ComponentModel.Browsable(True)>
    <VisualHint.SmartPropertyGrid.PropertyValueDisplayedAs("Normal", "Balanced")>
    Public Property Distribution As Enumerations.DistributionEnumeration
        Get
            Return Me._distribution
        End Get
        Set(ByVal Value As Enumerations.DistributionEnumeration)
            Me._distribution = Value
        End Set
    End Property
    ''' <summary>
    ''' Table width in hundredths of an inch, passed to each exercise's RefreshStructureFormat; for
    ''' example, 300 gives a three-inch table.
    ''' </summary>
    Private _tableWidth As Integer = 300
    <ComponentModel.Browsable(True)>
    <VisualHint.SmartPropertyGrid.PropertyValidator(GetType(VisualHint.SmartPropertyGrid.PropertyValidatorMinMax), 200, 1400)>
    Public Property TableWidth As Integer
        Get
            Return Me._tableWidth
        End Get
        Set(ByVal Value As Integer)
            Me._tableWidth = Value
        End Set
    End Property
    ''' <summary>
    ''' The four column titles pass straight through RefreshStructure to each table. Their Refresh
    ''' tag in GetProperties means an edit only reformats and does not draw new data.
    ''' </summary>
    Private _colTitleRatio As String = "Ratio"
    <ComponentModel.Browsable(True)>
    Public Property ColTitleRatio As String
        Get
            Return Me._colTitleRatio
        End Get
        Set(ByVal Value As String)
            Me._colTitleRatio = Value
        End Set
    End Property
    Private _colTitlePercent As String = "Percent"
    <ComponentModel.Browsable(True)>
    Public Property ColTitlePercent As String
        Get
            Return Me._colTitlePercent
        End Get
        Set(ByVal Value As String)
            Me._colTitlePercent = Value
        End Set
    End Property
    Private _colTitleFraction As String = "Fraction"
    <ComponentModel.Browsable(True)>
    Public Property ColTitleFraction As String
        Get
            Return Me._colTitleFraction
        End Get
        Set(ByVal Value As String)
            Me._colTitleFraction = Value
        End Set
    End Property
    Private _colTitleDecimal As String = "Decimal"
    <ComponentModel.Browsable(True)>
    Public Property ColTitleDecimal As String
        Get
            Return Me._colTitleDecimal
        End Get
        Set(ByVal Value As String)
            Me._colTitleDecimal = Value
        End Set
    End Property
    ''' <summary>
    ''' Builds the property grid page in a fixed order: base initial properties, then the generation
    ''' settings, then a Table subcategory, then the base final properties. Properties that change
    ''' the data are tagged ExerciseSetGenerate and table appearance settings are tagged Refresh, so
    ''' the host can decide how much to rebuild after an edit.
    ''' </summary>
    Public Overrides Sub GetProperties(ByVal propGrid As VisualHint.SmartPropertyGrid.PropertyGrid)
        If propGrid Is Nothing Then Throw New ArgumentNullException("propGrid")
        Dim propEnum As VisualHint.SmartPropertyGrid.PropertyEnumerator = Nothing
        Dim subCategoryEnum As VisualHint.SmartPropertyGrid.PropertyEnumerator = Nothing
        Dim subSubCategoryEnum As VisualHint.SmartPropertyGrid.PropertyEnumerator = Nothing
        ' Document category properties
        propEnum = MyBase.GetInitialProperties(propGrid)
        subSubCategoryEnum = propGrid.AppendProperty(propEnum, 5, "Number of Conversions", Me, NameOf(Me.NumberOfConversions), "")
        subSubCategoryEnum.Property.Feel = propGrid.GetRegisteredFeel("editupdown")
        subSubCategoryEnum.Property.Tag = Enumerations.PropertyTagEnumeration.ExerciseSetGenerate
        subSubCategoryEnum.Property.Comment = "Sets the number of conversions in each exercise. Range 1 to 20."
        subSubCategoryEnum = propGrid.AppendProperty(propEnum, 3, "Ratio As", Me, NameOf(Me.RatioAs), "")
        subSubCategoryEnum.Property.Feel = propGrid.GetRegisteredFeel("radiobutton")
        subSubCategoryEnum.Property.Value.Look = New VisualHint.SmartPropertyGrid.PropertyRadioButtonLook
        ' One row per radio option: Ratio As has two displayed strings, so its editor is two rows
        ' tall.
        subSubCategoryEnum.Property.HeightMultiplier = subSubCategoryEnum.Property.Value.GetDisplayedValues.Length
        subSubCategoryEnum.Property.Comment = "Determines whether ratio is a part-to-whole comparison (compare the first part to the whole) or a part-to-part comparison (compare the first part to the second part)."
        subSubCategoryEnum.Property.Tag = Enumerations.PropertyTagEnumeration.ExerciseSetGenerate
        subSubCategoryEnum = propGrid.AppendProperty(propEnum, 3, "Displayed Values", Me, NameOf(Me.DisplayedValues), "")
        subSubCategoryEnum.Property.Feel = propGrid.GetRegisteredFeel("radiobutton")
        subSubCategoryEnum.Property.Value.Look = New VisualHint.SmartPropertyGrid.PropertyRadioButtonLook
        ' Displayed Values has five displayed strings, so this editor is five rows tall.
        subSubCategoryEnum.Property.HeightMultiplier = subSubCategoryEnum.Property.Value.GetDisplayedValues.Length
        subSubCategoryEnum.Property.Comment = "Sets which values are provided in the table. "
        subSubCategoryEnum.Property.Tag = Enumerations.PropertyTagEnumeration.ExerciseSetGenerate
        subSubCategoryEnum = propGrid.AppendProperty(propEnum, 1, "Values Range High", Me, NameOf(Me.RangeHigh), "")
        subSubCategoryEnum.Property.Comment = "Sets the high end of the number value range. Valid values: 1 to 99"
        subSubCategoryEnum.Property.Tag = Enumerations.PropertyTagEnumeration.ExerciseSetGenerate
        subSubCategoryEnum = propGrid.AppendProperty(propEnum, 1, "Values Range Low", Me, NameOf(Me.RangeLow), "")
        subSubCategoryEnum.Property.Comment = "Sets the low end of the number value range. Valid values: 1 to 99"
        subSubCategoryEnum.Property.Tag = Enumerations.PropertyTagEnumeration.ExerciseSetGenerate
        ' Sub Category properties
        subCategoryEnum = propGrid.AppendSubCategory(propEnum, 1, "Table")
        subSubCategoryEnum = propGrid.AppendProperty(subCategoryEnum, 5, "Table Width", Me, NameOf(Me.TableWidth), "")
        subSubCategoryEnum.Property.Feel = propGrid.GetRegisteredFeel("editupdown")
        subSubCategoryEnum.Property.Comment = "Sets the width of the conversion table in 100ths of an inch (25 = 1/4 inch, 40 = 1 cm). Valid values: 200 - 1400"
        subSubCategoryEnum.Property.Tag = Enumerations.PropertyTagEnumeration.Refresh
        subSubCategoryEnum = propGrid.AppendProperty(subCategoryEnum, 1, "Column Title - Ratio", Me, NameOf(Me.ColTitleRatio), "")
        subSubCategoryEnum.Property.Comment = "Sets the title of the ratio column."
        subSubCategoryEnum.Property.Tag = Enumerations.PropertyTagEnumeration.Refresh
        subSubCategoryEnum = propGrid.AppendProperty(subCategoryEnum, 1, "Column Title - Fraction", Me, NameOf(Me.ColTitleFraction), "")
        subSubCategoryEnum.Property.Comment = "Sets the title of the fraction column."
        subSubCategoryEnum.Property.Tag = Enumerations.PropertyTagEnumeration.Refresh
        subSubCategoryEnum = propGrid.AppendProperty(subCategoryEnum, 1, "Column Title - Percent", Me, NameOf(Me.ColTitlePercent), "")
        subSubCategoryEnum.Property.Comment = "Sets the title of the percent column."
        subSubCategoryEnum.Property.Tag = Enumerations.PropertyTagEnumeration.Refresh
        subSubCategoryEnum = propGrid.AppendProperty(subCategoryEnum, 1, "Column Title - Decimal", Me, NameOf(Me.ColTitleDecimal), "")
        subSubCategoryEnum.Property.Comment = "Sets the title of the decimal column."
        subSubCategoryEnum.Property.Tag = Enumerations.PropertyTagEnumeration.Refresh
        MyBase.GetFinalProperties(propGrid)
    End Sub
    ''' <summary>
    ''' Sets the defaults for a new set: two exercises, no answer bank, no answer lines and no
    ''' background grid. Title reuses the Name assigned just above, so the order of those two lines
    ''' matters.
    ''' </summary>
    Public Sub New()
        MyBase.New()
        Me.ElementName = "RatioPercent.RatioConversions"
        Me.Name = "Ratio Conversions"
        Me.NumberOfExercises = 2
        Me.Instructions.Text = "Provide the conversions for each ratio."
        Me.Title.Text = Me.Name
        Me.HasAnswerBank = False
        Me.Appearance.HasAnswerLines = False
        Me.Appearance.HasBackgroundGrid = False
    End Sub
    ''' <summary>
    ''' Full regeneration, and the order matters: new ratios first, then their conversions, then
    ''' hiding, then one exercise per value set, then each exercise's table built from its ratios.
    ''' RefreshStructure is not called here.
    ''' </summary>
    Public Overrides Sub ExerciseSetGenerate()
        Me.GenerateNewData()
        Me.SetSolutions()
        Me.SetOptions()
        Me.CreateExercises()
        Me.CreateStructure()
        MyBase.ExerciseSetGenerate()
    End Sub
    ''' <summary>
    ''' After loading, ValueSets already hold the saved ratios, so nothing is drawn. Exercises and
    ''' tables are rebuilt from them, then formatted and measured before the base class gets the
    ''' width.
    ''' </summary>
    Public Overrides Sub SetupAfterOpen(ByVal width As Integer)
        Me.CreateExercises()
        Me.CreateStructure()
        Me.RefreshStructure()
        MyBase.SetupAfterOpen(width)
    End Sub
    ''' <summary>
    ''' Base refresh first, then every table is reformatted and re-measured with the current
    ''' appearance and table settings.
    ''' </summary>
    Public Overrides Sub Refresh()
        MyBase.Refresh()
        Me.RefreshStructure()
    End Sub
    ''' <summary>
    ''' Recalculates solutions and hidden values on the existing ratios without drawing new ones,
    ''' for option changes that keep the same problems.
    ''' </summary>
    Public Overrides Sub ExerciseSetUpdate()
        Me.SetSolutions()
        Me.SetOptions()
        MyBase.ExerciseSetUpdate()
    End Sub
    ''' <summary>
    ''' Draws fresh random ratios. For each exercise it builds NumberOfConversions ratios, and each
    ''' ratio gets up to 1001 draws (attempts 0 to 1000) to find one not already in that value set.
    ''' The denominator comes from low..high and the numerator from low..denominator, so no ratio
    ''' exceeds 1. Example with low 1 and high 10: a denominator draw of 4 leaves numerators 1 to 4,
    ''' giving 1/4, 2/4, 3/4 or 4/4.
    ''' </summary>
    Public Overrides Sub GenerateNewData()
        ' Generate the data
        Dim numerator As Integer
        Dim denominator As Integer
        Dim low As Integer = Me.RangeLow
        Dim high As Integer = Me.RangeHigh
        Dim ratioValue As RatioValue
        Dim valueSet As RatioConversionsValueSet
        ' Ensure parameters are valid:
        low = MyMath.Utilities.CheckMinValue(low, high)
        ' Create new value sets (problems)
        Me.ValueSets.Clear()
        ' Reset for each generation; it counts ratios kept as duplicates after all attempts ran
        ' out.
        Me.DuplicateCount = 0
        For index As Integer = 0 To Me.NumberOfExercises - 1
            valueSet = New RatioConversionsValueSet
            ' Tracks the single allowed ratio whose parts are equal, such as 4/4; it is reset for
            ' each exercise.
            Dim hasOneToOneRatio As Boolean = False
            For i = 0 To Me.NumberOfConversions - 1
                ' Attempts restarts for every ratio, so the draw limit applies per ratio, not per
                ' exercise.
                Dim attempts As Integer = 0
                Do
                    ratioValue = New RatioValue
                    denominator = FormWorkspace.MyRandom.Next(low, high + 1)
                    numerator = FormWorkspace.MyRandom.Next(low, denominator + 1)
                    ratioValue.Fraction = New Fractions.Fraction(numerator, denominator, 0)
                    ' At most one ratio with equal numerator and denominator is kept per exercise.
                    ' A second one skips the duplicate check and is redrawn, but the draw still
                    ' counts as an attempt. On the last attempt it goes through the duplicate check.
                    If ratioValue.Fraction.Numerator = ratioValue.Fraction.Denominator Then
                        If hasOneToOneRatio = False Then
                            hasOneToOneRatio = True
                        ElseIf attempts < 1000 Then
                            GoTo getAnotherPartOfProblem
                        End If
                    End If
                    ' Check for duplicate
                    If Not IsDuplicate(ratioValue, valueSet.RatioValues) Then
                        ' not duplicate
                        valueSet.RatioValues.Add(ratioValue)
                        Exit Do
                    Else ' duplicate
                        ' On the final attempt the duplicate is kept anyway and counted, so each
                        ' value set always ends with exactly NumberOfConversions ratios.
                        If attempts = 1000 Then
                            valueSet.RatioValues.Add(ratioValue)
                            Me.DuplicateCount = Me.DuplicateCount + 1
                            Exit Do
                        End If
                    End If
' Both a redrawn extra equal-parts ratio and a rejected duplicate land here to count the attempt
' before the loop test.
getAnotherPartOfProblem:
                    attempts = attempts + 1
                Loop While attempts <= 1000
            Next
            Me.ValueSets.Add(valueSet)
        Next
        ' This only turns ShowDuplicates on; a generation with no duplicates leaves its previous
        ' value as it was.
        If Me.DuplicateCount > 0 Then
            Me.ShowDuplicates = True
        End If
    End Sub
    ''' <summary>
    ''' A duplicate has the same stored numerator and denominator as a ratio already in the list.
    ''' The scan is linear, so each check costs one pass over the value set built so far.
    ''' </summary>
    Private Shared Function IsDuplicate(ByVal ratioValue As RatioValue, ByVal ratioValues As MyCollections.TCollection(Of RatioValue)) As Boolean
        For index As Integer = 0 To ratioValues.Count - 1
            If ratioValues.Item(index).Fraction.Numerator = ratioValue.Fraction.Numerator And ratioValues.Item(index).Fraction.Denominator = ratioValue.Fraction.Denominator Then
                Return True
            End If
        Next
        Return False
    End Function
    ''' <summary>
    ''' Applies DisplayedValues to every ratio in every value set; it runs after SetSolutions in
    ''' both ExerciseSetGenerate and ExerciseSetUpdate.
    ''' </summary>
    Private Sub SetOptions()
        For Each valueSet As RatioConversionsValueSet In Me.ValueSets
            valueSet.HideValues(Me.DisplayedValues)
        Next
    End Sub
    ''' <summary>
    ''' Each value set numbers its ratios from 1 and computes their conversions using RatioAs.
    ''' </summary>
    Private Sub SetSolutions()
        For Each valueSet As RatioConversionsValueSet In Me.ValueSets
            valueSet.CalculateSolution(Me.RatioAs)
        Next
    End Sub
    ''' <summary>
    ''' Replaces Items with one new exercise per value set and gives each its position as
    ''' ExerciseIndex. As its constructor shows, the exercise holds the value set itself, not a
    ''' copy.
    ''' </summary>
    Public Sub CreateExercises()
        Dim index As Integer
        Dim Exer As RatioConversionsExercise
        ' Clear items just in case.
        Me.Items.Clear()
        For index = 0 To Me.ValueSets.Count - 1
            Exer = New RatioConversionsExercise(Me.ValueSets.Item(index))
            Exer.ExerciseIndex = index
            Me.Items.Add(Exer)
        Next
    End Sub
    ''' <summary>
    ''' Builds each exercise's table rows from its ratios. Call it after CreateExercises, since it
    ''' only walks the current Items.
    ''' </summary>
    Public Sub CreateStructure()
        For Each exercise As Items.Exercise In Me.Items
            exercise.CreateStructure()
        Next
    End Sub
    ''' <summary>
    ''' Every item must be a RatioConversionsExercise, because the For Each casts each item to that
    ''' type.
    ''' </summary>
    Public Sub RefreshStructure()
        ' Now Format
        For Each exercise As RatioConversionsExercise In Me.Items
            ' Font, colors, width and the four titles go to the table; when the font is missing,
            ' the exercise substitutes a 12-point sans-serif one.
            exercise.RefreshStructureFormat(Me.Appearance.MyFont, Me.Appearance.MyColor,
                                            Me.Appearance.MyKeyColor, Me.TableWidth,
                                            Me.ColTitleRatio, Me.ColTitleFraction, Me.ColTitlePercent, Me.ColTitleDecimal)
            exercise.RefreshExerciseNumber(Me.Numbering.MyFont, Me.Numbering.MyColor)
        Next
        ' Finally, Calculate dimensions
        ' important to do here for each
        ' exercise, so its done after
        ' all exercises have been initialized
        ' and loaded with structure and data.
        For Each exercise As RatioConversionsExercise In Me.Items
            exercise.CalculateDimensions()
        Next
    End Sub
    ''' <summary>
    ''' Reorders value sets and exercises with one scrambled index list, so each value set stays at
    ''' the same position as the exercise built from it. Items must hold as many entries as
    ''' ValueSets, as CreateExercises leaves it. Both lists are refilled in place, keeping the same
    ''' collection objects.
    ''' </summary>
    Public Overrides Sub Shuffle()
        Dim newValueSets As New MyCollections.TCollection(Of RatioConversionsValueSet)
        Dim newItems As New Items.ItemCollection
        Dim indexes As MyCollections.TCollection(Of Integer) = MyMath.Utilities.GetScrambledIntegers(Me.ValueSets.Count)
        Dim index As Integer
        ' Make copies into temporary lists.
        For index = 0 To Me.ValueSets.Count - 1
            newValueSets.Add(Me.ValueSets.Item(indexes.Item(index)))
            newItems.Add(Me.Items.Item(indexes.Item(index)))
        Next
        ' Now fill the original objects
        ' with the scrambled lists
        Me.ValueSets.Clear()
        Me.Items.Clear()
        For Each valueSet As RatioConversionsValueSet In newValueSets
            Me.ValueSets.Add(valueSet)
        Next
        For Each item As Items.Item In newItems
            Me.Items.Add(item)
        Next
    End Sub
    ''' <summary>
    ''' Writes an element named by ElementName holding the General properties, the base content and
    ''' a ValueSets element with one child per value set. ReadElement depends on this layout: it
    ''' finds ValueSets by name and reads each of its child elements as a value set.
    ''' </summary>
    Public Overrides Function WriteElement(writer As Xml.XmlWriter) As Xml.XmlWriter
        If writer Is Nothing Then Throw New ArgumentNullException(NameOf(writer))
        writer.WriteStartElement(Me.ElementName, "http://www.zallalor.com")
        writer = XmlUtilities.WriteProperties(writer, Me, "General")
        writer = MyBase.WriteElement(writer)
        writer.WriteStartElement("ValueSets", "http://www.zallalor.com")
        For Each valueSet As RatioConversionsValueSet In Me.ValueSets
            writer = valueSet.WriteXml(writer)
        Next
        writer.WriteEndElement()
        writer.WriteEndElement()
        Return writer
    End Function
    ''' <summary>
    ''' Saves settings only, with no value sets, so options can be reapplied without carrying the
    ''' generated ratios.
    ''' </summary>
    Public Overrides Function WriteOptions(writer As Xml.XmlWriter) As Xml.XmlWriter
        If writer Is Nothing Then Throw New ArgumentNullException(NameOf(writer))
        writer = XmlUtilities.WriteProperties(writer, Me, "General")
        writer = MyBase.WriteOptions(writer)
        Return writer
    End Function
    ''' <summary>
    ''' Reads settings and base content, then the first ValueSets descendant. Each child element
    ''' becomes a new value set appended to ValueSets, which is not cleared first. A null iterator
    ''' leaves the object unchanged.
    ''' </summary>
    Public Overrides Sub ReadElement(iterator As Xml.XPath.XPathNodeIterator)
        If iterator IsNot Nothing Then
            XmlUtilities.ReadProperties(iterator, Me, "General", False)
            MyBase.ReadElement(iterator)
            Dim valueSetsIterator As Xml.XPath.XPathNodeIterator = iterator.Current.SelectDescendants("ValueSets", "http://www.zallalor.com", True)
            Dim valueSetIterator As Xml.XPath.XPathNodeIterator
            Dim valueSet As RatioConversionsValueSet
            ' Moves onto the first ValueSets match; its element children are the saved valueSet
            ' elements.
            valueSetsIterator.MoveNext()
            valueSetsIterator = valueSetsIterator.Current.SelectChildren(Xml.XPath.XPathNodeType.Element)
            If valueSetsIterator.Count > 0 Then
                Do While valueSetsIterator.MoveNext()
                    valueSet = New RatioConversionsValueSet
                    ' Each value set receives an unadvanced iterator over the valueSet element's
                    ' children and navigates down from there itself.
                    valueSetIterator = valueSetsIterator.Current.SelectChildren(Xml.XPath.XPathNodeType.Element)
                    valueSet.ReadXml(valueSetIterator)
                    Me.ValueSets.Add(valueSet)
                Loop
            End If
        End If
    End Sub
    Public Overrides Sub ReadOptions(iterator As Xml.XPath.XPathNodeIterator)
        If iterator IsNot Nothing Then
            XmlUtilities.ReadProperties(iterator, Me, "General", False)
            MyBase.ReadOptions(iterator)
        End If
    End Sub
    ''' <summary>
    ''' Returns True only for an exercise of this type whose Edit reports a change. The answer bank
    ''' is then updated at that exercise's index with its solution text.
    ''' </summary>
    Public Overrides Function EditItem(item As Items.Item) As Boolean
        If item Is Nothing Then Return False
        If item.ItemType = Enumerations.ItemTypeEnumeration.Exercise Then
            Dim exercise As RatioConversionsExercise = TryCast(item, RatioConversionsExercise)
            If exercise IsNot Nothing Then
                If exercise.Edit Then
                    Me.AnswerBank.ChangeAnswerBank(exercise.ExerciseIndex, exercise.AcquireStringSolution)
                    Return True
                End If
            End If
        End If
        Return False
    End Function
    ''' <summary>
    ''' MemberwiseClone alone would leave both objects sharing one ValueSets list, so the list is
    ''' replaced with its clone before the base class copies its own members onto the result.
    ''' </summary>
    Public Overrides Function Clone() As Object
        Dim clonedObject As RatioConversions = DirectCast(Me.MemberwiseClone, RatioConversions)
        clonedObject._valueSets = DirectCast(Me.ValueSets.Clone(), MyCollections.TCollection(Of RatioConversionsValueSet))
        clonedObject = CType(MyBase.Clone(clonedObject), RatioConversions)
        Return clonedObject
    End Function
End Class
End Namespace
