Imports ZallaLor.MathResourceStudio7.Enumerations
Imports ZallaLor.MathResourceStudio7.MyMath
Imports VisualHint.SmartPropertyGrid

''' <summary>
''' Advanced multiplication whose multipliers are drawn from a chosen list ("2|5|10|100"), the
''' twin of AdvancedDivisionDivisors. The multiplicand settings are those of AdvancedMultiplication.
''' </summary>
Public Class AdvancedMultiplicationMultipliers : Inherits AdvancedMultiplication

    ''' <summary>
    ''' Pipe-separated list of multiplier values. Its grid row is tagged ExerciseSetGenerate, so a
    ''' change draws new data rather than only reformatting.
    ''' </summary>
    <System.ComponentModel.Browsable(True)>
    <System.ComponentModel.TypeConverter(GetType(Properties.TypeConverters.ConverterGeneric))>
    <System.ComponentModel.Editor(GetType(Properties.Editors.EditorMultipliers), GetType(Drawing.Design.UITypeEditor))>
    Public Property Multipliers() As String = "2|5|10|100"

    Public Sub New()
        ElementName = "AdvancedMultiplicationMultipliers"
        Name = "Advanced Multiplication - Selected Multipliers"
        IsActiveActivity = FormWorkspace.GetSetReferenceIsActive(ElementName)
        Title.Text = Name
    End Sub

    ''' <summary>
    ''' Offers the same Currency row as AdvancedDivision, then the multiplier list and the
    ''' multiplicand's rows; there is no Round Answers row.
    ''' </summary>
    Public Overrides Sub GetProperties(ByVal propGrid As PropertyGrid)
        If propGrid Is Nothing Then Throw New ArgumentNullException("propGrid")

        Dim categoryEnum As PropertyEnumerator = GetSecondaryProperties(propGrid)
        Dim propEnum As PropertyEnumerator

        propEnum = propGrid.AppendProperty(categoryEnum, 6, "Currency", Me, "Currency", "")
        propEnum.Property.Feel = propGrid.GetRegisteredFeel("checkbox")
        propEnum.Property.Value.Look = New PropertyCheckboxLook
        propEnum.Property.Tag = PropertyTagEnumeration.ExerciseSetUpdate
        propEnum.Property.Comment = "Determines whether exercises are formatted as currency."

        propEnum = propGrid.AppendProperty(categoryEnum, 1, "Multipliers", Me, "Multipliers", "")
        propEnum.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate
        propEnum.Property.Comment = "Specifies the multipliers."

        Multiplicand.GetProperties(propGrid, categoryEnum, "Multiplicand", Currency)
        GetFinalProperties(propGrid)
    End Sub

    ''' <summary>
    ''' Each group holds a multiplicand drawn from the multiplicand range and a multiplier picked by
    ''' a random index into the values parsed from Multipliers. A group flagged by
    ''' CheckForDuplicates is drawn again, up to 1001 tries (0 to 1000). If the last try is still
    ''' flagged, the group is kept and counted in DuplicateCount, which switches ShowDuplicates on.
    ''' </summary>
    Public Overrides Sub GenerateNewData()
        Dim rangeLow As Long = NumberSet.CheckMinValue(Multiplicand.RangeLow, Multiplicand.RangeHigh)
        Dim digitRanges As MyCollections.TCollection(Of DigitRange) = Utilities.SetRanges(rangeLow, Multiplicand.RangeHigh)
        Dim multiplierValues() As Integer = Utilities.GetRandomIntegerArray(Multipliers, 100)

        NumberSet.Groups.Clear()
        DuplicateCount = 0
        For i As Integer = 0 To NumberOfExercises - 1
            Dim group As NumberGroup = Nothing
            For tries As Integer = 0 To 1000
                group = New NumberGroup
                group.Numbers.Add(New Number With {.GeneratedValue = Utilities.GetRandomLong(rangeLow, Multiplicand.RangeHigh, Multiplicand.Distribution, digitRanges)})
                group.Numbers.Add(New Number With {.GeneratedValue = multiplierValues(FormWorkspace.MyRandom.Next(multiplierValues.Length))})
                ' Passes the count of groups added so far; the check runs before the new group is
                ' added.
                If Not NumberSet.CheckForDuplicates(NumberSet.Groups.Count, group) Then Exit For
                If tries = 1000 Then DuplicateCount += 1
            Next
            NumberSet.Groups.Add(group)
        Next
        If DuplicateCount > 0 Then ShowDuplicates = True
    End Sub

    ''' <summary>
    ''' The multiplier is always whole. The multiplicand takes 2 places under currency, and
    ''' otherwise an entry from its decimal table.
    ''' </summary>
    Public Overrides Sub SetDecimalPlaces()
        Dim decimalsMc As Integer() = Utilities.GetDecimalPlaces(Multiplicand.Decimals, 100)
        For Each numberGroup As NumberGroup In NumberSet.Groups
            numberGroup.Numbers(0).DecimalPlaces = If(Currency, 2, decimalsMc(Utilities.GetDecimalCounter))
            numberGroup.Numbers(1).DecimalPlaces = 0
        Next
    End Sub

    ''' <summary>
    ''' Only the multiplicand follows its Round setting; the multiplier always keeps its drawn
    ''' value.
    ''' </summary>
    Public Overrides Sub SetRounding()
        For Each numberGroup As NumberGroup In NumberSet.Groups
            Dim multiplicandNumber As Number = numberGroup.Numbers(0)
            multiplicandNumber.ModifiedValue = If(Multiplicand.Round, Utilities.RoundToHighestValue(multiplicandNumber.GeneratedValue), multiplicandNumber.GeneratedValue)
            multiplicandNumber.Rounded = Multiplicand.Round
            numberGroup.Numbers(1).ModifiedValue = numberGroup.Numbers(1).GeneratedValue
            numberGroup.Numbers(1).Rounded = False
        Next
    End Sub

End Class
