Imports ZallaLor.MathResourceStudio7.Enumerations
Imports ZallaLor.MathResourceStudio7.MyMath
Imports VisualHint.SmartPropertyGrid

''' <summary>
''' A drill on the facts of chosen numbers: each exercise takes one of the chosen operations and
''' one of the Facts, with the other value from RangeLow to RangeHigh (n + x, (n + x) - n, n x x,
''' (n x x) / n). Exercises, answers and files are those of Mixed Basic Operations.
''' </summary>
Public Class QuickFacts
    Inherits MixedBasicOps

    ''' <summary>
    ''' Defaults to the facts of 2, 3, 4 and 5. GenerateNewData passes this text to
    ''' Utilities.GetRandomIntegerArray to get the values that each exercise's fact is picked from.
    ''' </summary>
    <System.ComponentModel.Browsable(True)>
    <System.ComponentModel.TypeConverter(GetType(Properties.TypeConverters.ConverterGeneric))>
    <System.ComponentModel.Editor(GetType(Properties.Editors.EditorQuickFacts), GetType(Drawing.Design.UITypeEditor))>
    Public Property Facts() As String = "2|3|4|5"

    <System.ComponentModel.Browsable(True), PropertyValidator(GetType(PropertyValidatorMinMax), 0, 20)>
    Public Property RangeHigh() As Integer = 10

    ''' <summary>
    ''' Starts at 0 unless set. GenerateNewData passes it through NumberSet.CheckMinValue together
    ''' with RangeHigh before drawing.
    ''' </summary>
    <System.ComponentModel.Browsable(True), PropertyValidator(GetType(PropertyValidatorMinMax), 0, 20)>
    Public Property RangeLow() As Integer

    Public Sub New()
        ElementName = "QuickFacts"
        Name = "Quick Facts"
        IsActiveActivity = FormWorkspace.GetSetReferenceIsActive(ElementName)
        Instructions.Text = "Complete the facts."
        Title.Text = Name
        ' Addition is the starting selection, and GetProperties notes that it also stands in when
        ' no operation is selected.
        Operation = MixedBasicOpsEnumerations.Addition
    End Sub

    Public Overrides Sub GetProperties(ByVal propGrid As PropertyGrid)
        If propGrid Is Nothing Then Throw New ArgumentNullException("propGrid")

        Dim category As PropertyEnumerator = GetSecondaryProperties(propGrid)
        Dim propEnum As PropertyEnumerator = propGrid.AppendProperty(category, 2, "Operations", Me, "Operation", String.Empty)
        propEnum.Property.Feel = propGrid.GetRegisteredFeel("checkbox")
        propEnum.Property.Value.Look = New PropertyCheckboxLook
        ' The checkbox list is made tall enough for one row per displayed operation.
        propEnum.Property.HeightMultiplier = propEnum.Property.Value.GetDisplayedValues.Length
        propEnum.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate
        propEnum.Property.Comment = "Select the operations to include in the exercise set. NOTE: If no operations are selected, the activity will default to the addition operation."

        propEnum = propGrid.AppendProperty(category, 1, "Facts", Me, "Facts", String.Empty)
        propEnum.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate
        propEnum.Property.Comment = "Selects the numbers whose facts are drilled."

        propEnum = propGrid.AppendProperty(category, 1, "Range High", Me, "RangeHigh", String.Empty)
        propEnum.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate
        propEnum.Property.Comment = "Sets the high end of the other value's range. Valid values: 0 to 20"
        propEnum = propGrid.AppendProperty(category, 1, "Range Low", Me, "RangeLow", String.Empty)
        propEnum.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate
        propEnum.Property.Comment = "Sets the low end of the other value's range. Valid values: 0 to 20"

        GetFinalProperties(propGrid)
    End Sub

    Public Overrides Sub GenerateNewData()
        Dim operations As New List(Of Integer)
        For op As Integer = 0 To 3
            ' Operation is a set of flags. When bit op is set, op is added, and that position is
            ' later stored as the group's operation and matched against OperationEnumeration. With
            ' bits 0 and 2 set, operations holds 0 and 2.
            If (Operation And CType(1 << op, MixedBasicOpsEnumerations)) <> 0 Then operations.Add(op)
        Next
        ' With nothing selected, position 0 is the only choice, so every exercise gets that
        ' operation.
        If operations.Count = 0 Then operations.Add(0)
        Dim factValues() As Integer = Utilities.GetRandomIntegerArray(Facts, 100)
        Dim low As Integer = NumberSet.CheckMinValue(RangeLow, RangeHigh)

        NumberSet.Groups.Clear()
        ' Reset for each generated set. It counts only exercises that were kept after every
        ' attempt was a repeat.
        DuplicateCount = 0
        For i As Integer = 0 To NumberOfExercises - 1
            Dim group As New NumberGroup
            group.Operation = operations(FormWorkspace.MyRandom.Next(operations.Count))
            Dim number1 As New Number
            Dim number2 As New Number
            group.Numbers.Add(number1)
            group.Numbers.Add(number2)
            ' Up to 1,001 draws are tried. A group that is still a repeat on the last draw is
            ' counted and kept anyway.
            For iterations As Integer = 0 To 1000
                Dim fact As Integer = factValues(FormWorkspace.MyRandom.Next(factValues.Length))
                ' Random.Next excludes its upper bound, so the +1 lets other reach RangeHigh
                ' itself.
                Dim other As Integer = FormWorkspace.MyRandom.Next(low, RangeHigh + 1)
                Select Case group.Operation
                    Case MyMath.OperationEnumeration.Subtraction
                        ' The first number is the sum, so the exercise reads (fact + other) -
                        ' fact. A fact of 3 with other 7 gives 10 and 3, and the answer is 7.
                        number1.GeneratedValue = fact + other
                        number2.GeneratedValue = fact
                    Case MyMath.OperationEnumeration.Division
                        ' As in BasicDivision: the divisor first, then the dividend; a fact of 0 divides by 1.
                        number1.GeneratedValue = Math.Max(fact, 1)
                        ' The dividend is the divisor times other, so the quotient is whole. Fact
                        ' 4 with other 6 gives 4 and 24, quotient 6; fact 0 with other 6 gives 1
                        ' and 6.
                        number2.GeneratedValue = number1.GeneratedValue * other
                    Case Else
                        number1.GeneratedValue = fact
                        ' Addition and multiplication take the fact first and the other value
                        ' second, so fact 3 and other 7 give 3 and 7.
                        number2.GeneratedValue = other
                End Select
                If Not IsDuplicate(group) Then Exit For
                If iterations = 1000 Then DuplicateCount += 1
            Next
            NumberSet.Groups.Add(group)
        Next
        ' The flag is set only here, and only when repeats were kept.
        If DuplicateCount > 0 Then ShowDuplicates = True
    End Sub

End Class
