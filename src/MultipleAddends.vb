' Generates, formats, edits, saves and reloads a set of addition exercises, each with a variable
' number of addends. GenerateNewData builds one empty number group per exercise, sized by a
' randomly chosen addend count, and fills the groups through the shared NumberSet. CreateExercises
' then wraps each group in an exercise object. SetRounding, SetDecimalPlaces and SetFormatting
' each rewrite display state on those same Number objects. WriteElement and ReadElement store and
' rebuild the groups as nested XML elements, and EditItem keeps the answer bank in step with
' edited solutions.
Imports System.ComponentModel
Imports System.Globalization
Imports System.Xml
Imports System.Xml.XPath
Imports ZallaLor.MathResourceStudio7.ElementGlobals
Imports ZallaLor.MathResourceStudio7.Enumerations
Imports ZallaLor.MathResourceStudio7.Items
Imports ZallaLor.MathResourceStudio7.MyMath
Imports VisualHint.SmartPropertyGrid

''' <summary>
''' The properties below are edited through GetProperties. Addends and Decimals are declared as
''' String, so their defaults of 3 and 0 are stored as the text "3" and "0".
''' </summary>
Public Class MultipleAddends
    Inherits AdvancedOperations

#Region " Properties "
    ''' <summary>Defines the value or values which determine the number of addends in each exercise in the set. Each value, when multiple values are used, must be separated by "|". For example a value of "3|4" will set 3 and 4 addends across the exercises in the set. When multiple values are selected, the values are picked randomly for each exercise.</summary>
    <Browsable(True)> _
    <Editor(GetType(Properties.Editors.EditorAddends), GetType(Drawing.Design.UITypeEditor))> _
    <TypeConverter(GetType(Properties.TypeConverters.ConverterGeneric))> Public Property Addends() As String = 3

    ''' <summary>Sets the high end of the randomized number range.</summary>
    <Browsable(True)> <PropertyValidator(GetType(PropertyValidatorMinMax), -9999999999999999L, 9999999999999999L)> Public Property RangeHigh() As Long = 99

    ''' <summary>Sets the low end of the randomized number range.</summary>
    <Browsable(True)> <PropertyValidator(GetType(PropertyValidatorMinMax), -9999999999999999L, 9999999999999999L)> Public Property RangeLow() As Long = 10

    ''' <summary>Sets the distribution (order) of the generated values.</summary>
    <Browsable(True)> <PropertyValueDisplayedAs(New String() {"Normal", "Balanced"})> Public Property Distribution() As DistributionEnumeration = DistributionEnumeration.Normal

    ''' <summary>Determines whether the generated values are rounded down to the highest value. For example 289 becomes 200.</summary>
    <Browsable(True)> <PropertyValueDisplayedAs(New String() {"", ""})> Public Property Round() As Boolean

    ''' <summary>Sets the number of decimals to display. For multiple decimal place values, specify the number of arrangements in the value. For example a value of "0|1|2" will mix whole values, one decimal place values and two decimal place values across the exercises.</summary>
    <Browsable(True)> <TypeConverter(GetType(Properties.TypeConverters.ConverterGeneric))> <Editor(GetType(Properties.Editors.EditorDecimals), GetType(Drawing.Design.UITypeEditor))> Public Property Decimals() As String = 0

    ''' <summary>Sets the exercise format to be currency. Values will be displayed with two decimal places.</summary>
    <Browsable(True)> <PropertyValueDisplayedAs(New String() {"", ""})> Public Property Currency() As Boolean

#End Region

#Region " Property Grid "
    Public Overrides Sub GetProperties(ByVal propGrid As VisualHint.SmartPropertyGrid.PropertyGrid)
        If propGrid Is Nothing Then
            Throw New System.ArgumentNullException("propGrid")
        End If

        Dim category As PropertyEnumerator = Nothing
        Dim propEnum As PropertyEnumerator = Nothing

        ' Every property below is appended under the category returned here, and
        ' GetFinalProperties closes the grid afterwards. Settings tagged ExerciseSetGenerate alter
        ' the addend count, range or distribution of generated values. Settings tagged
        ' ExerciseSetUpdate only change how existing values are shown.
        category = GetSecondaryProperties(propGrid)

        propEnum = propGrid.AppendProperty(category, 1, "Addends", Me, "Addends", "")
        propEnum.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate
        propEnum.Property.Comment = "Sets the number of addends in each exercise. Select multiple values to vary the number of addends. Example: 3|4 will produce a set of 3 and 4 addend exercises."

        ' Builds the same bounds that the RangeHigh and RangeLow validators enforce, with
        ' current-culture group separators, for display in the two range comments.
        Dim strRange As String = (-9999999999999999L).ToString("N0", CultureInfo.CurrentCulture) & " to " & (9999999999999999L).ToString("N0", CultureInfo.CurrentCulture)

        propEnum = propGrid.AppendProperty(category, 1, "Range High", Me, "RangeHigh", "")
        propEnum.Property.Comment = "Sets the high end of the value range. Valid values: " & strRange
        propEnum.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate

        propEnum = propGrid.AppendProperty(category, 1, "Range Low", Me, "RangeLow", "")
        propEnum.Property.Comment = "Sets the low end of the value range. Valid values: " & strRange
        propEnum.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate

        propEnum = propGrid.AppendProperty(category, 3, "Distribution", Me, "Distribution", "")
        propEnum.Property.Feel = propGrid.GetRegisteredFeel("radiobutton")
        propEnum.Property.Value.Look = New PropertyRadioButtonLook()
        ' Makes the radio-button row as tall as its option count, which is two for the Normal and
        ' Balanced labels.
        propEnum.Property.HeightMultiplier = propEnum.Property.Value.GetDisplayedValues().Length
        propEnum.Property.Comment = "Determines whether numbers have a normal or balanced distribution of values across the selected range."
        propEnum.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate

        propEnum = propGrid.AppendProperty(category, 2, "Round", Me, "Round", "")
        propEnum.Property.Feel = propGrid.GetRegisteredFeel("checkbox")
        propEnum.Property.Value.Look = New PropertyCheckboxLook()
        propEnum.Property.Comment = "Determines whether numbers are rounded down to highest value. Example: 289 becomes 200."
        propEnum.Property.Tag = PropertyTagEnumeration.ExerciseSetUpdate

        propEnum = propGrid.AppendProperty(category, 6, "Currency", Me, "Currency", "")
        propEnum.Property.Feel = propGrid.GetRegisteredFeel("checkbox")
        propEnum.Property.Value.Look = New PropertyCheckboxLook()
        propEnum.Property.Tag = PropertyTagEnumeration.ExerciseSetUpdate
        propEnum.Property.Comment = "Determines whether exercises are formatted as currency."

        propEnum = propGrid.AppendProperty(category, 8001, "Decimals", Me, "Decimals", "")
        propEnum.Property.Tag = PropertyTagEnumeration.ExerciseSetUpdate
        propEnum.Property.Comment = "Sets the number of decimal places in each number."
        ' Currency forces two decimal places in SetDecimalPlaces, so the Decimals entry would have
        ' no effect and is greyed out.
        If Me.Currency Then propGrid.EnableProperty(propEnum, False)

        GetFinalProperties(propGrid)

    End Sub
#End Region

#Region " New "
    Public Sub New()

        ' ElementName must be set before the next call, which looks up the element's active state
        ' by this name.
        ElementName = "MultipleAddends"
        Name = "Multiple Addends"
        ' Determine if element is currently active
        IsActiveActivity = FormWorkspace.GetSetReferenceIsActive(ElementName)
        Instructions.Text = My.Resources.InstructionsAddition
        Title.Text = Name

        HasAnswerBank = True

    End Sub
#End Region

#Region " Common Methods "
    Public Overrides Sub GenerateNewData()

        Dim intExercise As Integer
        Dim intNumber As Integer
        Dim intAddends As Integer()

        ' Returns one addend count per exercise, so index intExercise below is valid for every
        ' exercise.
        intAddends = GetNumberOfAddends()

        ' Regeneration starts from an empty set, so earlier groups and their values are discarded.
        NumberSet.Groups.Clear()

        ' Create groups and number objects
        For intExercise = 0 To NumberOfExercises - 1
            ' Add a new group for each exercise
            Dim group As New NumberGroup
            ' Add a preset number of objects to each group
            For intNumber = 0 To intAddends(intExercise) - 1
                Dim number As New MyMath.Number
                ' Add number object to group
                group.Numbers.Add(number)
            Next
            ' Add group to number set
            NumberSet.Groups.Add(group)
        Next

        ' The groups are created empty, and this call fills every Number in them from RangeLow to
        ' RangeHigh using the chosen distribution. It returns the number of duplicates found.
        ' ShowDuplicates is only switched on here, never off.
        DuplicateCount = NumberSet.GenerateNewValues(RangeLow, RangeHigh, Distribution)
        If DuplicateCount > 0 Then ShowDuplicates = True

    End Sub

    Public Overrides Sub CreateExercises()

        Dim intNumber As Integer
        ' Clear any previous exercises from the exercise set
        Items.Clear()

        ' Exercise indexes match group positions, and EditItem relies on that to update the right
        ' answer bank entry.
        For intNumber = 0 To NumberSet.Groups.Count - 1
            Dim exercise As New MultipleAddendsExercise(NumberSet.Groups(intNumber))
            exercise.CalculateSolution()
            exercise.ExerciseIndex = intNumber
            Items.Add(exercise)
        Next

    End Sub

    Private Function GetNumberOfAddends() As Integer()

        Dim intAddends As Integer()
        Dim intAddend As Integer
        Dim strAddends As String()
        Dim strDivider As Char = "|"c
        Dim intLength As Integer
        Dim intValue As Integer

        Try

            ' For example, "3|4" splits into two entries. Next(0, 2) then returns 0 or 1 for each
            ' exercise, since the upper bound is exclusive, giving a random mix of 3- and 4-addend
            ' exercises.
            strAddends = Me.Addends.Split(strDivider)
            intLength = strAddends.Length
            ' When NumberOfExercises is zero, this creates an empty array and the loop below does
            ' not run.
            ReDim intAddends(NumberOfExercises - 1)

            ' Pick one of the listed values at random for each exercise
            For intAddend = 0 To intAddends.Length - 1
                intValue = FormWorkspace.MyRandom.Next(0, intLength)
                intAddends(intAddend) = CInt(strAddends(intValue))
            Next

            Return intAddends
            '- RETURN

        Catch exception As ArgumentOutOfRangeException

            Exceptions.Handle(exception)
            ' On this path callers receive Nothing instead of an array.
            Return Nothing
            '- RETURN

        Finally

        End Try

    End Function

    Public Overrides Sub SetRounding()

        Dim group As NumberGroup
        Dim number As Number

        ' ModifiedValue is always derived from GeneratedValue, never from its own earlier value.
        ' Turning Round off therefore restores the unrounded numbers, and turning it on twice does
        ' not round twice.
        If Me.Round = True Then
            For Each group In NumberSet.Groups
                For Each number In group.Numbers
                    number.ModifiedValue = Utilities.RoundToHighestValue(number.GeneratedValue)
                    number.Rounded = True
                Next
            Next
        Else
            For Each group In NumberSet.Groups
                For Each number In group.Numbers
                    number.ModifiedValue = number.GeneratedValue
                    number.Rounded = False
                Next
            Next
        End If

    End Sub

    Public Overrides Sub SetDecimalPlaces()

        Dim group As NumberGroup
        Dim number As Number
        Dim decimalPlaces As Integer
        ' decimalArray is indexed by successive GetDecimalCounter calls below. The number of
        ' calls, one per group or one per number, decides how the listed decimal settings spread
        ' across the set.
        Dim decimalArray As Integer() = Utilities.GetDecimalPlaces(Me.Decimals, 100)

        If Me.Currency = True Then

            For Each group In NumberSet.Groups
                For Each number In group.Numbers
                    number.DecimalPlaces = 2
                Next
            Next

        Else

            ' In vertical layout every addend in a group shares one decimal count, so the column
            ' lines up. In horizontal layout each number draws its own count.
            If Orientation = OrientationEnumeration.Vertical Then

                For Each group In NumberSet.Groups
                    group.VerticalOrientation = True
                    decimalPlaces = decimalArray(Utilities.GetDecimalCounter())
                    For Each number In group.Numbers
                        number.DecimalPlaces = decimalPlaces
                    Next
                Next

            Else

                For Each group In NumberSet.Groups
                    group.VerticalOrientation = False
                    For Each number In group.Numbers
                        number.DecimalPlaces = decimalArray(Utilities.GetDecimalCounter())
                    Next
                Next

            End If

        End If

    End Sub

    Public Overrides Sub SetFormatting()

        Dim group As NumberGroup
        Dim number As Number
        Dim blnPadZeros As Boolean

        If Me.Currency = False Then

            ' Both orientations set padding on, so non-currency numbers are always zero-padded to
            ' their decimal places.
            If Orientation = OrientationEnumeration.Vertical Then
                blnPadZeros = True
            Else
                blnPadZeros = True
            End If

            For Each group In NumberSet.Groups
                For Each number In group.Numbers
                    number.DecimalPadding = blnPadZeros
                    number.Currency = False
                    number.SetDecimalFormatting()
                Next
            Next

        Else

            ' In vertical layout only the first addend of each group is marked as currency, so the
            ' symbol appears once at the top of the column. Horizontal layout marks every number.
            If Orientation = OrientationEnumeration.Vertical Then
                For Each group In NumberSet.Groups
                    For Each number In group.Numbers
                        number.DecimalPadding = True
                        number.Currency = False
                        number.SetDecimalFormatting()
                    Next
                    group.Numbers(0).Currency = True
                    group.Numbers(0).SetDecimalFormatting()
                Next
            Else
                For Each group In NumberSet.Groups
                    For Each number In group.Numbers
                        number.DecimalPadding = True
                        number.Currency = True
                        number.SetDecimalFormatting()
                    Next
                Next
            End If

        End If

    End Sub

    ''' <summary>Serializes the basic exercise object and exports this information to an XML writer object.</summary>
    ''' <param name="writer">The XML writer object to which the basic exercise data will be exported.</param>
    Public Overrides Function WriteElement(ByVal writer As System.Xml.XmlWriter) As System.Xml.XmlWriter
        If writer Is Nothing Then
            Throw New System.ArgumentNullException("writer")
        End If


        ' Opens the root element named after ElementName. The general properties and base-class
        ' data come first, followed by an Exercises element with one child per exercise. The two
        ' WriteEndElement calls below close Exercises and then the root, in that order.
        writer.WriteStartElement(ElementName, "http://www.mathresource.example")
        ' General properties
        writer = XmlUtilities.WriteProperties(writer, Me, "General")
        writer = MyBase.WriteElement(writer)

        ' Write exercises
        writer.WriteStartElement("Exercises", "http://www.mathresource.example")

        Dim exercise As MultipleAddendsExercise
        ' The loop variable is typed, so every entry in Items must be a MultipleAddendsExercise,
        ' as CreateExercises produces.
        For Each exercise In Me.Items
            writer = exercise.WriteXml(writer)
        Next exercise

        ' </Exercises>
        writer.WriteEndElement()
        ' </MultipleAddends>
        writer.WriteEndElement()

        Return writer
        '- RETURN

    End Function

    Public Overrides Function WriteOptions(ByVal writer As System.Xml.XmlWriter) As System.Xml.XmlWriter
        If writer Is Nothing Then
            Throw New System.ArgumentNullException("writer")
        End If

        ' General properties
        writer = XmlUtilities.WriteProperties(writer, Me, "General")
        ' Writes only settings, without the exercises, unlike WriteElement.
        writer = MyBase.WriteOptions(writer)

        Return writer

    End Function

    Public Overrides Sub ReadElement(ByVal iterator As XPathNodeIterator)
        If iterator Is Nothing Then Return

        Dim groupIterator As XPathNodeIterator
        Dim numberIterator As XPathNodeIterator

        ' General properties
        XmlUtilities.ReadProperties(iterator, Me, "General", "MyProperties")
        ' Properties and base data are read before the exercises, matching the order used in
        ' WriteElement.
        MyBase.ReadElement(iterator)

        ' Read exercises
        groupIterator = iterator.Current.SelectDescendants("Exercises", "http://www.mathresource.example", True)
        ' Only the first Exercises descendant is used. Each of its child elements becomes one
        ' group, and each grandchild element becomes one Number.
        groupIterator.MoveNext()

        groupIterator = groupIterator.Current.SelectChildren(XPathNodeType.Element)

        If groupIterator.Count > 0 Then
            ' Groups are appended to NumberSet.Groups without clearing it first.
            While groupIterator.MoveNext()
                ' Read number group
                Dim group As New NumberGroup()

                numberIterator = groupIterator.Current.SelectChildren(XPathNodeType.Element)

                While numberIterator.MoveNext()
                    ' Read number object (generated value attribute)
                    Dim number As New MyMath.Number()
                    ' Attribute order matters here. The first attribute must hold the generated
                    ' value as integer text, and the next must hold the decimal places. Both are
                    ' parsed with the invariant culture.
                    numberIterator.Current.MoveToFirstAttribute()
                    number.GeneratedValue = Long.Parse(numberIterator.Current.Value, CultureInfo.InvariantCulture)
                    ' Read number object (decimal places attribute)
                    numberIterator.Current.MoveToNextAttribute()
                    number.DecimalPlaces = Integer.Parse(numberIterator.Current.Value, CultureInfo.InvariantCulture)
                    group.Numbers.Add(number)
                    ' Reset iterator to group
                    numberIterator.Current.MoveToParent()
                End While
                ' Add group to group collection
                NumberSet.Groups.Add(group)
            End While
        End If
    End Sub
    Public Overrides Sub ReadOptions(ByVal iterator As XPathNodeIterator)

        If iterator Is Nothing Then Return

        ' General properties
        XmlUtilities.ReadProperties(iterator, Me, "General", "MyProperties")

        MyBase.ReadOptions(iterator)

    End Sub
#End Region

#Region " Exercise-Based Methods "
    ''' <summary>
    ''' Returns True only when the item is a MultipleAddendsExercise that reports a completed edit.
    ''' A null item, a non-exercise item or a failed type cast all return False without changes.
    ''' </summary>
    Public Overrides Function EditItem(ByVal item As Items.Item) As Boolean

        If item Is Nothing Then
            Return False
            '= FUNCTION
        End If

        If item.ItemType <> ItemTypeEnumeration.Exercise Then
            Return False
            '= FUNCTION
        End If

        Dim exercise As MultipleAddendsExercise = TryCast(item, MultipleAddendsExercise)

        If exercise Is Nothing Then
            Return False
            '= FUNCTION
        End If

        If exercise.Edit() = True Then
            ' Update solution information.
            AnswerBank.ChangeAnswerBank((exercise.ExerciseIndex), (exercise.NumberGroup.Solution.FormattedValue))
            Return True
        End If

        Return False

    End Function
#End Region

#Region " Clone "
    Public Overrides Function Clone() As Object
        ' MemberwiseClone gives a shallow copy. NumberSet is then replaced with its own clone so
        ' the two elements do not share groups and numbers, before the base class clones its
        ' remaining state into the copy.
        Dim element As MultipleAddends = CType(MyBase.MemberwiseClone(), MultipleAddends)
        element.NumberSet = CType(NumberSet.Clone(), NumberSet)
        element = CType(MyBase.Clone(element), MultipleAddends)
        Return element
    End Function
#End Region

End Class
