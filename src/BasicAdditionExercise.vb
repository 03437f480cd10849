' Builds addition exercises. The solution is the sum of the first two numbers, with the first
' number's currency, the sum's own decimal places, and decimal padding only in vertical layout.
' Edit copies the numbers into a BasicAdditionEditor. On OK it writes the typed values back and
' recomputes the solution through CalculateSolution.
Imports ZallaLor.MathResourceStudio7.MyMath
Imports ZallaLor.MathResourceStudio7.Enumerations

Public Class BasicAdditionExercise
    Inherits BasicOperationsExercise

    Public Sub New(ByVal numberGroup As NumberGroup)
        MyBase.New(numberGroup)
    End Sub

    Public Overrides Sub CalculateSolution()

        Me.Operation = PossibleOperations.Addition

        ' Only the first two numbers are summed, so the group must hold at least two. For example,
        ' 2.5 and 1.25 give 3.75.
        Dim addend1 As Number = Me.NumberGroup.Numbers(0)
        Dim addend2 As Number = Me.NumberGroup.Numbers(1)

        ' set solution value
        Me.NumberGroup.Solution.DecimalValue = addend1.DecimalValue + addend2.DecimalValue

        ' set solution currency same as addend
        Me.NumberGroup.Solution.Currency = Me.NumberGroup.Numbers(0).Currency

        ' set solution decimal places
        Me.NumberGroup.Solution.DecimalPlaces = MyMath.Utilities.GetNumberOfDecimalPlaces(Me.NumberGroup.Solution.DecimalValue)

        ' when the orientation is vertical, show decimal alignment; keep it at horizontal do not waste the space
        If Me.NumberGroup.VerticalOrientation = True Then
            Me.NumberGroup.Solution.DecimalPadding = True
        Else
            Me.NumberGroup.Solution.DecimalPadding = False
        End If

        ' set how the solution will look
        Me.NumberGroup.Solution.SetFormatting()

    End Sub

    Public Overrides Function Edit() As Boolean
        Const DECIMAL_NUMBER As Boolean = True

        Using mye As New BasicAdditionEditor
        mye.GroupBox1.Text = Me.ExerciseNumber.Text

        ' setup data to be edited
        Dim n As Number
        Dim i As Integer
        ' i starts at 0 and pairs each number with the box at the same index, so the group can
        ' hold no more numbers than the editor has boxes.
        For Each n In Me.NumberGroup.Numbers
            mye.TextBoxArray(i).Text = n.DecimalValue
            mye.TextBoxArray(i).Enabled = DECIMAL_NUMBER
            i = i + 1
        Next

        ' edit data
        Dim dr As System.Windows.Forms.DialogResult = mye.ShowDialog
        If dr = System.Windows.Forms.DialogResult.OK Then

            ' save edits
            i = 0
            For Each n In Me.NumberGroup.Numbers
                If mye.TextBoxArray(i).Text <> String.Empty Then
                    ' On an OK close this text has already passed Decimal.TryParse, so the
                    ' implicit conversion works on validated input.
                    Dim d As Decimal = mye.TextBoxArray(i).Text
                    n.DecimalPlaces = MyMath.Utilities.GetNumberOfDecimalPlaces(d)
                    n.GeneratedValue = MyMath.Utilities.RemoveDecimals(d)
                Else
                    n.GeneratedValue = 0
                End If
                ' Editing discards any earlier modification by resetting ModifiedValue to the
                ' newly entered value.
                n.ModifiedValue = n.GeneratedValue
                n.SetDecimalFormatting()
                i = i + 1
            Next

            ' calculate what the edits have dictated
            CalculateSolution()
            Return True
        Else
            Return False
        End If
        End Using
    End Function

    Public Overrides Function Clone() As Object
        Dim c As BasicAdditionExercise = Me.MemberwiseClone
        ' MemberwiseClone gives a shallow copy, which is passed to the Clone overload that takes
        ' an argument before being returned.
        c = Clone(c)
        Return c
    End Function

End Class
