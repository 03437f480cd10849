' Builds the advanced multiplication worksheet activity. Each exercise is a two-number group: the
' first entry is the multiplicand and the second is the multiplier. Each side is configured by its
' own settings object, and a Currency flag applies to the multiplicand. GenerateNewData fills the
' groups from the two ranges. SetDecimalPlaces, SetRounding and SetFormatting then adjust entry 0
' by the multiplicand settings and entry 1 by the multiplier settings. CreateExercises wraps the
' groups in order, so an exercise's index is its group position. The write and read methods
' persist the same three named property groups, and the element form also carries every exercise's
' numbers.
Imports System.ComponentModel
Imports System.Globalization
Imports System.Xml
Imports System.Xml.XPath
Imports ZallaLor.MathResourceStudio7.Enumerations
Imports ZallaLor.MathResourceStudio7.Items
Imports ZallaLor.MathResourceStudio7.MyMath
Imports VisualHint.SmartPropertyGrid

Public Class AdvancedMultiplication : Inherits AdvancedOperations

#Region "Class Properties"
    Private _multiplicand As New MultiplicandProperties
    Private _multiplier As New MultiplierProperties

    Property Multiplicand() As MultiplicandProperties
        Get
            Return _multiplicand
        End Get
        Set(ByVal value As MultiplicandProperties)
            _multiplicand = value
        End Set
    End Property

    Property Multiplier() As MultiplierProperties
        Get
            Return _multiplier
        End Get
        Set(ByVal value As MultiplierProperties)
            _multiplier = value
        End Set
    End Property

    ''' <summary>
    ''' Shown as a checkbox. When it is on, the multiplicand gets 2 decimal places and currency
    ''' formatting, and its Decimals row is disabled. The multiplier is never affected.
    ''' </summary>
    <PropertyValueDisplayedAs(New String() {"", ""})> _
    <Browsable(True)> _
    Public Property Currency() As Boolean
#End Region

#Region "Read/Write Methods"
    ''' <summary>
    ''' Currency comes first, then the multiplicand and multiplier subcategories, all under the
    ''' category returned by GetSecondaryProperties, then the trailing base properties. The current
    ''' Currency value is passed on so the multiplicand's Decimals row starts disabled when currency
    ''' is on.
    ''' </summary>
    Public Overrides Sub GetProperties(ByVal propGrid As PropertyGrid)
        If propGrid Is Nothing Then Throw New ArgumentNullException("propGrid")

        ' Create properties
        Dim categoryEnum As PropertyEnumerator = Nothing
        Dim propEnum As PropertyEnumerator = Nothing

        ' Append tray secondary properties to exercise set properties
        categoryEnum = GetSecondaryProperties(propGrid)

        ' Append primary properties
        propEnum = propGrid.AppendProperty(categoryEnum, 6, "Currency", Me,
                                           "Currency", "")
        propEnum.Property.Feel = propGrid.GetRegisteredFeel("checkbox")
        propEnum.Property.Value.Look = New PropertyCheckboxLook
        ' Tagged like Decimals and Round, because Currency is read only by the methods that adjust
        ' existing groups, not by GenerateNewData.
        propEnum.Property.Tag = PropertyTagEnumeration.ExerciseSetUpdate
        propEnum.Property.Comment = "Determines whether exercises are formatted as currency."

        Multiplicand.GetProperties(propGrid, categoryEnum, "Multiplicand", Currency)
        Multiplier.GetProperties(propGrid, categoryEnum, "Multiplier")

        ' Append tray final properties to exercise set properties
        GetFinalProperties(propGrid)
    End Sub

#End Region

#Region "Methods"
    ''' <summary>
    ''' Object constructor
    ''' </summary>
    Public Sub New()
        ' ElementName must be set before the active-state lookup, which is keyed by it, and Title
        ' copies Name, so the order of these assignments matters.
        Me.ElementName = "AdvancedMultiplication"
        Me.Name = "Advanced Multiplication"
        Me.IsActiveActivity = FormWorkspace.GetSetReferenceIsActive(Me.ElementName)
        Me.Instructions.Text = My.Resources.InstructionsMultiplication
        Me.Title.Text = Me.Name
        Me.HasAnswerBank = True
    End Sub

    Public Overrides Sub GenerateNewData()
        ' Starts from an empty set and adds one group per exercise holding two blank numbers,
        ' index 0 for the multiplicand and index 1 for the multiplier, for the pair generator to
        ' fill. With NumberOfExercises at 0 the set stays empty.
        Me.NumberSet.Groups.Clear()

        ' Add exercise groups to number set
        For i As Integer = 0 To Me.NumberOfExercises - 1 Step 1
            Dim numberGroup As New NumberGroup

            Dim number As New Number
            numberGroup.Numbers.Add(number)

            number = New Number
            numberGroup.Numbers.Add(number)

            Me.NumberSet.Groups.Add(numberGroup)
        Next

        ' The generator returns how many duplicates it produced. ShowDuplicates is only ever
        ' switched on here, so a later run with no duplicates leaves an earlier True in place.
        Me.DuplicateCount =
            Me.NumberSet.GenerateNumberPairs2(Me.Multiplicand.RangeLow, Me.Multiplicand.RangeHigh,
                                              Me.Multiplicand.Distribution, Me.Multiplier.RangeLow,
                                              Me.Multiplier.RangeHigh, Me.Multiplier.Distribution)
        If Me.DuplicateCount > 0 Then Me.ShowDuplicates = True
    End Sub

    Public Overrides Sub CreateExercises()
        ' Rebuilds the items from scratch so items and groups stay one-to-one. ExerciseIndex
        ' records the group position, which EditItem uses to address the matching answer-bank
        ' entry.
        Me.Items.Clear()

        ' Create exercises
        For i As Integer = 0 To Me.NumberSet.Groups.Count - 1 Step 1
            Dim exercise As New AdvancedMultiplicationExercise(Me.NumberSet.Groups(i))
            exercise.CalculateSolution()
            exercise.ExerciseIndex = i
            Me.Items.Add(exercise)
        Next
    End Sub

    Public Overrides Sub SetDecimalPlaces()
        ' Each Decimals string is expanded into an array of decimal counts. The value from
        ' Utilities.GetDecimalCounter picks the entry applied to each number.
        Dim decimalsMc As Integer() = Utilities.GetDecimalPlaces(Me.Multiplicand.Decimals, 100)
        Dim decimalsMr As Integer() = Utilities.GetDecimalPlaces(Me.Multiplier.Decimals, 100)

        For Each numberGroup As NumberGroup In Me.NumberSet.Groups
            ' With Currency on, the multiplicand's own Decimals setting is ignored and fixed at 2.
            ' The multiplier always follows its own setting.
            If Not Me.Currency Then
                numberGroup.Numbers(0).DecimalPlaces = decimalsMc(Utilities.GetDecimalCounter)
            Else
                numberGroup.Numbers(0).DecimalPlaces = 2
            End If

            numberGroup.Numbers(1).DecimalPlaces = decimalsMr(Utilities.GetDecimalCounter)
        Next
    End Sub

    Public Overrides Sub SetRounding()
        For Each numberGroup As NumberGroup In Me.NumberSet.Groups
            ' ModifiedValue is always recomputed from GeneratedValue, so turning Round off
            ' restores the original number instead of keeping an earlier rounded one. Rounded
            ' records which path was taken.
            If Me.Multiplicand.Round Then
                numberGroup.Numbers(0).ModifiedValue =
                    Utilities.RoundToHighestValue(numberGroup.Numbers(0).GeneratedValue)
                numberGroup.Numbers(0).Rounded = True
            Else
                numberGroup.Numbers(0).ModifiedValue = numberGroup.Numbers(0).GeneratedValue
                numberGroup.Numbers(0).Rounded = False
            End If

            If Me.Multiplier.Round Then
                numberGroup.Numbers(1).ModifiedValue =
                    Utilities.RoundToHighestValue(numberGroup.Numbers(1).GeneratedValue)
                numberGroup.Numbers(1).Rounded = True
            Else
                numberGroup.Numbers(1).ModifiedValue = numberGroup.Numbers(1).GeneratedValue
                numberGroup.Numbers(1).Rounded = False
            End If
        Next
    End Sub

    Public Overrides Sub SetFormatting()
        For Each numberGroup As NumberGroup In Me.NumberSet.Groups
            ' Both branches pad decimals and differ only in the Currency flag, which must be set
            ' before SetDecimalFormatting runs.
            If Not Me.Currency Then
                numberGroup.Numbers(0).DecimalPadding = True
                numberGroup.Numbers(0).Currency = False
                numberGroup.Numbers(0).SetDecimalFormatting()
            Else
                numberGroup.Numbers(0).DecimalPadding = True
                numberGroup.Numbers(0).Currency = True
                numberGroup.Numbers(0).SetDecimalFormatting()
            End If

            numberGroup.Numbers(1).DecimalPadding = True
            numberGroup.Numbers(1).Currency = False
            numberGroup.Numbers(1).SetDecimalFormatting()
        Next
    End Sub

    Public Overrides Function WriteElement(ByVal writer As XmlWriter) As XmlWriter
        If writer Is Nothing Then Throw New ArgumentNullException("writer")

        ' Opens the activity element named by ElementName. The final WriteEndElement closes it,
        ' after the inner Exercises element.
        writer.WriteStartElement(Me.ElementName, "http://www.zallalor.com")

        ' Output properties
        writer = XmlUtilities.WriteProperties(writer, Me, "General")
        XmlUtilities.WriteProperties(writer, Me.Multiplicand, "Multiplicand")
        XmlUtilities.WriteProperties(writer, Me.Multiplier, "Multiplier")
        writer = MyBase.WriteElement(writer)

        writer.WriteStartElement("Exercises", "http://www.zallalor.com")
        For Each exercise As AdvancedMultiplicationExercise In Me.Items
            ' The loop casts every item to AdvancedMultiplicationExercise, so Items must hold only
            ' that type when writing.
            writer = exercise.WriteXml(writer)
        Next
        writer.WriteEndElement()

        writer.WriteEndElement()

        Return writer
    End Function

    Public Overrides Function WriteOptions(ByVal writer As XmlWriter) As XmlWriter
        ' Writes the settings without any exercises.
        If writer Is Nothing Then Throw New ArgumentNullException("writer")

        ' Output properties
        writer = XmlUtilities.WriteProperties(writer, Me, "General")
        XmlUtilities.WriteProperties(writer, Me.Multiplicand, "Multiplicand")
        XmlUtilities.WriteProperties(writer, Me.Multiplier, "Multiplier")

        writer = MyBase.WriteOptions(writer)

        Return writer
    End Function

    Public Overrides Sub ReadElement(ByVal iterator As XPathNodeIterator)
        If iterator Is Nothing Then Exit Sub

        ' Assign properties
        XmlUtilities.ReadProperties(iterator, Me, "General", "MyProperties")
        XmlUtilities.ReadProperties(iterator, Me.Multiplicand, "Multiplicand", "MultiplicandProperties")
        XmlUtilities.ReadProperties(iterator, Me.Multiplier, "Multiplier", "MultiplierProperties")
        MyBase.ReadElement(iterator)

        ' Takes the first Exercises element below the current node. Its element children are
        ' exercises, and each exercise's element children are its numbers.
        Dim newIterator As XPathNodeIterator = iterator.Current.SelectDescendants(
            "Exercises", "http://www.zallalor.com", True)
        newIterator.MoveNext()
        newIterator = newIterator.Current.SelectChildren(XPathNodeType.Element)

        If newIterator.Count > 0 Then
            While newIterator.MoveNext()
                ' Groups are appended to NumberSet in document order; the set is not cleared
                ' first.
                Dim numberGroup As New NumberGroup

                Dim groupIterator As XPathNodeIterator = newIterator.Current.SelectChildren(XPathNodeType.Element)
                While groupIterator.MoveNext()
                    Dim number As New Number
                    ' Depends on attribute order: the first attribute is the generated value and
                    ' the second is the decimal places. Both are parsed with the invariant
                    ' culture, and a non-integer raises a FormatException. MoveToParent returns
                    ' the navigator to the number element before the next iteration.
                    groupIterator.Current.MoveToFirstAttribute()
                    number.GeneratedValue = Long.Parse(groupIterator.Current.Value, CultureInfo.InvariantCulture)
                    groupIterator.Current.MoveToNextAttribute()
                    number.DecimalPlaces = Integer.Parse(groupIterator.Current.Value, CultureInfo.InvariantCulture)
                    numberGroup.Numbers.Add(number)
                    groupIterator.Current.MoveToParent()
                End While

                Me.NumberSet.Groups.Add(numberGroup)
            End While
        End If
    End Sub

    Public Overrides Sub ReadOptions(ByVal iterator As XPathNodeIterator)
        If iterator Is Nothing Then Exit Sub

        ' Assign properties
        XmlUtilities.ReadProperties(iterator, Me, "General", "MyProperties")
        XmlUtilities.ReadProperties(iterator, Me.Multiplicand, "Multiplicand", "MultiplicandProperties")
        XmlUtilities.ReadProperties(iterator, Me.Multiplier, "Multiplier", "MultiplierProperties")
        MyBase.ReadOptions(iterator)
    End Sub

    Public Overrides Function EditItem(ByVal item As Items.Item) As Boolean
        ' Returns False and leaves the answer bank unchanged when the item is missing, is not an
        ' exercise, is not this exercise type, or when its Edit reports no change.
        If item Is Nothing Then Return False
        If item.ItemType <> ItemTypeEnumeration.Exercise Then Return False

        Dim AMExercise As AdvancedMultiplicationExercise = TryCast(item, AdvancedMultiplicationExercise)
        If AMExercise Is Nothing Then Return False
        If AMExercise.Edit Then
            ' On success, the answer-bank entry at the exercise's index is replaced with the new
            ' formatted solution.
            Me.AnswerBank.ChangeAnswerBank(AMExercise.ExerciseIndex, AMExercise.NumberGroup.Solution.FormattedValue)
            Return True
        End If

        Return False
    End Function

    Public Overrides Function Clone() As Object
        ' MemberwiseClone copies fields shallowly, and the base Clone overload fills in its own
        ' parts. The number set and both settings objects are then replaced with their own clones,
        ' so edits to the copy do not reach the original.
        Dim copy As AdvancedMultiplication = DirectCast(Me.MemberwiseClone(), AdvancedMultiplication)
        copy = DirectCast(Me.Clone(copy), AdvancedMultiplication)

        ' Copy reference types explicitly
        copy.NumberSet = DirectCast(Me.NumberSet.Clone(), NumberSet)
        copy.Multiplicand = DirectCast(Me.Multiplicand.Clone, MultiplicandProperties)
        copy.Multiplier = DirectCast(Me.Multiplier.Clone, MultiplierProperties)

        Return copy
    End Function
#End Region
End Class
