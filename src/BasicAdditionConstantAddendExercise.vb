Imports ZallaLor.MathResourceStudio7.MyMath

''' <summary>
''' An addition exercise of two numbers whose editor overwrites the addends in place and then
''' recomputes the sum.
''' </summary>
Public Class BasicAdditionConstantAddendExercise
    Inherits BasicOperationsExercise

    Sub New(ByVal numberGroup As NumberGroup)

        MyBase.New(numberGroup)

    End Sub

#Region "Public Methods"


    Overrides Sub CalculateSolution()

        ' Set to “Addition” the variable that tracks 
        ' the current operation being performed (0 = addition, 1 = subtraction,  
        ' 2 = multiplication, 3 = division).
        Operation = Enumerations.BasicOperationsEnumeration.Addition

        ' Store each number in the group with a more understandable reference.
        Dim addend1 As Number = NumberGroup.Numbers(0)
        ' Assumes the group holds at least two numbers; any further numbers take no part in the
        ' sum.
        Dim addend2 As Number = NumberGroup.Numbers(1)

        ' Solve, and store the result in the solution. 
        NumberGroup.Solution.DecimalValue = addend1.DecimalValue + addend2.DecimalValue

        ' Set the solution to be the same, non-decimal
        ' currency type as the first number in the
        ' group.
        NumberGroup.Solution.Currency = NumberGroup.Numbers(0).Currency

        ' Determine the solution’s number of decimal places.
        NumberGroup.Solution.DecimalPlaces = _
            Utilities.GetNumberOfDecimalPlaces(NumberGroup.Solution.DecimalValue)

        If NumberGroup.VerticalOrientation = True Then
            ' If the exercise format is vertical, 
            ' it's cleaner for the solution’s decimal padding to 
            ' be true. 
            NumberGroup.Solution.DecimalPadding = True

        Else
            ' If the exercise format is not vertical, it
            ' messes up the format of the exercise if the 
            ' solution is padded with trailing zeros.
            NumberGroup.Solution.DecimalPadding = False

        End If

        ' Runs last so it sees the final value, currency, decimal places and padding.
        NumberGroup.Solution.SetFormatting()

    End Sub

    ''' <summary>
    ''' Returns True only when the dialog closes with OK. The group's numbers are then changed in
    ''' place and the solution recomputed. On Cancel nothing is touched.
    ''' </summary>
    Overrides Function Edit() As Boolean

        Using objEditor As New BasicAdditionConstantAddendEditor()

        objEditor.GroupBox1.Text = Me.ExerciseNumber.Text

        Dim oSourceNumber As Number

        Dim oTargetNumberIndex As Integer

        ' The dialog has just two text boxes, so the group may hold at most two numbers. A box
        ' with no matching number stays disabled.
        For Each oSourceNumber In Me.NumberGroup.Numbers

            ' CStr here and CDec below both use the current culture, so the text reads back the
            ' same way.
            objEditor.TextBoxArray(oTargetNumberIndex).Text = CStr(oSourceNumber.DecimalValue)
            objEditor.TextBoxArray(oTargetNumberIndex).Enabled = True

            oTargetNumberIndex += 1

        Next

        Dim r As DialogResult = objEditor.ShowDialog()

        If r = Windows.Forms.DialogResult.OK Then

            ' This 'edit' method actually
            ' replaces the old exercise with
            ' a new one. 

            ' Set the target number index.
            oTargetNumberIndex = 0

            ' This variable will temporarily store the value of the TextBox in
            ' the BasicAdditionEditor
            Dim oDecimal As Decimal

            For Each oSourceNumber In Me.NumberGroup.Numbers

                If objEditor.TextBoxArray(oTargetNumberIndex).Text <> String.Empty Then

                    ' First, we take care of the easy part, which
                    ' is to associated the edited value with
                    ' the The Number's DecimalValue:

                    oDecimal = CDec(objEditor.TextBoxArray(oTargetNumberIndex).Text)

                    ' Second, get the number of decimal places
                    ' of the edited value and assign the value's total 
                    ' number of decimal places to the Number's 
                    ' DecimalPlaces property.
                    oSourceNumber.DecimalPlaces = Utilities.GetNumberOfDecimalPlaces(oDecimal)

                    ' Third, get the GeneratedValue, which
                    ' is the DecimaValue brought about to
                    ' zero decimal places.
                    oSourceNumber.GeneratedValue = Utilities.RemoveDecimals(oDecimal)

                Else

                    ' An empty box yields zero, but DecimalPlaces keeps its previous value.
                    oSourceNumber.GeneratedValue = 0

                End If

                ' The source (the object that actually controls what happens
                ' in the generator and the final exercise) is complete. Finally,
                ' we assign the ModifiedValue of the source number with the 
                ' same value as its GeneratedValue.
                oSourceNumber.ModifiedValue = oSourceNumber.GeneratedValue

                ' Set the number’s formatting, now that the generated
                ' and modified values have changed.
                oSourceNumber.SetDecimalFormatting()

                ' Increment the target/counter variable.
                oTargetNumberIndex += 1

            Next

            ' The addends have changed, so the stored solution is stale until it is recalculated.
            CalculateSolution()

            Return True

        Else

            Return False

        End If

        End Using

    End Function


    Overrides Function Clone() As Object

        ' Clones as a new exercise.

        Dim cstmExercise As BasicAdditionConstantAddendExercise

        ' MemberwiseClone yields this exact type. MyBase.Clone then works on that copy and must
        ' return this type for the cast to succeed.
        cstmExercise = CType(MemberwiseClone(), BasicAdditionConstantAddendExercise)

        cstmExercise = CType(MyBase.Clone(cstmExercise), BasicAdditionConstantAddendExercise)

        Return cstmExercise

    End Function


#End Region

End Class
