Imports ZallaLor.MathResourceStudio7.Components

''' <summary>
''' Exercise that multiplies the two fractions of its group and shows the product as the solution.
''' </summary>
Public Class FractionsMultiplicationExercise
    Inherits FractionExercise

    ''' <summary>
    ''' The group is stored before UpdateValues reads it; CalculateSolution is not called here, so
    ''' the caller runs it once the answer options are set, as CreateExercises does.
    ''' </summary>
    Public Sub New(fractionValueGroup As Fractions.FractionGroup)
        MyBase.New()
        Me.FractionValueGroup = fractionValueGroup
        Me.UpdateValues(fractionValueGroup)
    End Sub

    Public Overrides Sub RefreshStructureFormat(ByVal font As Font, reducedFont As Font, ByVal color As Color, ByVal keyColor As Color)
        Me.Fraction1.Update(font, reducedFont, color, keyColor)
        Me.Fraction2.Update(font, reducedFont, color, keyColor)
        ' The solution passes keyColor for both of its colour arguments, so the answer is drawn in
        ' the key colour while the two factors use the plain colour.
        Me.Solution.Update(font, reducedFont, keyColor, keyColor)

        Me.Labels("operand").Text = My.Resources.SymbolMultiplication
        Me.Labels("operand").Font = font
        Me.Labels("operand").Color = color
        ' Only the horizontal layout uses an equals label; in the vertical layout the sign is just
        ' aligned to the near side.
        If Me.Orientation = Enumerations.OrientationEnumeration.Horizontal Then
            Me.Labels("operand").Alignment = StringAlignment.Center
            Me.Labels("equals").Text = My.Resources.SymbolEquivalent
            Me.Labels("equals").Font = font
            Me.Labels("equals").Color = color
            Me.Labels("equals").Alignment = StringAlignment.Center
        Else
            Me.Labels("operand").Alignment = StringAlignment.Near
        End If

        For Each line As XLine In Me.Lines
            line.Color = color
        Next
    End Sub

    Public Overrides Sub CalculateSolution()
        ' Fractions(0) and Fractions(1) are the first and second factors, in the order
        ' GenerateGroup adds them.
        Dim product As Fractions.Fraction = Me.FractionValueGroup.Fractions(0) * Me.FractionValueGroup.Fractions(1)
        ' Lowest terms is applied first, then the form is chosen: with AnswerAsMixedNumber on, an
        ' improper product such as 7/4 is given a whole part; otherwise it is kept as an improper
        ' fraction.
        If Me.AnswerInLowestTerms = True Then product.ToLowestTerms()
        If Me.AnswerAsMixedNumber = True Then product.ToMixedNumber() Else product.ToImproperFraction()
        Me.Solution.SetValues(product.Numerator, product.Denominator, product.CardinalNumber)
    End Sub

    ''' <summary>
    ''' A confirmed dialog replaces the group, refreshes the values and recalculates the solution,
    ''' then returns True; any other dialog result returns False and leaves the exercise as it was,
    ''' and the Using block disposes the editor on both paths.
    ''' </summary>
    Public Overrides Function Edit() As Boolean
        Using editor As New FractionsAdditionEditor
        editor.GroupBox1.Text = Me.ExerciseNumber.Text
        editor.Setup(FractionValueGroup)
        If editor.ShowDialog() = DialogResult.OK Then
            FractionValueGroup = editor.AcquireEditedValues
            UpdateValues(FractionValueGroup)
            Me.CalculateSolution()
            Return True
        End If
        Return False
        End Using
    End Function

    Public Overrides Function Clone() As Object
        ' MemberwiseClone makes the shallow copy, and the base Clone(obj) then finishes it.
        Dim obj As FractionsMultiplicationExercise = CType(Me.MemberwiseClone, FractionsMultiplicationExercise)
        Return CType(Me.Clone(obj), FractionsMultiplicationExercise)
    End Function
End Class
