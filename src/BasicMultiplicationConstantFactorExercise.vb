Public Class BasicMultiplicationConstantFactorExercise
    Inherits BasicOperationsExercise
    'This class deals with the methods needed to manage this kind of exercise

    Sub New(numberGroup As MyMath.NumberGroup)
        MyBase.New(numberGroup)

    End Sub

    Public Overrides Sub CalculateSolution()

        Dim num1, num2 As MyMath.Number

        ' Set on every recompute, so the token is in place after Edit as well as at creation.
        Operation = Enumerations.OperationEnumeration.Multiplication 'sets global token in Exercise base class

        ' Needs at least two numbers; only the first two are multiplied.
        num1 = NumberGroup.Numbers.Item(0)
        num2 = NumberGroup.Numbers.Item(1)

        'Calculate the value of the solution object
        NumberGroup.Solution.DecimalValue = num1.DecimalValue * num2.DecimalValue

        'Set min required properties of the solution object
        NumberGroup.Solution.Currency = NumberGroup.Numbers.Item(0).Currency
        ' The currency comes from the first factor only. Places and padding must be set before
        ' SetFormatting, which builds the format from them.
        NumberGroup.Solution.DecimalPlaces = MyMath.Utilities.GetNumberOfDecimalPlaces(NumberGroup.Solution.DecimalValue)
        If NumberGroup.VerticalOrientation = True Then
            NumberGroup.Solution.DecimalPadding = True 'Force padding on if vertical orientation so decimals align
        Else
            NumberGroup.Solution.DecimalPadding = False 'no padding if horz orientation and up to the user if they want no decimals or to add later
        End If

        'Set the formatting string for the value
        NumberGroup.Solution.SetFormatting()

    End Sub

    Public Overrides Function Edit() As Boolean
        'Code to allow the user to edit certain properties of the exercise by opening dialog boxes
        'You would want to override the base class by providing a special editor because different
        'exercise types may need different properties changed. Also, you will want to control what 
        'properties are changed for a particular exercise type. Different exercise types that are 
        'considered "similar" by you can however share the same editor form, such as addition and
        'subtraction which could be combined into a BasicAddition/Subtraction operation.

        Dim editor As BasicMultiplicationConstantFactorEditor 'Special editor
        Dim dr As DialogResult
        Dim num As MyMath.Number 'Generic reference for a variable
        Dim ndx As Integer
        Dim val As Decimal

        editor = New BasicMultiplicationConstantFactorEditor()

        'Set member controls in editor to current values in exercise
        editor.GroupBox1.Text = ExerciseNumber.Text 'Keyed to GUI element and not any specific exercises

        'Set values in editing controls to exercise variables
        For Each num In NumberGroup.Numbers
            ' Decimal to String uses the current culture, as does the CDec read-back. The editor
            ' has two boxes, so more than two numbers would overrun TextBoxArray.
            editor.TextBoxArray(ndx).Text = num.DecimalValue
            editor.TextBoxArray(ndx).Enabled = True
            ndx += 1
        Next

        'Display special editing form
        dr = editor.ShowDialog() 'Make editor modal on the calling form

        ' Cancel leaves the exercise untouched and reports False.
        Try
        If dr = DialogResult.OK Then
            'Update all editable variables in the exercise with the values from the dialog on an individual basis.
            'HasBeenEdited is set to change from False to True when any change is complete.
            ndx = 0
            For Each num In NumberGroup.Numbers
                If editor.TextBoxArray(ndx).Text <> String.Empty Then
                    val = CDec(editor.TextBoxArray(ndx).Text)
                    num.DecimalPlaces = MyMath.Utilities.GetNumberOfDecimalPlaces(val) 'sets number of decimal places
                    num.GeneratedValue = MyMath.Utilities.RemoveDecimals(val) 'returns integer value after removal of decimal point
                Else
                    num.GeneratedValue = 0
                End If
                num.ModifiedValue = num.GeneratedValue 'same as generated value at this stage because decimal places already calculated
                num.SetDecimalFormatting() 'returns a formatting String according to previous 2 settings
                ndx += 1
            Next

            ' Runs after every factor is written back, since the product reads both.
            CalculateSolution()
            Return True
        Else
            Return False
        End If
        Finally
            editor.Dispose()
        End Try

    End Function

    Public Overrides Function Clone() As Object

        Dim obj As BasicMultiplicationConstantFactorExercise

        ' MemberwiseClone copies fields shallowly; references such as NumberGroup stay shared
        ' unless the base Clone(obj) overload replaces them.
        obj = MemberwiseClone()
        obj = Clone(obj)

        Return obj

    End Function

End Class
