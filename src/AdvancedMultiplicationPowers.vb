Imports System.Globalization
Imports System.Xml
Imports System.Xml.XPath
Imports ZallaLor.MathResourceStudio7.Enumerations
Imports ZallaLor.MathResourceStudio7.MyMath
Imports VisualHint.SmartPropertyGrid

''' <summary>
''' Multiplication of a value by a power of ten drawn from a chosen list ("10|100|1000").
''' </summary>
Public Class AdvancedMultiplicationPowers : Inherits AdvancedOperations

    ''' <summary>
    ''' Range, distribution, decimals and rounding of the value at index 0 of each group. It is
    ''' saved as its own DynamicValue section.
    ''' </summary>
    Public Property DynamicValue() As New PowersOfTenDynamicValueProperties

    ''' <summary>
    ''' Only the value can be currency: it then takes 2 decimal places, while the power never does.
    ''' </summary>
    <System.ComponentModel.Browsable(True)>
    <PropertyValueDisplayedAs(New String() {"", ""})>
    Public Property Currency() As Boolean

    ''' <summary>
    ''' Pipe-separated list of powers. Regenerating picks a random entry from it for each group.
    ''' </summary>
    <System.ComponentModel.Browsable(True)>
    <System.ComponentModel.TypeConverter(GetType(Properties.TypeConverters.ConverterGeneric))>
    <System.ComponentModel.Editor(GetType(Properties.Editors.EditorMultipliers), GetType(Drawing.Design.UITypeEditor))>
    Public Property Powers() As String = "10|100|1000"

    Public Sub New()
        ElementName = "AdvancedMultiplicationPowers"
        Name = "Powers of Ten"
        IsActiveActivity = FormWorkspace.GetSetReferenceIsActive(ElementName)
        Instructions.Text = My.Resources.InstructionsMultiplication
        Title.Text = Name
        HasAnswerBank = True
    End Sub

    ''' <summary>
    ''' No Currency row is appended here. DynamicValue's rows are given this set as well as the
    ''' category.
    ''' </summary>
    Public Overrides Sub GetProperties(ByVal propGrid As PropertyGrid)
        If propGrid Is Nothing Then Throw New ArgumentNullException("propGrid")

        Dim categoryEnum As PropertyEnumerator = GetSecondaryProperties(propGrid)
        Dim propEnum As PropertyEnumerator = propGrid.AppendProperty(categoryEnum, 1, "Powers of Ten", Me, "Powers", "")
        propEnum.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate
        propEnum.Property.Comment = "Specifies the powers of ten the values are multiplied by."

        DynamicValue.GetProperties(propGrid, categoryEnum, "Value", Me)
        GetFinalProperties(propGrid)
    End Sub

    ''' <summary>
    ''' Draws the value from DynamicValue's range and the power by a random index into the parsed
    ''' Powers list. A duplicate group is drawn again, up to 1001 times, before it is kept and
    ''' counted.
    ''' </summary>
    Public Overrides Sub GenerateNewData()
        Dim rangeLow As Long = NumberSet.CheckMinValue(DynamicValue.RangeLow, DynamicValue.RangeHigh)
        Dim digitRanges As MyCollections.TCollection(Of DigitRange) = Utilities.SetRanges(rangeLow, DynamicValue.RangeHigh)
        Dim powerValues() As Integer = Utilities.GetRandomIntegerArray(Powers, 100)

        NumberSet.Groups.Clear()
        DuplicateCount = 0
        For i As Integer = 0 To NumberOfExercises - 1
            Dim group As NumberGroup = Nothing
            For tries As Integer = 0 To 1000
                group = New NumberGroup
                group.Numbers.Add(New Number With {.GeneratedValue = Utilities.GetRandomLong(rangeLow, DynamicValue.RangeHigh, DynamicValue.Distribution, digitRanges)})
                group.Numbers.Add(New Number With {.GeneratedValue = powerValues(FormWorkspace.MyRandom.Next(powerValues.Length))})
                If Not NumberSet.CheckForDuplicates(NumberSet.Groups.Count, group) Then Exit For
                ' Only the last try (tries = 1000) counts a group that is still a duplicate; the
                ' group is added after the loop either way.
                If tries = 1000 Then DuplicateCount += 1
            Next
            NumberSet.Groups.Add(group)
        Next
        If DuplicateCount > 0 Then ShowDuplicates = True
    End Sub

    ''' <summary>
    ''' ExerciseIndex is the group's position, which EditItem uses to update the answer bank.
    ''' </summary>
    Public Overrides Sub CreateExercises()
        Items.Clear()
        For i As Integer = 0 To NumberSet.Groups.Count - 1
            Dim exercise As New AdvancedMultiplicationPowersExercise(NumberSet.Groups(i))
            exercise.CalculateSolution()
            exercise.ExerciseIndex = i
            Items.Add(exercise)
        Next
    End Sub

    ''' <summary>
    ''' The power is always whole, e.g. 100 with 0 places. The value takes 2 places under currency.
    ''' </summary>
    Public Overrides Sub SetDecimalPlaces()
        Dim decimalPlaces As Integer() = Utilities.GetDecimalPlaces(DynamicValue.Decimals, 100)
        For Each numberGroup As NumberGroup In NumberSet.Groups
            numberGroup.Numbers(0).DecimalPlaces = If(Currency, 2, decimalPlaces(Utilities.GetDecimalCounter))
            numberGroup.Numbers(1).DecimalPlaces = 0
        Next
    End Sub

    ''' <summary>
    ''' Rounding always starts from GeneratedValue, and the power is never rounded, so it stays an
    ''' entry from the list.
    ''' </summary>
    Public Overrides Sub SetRounding()
        For Each numberGroup As NumberGroup In NumberSet.Groups
            Dim value As Number = numberGroup.Numbers(0)
            value.ModifiedValue = If(DynamicValue.Round, Utilities.RoundToHighestValue(value.GeneratedValue), value.GeneratedValue)
            value.Rounded = DynamicValue.Round
            numberGroup.Numbers(1).ModifiedValue = numberGroup.Numbers(1).GeneratedValue
            numberGroup.Numbers(1).Rounded = False
        Next
    End Sub

    ''' <summary>
    ''' Both numbers are padded; only the value may be currency.
    ''' </summary>
    Public Overrides Sub SetFormatting()
        For Each numberGroup As NumberGroup In NumberSet.Groups
            numberGroup.Numbers(0).DecimalPadding = True
            numberGroup.Numbers(0).Currency = Currency
            numberGroup.Numbers(0).SetDecimalFormatting()
            numberGroup.Numbers(1).DecimalPadding = True
            numberGroup.Numbers(1).Currency = False
            numberGroup.Numbers(1).SetDecimalFormatting()
        Next
    End Sub

    ''' <summary>
    ''' Each item is cast to AdvancedMultiplicationPowersExercise as it is written, the type
    ''' CreateExercises adds.
    ''' </summary>
    Public Overrides Function WriteElement(ByVal writer As XmlWriter) As XmlWriter
        If writer Is Nothing Then Throw New ArgumentNullException("writer")
        writer.WriteStartElement(ElementName, "http://www.zallalor.com")
        writer = WriteOptions(writer)
        writer.WriteStartElement("Exercises", "http://www.zallalor.com")
        For Each exercise As AdvancedMultiplicationPowersExercise In Items
            writer = exercise.WriteXml(writer)
        Next
        writer.WriteEndElement()
        writer.WriteEndElement()
        Return writer
    End Function

    Public Overrides Function WriteOptions(ByVal writer As XmlWriter) As XmlWriter
        If writer Is Nothing Then Throw New ArgumentNullException("writer")
        writer = XmlUtilities.WriteProperties(writer, Me, "General")
        XmlUtilities.WriteProperties(writer, DynamicValue, "DynamicValue")
        Return MyBase.WriteOptions(writer)
    End Function

    ''' <summary>
    ''' Reverses WriteElement. Each child of the first Exercises element becomes a group, and each
    ''' of that child's elements becomes a number whose first attribute is the generated value and
    ''' second its decimal places, parsed with the invariant culture. Groups are appended to
    ''' NumberSet as they are read.
    ''' </summary>
    Public Overrides Sub ReadElement(ByVal iterator As XPathNodeIterator)
        If iterator Is Nothing Then Exit Sub
        ReadOptions(iterator)
        Dim exercises As XPathNodeIterator = iterator.Current.SelectDescendants("Exercises", "http://www.zallalor.com", True)
        exercises.MoveNext()
        exercises = exercises.Current.SelectChildren(XPathNodeType.Element)
        While exercises.MoveNext()
            Dim numberGroup As New NumberGroup
            Dim numbers As XPathNodeIterator = exercises.Current.SelectChildren(XPathNodeType.Element)
            While numbers.MoveNext()
                Dim number As New Number
                numbers.Current.MoveToFirstAttribute()
                number.GeneratedValue = Long.Parse(numbers.Current.Value, CultureInfo.InvariantCulture)
                numbers.Current.MoveToNextAttribute()
                number.DecimalPlaces = Integer.Parse(numbers.Current.Value, CultureInfo.InvariantCulture)
                numberGroup.Numbers.Add(number)
                ' Moves back to the element so the next sibling can be reached.
                numbers.Current.MoveToParent()
            End While
            NumberSet.Groups.Add(numberGroup)
        End While
    End Sub

    ''' <summary>
    ''' The section names must match the ones WriteOptions uses, General and DynamicValue.
    ''' </summary>
    Public Overrides Sub ReadOptions(ByVal iterator As XPathNodeIterator)
        If iterator Is Nothing Then Exit Sub
        XmlUtilities.ReadProperties(iterator, Me, "General", "MyProperties")
        XmlUtilities.ReadProperties(iterator, DynamicValue, "DynamicValue", "PowersOfTenDynamicValueProperties")
        MyBase.ReadOptions(iterator)
    End Sub

    ''' <summary>
    ''' TryCast comes first, so a Nothing or other item yields Nothing and the check stops before
    ''' item.ItemType is read. An accepted edit replaces the answer-bank entry at the exercise's
    ''' index.
    ''' </summary>
    Public Overrides Function EditItem(ByVal item As Items.Item) As Boolean
        Dim exercise As AdvancedMultiplicationPowersExercise = TryCast(item, AdvancedMultiplicationPowersExercise)
        If exercise IsNot Nothing AndAlso item.ItemType = ItemTypeEnumeration.Exercise AndAlso exercise.Edit Then
            AnswerBank.ChangeAnswerBank(exercise.ExerciseIndex, exercise.NumberGroup.Solution.FormattedValue)
            Return True
        End If
        Return False
    End Function

    ''' <summary>
    ''' NumberSet and DynamicValue are replaced by their own Clone results instead of the references
    ''' MemberwiseClone shares.
    ''' </summary>
    Public Overrides Function Clone() As Object
        Dim copy As AdvancedMultiplicationPowers = DirectCast(MemberwiseClone(), AdvancedMultiplicationPowers)
        copy = DirectCast(Clone(copy), AdvancedMultiplicationPowers)
        copy.NumberSet = DirectCast(NumberSet.Clone(), NumberSet)
        copy.DynamicValue = DirectCast(DynamicValue.Clone, PowersOfTenDynamicValueProperties)
        Return copy
    End Function

End Class
