''' <summary>
''' Builds worksheets of two-number multiplication exercises. The generator fills each number group
''' with a multiplicand and a multiplier. These come either from configurable ranges or, with
''' regrouping on, as a single-digit multiplier whose digit products never exceed nine. Each group
''' gets up to 1001 tries to avoid a duplicate pair, then is wrapped in an exercise that computes
''' and formats its product; a confirmed edit pushes the new answer into the answer bank at the
''' exercise's index. Settings, numbers and hidden values are saved to and read from XML and shown
''' in a property grid, with multiplicand and multiplier settings held in two small cloneable
''' classes.
''' </summary>
Public Class BasicMultiplicationExercise
    Inherits BasicOperationsExercise

    Public Sub New(numberGroup As MyMath.NumberGroup)
        MyBase.New(numberGroup)
    End Sub

    ''' <summary>
    ''' Expects the group to hold at least two numbers; only the first two are multiplied, and the
    ''' first number's currency is carried to the solution. The decimal places are measured on the
    ''' product itself rather than derived from the factors' places.
    ''' </summary>
    Public Overrides Sub CalculateSolution()
        Operation = PossibleOperations.Multiplication

        Dim number1 As MyMath.Number = NumberGroup.Numbers(0)
        Dim number2 As MyMath.Number = NumberGroup.Numbers(1)

        NumberGroup.Solution.DecimalValue = number1.DecimalValue * number2.DecimalValue
        NumberGroup.Solution.Currency = NumberGroup.Numbers(0).Currency
        NumberGroup.Solution.DecimalPlaces = MyMath.Utilities.GetNumberOfDecimalPlaces(NumberGroup.Solution.DecimalValue)

        ' Padding is on only for vertically oriented groups, and it is set before SetFormatting is
        ' called so that formatting sees the current orientation.
        If NumberGroup.VerticalOrientation = True Then
            NumberGroup.Solution.DecimalPadding = True
        Else
            NumberGroup.Solution.DecimalPadding = False
        End If
        NumberGroup.Solution.SetFormatting()
    End Sub

    ''' <summary>
    ''' Shows a modal editor with one text box per number, prefilled with its current decimal value.
    ''' On OK each number is rebuilt from its box, the solution is recomputed and True is returned;
    ''' on cancel nothing changes and False is returned. The Using block disposes the editor on both
    ''' paths, including the early Return.
    ''' </summary>
    Public Overrides Function Edit() As Boolean
        Using editorUI As New BasicMultiplicationEditor
        editorUI.GroupBox1.Text = ExerciseNumber.Text

        ' Starts at zero, so the i-th number maps to TextBoxArray(i); the editor must offer at
        ' least as many boxes as the group has numbers.
        Dim index As Integer
        For Each number In NumberGroup.Numbers
            editorUI.TextBoxArray(index).Text = CStr(number.DecimalValue)
            editorUI.TextBoxArray(index).Enabled = True
            index += 1
        Next

        Dim result As DialogResult = editorUI.ShowDialog()

        If result = System.Windows.Forms.DialogResult.OK Then
            index = 0
            For Each number In NumberGroup.Numbers
                ' An empty box resets the number to zero. Otherwise the typed decimal is split
                ' into its count of decimal places and the value with the decimals removed, which
                ' is what GeneratedValue stores. CDec throws on text that is not a number.
                If editorUI.TextBoxArray(index).Text <> String.Empty Then
                    Dim d As Decimal = CDec(editorUI.TextBoxArray(index).Text)
                    number.DecimalPlaces = MyMath.Utilities.GetNumberOfDecimalPlaces(d)
                    number.GeneratedValue = MyMath.Utilities.RemoveDecimals(d)
                Else
                    number.GeneratedValue = 0
                End If
                number.ModifiedValue = CDec(number.GeneratedValue)
                number.SetDecimalFormatting()

                index += 1
            Next
            ' Recomputes the product from the edited numbers; EditItem reads the new formatted
            ' solution right after this returns True.
            Me.CalculateSolution()
            Return True
        End If
        End Using

        Return False
    End Function
    ''' <summary>
    ''' MemberwiseClone gives a shallow copy that still shares the number group reference; that copy
    ''' is passed to the base Clone, whose result is returned.
    ''' </summary>
    Public Overrides Function Clone() As Object
        Dim exercise As BasicMultiplicationExercise = CType(Me.MemberwiseClone(), BasicMultiplicationExercise)

        exercise = CType(MyBase.Clone(exercise), BasicMultiplicationExercise)

        Return exercise
    End Function
End Class
Public Class BasicMultiplication
    Inherits BasicOperations

    Private _multiplicand As New BasicMultiplicationMultiplicand
    Private _multiplier As New BasicMultiplicationMultiplier
    ''' <summary>
    ''' Any value other than None makes GenerateNumberPairs skip the multiplicand and multiplier
    ''' ranges and distributions and call SetRegrouping instead.
    ''' </summary>
    Private _regrouping As Enumerations.RegroupingMultiplicationEnumeration

    Public Property Multiplicand As BasicMultiplicationMultiplicand
        Get
            Return _multiplicand
        End Get
        Set(value As BasicMultiplicationMultiplicand)
            _multiplicand = value
        End Set
    End Property
    Public Property Multiplier As BasicMultiplicationMultiplier
        Get
            Return _multiplier
        End Get
        Set(value As BasicMultiplicationMultiplier)
            _multiplier = value
        End Set
    End Property
    ''' <summary>
    ''' These four labels are what the grid shows for the enumeration's values; their count also
    ''' sets the row height in GetProperties.
    ''' </summary>
    <VisualHint.SmartPropertyGrid.PropertyValueDisplayedAs("Off", "2 x 1", "3 x 1", "4 x 1")>
    <ComponentModel.Browsable(True)>
    Public Property Regrouping As Enumerations.RegroupingMultiplicationEnumeration
        Get
            Return _regrouping
        End Get
        Set(value As Enumerations.RegroupingMultiplicationEnumeration)
            _regrouping = value
        End Set
    End Property
    ''' <summary>
    ''' Builds the grid in a fixed order: the base class's secondary properties, the regrouping
    ''' choice, then the multiplicand and multiplier subcategories under that same category, and
    ''' finally the base class's closing properties. Every property added here is tagged
    ''' ExerciseSetGenerate.
    ''' </summary>
    Public Overrides Sub GetProperties(propGrid As VisualHint.SmartPropertyGrid.PropertyGrid)
        If propGrid Is Nothing Then Throw New ArgumentNullException(NameOf(propGrid))
        Dim mainEnum As VisualHint.SmartPropertyGrid.PropertyEnumerator = Nothing
        Dim enumProperty As VisualHint.SmartPropertyGrid.PropertyEnumerator = Nothing

        mainEnum = GetSecondaryProperties(propGrid)

        'Regrouping
        enumProperty = propGrid.AppendProperty(mainEnum, 3, "No Regrouping", Me, "Regrouping", "")
        enumProperty.Property.Feel = propGrid.GetRegisteredFeel("radiobutton")
        enumProperty.Property.Value.Look = New VisualHint.SmartPropertyGrid.PropertyRadioButtonLook
        ' Height is multiplied by the number of displayed values so each radio button gets its own
        ' row; for Regrouping that is four.
        enumProperty.Property.HeightMultiplier = enumProperty.Property.Value.GetDisplayedValues().Length
        enumProperty.Property.Comment = "Specifies no-regrouping exercises with a single digit multiplier. Will override range settings for multiplicand and multiplier."
        enumProperty.Property.Tag = Enumerations.PropertyTagEnumeration.ExerciseSetGenerate

        Multiplicand.GetProperties(propGrid, mainEnum, "Multiplicand")
        Multiplier.GetProperties(propGrid, mainEnum, "Multiplier")

        GetFinalProperties(propGrid)
    End Sub

    ''' <summary>
    ''' Sets the element name WriteElement uses and makes the display name the default title.
    ''' </summary>
    Public Sub New()
        ElementName = "BasicMultiplication"
        Me.Name = "Basic Multiplication"
        Instructions.Text = My.Resources.Resources.InstructionsMultiplication
        Title.Text = Name
    End Sub

    ''' <summary>
    ''' Discards all existing groups and creates NumberOfExercises groups of two blank numbers,
    ''' which GenerateNumberPairs then fills in place; a count of zero or less leaves the set empty.
    ''' </summary>
    Public Overrides Sub GenerateNewData()
        NumberSet.Groups.Clear()
        For i As Integer = 0 To NumberOfExercises - 1
            Dim numberGroup = New MyMath.NumberGroup
            Dim number = New MyMath.Number
            numberGroup.Numbers.Add(number)
            number = New MyMath.Number
            numberGroup.Numbers.Add(number)
            NumberSet.Groups.Add(numberGroup)
        Next

        Me.GenerateNumberPairs()
    End Sub

    ''' <summary>
    ''' Fills each existing group with a multiplicand and multiplier, trying up to 1001 times per
    ''' group for a pair that CheckForDuplicates does not reject. A group still duplicated after the
    ''' last try keeps that pair and is counted in DuplicateCount.
    ''' </summary>
    Private Sub GenerateNumberPairs()
        'These are the local variables that we will be referencing.
        Dim multiplicandRangeLow As Integer = Multiplicand.RangeLow
        Dim multiplierRangeLow As Integer = Multiplier.RangeLow
        Dim multiplicandRangeHigh As Integer = Multiplicand.RangeHigh
        Dim multiplierRangeHigh As Integer = Multiplier.RangeHigh
        Dim multiplicandDistribution As Enumerations.DistributionEnumeration = Multiplicand.Distribution
        Dim multiplierDistribution As Enumerations.DistributionEnumeration = Multiplier.Distribution

        'To make sure that we can handle whatever values we are given.
        DuplicateCount = 0

        ' Each low bound is passed through CheckMinValue with its high bound before the ranges and
        ' domains are built; the high bounds are used as read.
        multiplicandRangeLow = MyMath.NumberSet.CheckMinValue(multiplicandRangeLow, multiplicandRangeHigh)
        multiplierRangeLow = MyMath.NumberSet.CheckMinValue(multiplierRangeLow, multiplierRangeHigh)


        Dim numberGroup As MyMath.NumberGroup
        Dim number1 As MyMath.Number
        Dim number2 As MyMath.Number
        Dim i As Integer

        'Create the domains for the number pool.
        Dim multiplicandDomain As MyCollections.TCollection(Of MyMath.DigitRange) = MyMath.Utilities.SetRanges(multiplicandRangeLow, multiplicandRangeHigh)
        Dim multiplierDomain As MyCollections.TCollection(Of MyMath.DigitRange) = MyMath.Utilities.SetRanges(multiplierRangeLow, multiplierRangeHigh)

        ' Position of the current group in NumberSet.Groups, handed to CheckForDuplicates along
        ' with the group.
        Dim index As Integer = 0
        For Each numberGroup In NumberSet.Groups
            'Define the numbers in the group.
            number1 = numberGroup.Numbers(0)
            number2 = numberGroup.Numbers(1)

            ' At most 1001 tries (0 to 1000 inclusive). Each try redraws the whole pair, so a
            ' retry never keeps either number from the previous try.
            For i = 0 To 1000
                If Regrouping <> Enumerations.RegroupingMultiplicationEnumeration.None Then
                    ' Here the ranges and distributions are ignored. The GeneratedValue properties
                    ' are passed ByRef, which Visual Basic handles by copying the results back
                    ' into the properties after the call.
                    SetRegrouping(number1.GeneratedValue, number2.GeneratedValue)
                Else
                    number1.GeneratedValue = MyMath.Utilities.GetRandomLong(multiplicandRangeLow, multiplicandRangeHigh, multiplicandDistribution, multiplicandDomain)
                    number2.GeneratedValue = MyMath.Utilities.GetRandomLong(multiplierRangeLow, multiplierRangeHigh, multiplierDistribution, multiplierDomain)
                End If
                If NumberSet.CheckForDuplicates(index, numberGroup) = False Then
                    Exit For
                Else
                    ' Only the final try counts a duplicate, so DuplicateCount grows by at most
                    ' one per group.
                    If i = 1000 Then
                        DuplicateCount += 1
                    End If
                End If
            Next
            index += 1
        Next

        ' ShowDuplicates is only set to True here, never cleared.
        If DuplicateCount > 0 Then ShowDuplicates = True
    End Sub

    ''' <summary>
    ''' Builds a one-digit multiplier and a multiplicand of 2, 3 or 4 digits whose every digit times
    ''' the multiplier is at most 9, so no column of the product carries. Example: multiplier 3
    ''' gives digits 0 to 3, such as 213 × 3 = 639.
    ''' </summary>
    Private Sub SetRegrouping(ByRef firstNumber As Long, ByRef secondNumber As Long)
        'Modified on 4/26/10
        'To resolve the problem of constantly getting the same digit for the multiplicand in 3x1 and 4x1 digit exercises.
        'We now get a new value for 'multiplierDigit', when the old value is equal to 1 or 5.
        Dim multiplierDigit As Integer = FormWorkspace.MyRandom.Next(1, 6)
        ' Next(1, 6) returns 1 to 5. A 1 gets one reroll, and a 5 gets one more, including a 5
        ' produced by that reroll. Both become less likely but can still occur.
        If multiplierDigit = 1 Then multiplierDigit = FormWorkspace.MyRandom.Next(1, 6)
        If multiplierDigit = 5 Then multiplierDigit = FormWorkspace.MyRandom.Next(1, 6)
        ' Integer division gives the largest digit that keeps digit × multiplier within 9: 1→9,
        ' 2→4, 3→3, 4→2, 5→1.
        Dim highestDigit As Integer = 9 \ multiplierDigit
        'Establish the number of digits in the multiplicand.
        Dim digitLimit As Integer
        Select Case Regrouping
            Case Enumerations.RegroupingMultiplicationEnumeration.TwoByOne
                digitLimit = 2
            Case Enumerations.RegroupingMultiplicationEnumeration.ThreeByOne
                digitLimit = 3
            Case Enumerations.RegroupingMultiplicationEnumeration.FourByOne
                digitLimit = 4
        End Select

        'Create the multiplicand.
        Dim multiplicand As Integer
        Dim digit As Integer
        Dim builder As New System.Text.StringBuilder
        For i As Integer = 0 To digitLimit - 1
            ' Next(highestDigit + 1) returns 0 through highestDigit inclusive.
            digit = FormWorkspace.MyRandom.Next(highestDigit + 1)
            ' Only the leading digit is redrawn until nonzero, which keeps the multiplicand at
            ' exactly digitLimit digits; inner digits may be 0. With multiplier 5 the digits can
            ' only be 0 or 1, so the leading digit is always 1.
            If i = 0 Then
                While digit = 0
                    digit = FormWorkspace.MyRandom.Next(highestDigit + 1)
                End While
            End If
            builder.Append(digit)
        Next
        ' With at most four digits the value is at most 9999 and fits in Integer.
        multiplicand = CInt(builder.ToString)
        firstNumber = multiplicand
        secondNumber = multiplierDigit
    End Sub

    ''' <summary>
    ''' Rebuilds Items from the current groups in order; ExerciseIndex is the group's position,
    ''' which EditItem later uses as the answer bank index.
    ''' </summary>
    Public Overrides Sub CreateExercises()
        Items.Clear()
        Dim exercise As BasicMultiplicationExercise
        For i As Integer = 0 To NumberSet.Groups.Count - 1
            exercise = New BasicMultiplicationExercise(NumberSet.Groups(i))
            exercise.CalculateSolution()
            exercise.ExerciseIndex = i
            Items.Add(exercise)
        Next
    End Sub

    ''' <summary>
    ''' Writes one element holding, in order: the general, multiplicand and multiplier settings, the
    ''' base class's data, an Exercises element with each exercise's own XML, and a HiddenValues
    ''' element with one value child per integer. All are in the namespace ReadElement searches.
    ''' </summary>
    Public Overrides Function WriteElement(writer As Xml.XmlWriter) As Xml.XmlWriter
        If writer Is Nothing Then Throw New ArgumentNullException(NameOf(writer))
        writer.WriteStartElement(ElementName, "http://www.zallalor.com")

        'Write properties
        writer = XmlUtilities.WriteProperties(writer, Me, "General")
        XmlUtilities.WriteProperties(writer, Multiplicand, "Multiplicand")
        XmlUtilities.WriteProperties(writer, Multiplier, "Multiplier")
        writer = MyBase.WriteElement(writer)

        'Write exercises
        writer.WriteStartElement("Exercises", "http://www.zallalor.com")

        Dim exercise As BasicMultiplicationExercise
        ' The loop variable is typed, so Items must contain only BasicMultiplicationExercise
        ' objects, as CreateExercises builds it; any other item raises InvalidCastException.
        For Each exercise In Items
            writer = exercise.WriteXml(writer)
        Next
        writer.WriteEndElement()

        'Write Hidden Values
        writer.WriteStartElement("HiddenValues", "http://www.zallalor.com")
        Dim wholeNumber As Integer
        For Each wholeNumber In HiddenValues
            writer.WriteElementString("value", CStr(wholeNumber))
        Next
        writer.WriteEndElement()

        ' Closes the element opened at the start; the writer itself stays with the caller.
        writer.WriteEndElement()
        Return writer
    End Function

    ''' <summary>
    ''' Writes the same settings as WriteElement but no exercises or hidden values. It opens no
    ''' element of its own, so the caller supplies the enclosing one.
    ''' </summary>
    Public Overrides Function WriteOptions(writer As Xml.XmlWriter) As Xml.XmlWriter
        If writer Is Nothing Then Throw New ArgumentNullException(NameOf(writer))

        'Write properties
        writer = XmlUtilities.WriteProperties(writer, Me, "General")
        XmlUtilities.WriteProperties(writer, Multiplicand, "Multiplicand")
        XmlUtilities.WriteProperties(writer, Multiplier, "Multiplier")
        writer = MyBase.WriteOptions(writer)

        Return writer
    End Function


    ''' <summary>
    ''' A Nothing iterator is ignored. Settings are read first; then number groups are appended to
    ''' NumberSet.Groups without clearing it, and hidden values are appended to HiddenValues. No
    ''' exercises or solutions are built here.
    ''' </summary>
    Public Overrides Sub ReadElement(iterator As Xml.XPath.XPathNodeIterator)
        If iterator Is Nothing Then
            Return
        End If

        'Read Properties
        XmlUtilities.ReadProperties(iterator, Me, "General", "MyProperties")
        XmlUtilities.ReadProperties(iterator, Multiplicand, "Multiplicand", "MultiplicandProperties")
        XmlUtilities.ReadProperties(iterator, Multiplier, "Multiplier", "MultiplierProperties")
        MyBase.ReadElement(iterator)

        'Read Exercises
        Dim subNodes As Xml.XPath.XPathNodeIterator
        ' Takes the first Exercises descendant in the namespace; each child element becomes one
        ' number group and each of its children one number.
        subNodes = iterator.Current.SelectDescendants("Exercises", "http://www.zallalor.com", True)
        subNodes.MoveNext()
        subNodes = subNodes.Current.SelectChildren(Xml.XPath.XPathNodeType.Element)

        If subNodes.Count > 0 Then
            While subNodes.MoveNext()
                Dim numberGroup As New MyMath.NumberGroup
                Dim details As Xml.XPath.XPathNodeIterator = subNodes.Current.SelectChildren(Xml.XPath.XPathNodeType.Element)

                While details.MoveNext()
                    Dim number As New MyMath.Number
                    ' Depends on attribute order: the first attribute is parsed as GeneratedValue
                    ' and the second as DecimalPlaces, both with the invariant culture.
                    ' MoveToParent then returns the navigator from the attribute to the element.
                    details.Current.MoveToFirstAttribute()
                    number.GeneratedValue = Long.Parse(details.Current.Value, System.Globalization.CultureInfo.InvariantCulture)
                    details.Current.MoveToNextAttribute()
                    number.DecimalPlaces = Integer.Parse(details.Current.Value, System.Globalization.CultureInfo.InvariantCulture)
                    numberGroup.Numbers.Add(number)
                    details.Current.MoveToParent()
                End While
                NumberSet.Groups.Add(numberGroup)
            End While
        End If

        'Read Hidden Values
        Dim values As Xml.XPath.XPathNodeIterator = iterator.Current.SelectDescendants("HiddenValues", "http://www.zallalor.com", True)
        ' The HiddenValues section is optional; when it is missing or empty, HiddenValues is left
        ' unchanged.
        If values.Count > 0 Then
            values.MoveNext()
            values = values.Current.SelectChildren(Xml.XPath.XPathNodeType.Element)
            If values.Count > 0 Then
                While values.MoveNext()
                    HiddenValues.Add(MyMath.Utilities.IntegerStringToInvariantInteger(values.Current.Value))
                End While
            End If
        End If
    End Sub

    ''' <summary>
    ''' Mirrors WriteOptions, reading the same three property sections before the base class
    ''' options.
    ''' </summary>
    Public Overrides Sub ReadOptions(iterator As Xml.XPath.XPathNodeIterator)
        If iterator Is Nothing Then Return

        'Read Properties
        XmlUtilities.ReadProperties(iterator, Me, "General", "MyProperties")
        XmlUtilities.ReadProperties(iterator, Multiplicand, "Multiplicand", "MultiplicandProperties")
        XmlUtilities.ReadProperties(iterator, Multiplier, "Multiplier", "MultiplierProperties")
        MyBase.ReadOptions(iterator)
    End Sub

    ''' <summary>
    ''' Accepts only exercise items that are BasicMultiplicationExercise. When the edit is
    ''' confirmed, the new formatted solution replaces the answer bank entry at the exercise's
    ''' ExerciseIndex. Nothing, other item types and a cancelled editor all return False.
    ''' </summary>
    Public Overrides Function EditItem(item As Items.Item) As Boolean
        If item Is Nothing = False Then
            If item.ItemType = Enumerations.ItemTypeEnumeration.Exercise Then
                Dim exercise As BasicMultiplicationExercise = TryCast(item, BasicMultiplicationExercise)
                If exercise Is Nothing = False Then
                    If exercise.Edit() = True Then
                        AnswerBank.ChangeAnswerBank(exercise.ExerciseIndex, exercise.NumberGroup.Solution.FormattedValue)
                        Return True
                    End If
                End If
            End If
        End If

        Return False
    End Function
    ''' <summary>
    ''' MemberwiseClone shares every reference, so the number set and both settings objects are
    ''' replaced with their own clones. The copy can then be regenerated or reconfigured without
    ''' touching the original. The result then passes through the base Clone.
    ''' </summary>
    Public Overrides Function Clone() As Object
        Dim basicMultiplication As BasicMultiplication = CType(Me.MemberwiseClone, BasicMultiplication)
        basicMultiplication.NumberSet = CType(NumberSet.Clone, MyMath.NumberSet)
        basicMultiplication.Multiplicand = CType(Multiplicand.Clone, BasicMultiplicationMultiplicand)
        basicMultiplication.Multiplier = CType(Multiplier.Clone, BasicMultiplicationMultiplier)

        basicMultiplication = CType(MyBase.Clone(basicMultiplication), BasicMultiplication)

        Return basicMultiplication
    End Function
End Class
''' <summary>
''' Range and distribution settings for the multiplicand; defaults give values 1 to 9 with Normal
''' distribution, and the grid validator limits both bounds to 0 through 999. Nothing here keeps
''' RangeLow at or below RangeHigh; GenerateNumberPairs passes both to CheckMinValue before use.
''' </summary>
Public Class BasicMultiplicationMultiplicand
    Implements ICloneable

    Private _rangeHigh As Integer = 9
    Private _rangeLow As Integer = 1
    Private _distribution As Enumerations.DistributionEnumeration = Enumerations.DistributionEnumeration.Normal

    ''' <summary>
    ''' A shallow copy is a full copy here, since the fields are two Integers and an enumeration.
    ''' </summary>
    Public Function Clone() As Object Implements ICloneable.Clone
        Dim multiplicand As BasicMultiplicationMultiplicand = CType(Me.MemberwiseClone, BasicMultiplicationMultiplicand)

        Return multiplicand
    End Function
    <VisualHint.SmartPropertyGrid.PropertyValidator(GetType(VisualHint.SmartPropertyGrid.PropertyValidatorMinMax), 0, 999)>
    <ComponentModel.Browsable(True)>
    Public Property RangeHigh As Integer
        Get
            Return _rangeHigh
        End Get
        Set(value As Integer)
            _rangeHigh = value
        End Set
    End Property
    <VisualHint.SmartPropertyGrid.PropertyValidator(GetType(VisualHint.SmartPropertyGrid.PropertyValidatorMinMax), 0, 999)>
    <ComponentModel.Browsable(True)>
    Public Property RangeLow As Integer
        Get
            Return _rangeLow
        End Get
        Set(value As Integer)
            _rangeLow = value
        End Set
    End Property
    <VisualHint.SmartPropertyGrid.PropertyValueDisplayedAs("Normal", "Balanced")>
    <ComponentModel.Browsable(True)>
    Public Property Distribution As Enumerations.DistributionEnumeration
        Get
            Return _distribution
        End Get
        Set(value As Enumerations.DistributionEnumeration)
            _distribution = value
        End Set
    End Property
    ''' <summary>
    ''' Adds a subcategory under the given category with the two range bounds and a radio-button
    ''' distribution choice, all tagged ExerciseSetGenerate.
    ''' </summary>
    Public Sub GetProperties(propGrid As VisualHint.SmartPropertyGrid.PropertyGrid, categoryEnum As VisualHint.SmartPropertyGrid.PropertyEnumerator, subcategoryName As String)
        If propGrid Is Nothing Then Throw New ArgumentNullException(NameOf(propGrid))
        Dim newSubCategory As VisualHint.SmartPropertyGrid.PropertyEnumerator = Nothing
        Dim newProperty As VisualHint.SmartPropertyGrid.PropertyEnumerator = Nothing

        'Multiplicand
        newSubCategory = propGrid.AppendSubCategory(categoryEnum, 1, subcategoryName)

        ' Formatted with N0 in the current culture to match the validator's 0 to 999 limits; both
        ' bound comments share this text.
        Dim range As String = (0).ToString("N0", Globalization.CultureInfo.CurrentCulture) & " to " & (999).ToString("N0", Globalization.CultureInfo.CurrentCulture)
        'Range High 
        newProperty = propGrid.AppendProperty(newSubCategory, 1, "Range High", Me, "RangeHigh", "")
        newProperty.Property.Comment = "Sets the high end of the value range. Valid values: " & range
        newProperty.Property.Tag = Enumerations.PropertyTagEnumeration.ExerciseSetGenerate

        'Range Low 
        newProperty = propGrid.AppendProperty(newSubCategory, 1, "Range Low", Me, "RangeLow", "")
        newProperty.Property.Comment = "Sets the low end of the value range. Valid values: " & range
        newProperty.Property.Tag = Enumerations.PropertyTagEnumeration.ExerciseSetGenerate

        'Distribution
        newProperty = propGrid.AppendProperty(newSubCategory, 3, "Distribution", Me, "Distribution", "")
        newProperty.Property.Feel = propGrid.GetRegisteredFeel("radiobutton")
        newProperty.Property.Value.Look = New VisualHint.SmartPropertyGrid.PropertyRadioButtonLook
        ' One row per displayed value, so two rows for Normal and Balanced.
        newProperty.Property.HeightMultiplier = newProperty.Property.Value.GetDisplayedValues().Length
        newProperty.Property.Comment = "Determines whether numbers have a normal or balanced distribution of values across the selected range."
        newProperty.Property.Tag = Enumerations.PropertyTagEnumeration.ExerciseSetGenerate

    End Sub
End Class
''' <summary>
''' Same fields, defaults, limits and grid layout as BasicMultiplicationMultiplicand, used for the
''' multiplier; WriteElement and ReadElement store it under its own Multiplier section.
''' </summary>
Public Class BasicMultiplicationMultiplier
    Implements ICloneable

    Private _rangeHigh As Integer = 9
    Private _rangeLow As Integer = 1
    Private _distribution As Enumerations.DistributionEnumeration = Enumerations.DistributionEnumeration.Normal

    ''' <summary>
    ''' A shallow copy suffices because every field is a value type.
    ''' </summary>
    Public Function Clone() As Object Implements ICloneable.Clone
        Dim multiplier As BasicMultiplicationMultiplier = CType(Me.MemberwiseClone, BasicMultiplicationMultiplier)

        Return multiplier
    End Function

    <VisualHint.SmartPropertyGrid.PropertyValidator(GetType(VisualHint.SmartPropertyGrid.PropertyValidatorMinMax), 0, 999)>
    <ComponentModel.Browsable(True)>
    Public Property RangeHigh As Integer
        Get
            Return _rangeHigh
        End Get
        Set(value As Integer)
            _rangeHigh = value
        End Set
    End Property
    <VisualHint.SmartPropertyGrid.PropertyValidator(GetType(VisualHint.SmartPropertyGrid.PropertyValidatorMinMax), 0, 999)>
    <ComponentModel.Browsable(True)>
    Public Property RangeLow As Integer
        Get
            Return _rangeLow
        End Get
        Set(value As Integer)
            _rangeLow = value
        End Set
    End Property
    <VisualHint.SmartPropertyGrid.PropertyValueDisplayedAs("Normal", "Balanced")>
    <ComponentModel.Browsable(True)>
    Public Property Distribution As Enumerations.DistributionEnumeration
        Get
            Return _distribution
        End Get
        Set(value As Enumerations.DistributionEnumeration)
            _distribution = value
        End Set
    End Property
    ''' <summary>
    ''' Same layout as the multiplicand's grid entries, placed under the subcategory name the caller
    ''' passes.
    ''' </summary>
    Public Sub GetProperties(propGrid As VisualHint.SmartPropertyGrid.PropertyGrid, categoryEnum As VisualHint.SmartPropertyGrid.PropertyEnumerator, subcategoryName As String)
        If propGrid Is Nothing Then Throw New ArgumentNullException(NameOf(propGrid))
        Dim newSubCategory As VisualHint.SmartPropertyGrid.PropertyEnumerator = Nothing
        Dim newProperty As VisualHint.SmartPropertyGrid.PropertyEnumerator = Nothing

        newSubCategory = propGrid.AppendSubCategory(categoryEnum, 1, subcategoryName)

        Dim range As String = (0).ToString("N0", Globalization.CultureInfo.CurrentCulture) & " to " & (999).ToString("N0", Globalization.CultureInfo.CurrentCulture)
        'Range High 
        newProperty = propGrid.AppendProperty(newSubCategory, 1, "Range High", Me, "RangeHigh", "")
        newProperty.Property.Comment = "Sets the high end of the value range. Valid values: " & range
        newProperty.Property.Tag = Enumerations.PropertyTagEnumeration.ExerciseSetGenerate

        'Range Low 
        newProperty = propGrid.AppendProperty(newSubCategory, 1, "Range Low", Me, "RangeLow", "")
        newProperty.Property.Comment = "Sets the low end of the value range. Valid values: " & range
        newProperty.Property.Tag = Enumerations.PropertyTagEnumeration.ExerciseSetGenerate

        'Distribution
        newProperty = propGrid.AppendProperty(newSubCategory, 3, "Distribution", Me, "Distribution", "")
        newProperty.Property.Feel = propGrid.GetRegisteredFeel("radiobutton")
        newProperty.Property.Value.Look = New VisualHint.SmartPropertyGrid.PropertyRadioButtonLook
        ' Two rows, one for each of Normal and Balanced.
        newProperty.Property.HeightMultiplier = newProperty.Property.Value.GetDisplayedValues().Length
        newProperty.Property.Comment = "Determines whether numbers have a normal or balanced distribution of values across the selected range."
        newProperty.Property.Tag = Enumerations.PropertyTagEnumeration.ExerciseSetGenerate
    End Sub
End Class
