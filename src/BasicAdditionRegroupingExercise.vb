' Represents one addition exercise built from a two-number group. CalculateSolution stores the sum
' of the two values, using the first number's currency and a decimal count taken from the sum.
' Edit lets the user retype the addends in a dialog and then recomputes the sum.
Imports ZallaLor.MathResourceStudio7.MyMath
Imports ZallaLor.MathResourceStudio7.Enumerations

Public Class BasicAdditionRegroupingExercise
    Inherits BasicOperationsExercise

    Public Sub New(ByVal numberGroup As NumberGroup)
        MyBase.New(numberGroup)
    End Sub

    Public Overrides Sub CalculateSolution()
        Operation = Enumerations.OperationEnumeration.Addition
        Dim num1 As Number = Me.NumberGroup.Numbers.Item(0)
        Dim num2 As Number = Me.NumberGroup.Numbers.Item(1)
        ' Only Numbers 0 and 1 are added; any further numbers in the group are ignored.
        Me.NumberGroup.Solution.DecimalValue = num1.DecimalValue + num2.DecimalValue
        Me.NumberGroup.Solution.Currency = Me.NumberGroup.Numbers.Item(0).Currency
        Me.NumberGroup.Solution.DecimalPlaces = Utilities.GetNumberOfDecimalPlaces(Me.NumberGroup.Solution.DecimalValue)
        If Me.NumberGroup.VerticalOrientation Then
            Me.NumberGroup.Solution.DecimalPadding = True
        Else
            Me.NumberGroup.Solution.DecimalPadding = False
        End If
        ' Formatting runs last so that it uses the value, decimal places and padding set above.
        Me.NumberGroup.Solution.SetFormatting()
    End Sub

    Public Overrides Function Edit() As Boolean
        Dim editor As New BasicAdditionRegroupingEditor
        editor.GroupBox1.Text = Me.ExerciseNumber.Text
        Dim i As Integer
        ' Boxes are filled in the same order the numbers are read back after OK, so index i pairs
        ' each box with its number.
        For Each number As Number In Me.NumberGroup.Numbers
            editor.TextBoxArray.Item(i).Text = CStr(number.DecimalValue)
            editor.TextBoxArray.Item(i).Enabled = True
            i += 1
        Next

        Dim editorResult As System.Windows.Forms.DialogResult
        editorResult = editor.ShowDialog
        If editorResult = Windows.Forms.DialogResult.OK Then
            Dim newValue As Decimal
            i = 0
            For Each number As Number In Me.NumberGroup.Numbers
                ' An empty box sets the number to 0. Otherwise CDec parses the text using the
                ' current culture, and the decimal places are stored separately from
                ' GeneratedValue.
                If editor.TextBoxArray.Item(i).Text <> String.Empty Then
                    newValue = CDec(editor.TextBoxArray.Item(i).Text)
                    number.DecimalPlaces = Utilities.GetNumberOfDecimalPlaces(newValue)
                    number.GeneratedValue = (Utilities.RemoveDecimals(newValue))
                Else
                    number.GeneratedValue = 0
                End If
                number.ModifiedValue = number.GeneratedValue
                number.SetDecimalFormatting()
                i += 1
            Next
            ' The sum is recomputed before returning True, so the caller can read the new
            ' formatted solution.
            CalculateSolution()
            editor.Dispose()
            Return True
        Else
            editor.Dispose()
            Return False
        End If
    End Function

    Public Overrides Function Clone() As Object
        Dim newExercise As BasicAdditionRegroupingExercise = Me.MemberwiseClone
        newExercise = MyBase.Clone(newExercise)
        Return newExercise
    End Function

End Class
