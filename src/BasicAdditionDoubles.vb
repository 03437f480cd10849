''' <summary>
''' Basic addition of doubles: both addends are the same number, drawn from Addend 1's range.
''' </summary>
Public Class BasicAdditionDoubles
    Inherits BasicAddition

    Public Sub New()
        ElementName = "BasicAdditionDoubles"
        Name = "Basic Addition - Doubles"
        IsActiveActivity = FormWorkspace.GetSetReferenceIsActive(ElementName)
        Title.Text = Name
    End Sub

    Public Overrides Sub GetProperties(ByVal propGrid As VisualHint.SmartPropertyGrid.PropertyGrid)
        If propGrid Is Nothing Then Throw New ArgumentNullException("propGrid")

        Dim propEnum As VisualHint.SmartPropertyGrid.PropertyEnumerator = GetSecondaryProperties(propGrid)
        ' Only Addend1's rows are shown, labelled "Addends", because both addends come from its
        ' range.
        Addend1.GetProperties(propGrid, propEnum, "Addends")
        GetFinalProperties(propGrid)
    End Sub

    Public Overrides Sub GenerateNewData()
        ' Only Addend1's range and distribution are used. Addend 2's settings, if any, play no
        ' part here.
        Dim rangeLow As Integer = MyMath.NumberSet.CheckMinValue(Addend1.RangeLow, Addend1.RangeHigh)
        Dim digitRanges As MyCollections.TCollection(Of MyMath.DigitRange) = MyMath.Utilities.SetRanges(rangeLow, Addend1.RangeHigh)

        NumberSet.Groups.Clear()
        DuplicateCount = 0
        For i As Integer = 0 To NumberOfExercises - 1
            Dim numberGroup As New MyMath.NumberGroup
            Dim number1 As New MyMath.Number
            Dim number2 As New MyMath.Number
            numberGroup.Numbers.Add(number1)
            numberGroup.Numbers.Add(number2)
            ' Up to 1001 draws per exercise. A final draw that is still flagged is kept and
            ' counted in DuplicateCount.
            For iterations As Integer = 0 To 1000
                number1.GeneratedValue = MyMath.Utilities.GetRandomLong(rangeLow, Addend1.RangeHigh, Addend1.Distribution, digitRanges)
                ' Copying the first number after every draw keeps both addends equal, so the
                ' duplicate check sees a true double each time.
                number2.GeneratedValue = number1.GeneratedValue
                If NumberSet.CheckForDuplicates(i, numberGroup) = False Then Exit For
                If iterations = 1000 Then DuplicateCount += 1
            Next
            ' The group is added whether or not a unique draw was found.
            NumberSet.Groups.Add(numberGroup)
        Next
        If DuplicateCount > 0 Then ShowDuplicates = True
    End Sub

End Class
