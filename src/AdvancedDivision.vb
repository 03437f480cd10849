Imports System.ComponentModel
Imports System.Globalization
Imports System.Xml
Imports System.Xml.XPath
Imports ZallaLor.MathResourceStudio7.Enumerations
Imports ZallaLor.MathResourceStudio7.Items
Imports ZallaLor.MathResourceStudio7.MyMath
Imports VisualHint.SmartPropertyGrid

''' <summary>
''' Worksheet set of divisions. Every NumberGroup holds the dividend at index 0 and the divisor
''' at index 1. The answers are rounded to RoundAnswers places.
''' </summary>
Public Class AdvancedDivision : Inherits AdvancedOperations

#Region "Class Properties"
    ''' <summary>
    ''' Range, distribution, decimal and rounding settings for the values at index 0 and 1 of each
    ''' group. Each is written and read as its own XML section.
    ''' </summary>
    Property Dividend() As New DividendProperties
    Property Divisor() As New DivisorProperties

    ''' <summary>
    ''' Applies only to the dividend: SetDecimalPlaces then fixes the dividend at 2 places and
    ''' SetFormatting marks it as currency. The divisor never is currency.
    ''' </summary>
    <PropertyValueDisplayedAs(New String() {"", ""})>
    <Browsable(True)>
    Public Property Currency() As Boolean

    ''' <summary>
    ''' Copied into each AdvancedDivisionExercise made by CreateExercise. The no-remainder and
    ''' remainder subclasses make other exercise types and hide this row.
    ''' </summary>
    <Browsable(True)>
    <PropertyValueDisplayedAs("1 Decimal", "2 Decimals", "3 Decimals", "4 Decimals", "5 Decimals", "6 Decimals")>
    Public Property RoundAnswers() As DecimalRoundingEnumeration = DecimalRoundingEnumeration.RoundTo2

    ''' <summary> False where the exercises' answers are whole, so the rounding row is left out. </summary>
    Protected Property HasRoundAnswers As Boolean = True
#End Region

#Region "Read/Write Methods"
    ''' <summary>
    ''' Rows tagged ExerciseSetUpdate only redo places, rounding and formatting on the values
    ''' already drawn. The Round Answers row appears only while HasRoundAnswers is True, and the
    ''' currency choice is passed to the dividend's rows alone.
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

        If HasRoundAnswers Then
            propEnum = propGrid.AppendProperty(categoryEnum, 1, "Round Answers", Me, "RoundAnswers", "")
            propEnum.Property.Feel = propGrid.GetRegisteredFeel("list")
            propEnum.Property.Tag = PropertyTagEnumeration.ExerciseSetUpdate
            propEnum.Property.Comment = "Determines how many decimal places the answers are rounded to."
        End If

        Dividend.GetProperties(propGrid, categoryEnum, "Dividend", Currency)
        Divisor.GetProperties(propGrid, categoryEnum, "Divisor")

        GetFinalProperties(propGrid)
    End Sub
#End Region

    Public Sub New()
        ElementName = "AdvancedDivision"
        Name = "Advanced Division"
        IsActiveActivity = FormWorkspace.GetSetReferenceIsActive(ElementName)
        Instructions.Text = My.Resources.InstructionsDivision
        Title.Text = Name
        HasAnswerBank = True
    End Sub

#Region "Methods"
    ''' <summary>
    ''' A divisor range that holds 0 would give answers of 0, so a 0 divisor is drawn again.
    ''' </summary>
    Public Overrides Sub GenerateNewData()
        ' Each group is built with two numbers, dividend then divisor, before GenerateNumberPairs2
        ' is called on the set. Its return is kept as the duplicate count.
        Me.NumberSet.Groups.Clear()
        For i As Integer = 0 To Me.NumberOfExercises - 1
            Dim numberGroup As New NumberGroup
            numberGroup.Numbers.Add(New Number)
            numberGroup.Numbers.Add(New Number)
            Me.NumberSet.Groups.Add(numberGroup)
        Next

        Me.DuplicateCount =
            Me.NumberSet.GenerateNumberPairs2(Me.Dividend.RangeLow, Me.Dividend.RangeHigh,
                                              Me.Dividend.Distribution, Me.Divisor.RangeLow,
                                              Me.Divisor.RangeHigh, Me.Divisor.Distribution)
        ' Any group whose divisor came out 0 is drawn again, with the same low bound, high bound
        ' and distribution, until it is not 0. The loop is skipped when both bounds are 0, since
        ' then no other value could be drawn and it would never end.
        If Me.Divisor.RangeLow <> 0 OrElse Me.Divisor.RangeHigh <> 0 Then
            Dim low As Long = NumberSet.CheckMinValue(Me.Divisor.RangeLow, Me.Divisor.RangeHigh)
            Dim ranges As MyCollections.TCollection(Of DigitRange) = Utilities.SetRanges(low, Me.Divisor.RangeHigh)
            For Each numberGroup As NumberGroup In Me.NumberSet.Groups
                Do While numberGroup.Numbers(1).GeneratedValue = 0
                    numberGroup.Numbers(1).GeneratedValue = Utilities.GetRandomLong(low, Me.Divisor.RangeHigh, Me.Divisor.Distribution, ranges)
                Loop
            Next
        End If
        ' ShowDuplicates is only ever switched on here, never cleared.
        If Me.DuplicateCount > 0 Then Me.ShowDuplicates = True
    End Sub

    ''' <summary>
    ''' Each exercise wraps the group at the same position. ExerciseIndex records that position so
    ''' that EditItem can update the matching answer-bank entry.
    ''' </summary>
    Public Overrides Sub CreateExercises()
        Me.Items.Clear()
        For i As Integer = 0 To Me.NumberSet.Groups.Count - 1
            Dim exercise As AdvancedOperationsExercise = Me.CreateExercise(Me.NumberSet.Groups(i))
            exercise.CalculateSolution()
            exercise.ExerciseIndex = i
            Me.Items.Add(exercise)
        Next
    End Sub

    ''' <summary>
    ''' Subclasses override this to swap in another exercise type. RoundAnswers is copied when the
    ''' exercise is made, so a change takes effect on the next CreateExercises, which an
    ''' ExerciseSetUpdate runs.
    ''' </summary>
    Protected Overridable Function CreateExercise(ByVal numberGroup As NumberGroup) As AdvancedOperationsExercise
        Return New AdvancedDivisionExercise(numberGroup) With {.RoundAnswer = Me.RoundAnswers}
    End Function

    ''' <summary>
    ''' GetDecimalPlaces gives one table for the dividend and one for the divisor, and each group
    ''' reads both at Utilities.GetDecimalCounter.
    ''' </summary>
    Public Overrides Sub SetDecimalPlaces()
        Dim decimalsDd As Integer() = Utilities.GetDecimalPlaces(Me.Dividend.Decimals, 100)
        Dim decimalsDr As Integer() = Utilities.GetDecimalPlaces(Me.Divisor.Decimals, 100)

        For Each numberGroup As NumberGroup In Me.NumberSet.Groups
            If Not Me.Currency Then
                numberGroup.Numbers(0).DecimalPlaces = decimalsDd(Utilities.GetDecimalCounter)
            Else
                numberGroup.Numbers(0).DecimalPlaces = 2
            End If
            numberGroup.Numbers(1).DecimalPlaces = decimalsDr(Utilities.GetDecimalCounter)
        Next
    End Sub

    Public Overrides Sub SetRounding()
        For Each numberGroup As NumberGroup In Me.NumberSet.Groups
            SetNumberRounding(numberGroup.Numbers(0), Me.Dividend.Round)
            SetNumberRounding(numberGroup.Numbers(1), Me.Divisor.Round)
        Next
    End Sub

    ''' <summary>
    ''' Rounding always starts from GeneratedValue, so running it again with round off brings back
    ''' the drawn value.
    ''' </summary>
    Private Shared Sub SetNumberRounding(ByVal number As Number, ByVal round As Boolean)
        If round Then
            number.ModifiedValue = Utilities.RoundToHighestValue(number.GeneratedValue)
        Else
            number.ModifiedValue = number.GeneratedValue
        End If
        number.Rounded = round
    End Sub

    ''' <summary>
    ''' Both numbers are padded to their decimal places; only the dividend can be currency.
    ''' </summary>
    Public Overrides Sub SetFormatting()
        For Each numberGroup As NumberGroup In Me.NumberSet.Groups
            numberGroup.Numbers(0).DecimalPadding = True
            numberGroup.Numbers(0).Currency = Me.Currency
            numberGroup.Numbers(0).SetDecimalFormatting()
            numberGroup.Numbers(1).DecimalPadding = True
            numberGroup.Numbers(1).Currency = False
            numberGroup.Numbers(1).SetDecimalFormatting()
        Next
    End Sub

    ''' <summary>
    ''' Writes an element named by ElementName that holds the options, then an Exercises element
    ''' with one child per exercise. ReadElement expects this layout.
    ''' </summary>
    Public Overrides Function WriteElement(ByVal writer As XmlWriter) As XmlWriter
        If writer Is Nothing Then Throw New ArgumentNullException("writer")

        writer.WriteStartElement(Me.ElementName, "http://www.zallalor.com")
        writer = Me.WriteOptions(writer)

        writer.WriteStartElement("Exercises", "http://www.zallalor.com")
        For Each exercise As AdvancedOperationsExercise In Me.Items
            writer = exercise.WriteXml(writer)
        Next
        writer.WriteEndElement()

        writer.WriteEndElement()
        Return writer
    End Function

    Public Overrides Function WriteOptions(ByVal writer As XmlWriter) As XmlWriter
        If writer Is Nothing Then Throw New ArgumentNullException("writer")

        writer = XmlUtilities.WriteProperties(writer, Me, "General")
        XmlUtilities.WriteProperties(writer, Me.Dividend, "Dividend")
        XmlUtilities.WriteProperties(writer, Me.Divisor, "Divisor")
        writer = MyBase.WriteOptions(writer)
        Return writer
    End Function

    ''' <summary>
    ''' Reads the options, then the first Exercises descendant. Each of its child elements becomes
    ''' one group, and each grandchild one number, whose first attribute is the generated value and
    ''' second the decimal places, both parsed with the invariant culture, so attribute order
    ''' matters. Groups are appended to NumberSet without clearing it. Solutions are not read; they
    ''' are worked out again in SetupAfterOpen.
    ''' </summary>
    Public Overrides Sub ReadElement(ByVal iterator As XPathNodeIterator)
        If iterator Is Nothing Then Exit Sub

        Me.ReadOptions(iterator)

        Dim newIterator As XPathNodeIterator = iterator.Current.SelectDescendants(
            "Exercises", "http://www.zallalor.com", True)
        newIterator.MoveNext()
        newIterator = newIterator.Current.SelectChildren(XPathNodeType.Element)
        While newIterator.MoveNext()
            Dim numberGroup As New NumberGroup
            Dim groupIterator As XPathNodeIterator = newIterator.Current.SelectChildren(XPathNodeType.Element)
            While groupIterator.MoveNext()
                Dim number As New Number
                groupIterator.Current.MoveToFirstAttribute()
                number.GeneratedValue = Long.Parse(groupIterator.Current.Value, CultureInfo.InvariantCulture)
                groupIterator.Current.MoveToNextAttribute()
                number.DecimalPlaces = Integer.Parse(groupIterator.Current.Value, CultureInfo.InvariantCulture)
                numberGroup.Numbers.Add(number)
                ' Moves the navigator from the attribute back to its element so the child iterator
                ' can move on.
                groupIterator.Current.MoveToParent()
            End While
            Me.NumberSet.Groups.Add(numberGroup)
        End While
    End Sub

    Public Overrides Sub ReadOptions(ByVal iterator As XPathNodeIterator)
        If iterator Is Nothing Then Exit Sub

        XmlUtilities.ReadProperties(iterator, Me, "General", "MyProperties")
        XmlUtilities.ReadProperties(iterator, Me.Dividend, "Dividend", "DividendProperties")
        XmlUtilities.ReadProperties(iterator, Me.Divisor, "Divisor", "DivisorProperties")
        MyBase.ReadOptions(iterator)
    End Sub

    ''' <summary>
    ''' Only exercise items are edited. When the editor is accepted, the answer-bank entry at the
    ''' exercise's index is replaced with the new formatted solution.
    ''' </summary>
    Public Overrides Function EditItem(ByVal item As Items.Item) As Boolean
        If item Is Nothing OrElse item.ItemType <> ItemTypeEnumeration.Exercise Then Return False

        Dim exercise As AdvancedOperationsExercise = TryCast(item, AdvancedOperationsExercise)
        If exercise IsNot Nothing AndAlso exercise.Edit Then
            Me.AnswerBank.ChangeAnswerBank(exercise.ExerciseIndex, exercise.NumberGroup.Solution.FormattedValue)
            Return True
        End If
        Return False
    End Function

    ''' <summary>
    ''' NumberSet, Dividend and Divisor are replaced by their own Clone results instead of the
    ''' references the shallow copy shares.
    ''' </summary>
    Public Overrides Function Clone() As Object
        Dim copy As AdvancedDivision = DirectCast(Me.MemberwiseClone(), AdvancedDivision)
        copy = DirectCast(Me.Clone(copy), AdvancedDivision)
        copy.NumberSet = DirectCast(Me.NumberSet.Clone(), NumberSet)
        copy.Dividend = DirectCast(Me.Dividend.Clone, DividendProperties)
        copy.Divisor = DirectCast(Me.Divisor.Clone, DivisorProperties)
        Return copy
    End Function
#End Region
End Class
