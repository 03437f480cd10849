Imports ZallaLor.MathResourceStudio7.MyMath

''' <summary>
''' Advanced division whose dividends are made multiples of the divisors, so every quotient is whole.
''' </summary>
Public Class AdvancedDivisionNoRemainders : Inherits AdvancedDivision

    Public Sub New()
        ElementName = "AdvancedDivisionNoRemainders"
        Name = "Advanced Division - No Remainders"
        IsActiveActivity = FormWorkspace.GetSetReferenceIsActive(ElementName)
        Title.Text = Name
        HasRoundAnswers = False
    End Sub

    Protected Overrides Function CreateExercise(ByVal numberGroup As NumberGroup) As AdvancedOperationsExercise
        Return New AdvancedDivisionNoRemaindersExercise(numberGroup)
    End Function

End Class
