''' <summary>
''' Subtraction exercise over a number group whose first number is the minuend and second the
''' subtrahend. Edit shows BasicSubtractionEditor filled with the current values, writes accepted
''' entries back into the numbers, then calls CalculateSolution so the solution matches the edited
''' operands.
''' </summary>
Public Class BasicSubtractionExercise
    Inherits BasicOperationsExercise

    Public Sub New(ByVal numberGroup As MyMath.NumberGroup)
        MyBase.New(numberGroup)
    End Sub

    Public Overrides Sub CalculateSolution()
        Me.Operation = BasicOperationsExercise.PossibleOperations.Subtraction
        Dim mi As MyMath.Number = Me.NumberGroup.Numbers(0) ' Minuend
        Dim su As MyMath.Number = Me.NumberGroup.Numbers(1) ' Subtrahend
        ' Example: 7.5 minus 2.25 gives 5.25; a negative result is kept as is.
        Me.NumberGroup.Solution.DecimalValue = mi.DecimalValue - su.DecimalValue
        ' The result takes the minuend's currency and ignores the subtrahend's.
        Me.NumberGroup.Solution.Currency = Me.NumberGroup.Numbers(0).Currency
        Me.NumberGroup.Solution.DecimalPlaces = MyMath.Utilities.GetNumberOfDecimalPlaces(Me.NumberGroup.Solution.DecimalValue)
        If Me.NumberGroup.VerticalOrientation Then
            Me.NumberGroup.Solution.DecimalPadding = True
        Else
            Me.NumberGroup.Solution.DecimalPadding = False
        End If
        Me.NumberGroup.Solution.SetFormatting()
    End Sub

    Public Overrides Function Edit() As Boolean
        Using dlg As New BasicSubtractionEditor
        dlg.GroupBox1.Text = Me.ExerciseNumber.Text
        ' Populate form with current data values.
        Dim i As Integer = 0
        ' Boxes are filled by position, so the group must hold no more numbers than the dialog's
        ' two text boxes.
        For Each number As MyMath.Number In Me.NumberGroup.Numbers
            ' Populate form with current data values.
            dlg.TextBoxArray(i).Text = number.DecimalValue
            ' Allow the changing of its value.
            dlg.TextBoxArray(i).Enabled = True
            i += 1
        Next
        ' Display form.
        Dim dr As System.Windows.Forms.DialogResult = dlg.ShowDialog()
        If dr = Windows.Forms.DialogResult.OK Then
            Dim dval As Decimal
            i = 0 ' ZERO-based
            For Each number As MyMath.Number In Me.NumberGroup.Numbers
                If dlg.TextBoxArray(i).Text <> String.Empty Then
                    dval = dlg.TextBoxArray(i).Text
                    number.DecimalPlaces = MyMath.Utilities.GetNumberOfDecimalPlaces(dval)
                    ' Decimal places are recorded before RemoveDecimals runs, so both fields come
                    ' from the same parsed entry.
                    number.GeneratedValue = MyMath.Utilities.RemoveDecimals(dval)
                Else
                    ' Handles situation where user "cleared" the textbox.
                    number.GeneratedValue = 0
                End If
                number.ModifiedValue = number.GeneratedValue ' Does not employ "Factor".
                number.SetDecimalFormatting()
                i += 1
            Next
            ' Recalculating keeps Solution consistent with the new operands; a cancelled dialog
            ' leaves everything untouched.
            Me.CalculateSolution()
            Return True
        Else
            Return False
        End If
        End Using
    End Function

    Public Overrides Function Clone() As Object
        ' MemberwiseClone makes a shallow copy, which the base Clone overload then receives to
        ' finish the copy.
        Dim c As BasicSubtractionExercise = MyBase.MemberwiseClone()
        c = MyBase.Clone(c)
        Return c
    End Function

End Class
